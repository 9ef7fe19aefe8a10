/*
 * Binds a ListView to a list data source through the control's BindingContext. Setting the data
 * source or display member, or a change of binding context, runs UpdateBinding, which looks up the
 * CurrencyManager and its IBindingList, moves event handlers to them and rebuilds columns and rows
 * as needed. Columns come from the manager's item properties, one per property, and each row holds
 * those properties' values as strings in the same order. List, metadata and position events then
 * update rows in place or rebuild them, and selection follows the manager's Position in both
 * directions, guarded by the selecting flag.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.ComponentModel;

public sealed class DataBoundListView : ListView
{
    private object dataSource;
    private EventHandler dataSourceChanged;
    private string displayMember;
    private EventHandler displayMemberChanged;

    private CurrencyManager currencyManager = null;
    private IBindingList bindingList = null;
    private PropertyDescriptorCollection properties;
    /// <summary>
    /// True while SelectPosition changes the selection, so OnSelectedIndexChanged does not write
    /// that selection back into the manager's Position.
    /// </summary>
    private bool selecting = false;

    public Object GetDataSource() {
        return dataSource;
    }
    public void SetDataSource(Object value) {
        // Only a different reference rebinds; null is accepted and detaches the events from the
        // previous manager and list.
        if (dataSource != value) {
            if ((null != value) &&
                (!(value is IList)) &&
                (!(value is IListSource))) {
                throw new ArgumentException("Data source must be IList or IListSource");
            }
            dataSource = value;
            UpdateBinding();
            OnDataSourceChanged(EventArgs.Empty);
        }
    }

    public void AddDataSourceChanged(EventHandler h) {
        // Lock-free add: combines h into a snapshot and publishes it with CompareExchange,
        // retrying whenever another thread replaced the field in between, so concurrent adds and
        // removes are not lost.
        EventHandler oldHandler, handler = dataSourceChanged;
        do {
            oldHandler = handler;
            EventHandler newHandler = (EventHandler)Delegate.Combine(oldHandler, h);
            handler = System.Threading.Interlocked.CompareExchange(ref dataSourceChanged, newHandler, oldHandler);
        }
        while (handler != oldHandler);
    }
    public void RemoveDataSourceChanged(EventHandler h) {
        // Same retry loop as AddDataSourceChanged, removing h instead of combining it.
        EventHandler oldHandler, handler = dataSourceChanged;
        do {
            oldHandler = handler;
            EventHandler newHandler = (EventHandler)Delegate.Remove(oldHandler, h);
            handler = System.Threading.Interlocked.CompareExchange(ref dataSourceChanged, newHandler, oldHandler);
        }
        while (handler != oldHandler);
    }
    protected void OnDataSourceChanged(EventArgs e) {
        if (dataSourceChanged != null) {
            dataSourceChanged(this, e);
        }
    }

    public String GetDisplayMember() {
        return displayMember;
    }
    /// <summary>
    /// The display member is passed as the data member in the BindingContext lookup, so changing it
    /// selects a different CurrencyManager.
    /// </summary>
    public void SetDisplayMember(String value) {
        if (displayMember != value) {
            displayMember = value;
            UpdateBinding();
            OnDisplayMemberChanged(EventArgs.Empty);
        }
    }

    public void AddDisplayMemberChanged(EventHandler h) {
        EventHandler oldHandler, handler = displayMemberChanged;
        do {
            oldHandler = handler;
            EventHandler newHandler = (EventHandler)Delegate.Combine(oldHandler, h);
            handler = System.Threading.Interlocked.CompareExchange(ref displayMemberChanged, newHandler, oldHandler);
        }
        while (handler != oldHandler);
    }
    public void RemoveDisplayMemberChanged(EventHandler h) {
        EventHandler oldHandler, handler = displayMemberChanged;
        do {
            oldHandler = handler;
            EventHandler newHandler = (EventHandler)Delegate.Remove(oldHandler, h);
            handler = System.Threading.Interlocked.CompareExchange(ref displayMemberChanged, newHandler, oldHandler);
        }
        while (handler != oldHandler);
    }
    protected void OnDisplayMemberChanged(EventArgs e) {
        if (displayMemberChanged != null) {
            displayMemberChanged(this, e);
        }
    }

    /// <summary>
    /// The binding context changes when one is assigned or the control gets a parent; both paths
    /// rebind against the new context.
    /// </summary>
    protected override void OnBindingContextChanged(EventArgs e) {
        base.OnBindingContextChanged(e);
        UpdateBinding();
    }
    protected override void OnParentBindingContextChanged(EventArgs e) {
        base.OnParentBindingContextChanged(e);
        UpdateBinding();
    }

    private void UpdateBinding() {
        // Without a BindingContext no manager can be looked up, so the call does nothing until one
        // of the context-change overrides runs it again.
        if (this.BindingContext != null) {
            // get currency manager for this list
            CurrencyManager newCurrencyManager = null;
            IBindingList newBindingList = null;
            if (GetDataSource() != null) {
                newCurrencyManager = (CurrencyManager)this.BindingContext[GetDataSource(), GetDisplayMember()];
                if (newCurrencyManager != null) {
                    // Stays null when the manager's list does not implement IBindingList; then
                    // only the manager's own events drive updates.
                    newBindingList = newCurrencyManager.List as IBindingList;
                }
            }

            bool newCmOrList = false;
            bool refillItems = false;
            // Old handlers are removed before the new manager is hooked, so a replaced manager no
            // longer calls into this control.
            if (newCurrencyManager != currencyManager) {
                if (currencyManager != null) {
                    // Removing a freshly created delegate works because delegates compare equal by
                    // target and method.
                    currencyManager.MetaDataChanged     -= new EventHandler(OnMetaDataChanged);
                    currencyManager.PositionChanged     -= new EventHandler(OnPositionChanged);
                    currencyManager.ItemChanged         -= new ItemChangedEventHandler(OnItemChanged);
                }
                currencyManager = newCurrencyManager;
                if (newCurrencyManager != null) {
                    newCmOrList = true;
                    refillItems = true;
                    currencyManager.MetaDataChanged     += new EventHandler(OnMetaDataChanged);
                    currencyManager.PositionChanged     += new EventHandler(OnPositionChanged);
                    currencyManager.ItemChanged         += new ItemChangedEventHandler(OnItemChanged);
                }
            }
            // The list is tracked apart from the manager because the same manager can expose a new
            // list; its ListChanged events feed OnListChanged.
            if (newBindingList != bindingList) {
                if (bindingList != null) {
                    bindingList.ListChanged         -= new ListChangedEventHandler(OnListChanged);
                }
                bindingList = newBindingList;
                if (newBindingList != null) {
                    refillItems = true;
                    newBindingList.ListChanged += new ListChangedEventHandler(OnListChanged);
                }
            }

            // Columns are rebuilt only when the manager changed; a new list on the same manager
            // only refills rows against the cached properties.
            if (newCmOrList) {
                CreateColumns();
            }
            if (refillItems) {
                FillItems();
            }
        }
    }

    private void CreateColumns() {
        // Cached for CreateItem, which needs them before any row is built.
        properties = currencyManager.GetItemProperties();
        int numProps = properties.Count;
        // delete existing columns
        Columns.Clear();
        for (int i = 0; i < properties.Count; ++i) {
            String propName = properties[i].Name;
            Columns.Add(propName, 0, HorizontalAlignment.Left);
            // Width -2 asks the ListView to size the column to fit its header.
            Columns[i].Width = -2;
        }
        // Indexes column 0 directly, so the manager must expose at least one item property.
        Columns[0].Width = -2;
    }

    private void FillItems() {
        // EndUpdate sits in finally so painting resumes even if reading an item throws.
        BeginUpdate();
        try {
            Items.Clear();
            IList roItems = currencyManager.List;
            int numItems = roItems.Count;
            for (int i = 0; i < numItems; ++i) {
                Items.Add(CreateItem(roItems[i]));
            }
            // Items.Clear dropped the selection, so the current row is selected again; Position -1
            // means there is no current item and nothing is selected.
            int pos = currencyManager.Position;
            if (pos != -1) {
                SelectPosition(pos);
            }
        } finally {
            EndUpdate();
        }
    }

    private ListViewItem CreateItem(Object o) {
        int numProps = properties.Count;
        String[] subItems = new String[numProps];
        for (int i = 0; i < subItems.Length; ++i) {
            // Convert.ToString turns null and DBNull into an empty string; for values 7 and null
            // the subitems are "7" and "".
            subItems[i] = Convert.ToString(properties[i].GetValue(o));
        }

        ListViewItem newItem = new ListViewItem(subItems);
        return newItem;
    }

    private void OnListChanged(Object sender, ListChangedEventArgs e) {
        switch (e.ListChangedType) {
            case ListChangedType.Reset:
                FillItems();
                break;
            case ListChangedType.ItemChanged: {
                    // Reads from the manager's list at the event's index, relying on list
                    // positions and ListView rows sharing indices.
                    Object o = currencyManager.List[e.NewIndex];
                    BeginUpdate();
                    Items[e.NewIndex] = CreateItem(o);
                    EndUpdate();
                }
                break;
            case ListChangedType.ItemAdded: {
                    Object o = currencyManager.List[e.NewIndex];
                    // A DataRowView still being added (IsNew) is not shown as a row at this point.
                    System.Data.DataRowView drv = o as System.Data.DataRowView;
                    if ((drv != null) && (drv.IsNew)) {
                        break;
                    }
                    BeginUpdate();
                    Items.Insert(e.NewIndex, CreateItem(o));
                    EndUpdate();
                }
                break;
            case ListChangedType.ItemDeleted:
                // The bounds check covers deletions of rows this control never inserted, such as a
                // skipped new DataRowView.
                if (e.NewIndex < Items.Count) {
                    Items.RemoveAt(e.NewIndex);
                }
                break;
            case ListChangedType.ItemMoved:
                BeginUpdate();
                // Moves the existing ListViewItem instead of rebuilding it: OldIndex 0 and
                // NewIndex 2 remove the first row, then insert it at index 2 of the shortened
                // collection.
                ListViewItem toMove = Items[e.OldIndex];
                Items.RemoveAt(e.OldIndex);
                Items.Insert(e.NewIndex, toMove);
                EndUpdate();
                break;
            case ListChangedType.PropertyDescriptorAdded:
            case ListChangedType.PropertyDescriptorDeleted:
            case ListChangedType.PropertyDescriptorChanged:
                // A schema change invalidates both the columns and every row's subitems, so both
                // are rebuilt.
                CreateColumns();
                FillItems();
                break;
        }
    }

    private void OnMetaDataChanged(Object sender, EventArgs e) {
        CreateColumns();
        FillItems();
    }

    private void OnPositionChanged(Object sender, EventArgs e) {
        // Mirrors the manager's current position as the ListView selection.
        SelectPosition(currencyManager.Position);
    }

    private void SelectPosition(int pos) {
        // Clearing and setting Selected raise OnSelectedIndexChanged; the flag stops those
        // intermediate changes from being pushed back into the manager.
        if (!selecting) {
            selecting = true;
            SelectedItems.Clear();
            // Out-of-range positions, including -1, leave the selection empty.
            if ((pos >= 0) && (Items.Count > pos)) {
                ListViewItem newItem = Items[pos];
                newItem.Selected = true;
                newItem.EnsureVisible();
            }
            selecting = false;
        }
    }

    protected override void OnSelectedIndexChanged(EventArgs e) {
        base.OnSelectedIndexChanged(e);
        if ((!selecting) && (SelectedIndices.Count > 0) && (currencyManager != null)) {
            // With several rows selected, the first selected index becomes the current position.
            currencyManager.Position = SelectedIndices[0];
        }
    }

    private void OnItemChanged(Object sender, ItemChangedEventArgs e) {
        // Index -1 marks a change to the whole list; other indices are ignored here.
        if (e.Index == -1) {
            // the whole list has changed
            if (! object.ReferenceEquals(bindingList, currencyManager.List)) {
                if (bindingList != null) {
                    bindingList.ListChanged -= new ListChangedEventHandler(OnListChanged);
                }
                bindingList = currencyManager.List as IBindingList;
                if (bindingList != null) {
                    bindingList.ListChanged += new ListChangedEventHandler(OnListChanged);
                }
            }
            FillItems();
        }
    }
}
