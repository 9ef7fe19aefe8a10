' A modal picker that shows a tree of PBX groups and PBXs read from SQL Server and returns the IDs
' the user chose, either by row selection or by checkboxes. GetItems wires the ObjectListView
' callbacks, loads the root nodes, expands everything and then blocks in ShowDialog. Children load
' lazily through ChildrenGetter, each time on a new connection. ItemsList is both input and
' output. The caller's preselected IDs must be in it before GetItems so expansion can mark them.
' It is then replaced by an empty list that cmdOK_Click fills.
Imports BrightIdeasSoftware
Imports System.ComponentModel

Namespace QuataRo.Dialogs.Obneren
Public Class frmSelectActivePBX

    Public Property LastSelectedItem As Integer = 0
    Public Property NodesOnly As Boolean = False
    Public Property Multiselect As Boolean = False
    Public Property SelectCheckboxes As Boolean = False
    ''' <summary>
    ''' Raised before results are collected; a handler that sets Cancel keeps the dialog open with
    ''' ItemsList untouched.
    ''' </summary>
    Public Event OKPressed(ByVal sender As Object, ByVal e As CancelEventArgs)
    ''' <summary>
    ''' In selection mode, the last loaded child whose ID is in ItemsList; GetItems selects and
    ''' scrolls to it after expansion.
    ''' </summary>
    Private selectedNode As PBXNodePresenter = Nothing
    Public Enum EnumSQLConnectionType
        ADONET
        ADO
    End Enum

    ''' <summary>
    ''' Typed wrapper over lstEquipment, used for typed check-state callbacks and for reading
    ''' checked and selected objects.
    ''' </summary>
    Private treeView As TypedObjectListView(Of PBXNodePresenter)

    Public ItemsList As List(Of Integer)

    Public Function GetItems(ByVal ConnectionString As String, ByVal ConnectionType As EnumSQLConnectionType) As List(Of Integer)
        ' Virtual mode is switched off only around the CheckBoxes change and restored right after.
        lstEquipment.VirtualMode = False
        If Not SelectCheckboxes Then lstEquipment.CheckBoxes = False
        lstEquipment.VirtualMode = True

        treeView = New TypedObjectListView(Of PBXNodePresenter)(lstEquipment)
        lstEquipment.CanExpandGetter = AddressOf CanExpandEvent
        ' Runs for each node being expanded: opens its own connection, fetches that node's
        ' children and wraps them as presenters. It also applies the caller's preselection, so it
        ' relies on ItemsList still holding the caller's IDs at that moment.
        lstEquipment.ChildrenGetter = Function(robject)
                                          Dim objects As ArrayList

                                          Using db As New SqlClient.SqlConnection(ConnectionString)
                                              db.Open()
                                              objects = New ArrayList

                                              Dim q As New SecondaryConnection(db)
                                              For Each item In q.GetChildNodeList(New PbxNodeSummary(CType(robject, PBXNodePresenter).ID))
                                                  Dim b As PBXNodePresenter = PBXNodePresenter.FromObject(item)
                                                  ' Checkbox mode marks every preselected child as
                                                  ' checked; otherwise a matching child becomes
                                                  ' selectedNode, so with several matches the last one
                                                  ' loaded wins.
                                                  If Me.SelectCheckboxes AndAlso Not Me.ItemsList Is Nothing Then
                                                      If Me.ItemsList.Contains(b.ID) Then
                                                          b.IsChecked = True
                                                      End If
                                                  ElseIf Not Me.ItemsList Is Nothing AndAlso Me.ItemsList.Contains(b.ID) Then
                                                      selectedNode = b
                                                  End If
                                                  objects.Add(b)
                                              Next
                                          End Using

                                          Return objects

                                      End Function
        treeView.CheckStateGetter = AddressOf GetCheckStateEvent
        treeView.CheckStatePutter = AddressOf SetCheckStateEvent
        ' Returns an image key, which must match one of the two keys added to imlIcons below.
        treeView.GetColumn(0).ImageGetter = Function(f) If(f.NodeType = PBXNodePresenter.NodeKind.GROUP, "PBXFolder", "PBX")
        ' Rebuilt on every call so exactly the two keys the ImageGetter returns are present.
        Me.imlIcons.Images.Clear()
        Me.imlIcons.Images.Add("PBXFolder", ImageResources.GetGroupImage())
        Me.imlIcons.Images.Add("PBX", ImageResources.GetPbxImage())

        ' Only root nodes are loaded eagerly here; their descendants come from ChildrenGetter.
        Using db As New SqlClient.SqlConnection(ConnectionString)
            db.Open()
            Dim PBX As New PrimaryConnection(db)
            Dim folderList As New List(Of PBXNodePresenter)

            For Each PBXNode As PbxNodeSummary In PBX.GetRootNodeList
                Dim nodePresenter = PBXNodePresenter.FromObject(PBXNode)
                folderList.Add(nodePresenter)
            Next
            lstEquipment.SetObjects(folderList)

        End Using
        ' Expanding every expandable branch forces ChildrenGetter to run for each group, which
        ' applies the preselection; this must happen before ItemsList is reset below.
        lstEquipment.ExpandAll()

        ' Selects and reveals the preselected node, then runs the click handler so the OK button
        ' state reflects that selection.
        If Not SelectCheckboxes And Not selectedNode Is Nothing Then
            lstEquipment.SelectObject(selectedNode)
            lstEquipment.EnsureModelVisible(selectedNode)

            Me.lstEquipment_Click(Nothing, EventArgs.Empty)
        End If

        ' Defaults to Cancel so closing the window by any other route counts as cancelled.
        Me.DialogResult = DialogResult.Cancel

        ' Fresh empty list: if the user cancels, the caller gets an empty list back.
        ItemsList = New List(Of Integer)

        Me.ShowDialog()
        Return ItemsList
    End Function

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim args As New CancelEventArgs(False)
        ' cmdOK_Click is also called directly from double-click and Enter, so the Enabled check
        ' keeps those paths under the same rules as the button.
        If Not Me.cmdOK.Enabled Then Exit Sub
        RaiseEvent OKPressed(Me, args)
        If args.Cancel Then Exit Sub

        ' In checkbox mode NodesOnly decides which kind is returned. For example, with NodesOnly
        ' False, checking group 5 with PBX children 7 and 8 returns {7, 8} but not 5.
        If Me.SelectCheckboxes Then
            For Each item As PBXNodePresenter In treeView.CheckedObjects
                If (item.NodeType = PBXNodePresenter.NodeKind.GROUP And Me.NodesOnly) Then
                    ItemsList.Add(item.ID)
                ElseIf (item.NodeType = PBXNodePresenter.NodeKind.PBX And (Not Me.NodesOnly)) Then
                    ItemsList.Add(item.ID)
                End If
            Next
        Else
            For Each item As PBXNodePresenter In treeView.SelectedObjects
                ItemsList.Add(item.ID)
            Next
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub lstEquipment_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstEquipment.Click,
                                                                                                                      lstEquipment.ItemActivate,
                                                                                                                      lstEquipment.SelectionChanged
        ' OK is enabled only with a row selected. It stays disabled when a group is selected in
        ' plain selection mode without NodesOnly, or when checkbox mode has nothing checked. E.g.
        ' NodesOnly False, no checkboxes: a group gives disabled, a PBX gives enabled.
        If lstEquipment.SelectedObject IsNot Nothing AndAlso Not (treeView.SelectedObject.NodeType = PBXNodePresenter.NodeKind.GROUP AndAlso Not Me.NodesOnly AndAlso Not SelectCheckboxes) AndAlso Not (SelectCheckboxes And treeView.CheckedObjects.Count = 0) Then

            Me.cmdOK.Enabled = True
        Else
            Me.cmdOK.Enabled = False
        End If
    End Sub


    Private Sub lstEquipment_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles lstEquipment.DoubleClick
        ' Double-click confirms only in selection mode; in checkbox mode it does nothing here.
        If Not SelectCheckboxes AndAlso (lstEquipment.SelectedObject IsNot Nothing) Then
            Me.cmdOK_Click(eventSender, eventArgs)
        End If
    End Sub

    Private Sub frmSelectActivePBX_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        lstEquipment.Focus()
    End Sub

    Private Sub SourceForm_KeyDown(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles lstEquipment.KeyDown
        ' Enter confirms in selection mode and toggles the selected row's check in checkbox mode.
        If eventArgs.KeyCode = Keys.Enter Then
            If (Not SelectCheckboxes) AndAlso (lstEquipment.SelectedObject IsNot Nothing) Then
                cmdOK_Click(eventSender, eventArgs)
            ElseIf lstEquipment.SelectedObject IsNot Nothing Then
                lstEquipment.ToggleCheckObject(lstEquipment.SelectedObject)
            End If
        End If
    End Sub


    Private Sub txtSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtSearch.TextChanged
        FilterList(lstEquipment, txtSearch.Text)
    End Sub

    Private Sub FilterList(ByVal olv As ObjectListView, ByVal txt As String)
        FilterList(olv, txt, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    Private Sub FilterList(ByVal olv As ObjectListView, ByVal txt As String, ByVal comparisonType As StringComparison)
        Dim filter As TextMatchFilter = Nothing
        ' Empty or null text leaves filter as Nothing, which removes both row filtering and
        ' highlighting below.
        If Not String.IsNullOrEmpty(txt) Then
            filter = New TextMatchFilter(olv, txt, StringComparison.CurrentCultureIgnoreCase)
        End If

        ' Setup a default renderer to draw the filter matches
        If filter Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            olv.DefaultRenderer = New HighlightTextRenderer(filter)

            olv.DefaultRenderer = New HighlightTextRenderer With {.Filter = filter, .UseGdiTextRendering = False}
        End If

        ' Some lists have renderers already installed
        Dim highlightingRenderer As HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, HighlightTextRenderer)
        If highlightingRenderer IsNot Nothing Then
            highlightingRenderer.Filter = filter
        End If

        ' Also set the model filter
        olv.ModelFilter = filter

        Try
            ' Moves selection to the row at index 1 after filtering; any exception, such as too
            ' few visible rows, is ignored.
            olv.SelectedIndex = 1
        Catch
        End Try
    End Sub

    Private Sub frmSelectActivePBX_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles lstEquipment.KeyPress
        ' Typing a letter or digit in the list while the search box is empty moves it there and
        ' places the caret at the end. TextChanged then starts filtering and later keystrokes
        ' continue in the box.
        If Char.IsLetterOrDigit(e.KeyChar) AndAlso txtSearch.Text = String.Empty Then
            txtSearch.Text = e.KeyChar
            txtSearch.Focus()
            txtSearch.SelectionStart = txtSearch.Text.Length

        End If
    End Sub


    ''' <summary>
    ''' Groups are expandable only when NodesOnly is False; with NodesOnly the tree stays a flat
    ''' list of roots.
    ''' </summary>
    Private Function CanExpandEvent(ByVal robject As Object) As Boolean

        If Not Me.NodesOnly Then
            Return CType(robject, PBXNodePresenter).NodeType = PBXNodePresenter.NodeKind.GROUP
        Else
            Return False
        End If
    End Function

    Private Shared Function GetCheckStateEvent(ByVal robject As PBXNodePresenter) As CheckState
        Return If(robject.IsChecked, CheckState.Checked, CheckState.Unchecked)
    End Function


    ''' <summary>
    ''' Stores the new state on the presenter. For a group, it copies that state to its direct
    ''' children only, not deeper, and redraws them. Returning newState tells the list the change
    ''' was accepted as requested.
    ''' </summary>
    Private Function SetCheckStateEvent(ByVal robject As PBXNodePresenter, ByVal newState As CheckState) As CheckState
        robject.IsChecked = (newState = CheckState.Checked)

        If robject.NodeType = PBXNodePresenter.NodeKind.GROUP Then
            Dim children As IEnumerable = lstEquipment.GetChildren(robject)
            For Each child As PBXNodePresenter In children
                child.IsChecked = robject.IsChecked
            Next
            lstEquipment.RefreshObjects(CType(children, IList))
        End If

        Return newState
    End Function

End Class
End Namespace
