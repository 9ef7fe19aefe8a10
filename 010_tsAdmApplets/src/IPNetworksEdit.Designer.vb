<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IPNetworksEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IPNetworksEdit))
        Me.lstDayTypes = New BrightIdeasSoftware.ObjectListView()
        Me.colCIDR = New BrightIdeasSoftware.OLVColumn()
        Me.colNetwork = New BrightIdeasSoftware.OLVColumn()
        Me.colMask = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
        Me.colZone = New BrightIdeasSoftware.OLVColumn()
        Me.colCategory = New BrightIdeasSoftware.OLVColumn()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.lstDayTypes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstDayTypes
        '
        Me.lstDayTypes.AllColumns.Add(Me.colCIDR)
        Me.lstDayTypes.AllColumns.Add(Me.colNetwork)
        Me.lstDayTypes.AllColumns.Add(Me.colMask)
        Me.lstDayTypes.AllColumns.Add(Me.colDescription)
        Me.lstDayTypes.AllColumns.Add(Me.colZone)
        Me.lstDayTypes.AllColumns.Add(Me.colCategory)
        Me.lstDayTypes.AllowColumnReorder = True
        Me.lstDayTypes.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstDayTypes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCIDR, Me.colDescription, Me.colZone, Me.colCategory})
        Me.lstDayTypes.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstDayTypes, "lstDayTypes")
        Me.lstDayTypes.FullRowSelect = True
        Me.lstDayTypes.HideSelection = False
        Me.lstDayTypes.Name = "lstDayTypes"
        Me.lstDayTypes.ShowCommandMenuOnRightClick = True
        Me.lstDayTypes.ShowGroups = False
        Me.lstDayTypes.UseCompatibleStateImageBehavior = False
        Me.lstDayTypes.UseFiltering = True
        Me.lstDayTypes.View = System.Windows.Forms.View.Details
        '
        'colCIDR
        '
        Me.colCIDR.AspectName = ""
        resources.ApplyResources(Me.colCIDR, "colCIDR")
        '
        'colNetwork
        '
        Me.colNetwork.AspectName = "Network"
        Me.colNetwork.AutoCompleteEditor = False
        resources.ApplyResources(Me.colNetwork, "colNetwork")
        Me.colNetwork.IsEditable = False
        Me.colNetwork.IsVisible = False
        '
        'colMask
        '
        Me.colMask.AspectName = "Mask"
        resources.ApplyResources(Me.colMask, "colMask")
        Me.colMask.IsEditable = False
        Me.colMask.IsVisible = False
        Me.colMask.WordWrap = True
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.AutoCompleteEditor = False
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.FillsFreeSpace = True
        Me.colDescription.IsEditable = False
        '
        'colZone
        '
        Me.colZone.AspectName = "Zone"
        Me.colZone.AutoCompleteEditor = False
        resources.ApplyResources(Me.colZone, "colZone")
        Me.colZone.IsEditable = False
        '
        'colCategory
        '
        Me.colCategory.AspectName = "Category"
        resources.ApplyResources(Me.colCategory, "colCategory")
        Me.colCategory.IsEditable = False
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuRename, Me.mnuRemove})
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
        'IPNetworksEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstDayTypes)
        Me.Name = "IPNetworksEdit"
        CType(Me.lstDayTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstDayTypes As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colNetwork As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colMask As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCIDR As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colZone As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colCategory As BrightIdeasSoftware.OLVColumn

End Class
