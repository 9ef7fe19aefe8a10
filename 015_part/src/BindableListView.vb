#Region " Options & Imports "

Option Strict On
Option Explicit On

Imports System.ComponentModel

#End Region

''' <summary>
''' Shows the items of an IList or IListSource data source in a ListView, found through the form's
''' BindingContext: each property descriptor reported by the CurrencyManager becomes a column, and
''' each list element becomes a row of string values. Setting the data source or data member, or a
''' change of binding context, runs RebindData. RebindData moves event handlers onto the current
''' CurrencyManager and IBindingList, then rebuilds the columns and rows. List change events update
''' single rows where they can. Selection and the CurrencyManager position follow each other in both
''' directions, and the settingPosition flag stops the resulting feedback loop.
''' </summary>
Public NotInheritable Class BindableListView : Inherits System.Windows.Forms.ListView

    Public Sub New()
        MyBase.New()
    End Sub

#Region " DataSource "

    Private _dataSource As Object
    Public Function GetDataSource() As Object

        Return _dataSource

    End Function
    Public Sub SetDataSource(ByVal value As Object)

        If _dataSource IsNot value Then

            ' Nothing is accepted and unbinds the control. Any other value lacking both interfaces
            ' throws before the field is assigned, so a rejected value leaves the old binding in
            ' place.
            If (value IsNot Nothing) AndAlso Not (TypeOf value Is IList) AndAlso Not (TypeOf value Is IListSource) Then Throw New ArgumentException("Data source must implement IList or IListSource")
            _dataSource = value
            ' Rebinding runs before the event is raised, so DataSourceChanged handlers already see
            ' the new columns and rows.
            RebindData()
            OnDataSourceChanged(EventArgs.Empty)

        End If

    End Sub

    Public Event DataSourceChanged As EventHandler
    Protected Sub OnDataSourceChanged(ByVal e As EventArgs)

        RaiseEvent DataSourceChanged(Me, e)

    End Sub

#End Region

#Region " DataMember "

    Private _dataMember As String
    Public Function GetDataMember() As String

        Return _dataMember

    End Function
    Public Sub SetDataMember(ByVal value As String)

        ' VB string comparison treats Nothing and "" as equal, so switching between those two
        ' values does not rebind.
        If _dataMember <> value Then

            _dataMember = value
            RebindData()
            OnDataMemberChanged(EventArgs.Empty)

        End If

    End Sub

    Public Event DataMemberChanged As EventHandler
    Protected Sub OnDataMemberChanged(ByVal e As EventArgs)

        RaiseEvent DataMemberChanged(Me, e)

    End Sub

#End Region

#Region " Data Binding "

    ''' <summary>
    ''' Properties is filled by SetColumns and read by GetLVI, so columns must be set before any row
    ''' is built. settingPosition is true only while SetPosition is changing the selection.
    ''' </summary>
    Private cm As CurrencyManager
    Private BindingList As IBindingList
    Private Properties As PropertyDescriptorCollection
    Private settingPosition As Boolean

    Protected Overloads Overrides Sub OnBindingContextChanged(ByVal e As System.EventArgs)

        MyBase.OnBindingContextChanged(e)
        RebindData()

    End Sub

    Protected Overrides Sub OnParentBindingContextChanged(ByVal e As EventArgs)

        MyBase.OnParentBindingContextChanged(e)
        RebindData()

    End Sub

    Private Sub RebindData()

        ' With no BindingContext no manager can be looked up. The method returns without touching
        ' any handlers, and a later OnBindingContextChanged binds again.
        If Me.BindingContext Is Nothing Then Exit Sub

        ' Find new CurrencyManager and BindingList.
        Dim tmpCm As CurrencyManager = Nothing
        Dim tmpBindingList As IBindingList = Nothing
        If Me.GetDataSource Is Nothing = False Then

            ' Get tmpCm from BindingContext.
            tmpCm = DirectCast(Me.BindingContext(Me.GetDataSource, Me.GetDataMember), CurrencyManager)

            ' Get tmpBindingList.
            If tmpCm Is Nothing = False Then tmpBindingList = TryCast(tmpCm.List, IBindingList)

        End If

        ' Set changed event handlers.
        Dim rebindItems As Boolean = False
        Dim changedBindingList As Boolean = False
        ' Handlers move only when the manager instance changes. Columns are rebuilt only when a
        ' new non-null manager is attached; detaching to Nothing clears the items and columns
        ' instead.
        If Not (tmpCm Is Me.cm) Then
            ' If cm was set, remove event handlers.
            If Me.cm IsNot Nothing Then

                RemoveHandler cm.MetaDataChanged, AddressOf cm_ListChanged
                RemoveHandler cm.PositionChanged, AddressOf cm_PositionChanged
                RemoveHandler cm.ItemChanged, AddressOf cm_ItemChanged
                If tmpCm Is Nothing Then
                    Me.Items.Clear()
                    Me.Columns.Clear()
                End If

            End If
            Me.cm = tmpCm
            ' If cm is being set, add event handlers.
            If tmpCm IsNot Nothing Then

                rebindItems = True
                changedBindingList = True
                AddHandler tmpCm.MetaDataChanged, AddressOf cm_ListChanged
                AddHandler tmpCm.PositionChanged, AddressOf cm_PositionChanged
                AddHandler tmpCm.ItemChanged, AddressOf cm_ItemChanged

            End If
        End If
        ' The list is tracked apart from the manager. A new list alone rebuilds the rows but keeps
        ' the columns.
        If Not Object.ReferenceEquals(tmpBindingList, Me.BindingList) Then
            ' If BindingList is being removed, remove event handlers.
            If Me.BindingList IsNot Nothing Then

                RemoveHandler BindingList.ListChanged, AddressOf BindingList_ListChanged

            End If
            Me.BindingList = tmpBindingList
            ' If BindingList is being set, add event handlers.
            If tmpBindingList IsNot Nothing Then
                changedBindingList = True
                AddHandler tmpBindingList.ListChanged, AddressOf BindingList_ListChanged
            End If
        End If

        ' Update the list.
        If rebindItems Then SetColumns()
        If changedBindingList Then Me.RebindItems()

    End Sub

    ''' <summary>
    ''' Every column is named after a descriptor in descriptor order, so column index i matches
    ''' value index i in GetLVI. A width of -2 sizes each column to fit its header.
    ''' </summary>
    Private Sub SetColumns()

        Properties = cm.GetItemProperties

        Dim columnHeaders(Properties.Count - 1) As ColumnHeader
        Me.Columns.Clear()
        For i As Integer = 0 To Properties.Count - 1
            Dim propertyName As String = Properties(i).Name
            Me.Columns.Add(propertyName, 0, HorizontalAlignment.Left)
            Me.Columns(i).Width = -2
        Next
        Me.Columns(0).Width = -2

    End Sub

    ''' <summary>
    ''' Rebuilds every row in list order, so ListView index equals list index, which the single-row
    ''' handlers and the position sync rely on. Try/Finally ensures EndUpdate always runs, even if a
    ''' property getter throws.
    ''' </summary>
    Private Sub RebindItems()

        Me.BeginUpdate()
        Try

            Me.Items.Clear()
            Dim list As IList = cm.List
            Dim x As Integer = list.Count
            For i As Integer = 0 To list.Count - 1
                Me.Items.Add(GetLVI(list.Item(i)))
            Next i
            Dim pos As Integer = cm.Position
            ' A position of -1 means there is no current item, so nothing is selected.
            If Not (pos = -1) Then SetPosition(pos)

        Finally
            Me.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Builds one string per descriptor. For example, an item with Name "Ann" and Age 30 becomes
    ''' the row {"Ann", "30"}. Convert.ToString turns Nothing into an empty string.
    ''' </summary>
    Private Function GetLVI(ByVal value As Object) As ListViewItem

        Dim values(Properties.Count - 1) As String
        For i As Integer = 0 To values.Length - 1

            values(i) = Convert.ToString(Properties(i).GetValue(value))

        Next i

        Return New ListViewItem(values)

    End Function

    Private Sub BindingList_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)

        Select Case e.ListChangedType

            Case ListChangedType.Reset
                Me.RebindItems()

            Case ListChangedType.ItemAdded
                Dim row As Object = cm.List.Item(e.NewIndex)
                Dim rowView As System.Data.DataRowView = TryCast(row, System.Data.DataRowView)
                ' A DataRowView still in the IsNew state, as produced by AddNew, gets no row at
                ' this point.
                If rowView IsNot Nothing AndAlso rowView.IsNew Then Exit Sub
                Me.BeginUpdate()
                Me.Items.Insert(e.NewIndex, GetLVI(row))
                Me.EndUpdate()

            Case ListChangedType.ItemDeleted

                ' The bounds check skips deletes at an index with no matching row, such as a new
                ' row that was never inserted.
                If e.NewIndex < Me.Items.Count Then Me.Items.RemoveAt(e.NewIndex)

            Case ListChangedType.ItemChanged
                Dim row As Object = cm.List.Item(e.NewIndex)
                Me.BeginUpdate()
                Me.Items.Item(e.NewIndex) = GetLVI(row)
                Me.EndUpdate()

            ' Removing first and then inserting at NewIndex leaves the rows in the list's final
            ' order.
            Case ListChangedType.ItemMoved
                Me.BeginUpdate()
                Dim lvi As ListViewItem = Me.Items.Item(e.OldIndex)
                Me.Items.RemoveAt(e.OldIndex)
                Me.Items.Insert(e.NewIndex, lvi)
                Me.EndUpdate()

            Case ListChangedType.PropertyDescriptorAdded, ListChangedType.PropertyDescriptorDeleted, ListChangedType.PropertyDescriptorChanged
                SetColumns()
                RebindItems()

        End Select

    End Sub

    Private Sub cm_ListChanged(ByVal sender As Object, ByVal e As EventArgs)

        SetColumns()
        RebindItems()

    End Sub

    Private Sub cm_PositionChanged(ByVal sender As Object, ByVal e As EventArgs)

        SetPosition(cm.Position)

    End Sub

    Private Sub SetPosition(ByVal position As Integer)

        ' Selecting an item raises OnSelectedIndexChanged. The flag keeps that event from writing
        ' back to cm.Position and from entering this method again.
        If settingPosition Then Exit Sub
        settingPosition = True
        Me.SelectedItems.Clear()
        ' A position past the last row, for example 5 with 3 rows, leaves nothing selected.
        If Me.Items.Count > position Then
            Dim lvi As ListViewItem = Me.Items.Item(position)
            lvi.Selected = True
            lvi.EnsureVisible()
        End If
        settingPosition = False

    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)

        MyBase.OnSelectedIndexChanged(e)
        ' Only selections made outside SetPosition move cm.Position, and with several items
        ' selected the first selected index wins. Clearing the selection leaves the position
        ' unchanged.
        If settingPosition = False AndAlso Me.SelectedIndices.Count > 0 Then

            If Me.cm IsNot Nothing Then
                Me.cm.Position = Me.SelectedIndices.Item(0)
            End If

        End If

    End Sub

    Private Sub cm_ItemChanged(ByVal sender As Object, ByVal e As ItemChangedEventArgs)

        ' Per the check below, an index of -1 rechecks the list identity and rebuilds the rows,
        ' but the columns are left as they are.
        If e.Index = -1 Then

            ' The schema for the DataSource changed. Check for a new IBindingList.
            If Not Object.ReferenceEquals(BindingList, cm.List) Then

                If BindingList IsNot Nothing Then RemoveHandler BindingList.ListChanged, AddressOf BindingList_ListChanged
                BindingList = TryCast(cm.List, IBindingList)
                If BindingList IsNot Nothing Then AddHandler BindingList.ListChanged, AddressOf BindingList_ListChanged

            End If
            RebindItems()

        End If

    End Sub

#End Region

End Class
