' A COM-visible user control that lists database users in a tree and lets an administrator add,
' edit and delete them, hosted by a settings applet center. Init must run first: it stores the
' host settings object and the DSN connection string. Every later database step opens its own
' SqlConnection from that string. Show adds toolbar buttons, loads users and restores the last
' selection. Toolbar keys, menu items and double-clicks all route to AddUser, which serves both
' add and edit, or to DeleteUser. A user entry of -1 in PBXs or Departments is treated as the
' "all" access option.
Imports System.ComponentModel
Imports tsSettingsModule
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren.DAL
Imports QuataRo.Controls.Tree

<ComClass(UsersEdit.ClassId, UsersEdit.InterfaceId, UsersEdit.EventsId)>
Partial Public Class UsersEdit
    ''' <summary>
    ''' These three identifiers feed the ComClass attribute on the class and fix its COM class,
    ''' interface and events identities, so changing any of them gives COM clients a different
    ''' registration.
    ''' </summary>
    Public Const ClassId As String = "99f25a81-92c0-4b8e-a1cb-22f9b1c5781e"
    Public Const InterfaceId As String = "e7cbb216-3899-4a62-bca0-48272a88b59e"
    Public Const EventsId As String = "ddb387c4-10d2-4b99-b5e9-91b4a73fa989"
    ''' <summary>
    ''' Assigned only in Init and used by Show, the selection handler and the selection file
    ''' methods, so calling any of those before Init fails on a null reference.
    ''' </summary>
    Private m_Settings As SetupSettings
    ''' <summary>
    ''' Text of the host's "DSN" option, passed as the connection string to every SqlConnection this
    ''' control opens.
    ''' </summary>
    Private ConfigurationString As String
    ''' <summary>
    ''' Runs during COM registration of the assembly and hands the type to ComRegistration for
    ''' control-specific registry entries; Unregister below mirrors it.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
    Public Event Click()
    Public Event DblClick()
    ''' <summary>
    ''' Re-raises .NET click notifications as the parameterless Click and DblClick events declared
    ''' for COM clients.
    ''' </summary>
    Private Sub UserControl_Click(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Click()
    End Sub
    Private Sub UserControl_DblClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent DblClick()
    End Sub
#Region " Standard Properties "
#Region " Public Properties "
    ''' <summary>
    ''' Redeclared with Shadows so the member belongs to this class and appears on its COM
    ''' interface; the value passes straight through to the base control.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible

        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible() = value
        End Set
    End Property
    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled

        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' COM hosts pass colours as OLE colour integers, so both colour properties convert through
    ''' AxFocusHost in each direction.
    ''' </summary>
    Public Shadows Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(Me.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            Me.ForeColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property
    Public Shadows Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(Me.BackColor)
        End Get
        Set(ByVal Value As Integer)
            Me.BackColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property
#End Region
#End Region
#Region " Standard Events "
    ''' <summary>
    ''' The getter always returns Nothing; a non-null value only triggers an information message,
    ''' and the base image is cleared either way.
    ''' </summary>
    Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            If Not Value Is Nothing Then MsgBox(My.Resources.All_BackImageNotSupported, MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property
    Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
    Private Sub Form_Activate(ByVal sender As Object, ByVal e As EventArgs)
        ' Moves focus to the control's first focusable child.
        AxFocusHost.FocusFirstControl(Me)
    End Sub
#Region " Window Procedures "
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' WM_SETFOCUS raises Enter directly, because a hosted control may not get the framework's
        ' normal Enter sequence.
        If m.Msg = &H7 Then
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 Then
            ' WM_PARENTNOTIFY with a left or right button-down means a child was clicked; Enter is
            ' raised only when focus is not already inside, so it is not raised twice.
            If m.WParam.ToInt32() = &H201 OrElse m.WParam.ToInt32() = &H204 Then
                If Not Me.ContainsFocus Then
                    Me.OnEnter(New EventArgs)
                End If
            End If
        ElseIf m.Msg = &H2 AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            Me.Dispose()
        End If
        ' Every message, including the three handled above, still reaches the base procedure
        ' afterwards.
        MyBase.WndProc(m)
    End Sub
#End Region
    ' Win98 WndProc fix
    Private Sub WaitForLeave(ByVal sender As Object, ByVal e As ControlEventArgs)
        ' Attaches ValidateOnLeave to the focus events of each added child control.
        AxFocusHost.HookFocusEvents(e.Control, New EventHandler(AddressOf ValidateOnLeave))
    End Sub
    Friend Sub ValidateOnLeave(ByVal sender As Object, ByVal e As EventArgs)
        ' Focus moving between children of this control is not a real leave, so nothing is raised.
        If Me.ContainsFocus Then Return
        ' Raise Events according to framework
        ' since this was only called if the 
        ' control that had focus lost it 
        Me.OnLeave(e)
        If Me.CausesValidation Then
            ' the framework seems to implement CausesValidation
            ' by cancelling the leave event, so we have to cancel
            ' Validation manually if necessary
            Dim c As New CancelEventArgs
            Me.OnValidating(c)
            ' When validation is cancelled, focus is sent back to the active child and Validated
            ' is skipped; with no active child the Else branch runs, so Validated is still raised.
            If c.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub
#End Region
#Region " Configuration "
    Public Sub Init(ByVal pSettings As Object)
        ' The settings arrive as Object and are converted to SetupSettings on assignment, so a
        ' host object of another type fails here.
        m_Settings = pSettings
        ConfigurationString = m_Settings.GetOption("DSN").ToString()
        ' Registers the tree key that CanProcess later accepts, placing this applet under
        ' "AppletCenter".
        m_Settings.AddTreeSubitem("CONFYONUSERSEDIT_APCaption", ResourceStrings.GetText249(), "AppletCenter")
    End Sub
    ''' <summary>
    ''' Builds a fresh TreeModel on every call, so a refresh discards the previous nodes and
    ''' selection; each user's roles and permissions are loaded over the same open connection before
    ''' its node is added.
    ''' </summary>
    Private Sub InitPages()
        Dim pages As List(Of DatabaseUser)
        Cursor.Current = Cursors.WaitCursor
        'try to retrieve data from storage.
        Using conn As New SqlConnection(ConfigurationString)
            conn.Open()
            Dim da As New DatabaseUserRepository(conn)
            pages = da.ListDatabaseUsers()
            Dim mdl As New TreeModel
            lstUsers.Model = mdl
            Dim des As New UserRepository(conn)
            For Each page As DatabaseUser In pages
                des.LoadRoles(page)
                des.LoadPermissions(page)
                mdl.Nodes.Add(page)
            Next
            des = Nothing
        End Using
    End Sub
#End Region
#Region " IChildApplets Implementation "
    ''' <summary>
    ''' Both handlers have empty bodies and return the default False.
    ''' </summary>
    Public Function ItemClick(ByVal Key As String) As Boolean
    End Function
    Public Function PopupMenu(ByVal Key As String) As Boolean
    End Function
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' The key is upper-cased before matching, so the ConfPage constants match only if they are
        ' spelled in upper case.
        Select Case UCase(Key)
            Case ConfPageAdd
                AddUser(True)
            Case ConfPageEdit
                AddUser(False)
            Case ConfPageRemove
            Case ConfPageRefresh
                InitPages()
            ' Unknown keys return False to report them unhandled; every matched key falls through
            ' to True.
            Case Else
                Return False
        End Select
        Return True
    End Function
    Public Function CanProcess(ByVal Key As String) As Boolean
        ' The pattern contains no wildcard characters, so Like acts as a plain comparison; any
        ' other key returns the default False.
        If Key Like "CONFYONUSERSEDIT_APCaption" Then
            Return True
        End If
    End Function
    Public Function CanHide() As Boolean
        Return True ' I never need additional windows 
    End Function
    ''' <summary>
    ''' Order matters here: columns are restored and users loaded before LoadSelection, because
    ''' selection can only be restored once nodes exist. Any exception is shown in full and True is
    ''' still returned.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            ' Buttons.
            With m_Settings
                .AddButton(ConfPageGeneralMenu, String.Empty, 1)
                .AddButton(ConfPageAdd, ResourceStrings.GetText002(), 16)
                .AddButton(ConfPageEdit, ResourceStrings.GetText079(), 16)
                .AddButton(ConfPageRemove, ResourceStrings.GetText073(), 16)
            End With
            ListViewState.RestoreTreeColumns(lstUsers)
            InitPages()
            LoadSelection()
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
        Return True
    End Function
#End Region
#Region " Page Moving Handlers"
    ''' <summary>
    ''' Serves both add (True) and edit (False) on one connection shared by the dialog and the
    ''' repositories. The user is copied into frmUserEdit and the dialog is shown modally. On OK the
    ''' changes are written back, and the user is then re-read from the database and placed into the
    ''' tree.
    ''' </summary>
    Private Sub AddUser(ByVal IsNewPage As Boolean)
        Cursor.Current = Cursors.WaitCursor
        Dim usr As DatabaseUser = Nothing
        ' Edit needs a selected node; add does not.
        If lstUsers.SelectedNode Is Nothing And IsNewPage = False Then Return
        Try
            Using conn As New SqlConnection(ConfigurationString)
                conn.Open()
                Dim x As New frmUserEdit(conn) With {.IsUpdating = True}
                Dim prov As New UserRepository(conn)

                If IsNewPage Then
                    ' A new user starts with empty names; LoadPermissions fills its PBXs and
                    ' Departments lists so the Contains checks below can run.
                    usr = New DatabaseUser With {.Login = String.Empty, .Username = String.Empty}
                    prov.LoadPermissions(usr)
                Else
                    ' Edit uses the DatabaseUser stored in the node's Tag, which InitPages loaded
                    ' with its roles and permissions.
                    usr = lstUsers.SelectedNode.Tag
                End If

                x.txtLogin.Text = usr.Login
                x.txtDatabaseUser.Text = usr.Username
                For Each LangItem As ListViewItem In x.lstRoles.Items
                    If usr.Roles.Contains(LangItem.Text) Then LangItem.Checked = True
                Next
                ' For the "Master" user the narrower option is disabled, so its all-access choice
                ' cannot be reduced in the dialog.
                If usr.PBXs.Contains(-1) Then
                    x.optEquipmentAccessAll.Checked = True
                    If usr.Username = "Master" Then x.optEquipmentAccessRestricted.Enabled = False
                Else
                    x.optEquipmentAccessRestricted.Checked = True
                    ' Each tree node's Tag is a tree Node whose own Tag holds the data object;
                    ' Obneren.DAL.Node entries are skipped, and PBX entries are checked when their
                    ' ID is in usr.PBXs.
                    For Each nodeRoot As TreeNodeAdv In x.lstEquipment.AllNodes
                        If TypeOf nodeRoot.Tag.Tag Is Obneren.DAL.Node Then Continue For
                        If TypeOf nodeRoot.Tag.Tag Is PBX AndAlso usr.PBXs.Contains(CInt(nodeRoot.Tag.Tag.ID)) Then
                            CType(nodeRoot.Tag, QuataRo.Controls.Tree.Node).IsChecked = True
                        End If
                    Next
                End If
                If usr.Departments.Contains(-1) Then
                    x.optDepartmentAccessAll.Checked = True
                    If usr.Username = "Master" Then x.optDepartmentAccessLimited.Enabled = False
                Else
                    x.optDepartmentAccessLimited.Checked = True
                    For Each nodeRoot As TreeNodeAdv In x.lstDepartments.AllNodes
                        If TypeOf nodeRoot.Tag.Tag Is Department Then
                            If usr.Departments.Contains(CInt(nodeRoot.Tag.Tag.ID)) Then
                                CType(nodeRoot.Tag, QuataRo.Controls.Tree.Node).IsChecked = True
                            End If
                        End If
                    Next
                End If
                ' The login and user names are editable only for a new user, and Windows
                ' authentication is the default.
                If IsNewPage Then
                    x.txtLogin.ReadOnly = False
                    x.txtDatabaseUser.ReadOnly = False
                    x.optWindowsAuth.Checked = True
                Else
                    x.optWindowsAuth.Enabled = False
                    x.optSqlAuth.Enabled = False
                    If usr.Login.Contains("\") Then
                        x.optWindowsAuth.Checked = True
                    Else
                        x.optSqlAuth.Checked = True
                    End If
                    ' If IsLoginEnabled throws, the checkbox keeps its initial state.
                    Try
                        x.chkLoginEnabled.Checked = prov.IsLoginEnabled(usr)
                    Catch
                    End Try
                End If
                x.ShowDialog()
                ' The wait cursor is set again because it does not survive the modal dialog.
                Cursor.Current = Cursors.WaitCursor
                If x.DialogResult = Windows.Forms.DialogResult.OK Then
                    If IsNewPage Then
                        usr.Login = x.txtLogin.Text
                        usr.Username = x.txtDatabaseUser.Text
                        usr.Password = x.txtPassword.Text
                        Dim upd As New DatabaseUserRepository(conn)
                        upd.CreateDatabaseUser(usr)
                        ' After creation the user is re-read by Username, so the following calls
                        ' act on the record as stored.
                        usr = upd.GetDatabaseUser(usr.Username)
                        upd = Nothing
                    End If
                    ' Only role items tagged "Lang" are processed, and each one is written whether
                    ' or not it changed: checked items go to ChangePassword with the role text,
                    ' unchecked ones to UpdatePassword.
                    For Each LangItem As ListViewItem In x.lstRoles.Items
                        If LangItem.Tag.ToString = "Lang" Then
                            If LangItem.Checked Then
                                prov.ChangePassword(usr, LangItem.Text)
                            Else
                                prov.UpdatePassword(usr, LangItem.Text)
                            End If
                        End If
                    Next
                    If x.chkLoginEnabled.Tag.ToString = "Lang" Then prov.SetLoginEnabled(usr, x.chkLoginEnabled.Checked)
                    ' The "all" branch writes only when the user lacked the -1 entry:
                    ' SetPermission with 0, then AddPermission with -1. If -1 was already stored,
                    ' control falls to the Else branch and only the listed nodes are written.
                    If x.optEquipmentAccessAll.Checked And Not usr.PBXs.Contains(-1) Then
                        prov.SetPermission(usr, enumPermissionType.PBXPermission, 0)
                        prov.AddPermission(usr, enumPermissionType.PBXPermission, -1)
                    Else
                        If x.optEquipmentAccessRestricted.Checked And usr.PBXs.Contains(-1) Then
                            prov.SetPermission(usr, enumPermissionType.PBXPermission, -1)
                        End If
                        ' Each node collected by the dialog is either added or passed to
                        ' SetPermission according to its checked state. A Tag that is not a PBX
                        ' throws, and the error is shown while earlier writes stay in place.
                        For Each ElementNode As QuataRo.Controls.Tree.Node In x._selectedPbxNodes
                            If ElementNode.IsChecked Then
                                prov.AddPermission(usr, enumPermissionType.PBXPermission, CType(ElementNode.Tag, PBX).GetId())
                            Else
                                prov.SetPermission(usr, enumPermissionType.PBXPermission, CType(ElementNode.Tag, PBX).GetId())
                            End If
                        Next
                    End If

                    ' Department permissions follow the same rules as equipment, using
                    ' Department.ID in place of GetId.
                    If x.optDepartmentAccessAll.Checked And Not usr.Departments.Contains(-1) Then
                        prov.SetPermission(usr, enumPermissionType.DepartmentPermission, 0)
                        prov.AddPermission(usr, enumPermissionType.DepartmentPermission, -1)
                    Else
                        If x.optDepartmentAccessLimited.Checked And usr.Departments.Contains(-1) Then
                            prov.SetPermission(usr, enumPermissionType.DepartmentPermission, -1)
                        End If
                        For Each ElementNode As QuataRo.Controls.Tree.Node In x._selectedDepartmentNodes
                            If ElementNode.IsChecked Then
                                prov.AddPermission(usr, enumPermissionType.DepartmentPermission, CType(ElementNode.Tag, Department).ID)
                            Else
                                prov.SetPermission(usr, enumPermissionType.DepartmentPermission, CType(ElementNode.Tag, Department).ID)
                            End If
                        Next
                    End If
                    ' For an existing user the password changes only when the box is non-empty; a
                    ' new user's password was already passed to CreateDatabaseUser.
                    If Not IsNewPage Then
                        Dim erp As New DatabaseUserRepository(conn)
                        usr.Password = x.txtPassword.Text
                        If usr.Password.Length > 0 Then erp.SetUserPassword(usr)
                        erp = Nothing
                    End If

                    Dim usrRepo As New DatabaseUserRepository(conn)
                    ' The user is reloaded with its roles and permissions so the tree shows the
                    ' stored state; a new user is appended to the model, and an edited one
                    ' replaces the selected node's Tag.
                    usr = usrRepo.GetDatabaseUser(usr.Username)
                    usrRepo = Nothing

                    prov.LoadRoles(usr)
                    prov.LoadPermissions(usr)
                    If IsNewPage Then
                        CType(lstUsers.Model, TreeModel).Nodes.Add(usr)
                    Else
                        lstUsers.SelectedNode.Tag = usr
                    End If
                End If
            End Using

        Catch eX As Exception
            MessageBox.Show(eX.Message)
        Finally


        End Try
    End Sub
    ''' <summary>
    ''' Needs a selected node; the selection handler disables delete otherwise. Errors are
    ''' shown in a message box, and the list only changes when DropDatabaseUser returns True.
    ''' </summary>
    Private Sub DeleteUser()
        Dim appUsr As DatabaseUser = CType(lstUsers.SelectedNode.Tag, DatabaseUser)
        If appUsr Is Nothing Then Return
        ' The confirmation shows the user's name, and any answer other than Yes leaves everything
        ' unchanged.
        If MessageBox.Show(String.Format(ResourceStrings.GetText074(), appUsr.Username), Application.ProductName, MessageBoxButtons.YesNo) <> Windows.Forms.DialogResult.Yes Then Return
        Using conn As New SqlConnection(ConfigurationString)
            Try
                conn.Open()
                Dim prov As New DatabaseUserRepository(conn)
                If prov.DropDatabaseUser(appUsr) Then
                    With CType(lstUsers.Model, TreeModel)
                        lstUsers.SelectedNode = lstUsers.FindNodeByTag(.Nodes.Item(lstUsers.SelectedNode.Index))
                        ' Removal from the model uses the same DatabaseUser instance that was
                        ' stored in the node's Tag.
                        .Nodes.Remove(appUsr)
                    End With
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End Using
    End Sub
    Private Sub mnuAddUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddUser.Click
        AddUser(True)
    End Sub
    Private Sub mnuEditUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditUser.Click
        AddUser(False)
    End Sub

    Private Sub mnuDeleteUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDeleteUser.Click
        DeleteUser()
    End Sub
    Private Sub lstUsers_NodeMouseDoubleClick(ByVal sender As Object, ByVal e As TreeNodeAdvMouseEventArgs) Handles lstUsers.NodeMouseDoubleClick
        AddUser(False)
    End Sub
    ''' <summary>
    ''' One flag drives both the context menu and the host toolbar buttons, and it relies on
    ''' m_Settings having been set by Init.
    ''' </summary>
    Private Sub lstUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstUsers.SelectionChanged
        ' Enable/Disable commands.
        Dim bDeleteEnabled As Boolean = Not lstUsers.SelectedNode Is Nothing
        mnuDeleteUser.Enabled = bDeleteEnabled
        mnuEditUser.Enabled = bDeleteEnabled
        ' Buttons.
        m_Settings.SetEnabled(ConfPageEdit, bDeleteEnabled)
        m_Settings.SetEnabled(ConfPageRemove, bDeleteEnabled)
    End Sub
#End Region
#Region " Active Page Handler "
    ''' <summary>
    ''' Writes the selected user's name to "&lt;ConfigurationName&gt;.alf"; any failure, including
    ''' having no selection, is ignored.
    ''' </summary>
    Private Sub SaveSelection()
        Try
            Dim st As New AppletState
            st.SelectedItem = CType(lstUsers.SelectedNode.Tag, DatabaseUser).Username.ToString
            st.ToFile(m_Settings.ConfigurationName & ".alf")
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Reads the same file and selects the first node whose Username matches; a missing file or any
    ''' other error leaves the selection unchanged.
    ''' </summary>
    Private Sub LoadSelection()
        Try
            Dim st As AppletState = AppletState.FromFile(m_Settings.ConfigurationName & ".alf")
            For Each nd As TreeNodeAdv In lstUsers.AllNodes
                If CType(nd.Tag, DatabaseUser).Username.ToString = st.SelectedItem Then
                    nd.IsSelected = True
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub
    Private Sub Grid_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
#End Region
    Private Sub Grid_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As TreeColumnEventArgs) Handles lstUsers.ColumnWidthChanged
    End Sub
    Private Sub Grid_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstUsers.Resize
    End Sub
    Private Sub ApplyOfficeRenderer(ByVal sender As Object, ByVal e As System.EventArgs)
        ' ToolStripManager.Renderer is process-wide, so this changes the rendering of every tool
        ' strip, not just this control's.
        ToolStripManager.Renderer = New Office2007Renderer.Office2007Renderer()
    End Sub
End Class
