' Builds a user-editing dialog whose constructor fills a role checklist, a tree of locations with
' their PBXs, and a tree of locations with nested departments, using repositories that share one
' SqlConnection. Radio buttons enable or disable each tree. Link labels check or uncheck every
' node and pass each one through the same check-state handler the tree raises, so both paths fill
' _selectedPbxNodes and _selectedDepartmentNodes. Those handlers, the role handler and the
' login-disabled handler act only while IsUpdating is False, which the Shown handler restores. The
' credential handlers copy the login into the database user field and enable OK only when the
' required fields are consistent.
Imports QuataRo.Controls.Tree
Imports System.Data.SqlClient


Public Class frmUserEdit

    ''' <summary>
    ''' While True, the check-state, role and login-disabled handlers do nothing, so controls can be
    ''' filled from code without being recorded as user changes.
    ''' </summary>
    Public IsUpdating As Boolean = False

    ''' <summary>
    ''' Holds model nodes whose Tag is a PBX, added the first time their check state changes.
    ''' Nothing in this class removes entries, so membership means a node was touched, not that it
    ''' is still checked.
    ''' </summary>
    Friend _selectedPbxNodes As New List(Of Node)
    ''' <summary>
    ''' Holds department model nodes under the same rule as _selectedPbxNodes: added once on first
    ''' check change, not removed when unchecked.
    ''' </summary>
    Friend _selectedDepartmentNodes As New List(Of Node)
    ''' <summary>
    ''' Each of the three loading blocks has its own Try, so a failure in one shows its message and
    ''' leaves the other lists loaded. EndUpdate is called on both branches so the control resumes
    ''' painting.
    ''' </summary>
    Sub New(ByVal cn As SqlConnection)
        'La llamada es necesaria para el Diseñador de Windows
        InitializeComponent()

        Try
            lstRoles.BeginUpdate()
            Dim roleAccess As New UserRepository(cn)
            For Each RoleName As String In roleAccess.GetAllRoleNames
                Dim newRole As String = RoleName
                ' Every role name except the one matching this decoded string is offered, so that
                ' role cannot be picked here.
                If newRole <> StringResolver.DecodeString(1237705562) Then
                    lstRoles.Items.Add(newRole)
                End If

            Next
            lstRoles.EndUpdate()
        Catch ex As Exception
            lstRoles.EndUpdate()
            MessageBox.Show(ex.Message)
        End Try


        Try
            ' Roots are locations and children are that location's PBXs. Each tree node's Tag
            ' keeps its data object, so later handlers can tell locations from PBXs by type.
            Dim mdLocations As New TreeModel()
            Dim ndLocations As Node

            lstPBX.BeginUpdate()
            lstPBX.Model = mdLocations
            Dim mgPBX As New NodeRepository(cn)
            Dim pbxLocbrandID As Node
            For Each pbxManufacturer As Obneren.DAL.Node In mgPBX.GetAllNodes
                ndLocations = New Node(pbxManufacturer.Name)
                ndLocations.Tag = pbxManufacturer
                pbxLocbrandID = ndLocations
                mdLocations.Nodes.Add(pbxLocbrandID)
                ' A new PbxRepository is created for each location, and all of them share the same
                ' connection.
                Dim mlPBXs As New PbxRepository(cn)
                Dim oPBX As Obneren.DAL.PBX
                For Each oPBX In mlPBXs.GetPbxsByNode(pbxManufacturer)
                    ndLocations = New Node(oPBX.Name)
                    ndLocations.Tag = oPBX
                    pbxLocbrandID.Nodes.Add(ndLocations)
                Next
            Next

            lstPBX.ExpandAll()
            lstPBX.EndUpdate()

        Catch ex As Exception
            lstPBX.EndUpdate()
            MessageBox.Show(ex.Message)
        End Try
        Try
            ' Uses the same location roots as the PBX tree, but departments may nest below them,
            ' so each top-level department is expanded recursively.
            Dim oMod As New TreeModel()
            lstDepartments.BeginUpdate()

            Dim Deptmanager As New DepartmentRepository(cn)
            lstDepartments.Model = oMod
            Dim deptNode As Node
            Dim nodeManager As New NodeRepository(cn)
            For Each location As Obneren.DAL.Node In nodeManager.GetAllNodes
                deptNode = New Node(location.Name)
                deptNode.Tag = location
                Dim GrBrId As Node = deptNode
                oMod.Nodes.Add(GrBrId)
                For Each department As Obneren.DAL.Department In Deptmanager.GetDepartmentsByNode(location)
                    deptNode = New Node(department.Name)
                    deptNode.Tag = department
                    Dim currentNode As Node = deptNode
                    GrBrId.Nodes.Add(currentNode)
                    AddChildDepartments(Deptmanager, currentNode)
                Next
            Next
            lstDepartments.ExpandAll()
            lstDepartments.EndUpdate()
        Catch ex As Exception
            lstDepartments.EndUpdate()
            MessageBox.Show(ex.Message)
        End Try


        CueText.SetCueText(txtPassword, ResourceStrings.GetText246())

    End Sub


    ''' <summary>
    ''' Depth-first: for the Department in Father.Tag, adds one node per child and recurses into it,
    ''' stopping when a department has no children. Father.Tag must be a Department, so this is only
    ''' called with department nodes, never with location roots.
    ''' </summary>
    Private Sub AddChildDepartments(ByVal Manager As DepartmentRepository, ByVal Father As Node)
        Dim newDept As Node
        For Each childDept As Obneren.DAL.Department In Manager.GetChildDepartments(CType(Father.Tag, Obneren.DAL.Department))
            newDept = New Node(childDept.Name)
            newDept.Tag = childDept
            Dim currentNode As Node = newDept
            Father.Nodes.Add(currentNode)
            AddChildDepartments(Manager, currentNode)
        Next

    End Sub

#Region " Roles Selection "


    ''' <summary>
    ''' Both radio buttons share this handler. The PBX tree, its links and its label are usable only
    ''' while restricted access is selected.
    ''' </summary>
    Private Sub optEquipmentAccess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optEquipmentAccessRestricted.CheckedChanged, optEquipmentAccessALl.CheckedChanged
        lstPBX.Enabled = optEquipmentAccessRestricted.Checked
        lnkEquipmentAll.Enabled = lstPBX.Enabled
        lnkEquipmentClear.Enabled = lstPBX.Enabled
        lblEquipmentDescription.Enabled = lstPBX.Enabled
    End Sub

    Private Sub optDepartmentAccess_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optDepartmentAccessLimited.CheckedChanged, optDepartmentAccessAll.CheckedChanged
        lstDepartments.Enabled = optDepartmentAccessLimited.Checked
        lnkDepartmentsAll.Enabled = lstDepartments.Enabled
        lnkDepartmentsClear.Enabled = lstDepartments.Enabled
        lblDepartmentsDescription.Enabled = lstDepartments.Enabled
    End Sub

    ''' <summary>
    ''' Checks each model node, then calls the check-state handler itself with that node's path so
    ''' the node is recorded just as a click would record it. The handler's type test skips location
    ''' roots.
    ''' </summary>
    Private Sub lnkDepartmentsAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDepartmentsAll.LinkClicked
        For Each oNode As TreeNodeAdv In lstDepartments.AllNodes
            CType(oNode.Tag, Node).IsChecked = True
            NodeDepartmentsCheck_CheckStateChanged(Nothing, New TreePathEventArgs(lstDepartments.GetPath(oNode)))
        Next
    End Sub

    ''' <summary>
    ''' The handler only adds nodes, so after a clear every department node is in
    ''' _selectedDepartmentNodes with IsChecked False.
    ''' </summary>
    Private Sub lnkDepartmentsClear_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkDepartmentsClear.LinkClicked
        For Each oNode As TreeNodeAdv In lstDepartments.AllNodes
            CType(oNode.Tag, Node).IsChecked = False
            NodeDepartmentsCheck_CheckStateChanged(Nothing, New TreePathEventArgs(lstDepartments.GetPath(oNode)))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Same scheme as the department links, applied to the PBX tree and _selectedPbxNodes.
    ''' </summary>
    Private Sub lnkEquipmentAll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEquipmentAll.LinkClicked
        For Each oNode As TreeNodeAdv In lstPBX.AllNodes
            CType(oNode.Tag, Node).IsChecked = True
            nodeEquipmentCheck_CheckStateChanged(Nothing, New TreePathEventArgs(lstPBX.GetPath(oNode)))
        Next
    End Sub

    Private Sub lnkEquipmentClear_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkEquipmentClear.LinkClicked
        For Each oNode As TreeNodeAdv In lstPBX.AllNodes
            CType(oNode.Tag, Node).IsChecked = False
            nodeEquipmentCheck_CheckStateChanged(Nothing, New TreePathEventArgs(lstPBX.GetPath(oNode)))
        Next
    End Sub

    ''' <summary>
    ''' Tags a role item with 1 when it is toggled outside an update. ItemCheck fires before the new
    ''' state applies, so the tag marks a change but not its direction.
    ''' </summary>
    Private Sub lstRoles_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lstRoles.ItemCheck
        If Not Me.IsUpdating Then
            lstRoles.Items(e.Index).Tag = 1
        End If
    End Sub

    Private Sub lstRoles_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstRoles.ItemChecked
        If Not Me.IsUpdating Then
        End If
    End Sub

    Private Sub lstRoles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRoles.SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Shared by both trees. It hides the checkbox on rows whose model node holds a location
    ''' object, so only PBX and department rows can be checked. Other rows keep the value the
    ''' control supplied.
    ''' </summary>
    Private Sub nodeEquipmentType_IsVisibleValueNeeded(ByVal sender As Object, ByVal e As QuataRo.Controls.Tree.NodeControls.NodeControlValueEventArgs) Handles NodeDepartmentsCheck.IsVisibleValueNeeded, nodeEquipmentCheck.IsVisibleValueNeeded
        If TypeOf CType(CType(e, QuataRo.Controls.Tree.NodeControls.NodeEventArgs).Node.Tag, Node).Tag Is Obneren.DAL.Node Then
            e.Value = False
        End If
    End Sub

    ''' <summary>
    ''' Maps the event path back to its model node. The Contains test means repeated changes to the
    ''' same node add it only once.
    ''' </summary>
    Private Sub nodeEquipmentCheck_CheckStateChanged(ByVal sender As Object, ByVal e As QuataRo.Controls.Tree.TreePathEventArgs) Handles nodeEquipmentCheck.CheckStateChanged
        If Not IsUpdating Then
            Dim currentNode As Node = CType(lstPBX.FindNode(e.Path).Tag, Node)
            If Not _selectedPbxNodes.Contains(currentNode) AndAlso TypeOf currentNode.Tag Is Obneren.DAL.PBX Then
                _selectedPbxNodes.Add(currentNode)
            End If
        End If
    End Sub

    Private Sub NodeDepartmentsCheck_CheckStateChanged(ByVal sender As Object, ByVal e As QuataRo.Controls.Tree.TreePathEventArgs) Handles NodeDepartmentsCheck.CheckStateChanged
        If Not IsUpdating Then
            Dim currentNode As Node = CType(lstDepartments.FindNode(e.Path).Tag, Node)
            If Not _selectedDepartmentNodes.Contains(currentNode) AndAlso TypeOf currentNode.Tag Is Obneren.DAL.Department Then
                _selectedDepartmentNodes.Add(currentNode)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Re-arms the handlers once the form is on screen, so a caller that fills the form with
    ''' IsUpdating True before showing it gets normal tracking afterwards.
    ''' </summary>
    Private Sub frmUserEdit_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        IsUpdating = False
        txtLogin.Focus()
    End Sub

    Private Sub chkLoginDisabled_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLoginDisabled.CheckedChanged
        If Not Me.IsUpdating Then
            ' Through late binding, sets the property named by the decoded string to 1 on the
            ' checkbox that raised the event.
            CallByName(sender, StringResolver.DecodeString(1237705539), CallType.Let, 1)
        End If
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

    End Sub

    ''' <summary>
    ''' Shared by four text boxes. The copy runs only when txtLogin raised the event without having
    ''' focus, so text set from code fills an empty database user at once. Typing by the user waits
    ''' for txtLogin_Leave.
    ''' </summary>
    Private Sub pwdCredential_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtConfirmPassword.TextChanged, txtPassword.TextChanged, txtLogin.TextChanged, txtDatabaseUser.TextChanged
        Dim isValid As Boolean = True

        If sender Is txtLogin And Not txtLogin.Focused And txtDatabaseUser.TextLength = 0 And txtLogin.TextLength > 0 Then
            txtDatabaseUser.Text = txtLogin.Text
        End If

        ' Example: under SQL authentication, password "ab" with confirmation "a" disables OK. An
        ' empty password passes whatever the confirmation holds, and with Windows authentication
        ' the two fields are not compared.
        If txtPassword.Text <> txtConfirmPassword.Text And txtPassword.Text.Length > 0 And optSQLAuth.Checked Then
            isValid = False
        End If

        ' An empty login or database user disables OK whatever the password fields hold.
        If txtLogin.Text.Length = 0 Or txtDatabaseUser.Text.Length = 0 Then
            isValid = False
        End If

        cmdOK.Enabled = isValid
    End Sub

    Private Sub optSQLAuth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optSQLAuth.CheckedChanged, optWindowsAuth.CheckedChanged
        ' Both radio buttons share this handler. The SQL credentials panel is editable only for
        ' SQL authentication.
        pnlSQLAuth.Enabled = optSQLAuth.Checked
    End Sub

    Private Sub txtLogin_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLogin.Leave

        ' Fills the database user only while it is still empty, so a name the user entered there
        ' is kept.
        If txtLogin.Text.Length > 0 AndAlso txtDatabaseUser.Text.Length = 0 Then
            txtDatabaseUser.Text = txtLogin.Text
        End If

    End Sub

    ''' <summary>
    ''' Opens the directory browser owned by this window and looks only at the first returned path.
    ''' Split on "/", its last two segments joined by a backslash become the login, so a/b/c/d gives
    ''' c\d. A path with two or fewer segments leaves the login unchanged, and any error ends the
    ''' browse without a message.
    ''' </summary>
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Try

            Dim objAD As tsADUsersBrowser.BrowserClass
            Dim objADsPath As Array

            objAD = New tsADUsersBrowser.BrowserClassClass

            objADsPath = objAD.GetObjects(CInt(Me.Handle))



            For Each Obj As Object In objADsPath
                Dim strObj As String = Obj.ToString
                Dim arrObj() As String = strObj.Split(CChar("/"))

                If arrObj.Length > 2 Then
                    Me.txtLogin.Text = arrObj(arrObj.GetUpperBound(0) - 1) & "\" & arrObj(arrObj.GetUpperBound(0))
                    Exit Sub
                Else
                    Exit For
                End If

            Next

        Catch
        End Try

    End Sub

    ' Accessors the applets use to reach this form's data and controls.
    Friend ReadOnly Property lstEquipment() As QuataRo.Controls.Tree.TreeViewAdv
        Get
            ' Exposes the PBX tree under an equipment name.
            Return lstPBX
        End Get
    End Property

    Friend ReadOnly Property chkLoginEnabled() As CheckBox
        Get
            ' Returns chkLoginDisabled itself; its Checked value is not inverted despite the
            ' property name.
            Return chkLoginDisabled
        End Get
    End Property

End Class
