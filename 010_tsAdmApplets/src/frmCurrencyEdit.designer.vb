<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCurrencyEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCurrencyEdit))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.DataCurrency = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lstRates = New BrightIdeasSoftware.ObjectListView()
        Me.colDate = New BrightIdeasSoftware.OLVColumn()
        Me.colCurrentRate = New BrightIdeasSoftware.OLVColumn()
        Me.colToCurrency = New BrightIdeasSoftware.OLVColumn()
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
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.framRates = New QuataRo.Shared.Components.UI.FrameBar()
        Me.persistCurrencyItem = New QuataRo.Shared.Components.UI.PersistWindowState()
        CType(Me.DataCurrency, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.lstRates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContext.SuspendLayout()
        Me.tsMain.SuspendLayout()
        Me.pnlProcessControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'txtName
        '
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataCurrency, "Name", True))
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        '
        'DataCurrency
        '
        Me.DataCurrency.DataSource = GetType(tsAdmApplets.Obneren.DAL.CurrencyName)
        '
        'txtCode
        '
        resources.ApplyResources(Me.txtCode, "txtCode")
        Me.txtCode.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataCurrency, "CurrencyCode", True))
        Me.txtCode.Name = "txtCode"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataCurrency, "Description", True))
        Me.txtDescription.Name = "txtDescription"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'lstRates
        '
        Me.lstRates.AllColumns.Add(Me.colDate)
        Me.lstRates.AllColumns.Add(Me.colCurrentRate)
        Me.lstRates.AllColumns.Add(Me.colToCurrency)
        Me.lstRates.AllowColumnReorder = True
        resources.ApplyResources(Me.lstRates, "lstRates")
        Me.lstRates.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.F2Only
        Me.lstRates.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDate, Me.colCurrentRate, Me.colToCurrency})
        Me.lstRates.ContextMenuStrip = Me.mnuContext
        Me.lstRates.FullRowSelect = True
        Me.lstRates.HideSelection = False
        Me.lstRates.Name = "lstRates"
        Me.lstRates.ShowCommandMenuOnRightClick = True
        Me.lstRates.ShowGroups = False
        Me.lstRates.UseCompatibleStateImageBehavior = False
        Me.lstRates.UseFiltering = True
        Me.lstRates.View = System.Windows.Forms.View.Details
        '
        'colDate
        '
        Me.colDate.AspectName = "RateDate"
        resources.ApplyResources(Me.colDate, "colDate")
        '
        'colCurrentRate
        '
        Me.colCurrentRate.AspectName = "RateValue"
        Me.colCurrentRate.IsEditable = False
        resources.ApplyResources(Me.colCurrentRate, "colCurrentRate")
        '
        'colToCurrency
        '
        Me.colToCurrency.AspectName = "ToCurrencyName"
        Me.colToCurrency.IsEditable = False
        resources.ApplyResources(Me.colToCurrency, "colToCurrency")
        '
        'mnuContext
        '
        Me.mnuContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuAdd, Me.mnuEdit, Me.mnuRemove})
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
        'mnuRemove
        '
        Me.mnuRemove.Name = "mnuRemove"
        resources.ApplyResources(Me.mnuRemove, "mnuRemove")
        '
        'tsMain
        '
        resources.ApplyResources(Me.tsMain, "tsMain")
        Me.tsMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbAdd, Me.tsbEdit, Me.tsbRemove, Me.ToolStripSeparator1, Me.tsbImportOnline})
        Me.tsMain.Name = "tsMain"
        '
        'tsbAdd
        '
        Me.tsbAdd.Image = ImageResources.GetBitmap01()
        resources.ApplyResources(Me.tsbAdd, "tsbAdd")
        Me.tsbAdd.Name = "tsbAdd"
        '
        'tsbEdit
        '
        Me.tsbEdit.Image = ImageResources.GetBitmap08()
        resources.ApplyResources(Me.tsbEdit, "tsbEdit")
        Me.tsbEdit.Name = "tsbEdit"
        '
        'tsbRemove
        '
        Me.tsbRemove.Image = ImageResources.GetBitmap07()
        resources.ApplyResources(Me.tsbRemove, "tsbRemove")
        Me.tsbRemove.Name = "tsbRemove"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'tsbImportOnline
        '
        Me.tsbImportOnline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbImportOnline.Image = ImageResources.GetBitmap10()
        resources.ApplyResources(Me.tsbImportOnline, "tsbImportOnline")
        Me.tsbImportOnline.Name = "tsbImportOnline"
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
        'framRates
        '
        resources.ApplyResources(Me.framRates, "framRates")
        Me.framRates.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framRates.Name = "framRates"
        Me.framRates.TabStop = False
        '
        'persistCurrencyItem
        '
        Me.persistCurrencyItem.AllowSaveMinimized = False
        Me.persistCurrencyItem.Parent = Me
        Me.persistCurrencyItem.RegistryPath = Nothing
        '
        'frmCurrencyEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.pnlProcessControl)
        Me.Controls.Add(Me.tsMain)
        Me.Controls.Add(Me.lstRates)
        Me.Controls.Add(Me.framRates)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.Label1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCurrencyEdit"
        CType(Me.DataCurrency, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.lstRates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContext.ResumeLayout(False)
        Me.tsMain.ResumeLayout(False)
        Me.tsMain.PerformLayout()
        Me.pnlProcessControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CurrencyName As System.Windows.Forms.TextBox
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents framRates As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents lstRates As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colToCurrency As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colCurrentRate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDate As BrightIdeasSoftware.OLVColumn
    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents DataCurrency As System.Windows.Forms.BindingSource
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents persistCurrencyItem As QuataRo.Shared.Components.UI.PersistWindowState
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbImportOnline As System.Windows.Forms.ToolStripButton

    Friend WithEvents mnuContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRemove As System.Windows.Forms.ToolStripMenuItem
End Class
