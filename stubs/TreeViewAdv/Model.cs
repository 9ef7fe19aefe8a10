// Replacement of the vendor's tree-grid model (QuataRo.Controls.Tree): a tree of Node objects held by a TreeModel;
// every change of a node collection tells the model, which tells the TreeViewAdv showing it.
using System;
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace QuataRo.Controls.Tree
{
    [Serializable]
    public class Node
    {
        private readonly NodeCollection _nodes;
        private CheckState _checkState;

        public Node() { _nodes = new NodeCollection(this); }
        public Node(string text) : this() { Text = text; }

        public string Text { get; set; }
        public object Tag { get; set; }
        public Node Parent { get; internal set; }
        internal TreeModel Model { get; set; }
        public Collection<Node> Nodes { get { return _nodes; } }

        public CheckState CheckState
        {
            get { return _checkState; }
            set { _checkState = value; NotifyModel(); }
        }

        public bool IsChecked
        {
            get { return _checkState != CheckState.Unchecked; }
            set { CheckState = value ? CheckState.Checked : CheckState.Unchecked; }
        }

        internal TreeModel FindModel()
        {
            Node n = this;
            while (n.Parent != null) n = n.Parent;
            return n.Model;
        }

        internal void NotifyModel()
        {
            TreeModel m = FindModel();
            if (m != null) m.OnStructureChanged();
        }

        public override string ToString() { return Text ?? base.ToString(); }

        private sealed class NodeCollection : Collection<Node>
        {
            private readonly Node _owner;
            public NodeCollection(Node owner) { _owner = owner; }
            protected override void InsertItem(int index, Node item) { item.Parent = _owner; base.InsertItem(index, item); _owner.NotifyModel(); }
            protected override void SetItem(int index, Node item) { item.Parent = _owner; base.SetItem(index, item); _owner.NotifyModel(); }
            protected override void RemoveItem(int index) { this[index].Parent = null; base.RemoveItem(index); _owner.NotifyModel(); }
            protected override void ClearItems() { foreach (Node n in this) n.Parent = null; base.ClearItems(); _owner.NotifyModel(); }
        }
    }

    public class TreeModel
    {
        private readonly Node _root = new Node();

        public TreeModel() { _root.Model = this; }

        public Node Root { get { return _root; } }
        public Collection<Node> Nodes { get { return _root.Nodes; } }

        public event EventHandler StructureChanged;

        internal void OnStructureChanged()
        {
            EventHandler h = StructureChanged;
            if (h != null) h(this, EventArgs.Empty);
        }
    }

    /// <summary>The path from the root to one node: the model nodes on the way.</summary>
    public class TreePath
    {
        private readonly object[] _path;
        public TreePath(object[] path) { _path = path ?? new object[0]; }
        public object[] FullPath { get { return _path; } }
        public object LastNode { get { return _path.Length > 0 ? _path[_path.Length - 1] : null; } }
        public bool IsEmpty() { return _path.Length == 0; }
    }

    public class TreePathEventArgs : EventArgs
    {
        public TreePathEventArgs(TreePath path) { Path = path; }
        public TreePath Path { get; private set; }
    }

    public enum TreeSelectionMode { Single, Multi, MultiSameParent }
}
