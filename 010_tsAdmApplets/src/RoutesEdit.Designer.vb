<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RoutesEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RoutesEdit))
        Me.lstRoutes = New BrightIdeasSoftware.TreeListView
        Me.colName = New BrightIdeasSoftware.OLVColumn
        Me.colDescription = New BrightIdeasSoftware.OLVColumn
        Me.colACode = New BrightIdeasSoftware.OLVColumn
        Me.colProvider = New BrightIdeasSoftware.OLVColumn
        Me.colIsExtension = New BrightIdeasSoftware.OLVColumn
        Me.colRemoteCode = New BrightIdeasSoftware.OLVColumn
        Me.colProvider2 = New BrightIdeasSoftware.OLVColumn
        Me.colRestrictStatus = New BrightIdeasSoftware.OLVColumn
        Me.colCredit = New BrightIdeasSoftware.OLVColumn
        Me.colDebit = New BrightIdeasSoftware.OLVColumn
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRename = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.AutoFillRoutesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTreeContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTreeRefresh = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.lstRoutes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.mnuTreeContext.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstRoutes
        '
        Me.lstRoutes.AllColumns.Add(Me.colName)
        Me.lstRoutes.AllColumns.Add(Me.colDescription)
        Me.lstRoutes.AllColumns.Add(Me.colACode)
        Me.lstRoutes.AllColumns.Add(Me.colProvider)
        Me.lstRoutes.AllColumns.Add(Me.colIsExtension)
        Me.lstRoutes.AllColumns.Add(Me.colRemoteCode)
        Me.lstRoutes.AllColumns.Add(Me.colProvider2)
        Me.lstRoutes.AllColumns.Add(Me.colRestrictStatus)
        Me.lstRoutes.AllColumns.Add(Me.colCredit)
        Me.lstRoutes.AllColumns.Add(Me.colDebit)
        Me.lstRoutes.AllowColumnReorder = True
        Me.lstRoutes.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstRoutes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDescription, Me.colACode, Me.colProvider, Me.colIsExtension})
        Me.lstRoutes.ContextMenuStrip = Me.mnuContext
        resources.ApplyResources(Me.lstRoutes, "lstRoutes")
        Me.lstRoutes.FullRowSelect = True
        Me.lstRoutes.HideSelection = False
        Me.lstRoutes.Name = "lstRoutes"
        Me.lstRoutes.OwnerDraw = True
        Me.lstRoutes.ShowCommandMenuOnRightClick = True
        Me.lstRoutes.ShowGroups = False
        Me.lstRoutes.UseCompatibleStateImageBehavior = False
        Me.lstRoutes.UseExplorerTheme = True
        Me.lstRoutes.UseFiltering = True
        Me.lstRoutes.View = System.Windows.Forms.View.Details
        Me.lstRoutes.VirtualMode = True
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        Me.colName.AutoCompleteEditor = False
        Me.colName.MinimumWidth = 30
        resources.ApplyResources(Me.colName, "colName")
        Me.colName.UseInitialLetterForGroup = True
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        Me.colDescription.IsEditable = False
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.WordWrap = True
        '
        'colACode
        '
        Me.colACode.AspectName = "RouteCode"
        Me.colACode.IsEditable = False
        resources.ApplyResources(Me.colACode, "colACode")
        '
        'colProvider
        '
        Me.colProvider.AspectName = "AssignGateway"
        Me.colProvider.IsEditable = False
        resources.ApplyResources(Me.colProvider, "colProvider")
        '
        'colIsExtension
        '
        Me.colIsExtension.AspectName = "IsExtension"
        Me.colIsExtension.IsEditable = False
        resources.ApplyResources(Me.colIsExtension, "colIsExtension")
        '
        'colRemoteCode
        '
        Me.colRemoteCode.AspectName = "ContactNumber"
        Me.colRemoteCode.AutoCompleteEditor = False
        Me.colRemoteCode.IsEditable = False
        Me.colRemoteCode.IsVisible = False
        resources.ApplyResources(Me.colRemoteCode, "colRemoteCode")
        '
        'colProvider2
        '
        Me.colProvider2.AspectName = "SecondaryGateway"
        Me.colProvider2.IsEditable = False
        Me.colProvider2.IsVisible = False
        resources.ApplyResources(Me.colProvider2, "colProvider2")
        '
        'colRestrictStatus
        '
        Me.colRestrictStatus.AspectName = "RestrictStatus"
        Me.colRestrictStatus.IsEditable = False
        Me.colRestrictStatus.IsVisible = False
        resources.ApplyResources(Me.colRestrictStatus, "colRestrictStatus")
        '
        'colCredit
        '
        Me.colCredit.AspectName = "DayCreditLimit"
        Me.colCredit.IsEditable = False
        Me.colCredit.IsVisible = False
        resources.ApplyResources(Me.colCredit, "colCredit")
        '
        'colDebit
        '
        Me.colDebit.AspectName = "DayDebetLimit"
        Me.colDebit.IsEditable = False
        Me.colDebit.IsVisible = False
        resources.ApplyResources(Me.colDebit, "colDebit")
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuRename, Me.mnuRemove, Me.ToolStripMenuItem1, Me.AutoFillRoutesToolStripMenuItem})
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
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'AutoFillRoutesToolStripMenuItem
        '
        Me.AutoFillRoutesToolStripMenuItem.Name = "AutoFillRoutesToolStripMenuItem"
        resources.ApplyResources(Me.AutoFillRoutesToolStripMenuItem, "AutoFillRoutesToolStripMenuItem")
        '
        'mnuTreeContext
        '
        Me.mnuTreeContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTreeRefresh})
        Me.mnuTreeContext.Name = "mnuTreeContext"
        resources.ApplyResources(Me.mnuTreeContext, "mnuTreeContext")
        '
        'mnuTreeRefresh
        '
        Me.mnuTreeRefresh.Name = "mnuTreeRefresh"
        resources.ApplyResources(Me.mnuTreeRefresh, "mnuTreeRefresh")
        '
        'RoutesEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstRoutes)
        Me.Name = "RoutesEdit"
        CType(Me.lstRoutes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.mnuTreeContext.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstRoutes As BrightIdeasSoftware.TreeListView
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colACode As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colProvider As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colIsExtension As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AutoFillRoutesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colRemoteCode As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colProvider2 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colRestrictStatus As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCredit As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDebit As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuTreeContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTreeRefresh As System.Windows.Forms.ToolStripMenuItem

End Class
