<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DayTypesEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DayTypesEdit))
        Me.lstDayTypes = New BrightIdeasSoftware.ObjectListView()
        Me.colDate = New BrightIdeasSoftware.OLVColumn()
        Me.colEveryYear = New BrightIdeasSoftware.OLVColumn()
        Me.colRegularDayType = New BrightIdeasSoftware.OLVColumn()
        Me.colDayType = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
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
        resources.ApplyResources(Me.lstDayTypes, "lstDayTypes")
        Me.lstDayTypes.AllColumns.Add(Me.colDate)
        Me.lstDayTypes.AllColumns.Add(Me.colEveryYear)
        Me.lstDayTypes.AllColumns.Add(Me.colRegularDayType)
        Me.lstDayTypes.AllColumns.Add(Me.colDayType)
        Me.lstDayTypes.AllColumns.Add(Me.colDescription)
        Me.lstDayTypes.AllowColumnReorder = True
        Me.lstDayTypes.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstDayTypes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDate, Me.colEveryYear, Me.colRegularDayType, Me.colDayType, Me.colDescription})
        Me.lstDayTypes.ContextMenuStrip = Me.mnuContext
        Me.lstDayTypes.FullRowSelect = True
        Me.lstDayTypes.HideSelection = False
        Me.lstDayTypes.Name = "lstDayTypes"
        Me.lstDayTypes.OverlayText.Text = resources.GetString("lstDayTypes.OverlayText.Text")
        Me.lstDayTypes.ShowCommandMenuOnRightClick = True
        Me.lstDayTypes.ShowGroups = False
        Me.lstDayTypes.UseCompatibleStateImageBehavior = False
        Me.lstDayTypes.UseFiltering = True
        Me.lstDayTypes.View = System.Windows.Forms.View.Details
        '
        'colDate
        '
        Me.colDate.AspectName = "DayDate"
        Me.colDate.AutoCompleteEditor = False
        Me.colDate.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colDate, "colDate")
        Me.colDate.IsEditable = False
        '
        'colEveryYear
        '
        Me.colEveryYear.AspectName = "EveryYear"
        resources.ApplyResources(Me.colEveryYear, "colEveryYear")
        Me.colEveryYear.IsEditable = False
        Me.colEveryYear.WordWrap = True
        '
        'colRegularDayType
        '
        Me.colRegularDayType.AspectName = "DayDate"
        resources.ApplyResources(Me.colRegularDayType, "colRegularDayType")
        '
        'colDayType
        '
        Me.colDayType.AspectName = "DayType"
        Me.colDayType.AutoCompleteEditor = False
        Me.colDayType.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colDayType, "colDayType")
        Me.colDayType.IsEditable = False
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.AutoCompleteEditor = False
        Me.colDescription.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        Me.colDescription.FillsFreeSpace = True
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.IsEditable = False
        '
        'mnuContext
        '
        resources.ApplyResources(Me.mnuContext, "mnuContext")
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuRename, Me.mnuRemove})
        Me.mnuContext.Name = "mnuContext"
        '
        'mnuAdd
        '
        resources.ApplyResources(Me.mnuAdd, "mnuAdd")
        Me.mnuAdd.Name = "mnuAdd"
        '
        'mnuEdit
        '
        resources.ApplyResources(Me.mnuEdit, "mnuEdit")
        Me.mnuEdit.Name = "mnuEdit"
        '
        'mnuRename
        '
        resources.ApplyResources(Me.mnuRename, "mnuRename")
        Me.mnuRename.Name = "mnuRename"
        '
        'mnuRemove
        '
        resources.ApplyResources(Me.mnuRemove, "mnuRemove")
        Me.mnuRemove.Name = "mnuRemove"
        '
        'mnuTree
        '
        resources.ApplyResources(Me.mnuTree, "mnuTree")
        Me.mnuTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRefresh})
        Me.mnuTree.Name = "mnuTree"
        '
        'mnuRefresh
        '
        resources.ApplyResources(Me.mnuRefresh, "mnuRefresh")
        Me.mnuRefresh.Name = "mnuRefresh"
        '
        'DayTypesEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstDayTypes)
        Me.Name = "DayTypesEdit"
        CType(Me.lstDayTypes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstDayTypes As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colDate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colEveryYear As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDayType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colRegularDayType As BrightIdeasSoftware.OLVColumn
End Class
