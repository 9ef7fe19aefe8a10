<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TarifsEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TarifsEdit))
        Me.lstTarifs = New BrightIdeasSoftware.ObjectListView
        Me.colDescription = New BrightIdeasSoftware.OLVColumn
        Me.colProvider = New BrightIdeasSoftware.OLVColumn
        Me.colRate = New BrightIdeasSoftware.OLVColumn
        Me.colCurrency = New BrightIdeasSoftware.OLVColumn
        Me.colRateDate = New BrightIdeasSoftware.OLVColumn
        Me.colRounding = New BrightIdeasSoftware.OLVColumn
        Me.colCostRounding = New BrightIdeasSoftware.OLVColumn
        Me.colID = New BrightIdeasSoftware.OLVColumn
        Me.colPlan = New BrightIdeasSoftware.OLVColumn
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.AddCopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyFromPlanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetProviderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem
        Me.Label1 = New System.Windows.Forms.Label
        Me.mnuTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.cmbPlane = New QuataRo.Shared.Components.MultiColumnComboBox
        CType(Me.lstTarifs, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstTarifs
        '
        resources.ApplyResources(Me.lstTarifs, "lstTarifs")
        Me.lstTarifs.AllColumns.Add(Me.colDescription)
        Me.lstTarifs.AllColumns.Add(Me.colProvider)
        Me.lstTarifs.AllColumns.Add(Me.colRate)
        Me.lstTarifs.AllColumns.Add(Me.colCurrency)
        Me.lstTarifs.AllColumns.Add(Me.colRateDate)
        Me.lstTarifs.AllColumns.Add(Me.colRounding)
        Me.lstTarifs.AllColumns.Add(Me.colCostRounding)
        Me.lstTarifs.AllColumns.Add(Me.colID)
        Me.lstTarifs.AllColumns.Add(Me.colPlan)
        Me.lstTarifs.AllowColumnReorder = True
        Me.lstTarifs.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstTarifs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDescription, Me.colProvider, Me.colRate, Me.colCurrency, Me.colRateDate, Me.colRounding, Me.colCostRounding, Me.colPlan})
        Me.lstTarifs.ContextMenuStrip = Me.mnuContext
        Me.lstTarifs.FullRowSelect = True
        Me.lstTarifs.HideSelection = False
        Me.lstTarifs.IncludeColumnHeadersInCopy = True
        Me.lstTarifs.IncludeHiddenColumnsInDataTransfer = True
        Me.lstTarifs.Name = "lstTarifs"
        Me.lstTarifs.OverlayText.Text = resources.GetString("lstTarifs.OverlayText.Text")
        Me.lstTarifs.ShowCommandMenuOnRightClick = True
        Me.lstTarifs.ShowGroups = False
        Me.lstTarifs.SortGroupItemsByPrimaryColumn = False
        Me.lstTarifs.UseCompatibleStateImageBehavior = False
        Me.lstTarifs.UseExplorerTheme = True
        Me.lstTarifs.UseFiltering = True
        Me.lstTarifs.View = System.Windows.Forms.View.Details
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Name"
        Me.colDescription.AutoCompleteEditor = False
        Me.colDescription.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.UseInitialLetterForGroup = True
        '
        'colProvider
        '
        Me.colProvider.AspectName = "ProviderName"
        resources.ApplyResources(Me.colProvider, "colProvider")
        '
        'colRate
        '
        Me.colRate.AspectName = "TarifRate"
        resources.ApplyResources(Me.colRate, "colRate")
        '
        'colCurrency
        '
        Me.colCurrency.AspectName = "CurrencyID"
        resources.ApplyResources(Me.colCurrency, "colCurrency")
        '
        'colRateDate
        '
        Me.colRateDate.AspectName = "TarifRateDate"
        resources.ApplyResources(Me.colRateDate, "colRateDate")
        '
        'colRounding
        '
        Me.colRounding.AspectName = "TarifRoundingPeriod"
        resources.ApplyResources(Me.colRounding, "colRounding")
        '
        'colCostRounding
        '
        Me.colCostRounding.AspectName = "CostRoundingPeriod"
        resources.ApplyResources(Me.colCostRounding, "colCostRounding")
        '
        'colID
        '
        Me.colID.AspectName = "ID"
        resources.ApplyResources(Me.colID, "colID")
        Me.colID.IsVisible = False
        Me.colID.UseInitialLetterForGroup = True
        '
        'colPlan
        '
        Me.colPlan.AspectName = StringResolver.DecodeString(1237665929)
        resources.ApplyResources(Me.colPlan, "colPlan")
        Me.colPlan.IsEditable = False
        '
        'mnuContext
        '
        resources.ApplyResources(Me.mnuContext, "mnuContext")
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.AddCopyToolStripMenuItem, Me.ToolStripSeparator1, Me.mnuEdit, Me.mnuRemove, Me.ToolStripSeparator2, Me.CopyFromPlanToolStripMenuItem, Me.SetProviderToolStripMenuItem, Me.mnuRename})
        Me.mnuContext.Name = "mnuContext"
        '
        'mnuAdd
        '
        resources.ApplyResources(Me.mnuAdd, "mnuAdd")
        Me.mnuAdd.Name = "mnuAdd"
        '
        'AddCopyToolStripMenuItem
        '
        resources.ApplyResources(Me.AddCopyToolStripMenuItem, "AddCopyToolStripMenuItem")
        Me.AddCopyToolStripMenuItem.Name = "AddCopyToolStripMenuItem"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'mnuEdit
        '
        resources.ApplyResources(Me.mnuEdit, "mnuEdit")
        Me.mnuEdit.Name = "mnuEdit"
        '
        'mnuRemove
        '
        resources.ApplyResources(Me.mnuRemove, "mnuRemove")
        Me.mnuRemove.Name = "mnuRemove"
        '
        'ToolStripSeparator2
        '
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'CopyFromPlanToolStripMenuItem
        '
        resources.ApplyResources(Me.CopyFromPlanToolStripMenuItem, "CopyFromPlanToolStripMenuItem")
        Me.CopyFromPlanToolStripMenuItem.Name = "CopyFromPlanToolStripMenuItem"
        '
        'SetProviderToolStripMenuItem
        '
        resources.ApplyResources(Me.SetProviderToolStripMenuItem, "SetProviderToolStripMenuItem")
        Me.SetProviderToolStripMenuItem.Name = "SetProviderToolStripMenuItem"
        '
        'mnuRename
        '
        resources.ApplyResources(Me.mnuRename, "mnuRename")
        Me.mnuRename.Name = "mnuRename"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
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
        'cmbPlane
        '
        resources.ApplyResources(Me.cmbPlane, "cmbPlane")
        Me.cmbPlane.AutoComplete = True
        Me.cmbPlane.AutoDropdown = False
        Me.cmbPlane.BackColorEven = System.Drawing.Color.White
        Me.cmbPlane.BackColorOdd = System.Drawing.Color.White
        Me.cmbPlane.ColumnNames = "Name, Description"
        Me.cmbPlane.ColumnWidthDefault = 75
        Me.cmbPlane.ColumnWidths = "150;300"
        Me.cmbPlane.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbPlane.FormattingEnabled = True
        Me.cmbPlane.LinkedColumnIndex = 0
        Me.cmbPlane.LinkedTextBox = Nothing
        Me.cmbPlane.Name = "cmbPlane"
        '
        'TarifsEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.cmbPlane)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lstTarifs)
        Me.Name = "TarifsEdit"
        CType(Me.lstTarifs, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTree.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstTarifs As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colProvider As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colRate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCurrency As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colRateDate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colRounding As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCostRounding As BrightIdeasSoftware.OLVColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbPlane As QuataRo.Shared.Components.MultiColumnComboBox
    Friend WithEvents AddCopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyFromPlanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetProviderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colPlan As BrightIdeasSoftware.OLVColumn
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator

End Class
