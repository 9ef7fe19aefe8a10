' Shows a bound list in a ListView, one row per list item and one column per item property, and
' keeps the rows and the current-item selection in step with the data. Setting the data source or
' display member, or a change of binding context, runs SetupBinding. SetupBinding resolves a
' CurrencyManager from the BindingContext and subscribes to it and to its IBindingList. Those
' events drive BuildColumns, FillItems and single-row edits, each row sitting at its list item's
' index. Position flows both ways, and _selecting stops the echo between them.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms

Public NotInheritable Class BoundListView
    Inherits ListView

    ''' <summary>
    ''' Held by reference; it must be an IList or an IListSource, or Nothing.
    ''' </summary>
    Private _dataSource As Object
    Private _dataSourceChanged As EventHandler
    Private _displayMember As String
    Private _displayMemberChanged As EventHandler
    ''' <summary>
    ''' The manager currently subscribed to; SetupBinding compares a freshly resolved manager to
    ''' this by reference to decide whether to unhook, rehook and rebuild.
    ''' </summary>
    Private _currencyManager As CurrencyManager
    Private _bindingList As IBindingList
    ''' <summary>
    ''' Item properties captured by BuildColumns; column i and subitem i of every row both come from
    ''' entry i.
    ''' </summary>
    Private _properties As PropertyDescriptorCollection
    ''' <summary>
    ''' True while SelectItem changes the selection in code, so OnSelectedIndexChanged does not
    ''' write that change back to the manager.
    ''' </summary>
    Private _selecting As Boolean

    Public Function GetDataSource() As Object
        Return Me._dataSource
    End Function

    Public Sub SetDataSource(ByVal value As Object)
        ' Compared by reference, so passing the same object again does nothing and raises no
        ' event; the type check runs only for a new value.
        If Me._dataSource IsNot value Then
            If value IsNot Nothing AndAlso Not TypeOf value Is IList AndAlso Not TypeOf value Is IListSource Then
                Throw New ArgumentException("The data source must implement IList or IListSource.")
            End If
            Me._dataSource = value
            Me.SetupBinding()
            Me.OnDataSourceChanged(EventArgs.Empty)
        End If
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)> _
    Public Sub AddDataSourceChanged(ByVal handler As EventHandler)
        ' Synchronized locks the instance so concurrent adds and removes cannot lose a handler;
        ' Combine with a Nothing list simply returns the new handler.
        Me._dataSourceChanged = DirectCast([Delegate].Combine(Me._dataSourceChanged, handler), EventHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)> _
    Public Sub RemoveDataSourceChanged(ByVal handler As EventHandler)
        Me._dataSourceChanged = DirectCast([Delegate].Remove(Me._dataSourceChanged, handler), EventHandler)
    End Sub

    Protected Sub OnDataSourceChanged(ByVal e As EventArgs)
        ' Copied to a local so a handler removed on another thread between the test and the call
        ' cannot leave a Nothing delegate to invoke.
        Dim handler As EventHandler = Me._dataSourceChanged
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        End If
    End Sub

    Public Function GetDisplayMember() As String
        Return Me._displayMember
    End Function

    Public Sub SetDisplayMember(ByVal value As String)
        ' VB string comparison treats Nothing and "" as equal, so switching between them neither
        ' rebinds nor raises DisplayMemberChanged.
        If Me._displayMember <> value Then
            Me._displayMember = value
            Me.SetupBinding()
            Me.OnDisplayMemberChanged(EventArgs.Empty)
        End If
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)> _
    Public Sub AddDisplayMemberChanged(ByVal handler As EventHandler)
        Me._displayMemberChanged = DirectCast([Delegate].Combine(Me._displayMemberChanged, handler), EventHandler)
    End Sub

    <MethodImpl(MethodImplOptions.Synchronized)> _
    Public Sub RemoveDisplayMemberChanged(ByVal handler As EventHandler)
        Me._displayMemberChanged = DirectCast([Delegate].Remove(Me._displayMemberChanged, handler), EventHandler)
    End Sub

    Protected Sub OnDisplayMemberChanged(ByVal e As EventArgs)
        Dim handler As EventHandler = Me._displayMemberChanged
        If handler IsNot Nothing Then
            handler.Invoke(Me, e)
        End If
    End Sub

    Protected Overrides Sub OnBindingContextChanged(ByVal e As EventArgs)
        MyBase.OnBindingContextChanged(e)
        Me.SetupBinding()
    End Sub

    Protected Overrides Sub OnParentBindingContextChanged(ByVal e As EventArgs)
        MyBase.OnParentBindingContextChanged(e)
        Me.SetupBinding()
    End Sub

    Private Sub SetupBinding()
        ' Without a BindingContext no manager can be resolved; the two context-change overrides
        ' call back in once one is available.
        If Me.BindingContext Is Nothing Then
            Return
        End If

        Dim manager As CurrencyManager = Nothing
        Dim list As IBindingList = Nothing
        If Me.GetDataSource() IsNot Nothing Then
            ' The display member is passed as the data member path of the BindingContext lookup,
            ' so it picks which list inside the data source is shown, not a property to label
            ' rows.
            manager = DirectCast(Me.BindingContext.Item(Me.GetDataSource(), Me.GetDisplayMember()), CurrencyManager)
            If manager IsNot Nothing Then
                list = TryCast(manager.List, IBindingList)
            End If
        End If

        Dim columnsChanged As Boolean = False
        Dim itemsChanged As Boolean = False

        ' A different manager rebuilds columns; items are refilled when either the manager or its
        ' list changes. If both become Nothing, neither flag is set and the old columns and rows
        ' stay as they are.
        If manager IsNot Me._currencyManager Then
            If Me._currencyManager IsNot Nothing Then
                ' Old handlers are removed first so a replaced manager no longer drives this
                ' control.
                RemoveHandler Me._currencyManager.MetaDataChanged, AddressOf Me.Manager_MetaDataChanged
                RemoveHandler Me._currencyManager.PositionChanged, AddressOf Me.Manager_PositionChanged
                RemoveHandler Me._currencyManager.ItemChanged, AddressOf Me.Manager_ItemChanged
            End If
            Me._currencyManager = manager
            If manager IsNot Nothing Then
                columnsChanged = True
                itemsChanged = True
                AddHandler manager.MetaDataChanged, AddressOf Me.Manager_MetaDataChanged
                AddHandler manager.PositionChanged, AddressOf Me.Manager_PositionChanged
                AddHandler manager.ItemChanged, AddressOf Me.Manager_ItemChanged
            End If
        End If

        If list IsNot Me._bindingList Then
            If Me._bindingList IsNot Nothing Then
                RemoveHandler Me._bindingList.ListChanged, AddressOf Me.BindingList_ListChanged
            End If
            Me._bindingList = list
            If list IsNot Nothing Then
                itemsChanged = True
                AddHandler list.ListChanged, AddressOf Me.BindingList_ListChanged
            End If
        End If

        ' Columns go first because CreateItem sizes each row from the _properties that
        ' BuildColumns stores.
        If columnsChanged Then
            Me.BuildColumns()
        End If
        If itemsChanged Then
            Me.FillItems()
        End If
    End Sub

    Private Sub BuildColumns()
        Me._properties = Me._currencyManager.GetItemProperties()
        Me.Columns.Clear()
        Dim name As String
        For i As Integer = 0 To Me._properties.Count - 1
            name = Me._properties(i).Name
            Me.Columns.Add(name, 0, HorizontalAlignment.Left)
            ' A width of -2 asks the ListView to size the column to its header text, with the last
            ' column stretched to fill the remaining width.
            Me.Columns(i).Width = -2
        Next
        Me.Columns(0).Width = -2
    End Sub

    Private Sub FillItems()
        ' Redrawing is suspended while every row is replaced; the Finally makes sure EndUpdate
        ' runs even if reading a value throws.
        Me.BeginUpdate()
        Try
            Me.Items.Clear()
            Dim list As IList = Me._currencyManager.List
            Dim count As Integer = list.Count
            ' Rows are added in list order, so row i shows list item i; the ListChanged handlers
            ' and the position sync rely on that match.
            For i As Integer = 0 To count - 1
                Me.Items.Add(Me.CreateItem(list(i)))
            Next
            Dim position As Integer = Me._currencyManager.Position
            ' -1 means the manager has no current item, so nothing is selected.
            If position <> -1 Then
                Me.SelectItem(position)
            End If
        Finally
            Me.EndUpdate()
        End Try
    End Sub

    Private Function CreateItem(ByVal item As Object) As ListViewItem
        Dim values(Me._properties.Count - 1) As String
        For i As Integer = 0 To values.Length - 1
            ' Convert.ToString turns a Nothing value into an empty string, so such fields show as
            ' blank cells.
            values(i) = Convert.ToString(Me._properties(i).GetValue(item))
        Next
        Return New ListViewItem(values)
    End Function

    Private Sub BindingList_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        Select Case e.ListChangedType
            Case ListChangedType.Reset
                Me.FillItems()
            Case ListChangedType.ItemChanged
                ' Only the row at NewIndex is rebuilt, from the item now at that list index.
                Dim changedItem As Object = Me._currencyManager.List(e.NewIndex)
                Me.BeginUpdate()
                Me.Items(e.NewIndex) = Me.CreateItem(changedItem)
                Me.EndUpdate()
            Case ListChangedType.ItemAdded
                Dim addedItem As Object = Me._currencyManager.List(e.NewIndex)
                Dim rowView As DataRowView = TryCast(addedItem, DataRowView)
                ' A DataRowView that is still IsNew is a row being added but not yet committed; it
                ' gets no row here.
                If rowView IsNot Nothing AndAlso rowView.IsNew Then
                    Exit Select
                End If
                Me.BeginUpdate()
                Me.Items.Insert(e.NewIndex, Me.CreateItem(addedItem))
                Me.EndUpdate()
            Case ListChangedType.ItemDeleted
                ' Skips an index with no row: with 3 rows shown, a deleted index of 3 (such as a
                ' pending new row that never got a row) removes nothing.
                If e.NewIndex < Me.Items.Count Then
                    Me.Items.RemoveAt(e.NewIndex)
                End If
            Case ListChangedType.ItemMoved
                Me.BeginUpdate()
                ' The existing ListViewItem is moved rather than recreated: taken out at OldIndex,
                ' then inserted at NewIndex.
                Dim movedItem As ListViewItem = Me.Items(e.OldIndex)
                Me.Items.RemoveAt(e.OldIndex)
                Me.Items.Insert(e.NewIndex, movedItem)
                Me.EndUpdate()
            ' Any change to the item properties can change the columns, so columns and all rows
            ' are rebuilt.
            Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorDeleted, ListChangedType.PropertyDescriptorChanged
                Me.BuildColumns()
                Me.FillItems()
        End Select
    End Sub

    Private Sub Manager_MetaDataChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.BuildColumns()
        Me.FillItems()
    End Sub

    Private Sub Manager_PositionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Me.SelectItem(Me._currencyManager.Position)
    End Sub

    Private Sub SelectItem(ByVal index As Integer)
        ' Re-entry is ignored, and clearing SelectedItems below raises SelectedIndexChanged, which
        ' the flag keeps from moving the manager.
        If Me._selecting Then
            Return
        End If
        Me._selecting = True
        Me.SelectedItems.Clear()
        ' A -1 or out-of-range index, such as position 5 with 3 rows, leaves nothing selected.
        If index >= 0 AndAlso Me.Items.Count > index Then
            Dim item As ListViewItem = Me.Items(index)
            item.Selected = True
            item.EnsureVisible()
        End If
        Me._selecting = False
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        MyBase.OnSelectedIndexChanged(e)
        If Not Me._selecting AndAlso Me.SelectedIndices.Count > 0 AndAlso Me._currencyManager IsNot Nothing Then
            ' With several rows selected the first selected index becomes the position; an empty
            ' selection leaves the position as it was.
            Me._currencyManager.Position = Me.SelectedIndices(0)
        End If
    End Sub

    Private Sub Manager_ItemChanged(ByVal sender As Object, ByVal e As ItemChangedEventArgs)
        ' Only Index -1, which the manager uses for a change to the whole list, is handled here;
        ' single-item changes arrive through ListChanged.
        If e.Index <> -1 Then
            Return
        End If
        ' The manager may now hold a different list object, so ListChanged is moved to it before
        ' refilling, and later row edits then come from that list.
        If Not Object.ReferenceEquals(Me._bindingList, Me._currencyManager.List) Then
            If Me._bindingList IsNot Nothing Then
                RemoveHandler Me._bindingList.ListChanged, AddressOf Me.BindingList_ListChanged
            End If
            Me._bindingList = TryCast(Me._currencyManager.List, IBindingList)
            If Me._bindingList IsNot Nothing Then
                AddHandler Me._bindingList.ListChanged, AddressOf Me.BindingList_ListChanged
            End If
        End If
        Me.FillItems()
    End Sub

End Class
