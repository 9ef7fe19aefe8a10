<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUserEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUserEdit))
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.txtLogin = New System.Windows.Forms.TextBox
        Me.txtDatabaseUser = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblRoleDescription = New System.Windows.Forms.Label
        Me.lstRoles = New System.Windows.Forms.ListView
        Me.colRoleName = New System.Windows.Forms.ColumnHeader
        Me.lblEquipmentDescription = New System.Windows.Forms.Label
        Me.tabUser = New System.Windows.Forms.TabControl
        Me.tabUserCredentials = New System.Windows.Forms.TabPage
        Me.pnlSQLAuth = New System.Windows.Forms.Panel
        Me.chkLoginDisabled = New System.Windows.Forms.CheckBox
        Me.txtConfirmPassword = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtPassword = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.optSQLAuth = New System.Windows.Forms.RadioButton
        Me.optWindowsAuth = New System.Windows.Forms.RadioButton
        Me.tabPBXs = New System.Windows.Forms.TabPage
        Me.lnkEquipmentClear = New System.Windows.Forms.LinkLabel
        Me.lnkEquipmentAll = New System.Windows.Forms.LinkLabel
        Me.optEquipmentAccessRestricted = New System.Windows.Forms.RadioButton
        Me.optEquipmentAccessALl = New System.Windows.Forms.RadioButton
        Me.lstPBX = New QuataRo.Controls.Tree.TreeViewAdv
        Me.colEquipmentName = New QuataRo.Controls.Tree.TreeColumn
        Me.colEquipmentType = New QuataRo.Controls.Tree.TreeColumn
        Me.colEquipmentAddress = New QuataRo.Controls.Tree.TreeColumn
        Me.nodeEquipmentCheck = New QuataRo.Controls.Tree.NodeControls.NodeCheckBox
        Me.nodeEquipmentName = New QuataRo.Controls.Tree.NodeControls.NodeTextBox
        Me.nodeEquipmentType = New QuataRo.Controls.Tree.NodeControls.NodeTextBox
        Me.nodeEquipmentAddress = New QuataRo.Controls.Tree.NodeControls.NodeTextBox
        Me.tabDepartments = New System.Windows.Forms.TabPage
        Me.lnkDepartmentsClear = New System.Windows.Forms.LinkLabel
        Me.lnkDepartmentsAll = New System.Windows.Forms.LinkLabel
        Me.optDepartmentAccessLimited = New System.Windows.Forms.RadioButton
        Me.optDepartmentAccessAll = New System.Windows.Forms.RadioButton
        Me.lstDepartments = New QuataRo.Controls.Tree.TreeViewAdv
        Me.colDepartmentsName = New QuataRo.Controls.Tree.TreeColumn
        Me.NodeDepartmentsCheck = New QuataRo.Controls.Tree.NodeControls.NodeCheckBox
        Me.nodeDepartmentsName = New QuataRo.Controls.Tree.NodeControls.NodeTextBox
        Me.lblDepartmentsDescription = New System.Windows.Forms.Label
        Me.cmdBrowse = New System.Windows.Forms.Button
        Me.CueText = New QuataRo.Shared.Components.UI.CueProvider
        Me.wndPersist = New QuataRo.Shared.Components.UI.PersistWindowState
        Me.pnlProcessControl.SuspendLayout()
        Me.tabUser.SuspendLayout()
        Me.tabUserCredentials.SuspendLayout()
        Me.pnlSQLAuth.SuspendLayout()
        Me.tabPBXs.SuspendLayout()
        Me.tabDepartments.SuspendLayout()
        CType(Me.CueText, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'pnlProcessControl
        '
        resources.ApplyResources(Me.pnlProcessControl, "pnlProcessControl")
        Me.pnlProcessControl.Controls.Add(Me.cmdOK, 0, 0)
        Me.pnlProcessControl.Controls.Add(Me.cmdCancel, 1, 0)
        Me.pnlProcessControl.Name = "pnlProcessControl"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'txtLogin
        '
        resources.ApplyResources(Me.txtLogin, "txtLogin")
        Me.txtLogin.Name = "txtLogin"
        Me.txtLogin.ReadOnly = True
        '
        'txtDatabaseUser
        '
        resources.ApplyResources(Me.txtDatabaseUser, "txtDatabaseUser")
        Me.txtDatabaseUser.Name = "txtDatabaseUser"
        Me.txtDatabaseUser.ReadOnly = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lblRoleDescription
        '
        resources.ApplyResources(Me.lblRoleDescription, "lblRoleDescription")
        Me.lblRoleDescription.Name = "lblRoleDescription"
        '
        'lstRoles
        '
        resources.ApplyResources(Me.lstRoles, "lstRoles")
        Me.lstRoles.CheckBoxes = True
        Me.lstRoles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colRoleName})
        Me.lstRoles.FullRowSelect = True
        Me.lstRoles.HideSelection = False
        Me.lstRoles.MultiSelect = False
        Me.lstRoles.Name = "lstRoles"
        Me.lstRoles.UseCompatibleStateImageBehavior = False
        Me.lstRoles.View = System.Windows.Forms.View.Details
        '
        'colRoleName
        '
        resources.ApplyResources(Me.colRoleName, "colRoleName")
        '
        'lblEquipmentDescription
        '
        resources.ApplyResources(Me.lblEquipmentDescription, "lblEquipmentDescription")
        Me.lblEquipmentDescription.Name = "lblEquipmentDescription"
        '
        'tabUser
        '
        resources.ApplyResources(Me.tabUser, "tabUser")
        Me.tabUser.Controls.Add(Me.tabUserCredentials)
        Me.tabUser.Controls.Add(Me.tabPBXs)
        Me.tabUser.Controls.Add(Me.tabDepartments)
        Me.tabUser.Name = "tabUser"
        Me.tabUser.SelectedIndex = 0
        '
        'tabUserCredentials
        '
        Me.tabUserCredentials.Controls.Add(Me.cmdBrowse)
        Me.tabUserCredentials.Controls.Add(Me.pnlSQLAuth)
        Me.tabUserCredentials.Controls.Add(Me.optSQLAuth)
        Me.tabUserCredentials.Controls.Add(Me.optWindowsAuth)
        Me.tabUserCredentials.Controls.Add(Me.Label1)
        Me.tabUserCredentials.Controls.Add(Me.txtLogin)
        Me.tabUserCredentials.Controls.Add(Me.lstRoles)
        Me.tabUserCredentials.Controls.Add(Me.Label3)
        Me.tabUserCredentials.Controls.Add(Me.txtDatabaseUser)
        Me.tabUserCredentials.Controls.Add(Me.lblRoleDescription)
        resources.ApplyResources(Me.tabUserCredentials, "tabUserCredentials")
        Me.tabUserCredentials.Name = "tabUserCredentials"
        Me.tabUserCredentials.UseVisualStyleBackColor = True
        '
        'pnlSQLAuth
        '
        resources.ApplyResources(Me.pnlSQLAuth, "pnlSQLAuth")
        Me.pnlSQLAuth.Controls.Add(Me.chkLoginDisabled)
        Me.pnlSQLAuth.Controls.Add(Me.txtConfirmPassword)
        Me.pnlSQLAuth.Controls.Add(Me.Label5)
        Me.pnlSQLAuth.Controls.Add(Me.txtPassword)
        Me.pnlSQLAuth.Controls.Add(Me.Label2)
        Me.pnlSQLAuth.Name = "pnlSQLAuth"
        '
        'chkLoginDisabled
        '
        resources.ApplyResources(Me.chkLoginDisabled, "chkLoginDisabled")
        Me.chkLoginDisabled.Name = "chkLoginDisabled"
        Me.chkLoginDisabled.UseVisualStyleBackColor = True
        '
        'txtConfirmPassword
        '
        resources.ApplyResources(Me.txtConfirmPassword, "txtConfirmPassword")
        Me.txtConfirmPassword.Name = "txtConfirmPassword"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.CueText.SetCueText(Me.txtPassword, resources.GetString("txtPassword.Cue"))
        Me.txtPassword.Name = "txtPassword"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'optSQLAuth
        '
        resources.ApplyResources(Me.optSQLAuth, "optSQLAuth")
        Me.optSQLAuth.Name = "optSQLAuth"
        Me.optSQLAuth.TabStop = True
        Me.optSQLAuth.UseVisualStyleBackColor = True
        '
        'optWindowsAuth
        '
        resources.ApplyResources(Me.optWindowsAuth, "optWindowsAuth")
        Me.optWindowsAuth.Name = "optWindowsAuth"
        Me.optWindowsAuth.TabStop = True
        Me.optWindowsAuth.UseVisualStyleBackColor = True
        '
        'tabPBXs
        '
        Me.tabPBXs.Controls.Add(Me.lnkEquipmentClear)
        Me.tabPBXs.Controls.Add(Me.lnkEquipmentAll)
        Me.tabPBXs.Controls.Add(Me.optEquipmentAccessRestricted)
        Me.tabPBXs.Controls.Add(Me.optEquipmentAccessALl)
        Me.tabPBXs.Controls.Add(Me.lstPBX)
        Me.tabPBXs.Controls.Add(Me.lblEquipmentDescription)
        resources.ApplyResources(Me.tabPBXs, "tabPBXs")
        Me.tabPBXs.Name = "tabPBXs"
        Me.tabPBXs.UseVisualStyleBackColor = True
        '
        'lnkEquipmentClear
        '
        resources.ApplyResources(Me.lnkEquipmentClear, "lnkEquipmentClear")
        Me.lnkEquipmentClear.Name = "lnkEquipmentClear"
        Me.lnkEquipmentClear.TabStop = True
        '
        'lnkEquipmentAll
        '
        resources.ApplyResources(Me.lnkEquipmentAll, "lnkEquipmentAll")
        Me.lnkEquipmentAll.Name = "lnkEquipmentAll"
        Me.lnkEquipmentAll.TabStop = True
        '
        'optEquipmentAccessRestricted
        '
        resources.ApplyResources(Me.optEquipmentAccessRestricted, "optEquipmentAccessRestricted")
        Me.optEquipmentAccessRestricted.Name = "optEquipmentAccessRestricted"
        Me.optEquipmentAccessRestricted.TabStop = True
        Me.optEquipmentAccessRestricted.UseVisualStyleBackColor = True
        '
        'optEquipmentAccessALl
        '
        resources.ApplyResources(Me.optEquipmentAccessALl, "optEquipmentAccessALl")
        Me.optEquipmentAccessALl.Name = "optEquipmentAccessALl"
        Me.optEquipmentAccessALl.TabStop = True
        Me.optEquipmentAccessALl.UseVisualStyleBackColor = True
        '
        'lstPBX
        '
        resources.ApplyResources(Me.lstPBX, "lstPBX")
        Me.lstPBX.BackColor = System.Drawing.SystemColors.Window
        Me.lstPBX.Columns.Add(Me.colEquipmentName)
        Me.lstPBX.Columns.Add(Me.colEquipmentType)
        Me.lstPBX.Columns.Add(Me.colEquipmentAddress)
        Me.lstPBX.DefaultToolTipProvider = Nothing
        Me.lstPBX.DragDropMarkColor = System.Drawing.Color.Black
        Me.lstPBX.FullRowSelect = True
        Me.lstPBX.LineColor = System.Drawing.SystemColors.ControlDark
        Me.lstPBX.Model = Nothing
        Me.lstPBX.Name = "lstPBX"
        Me.lstPBX.NodeControls.Add(Me.nodeEquipmentCheck)
        Me.lstPBX.NodeControls.Add(Me.nodeEquipmentName)
        Me.lstPBX.NodeControls.Add(Me.nodeEquipmentType)
        Me.lstPBX.NodeControls.Add(Me.nodeEquipmentAddress)
        Me.lstPBX.SelectedNode = Nothing
        Me.lstPBX.UseColumns = True
        '
        'colEquipmentName
        '
        resources.ApplyResources(Me.colEquipmentName, "colEquipmentName")
        Me.colEquipmentName.MinColumnWidth = 100
        Me.colEquipmentName.Sortable = True
        Me.colEquipmentName.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colEquipmentType
        '
        resources.ApplyResources(Me.colEquipmentType, "colEquipmentType")
        Me.colEquipmentType.IsVisible = False
        Me.colEquipmentType.Sortable = True
        Me.colEquipmentType.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colEquipmentAddress
        '
        resources.ApplyResources(Me.colEquipmentAddress, "colEquipmentAddress")
        Me.colEquipmentAddress.IsVisible = False
        Me.colEquipmentAddress.Sortable = True
        Me.colEquipmentAddress.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'nodeEquipmentCheck
        '
        Me.nodeEquipmentCheck.DataPropertyName = "Name"
        Me.nodeEquipmentCheck.EditEnabled = True
        Me.nodeEquipmentCheck.LeftMargin = 0
        Me.nodeEquipmentCheck.ParentColumn = Me.colEquipmentName
        '
        'nodeEquipmentName
        '
        Me.nodeEquipmentName.DataPropertyName = "Value"
        Me.nodeEquipmentName.IncrementalSearchEnabled = True
        Me.nodeEquipmentName.LeftMargin = 3
        Me.nodeEquipmentName.ParentColumn = Me.colEquipmentName
        '
        'nodeEquipmentType
        '
        Me.nodeEquipmentType.DataPropertyName = "TypeName"
        Me.nodeEquipmentType.IncrementalSearchEnabled = True
        Me.nodeEquipmentType.LeftMargin = 3
        Me.nodeEquipmentType.ParentColumn = Me.colEquipmentType
        '
        'nodeEquipmentAddress
        '
        Me.nodeEquipmentAddress.DataPropertyName = "Address"
        Me.nodeEquipmentAddress.IncrementalSearchEnabled = True
        Me.nodeEquipmentAddress.LeftMargin = 3
        Me.nodeEquipmentAddress.ParentColumn = Me.colEquipmentAddress
        '
        'tabDepartments
        '
        Me.tabDepartments.Controls.Add(Me.lnkDepartmentsClear)
        Me.tabDepartments.Controls.Add(Me.lnkDepartmentsAll)
        Me.tabDepartments.Controls.Add(Me.optDepartmentAccessLimited)
        Me.tabDepartments.Controls.Add(Me.optDepartmentAccessAll)
        Me.tabDepartments.Controls.Add(Me.lstDepartments)
        Me.tabDepartments.Controls.Add(Me.lblDepartmentsDescription)
        resources.ApplyResources(Me.tabDepartments, "tabDepartments")
        Me.tabDepartments.Name = "tabDepartments"
        Me.tabDepartments.UseVisualStyleBackColor = True
        '
        'lnkDepartmentsClear
        '
        resources.ApplyResources(Me.lnkDepartmentsClear, "lnkDepartmentsClear")
        Me.lnkDepartmentsClear.Name = "lnkDepartmentsClear"
        Me.lnkDepartmentsClear.TabStop = True
        '
        'lnkDepartmentsAll
        '
        resources.ApplyResources(Me.lnkDepartmentsAll, "lnkDepartmentsAll")
        Me.lnkDepartmentsAll.Name = "lnkDepartmentsAll"
        Me.lnkDepartmentsAll.TabStop = True
        '
        'optDepartmentAccessLimited
        '
        resources.ApplyResources(Me.optDepartmentAccessLimited, "optDepartmentAccessLimited")
        Me.optDepartmentAccessLimited.Name = "optDepartmentAccessLimited"
        Me.optDepartmentAccessLimited.TabStop = True
        Me.optDepartmentAccessLimited.UseVisualStyleBackColor = True
        '
        'optDepartmentAccessAll
        '
        resources.ApplyResources(Me.optDepartmentAccessAll, "optDepartmentAccessAll")
        Me.optDepartmentAccessAll.Name = "optDepartmentAccessAll"
        Me.optDepartmentAccessAll.TabStop = True
        Me.optDepartmentAccessAll.UseVisualStyleBackColor = True
        '
        'lstDepartments
        '
        resources.ApplyResources(Me.lstDepartments, "lstDepartments")
        Me.lstDepartments.BackColor = System.Drawing.SystemColors.Window
        Me.lstDepartments.Columns.Add(Me.colDepartmentsName)
        Me.lstDepartments.DefaultToolTipProvider = Nothing
        Me.lstDepartments.DragDropMarkColor = System.Drawing.Color.Black
        Me.lstDepartments.FullRowSelect = True
        Me.lstDepartments.LineColor = System.Drawing.SystemColors.ControlDark
        Me.lstDepartments.Model = Nothing
        Me.lstDepartments.Name = "lstDepartments"
        Me.lstDepartments.NodeControls.Add(Me.NodeDepartmentsCheck)
        Me.lstDepartments.NodeControls.Add(Me.nodeDepartmentsName)
        Me.lstDepartments.SelectedNode = Nothing
        Me.lstDepartments.UseColumns = True
        '
        'colDepartmentsName
        '
        resources.ApplyResources(Me.colDepartmentsName, "colDepartmentsName")
        Me.colDepartmentsName.MinColumnWidth = 100
        Me.colDepartmentsName.Sortable = True
        Me.colDepartmentsName.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'NodeDepartmentsCheck
        '
        Me.NodeDepartmentsCheck.DataPropertyName = "Name"
        Me.NodeDepartmentsCheck.EditEnabled = True
        Me.NodeDepartmentsCheck.LeftMargin = 0
        Me.NodeDepartmentsCheck.ParentColumn = Me.colDepartmentsName
        '
        'nodeDepartmentsName
        '
        Me.nodeDepartmentsName.DataPropertyName = "Value"
        Me.nodeDepartmentsName.IncrementalSearchEnabled = True
        Me.nodeDepartmentsName.LeftMargin = 3
        Me.nodeDepartmentsName.ParentColumn = Me.colDepartmentsName
        '
        'lblDepartmentsDescription
        '
        resources.ApplyResources(Me.lblDepartmentsDescription, "lblDepartmentsDescription")
        Me.lblDepartmentsDescription.Name = "lblDepartmentsDescription"
        '
        'cmdBrowse
        '
        resources.ApplyResources(Me.cmdBrowse, "cmdBrowse")
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'wndPersist
        '
        Me.wndPersist.AllowSaveMinimized = False
        Me.wndPersist.Parent = Me
        Me.wndPersist.RegistryPath = StringResolver.DecodeString(1237705633)
        '
        'frmUserEdit
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.tabUser)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUserEdit"
        Me.ShowIcon = False
        Me.pnlProcessControl.ResumeLayout(False)
        Me.tabUser.ResumeLayout(False)
        Me.tabUserCredentials.ResumeLayout(False)
        Me.tabUserCredentials.PerformLayout()
        Me.pnlSQLAuth.ResumeLayout(False)
        Me.pnlSQLAuth.PerformLayout()
        Me.tabPBXs.ResumeLayout(False)
        Me.tabPBXs.PerformLayout()
        Me.tabDepartments.ResumeLayout(False)
        Me.tabDepartments.PerformLayout()
        CType(Me.CueText, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents txtDatabaseUser As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblRoleDescription As System.Windows.Forms.Label
    Friend WithEvents lstRoles As System.Windows.Forms.ListView
    Friend WithEvents colRoleName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblEquipmentDescription As System.Windows.Forms.Label
    Friend WithEvents tabUser As System.Windows.Forms.TabControl
    Friend WithEvents tabUserCredentials As System.Windows.Forms.TabPage
    Friend WithEvents optSQLAuth As System.Windows.Forms.RadioButton
    Friend WithEvents optWindowsAuth As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtConfirmPassword As System.Windows.Forms.TextBox
    Friend WithEvents tabPBXs As System.Windows.Forms.TabPage
    Friend WithEvents tabDepartments As System.Windows.Forms.TabPage
    Friend WithEvents lstDepartments As QuataRo.Controls.Tree.TreeViewAdv
    Friend WithEvents lstPBX As QuataRo.Controls.Tree.TreeViewAdv
    Friend WithEvents colEquipmentName As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents colEquipmentType As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents colEquipmentAddress As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents nodeEquipmentName As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeEquipmentType As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents nodeEquipmentAddress As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents colDepartmentsName As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents nodeDepartmentsName As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents optEquipmentAccessRestricted As System.Windows.Forms.RadioButton
    Friend WithEvents optEquipmentAccessALl As System.Windows.Forms.RadioButton
    Friend WithEvents optDepartmentAccessLimited As System.Windows.Forms.RadioButton
    Friend WithEvents optDepartmentAccessAll As System.Windows.Forms.RadioButton
    Friend WithEvents NodeDepartmentsCheck As QuataRo.Controls.Tree.NodeControls.NodeCheckBox
    Friend WithEvents nodeEquipmentCheck As QuataRo.Controls.Tree.NodeControls.NodeCheckBox
    Friend WithEvents chkLoginDisabled As System.Windows.Forms.CheckBox
    Friend WithEvents CueText As QuataRo.Shared.Components.UI.CueProvider
    Friend WithEvents lnkEquipmentClear As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkEquipmentAll As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDepartmentsClear As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDepartmentsAll As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDepartmentsDescription As System.Windows.Forms.Label
    Friend WithEvents pnlSQLAuth As System.Windows.Forms.Panel
    Friend WithEvents wndPersist As QuataRo.Shared.Components.UI.PersistWindowState
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
End Class
