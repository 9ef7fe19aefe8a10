<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UsersEdit
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UsersEdit))
        Me.lstUsers = New QuataRo.Controls.Tree.TreeViewAdv()
        Me.colName = New QuataRo.Controls.Tree.TreeColumn()
        Me.colLogin = New QuataRo.Controls.Tree.TreeColumn()
        Me.colRoles = New QuataRo.Controls.Tree.TreeColumn()
        Me.colPBXs = New QuataRo.Controls.Tree.TreeColumn()
        Me.colDepartment = New QuataRo.Controls.Tree.TreeColumn()
        Me.ListContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAddUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEditUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuDeleteUser = New System.Windows.Forms.ToolStripMenuItem()
        Me.NodeUserName = New QuataRo.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeLogin = New QuataRo.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeRoles = New QuataRo.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeDepartments = New QuataRo.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodePBXs = New QuataRo.Controls.Tree.NodeControls.NodeTextBox()
        Me.ListContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstUsers
        '
        resources.ApplyResources(Me.lstUsers, "lstUsers")
        Me.lstUsers.AllowColumnReorder = True
        Me.lstUsers.AutoRowHeight = True
        Me.lstUsers.BackColor = System.Drawing.SystemColors.Window
        Me.lstUsers.Columns.Add(Me.colName)
        Me.lstUsers.Columns.Add(Me.colLogin)
        Me.lstUsers.Columns.Add(Me.colRoles)
        Me.lstUsers.Columns.Add(Me.colPBXs)
        Me.lstUsers.Columns.Add(Me.colDepartment)
        Me.lstUsers.ContextMenuStrip = Me.ListContext
        Me.lstUsers.DefaultToolTipProvider = Nothing
        Me.lstUsers.DragDropMarkColor = System.Drawing.Color.Black
        Me.lstUsers.FullRowSelect = True
        Me.lstUsers.LineColor = System.Drawing.SystemColors.ControlDark
        Me.lstUsers.Model = Nothing
        Me.lstUsers.Name = "lstUsers"
        Me.lstUsers.NodeControls.Add(Me.NodeUserName)
        Me.lstUsers.NodeControls.Add(Me.NodeLogin)
        Me.lstUsers.NodeControls.Add(Me.NodeRoles)
        Me.lstUsers.NodeControls.Add(Me.NodeDepartments)
        Me.lstUsers.NodeControls.Add(Me.NodePBXs)
        Me.lstUsers.SelectedNode = Nothing
        Me.lstUsers.SelectionMode = QuataRo.Controls.Tree.TreeSelectionMode.Multi
        Me.lstUsers.ShowLines = False
        Me.lstUsers.ShowPlusMinus = False
        Me.lstUsers.UseColumns = True
        '
        'colName
        '
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.Sortable = True
        Me.colName.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colLogin
        '
        resources.ApplyResources(Me.colLogin, "colLogin")
        Me.colLogin.Sortable = True
        Me.colLogin.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colRoles
        '
        resources.ApplyResources(Me.colRoles, "colRoles")
        Me.colRoles.Sortable = True
        Me.colRoles.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colPBXs
        '
        resources.ApplyResources(Me.colPBXs, "colPBXs")
        Me.colPBXs.Sortable = True
        Me.colPBXs.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colDepartment
        '
        resources.ApplyResources(Me.colDepartment, "colDepartment")
        Me.colDepartment.Sortable = True
        Me.colDepartment.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'ListContext
        '
        resources.ApplyResources(Me.ListContext, "ListContext")
        Me.ListContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAddUser, Me.mnuEditUser, Me.mnuDeleteUser})
        Me.ListContext.Name = "ListContext"
        '
        'mnuAddUser
        '
        resources.ApplyResources(Me.mnuAddUser, "mnuAddUser")
        Me.mnuAddUser.Name = "mnuAddUser"
        '
        'mnuEditUser
        '
        resources.ApplyResources(Me.mnuEditUser, "mnuEditUser")
        Me.mnuEditUser.Name = "mnuEditUser"
        '
        'mnuDeleteUser
        '
        resources.ApplyResources(Me.mnuDeleteUser, "mnuDeleteUser")
        Me.mnuDeleteUser.Name = "mnuDeleteUser"
        '
        'NodeUserName
        '
        Me.NodeUserName.DataPropertyName = "Username"
        Me.NodeUserName.IncrementalSearchEnabled = True
        Me.NodeUserName.LeftMargin = 3
        Me.NodeUserName.ParentColumn = Me.colName
        Me.NodeUserName.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        '
        'NodeLogin
        '
        Me.NodeLogin.DataPropertyName = "Login"
        Me.NodeLogin.IncrementalSearchEnabled = True
        Me.NodeLogin.LeftMargin = 3
        Me.NodeLogin.ParentColumn = Me.colLogin
        Me.NodeLogin.Trimming = System.Drawing.StringTrimming.Character
        '
        'NodeRoles
        '
        Me.NodeRoles.DataPropertyName = "Roles"
        Me.NodeRoles.IncrementalSearchEnabled = True
        Me.NodeRoles.LeftMargin = 3
        Me.NodeRoles.ParentColumn = Me.colRoles
        Me.NodeRoles.Trimming = System.Drawing.StringTrimming.Character
        '
        'NodeDepartments
        '
        Me.NodeDepartments.DataPropertyName = "Departments"
        Me.NodeDepartments.IncrementalSearchEnabled = True
        Me.NodeDepartments.LeftMargin = 3
        Me.NodeDepartments.ParentColumn = Me.colDepartment
        Me.NodeDepartments.Trimming = System.Drawing.StringTrimming.Character
        '
        'NodePBXs
        '
        Me.NodePBXs.DataPropertyName = "PBXs"
        Me.NodePBXs.IncrementalSearchEnabled = True
        Me.NodePBXs.LeftMargin = 3
        Me.NodePBXs.ParentColumn = Me.colPBXs
        Me.NodePBXs.Trimming = System.Drawing.StringTrimming.Character
        '
        'UsersEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstUsers)
        Me.Name = "UsersEdit"
        Me.ListContext.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstUsers As QuataRo.Controls.Tree.TreeViewAdv
    Friend WithEvents ListContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAddUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEditUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDeleteUser As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colName As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents colLogin As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents colRoles As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents colPBXs As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents colDepartment As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents NodeUserName As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeLogin As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeRoles As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeDepartments As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodePBXs As QuataRo.Controls.Tree.NodeControls.NodeTextBox

End Class
