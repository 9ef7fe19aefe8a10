<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PlanEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PlanEdit))
        Me.lstPlans = New BrightIdeasSoftware.ObjectListView()
        Me.colName = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
        Me.colServicesCount = New BrightIdeasSoftware.OLVColumn()
        Me.colDNsCount = New BrightIdeasSoftware.OLVColumn()
        Me.colID = New BrightIdeasSoftware.OLVColumn()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportOnlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.lstPlans, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstPlans
        '
        Me.lstPlans.AllColumns.Add(Me.colName)
        Me.lstPlans.AllColumns.Add(Me.colDescription)
        Me.lstPlans.AllColumns.Add(Me.colServicesCount)
        Me.lstPlans.AllColumns.Add(Me.colDNsCount)
        Me.lstPlans.AllColumns.Add(Me.colID)
        Me.lstPlans.AllowColumnReorder = True
        Me.lstPlans.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstPlans.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription, Me.colServicesCount})
        Me.lstPlans.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstPlans, "lstPlans")
        Me.lstPlans.FullRowSelect = True
        Me.lstPlans.HideSelection = False
        Me.lstPlans.Name = "lstPlans"
        Me.lstPlans.ShowCommandMenuOnRightClick = True
        Me.lstPlans.ShowGroups = False
        Me.lstPlans.UseCompatibleStateImageBehavior = False
        Me.lstPlans.UseFiltering = True
        Me.lstPlans.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        Me.colName.AutoCompleteEditor = False
        resources.ApplyResources(Me.colName, "colName")
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.IsEditable = False
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.WordWrap = True
        '
        'colServicesCount
        '
        Me.colServicesCount.AspectName = "Services.Count"
        Me.colServicesCount.IsEditable = False
        resources.ApplyResources(Me.colServicesCount, "colServicesCount")
        '
        'colDNsCount
        '
        Me.colDNsCount.AspectName = "DNs.Count"
        resources.ApplyResources(Me.colDNsCount, "colDNsCount")
        Me.colDNsCount.IsEditable = False
        Me.colDNsCount.IsVisible = False
        '
        'colID
        '
        Me.colID.AspectName = "ID"
        resources.ApplyResources(Me.colID, "colID")
        Me.colID.IsEditable = False
        Me.colID.IsVisible = False
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuRename, Me.mnuRemove, Me.ToolStripSeparator2, Me.ImportOnlineToolStripMenuItem})
        Me.mnuContext.Name = "mnuContext"
        resources.ApplyResources(Me.mnuContext, "mnuContext")
        '
        'mnuAdd
        '
        Me.mnuAdd.Name = "mnuAdd"
        resources.ApplyResources(Me.mnuAdd, "mnuAdd")
        '
        'mnuEdit
        '
        Me.mnuEdit.Name = "mnuEdit"
        resources.ApplyResources(Me.mnuEdit, "mnuEdit")
        '
        'mnuRename
        '
        Me.mnuRename.Name = "mnuRename"
        resources.ApplyResources(Me.mnuRename, "mnuRename")
        '
        'mnuRemove
        '
        Me.mnuRemove.Name = "mnuRemove"
        resources.ApplyResources(Me.mnuRemove, "mnuRemove")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'ImportOnlineToolStripMenuItem
        '
        Me.ImportOnlineToolStripMenuItem.Name = "ImportOnlineToolStripMenuItem"
        resources.ApplyResources(Me.ImportOnlineToolStripMenuItem, "ImportOnlineToolStripMenuItem")
        '
        'mnuTree
        '
        Me.mnuTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRefresh})
        Me.mnuTree.Name = "mnuTree"
        resources.ApplyResources(Me.mnuTree, "mnuTree")
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        resources.ApplyResources(Me.mnuRefresh, "mnuRefresh")
        '
        'PlanEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstPlans)
        Me.Name = "PlanEdit"
        CType(Me.lstPlans, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstPlans As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colServicesCount As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDNsCount As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportOnlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem

End Class
