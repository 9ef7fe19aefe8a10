' A COM-visible WinForms user control lists nodes from a SQL Server database, edits them, and
' keeps a host tree in step with them through SetupSettings. The host calls Init once, then Show,
' ToolbarPressed, PopupMenu and StartSearch with string keys. Each database action opens its own
' SqlConnection from the connection string read in Init and works through NodeRepository,
' PbxRepository or PlaneDataAccess. AddExportNodes and CreateTreeItemPBX build tree keys as a
' prefix plus a record ID, and delete, rename and open rebuild the same keys to find those items.
' Three combo boxes hold global settings that RefreshEntity loads and SaveSetFunction writes back.
Imports tsSettingsModule
Imports tsAdmApplets.Obneren.DAL
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports BrightIdeasSoftware
Imports System.ComponentModel

<ComClass(NodesEdit.ClassId, NodesEdit.InterfaceId, NodesEdit.EventsId)> _
Partial Public Class NodesEdit
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' ComClass uses these three GUIDs as the COM class, interface and events identifiers; changing
    ''' them gives the control a new COM identity, so clients registered against the old ones no
    ''' longer find it.
    ''' </summary>
    Public Const ClassId As String = "2d1f5e04-68dc-499b-abfb-75d4eb8d0cd7"
    Public Const InterfaceId As String = "bdd316da-a15e-4c8e-b2b2-722f7dcc507f"
    Public Const EventsId As String = "641e02a2-c3c6-482f-9ce2-96e8f061c7ff"

    Public Sub New()
        InitializeComponent()
        ' Creation logic runs right after the designer controls exist, before a host has parented
        ' the control.
        OnCreateControl()
        ' cmbLimiting is wired by hand here, unlike the other controls, which use Handles clauses.
        AddHandler cmbLimiting.SelectedIndexChanged, AddressOf cmbLimiting_SelectedIndexChanged
    End Sub

#Region "ComRegister"

    ''' <summary>
    ''' COM registration tools call this when the assembly is registered, so the control gets the
    ''' extra registry entries a hosted ActiveX control needs.
    ''' </summary>
    <ComRegisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' These parameterless events expose Click and DoubleClick to COM clients in the COM event
    ''' shape instead of the .NET sender/EventArgs shape.
    ''' </summary>
    Public Event Click()
    Public Event DblClick()

    Private Sub OnClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub OnDblClick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

#End Region

#Region "Common"

    Public Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property
    Public Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' COM hosts pass colours as OLE colour integers, so both accessors convert between that form
    ''' and System.Drawing.Color.
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property
    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    Public Overloads Overrides Property BackgroundImage() As System.Drawing.Image
        Get

        End Get
        Set(ByVal value As System.Drawing.Image)
            ' Any image assigned is refused: a non-null value shows a notice, and the base
            ' property is always reset to Nothing.
            If Not value Is Nothing Then MsgBox(StringResolver.DecodeString(1237674420), MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
    ''' <summary>
    ''' When the control itself loses focus, focus is moved to its first child control.
    ''' </summary>
    Private Sub cmnControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' WM_SETFOCUS raises Enter directly.
        If m.Msg = &H7 Then
            OnEnter(New System.EventArgs)
        ElseIf m.Msg = &H210 Then 'Mouse Click or ActiveX Focus event
            ' WM_PARENTNOTIFY whose WParam is WM_LBUTTONDOWN or WM_RBUTTONDOWN means a child was
            ' clicked; Enter is raised only if focus was not already inside, so one click does not
            ' raise it twice.
            If m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204 Then 'Left mouse click OrElse Right mouse click
                If Not Me.ContainsFocus Then
                    OnEnter(New System.EventArgs)
                End If
            End If
        ElseIf m.Msg = &H2 Then 'Cleaning up
            ' WM_DESTROY disposes the control once, unless disposal is already done or under way.
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then Me.Dispose()
        End If
        MyBase.WndProc(m)
    End Sub
    ''' <summary>
    ''' Every child added to the control gets the focus-leave hook, so leaving any child can end in
    ''' HandleLeaveFocus.
    ''' </summary>
    Private Sub AddHandlerToAllControls(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleLeaveFocus)
    End Sub
    ''' <summary>
    ''' Runs when focus leaves a child; it exits while focus is still inside, so moving between
    ''' children raises nothing.
    ''' </summary>
    Friend Sub HandleLeaveFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus Then Exit Sub

        Me.OnLeave(e)

        ' Validation runs the same way it would for a normal WinForms control; if a Validating
        ' handler cancels, focus goes back to the active child and Validated is not raised.
        If Me.CausesValidation Then 'Validate Control when loosing focus
            Dim vcea As New System.ComponentModel.CancelEventArgs

            Me.OnValidating(vcea)
            If vcea.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region

#Region "Main"

    ''' <summary>
    ''' Host settings object passed to Init; it is used for options, the license, the tree and the
    ''' toolbar buttons.
    ''' </summary>
    Private SetupSettings As SetupSettings
    Private mstrCnString As String
    ''' <summary>
    ''' Typed wrapper over lstNodes, so SelectedObject and SelectedObjects come back as Node without
    ''' casts.
    ''' </summary>
    Private lstTyped As BrightIdeasSoftware.TypedObjectListView(Of Node)
    ''' <summary>
    ''' ID of the selection before a reload, or -1 when nothing was selected.
    ''' </summary>
    Private mSelectedNodeID As Integer
    ''' <summary>
    ''' Set True when cmbUseAccounts changes, and cleared after RefreshEntity finishes and after
    ''' SaveSetFunction writes the settings.
    ''' </summary>
    Private bOnRefreshing As Boolean = False

    ''' <summary>
    ''' Must run before Show, ToolbarPressed or any handler, because it creates lstTyped and reads
    ''' the connection string they all use. The order matters: the root tree item is added before
    ''' RefillEntities hangs each node's subtree under it.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)

        lstTyped = New TypedObjectListView(Of Node)(lstNodes)

        SetupSettings = pSettings

        mstrCnString = SetupSettings.GetOption(StringResolver.DecodeString(1237675709))

        SetupSettings.AddTreeSubitem(StringResolver.DecodeString(1237649071), ResourceStrings.GetText085(), StringResolver.DecodeString(1237675658))

        ListViewState.ApplyMenuLabels(lstNodes)

        RefillEntities()


    End Sub


    ''' <summary>
    ''' Has no body, so it always returns False.
    ''' </summary>
    Public Function ItemClick(ByVal Key As String) As Boolean

    End Function
    Public Function PopupMenu(ByVal Key As String) As Boolean
        Select Case Key
            Case StringResolver.DecodeString(1237649071)
                mnuTree.Show(Cursor.Position)
        End Select
    End Function
    ''' <summary>
    ''' The key is upper-cased before comparison. The method returns True when it handled the key
    ''' and False otherwise, so the host can pass unknown keys on.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case UCase(Key)
            Case StringResolver.DecodeString(1237675621)
                RefreshEntity()
            Case StringResolver.DecodeString(1237675655)
                AddNewNode()
            Case StringResolver.DecodeString(1237675645)
                OpenSelectedNode()
            Case StringResolver.DecodeString(1237675626)
                DeleteNode()
            Case StringResolver.DecodeString(1237676767)
                SaveSetFunction()
            Case StringResolver.DecodeString(1237676756)
                ' Rename reuses the menu handler with no sender, which starts an in-place edit of
                ' the selected row.
                mnuNodeRename_Click(Nothing, EventArgs.Empty)
            Case Else
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' Like does pattern matching, not plain equality, so wildcard characters in the decoded
    ''' pattern would match more than one key. A key that does not match falls off the end and
    ''' returns False.
    ''' </summary>
    Public Function CanProcess(ByVal Key As String) As Boolean
        If Key Like StringResolver.DecodeString(1237649071) Then
            Return True
        End If
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Registers the toolbar and popup buttons, reloads the list and settings, then restores the
    ''' saved list layout. Any exception is shown in a message box, and the method still returns
    ''' True.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            With SetupSettings
                'Popup Menu Items
                .AddButton(StringResolver.DecodeString(1237675607), String.Empty, 1)

                'Toolbars Items
                .AddButton(StringResolver.DecodeString(1237675655), ResourceStrings.GetText002(), 16)
                .AddButton(StringResolver.DecodeString(1237675645), ResourceStrings.GetText079(), 16)
                .AddButton(StringResolver.DecodeString(1237676756), ResourceStrings.GetText214(), 16)
                .AddButton(StringResolver.DecodeString(1237675626), ResourceStrings.GetText073(), 16)
                .AddButton(StringResolver.DecodeString(1237676721), String.Empty, 1)
                .AddButton(StringResolver.DecodeString(1237676767), ResourceStrings.GetText223(), 16)

            End With

            RefreshEntity()
            SetNodeOptions()
        Catch Exception As Exception
            MsgBox(Exception.ToString)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' An empty or Nothing search string removes the filter and shows every row.
    ''' </summary>
    Public Sub StartSearch(ByVal SearchString As String)
        SetFilter(lstNodes, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

#End Region

#Region "Functions"

    ''' <summary>
    ''' Saves the current column and layout state of lstNodes under an empty option name.
    ''' </summary>
    Private Sub ResetFilter()
        Dim lvwSaveState As ListViewState

        lvwSaveState = New ListViewState
        lvwSaveState.SaveObjectListViewState(lstNodes, String.Empty)
        lvwSaveState = Nothing
    End Sub
    ''' <summary>
    ''' Restores the list layout saved under an empty option name; a failure, such as no saved
    ''' state, is ignored and the current layout stays.
    ''' </summary>
    Private Sub SetNodeOptions()
        Try
            Dim optionString As String = String.Empty

            ListViewState.RestoreObjectListViewState(lstNodes, optionString)
        Catch
        End Try
    End Sub

    Private Sub RefreshEntity()
        Dim objNodes As List(Of Node)

        ' The selected ID is captured before SetObjects replaces the rows, so the same node can be
        ' selected again after the reload.
        If Not lstTyped.SelectedObject Is Nothing Then
            mSelectedNodeID = lstTyped.SelectedObject.ID
        Else
            mSelectedNodeID = -1
        End If

        Using objCN As New SqlConnection(mstrCnString)

            Try
                objCN.Open()

                With New NodeRepository(objCN)
                    objNodes = .GetAllNodes

                    Me.lstNodes.SetObjects(objNodes)

                    Try
                        ' Each setting read has its own Try, so a missing or unreadable value
                        ' leaves that combo unchanged without stopping the other reads. A stored
                        ' value above 0 selects index 1, and anything else selects 0.
                        cmbUseAccounts.SelectedIndex = If(Val(PlaneDataAccess.UpdateAndReturnOutput(objCN, StringResolver.DecodeString(1237648468))) > 0, 1, 0)
                    Catch
                    End Try

                    Try
                        Me.cmbTariffType.SelectedIndex = Convert.ToInt32(PlaneDataAccess.UpdateAndReturnOutput(objCN, StringResolver.DecodeString(1237648447)))
                    Catch
                    End Try

                    Try
                        ' The stored value is mapped back to a combo index. For example, a stored
                        ' 4 becomes index 3. A stored value that is not in the map gives -1, which
                        ' clears the selection.
                        Me.cmbLimiting.SelectedIndex = RemapLimitingNodeValue(Convert.ToInt32(PlaneDataAccess.UpdateAndReturnOutput(objCN, StringResolver.DecodeString(1237648426))))
                    Catch
                    End Try

                    Dim strEdition As String = String.Empty

                    Try

                        ' The edition string is read late-bound from the host license object, and
                        ' any failure leaves it as the empty string set above.
                        strEdition = CallByName(CallByName(SetupSettings.GetLicense(), StringResolver.DecodeString(1237647554), CallType.Get, StringResolver.DecodeString(1237648415)), StringResolver.DecodeString(1237678251), CallType.Get).ToString.ToLower

                    Catch ex As Exception

                    End Try

                    ' Unless the edition matches, the limiting combo is locked and forced back to
                    ' index 0.
                    Select Case strEdition
                        Case StringResolver.DecodeString(1237648392)
                        Case Else
                            cmbLimiting.Enabled = False
                            If cmbLimiting.SelectedIndex <> 0 Then
                                cmbLimiting.SelectedIndex = 0
                            End If
                    End Select

                    Try
                        ' The variable is reset first, so a failed second read does not reuse the
                        ' edition found by the first.
                        strEdition = String.Empty

                        strEdition = CallByName(CallByName(SetupSettings.GetLicense(), StringResolver.DecodeString(1237647554), CallType.Get, StringResolver.DecodeString(1237648390)), StringResolver.DecodeString(1237678251), CallType.Get).ToString.ToLower
                    Catch ex As Exception

                    End Try

                    ' The accounts combo is locked to index 0 in the same way unless this second
                    ' edition value matches.
                    Select Case strEdition
                        Case StringResolver.DecodeString(1237648880)
                            'Do nothing
                        Case Else
                            cmbUseAccounts.Enabled = False
                            If cmbUseAccounts.SelectedIndex <> 0 Then
                                cmbUseAccounts.SelectedIndex = 0
                            End If

                    End Select

                    ' Setting cmbUseAccounts above can fire its change handler and set the flag,
                    ' so it is cleared here so that changes made by the refresh itself are not
                    ' counted.
                    bOnRefreshing = False


                    ' The first row is selected first as a fallback; the remembered node, if still
                    ' present, then takes the selection. A remembered ID of -1, or any ID of 0 or
                    ' less, keeps the first row.
                    If objNodes.Count > 0 Then
                        Me.lstNodes.SelectObject(objNodes(0))
                    End If

                    If mSelectedNodeID > 0 Then
                        For Each objNode As Node In objNodes
                            If objNode.ID = mSelectedNodeID Then
                                Me.lstNodes.SelectObject(objNode)
                                Exit For
                            End If
                        Next
                    End If

                End With

            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText166(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Using


    End Sub

    ''' <summary>
    ''' Errors while adding are shown in a message box, and the connection is closed by Using even
    ''' when the add fails.
    ''' </summary>
    Private Sub AddNewNode()
        Using objCN As New SqlConnection(Me.mstrCnString)
            Try
                Dim objDAL As NodeRepository
                Dim objNode As Node

                Dim intRecID As Integer

                objCN.Open()

                objDAL = New NodeRepository(objCN)
                ' Creates the node with default name and description texts, reads it back to build
                ' its tree items, then selects its tree item. Errors are shown in a message box.
                intRecID = objDAL.CreateNode(ResourceStrings.GetText168(), ResourceStrings.GetText167())

                objNode = objDAL.GetNodeById(intRecID)
                AddExportNodes(objNode, objCN)

                SetupSettings.SelectNode(StringResolver.DecodeString(1237649051) & CStr(intRecID))

                objDAL = Nothing
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Shared so it can be called with explicit settings and connection string; it asks for
    ''' confirmation first and shows the errors of the delete in a message box.
    ''' </summary>
    Friend Shared Sub DeleteNodeAndTreeItem(ByVal pSettings As SetupSettings, ByVal mstrCnString As String, ByVal nodeID As Integer)

        Try
            If MessageBox.Show(ResourceStrings.GetText022(), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Using objCN As New SqlConnection(mstrCnString)
                    Try
                        Dim objDAL As NodeRepository

                        objCN.Open()

                        objDAL = New NodeRepository(objCN)

                        ' The tree item is removed only when the repository reports success, and
                        ' the selection then moves to the list's own tree item so it does not
                        ' point at a removed key.
                        If objDAL.DeleteNodeById(nodeID) Then

                            pSettings.RemoveTreeSubitem(StringResolver.DecodeString(1237649051) & CStr(nodeID))
                            pSettings.SelectNode(StringResolver.DecodeString(1237649071))
                        End If

                        objDAL = Nothing

                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Using
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Deletes every selected row after one confirmation that shows the count. Only nodes the
    ''' repository reports as deleted lose their tree item and list row, so failed deletes stay
    ''' visible.
    ''' </summary>
    Private Sub DeleteNode()
        Dim objCN As SqlConnection
        Dim objNodesToDelete As List(Of Node)
        Dim objDAL As NodeRepository


        Try
            If lstTyped.SelectedObjects.Count > 0 Then
                If MessageBox.Show(String.Format(ResourceStrings.GetText075(), lstTyped.SelectedObjects.Count), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    objCN = New SqlConnection(Me.mstrCnString)
                    Try
                        objCN.Open()

                        objDAL = New NodeRepository(objCN)

                        objNodesToDelete = New List(Of Node)
                        ' The list is changed only after the loop, because removing rows while
                        ' enumerating SelectedObjects would change the collection being read.
                        For Each mNode As Node In lstTyped.SelectedObjects
                            If objDAL.DeleteNode(mNode) Then
                                objNodesToDelete.Add(mNode)
                            End If
                        Next
                        For Each mNode As Node In objNodesToDelete
                            SetupSettings.RemoveTreeSubitem(StringResolver.DecodeString(1237649051) & CStr(mNode.ID))
                        Next
                        lstNodes.RemoveObjects(objNodesToDelete)
                        objDAL = Nothing
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        ' The connection is disposed in Finally whether the deletes succeed or
                        ' throw; the outer Catch ignores any other error, such as one from the
                        ' confirmation.
                        objCN?.Dispose()
                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the first of several selected nodes is opened, by selecting its tree item in the host.
    ''' </summary>
    Private Sub OpenSelectedNode()
        Try
            If lstTyped.SelectedObjects.Count > 0 Then
                SetupSettings.SelectNode(StringResolver.DecodeString(1237649051) & CStr(lstTyped.SelectedObjects(0).ID))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Starts in-place editing of column 0 of the selected row; CellEditStarting and
    ''' CellEditFinishing then filter the input and save it.
    ''' </summary>
    Private Sub EditNodeName()

        If Me.lstNodes.SelectedItems Is Nothing Then
        Else
            Me.lstNodes.EditSubItem(Me.lstNodes.SelectedItem, 0)
        End If

    End Sub

    Private Sub lstNodes_CellEditFinishing(ByVal sender As Object, ByVal e As CellEditEventArgs) Handles lstNodes.CellEditFinishing
        ' A cancelled edit, for example one ended with Escape, writes nothing.
        If e.Cancel Then Exit Sub
        Dim intRecCount As Integer

        Cursor.Current = Cursors.WaitCursor
        Using objCN As New SqlConnection(Me.mstrCnString)
            Try
                ' An empty new name is neither saved nor cancelled.
                If e.NewValue.ToString().Length > 0 Then
                    objCN.Open()
                    With New NodeRepository(objCN)
                        ' Only the name is updated and the second field is passed as Nothing. The
                        ' returned row count decides the outcome: above 0, the matching host tree
                        ' item is renamed through late-bound calls; 0 cancels the edit, so the
                        ' cell shows the old name again.
                        intRecCount = .UpdateNodeFields(lstTyped.SelectedObject.ID, e.NewValue.ToString(), Nothing)

                        If intRecCount > 0 Then
                            CallByName(CallByName(SetupSettings.TreeObject, StringResolver.DecodeString(1237648007), CallType.Get, StringResolver.DecodeString(1237649051) & CStr(lstTyped.SelectedObject.ID)), StringResolver.DecodeString(1237676021), CallType.Let, e.NewValue.ToString())
                        Else
                            e.Cancel = True
                        End If

                    End With

                End If

            Catch
                ' Any database or tree error also cancels the edit, so the list never shows a name
                ' that was not saved.
                e.Cancel = True
            End Try
        End Using
    End Sub

    Private Sub lstNodes_CellEditStarting(ByVal sender As Object, ByVal e As CellEditEventArgs) Handles lstNodes.CellEditStarting
        ' Each edit session attaches the key filter to its own editor control, so every typed
        ' character passes through TextBox_KeyPress.
        AddHandler e.Control.KeyPress, New KeyPressEventHandler(AddressOf TextBox_KeyPress)
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        Dim c As Char
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        c = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        ' The key is replaced only when the round trip changed it.
        If e.KeyChar <> c Then e.KeyChar = c
    End Sub

    ''' <summary>
    ''' Nothing here catches exceptions, so an open or write failure goes back to ToolbarPressed and
    ''' its caller. The combos are stored as index strings; only the limiting index is mapped, so
    ''' index 3 is saved as 4.
    ''' </summary>
    Private Sub SaveSetFunction()
        Using objCN As New SqlConnection(mstrCnString)
            objCN.Open()
            PlaneDataAccess.SaveKeyValue(objCN, StringResolver.DecodeString(1237648447), CStr(cmbTariffType.SelectedIndex))
            PlaneDataAccess.SaveKeyValue(objCN, StringResolver.DecodeString(1237648426), CStr(RemapLimitingNodeIndex(cmbLimiting.SelectedIndex)))
            PlaneDataAccess.SaveKeyValue(objCN, StringResolver.DecodeString(1237648468), CStr(cmbUseAccounts.SelectedIndex))
        End Using
        bOnRefreshing = False
    End Sub

    ''' <summary>
    ''' Builds the tree subtree for every node in the database. Errors are ignored, which can leave
    ''' the tree partly filled.
    ''' </summary>
    Private Sub RefillEntities()
        Using objCN As New SqlConnection(mstrCnString)
            Try
                Dim objDAL As NodeRepository

                objCN.Open()

                objDAL = New NodeRepository(objCN)

                For Each objNode As Node In objDAL.GetAllNodes()
                    AddExportNodes(objNode, objCN)
                Next

                objDAL = Nothing
            Catch

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The subtree under each node holds a group item with one entry per PBX, added through
    ''' CreateTreeItemPBX, then two more fixed child items. Parents are always added before their
    ''' children, because each child names its parent by key.
    ''' </summary>
    Private Sub AddExportNodes(ByVal objNode As Node, ByVal objCN As SqlConnection)
        Dim strNodeKey As String = StringResolver.DecodeString(1237649051) & CStr(objNode.ID)
        Dim pbxColl As PbxRepository
        Dim objPBX As PBX

        SetupSettings.AddTreeSubitem(strNodeKey, objNode.Name, StringResolver.DecodeString(1237649071))

        SetupSettings.AddTreeSubitem(StringResolver.DecodeString(1237648865) & CStr(objNode.ID), ResourceStrings.GetText165(), strNodeKey)

        pbxColl = New PbxRepository(objCN)
        For Each objPBX In pbxColl.GetPbxsByNode(objNode)
            CreateTreeItemPBX(objNode.ID, objPBX.GetId(), objPBX.Name)
        Next
        pbxColl = Nothing

        SetupSettings.AddTreeSubitem(StringResolver.DecodeString(1237648861) & CStr(objNode.ID), ResourceStrings.GetText170(), strNodeKey)
        SetupSettings.AddTreeSubitem(StringResolver.DecodeString(1237648845) & CStr(objNode.ID), ResourceStrings.GetText169(), strNodeKey)

    End Sub

    ''' <summary>
    ''' Public so code outside this control can add a newly created PBX under its node; the PBX key
    ''' is built from the PBX ID, and its three child items hang from it.
    ''' </summary>
    Public Sub CreateTreeItemPBX(ByVal NodeID As Integer, ByVal ID As Integer, ByVal Name As String)
        Dim strPbxKey As String = StringResolver.DecodeString(1237649102) & CStr(ID)

        SetupSettings.AddTreeSubitem(strPbxKey, Name, StringResolver.DecodeString(1237648865) & CStr(NodeID))
        SetupSettings.AddTreeSubitem(StringResolver.DecodeString(1237648819) & CStr(ID), ResourceStrings.GetText201(), strPbxKey)
        SetupSettings.AddTreeSubitem(StringResolver.DecodeString(1237648803) & CStr(ID), ResourceStrings.GetText203(), strPbxKey)
        SetupSettings.AddTreeSubitem(StringResolver.DecodeString(1237648797) & CStr(ID), ResourceStrings.GetText202(), strPbxKey)

    End Sub

    Private Sub SetFilter(ByVal olv As ObjectListView, ByVal value As String)
        SetFilter(olv, value, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' A Nothing filter switches off both the highlight renderer and the model filter, so every row
    ''' shows without highlighting. Otherwise the same TextMatchFilter both hides rows that do not
    ''' match and marks the matching text.
    ''' </summary>
    Private Sub SetFilter(ByVal olv As ObjectListView, ByVal value As String, ByVal c As StringComparison)
        Dim textRep As TextMatchFilter = Nothing

        ' Setup a default renderer to draw the filter matches
        If Not String.IsNullOrEmpty(value) Then
            textRep = New TextMatchFilter(olv, value, c)
        End If
        If textRep Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            olv.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer(textRep)

            olv.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer() With {
                .Filter = textRep,
                .UseGdiTextRendering = False
            }
        End If

        ' Column 0 may have its own highlight renderer, which would otherwise keep an old filter,
        ' so it gets the same filter object.
        Dim txtOverlay As BrightIdeasSoftware.HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, BrightIdeasSoftware.HighlightTextRenderer)
        If Not txtOverlay Is Nothing Then
            txtOverlay.Filter = textRep
        End If

        ' Finally, set model filter
        olv.ModelFilter = textRep
    End Sub

#End Region

#Region "Handlers"

    ''' <summary>
    ''' Double-clicking a row opens that node's tree item, using the same key form as the tree
    ''' builders.
    ''' </summary>
    Private Sub lstNodes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNodes.DoubleClick
        If Not lstTyped.SelectedObject Is Nothing Then
            SetupSettings.SelectNode(StringResolver.DecodeString(1237649051) & CStr(lstTyped.SelectedObject.ID))
        End If
    End Sub

    ''' <summary>
    ''' Open, rename and delete in the popup menu, and the open and delete toolbar buttons, are
    ''' enabled only when at least one row is selected.
    ''' </summary>
    Private Sub lvwNodes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNodes.SelectionChanged
        Dim enablePopupDelete As Boolean = lstTyped.SelectedObjects.Count > 0

        mnuNodeDelete.Enabled = enablePopupDelete
        mnuNodeOpen.Enabled = enablePopupDelete
        mnuNodeRename.Enabled = enablePopupDelete

        SetupSettings.SetEnabled(StringResolver.DecodeString(1237675645), enablePopupDelete)
        SetupSettings.SetEnabled(StringResolver.DecodeString(1237675626), enablePopupDelete)

    End Sub

    Private Sub mnuNodeDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNodeDelete.Click
        DeleteNode()
    End Sub

    Private Sub mnuNodeOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNodeOpen.Click
        OpenSelectedNode()
    End Sub

    Private Sub mnuNodeRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNodeRename.Click
        EditNodeName()
    End Sub

    Private Sub mnuNodeAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuNodeAdd.Click
        AddNewNode()
    End Sub

    ''' <summary>
    ''' Converts a limiting combo index into the stored value. The table swaps 3 and 4 and maps
    ''' index 5 to 7; an index outside 0 to 5 throws IndexOutOfRangeException.
    ''' </summary>
    Private Function RemapLimitingNodeIndex(ByVal id As Integer) As Integer
        Dim map As Integer() = {0, 1, 2, 4, 3, 7}
        Return map(id)
    End Function
    ''' <summary>
    ''' The reverse of RemapLimitingNodeIndex, for example 7 gives 5. A value that is not in the
    ''' table gives -1.
    ''' </summary>
    Private Function RemapLimitingNodeValue(ByVal id As Integer) As Integer
        Dim map As Integer() = {0, 1, 2, 4, 3, 7}
        Return Array.IndexOf(map, id)
    End Function

    ''' <summary>
    ''' Enter opens the first selected node, just like the open toolbar button.
    ''' </summary>
    Private Sub lstNodes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstNodes.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            OpenSelectedNode()
        End If
    End Sub

    ''' <summary>
    ''' Clears and rebuilds the whole node subtree, then reloads the list and settings. Any error is
    ''' shown in a message box.
    ''' </summary>
    Private Sub mnuTreeRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreeRefresh.Click
        Try
            Dim objTree As Object = SetupSettings.TreeObject
            Dim objNodeItem As Object

            ' The first child of the list's tree item is read through late-bound calls on the host
            ' tree.
            objNodeItem = CallByName(CallByName(CallByName(objTree, StringResolver.DecodeString(1237648007), CallType.Get), StringResolver.DecodeString(1237647476), CallType.Get, StringResolver.DecodeString(1237649071)), StringResolver.DecodeString(1237648305), CallType.Get)
            ' Each pass removes the current first child, then reads the first child again, until
            ' none is left; reading it again after each removal avoids holding an item that has
            ' already been removed.
            Do While Not objNodeItem Is Nothing
                SetupSettings.RemoveTreeSubitem(CStr(CallByName(objNodeItem, StringResolver.DecodeString(1237648301), CallType.Get)))
                objNodeItem = CallByName(CallByName(CallByName(objTree, StringResolver.DecodeString(1237648007), CallType.Get), StringResolver.DecodeString(1237647476), CallType.Get, StringResolver.DecodeString(1237649071)), StringResolver.DecodeString(1237648305), CallType.Get)
            Loop

            RefillEntities()
            RefreshEntity()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub


    Private Sub mnuTree_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuTree.Opening

    End Sub

    ''' <summary>
    ''' The Delete key goes through the same confirmation and partial-success handling as the menu
    ''' and toolbar delete.
    ''' </summary>
    Private Sub lstNodes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstNodes.KeyDown
        If e.KeyCode = Keys.Delete Then
            DeleteNode()
        End If
    End Sub


    ''' <summary>
    ''' Marks that the accounts setting changed; RefreshEntity clears the mark after its own
    ''' changes, and SaveSetFunction clears it after saving.
    ''' </summary>
    Private Sub cmbUseAccounts_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbUseAccounts.SelectedIndexChanged
        bOnRefreshing = True
    End Sub

    Private Sub NodesEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
#End Region

End Class
