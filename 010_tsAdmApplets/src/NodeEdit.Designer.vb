<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NodeEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NodeEdit))
        Me.PbxListView = New BrightIdeasSoftware.ObjectListView()
        Me.NameColumn = New BrightIdeasSoftware.OLVColumn()
        Me.TypeColumn = New BrightIdeasSoftware.OLVColumn()
        Me.AddressColumn = New BrightIdeasSoftware.OLVColumn()
        Me.ContactColumn = New BrightIdeasSoftware.OLVColumn()
        Me.TelephoneColumn = New BrightIdeasSoftware.OLVColumn()
        Me.EmailColumn = New BrightIdeasSoftware.OLVColumn()
        Me.PbxContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PbxMenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.AddMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NodeNameLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.TreeContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TreeAddPbxMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeRenameMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeDeleteMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeMenuSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.TreeRefreshMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PbxListView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PbxContextMenu.SuspendLayout()
        Me.TreeContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'PbxListView
        '
        resources.ApplyResources(Me.PbxListView, "lstPBXs")
        Me.PbxListView.AllColumns.Add(Me.NameColumn)
        Me.PbxListView.AllColumns.Add(Me.TypeColumn)
        Me.PbxListView.AllColumns.Add(Me.AddressColumn)
        Me.PbxListView.AllColumns.Add(Me.ContactColumn)
        Me.PbxListView.AllColumns.Add(Me.TelephoneColumn)
        Me.PbxListView.AllColumns.Add(Me.EmailColumn)
        Me.PbxListView.AllowColumnReorder = True
        Me.PbxListView.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.PbxListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameColumn, Me.TypeColumn, Me.AddressColumn, Me.ContactColumn, Me.TelephoneColumn, Me.EmailColumn})
        Me.PbxListView.ContextMenuStrip = Me.PbxContextMenu
        Me.PbxListView.FullRowSelect = True
        Me.PbxListView.HideSelection = False
        Me.PbxListView.Name = "lstPBXs"
        Me.PbxListView.OverlayText.Text = resources.GetString("lstPBXs.OverlayText.Text")
        Me.PbxListView.ShowCommandMenuOnRightClick = True
        Me.PbxListView.ShowGroups = False
        Me.PbxListView.UseCompatibleStateImageBehavior = False
        Me.PbxListView.UseFiltering = True
        Me.PbxListView.View = System.Windows.Forms.View.Details
        '
        'NameColumn
        '
        Me.NameColumn.AspectName = "Name"
        resources.ApplyResources(Me.NameColumn, "colName")
        Me.NameColumn.MinimumWidth = 200
        Me.NameColumn.UseInitialLetterForGroup = True
        '
        'TypeColumn
        '
        Me.TypeColumn.AspectName = "abPBXTypeStr"
        Me.TypeColumn.AspectToStringFormat = ""
        Me.TypeColumn.FillsFreeSpace = True
        resources.ApplyResources(Me.TypeColumn, "colType")
        Me.TypeColumn.IsEditable = False
        Me.TypeColumn.MinimumWidth = 100
        '
        'AddressColumn
        '
        Me.AddressColumn.AspectName = "Address"
        resources.ApplyResources(Me.AddressColumn, "colAddress")
        Me.AddressColumn.IsEditable = False
        '
        'ContactColumn
        '
        Me.ContactColumn.AspectName = "Contact"
        resources.ApplyResources(Me.ContactColumn, "colContact")
        Me.ContactColumn.IsEditable = False
        Me.ContactColumn.MinimumWidth = 20
        '
        'TelephoneColumn
        '
        Me.TelephoneColumn.AspectName = "Telephone"
        resources.ApplyResources(Me.TelephoneColumn, "colTelephone")
        Me.TelephoneColumn.IsEditable = False
        '
        'EmailColumn
        '
        Me.EmailColumn.AspectName = "Email"
        resources.ApplyResources(Me.EmailColumn, "colEmail")
        Me.EmailColumn.IsEditable = False
        '
        'PbxContextMenu
        '
        resources.ApplyResources(Me.PbxContextMenu, "mnuContextPBX")
        Me.PbxContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenMenuItem, Me.PbxMenuSeparator, Me.AddMenuItem, Me.RenameMenuItem, Me.DeleteMenuItem})
        Me.PbxContextMenu.Name = "mnuContextPBX"
        '
        'OpenMenuItem
        '
        resources.ApplyResources(Me.OpenMenuItem, "mnuOpen")
        Me.OpenMenuItem.Name = "mnuOpen"
        '
        'PbxMenuSeparator
        '
        resources.ApplyResources(Me.PbxMenuSeparator, "ToolStripSeparator1")
        Me.PbxMenuSeparator.Name = "ToolStripSeparator1"
        '
        'AddMenuItem
        '
        resources.ApplyResources(Me.AddMenuItem, "mnuAdd")
        Me.AddMenuItem.Name = "mnuAdd"
        '
        'RenameMenuItem
        '
        resources.ApplyResources(Me.RenameMenuItem, "mnuRename")
        Me.RenameMenuItem.Name = "mnuRename"
        '
        'DeleteMenuItem
        '
        resources.ApplyResources(Me.DeleteMenuItem, "mnuDelete")
        Me.DeleteMenuItem.Name = "mnuDelete"
        '
        'NodeNameLabel
        '
        resources.ApplyResources(Me.NodeNameLabel, "lblNodeName")
        Me.NodeNameLabel.Name = "lblNodeName"
        '
        'NameTextBox
        '
        resources.ApplyResources(Me.NameTextBox, "txtName")
        Me.NameTextBox.Name = "txtName"
        '
        'TreeContextMenu
        '
        resources.ApplyResources(Me.TreeContextMenu, "mnuContextTree")
        Me.TreeContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TreeAddPbxMenuItem, Me.TreeRenameMenuItem, Me.TreeDeleteMenuItem, Me.TreeMenuSeparator, Me.TreeRefreshMenuItem})
        Me.TreeContextMenu.Name = "mnuContextTree"
        '
        'TreeAddPbxMenuItem
        '
        resources.ApplyResources(Me.TreeAddPbxMenuItem, "mnuTreeAddPBX")
        Me.TreeAddPbxMenuItem.Name = "mnuTreeAddPBX"
        '
        'TreeRenameMenuItem
        '
        resources.ApplyResources(Me.TreeRenameMenuItem, "mnuTreeRename")
        Me.TreeRenameMenuItem.Name = "mnuTreeRename"
        '
        'TreeDeleteMenuItem
        '
        resources.ApplyResources(Me.TreeDeleteMenuItem, "mnuTreeDelete")
        Me.TreeDeleteMenuItem.Name = "mnuTreeDelete"
        '
        'TreeMenuSeparator
        '
        resources.ApplyResources(Me.TreeMenuSeparator, "ToolStripMenuItem1")
        Me.TreeMenuSeparator.Name = "ToolStripMenuItem1"
        '
        'TreeRefreshMenuItem
        '
        resources.ApplyResources(Me.TreeRefreshMenuItem, "mnuTreeRefresh")
        Me.TreeRefreshMenuItem.Name = "mnuTreeRefresh"
        '
        'NodeEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.NodeNameLabel)
        Me.Controls.Add(Me.PbxListView)
        Me.Name = "NodeEdit"
        CType(Me.PbxListView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PbxContextMenu.ResumeLayout(False)
        Me.TreeContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents PbxListView As BrightIdeasSoftware.ObjectListView
    Friend WithEvents NameColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents TypeColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents ContactColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents NodeNameLabel As System.Windows.Forms.Label
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents AddressColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents TelephoneColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents EmailColumn As BrightIdeasSoftware.OLVColumn
    Friend WithEvents PbxContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TreeContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PbxMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RenameMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeRenameMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeMenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TreeRefreshMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeAddPbxMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeDeleteMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
