<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProviderEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProviderEdit))
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.TreeMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TreeAddCopyItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeRenameItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TreeDeleteItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TreeExportItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Separator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TreeRefreshItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteLink = New System.Windows.Forms.LinkLabel()
        Me.TreeMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'NameTextBox
        '
        resources.ApplyResources(Me.NameTextBox, "txtName")
        Me.NameTextBox.Name = "txtName"
        '
        'NameLabel
        '
        resources.ApplyResources(Me.NameLabel, "lblName")
        Me.NameLabel.Name = "lblName"
        '
        'DescriptionTextBox
        '
        resources.ApplyResources(Me.DescriptionTextBox, "txtDescription")
        Me.DescriptionTextBox.Name = "txtDescription"
        '
        'DescriptionLabel
        '
        resources.ApplyResources(Me.DescriptionLabel, "lblDescription")
        Me.DescriptionLabel.Name = "lblDescription"
        '
        'TreeMenu
        '
        resources.ApplyResources(Me.TreeMenu, "mnuTree")
        Me.TreeMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TreeAddCopyItem, Me.TreeRenameItem, Me.TreeDeleteItem, Me.Separator1, Me.TreeExportItem, Me.Separator2, Me.TreeRefreshItem})
        Me.TreeMenu.Name = "mnuTree"
        '
        'TreeAddCopyItem
        '
        resources.ApplyResources(Me.TreeAddCopyItem, "mnuTreeAddCopy")
        Me.TreeAddCopyItem.Name = "mnuTreeAddCopy"
        '
        'TreeRenameItem
        '
        resources.ApplyResources(Me.TreeRenameItem, "mnuTreeRename")
        Me.TreeRenameItem.Name = "mnuTreeRename"
        '
        'TreeDeleteItem
        '
        resources.ApplyResources(Me.TreeDeleteItem, "mnuTreeDelete")
        Me.TreeDeleteItem.Name = "mnuTreeDelete"
        '
        'Separator1
        '
        resources.ApplyResources(Me.Separator1, "ToolStripSeparator1")
        Me.Separator1.Name = "ToolStripSeparator1"
        '
        'TreeExportItem
        '
        resources.ApplyResources(Me.TreeExportItem, "mnuTreeExport")
        Me.TreeExportItem.Name = "mnuTreeExport"
        '
        'Separator2
        '
        resources.ApplyResources(Me.Separator2, "ToolStripSeparator2")
        Me.Separator2.Name = "ToolStripSeparator2"
        '
        'TreeRefreshItem
        '
        resources.ApplyResources(Me.TreeRefreshItem, "mnuTreeRefresh")
        Me.TreeRefreshItem.Name = "mnuTreeRefresh"
        '
        'DeleteLink
        '
        resources.ApplyResources(Me.DeleteLink, "lnkDelete")
        Me.DeleteLink.Name = "lnkDelete"
        Me.DeleteLink.TabStop = True
        '
        'ProviderEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.DeleteLink)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.DescriptionLabel)
        Me.Controls.Add(Me.NameTextBox)
        Me.Controls.Add(Me.NameLabel)
        Me.MinimumSize = New System.Drawing.Size(200, 200)
        Me.Name = "ProviderEdit"
        Me.TreeMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NameTextBox As System.Windows.Forms.TextBox
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TreeMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TreeRenameItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeRefreshItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeAddCopyItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteLink As System.Windows.Forms.LinkLabel
    Friend WithEvents TreeDeleteItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TreeExportItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Separator2 As System.Windows.Forms.ToolStripSeparator

End Class
