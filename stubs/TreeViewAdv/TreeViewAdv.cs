// Replacement of the vendor's tree-grid control QuataRo.Controls.Tree.TreeViewAdv: shows a TreeModel as rows of a
// details ListView (children indented under their parent), one column per TreeColumn, the cell text taken by the
// node controls from the node's property named DataPropertyName; a NodeCheckBox shows and toggles Node.IsChecked,
// a NodeComboBox with EditEnabled edits its property in place from DropDownItems.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using QuataRo.Controls.Tree.NodeControls;

namespace QuataRo.Controls.Tree
{
    public class TreeNodeAdv
    {
        private readonly TreeViewAdv _tree;
        internal ListViewItem Item;

        internal TreeNodeAdv(TreeViewAdv tree, Node node, TreeNodeAdv parent, int index)
        {
            _tree = tree; _tag = node; Parent = parent; Index = index;
            Children = new List<TreeNodeAdv>();
        }

        /// <summary>The model node shown; setting another node puts it in the old one's place in the model.</summary>
        public object Tag
        {
            get { return _tag; }
            set
            {
                Node old = _tag as Node, node = value as Node;
                if (old != null && node != null && old.Parent != null)
                {
                    int i = old.Parent.Nodes.IndexOf(old);
                    _tag = value;
                    old.Parent.Nodes[i] = node;
                }
                else _tag = value;
            }
        }
        private object _tag;
        public TreeNodeAdv Parent { get; private set; }
        public int Index { get; private set; }
        public List<TreeNodeAdv> Children { get; private set; }
        public bool IsExpanded { get; set; } = true;
        public int Level { get { int l = 0; for (TreeNodeAdv p = Parent; p != null; p = p.Parent) l++; return l; } }

        public bool IsSelected
        {
            get { return Item != null && Item.Selected; }
            set { if (Item != null) { Item.Selected = value; if (value) Item.EnsureVisible(); } }
        }
    }

    public class TreeNodeAdvMouseEventArgs : MouseEventArgs
    {
        public TreeNodeAdvMouseEventArgs(MouseEventArgs args, TreeNodeAdv node)
            : base(args.Button, args.Clicks, args.X, args.Y, args.Delta) { Node = node; }
        public TreeNodeAdv Node { get; private set; }
    }

    public class TreeColumnEventArgs : EventArgs
    {
        public TreeColumnEventArgs(TreeColumn column) { Column = column; }
        public TreeColumn Column { get; private set; }
    }

    [ToolboxItem(false)]
    public class TreeColumn : Component
    {
        private int _width = 50;
        internal ColumnHeader Header_ = new ColumnHeader();

        public TreeColumn() { }
        public TreeColumn(string header, int width) { Header = header; Width = width; }

        public string Header { get { return Header_.Text; } set { Header_.Text = value; } }
        public int Width
        {
            get { return Header_.ListView != null ? Header_.Width : _width; }
            set { _width = Math.Max(value, MinColumnWidth); Header_.Width = _width; }
        }
        public int MinColumnWidth { get; set; }
        public int MaxColumnWidth { get; set; }
        public bool Sortable { get; set; }
        public SortOrder SortOrder { get; set; }
        public string TooltipText { get; set; }
        public bool IsVisible { get; set; } = true;
        public HorizontalAlignment TextAlign { get { return Header_.TextAlign; } set { Header_.TextAlign = value; } }
    }

    public class TreeViewAdv : UserControl
    {
        private readonly ListView _list = new ListView();
        private readonly List<TreeNodeAdv> _rows = new List<TreeNodeAdv>();
        private readonly List<TreeNodeAdv> _roots = new List<TreeNodeAdv>();
        private readonly ObservableCollection<TreeColumn> _columns = new ObservableCollection<TreeColumn>();
        private readonly ObservableCollection<NodeControl> _nodeControls = new ObservableCollection<NodeControl>();
        private TreeModel _model;
        private int _updating;
        private bool _filling;
        private ComboBox _editor;

