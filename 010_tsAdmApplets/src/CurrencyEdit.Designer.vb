<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CurrencyEdit
    Inherits System.Windows.Forms.UserControl

    'CurrencyEdit overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CurrencyEdit))
        Me.lstCurrencyNames = New BrightIdeasSoftware.ObjectListView()
        Me.colName = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
        Me.colCode = New BrightIdeasSoftware.OLVColumn()
        Me.colCurrentRate = New BrightIdeasSoftware.OLVColumn()
        Me.colID = New BrightIdeasSoftware.OLVColumn()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbSetMainCurrency = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportOnlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.lstCurrencyNames, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstCurrencyNames
        '
        Me.lstCurrencyNames.AllColumns.Add(Me.colName)
        Me.lstCurrencyNames.AllColumns.Add(Me.colDescription)
        Me.lstCurrencyNames.AllColumns.Add(Me.colCode)
        Me.lstCurrencyNames.AllColumns.Add(Me.colCurrentRate)
        Me.lstCurrencyNames.AllColumns.Add(Me.colID)
        Me.lstCurrencyNames.AllowColumnReorder = True
        Me.lstCurrencyNames.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstCurrencyNames.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription, Me.colCode, Me.colCurrentRate})
        Me.lstCurrencyNames.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstCurrencyNames, "lstCurrencyNames")
        Me.lstCurrencyNames.FullRowSelect = True
        Me.lstCurrencyNames.HideSelection = False
        Me.lstCurrencyNames.Name = "lstCurrencyNames"
        Me.lstCurrencyNames.ShowCommandMenuOnRightClick = True
        Me.lstCurrencyNames.ShowGroups = False
        Me.lstCurrencyNames.UseCompatibleStateImageBehavior = False
        Me.lstCurrencyNames.UseFiltering = True
        Me.lstCurrencyNames.View = System.Windows.Forms.View.Details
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
        'colCode
        '
        Me.colCode.AspectName = "Code"
        Me.colCode.IsEditable = False
        resources.ApplyResources(Me.colCode, "colCode")
        '
        'colCurrentRate
        '
        Me.colCurrentRate.AspectName = "CurrentRate"
        Me.colCurrentRate.IsEditable = False
        resources.ApplyResources(Me.colCurrentRate, "colCurrentRate")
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
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuRename, Me.mnuRemove, Me.ToolStripSeparator1, Me.tsbSetMainCurrency, Me.ToolStripSeparator2, Me.ImportOnlineToolStripMenuItem})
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
        'tsbSetMainCurrency
        '
        Me.tsbSetMainCurrency.Name = "tsbSetMainCurrency"
        resources.ApplyResources(Me.tsbSetMainCurrency, "tsbSetMainCurrency")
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
        'CurrencyEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstCurrencyNames)
        Me.Name = "CurrencyEdit"
        CType(Me.lstCurrencyNames, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstCurrencyNames As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportOnlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colCode As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCurrentRate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents tsbSetMainCurrency As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
