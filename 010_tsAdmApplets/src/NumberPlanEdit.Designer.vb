<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NumberPlanEdit
    Inherits System.Windows.Forms.UserControl

#Region "Component Designer generated code "

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NumberPlanEdit))
        Me.lstDNRanges = New BrightIdeasSoftware.ObjectListView()
        Me.colName = New BrightIdeasSoftware.OLVColumn()
        Me.colType = New BrightIdeasSoftware.OLVColumn()
        Me.colFrom = New BrightIdeasSoftware.OLVColumn()
        Me.colTo = New BrightIdeasSoftware.OLVColumn()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.lstDNRanges, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstDNRanges
        '
        Me.lstDNRanges.AllColumns.Add(Me.colName)
        Me.lstDNRanges.AllColumns.Add(Me.colType)
        Me.lstDNRanges.AllColumns.Add(Me.colFrom)
        Me.lstDNRanges.AllColumns.Add(Me.colTo)
        Me.lstDNRanges.AllowColumnReorder = True
        Me.lstDNRanges.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstDNRanges.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colType, Me.colFrom, Me.colTo})
        Me.lstDNRanges.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstDNRanges, "lstDNRanges")
        Me.lstDNRanges.FullRowSelect = True
        Me.lstDNRanges.HideSelection = False
        Me.lstDNRanges.Name = "lstDNRanges"
        Me.lstDNRanges.ShowCommandMenuOnRightClick = True
        Me.lstDNRanges.ShowGroups = False
        Me.lstDNRanges.UseCompatibleStateImageBehavior = False
        Me.lstDNRanges.UseFiltering = True
        Me.lstDNRanges.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        Me.colName.AutoCompleteEditor = False
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.UseInitialLetterForGroup = True
        '
        'colType
        '
        Me.colType.AspectName = "Type"
        Me.colType.IsEditable = False
        resources.ApplyResources(Me.colType, "colType")
        Me.colType.WordWrap = True
        '
        'colFrom
        '
        Me.colFrom.AspectName = "FromNr"
        Me.colFrom.AutoCompleteEditor = False
        Me.colFrom.IsEditable = False
        resources.ApplyResources(Me.colFrom, "colFrom")
        '
        'colTo
        '
        Me.colTo.AspectName = "ToNr"
        Me.colTo.AutoCompleteEditor = False
        Me.colTo.IsEditable = False
        resources.ApplyResources(Me.colTo, "colTo")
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
        'NumberPlanEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstDNRanges)
        Me.Name = "NumberPlanEdit"
        CType(Me.lstDNRanges, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lstDNRanges As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colFrom As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTo As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
