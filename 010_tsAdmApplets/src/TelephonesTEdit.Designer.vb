<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TelephonesTEdit
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TelephonesTEdit))
        Me.lstTelephones = New BrightIdeasSoftware.ObjectListView()
        Me.colCode = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
        Me.colZone = New BrightIdeasSoftware.OLVColumn()
        Me.colCategory = New BrightIdeasSoftware.OLVColumn()
        Me.colParentName = New BrightIdeasSoftware.OLVColumn()
        Me.colID = New BrightIdeasSoftware.OLVColumn()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuAddCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbGotoTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.lstTelephones, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstTelephones
        '
        Me.lstTelephones.AllColumns.Add(Me.colCode)
        Me.lstTelephones.AllColumns.Add(Me.colDescription)
        Me.lstTelephones.AllColumns.Add(Me.colZone)
        Me.lstTelephones.AllColumns.Add(Me.colCategory)
        Me.lstTelephones.AllColumns.Add(Me.colParentName)
        Me.lstTelephones.AllColumns.Add(Me.colID)
        Me.lstTelephones.AllowColumnReorder = True
        Me.lstTelephones.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstTelephones.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colCode, Me.colDescription, Me.colZone, Me.colCategory, Me.colParentName})
        Me.lstTelephones.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstTelephones, "lstTelephones")
        Me.lstTelephones.FullRowSelect = True
        Me.lstTelephones.HideSelection = False
        Me.lstTelephones.Name = "lstTelephones"
        Me.lstTelephones.ShowCommandMenuOnRightClick = True
        Me.lstTelephones.ShowGroups = False
        Me.lstTelephones.UseCompatibleStateImageBehavior = False
        Me.lstTelephones.UseFiltering = True
        Me.lstTelephones.View = System.Windows.Forms.View.Details
        '
        'colCode
        '
        Me.colCode.AspectName = "Code"
        Me.colCode.IsEditable = False
        resources.ApplyResources(Me.colCode, "colCode")
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.FillsFreeSpace = True
        Me.colDescription.IsEditable = False
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.WordWrap = True
        '
        'colZone
        '
        Me.colZone.AspectName = "ZoneName"
        Me.colZone.AutoCompleteEditor = False
        Me.colZone.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colZone, "colZone")
        '
        'colCategory
        '
        Me.colCategory.AspectName = "CategoryName"
        Me.colCategory.IsEditable = False
        resources.ApplyResources(Me.colCategory, "colCategory")
        '
        'colParentName
        '
        Me.colParentName.AspectName = "ParentName"
        resources.ApplyResources(Me.colParentName, "colParentName")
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
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuAddCopy, Me.mnuEdit, Me.mnuRename, Me.mnuRemove, Me.ToolStripSeparator1, Me.tsbGotoTree})
        Me.mnuContext.Name = "mnuContext"
        resources.ApplyResources(Me.mnuContext, "mnuContext")
        '
        'mnuAdd
        '
        Me.mnuAdd.Name = "mnuAdd"
        resources.ApplyResources(Me.mnuAdd, "mnuAdd")
        '
        'mnuAddCopy
        '
        Me.mnuAddCopy.Name = "mnuAddCopy"
        resources.ApplyResources(Me.mnuAddCopy, "mnuAddCopy")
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
        'tsbGotoTree
        '
        Me.tsbGotoTree.Name = "tsbGotoTree"
        resources.ApplyResources(Me.tsbGotoTree, "tsbGotoTree")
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
        'TelephonesTEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstTelephones)
        Me.Name = "TelephonesTEdit"
        CType(Me.lstTelephones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lstTelephones As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colZone As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCode As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCategory As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbGotoTree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colParentName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuAddCopy As System.Windows.Forms.ToolStripMenuItem

End Class