        public TreeViewAdv()
        {
            _list.Dock = DockStyle.Fill;
            _list.View = View.Details;
            _list.FullRowSelect = true;
            _list.HideSelection = false;
            _list.MultiSelect = false;
            Controls.Add(_list);
            _columns.CollectionChanged += (s, e) => Rebuild();
            _nodeControls.CollectionChanged += (s, e) => { foreach (NodeControl c in _nodeControls) c.Parent = this; Rebuild(); };
            _list.SelectedIndexChanged += (s, e) => { if (!_filling) OnSelectionChanged(EventArgs.Empty); };
            _list.ItemCheck += ListItemCheck;
            _list.MouseDoubleClick += (s, e) =>
            {
                ListViewHitTestInfo hit = _list.HitTest(e.Location);
                if (hit.Item != null) OnNodeMouseDoubleClick(new TreeNodeAdvMouseEventArgs(e, (TreeNodeAdv)hit.Item.Tag));
            };
            _list.MouseClick += ListMouseClick;
            _list.ColumnWidthChanged += (s, e) =>
            {
                TreeColumn col = VisibleColumns().ElementAtOrDefault(e.ColumnIndex);
                if (col != null) OnColumnWidthChanged(new TreeColumnEventArgs(col));
            };
        }

        public event EventHandler SelectionChanged;
        public event EventHandler<TreeNodeAdvMouseEventArgs> NodeMouseDoubleClick;
        public event EventHandler<TreeColumnEventArgs> ColumnWidthChanged;

        protected virtual void OnSelectionChanged(EventArgs e) { if (SelectionChanged != null) SelectionChanged(this, e); }
        protected virtual void OnNodeMouseDoubleClick(TreeNodeAdvMouseEventArgs e) { if (NodeMouseDoubleClick != null) NodeMouseDoubleClick(this, e); }
        protected virtual void OnColumnWidthChanged(TreeColumnEventArgs e) { if (ColumnWidthChanged != null) ColumnWidthChanged(this, e); }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public TreeModel Model
        {
            get { return _model; }
            set
            {
                if (_model != null) _model.StructureChanged -= ModelChanged;
                _model = value;
                if (_model != null) _model.StructureChanged += ModelChanged;
                Rebuild();
            }
        }

        public Collection<TreeColumn> Columns { get { return _columns; } }
        public Collection<NodeControl> NodeControls { get { return _nodeControls; } }

        public bool AllowColumnReorder { get { return _list.AllowColumnReorder; } set { _list.AllowColumnReorder = value; } }
        public bool FullRowSelect { get { return _list.FullRowSelect; } set { _list.FullRowSelect = value; } }
        public bool HideSelection { get { return _list.HideSelection; } set { _list.HideSelection = value; } }
        public bool AutoRowHeight { get; set; }
        public object DefaultToolTipProvider { get; set; }
        public Color DragDropMarkColor { get; set; }
        public Color LineColor { get; set; }
        public bool ShowLines { get; set; } = true;
        public bool ShowPlusMinus { get; set; } = true;
        public bool UseColumns { get; set; }
        public TreeSelectionMode SelectionMode
        {
            get { return _list.MultiSelect ? TreeSelectionMode.Multi : TreeSelectionMode.Single; }
            set { _list.MultiSelect = value != TreeSelectionMode.Single; }
        }
        public override ContextMenuStrip ContextMenuStrip { get { return _list.ContextMenuStrip; } set { _list.ContextMenuStrip = value; } }
        public override Color BackColor { get { return _list.BackColor; } set { _list.BackColor = value; base.BackColor = value; } }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public TreeNodeAdv SelectedNode
        {
            get { return _list.SelectedItems.Count > 0 ? (TreeNodeAdv)_list.SelectedItems[0].Tag : null; }
            set
            {
                _list.SelectedItems.Clear();
                if (value != null) value.IsSelected = true;
            }
        }

        public IEnumerable<TreeNodeAdv> AllNodes { get { return _rows.ToArray(); } }

        public void BeginUpdate() { _updating++; _list.BeginUpdate(); }
        public void EndUpdate() { _list.EndUpdate(); if (_updating > 0 && --_updating == 0) Rebuild(); }
        public void ExpandAll() { foreach (TreeNodeAdv n in _rows) n.IsExpanded = true; Rebuild(); }

        public TreePath GetPath(TreeNodeAdv node)
        {
            List<object> path = new List<object>();
            for (TreeNodeAdv n = node; n != null; n = n.Parent) path.Insert(0, n.Tag);
            return new TreePath(path.ToArray());
        }

        public TreeNodeAdv FindNode(TreePath path)
        {
            if (path == null || path.IsEmpty()) return null;
            return _rows.FirstOrDefault(r => r.Tag == path.LastNode);
        }

        public TreeNodeAdv FindNodeByTag(object tag)
        {
            return _rows.FirstOrDefault(r => r.Tag == tag);
        }

        private IEnumerable<TreeColumn> VisibleColumns() { return _columns.Where(c => c.IsVisible); }

