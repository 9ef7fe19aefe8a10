<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CategoriesEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CategoriesEdit))
        Me.lstCategories = New BrightIdeasSoftware.TreeListView()
        Me.colName = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
        Me.ListContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextDelete = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.lstCategories, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ListContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstCategories
        '
        Me.lstCategories.AllColumns.Add(Me.colName)
        Me.lstCategories.AllColumns.Add(Me.colDescription)
        resources.ApplyResources(Me.lstCategories, "lstCategories")
        Me.lstCategories.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription})
        Me.lstCategories.ContextMenuStrip = Me.ListContext
        Me.lstCategories.FullRowSelect = True
        Me.lstCategories.HideSelection = False
        Me.lstCategories.Name = "lstCategories"
        Me.lstCategories.OwnerDraw = True
        Me.lstCategories.ShowCommandMenuOnRightClick = True
        Me.lstCategories.ShowGroups = False
        Me.lstCategories.UseCompatibleStateImageBehavior = False
        Me.lstCategories.UseExplorerTheme = True
        Me.lstCategories.UseFiltering = True
        Me.lstCategories.View = System.Windows.Forms.View.Details
        Me.lstCategories.VirtualMode = True
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        Me.colName.IsEditable = False
        Me.colName.MinimumWidth = 30
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.UseInitialLetterForGroup = True
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.FillsFreeSpace = True
        Me.colDescription.IsEditable = False
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.WordWrap = True
        '
        'ListContext
        '
        Me.ListContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContextAdd, Me.ContextEdit, Me.ContextDelete})
        Me.ListContext.Name = "ContextPopup"
        resources.ApplyResources(Me.ListContext, "ContextPopup")
        '
        'ContextAdd
        '
        Me.ContextAdd.Name = "ContextAdd"
        resources.ApplyResources(Me.ContextAdd, "ContextAdd")
        '
        'ContextEdit
        '
        Me.ContextEdit.Name = "ContextEdit"
        resources.ApplyResources(Me.ContextEdit, "ContextEdit")
        '
        'ContextDelete
        '
        Me.ContextDelete.Name = "ContextDelete"
        resources.ApplyResources(Me.ContextDelete, "ContextDelete")
        '
        'CategoriesEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstCategories)
        Me.Name = "CategoriesEdit"
        CType(Me.lstCategories, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ListContext.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ContextPopup As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ListContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ContextAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lstCategories As BrightIdeasSoftware.TreeListView
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
End Class
