// Replacement of the vendor's tree-grid node controls (QuataRo.Controls.Tree.NodeControls): each reads the value of
// the model node's property named DataPropertyName for its column.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;

namespace QuataRo.Controls.Tree.NodeControls
{
    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(TreeNodeAdv node) { Node = node; }
        public TreeNodeAdv Node { get; private set; }
    }

    public class NodeControlValueEventArgs : NodeEventArgs
    {
        public NodeControlValueEventArgs(TreeNodeAdv node) : base(node) { }
        public object Value { get; set; }
    }

    [ToolboxItem(false)]
    public abstract class NodeControl : Component
    {
        public TreeViewAdv Parent { get; internal set; }
        public TreeColumn ParentColumn { get; set; }
        public int LeftMargin { get; set; }

        public event EventHandler<NodeControlValueEventArgs> IsVisibleValueNeeded;

        /// <summary>False when a handler of IsVisibleValueNeeded hides this control for the node.</summary>
        public bool IsVisible(TreeNodeAdv node)
        {
            NodeControlValueEventArgs args = new NodeControlValueEventArgs(node) { Value = true };
            if (IsVisibleValueNeeded != null) IsVisibleValueNeeded(this, args);
            return Convert.ToBoolean(args.Value);
        }

        public virtual object GetValue(TreeNodeAdv node) { return node.Tag; }
    }

    public abstract class BindableControl : NodeControl
    {
        public string DataPropertyName { get; set; }
        public bool IncrementalSearchEnabled { get; set; }

        private PropertyInfo Property(object obj)
        {
            return obj == null || string.IsNullOrEmpty(DataPropertyName) ? null : obj.GetType().GetProperty(DataPropertyName);
        }

        public override object GetValue(TreeNodeAdv node)
        {
            if (!IsVisible(node)) return null;
            PropertyInfo p = Property(node.Tag);
            return p != null ? p.GetValue(node.Tag, null) : node.Tag;
        }

        public virtual void SetValue(TreeNodeAdv node, object value)
        {
            PropertyInfo p = Property(node.Tag);
            if (p != null && p.CanWrite) p.SetValue(node.Tag, value, null);
        }
    }

    public abstract class BaseTextControl : BindableControl
    {
        public bool EditEnabled { get; set; }
        public bool EditOnClick { get; set; }
        public StringTrimming Trimming { get; set; }
    }

    public class NodeTextBox : BaseTextControl { }

    public class NodeComboBox : BaseTextControl
    {
        private readonly List<object> _items = new List<object>();
        public List<object> DropDownItems { get { return _items; } }
    }

    public class NodeCheckBox : BindableControl
    {
        public bool EditEnabled { get; set; } = true;
        public bool ThreeState { get; set; }

        public event EventHandler<TreePathEventArgs> CheckStateChanged;

        internal void RaiseCheckStateChanged(TreePath path)
        {
            if (CheckStateChanged != null) CheckStateChanged(this, new TreePathEventArgs(path));
        }
    }
}
