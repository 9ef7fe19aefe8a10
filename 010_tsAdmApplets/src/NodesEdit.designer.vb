<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NodesEdit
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NodesEdit))
        Me.lstNodes = New BrightIdeasSoftware.ObjectListView
        Me.colName = New BrightIdeasSoftware.OLVColumn
        Me.colEquipmentCount = New BrightIdeasSoftware.OLVColumn
        Me.mnuContextNodes = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuNodeOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuNodeAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNodeRename = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuNodeDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbUseAccounts = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbLimiting = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbTariffType = New System.Windows.Forms.ComboBox
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTreeRefresh = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.lstNodes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextNodes.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstNodes
        '
        resources.ApplyResources(Me.lstNodes, "lstNodes")
        Me.lstNodes.AllColumns.Add(Me.colName)
        Me.lstNodes.AllColumns.Add(Me.colEquipmentCount)
        Me.lstNodes.AllowColumnReorder = True
        Me.lstNodes.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstNodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colEquipmentCount})
        Me.lstNodes.ContextMenuStrip = Me.mnuContextNodes
        Me.lstNodes.FullRowSelect = True
        Me.lstNodes.HideSelection = False
        Me.lstNodes.Name = "lstNodes"
        Me.lstNodes.OverlayText.Text = resources.GetString("lstNodes.OverlayText")
        Me.lstNodes.ShowCommandMenuOnRightClick = True
        Me.lstNodes.ShowGroups = False
        Me.lstNodes.UseCompatibleStateImageBehavior = False
        Me.lstNodes.UseExplorerTheme = True
        Me.lstNodes.UseFiltering = True
        Me.lstNodes.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        Me.colName.AutoCompleteEditor = False
        Me.colName.FillsFreeSpace = True
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.MinimumWidth = 200
        Me.colName.UseInitialLetterForGroup = True
        '
        'colEquipmentCount
        '
        Me.colEquipmentCount.AspectName = "EquipmentCount"
        resources.ApplyResources(Me.colEquipmentCount, "colEquipmentCount")
        Me.colEquipmentCount.IsEditable = False
        '
        'mnuContextNodes
        '
        resources.ApplyResources(Me.mnuContextNodes, "mnuContextNodes")
        Me.mnuContextNodes.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuNodeOpen, Me.ToolStripSeparator1, Me.mnuNodeAdd, Me.mnuNodeRename, Me.mnuNodeDelete})
        Me.mnuContextNodes.Name = "mnuContextNodes"
        '
        'mnuNodeOpen
        '
        resources.ApplyResources(Me.mnuNodeOpen, "mnuNodeOpen")
        Me.mnuNodeOpen.Name = "mnuNodeOpen"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'mnuNodeAdd
        '
        resources.ApplyResources(Me.mnuNodeAdd, "mnuNodeAdd")
        Me.mnuNodeAdd.Name = "mnuNodeAdd"
        '
        'mnuNodeRename
        '
        resources.ApplyResources(Me.mnuNodeRename, "mnuNodeRename")
        Me.mnuNodeRename.Name = "mnuNodeRename"
        '
        'mnuNodeDelete
        '
        resources.ApplyResources(Me.mnuNodeDelete, "mnuNodeDelete")
        Me.mnuNodeDelete.Name = "mnuNodeDelete"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cmbUseAccounts
        '
        resources.ApplyResources(Me.cmbUseAccounts, "cmbUseAccounts")
        Me.cmbUseAccounts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUseAccounts.FormattingEnabled = True
        Me.cmbUseAccounts.Items.AddRange(New Object() {resources.GetString("cmbUseAccounts.Items"), resources.GetString("cmbUseAccounts.Items1")})
        Me.cmbUseAccounts.Name = "cmbUseAccounts"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'cmbLimiting
        '
        resources.ApplyResources(Me.cmbLimiting, "cmbLimiting")
        Me.cmbLimiting.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLimiting.FormattingEnabled = True
        Me.cmbLimiting.Items.AddRange(New Object() {resources.GetString("cmbLimiting.Items"), resources.GetString("cmbLimiting.Items1"), resources.GetString("cmbLimiting.Items2"), resources.GetString("cmbLimiting.Items3"), resources.GetString("cmbLimiting.Items4"), resources.GetString("cmbLimiting.Items5")})
        Me.cmbLimiting.Name = "cmbLimiting"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'cmbTariffType
        '
        resources.ApplyResources(Me.cmbTariffType, "cmbTariffType")
        Me.cmbTariffType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTariffType.FormattingEnabled = True
        Me.cmbTariffType.Items.AddRange(New Object() {resources.GetString("cmbTariffType.Items"), resources.GetString("cmbTariffType.Items1"), resources.GetString("cmbTariffType.Items2")})
        Me.cmbTariffType.Name = "cmbTariffType"
        '
        'mnuTree
        '
        resources.ApplyResources(Me.mnuTree, "mnuTree")
        Me.mnuTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTreeRefresh})
        Me.mnuTree.Name = "mnuTree"
        '
        'mnuTreeRefresh
        '
        resources.ApplyResources(Me.mnuTreeRefresh, "mnuTreeRefresh")
        Me.mnuTreeRefresh.Name = "mnuTreeRefresh"
        '
        'NodesEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbTariffType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbLimiting)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbUseAccounts)
        Me.Controls.Add(Me.lstNodes)
        Me.Name = "NodesEdit"
        CType(Me.lstNodes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextNodes.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstNodes As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbUseAccounts As System.Windows.Forms.ComboBox
    Friend WithEvents mnuContextNodes As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuNodeOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuNodeAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNodeRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuNodeDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbLimiting As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbTariffType As System.Windows.Forms.ComboBox
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTreeRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colEquipmentCount As BrightIdeasSoftware.OLVColumn

End Class
