<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VariablesEdit
    Inherits System.Windows.Forms.UserControl

    'Control overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VariablesEdit))
        Me.lstVariables = New BrightIdeasSoftware.ObjectListView
        Me.colValue = New BrightIdeasSoftware.OLVColumn
        Me.colDescription = New BrightIdeasSoftware.OLVColumn
        Me.colName = New BrightIdeasSoftware.OLVColumn
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDelete = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.lstVariables, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstVariables
        '
        Me.lstVariables.AllColumns.Add(Me.colValue)
        Me.lstVariables.AllColumns.Add(Me.colDescription)
        Me.lstVariables.AllColumns.Add(Me.colName)
        Me.lstVariables.AllowColumnReorder = True
        Me.lstVariables.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.DoubleClick
        Me.lstVariables.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colValue, Me.colDescription, Me.colName})
        Me.lstVariables.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstVariables, "lstVariables")
        Me.lstVariables.FullRowSelect = True
        Me.lstVariables.HideSelection = False
        Me.lstVariables.MultiSelect = False
        Me.lstVariables.Name = "lstVariables"
        Me.lstVariables.ShowCommandMenuOnRightClick = True
        Me.lstVariables.ShowGroups = False
        Me.lstVariables.UseCompatibleStateImageBehavior = False
        Me.lstVariables.UseExplorerTheme = True
        Me.lstVariables.UseFiltering = True
        Me.lstVariables.View = System.Windows.Forms.View.Details
        '
        'colValue
        '
        Me.colValue.AspectName = "Value"
        resources.ApplyResources(Me.colValue, "colValue")
        Me.colValue.MinimumWidth = 200
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.AspectToStringFormat = ""
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.FillsFreeSpace = True
        Me.colDescription.IsEditable = False
        Me.colDescription.MinimumWidth = 200
        '
        'colName
        '
        Me.colName.AspectName = "Key"
        Me.colName.IsEditable = False
        Me.colName.MinimumWidth = 200
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.UseInitialLetterForGroup = True
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuDelete})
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
        'mnuDelete
        '
        Me.mnuDelete.Name = "mnuDelete"
        resources.ApplyResources(Me.mnuDelete, "mnuDelete")
        '
        'VariablesEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstVariables)
        Me.Name = "VariablesEdit"
        CType(Me.lstVariables, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstVariables As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colValue As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.ToolStripMenuItem

End Class
