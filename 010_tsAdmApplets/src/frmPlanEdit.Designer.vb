Imports System.Windows.Forms
Imports QuataRo.Shared.Components.UI.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPlanEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPlanEdit))
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.DataItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblCode = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.lstPlanServices = New BrightIdeasSoftware.ObjectListView()
        Me.colServiceName = New BrightIdeasSoftware.OLVColumn()
        Me.colFromDate = New BrightIdeasSoftware.OLVColumn()
        Me.colToDate = New BrightIdeasSoftware.OLVColumn()
        Me.colAmount = New BrightIdeasSoftware.OLVColumn()
        Me.colDescription = New BrightIdeasSoftware.OLVColumn()
        Me.mnuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuAdd = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuEdit = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRemove = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsMain = New System.Windows.Forms.ToolStrip()
        Me.tsbAdd = New System.Windows.Forms.ToolStripButton()
        Me.tsbEdit = New System.Windows.Forms.ToolStripButton()
        Me.tsbRemove = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.tsbImportOnline = New System.Windows.Forms.ToolStripButton()
        Me.fbServices = New QuataRo.Shared.Components.UI.FrameBar()
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstPlanServices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlProcessControl
        '
        resources.ApplyResources(Me.pnlProcessControl, "pnlProcessControl")
        Me.pnlProcessControl.Controls.Add(Me.cmdOK, 0, 0)
        Me.pnlProcessControl.Controls.Add(Me.cmdCancel, 1, 0)
        Me.pnlProcessControl.Name = "pnlProcessControl"
        '
        'cmdOK
        '
        resources.ApplyResources(Me.cmdOK, "cmdOK")
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Description", True))
        Me.txtDescription.Name = "txtDescription"
        '
        'DataItem
        '
        Me.DataItem.DataSource = GetType(tsAdmApplets.Obneren.DAL.Plane)
        '
        'lblCode
        '
        resources.ApplyResources(Me.lblCode, "lblCode")
        Me.lblCode.Name = "lblCode"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Name", True))
        Me.txtName.Name = "txtName"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'lstPlanServices
        '
        resources.ApplyResources(Me.lstPlanServices, "lstPlanServices")
        Me.lstPlanServices.AllColumns.Add(Me.colServiceName)
        Me.lstPlanServices.AllColumns.Add(Me.colFromDate)
        Me.lstPlanServices.AllColumns.Add(Me.colToDate)
        Me.lstPlanServices.AllColumns.Add(Me.colAmount)
        Me.lstPlanServices.AllColumns.Add(Me.colDescription)
        Me.lstPlanServices.AllowColumnReorder = True
        Me.lstPlanServices.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstPlanServices.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colServiceName, Me.colFromDate, Me.colToDate, Me.colAmount, Me.colDescription})
        Me.lstPlanServices.ContextMenuStrip = Me.mnuContext
        Me.lstPlanServices.FullRowSelect = True
        Me.lstPlanServices.HideSelection = False
        Me.lstPlanServices.Name = "lstPlanServices"
        Me.lstPlanServices.OverlayText.Text = resources.GetString("lstPlanServices.OverlayText.Text")
        Me.lstPlanServices.ShowCommandMenuOnRightClick = True
        Me.lstPlanServices.ShowGroups = False
        Me.lstPlanServices.UseCompatibleStateImageBehavior = False
        Me.lstPlanServices.UseFiltering = True
        Me.lstPlanServices.View = System.Windows.Forms.View.Details
        '
        'colServiceName
        '
        Me.colServiceName.AspectName = "ServiceName"
        resources.ApplyResources(Me.colServiceName, "colServiceName")
        Me.colServiceName.IsEditable = False
        '
        'colFromDate
        '
        Me.colFromDate.AspectName = "DtFrom"
        Me.colFromDate.AspectToStringFormat = "{0:d}"
        resources.ApplyResources(Me.colFromDate, "colFromDate")
        Me.colFromDate.IsEditable = False
        '
        'colToDate
        '
        Me.colToDate.AspectName = "DtTo"
        Me.colToDate.AspectToStringFormat = "{0:d}"
        resources.ApplyResources(Me.colToDate, "colToDate")
        Me.colToDate.IsEditable = False
        '
        'colAmount
        '
        Me.colAmount.AspectName = "Amount"
        resources.ApplyResources(Me.colAmount, "colAmount")
        Me.colAmount.IsEditable = False
        '
        'colDescription
        '
        Me.colDescription.AspectName = "Description"
        resources.ApplyResources(Me.colDescription, "colDescription")
        Me.colDescription.IsEditable = False
        '
        'mnuContext
        '
        resources.ApplyResources(Me.mnuContext, "mnuContext")
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuRemove})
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
        'mnuRemove
        '
        resources.ApplyResources(Me.mnuRemove, "mnuRemove")
        Me.mnuRemove.Name = "mnuRemove"
        '
        'tsMain
        '
        resources.ApplyResources(Me.tsMain, "tsMain")
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAdd, Me.tsbEdit, Me.tsbRemove, Me.ToolStripSeparator1, Me.tsbImportOnline})
        Me.tsMain.Name = "tsMain"
        '
        'tsbAdd
        '
        resources.ApplyResources(Me.tsbAdd, "tsbAdd")
        Me.tsbAdd.Image = ImageResources.GetBitmap01()
        Me.tsbAdd.Name = "tsbAdd"
        '
        'tsbEdit
        '
        resources.ApplyResources(Me.tsbEdit, "tsbEdit")
        Me.tsbEdit.Image = ImageResources.GetBitmap08()
        Me.tsbEdit.Name = "tsbEdit"
        '
        'tsbRemove
        '
        resources.ApplyResources(Me.tsbRemove, "tsbRemove")
        Me.tsbRemove.Image = ImageResources.GetBitmap07()
        Me.tsbRemove.Name = "tsbRemove"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tsbImportOnline
        '
        resources.ApplyResources(Me.tsbImportOnline, "tsbImportOnline")
        Me.tsbImportOnline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbImportOnline.Image = ImageResources.GetBitmap10()
        Me.tsbImportOnline.Name = "tsbImportOnline"
        '
        'fbServices
        '
        resources.ApplyResources(Me.fbServices, "fbServices")
        Me.fbServices.MinimumSize = New System.Drawing.Size(0, 26)
        Me.fbServices.Name = "fbServices"
        Me.fbServices.TabStop = False
        '
        'frmPlanEdit
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.lstPlanServices)
        Me.Controls.Add(Me.fbServices)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblCode)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPlanEdit"
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstPlanServices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents DataItem As System.Windows.Forms.BindingSource
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents fbServices As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbImportOnline As System.Windows.Forms.ToolStripButton
    Friend WithEvents lstPlanServices As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colServiceName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colFromDate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colAmount As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colToDate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDescription As BrightIdeasSoftware.OLVColumn
    Friend WithEvents mnuContext As ContextMenuStrip
    Friend WithEvents mnuAdd As ToolStripMenuItem
    Friend WithEvents mnuEdit As ToolStripMenuItem
    Friend WithEvents mnuRemove As ToolStripMenuItem
End Class
