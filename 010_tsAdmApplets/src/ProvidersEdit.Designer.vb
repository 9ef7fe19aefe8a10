<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProvidersEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProvidersEdit))
        Me.lstProviders = New BrightIdeasSoftware.ObjectListView()
        Me.colName = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
        Me.colID = New BrightIdeasSoftware.OLVColumn()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportOnlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTreeAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTreeAddCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTreeImport = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTreeImportOnline = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.lstProviders, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstProviders
        '
        Me.lstProviders.AllColumns.Add(Me.colName)
        Me.lstProviders.AllColumns.Add(Me.colDescription)
        Me.lstProviders.AllColumns.Add(Me.colID)
        Me.lstProviders.AllowColumnReorder = True
        Me.lstProviders.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstProviders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription, Me.colID})
        Me.lstProviders.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstProviders, "lstProviders")
        Me.lstProviders.FullRowSelect = True
        Me.lstProviders.HideSelection = False
        Me.lstProviders.Name = "lstProviders"
        Me.lstProviders.ShowCommandMenuOnRightClick = True
        Me.lstProviders.ShowGroups = False
        Me.lstProviders.UseCompatibleStateImageBehavior = False
        Me.lstProviders.UseFiltering = True
        Me.lstProviders.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.UseInitialLetterForGroup = True
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.FillsFreeSpace = True
        Me.colDescription.IsEditable = False
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.UseInitialLetterForGroup = True
        Me.colDescription.WordWrap = True
        '
        'colID
        '
        Me.colID.AspectName = "ID"
        Me.colID.IsEditable = False
        resources.ApplyResources(Me.colID, "colID")
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuRename, Me.mnuRemove, Me.ToolStripSeparator1, Me.mnuExport, Me.mnuImport, Me.ImportOnlineToolStripMenuItem})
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'mnuExport
        '
        Me.mnuExport.Name = "mnuExport"
        resources.ApplyResources(Me.mnuExport, "mnuExport")
        '
        'mnuImport
        '
        Me.mnuImport.Name = "mnuImport"
        resources.ApplyResources(Me.mnuImport, "mnuImport")
        '
        'ImportOnlineToolStripMenuItem
        '
        Me.ImportOnlineToolStripMenuItem.Name = "ImportOnlineToolStripMenuItem"
        resources.ApplyResources(Me.ImportOnlineToolStripMenuItem, "ImportOnlineToolStripMenuItem")
        '
        'mnuTree
        '
        Me.mnuTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTreeAdd, Me.mnuTreeAddCopy, Me.mnuTreeImport, Me.mnuTreeImportOnline, Me.ToolStripSeparator2, Me.mnuRefresh})
        Me.mnuTree.Name = "mnuTree"
        resources.ApplyResources(Me.mnuTree, "mnuTree")
        '
        'mnuTreeAdd
        '
        Me.mnuTreeAdd.Name = "mnuTreeAdd"
        resources.ApplyResources(Me.mnuTreeAdd, "mnuTreeAdd")
        '
        'mnuTreeAddCopy
        '
        Me.mnuTreeAddCopy.Name = "mnuTreeAddCopy"
        resources.ApplyResources(Me.mnuTreeAddCopy, "mnuTreeAddCopy")
        '
        'mnuTreeImport
        '
        Me.mnuTreeImport.Name = "mnuTreeImport"
        resources.ApplyResources(Me.mnuTreeImport, "mnuTreeImport")
        '
        'mnuTreeImportOnline
        '
        Me.mnuTreeImportOnline.Name = "mnuTreeImportOnline"
        resources.ApplyResources(Me.mnuTreeImportOnline, "mnuTreeImportOnline")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'mnuRefresh
        '
        Me.mnuRefresh.Name = "mnuRefresh"
        resources.ApplyResources(Me.mnuRefresh, "mnuRefresh")
        '
        'ProvidersEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstProviders)
        Me.Name = "ProvidersEdit"
        CType(Me.lstProviders, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstProviders As BrightIdeasSoftware.ObjectListView
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTreeAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTreeAddCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTreeImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTreeImportOnline As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuExport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuImport As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportOnlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
End Class
