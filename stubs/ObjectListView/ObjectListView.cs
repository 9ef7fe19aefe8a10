// Stand-in for the ObjectListView library's ObjectListView (namespace BrightIdeasSoftware): a WinForms ListView that
// shows a list of model objects, one row each, with columns read through OLVColumn, check boxes, filtering, sorting by
// header click and in-place cell editing. Only the members the parts call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public class ObjectListView : ListView, ISupportInitialize
    {
        public enum CellEditActivateMode { None = 0, SingleClick = 1, DoubleClick = 2, F2Only = 3, SingleClickAlways = 4 }

        // Captions of the column-header menu; the parts set them to their own language (added for 010).
        public static string MenuLabelGroupBy = "Group by '{0}'";
        public static string MenuLabelLockGroupingOn = "Lock grouping on '{0}'";
        public static string MenuLabelUnlockGroupingOn = "Unlock grouping from '{0}'";
        public static string MenuLabelTurnOffGroups = "Turn off groups";
        public static string MenuLabelSortAscending = "Sort ascending by '{0}'";
        public static string MenuLabelSortDescending = "Sort descending by '{0}'";
        public static string MenuLabelUnsort = "Unsort";

        protected ArrayList objects = new ArrayList();
        private readonly List<OLVColumn> allColumns = new List<OLVColumn>();
        private readonly HashSet<object> checkedModels = new HashSet<object>(RefComparer.Instance);
        private IModelFilter modelFilter;
        private bool isBuilding;
        private Control cellEditor;
        private CellEditEventArgs cellEditArgs;
        private OLVColumn sortColumn;
        private SortOrder sortOrder = SortOrder.None;

        public ObjectListView()
        {
            View = View.Details;
            FullRowSelect = true;
            HideSelection = false;
        }

        public event EventHandler SelectionChanged;
        public event CellEditEventHandler CellEditStarting;
        public event CellEditEventHandler CellEditValidating;
        public event CellEditEventHandler CellEditFinishing;
        public event EventHandler<FormatRowEventArgs> FormatRow;

        // ---- settings the designers set --------------------------------------------------------------------------
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public List<OLVColumn> AllColumns => allColumns;
        public CellEditActivateMode CellEditActivation { get; set; } = CellEditActivateMode.None;
        public bool UseFiltering { get; set; }
        public IRenderer DefaultRenderer { get; set; }
        public TextOverlay OverlayText { get; } = new TextOverlay();
        public string CheckedAspectName { get; set; }
        public CheckStateGetterDelegate CheckStateGetter { get; set; }
        public CheckStatePutterDelegate CheckStatePutter { get; set; }
        public bool ShowCommandMenuOnRightClick { get; set; }
        public bool ShowItemCountOnGroups { get; set; }
        public bool RenderNonEditableCheckboxesAsDisabled { get; set; }
        public bool UseExplorerTheme { get; set; }
        public bool IncludeHiddenColumnsInDataTransfer { get; set; }
        public bool IncludeColumnHeadersInCopy { get; set; }
        public bool UseOverlays { get; set; } = true;
        public bool TintSortColumn { get; set; }
        public bool SortGroupItemsByPrimaryColumn { get; set; } = true;
        public bool ShowImagesOnSubItems { get; set; }
        public bool HasCollapsibleGroups { get; set; } = true;
        public bool SelectColumnsOnRightClick { get; set; } = true;
        public bool UseHotItem { get; set; }
        public bool UseCellFormatEvents { get; set; }
        public bool CopySelectionOnControlC { get; set; } = true;
        public string EmptyListMsg { get; set; }
        /// <summary>This stand-in builds every row itself, so the flag is only kept.</summary>
        public new bool VirtualMode { get; set; }
        /// <summary>The rows are drawn by the ListView itself; the flag is only kept.</summary>
        public new bool OwnerDraw { get; set; }

        public void BeginInit() { }
        public void EndInit() { }

        // ---- model objects ---------------------------------------------------------------------------------------
        // SetObjects and AddObjects may be called from a worker thread: they then run on the list's own thread.
        public virtual IEnumerable Objects
        {
            get => objects;
            set => SetObjects(value);
        }

        public virtual void SetObjects(IEnumerable collection)
        {
            if (InvokeRequired) { Invoke((MethodInvoker)(() => SetObjects(collection))); return; }
            objects = collection == null ? new ArrayList() : new ArrayList(collection.Cast<object>().ToList());
            checkedModels.Clear();
            SortObjects();
            BuildList(false);
        }

        public virtual void AddObject(object modelObject) => AddObjects(new[] { modelObject });

        public virtual void AddObjects(ICollection modelObjects)
        {
            if (modelObjects == null) return;
            if (InvokeRequired) { Invoke((MethodInvoker)(() => AddObjects(modelObjects))); return; }
            objects.AddRange(modelObjects.Cast<object>().ToList());
            BuildList(true);
        }

        public virtual void InsertObjects(int index, ICollection modelObjects)
        {
            if (modelObjects == null) return;
            objects.InsertRange(Math.Max(0, Math.Min(index, objects.Count)), modelObjects.Cast<object>().ToList());
            BuildList(true);
        }

        public virtual void RemoveObject(object modelObject) => RemoveObjects(new[] { modelObject });

        public virtual void RemoveObjects(ICollection modelObjects)
        {
            if (modelObjects == null) return;
            foreach (object m in modelObjects.Cast<object>().ToList())
            {
                int i = IndexOfModel(objects, m);
                if (i >= 0) objects.RemoveAt(i);
                checkedModels.Remove(m);
            }
            BuildList(true);
        }

        public virtual void ClearObjects() => SetObjects(null);

        protected static int IndexOfModel(IList list, object model)
        {
            for (int i = 0; i < list.Count; i++) if (ReferenceEquals(list[i], model)) return i;
            return -1;
        }

        /// <summary>All the model objects the list knows (for a tree: every loaded node).</summary>
        protected virtual IEnumerable<object> AllModels() => objects.Cast<object>();

        /// <summary>The rows to show, in order, with their tree level.</summary>
        protected virtual IEnumerable<KeyValuePair<object, int>> DisplayRows()
        {
            foreach (object m in objects)
                if (PassesFilter(m)) yield return new KeyValuePair<object, int>(m, 0);
        }

        protected bool PassesFilter(object model) => !UseFiltering || modelFilter == null || modelFilter.Filter(model);

        public IModelFilter ModelFilter
        {
            get => modelFilter;
            set { modelFilter = value; BuildList(true); }
        }

        // ---- building the rows -----------------------------------------------------------------------------------
        public virtual void BuildList() => BuildList(true);

        public virtual void BuildList(bool shouldPreserveState)
        {
            IList selected = shouldPreserveState ? SelectedObjects : null;
            isBuilding = true;
            BeginUpdate();
            try
            {
                Items.Clear();
                var rows = new List<ListViewItem>();
                foreach (var row in DisplayRows())
                {
                    var item = new OLVListItem(row.Key);
                    FillItem(item, row.Value);
                    rows.Add(item);
                }
                Items.AddRange(rows.ToArray());
                for (int i = 0; i < Items.Count; i++) RaiseFormatRow((OLVListItem)Items[i], i);
                if (selected != null)
                    foreach (object m in selected) { var it = ModelToItem(m); if (it != null) it.Selected = true; }
            }
            finally
            {
                EndUpdate();
                isBuilding = false;
            }
            ResizeFreeSpaceFillingColumns();
        }

        private void RaiseFormatRow(OLVListItem item, int index)
        {
            FormatRow?.Invoke(this, new FormatRowEventArgs { ListView = this, Item = item, RowIndex = index });
        }

        protected virtual string RowPrefix(object model, int level) => "";

        protected void FillItem(OLVListItem item, int level)
        {
            object model = item.RowObject;
            var texts = new List<string>();
            if (Columns.Count == 0) texts.Add(Convert.ToString(model));
            foreach (ColumnHeader ch in Columns)
                texts.Add(ch is OLVColumn col ? col.GetStringValue(model) : "");
            texts[0] = RowPrefix(model, level) + texts[0];
            item.IndentCount = level;
            item.Text = texts[0];
            while (item.SubItems.Count > texts.Count) item.SubItems.RemoveAt(item.SubItems.Count - 1);
            for (int i = 1; i < texts.Count; i++)
            {
                if (i < item.SubItems.Count) item.SubItems[i].Text = texts[i];
                else item.SubItems.Add(texts[i]);
            }
            object image = GetColumn(0)?.GetImage(model);
            if (image is string key) item.ImageKey = key;
            else if (image is int index) item.ImageIndex = index;
            if (CheckBoxes) item.Checked = GetCheckState(model) == CheckState.Checked;
        }

        public virtual void RefreshObject(object modelObject) => RefreshObjects(new[] { modelObject });

        public virtual void RefreshObjects(IList modelObjects)
        {
            if (modelObjects == null) return;
            isBuilding = true;
            try
            {
                foreach (object m in modelObjects)
                {
                    OLVListItem item = ModelToItem(m);
                    if (item != null) { FillItem(item, item.IndentCount); RaiseFormatRow(item, item.Index); }
                }
            }
            finally { isBuilding = false; }
        }

        public virtual void RefreshSelectedObjects() => RefreshObjects(SelectedObjects);

        public OLVListItem ModelToItem(object modelObject)
        {
            foreach (OLVListItem item in Items) if (ReferenceEquals(item.RowObject, modelObject)) return item;
            return null;
        }

        public OLVListItem GetItem(int index) => index >= 0 && index < Items.Count ? (OLVListItem)Items[index] : null;

        public object GetModelObject(int index) => GetItem(index)?.RowObject;

        public OLVColumn GetColumn(int index) => index >= 0 && index < Columns.Count ? Columns[index] as OLVColumn : null;

        public OLVColumn GetColumn(string name)
            => Columns.OfType<OLVColumn>().FirstOrDefault(c => c.Name == name || c.Text == name);

        public void EnsureModelVisible(object modelObject) => ModelToItem(modelObject)?.EnsureVisible();

        // ---- selection -------------------------------------------------------------------------------------------
        public virtual object SelectedObject
        {
            get => SelectedItems.Count > 0 ? ((OLVListItem)SelectedItems[0]).RowObject : null;
            set => SelectObject(value);
        }

        public virtual IList SelectedObjects
        {
            get
            {
                var list = new ArrayList();
                foreach (OLVListItem item in SelectedItems) list.Add(item.RowObject);
                return list;
            }
            set
            {
                foreach (ListViewItem it in SelectedItems.Cast<ListViewItem>().ToList()) it.Selected = false;
                if (value == null) return;
                foreach (object m in value) { var it = ModelToItem(m); if (it != null) it.Selected = true; }
            }
        }

        public virtual void SelectObject(object modelObject) => SelectObject(modelObject, false);

        public virtual void SelectObject(object modelObject, bool setFocus)
        {
            OLVListItem item = ModelToItem(modelObject);
            foreach (ListViewItem it in SelectedItems.Cast<ListViewItem>().ToList()) if (it != item) it.Selected = false;
            if (item == null) return;
            item.Selected = true;
            if (setFocus) item.Focused = true;
        }

        public OLVListItem SelectedItem
        {
            get => SelectedItems.Count > 0 ? (OLVListItem)SelectedItems[0] : null;
            set => SelectObject(value?.RowObject);
        }

        public int SelectedIndex
        {
            get => SelectedIndices.Count > 0 ? SelectedIndices[0] : -1;
            set
            {
                SelectedIndices.Clear();
                if (value >= 0) Items[value].Selected = true;
            }
        }

        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            base.OnSelectedIndexChanged(e);
            if (!isBuilding) SelectionChanged?.Invoke(this, EventArgs.Empty);
        }

        // ---- check boxes -----------------------------------------------------------------------------------------
        public virtual CheckState GetCheckState(object modelObject)
        {
            if (CheckStateGetter != null) return CheckStateGetter(modelObject);
            if (!string.IsNullOrEmpty(CheckedAspectName))
                return OLVColumn.Munge(modelObject, CheckedAspectName) is bool b && b ? CheckState.Checked : CheckState.Unchecked;
            return checkedModels.Contains(modelObject) ? CheckState.Checked : CheckState.Unchecked;
        }

        public virtual void SetCheckState(object modelObject, CheckState state)
        {
            if (CheckStatePutter != null) state = CheckStatePutter(modelObject, state);
            else if (!string.IsNullOrEmpty(CheckedAspectName))
                new OLVColumn { AspectName = CheckedAspectName }.PutValue(modelObject, state == CheckState.Checked);
            else if (state == CheckState.Checked) checkedModels.Add(modelObject);
            else checkedModels.Remove(modelObject);
            RefreshObject(modelObject);
        }

        public bool IsChecked(object modelObject) => GetCheckState(modelObject) == CheckState.Checked;
        public void CheckObject(object modelObject) => SetCheckState(modelObject, CheckState.Checked);
        public void UncheckObject(object modelObject) => SetCheckState(modelObject, CheckState.Unchecked);
        public void ToggleCheckObject(object modelObject)
            => SetCheckState(modelObject, IsChecked(modelObject) ? CheckState.Unchecked : CheckState.Checked);

        public virtual IList CheckedObjects
        {
            get => new ArrayList(AllModels().Where(IsChecked).ToList());
            set
            {
                var wanted = new HashSet<object>(value == null ? Enumerable.Empty<object>() : value.Cast<object>(), RefComparer.Instance);
                foreach (object m in AllModels().ToList())
                    if (IsChecked(m) != wanted.Contains(m)) SetCheckState(m, wanted.Contains(m) ? CheckState.Checked : CheckState.Unchecked);
            }
        }

        public object CheckedObject
        {
            get => CheckedObjects.Cast<object>().FirstOrDefault();
            set => CheckedObjects = value == null ? new ArrayList() : new ArrayList { value };
        }

        protected override void OnItemChecked(ItemCheckedEventArgs e)
        {
            if (!isBuilding && e.Item is OLVListItem item)
            {
                CheckState wanted = item.Checked ? CheckState.Checked : CheckState.Unchecked;
                if (GetCheckState(item.RowObject) != wanted) SetCheckState(item.RowObject, wanted);
            }
            base.OnItemChecked(e);
        }

        // ---- sorting and column sizes ----------------------------------------------------------------------------
        protected override void OnColumnClick(ColumnClickEventArgs e)
        {
            base.OnColumnClick(e);
            OLVColumn col = GetColumn(e.Column);
            if (col == null || !col.Sortable) return;
            sortOrder = sortColumn == col && sortOrder == SortOrder.Ascending ? SortOrder.Descending : SortOrder.Ascending;
            sortColumn = col;
            SortObjects();
            BuildList(true);
        }

        protected virtual void SortObjects()
        {
            if (sortColumn == null || sortOrder == SortOrder.None) return;
            var sorted = objects.Cast<object>().OrderBy(m => sortColumn.GetValue(m), new ValueComparer()).ToList();
            if (sortOrder == SortOrder.Descending) sorted.Reverse();
            objects = new ArrayList(sorted);
        }

        private sealed class ValueComparer : IComparer<object>
        {
            public int Compare(object x, object y)
            {
                if (x == null || x is DBNull) return y == null || y is DBNull ? 0 : -1;
                if (y == null || y is DBNull) return 1;
                if (x.GetType() == y.GetType() && x is IComparable c) return c.CompareTo(y);
                return string.Compare(Convert.ToString(x), Convert.ToString(y), StringComparison.CurrentCulture);
            }
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            ResizeFreeSpaceFillingColumns();
        }

        protected void ResizeFreeSpaceFillingColumns()
        {
            var fill = Columns.OfType<OLVColumn>().Where(c => c.FillsFreeSpace).ToList();
            if (fill.Count == 0 || View != View.Details) return;
            int used = Columns.Cast<ColumnHeader>().Where(c => !(c is OLVColumn o && o.FillsFreeSpace)).Sum(c => c.Width);
            int free = ClientSize.Width - used;
            int total = fill.Sum(c => Math.Max(1, c.FreeSpaceProportion));
            foreach (OLVColumn c in fill)
            {
                int w = free * Math.Max(1, c.FreeSpaceProportion) / total;
                if (c.MinimumWidth > 0) w = Math.Max(w, c.MinimumWidth);
                if (c.MaximumWidth > 0) w = Math.Min(w, c.MaximumWidth);
                c.Width = Math.Max(w, 20);
            }
        }

        /// <summary>Column widths and order as bytes, for RestoreState.</summary>
        public byte[] SaveState()
        {
            using (var ms = new MemoryStream())
            using (var w = new BinaryWriter(ms))
            {
                w.Write(Columns.Count);
                foreach (ColumnHeader c in Columns) { w.Write(c.Width); w.Write(c.DisplayIndex); }
                w.Flush();
                return ms.ToArray();
            }
        }

        public bool RestoreState(byte[] state)
        {
            try
            {
                using (var r = new BinaryReader(new MemoryStream(state)))
                {
                    int n = r.ReadInt32();
                    if (n != Columns.Count) return false;
                    var order = new int[n];
                    for (int i = 0; i < n; i++) { Columns[i].Width = r.ReadInt32(); order[i] = r.ReadInt32(); }
                    for (int i = 0; i < n; i++) Columns[i].DisplayIndex = order[i];
                    return true;
                }
            }
            catch (Exception) { return false; }
        }

        // ---- cell editing ----------------------------------------------------------------------------------------
        public bool IsCellEditing => cellEditor != null;

        protected override void OnKeyDown(KeyEventArgs e)
        {
            if (e.KeyCode == Keys.F2 && CellEditActivation != CellEditActivateMode.None && SelectedItem != null)
            {
                int col = Enumerable.Range(0, Columns.Count).FirstOrDefault(i => GetColumn(i)?.IsEditable == true);
                EditSubItem(SelectedItem, col);
                e.Handled = true;
            }
            base.OnKeyDown(e);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (CellEditActivation == CellEditActivateMode.SingleClick || CellEditActivation == CellEditActivateMode.SingleClickAlways)
                EditAt(e.Location);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (CellEditActivation == CellEditActivateMode.DoubleClick) EditAt(e.Location);
        }

        private void EditAt(Point p)
        {
            ListViewHitTestInfo hit = HitTest(p);
            if (hit.Item is OLVListItem item && hit.SubItem != null) EditSubItem(item, item.SubItems.IndexOf(hit.SubItem));
        }

        /// <summary>Opens an editor over the given cell. Enter or leaving the editor commits, Escape cancels.</summary>
        public virtual void EditSubItem(OLVListItem item, int subItemIndex)
        {
            OLVColumn column = GetColumn(subItemIndex);
            if (item == null || column == null || !column.IsEditable) return;
            FinishCellEdit(true);
            Rectangle bounds = subItemIndex == 0 ? item.GetBounds(ItemBoundsPortion.Label) : item.SubItems[subItemIndex].Bounds;
            if (subItemIndex == 0 && Columns.Count > 0) bounds.Width = Columns[0].Width - bounds.Left + item.Bounds.Left;
            var args = new CellEditEventArgs(column, null, bounds, item, subItemIndex) { ListView = this };
            args.Control = MakeEditor(args.Value);
            CellEditStarting?.Invoke(this, args);
            if (args.Cancel || args.Control == null) return;
            cellEditArgs = args;
            cellEditor = args.Control;
            cellEditor.Bounds = args.CellBounds;
            cellEditor.KeyDown += Editor_KeyDown;
            cellEditor.Leave += Editor_Leave;
            Controls.Add(cellEditor);
            cellEditor.Focus();
        }

        private static Control MakeEditor(object value)
        {
            if (value is bool b) return new CheckBox { Checked = b };
            if (value is DateTime d) return new DateTimePicker { Value = d };
            var tb = new CellTextBox { Text = Convert.ToString(value) };
            tb.SelectAll();
            return tb;
        }

        /// <summary>The text editor of a cell: Enter and Escape reach it rather than the form's accept/cancel buttons.</summary>
        private sealed class CellTextBox : TextBox
        {
            protected override bool IsInputKey(Keys keyData)
                => keyData == Keys.Enter || keyData == Keys.Escape || base.IsInputKey(keyData);
        }

        private void Editor_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter) { FinishCellEdit(false); e.Handled = true; }
            else if (e.KeyCode == Keys.Escape) { FinishCellEdit(true); e.Handled = true; }
        }

        private void Editor_Leave(object sender, EventArgs e) => FinishCellEdit(false);

        /// <summary>Ends the open cell edit: raises the validating/finishing events and stores the new value.</summary>
        public void FinishCellEdit(bool cancel)
        {
            CellEditEventArgs args = cellEditArgs;
            Control editor = cellEditor;
            if (args == null) return;
            cellEditArgs = null;
            cellEditor = null;
            editor.KeyDown -= Editor_KeyDown;
            editor.Leave -= Editor_Leave;
            args.NewValue = GetEditorValue(editor, args.Value);
            args.Cancel = cancel;
            if (!cancel)
            {
                CellEditValidating?.Invoke(this, args);
                if (args.Cancel) { cellEditArgs = args; cellEditor = editor; editor.KeyDown += Editor_KeyDown; editor.Leave += Editor_Leave; return; }
            }
            CellEditFinishing?.Invoke(this, args);
            Controls.Remove(editor);
            editor.Dispose();
            if (!args.Cancel)
            {
                args.Column.PutValue(args.RowObject, args.NewValue);
                RefreshObject(args.RowObject);
            }
            Focus();
        }

        private static object GetEditorValue(Control editor, object oldValue)
        {
            switch (editor)
            {
                case CheckBox cb: return cb.Checked;
                case DateTimePicker dtp: return dtp.Value;
                case NumericUpDown nud: return nud.Value;
                case ComboBox cmb:
                    if (!string.IsNullOrEmpty(cmb.ValueMember) && cmb.SelectedValue != null) return cmb.SelectedValue;
                    return cmb.SelectedItem ?? cmb.Text;
            }
            string text = editor.Text;
            if (oldValue == null || oldValue is string) return text;
            try { return Convert.ChangeType(text, oldValue.GetType(), System.Globalization.CultureInfo.CurrentCulture); }
            catch (Exception) { return text; }
        }
    }
}
