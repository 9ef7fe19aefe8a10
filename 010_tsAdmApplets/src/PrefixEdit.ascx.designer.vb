<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrefixEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrefixEdit))
        Me.lstPrefixes = New BrightIdeasSoftware.ObjectListView
        Me.colName = New BrightIdeasSoftware.OLVColumn
        Me.colPrefix = New BrightIdeasSoftware.OLVColumn
        Me.colTemplate = New BrightIdeasSoftware.OLVColumn
        Me.colLength = New BrightIdeasSoftware.OLVColumn
        Me.colReplaceTo = New BrightIdeasSoftware.OLVColumn
        Me.colProvider = New BrightIdeasSoftware.OLVColumn
        Me.colFromDate = New BrightIdeasSoftware.OLVColumn
        Me.colToDate = New BrightIdeasSoftware.OLVColumn
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.lstPrefixes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstPrefixes
        '
        Me.lstPrefixes.AllColumns.Add(Me.colName)
        Me.lstPrefixes.AllColumns.Add(Me.colPrefix)
        Me.lstPrefixes.AllColumns.Add(Me.colTemplate)
        Me.lstPrefixes.AllColumns.Add(Me.colLength)
        Me.lstPrefixes.AllColumns.Add(Me.colReplaceTo)
        Me.lstPrefixes.AllColumns.Add(Me.colProvider)
        Me.lstPrefixes.AllColumns.Add(Me.colFromDate)
        Me.lstPrefixes.AllColumns.Add(Me.colToDate)
        Me.lstPrefixes.AllowColumnReorder = True
        Me.lstPrefixes.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstPrefixes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colPrefix, Me.colTemplate, Me.colLength, Me.colReplaceTo, Me.colProvider, Me.colFromDate, Me.colToDate})
        Me.lstPrefixes.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstPrefixes, "lstPrefixes")
        Me.lstPrefixes.FullRowSelect = True
        Me.lstPrefixes.HideSelection = False
        Me.lstPrefixes.Name = "lstPrefixes"
        Me.lstPrefixes.ShowCommandMenuOnRightClick = True
        Me.lstPrefixes.ShowGroups = False
        Me.lstPrefixes.UseCompatibleStateImageBehavior = False
        Me.lstPrefixes.UseFiltering = True
        Me.lstPrefixes.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.AspectName = ""
        Me.colName.AutoCompleteEditor = False
        Me.colName.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.UseInitialLetterForGroup = True
        '
        'colPrefix
        '
        Me.colPrefix.AspectName = ""
        Me.colPrefix.IsEditable = False
        resources.ApplyResources(Me.colPrefix, "colPrefix")
        Me.colPrefix.WordWrap = True
        '
        'colTemplate
        '
        Me.colTemplate.AspectName = ""
        Me.colTemplate.AutoCompleteEditor = False
        Me.colTemplate.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        Me.colTemplate.IsEditable = False
        resources.ApplyResources(Me.colTemplate, "colTemplate")
        '
        'colLength
        '
        Me.colLength.AspectName = ""
        Me.colLength.AutoCompleteEditor = False
        Me.colLength.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        Me.colLength.IsEditable = False
        resources.ApplyResources(Me.colLength, "colLength")
        '
        'colReplaceTo
        '
        Me.colReplaceTo.AspectName = ""
        resources.ApplyResources(Me.colReplaceTo, "colReplaceTo")
        '
        'colProvider
        '
        Me.colProvider.AspectName = ""
        resources.ApplyResources(Me.colProvider, "colProvider")
        '
        'colFromDate
        '
        Me.colFromDate.AspectName = ""
        resources.ApplyResources(Me.colFromDate, "colFromDate")
        '
        'colToDate
        '
        Me.colToDate.AspectName = ""
        resources.ApplyResources(Me.colToDate, "colToDate")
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
        'PrefixEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstPrefixes)
        Me.Name = "PrefixEdit"
        CType(Me.lstPrefixes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstPrefixes As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colPrefix As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colTemplate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colLength As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colReplaceTo As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colProvider As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colFromDate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colToDate As BrightIdeasSoftware.OLVColumn

End Class
