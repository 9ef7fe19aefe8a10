// Stand-in for the ObjectListView library's TreeListView (namespace BrightIdeasSoftware): an ObjectListView whose rows
// form a tree. Children are asked of ChildrenGetter when a branch is first expanded; the first column shows the level
// and a [+]/[-] mark. Double-click or Right/Left expand and collapse a branch.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace BrightIdeasSoftware
{
    public class TreeListView : ObjectListView
    {
        public delegate bool CanExpandGetterDelegate(object model);
        public delegate IEnumerable ChildrenGetterDelegate(object model);

        private readonly Dictionary<object, ArrayList> children = new Dictionary<object, ArrayList>(RefComparer.Instance);
        private readonly Dictionary<object, object> parents = new Dictionary<object, object>(RefComparer.Instance);
        private readonly HashSet<object> expanded = new HashSet<object>(RefComparer.Instance);

        public CanExpandGetterDelegate CanExpandGetter { get; set; }
        public ChildrenGetterDelegate ChildrenGetter { get; set; }
        public bool RevealAfterExpand { get; set; } = true;

        public virtual IEnumerable Roots
        {
            get => objects;
            set => SetObjects(value);
        }

        public override void SetObjects(IEnumerable collection)
        {
            children.Clear();
            parents.Clear();
            expanded.Clear();
            base.SetObjects(collection);
        }

        public override void RemoveObjects(ICollection modelObjects)
        {
            if (modelObjects == null) return;
            foreach (object m in modelObjects.Cast<object>().ToList())
            {
                if (parents.TryGetValue(m, out object parent) && children.TryGetValue(parent, out ArrayList siblings))
                {
                    int i = IndexOfModel(siblings, m);
                    if (i >= 0) siblings.RemoveAt(i);
                }
                parents.Remove(m);
            }
            base.RemoveObjects(modelObjects);
        }

        public virtual bool CanExpand(object model) => CanExpandGetter != null && CanExpandGetter(model);

        public virtual IEnumerable GetChildren(object model)
        {
            if (!CanExpand(model)) return new ArrayList();
            if (!children.TryGetValue(model, out ArrayList list))
            {
                list = new ArrayList();
                IEnumerable got = ChildrenGetter?.Invoke(model);
                if (got != null)
                    foreach (object c in got) { list.Add(c); parents[c] = model; }
                children[model] = list;
            }
            return list;
        }

        public virtual object GetParent(object model) => parents.TryGetValue(model, out object p) ? p : null;

        public virtual bool IsExpanded(object model) => expanded.Contains(model);

        public virtual void Expand(object model)
        {
            if (!CanExpand(model) || expanded.Contains(model)) return;
            GetChildren(model);
            expanded.Add(model);
            BuildList(true);
        }

        public virtual void Collapse(object model)
        {
            if (expanded.Remove(model)) BuildList(true);
        }

        public virtual void ToggleExpansion(object model)
        {
            if (IsExpanded(model)) Collapse(model); else Expand(model);
        }

        public virtual void ExpandAll()
        {
            var pending = new Queue<object>(objects.Cast<object>());
            while (pending.Count > 0)
            {
                object m = pending.Dequeue();
                if (!CanExpand(m)) continue;
                expanded.Add(m);
                foreach (object c in GetChildren(m)) pending.Enqueue(c);
            }
            BuildList(true);
        }

        public virtual void CollapseAll()
        {
            expanded.Clear();
            BuildList(true);
        }

        /// <summary>Refreshing an expanded branch asks for its children again.</summary>
        public override void RefreshObjects(IList modelObjects)
        {
            bool rebuild = false;
            if (modelObjects != null)
                foreach (object m in modelObjects)
                    if (expanded.Contains(m) && children.Remove(m)) { GetChildren(m); rebuild = true; }
            if (rebuild) BuildList(true);
            else base.RefreshObjects(modelObjects);
        }

        protected override IEnumerable<object> AllModels()
        {
            var all = new List<object>();
            void Walk(IEnumerable list)
            {
                foreach (object m in list)
                {
                    all.Add(m);
                    if (children.TryGetValue(m, out ArrayList c)) Walk(c);
                }
            }
            Walk(objects);
            return all;
        }

        protected override IEnumerable<KeyValuePair<object, int>> DisplayRows()
        {
            var rows = new List<KeyValuePair<object, int>>();
            void Walk(IEnumerable list, int level)
            {
                foreach (object m in list)
                {
                    if (!ShowsInFilter(m)) continue;
                    rows.Add(new KeyValuePair<object, int>(m, level));
                    if (expanded.Contains(m) && children.TryGetValue(m, out ArrayList c)) Walk(c, level + 1);
                }
            }
            Walk(objects, 0);
            return rows;
        }

        /// <summary>A branch stays while it or one of its loaded descendants passes the filter.</summary>
        private bool ShowsInFilter(object model)
        {
            if (PassesFilter(model)) return true;
            return children.TryGetValue(model, out ArrayList c) && c.Cast<object>().Any(ShowsInFilter);
        }

        protected override string RowPrefix(object model, int level)
            => new string(' ', level * 4) + (CanExpand(model) ? (IsExpanded(model) ? "[-] " : "[+] ") : "");

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            if (HitTest(e.Location).Item is OLVListItem item && CanExpand(item.RowObject)) ToggleExpansion(item.RowObject);
            base.OnMouseDoubleClick(e);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            object m = SelectedObject;
            if (m != null && e.KeyCode == Keys.Right && CanExpand(m)) { Expand(m); e.Handled = true; }
            else if (m != null && e.KeyCode == Keys.Left && IsExpanded(m)) { Collapse(m); e.Handled = true; }
            base.OnKeyDown(e);
        }
    }
}
