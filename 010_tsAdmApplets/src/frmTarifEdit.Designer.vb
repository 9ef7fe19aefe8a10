<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTarifEdit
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTarifEdit))
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.tabMain = New System.Windows.Forms.TabControl
        Me.tabRate = New System.Windows.Forms.TabPage
        Me.cmbCurrency = New QuataRo.Shared.Components.MultiColumnComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtDigitsAfterDescimal = New System.Windows.Forms.TextBox
        Me.TarifSettingsItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkRoundCostDown = New System.Windows.Forms.CheckBox
        Me.FrameBar1 = New QuataRo.Shared.Components.UI.FrameBar
        Me.chkRoundDurationDown = New System.Windows.Forms.CheckBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtRoundCustom = New System.Windows.Forms.TextBox
        Me.cmbRoundDuration = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.framRounding = New QuataRo.Shared.Components.UI.FrameBar
        Me.framRate = New QuataRo.Shared.Components.UI.FrameBar
        Me.olvTarifModifiers = New BrightIdeasSoftware.ObjectListView
        Me.colRateValue = New BrightIdeasSoftware.OLVColumn
        Me.colRate2 = New BrightIdeasSoftware.OLVColumn
        Me.colDayType = New BrightIdeasSoftware.OLVColumn
        Me.colFromHour = New BrightIdeasSoftware.OLVColumn
        Me.colToHour = New BrightIdeasSoftware.OLVColumn
        Me.mnuContextRates = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRateAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRateEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuRateDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.tabPrev = New System.Windows.Forms.TabPage
        Me.lnkEquipmentAdvice = New System.Windows.Forms.LinkLabel
        Me.picAdvice2 = New System.Windows.Forms.PictureBox
        Me.FrameBar5 = New QuataRo.Shared.Components.UI.FrameBar
        Me.olvTarifStages = New BrightIdeasSoftware.ObjectListView
        Me.colStageAmount = New BrightIdeasSoftware.OLVColumn
        Me.colStageFactor = New BrightIdeasSoftware.OLVColumn
        Me.mnuContextStages = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuStagesAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStagesEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuStagesDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.txtConnectionCostAddMore = New System.Windows.Forms.TextBox
        Me.cmbConnectionCostAddMoreMode = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.txtConnectionCostAddLess = New System.Windows.Forms.TextBox
        Me.cmbConnectionCostAddLessMode = New System.Windows.Forms.ComboBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtConnectionCostBound = New System.Windows.Forms.TextBox
        Me.cmbConnectionCostBoundMode = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.FrameBar3 = New QuataRo.Shared.Components.UI.FrameBar
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtSubstractSeconds = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtFreeSeconds = New System.Windows.Forms.TextBox
        Me.FrameBar2 = New QuataRo.Shared.Components.UI.FrameBar
        Me.tabAccounts = New System.Windows.Forms.TabPage
        Me.pnlAccounting = New System.Windows.Forms.Panel
        Me.chkSeparateDNs = New System.Windows.Forms.CheckBox
        Me.txtAccountsDescription = New System.Windows.Forms.TextBox
        Me.lblAccountsDescription = New System.Windows.Forms.Label
        Me.chkAccounting = New System.Windows.Forms.CheckBox
        Me.FrameBar4 = New QuataRo.Shared.Components.UI.FrameBar
        Me.tsbControl = New System.Windows.Forms.ToolStrip
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel
        Me.cmbRateDate = New System.Windows.Forms.ToolStripComboBox
        Me.tsbDateAdd = New System.Windows.Forms.ToolStripButton
        Me.tsbDateEdit = New System.Windows.Forms.ToolStripButton
        Me.tsbDateRemove = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbOptions = New System.Windows.Forms.ToolStripDropDownButton
        Me.RatePerMinuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RatePerSecondToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbPlan = New System.Windows.Forms.ToolStrip
        Me.tslPlan = New System.Windows.Forms.ToolStripLabel
        Me.cmbPlane = New System.Windows.Forms.ToolStripComboBox
        Me.tsName = New System.Windows.Forms.ToolStrip
        Me.tslName = New System.Windows.Forms.ToolStripLabel
        Me.txtRateName = New System.Windows.Forms.ToolStripTextBox
        Me.TarifItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.pnlProcessControl.SuspendLayout()
        Me.tabMain.SuspendLayout()
        Me.tabRate.SuspendLayout()
        CType(Me.TarifSettingsItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.olvTarifModifiers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextRates.SuspendLayout()
        Me.tabPrev.SuspendLayout()
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.olvTarifStages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuContextStages.SuspendLayout()
        Me.tabAccounts.SuspendLayout()
        Me.pnlAccounting.SuspendLayout()
        Me.tsbControl.SuspendLayout()
        Me.tsbPlan.SuspendLayout()
        Me.tsName.SuspendLayout()
        CType(Me.TarifItem, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'tabMain
        '
        resources.ApplyResources(Me.tabMain, "tabMain")
        Me.tabMain.Controls.Add(Me.tabRate)
        Me.tabMain.Controls.Add(Me.tabPrev)
        Me.tabMain.Controls.Add(Me.tabAccounts)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.SelectedIndex = 0
        '
        'tabRate
        '
        resources.ApplyResources(Me.tabRate, "tabRate")
        Me.tabRate.Controls.Add(Me.cmbCurrency)
        Me.tabRate.Controls.Add(Me.Label4)
        Me.tabRate.Controls.Add(Me.txtDigitsAfterDescimal)
        Me.tabRate.Controls.Add(Me.Label3)
        Me.tabRate.Controls.Add(Me.chkRoundCostDown)
        Me.tabRate.Controls.Add(Me.FrameBar1)
        Me.tabRate.Controls.Add(Me.chkRoundDurationDown)
        Me.tabRate.Controls.Add(Me.Label2)
        Me.tabRate.Controls.Add(Me.txtRoundCustom)
        Me.tabRate.Controls.Add(Me.cmbRoundDuration)
        Me.tabRate.Controls.Add(Me.Label1)
        Me.tabRate.Controls.Add(Me.framRounding)
        Me.tabRate.Controls.Add(Me.framRate)
        Me.tabRate.Controls.Add(Me.olvTarifModifiers)
        Me.tabRate.Name = "tabRate"
        Me.tabRate.UseVisualStyleBackColor = True
        '
        'cmbCurrency
        '
        resources.ApplyResources(Me.cmbCurrency, "cmbCurrency")
        Me.cmbCurrency.AutoComplete = True
        Me.cmbCurrency.AutoDropdown = False
        Me.cmbCurrency.BackColorEven = System.Drawing.Color.White
        Me.cmbCurrency.BackColorOdd = System.Drawing.Color.White
        Me.cmbCurrency.ColumnNames = resources.GetString("cmbCurrency.ColumnNames")
        Me.cmbCurrency.ColumnWidthDefault = 75
        Me.cmbCurrency.ColumnWidths = resources.GetString("cmbCurrency.ColumnWidths")
        Me.cmbCurrency.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbCurrency.FormattingEnabled = True
        Me.cmbCurrency.LinkedColumnIndex = 0
        Me.cmbCurrency.LinkedTextBox = Nothing
        Me.cmbCurrency.Name = "cmbCurrency"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'txtDigitsAfterDescimal
        '
        resources.ApplyResources(Me.txtDigitsAfterDescimal, "txtDigitsAfterDescimal")
        Me.txtDigitsAfterDescimal.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TarifSettingsItem, "RoundCostTo", True))
        Me.txtDigitsAfterDescimal.Name = "txtDigitsAfterDescimal"
        '
        'TarifSettingsItem
        '
        Me.TarifSettingsItem.DataSource = GetType(tsAdmApplets.Obneren.DAL.TarifSetting)
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'chkRoundCostDown
        '
        resources.ApplyResources(Me.chkRoundCostDown, "chkRoundCostDown")
        Me.chkRoundCostDown.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.TarifSettingsItem, "RoundCostDown", True))
        Me.chkRoundCostDown.Name = "chkRoundCostDown"
        Me.chkRoundCostDown.UseVisualStyleBackColor = True
        '
        'FrameBar1
        '
        resources.ApplyResources(Me.FrameBar1, "FrameBar1")
        Me.FrameBar1.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar1.Name = "FrameBar1"
        Me.FrameBar1.TabStop = False
        '
        'chkRoundDurationDown
        '
        resources.ApplyResources(Me.chkRoundDurationDown, "chkRoundDurationDown")
        Me.chkRoundDurationDown.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.TarifSettingsItem, "RoundDurationDown", True))
        Me.chkRoundDurationDown.Name = "chkRoundDurationDown"
        Me.chkRoundDurationDown.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtRoundCustom
        '
        resources.ApplyResources(Me.txtRoundCustom, "txtRoundCustom")
        Me.txtRoundCustom.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TarifSettingsItem, "RoundTo", True))
        Me.txtRoundCustom.Name = "txtRoundCustom"
        '
        'cmbRoundDuration
        '
        resources.ApplyResources(Me.cmbRoundDuration, "cmbRoundDuration")
        Me.cmbRoundDuration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRoundDuration.FormattingEnabled = True
        Me.cmbRoundDuration.Items.AddRange(New Object() {resources.GetString("cmbRoundDuration.Items"), resources.GetString("cmbRoundDuration.Items1"), resources.GetString("cmbRoundDuration.Items2")})
        Me.cmbRoundDuration.Name = "cmbRoundDuration"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'framRounding
        '
        resources.ApplyResources(Me.framRounding, "framRounding")
        Me.framRounding.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framRounding.Name = "framRounding"
        Me.framRounding.TabStop = False
        '
        'framRate
        '
        resources.ApplyResources(Me.framRate, "framRate")
        Me.framRate.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framRate.Name = "framRate"
        Me.framRate.TabStop = False
        '
        'olvTarifModifiers
        '
        resources.ApplyResources(Me.olvTarifModifiers, "olvTarifModifiers")
        Me.olvTarifModifiers.AllColumns.Add(Me.colRateValue)
        Me.olvTarifModifiers.AllColumns.Add(Me.colRate2)
        Me.olvTarifModifiers.AllColumns.Add(Me.colDayType)
        Me.olvTarifModifiers.AllColumns.Add(Me.colFromHour)
        Me.olvTarifModifiers.AllColumns.Add(Me.colToHour)
        Me.olvTarifModifiers.AllowColumnReorder = True
        Me.olvTarifModifiers.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.DoubleClick
        Me.olvTarifModifiers.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colRateValue, Me.colRate2, Me.colDayType, Me.colFromHour, Me.colToHour})
        Me.olvTarifModifiers.ContextMenuStrip = Me.mnuContextRates
        Me.olvTarifModifiers.FullRowSelect = True
        Me.olvTarifModifiers.HideSelection = False
        Me.olvTarifModifiers.Name = "olvTarifModifiers"
        Me.olvTarifModifiers.OverlayText.Text = resources.GetString("resource.Text")
        Me.olvTarifModifiers.ShowCommandMenuOnRightClick = True
        Me.olvTarifModifiers.ShowGroups = False
        Me.olvTarifModifiers.UseCompatibleStateImageBehavior = False
        Me.olvTarifModifiers.UseFiltering = True
        Me.olvTarifModifiers.View = System.Windows.Forms.View.Details
        '
        'colRateValue
        '
        Me.colRateValue.AspectName = "Tarif"
        Me.colRateValue.AutoCompleteEditor = False
        Me.colRateValue.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colRateValue, "colRateValue")
        '
        'colRate2
        '
        resources.ApplyResources(Me.colRate2, "colRate2")
        '
        'colDayType
        '
        Me.colDayType.AspectName = "DayType"
        Me.colDayType.AutoCompleteEditor = False
        Me.colDayType.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colDayType, "colDayType")
        '
        'colFromHour
        '
        Me.colFromHour.AspectName = "TimeFrom"
        Me.colFromHour.AutoCompleteEditor = False
        Me.colFromHour.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colFromHour, "colFromHour")
        '
        'colToHour
        '
        Me.colToHour.AspectName = "TimeTo"
        Me.colToHour.AutoCompleteEditor = False
        Me.colToHour.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colToHour, "colToHour")
        '
        'mnuContextRates
        '
        resources.ApplyResources(Me.mnuContextRates, "mnuContextRates")
        Me.mnuContextRates.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRateAdd, Me.mnuRateEdit, Me.mnuRateDelete})
        Me.mnuContextRates.Name = "mnuContextRates"
        '
        'mnuRateAdd
        '
        resources.ApplyResources(Me.mnuRateAdd, "mnuRateAdd")
        Me.mnuRateAdd.Name = "mnuRateAdd"
        '
        'mnuRateEdit
        '
        resources.ApplyResources(Me.mnuRateEdit, "mnuRateEdit")
        Me.mnuRateEdit.Name = "mnuRateEdit"
        '
        'mnuRateDelete
        '
        resources.ApplyResources(Me.mnuRateDelete, "mnuRateDelete")
        Me.mnuRateDelete.Name = "mnuRateDelete"
        '
        'tabPrev
        '
        resources.ApplyResources(Me.tabPrev, "tabPrev")
        Me.tabPrev.Controls.Add(Me.lnkEquipmentAdvice)
        Me.tabPrev.Controls.Add(Me.picAdvice2)
        Me.tabPrev.Controls.Add(Me.FrameBar5)
        Me.tabPrev.Controls.Add(Me.olvTarifStages)
        Me.tabPrev.Controls.Add(Me.txtConnectionCostAddMore)
        Me.tabPrev.Controls.Add(Me.cmbConnectionCostAddMoreMode)
        Me.tabPrev.Controls.Add(Me.Label10)
        Me.tabPrev.Controls.Add(Me.Label11)
        Me.tabPrev.Controls.Add(Me.txtConnectionCostAddLess)
        Me.tabPrev.Controls.Add(Me.cmbConnectionCostAddLessMode)
        Me.tabPrev.Controls.Add(Me.Label9)
        Me.tabPrev.Controls.Add(Me.txtConnectionCostBound)
        Me.tabPrev.Controls.Add(Me.cmbConnectionCostBoundMode)
        Me.tabPrev.Controls.Add(Me.Label8)
        Me.tabPrev.Controls.Add(Me.Label7)
        Me.tabPrev.Controls.Add(Me.FrameBar3)
        Me.tabPrev.Controls.Add(Me.Label6)
        Me.tabPrev.Controls.Add(Me.txtSubstractSeconds)
        Me.tabPrev.Controls.Add(Me.Label5)
        Me.tabPrev.Controls.Add(Me.txtFreeSeconds)
        Me.tabPrev.Controls.Add(Me.FrameBar2)
        Me.tabPrev.Name = "tabPrev"
        Me.tabPrev.UseVisualStyleBackColor = True
        '
        'lnkEquipmentAdvice
        '
        resources.ApplyResources(Me.lnkEquipmentAdvice, "lnkEquipmentAdvice")
        Me.lnkEquipmentAdvice.AutoEllipsis = True
        Me.lnkEquipmentAdvice.Name = "lnkEquipmentAdvice"
        '
        'picAdvice2
        '
        resources.ApplyResources(Me.picAdvice2, "picAdvice2")
        Me.picAdvice2.Image = ImageResources.GetBitmap11()
        Me.picAdvice2.Name = "picAdvice2"
        Me.picAdvice2.TabStop = False
        '
        'FrameBar5
        '
        resources.ApplyResources(Me.FrameBar5, "FrameBar5")
        Me.FrameBar5.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar5.Name = "FrameBar5"
        Me.FrameBar5.TabStop = False
        '
        'olvTarifStages
        '
        resources.ApplyResources(Me.olvTarifStages, "olvTarifStages")
        Me.olvTarifStages.AllColumns.Add(Me.colStageAmount)
        Me.olvTarifStages.AllColumns.Add(Me.colStageFactor)
        Me.olvTarifStages.AllowColumnReorder = True
        Me.olvTarifStages.CellEditActivation = BrightIdeasSoftware.ObjectListView.CellEditActivateMode.DoubleClick
        Me.olvTarifStages.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colStageAmount, Me.colStageFactor})
        Me.olvTarifStages.ContextMenuStrip = Me.mnuContextStages
        Me.olvTarifStages.FullRowSelect = True
        Me.olvTarifStages.HideSelection = False
        Me.olvTarifStages.Name = "olvTarifStages"
        Me.olvTarifStages.OverlayText.Text = resources.GetString("resource.Text1")
        Me.olvTarifStages.ShowCommandMenuOnRightClick = True
        Me.olvTarifStages.ShowGroups = False
        Me.olvTarifStages.UseCompatibleStateImageBehavior = False
        Me.olvTarifStages.UseFiltering = True
        Me.olvTarifStages.View = System.Windows.Forms.View.Details
        '
        'colStageAmount
        '
        Me.colStageAmount.AspectName = "MaxAmount"
        Me.colStageAmount.AutoCompleteEditor = False
        Me.colStageAmount.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colStageAmount, "colStageAmount")
        '
        'colStageFactor
        '
        Me.colStageFactor.AspectName = "ScaleFactor"
        Me.colStageFactor.AutoCompleteEditor = False
        Me.colStageFactor.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        resources.ApplyResources(Me.colStageFactor, "colStageFactor")
        '
        'mnuContextStages
        '
        resources.ApplyResources(Me.mnuContextStages, "mnuContextStages")
        Me.mnuContextStages.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuStagesAdd, Me.mnuStagesEdit, Me.mnuStagesDelete})
        Me.mnuContextStages.Name = "mnuContextRates"
        '
        'mnuStagesAdd
        '
        resources.ApplyResources(Me.mnuStagesAdd, "mnuStagesAdd")
        Me.mnuStagesAdd.Name = "mnuStagesAdd"
        '
        'mnuStagesEdit
        '
        resources.ApplyResources(Me.mnuStagesEdit, "mnuStagesEdit")
        Me.mnuStagesEdit.Name = "mnuStagesEdit"
        '
        'mnuStagesDelete
        '
        resources.ApplyResources(Me.mnuStagesDelete, "mnuStagesDelete")
        Me.mnuStagesDelete.Name = "mnuStagesDelete"
        '
        'txtConnectionCostAddMore
        '
        resources.ApplyResources(Me.txtConnectionCostAddMore, "txtConnectionCostAddMore")
        Me.txtConnectionCostAddMore.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TarifSettingsItem, "ConnectionCostAfterAbs", True))
        Me.txtConnectionCostAddMore.Name = "txtConnectionCostAddMore"
        '
        'cmbConnectionCostAddMoreMode
        '
        resources.ApplyResources(Me.cmbConnectionCostAddMoreMode, "cmbConnectionCostAddMoreMode")
        Me.cmbConnectionCostAddMoreMode.DataBindings.Add(New System.Windows.Forms.Binding("SelectedIndex", Me.TarifSettingsItem, "ConnectionCostAfterIdx", True))
        Me.cmbConnectionCostAddMoreMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConnectionCostAddMoreMode.FormattingEnabled = True
        Me.cmbConnectionCostAddMoreMode.Items.AddRange(New Object() {resources.GetString("cmbConnectionCostAddMoreMode.Items"), resources.GetString("cmbConnectionCostAddMoreMode.Items1")})
        Me.cmbConnectionCostAddMoreMode.Name = "cmbConnectionCostAddMoreMode"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'txtConnectionCostAddLess
        '
        resources.ApplyResources(Me.txtConnectionCostAddLess, "txtConnectionCostAddLess")
        Me.txtConnectionCostAddLess.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TarifSettingsItem, "ConnectionCostBeforeAbs", True))
        Me.txtConnectionCostAddLess.Name = "txtConnectionCostAddLess"
        '
        'cmbConnectionCostAddLessMode
        '
        resources.ApplyResources(Me.cmbConnectionCostAddLessMode, "cmbConnectionCostAddLessMode")
        Me.cmbConnectionCostAddLessMode.DataBindings.Add(New System.Windows.Forms.Binding("SelectedIndex", Me.TarifSettingsItem, "ConnectionCostBeforeIdx", True))
        Me.cmbConnectionCostAddLessMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConnectionCostAddLessMode.FormattingEnabled = True
        Me.cmbConnectionCostAddLessMode.Items.AddRange(New Object() {resources.GetString("cmbConnectionCostAddLessMode.Items"), resources.GetString("cmbConnectionCostAddLessMode.Items1")})
        Me.cmbConnectionCostAddLessMode.Name = "cmbConnectionCostAddLessMode"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'txtConnectionCostBound
        '
        resources.ApplyResources(Me.txtConnectionCostBound, "txtConnectionCostBound")
        Me.txtConnectionCostBound.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TarifSettingsItem, "ConnectionCostBoundAbs", True))
        Me.txtConnectionCostBound.Name = "txtConnectionCostBound"
        '
        'cmbConnectionCostBoundMode
        '
        resources.ApplyResources(Me.cmbConnectionCostBoundMode, "cmbConnectionCostBoundMode")
        Me.cmbConnectionCostBoundMode.DataBindings.Add(New System.Windows.Forms.Binding("SelectedIndex", Me.TarifSettingsItem, "ConnectionCostBoundIdx", True))
        Me.cmbConnectionCostBoundMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbConnectionCostBoundMode.FormattingEnabled = True
        Me.cmbConnectionCostBoundMode.Items.AddRange(New Object() {resources.GetString("cmbConnectionCostBoundMode.Items"), resources.GetString("cmbConnectionCostBoundMode.Items1")})
        Me.cmbConnectionCostBoundMode.Name = "cmbConnectionCostBoundMode"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'FrameBar3
        '
        resources.ApplyResources(Me.FrameBar3, "FrameBar3")
        Me.FrameBar3.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar3.Name = "FrameBar3"
        Me.FrameBar3.TabStop = False
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'txtSubstractSeconds
        '
        resources.ApplyResources(Me.txtSubstractSeconds, "txtSubstractSeconds")
        Me.txtSubstractSeconds.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TarifSettingsItem, "SubstractSeconds", True))
        Me.txtSubstractSeconds.Name = "txtSubstractSeconds"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtFreeSeconds
        '
        resources.ApplyResources(Me.txtFreeSeconds, "txtFreeSeconds")
        Me.txtFreeSeconds.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TarifSettingsItem, "FreeSeconds", True))
        Me.txtFreeSeconds.Name = "txtFreeSeconds"
        '
        'FrameBar2
        '
        resources.ApplyResources(Me.FrameBar2, "FrameBar2")
        Me.FrameBar2.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar2.Name = "FrameBar2"
        Me.FrameBar2.TabStop = False
        '
        'tabAccounts
        '
        resources.ApplyResources(Me.tabAccounts, "tabAccounts")
        Me.tabAccounts.Controls.Add(Me.pnlAccounting)
        Me.tabAccounts.Controls.Add(Me.chkAccounting)
        Me.tabAccounts.Controls.Add(Me.FrameBar4)
        Me.tabAccounts.Name = "tabAccounts"
        Me.tabAccounts.UseVisualStyleBackColor = True
        '
        'pnlAccounting
        '
        resources.ApplyResources(Me.pnlAccounting, "pnlAccounting")
        Me.pnlAccounting.Controls.Add(Me.chkSeparateDNs)
        Me.pnlAccounting.Controls.Add(Me.txtAccountsDescription)
        Me.pnlAccounting.Controls.Add(Me.lblAccountsDescription)
        Me.pnlAccounting.Name = "pnlAccounting"
        '
        'chkSeparateDNs
        '
        resources.ApplyResources(Me.chkSeparateDNs, "chkSeparateDNs")
        Me.chkSeparateDNs.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.TarifSettingsItem, "AccountsDNs", True))
        Me.chkSeparateDNs.Name = "chkSeparateDNs"
        Me.chkSeparateDNs.UseVisualStyleBackColor = True
        '
        'txtAccountsDescription
        '
        resources.ApplyResources(Me.txtAccountsDescription, "txtAccountsDescription")
        Me.txtAccountsDescription.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.TarifSettingsItem, "AccountsDescription", True))
        Me.txtAccountsDescription.Name = "txtAccountsDescription"
        '
        'lblAccountsDescription
        '
        resources.ApplyResources(Me.lblAccountsDescription, "lblAccountsDescription")
        Me.lblAccountsDescription.Name = "lblAccountsDescription"
        '
        'chkAccounting
        '
        resources.ApplyResources(Me.chkAccounting, "chkAccounting")
        Me.chkAccounting.Checked = True
        Me.chkAccounting.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAccounting.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.TarifSettingsItem, "UseAccounts", True))
        Me.chkAccounting.Name = "chkAccounting"
        Me.chkAccounting.UseVisualStyleBackColor = True
        '
        'FrameBar4
        '
        resources.ApplyResources(Me.FrameBar4, "FrameBar4")
        Me.FrameBar4.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar4.Name = "FrameBar4"
        Me.FrameBar4.TabStop = False
        '
        'tsbControl
        '
        resources.ApplyResources(Me.tsbControl, "tsbControl")
        Me.tsbControl.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripLabel3, Me.cmbRateDate, Me.tsbDateAdd, Me.tsbDateEdit, Me.tsbDateRemove, Me.ToolStripSeparator1, Me.tsbOptions})
        Me.tsbControl.Name = "tsbControl"
        '
        'ToolStripLabel3
        '
        resources.ApplyResources(Me.ToolStripLabel3, "ToolStripLabel3")
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        '
        'cmbRateDate
        '
        resources.ApplyResources(Me.cmbRateDate, "cmbRateDate")
        Me.cmbRateDate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRateDate.Name = "cmbRateDate"
        '
        'tsbDateAdd
        '
        resources.ApplyResources(Me.tsbDateAdd, "tsbDateAdd")
        Me.tsbDateAdd.Image = ImageResources.GetBitmap01()
        Me.tsbDateAdd.Name = "tsbDateAdd"
        '
        'tsbDateEdit
        '
        resources.ApplyResources(Me.tsbDateEdit, "tsbDateEdit")
        Me.tsbDateEdit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDateEdit.Image = ImageResources.GetBitmap08()
        Me.tsbDateEdit.Name = "tsbDateEdit"
        '
        'tsbDateRemove
        '
        resources.ApplyResources(Me.tsbDateRemove, "tsbDateRemove")
        Me.tsbDateRemove.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbDateRemove.Image = ImageResources.GetBitmap07()
        Me.tsbDateRemove.Name = "tsbDateRemove"
        '
        'ToolStripSeparator1
        '
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'tsbOptions
        '
        resources.ApplyResources(Me.tsbOptions, "tsbOptions")
        Me.tsbOptions.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbOptions.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOptions.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RatePerMinuteToolStripMenuItem, Me.RatePerSecondToolStripMenuItem})
        Me.tsbOptions.Image = ImageResources.GetBitmap04()
        Me.tsbOptions.Name = "tsbOptions"
        '
        'RatePerMinuteToolStripMenuItem
        '
        resources.ApplyResources(Me.RatePerMinuteToolStripMenuItem, "RatePerMinuteToolStripMenuItem")
        Me.RatePerMinuteToolStripMenuItem.Name = "RatePerMinuteToolStripMenuItem"
        '
        'RatePerSecondToolStripMenuItem
        '
        resources.ApplyResources(Me.RatePerSecondToolStripMenuItem, "RatePerSecondToolStripMenuItem")
        Me.RatePerSecondToolStripMenuItem.Name = "RatePerSecondToolStripMenuItem"
        '
        'tsbPlan
        '
        resources.ApplyResources(Me.tsbPlan, "tsbPlan")
        Me.tsbPlan.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslPlan, Me.cmbPlane})
        Me.tsbPlan.Name = "tsbPlan"
        '
        'tslPlan
        '
        resources.ApplyResources(Me.tslPlan, "tslPlan")
        Me.tslPlan.Name = "tslPlan"
        '
        'cmbPlane
        '
        resources.ApplyResources(Me.cmbPlane, "cmbPlane")
        Me.cmbPlane.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPlane.Name = "cmbPlane"
        '
        'tsName
        '
        resources.ApplyResources(Me.tsName, "tsName")
        Me.tsName.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslName, Me.txtRateName})
        Me.tsName.Name = "tsName"
        '
        'tslName
        '
        resources.ApplyResources(Me.tslName, "tslName")
        Me.tslName.Name = "tslName"
        '
        'txtRateName
        '
        resources.ApplyResources(Me.txtRateName, "txtRateName")
        Me.txtRateName.Name = "txtRateName"
        '
        'TarifItem
        '
        Me.TarifItem.DataSource = GetType(tsAdmApplets.Obneren.DAL.Tarif)
        '
        'frmTarifDean
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.tabMain)
        Me.Controls.Add(Me.tsbControl)
        Me.Controls.Add(Me.tsbPlan)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.Controls.Add(Me.tsName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTarifDean"
        Me.pnlProcessControl.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tabRate.ResumeLayout(False)
        Me.tabRate.PerformLayout()
        CType(Me.TarifSettingsItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.olvTarifModifiers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextRates.ResumeLayout(False)
        Me.tabPrev.ResumeLayout(False)
        Me.tabPrev.PerformLayout()
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.olvTarifStages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuContextStages.ResumeLayout(False)
        Me.tabAccounts.ResumeLayout(False)
        Me.tabAccounts.PerformLayout()
        Me.pnlAccounting.ResumeLayout(False)
        Me.pnlAccounting.PerformLayout()
        Me.tsbControl.ResumeLayout(False)
        Me.tsbControl.PerformLayout()
        Me.tsbPlan.ResumeLayout(False)
        Me.tsbPlan.PerformLayout()
        Me.tsName.ResumeLayout(False)
        Me.tsName.PerformLayout()
        CType(Me.TarifItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TarifItem As System.Windows.Forms.BindingSource
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents tsName As System.Windows.Forms.ToolStrip
    Friend WithEvents tslName As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtRateName As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsbPlan As System.Windows.Forms.ToolStrip
    Friend WithEvents tsbControl As System.Windows.Forms.ToolStrip
    Friend WithEvents tslPlan As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbPlane As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents cmbRateDate As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents tsbDateAdd As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDateEdit As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbDateRemove As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbOptions As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents tabMain As System.Windows.Forms.TabControl
    Friend WithEvents tabRate As System.Windows.Forms.TabPage
    Friend WithEvents tabPrev As System.Windows.Forms.TabPage
    Friend WithEvents tabAccounts As System.Windows.Forms.TabPage
    Friend WithEvents olvTarifModifiers As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colRateValue As BrightIdeasSoftware.OLVColumn
    Friend WithEvents framRate As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents colDayType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colFromHour As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colToHour As BrightIdeasSoftware.OLVColumn
    Friend WithEvents framRounding As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbRoundDuration As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRoundCustom As System.Windows.Forms.TextBox
    Friend WithEvents chkRoundCostDown As System.Windows.Forms.CheckBox
    Friend WithEvents FrameBar1 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents chkRoundDurationDown As System.Windows.Forms.CheckBox
    Friend WithEvents txtDigitsAfterDescimal As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents FrameBar2 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSubstractSeconds As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtFreeSeconds As System.Windows.Forms.TextBox
    Friend WithEvents FrameBar3 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents txtConnectionCostBound As System.Windows.Forms.TextBox
    Friend WithEvents cmbConnectionCostBoundMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtConnectionCostAddMore As System.Windows.Forms.TextBox
    Friend WithEvents cmbConnectionCostAddMoreMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtConnectionCostAddLess As System.Windows.Forms.TextBox
    Friend WithEvents cmbConnectionCostAddLessMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents FrameBar4 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents chkSeparateDNs As System.Windows.Forms.CheckBox
    Friend WithEvents chkAccounting As System.Windows.Forms.CheckBox
    Friend WithEvents txtAccountsDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblAccountsDescription As System.Windows.Forms.Label
    Friend WithEvents TarifSettingsItem As System.Windows.Forms.BindingSource
    Friend WithEvents cmbCurrency As QuataRo.Shared.Components.MultiColumnComboBox
    Friend WithEvents RatePerMinuteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RatePerSecondToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pnlAccounting As System.Windows.Forms.Panel
    Friend WithEvents mnuContextRates As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRateAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRateEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuRateDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuContextStages As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuStagesAdd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStagesEdit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuStagesDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents colRate2 As BrightIdeasSoftware.OLVColumn
    Friend WithEvents FrameBar5 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents olvTarifStages As BrightIdeasSoftware.ObjectListView
    Friend WithEvents colStageAmount As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colStageFactor As BrightIdeasSoftware.OLVColumn
    Friend WithEvents lnkEquipmentAdvice As System.Windows.Forms.LinkLabel
    Friend WithEvents picAdvice2 As System.Windows.Forms.PictureBox

End Class