        private void ModelChanged(object sender, EventArgs e) { Rebuild(); }

        /// <summary>Fills the list again from the model, keeping the selected model node selected.</summary>
        internal void Rebuild()
        {
            if (_updating > 0) return;
            object selected = SelectedNode != null ? SelectedNode.Tag : null;
            _filling = true;
            try
            {
                _list.BeginUpdate();
                _list.Items.Clear();
                _list.Columns.Clear();
                _rows.Clear();
                _roots.Clear();
                List<TreeColumn> cols = VisibleColumns().ToList();
                foreach (TreeColumn c in cols) { if (c.Header_.ListView != null) c.Header_.ListView.Columns.Remove(c.Header_); _list.Columns.Add(c.Header_); }
                if (cols.Count == 0) _list.Columns.Add(new ColumnHeader { Width = Math.Max(Width - 4, 50) });
                _list.CheckBoxes = _nodeControls.OfType<NodeCheckBox>().Any();
                if (_model != null)
                {
                    int i = 0;
                    foreach (Node n in _model.Nodes) AddRow(n, null, i++);
                }
            }
            finally
            {
                _list.EndUpdate();
                _filling = false;
            }
            if (selected != null) { TreeNodeAdv n = FindNodeByTag(selected); if (n != null) n.IsSelected = true; }
        }

        private void AddRow(Node node, TreeNodeAdv parent, int index)
        {
            TreeNodeAdv row = new TreeNodeAdv(this, node, parent, index);
            if (parent == null) _roots.Add(row); else parent.Children.Add(row);
            _rows.Add(row);
            List<TreeColumn> cols = VisibleColumns().ToList();
            int count = Math.Max(cols.Count, 1);
            string[] cells = new string[count];
            for (int c = 0; c < count; c++)
            {
                TreeColumn col = cols.Count > 0 ? cols[c] : null;
                NodeControl ctl = _nodeControls.FirstOrDefault(x => !(x is NodeCheckBox) && (x.ParentColumn == col || col == null));
                string text = ctl != null ? Convert.ToString(ctl.GetValue(row)) : node.ToString();
                if (c == 0) text = new string(' ', row.Level * 4) + text;
                cells[c] = text ?? string.Empty;
            }
            ListViewItem item = new ListViewItem(cells) { Tag = row };
            NodeCheckBox check = _nodeControls.OfType<NodeCheckBox>().FirstOrDefault();
            if (check != null) item.Checked = node.IsChecked;
            row.Item = item;
            _list.Items.Add(item);
            int i = 0;
            foreach (Node child in node.Nodes) AddRow(child, row, i++);
        }

        private void ListItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (_filling) return;
            TreeNodeAdv row = (TreeNodeAdv)_list.Items[e.Index].Tag;
            NodeCheckBox check = _nodeControls.OfType<NodeCheckBox>().FirstOrDefault();
            if (check == null) return;
            if (!check.IsVisible(row) || !check.EditEnabled) { e.NewValue = e.CurrentValue; return; }
            Node node = (Node)row.Tag;
            node.CheckState = e.NewValue;
            check.RaiseCheckStateChanged(GetPath(row));
        }

        private void ListMouseClick(object sender, MouseEventArgs e)
        {
            ListViewHitTestInfo hit = _list.HitTest(e.Location);
            if (hit.Item == null || hit.SubItem == null) return;
            int colIndex = hit.Item.SubItems.IndexOf(hit.SubItem);
            TreeColumn col = VisibleColumns().ElementAtOrDefault(colIndex);
            NodeComboBox combo = _nodeControls.OfType<NodeComboBox>().FirstOrDefault(x => x.ParentColumn == col && x.EditEnabled);
            if (combo == null) return;
            TreeNodeAdv row = (TreeNodeAdv)hit.Item.Tag;
            if (_editor != null) _editor.Dispose();
            _editor = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Bounds = hit.SubItem.Bounds };
            _editor.Items.AddRange(combo.DropDownItems.ToArray());
            _editor.SelectedItem = combo.GetValue(row);
            _editor.SelectionChangeCommitted += (s, a) =>
            {
                combo.SetValue(row, _editor.SelectedItem);
                hit.SubItem.Text = Convert.ToString(_editor.SelectedItem);
            };
            _editor.LostFocus += (s, a) => { ComboBox ed = (ComboBox)s; BeginInvoke(new Action(ed.Dispose)); };
            _list.Controls.Add(_editor);
            _editor.Focus();
            _editor.DroppedDown = true;
        }
    }
}
