<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmArchiveCallsWizard
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmArchiveCallsWizard))
        Me.imlIcons = New System.Windows.Forms.ImageList(Me.components)
        Me.colObnerenColumn = New QuataRo.Controls.Tree.TreeColumn()
        Me.colSourceColumn = New QuataRo.Controls.Tree.TreeColumn()
        Me.NodeObneren = New QuataRo.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeSource = New QuataRo.Controls.Tree.NodeControls.NodeComboBox()
        Me.WizardMain = New QuataRo.Shared.Components.WizardBuilder.Wizard()
        Me.WizardPagePBX = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.lstEquipment = New BrightIdeasSoftware.TreeListView()
        Me.cName = New BrightIdeasSoftware.OLVColumn()
        Me.colEquipmentType = New BrightIdeasSoftware.OLVColumn()
        Me.cAddress = New BrightIdeasSoftware.OLVColumn()
        Me.cID = New BrightIdeasSoftware.OLVColumn()
        Me.txtSearch = New SearchTextBox.SearchTextBox()
        Me.lblChooseEquipment = New System.Windows.Forms.Label()
        Me.WizardPageChooseSource = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.chkRedefineEquipment = New System.Windows.Forms.CheckBox()
        Me.chkNoRestoreID = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdBrowseSrc = New System.Windows.Forms.Button()
        Me.txtFilenameSrc = New System.Windows.Forms.TextBox()
        Me.WizardPageChooseType = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.CommandLink3 = New QuataRo.Dialogs.vDialog.CommandLink()
        Me.CommandLink2 = New QuataRo.Dialogs.vDialog.CommandLink()
        Me.cmdLinkArchive = New QuataRo.Dialogs.vDialog.CommandLink()
        Me.WizardPageProgress = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.lblProcessedCount = New System.Windows.Forms.Label()
        Me.lblProcessedCountDescr = New System.Windows.Forms.Label()
        Me.lblStatusDescr = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.ImportProgress = New QuataRo.Shared.Components.UI.Windows7ProgressBar()
        Me.WizardFinish = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.lblFinishDescription = New System.Windows.Forms.Label()
        Me.WizardPagePeriod = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optAll = New System.Windows.Forms.RadioButton()
        Me.optPreviousMonth = New System.Windows.Forms.RadioButton()
        Me.dtaTo = New System.Windows.Forms.DateTimePicker()
        Me.dtaFrom = New System.Windows.Forms.DateTimePicker()
        Me.optCustom = New System.Windows.Forms.RadioButton()
        Me.WizardPageChooseDestination = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.chkRemoveCalls = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmdBrowseDest = New System.Windows.Forms.Button()
        Me.txtFilenameDest = New System.Windows.Forms.TextBox()
        Me.wndState = New QuataRo.Shared.Components.UI.PersistWindowState()
        Me.WizardMain.SuspendLayout
        Me.WizardPagePBX.SuspendLayout
        CType(Me.lstEquipment,System.ComponentModel.ISupportInitialize).BeginInit
        Me.WizardPageChooseSource.SuspendLayout
        Me.WizardPageChooseType.SuspendLayout
        Me.WizardPageProgress.SuspendLayout
        Me.WizardFinish.SuspendLayout
        Me.WizardPagePeriod.SuspendLayout
        Me.WizardPageChooseDestination.SuspendLayout
        Me.SuspendLayout
        '
        'imlIcons
        '
        Me.imlIcons.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        resources.ApplyResources(Me.imlIcons, "ImageList2")
        Me.imlIcons.TransparentColor = System.Drawing.Color.Transparent
        '
        'colObnerenColumn
        '
        resources.ApplyResources(Me.colObnerenColumn, "colObnerenColumn")
        Me.colObnerenColumn.MinColumnWidth = 200
        Me.colObnerenColumn.Sortable = true
        Me.colObnerenColumn.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colSourceColumn
        '
        resources.ApplyResources(Me.colSourceColumn, "colSourceColumn")
        Me.colSourceColumn.MinColumnWidth = 250
        Me.colSourceColumn.Sortable = true
        Me.colSourceColumn.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'NodeObneren
        '
        Me.NodeObneren.DataPropertyName = "Name"
        Me.NodeObneren.IncrementalSearchEnabled = true
        Me.NodeObneren.LeftMargin = 3
        Me.NodeObneren.ParentColumn = Me.colObnerenColumn
        Me.NodeObneren.Trimming = System.Drawing.StringTrimming.Character
        '
        'NodeSource
        '
        Me.NodeSource.DataPropertyName = "SourceValue"
        Me.NodeSource.EditEnabled = true
        Me.NodeSource.EditOnClick = true
        Me.NodeSource.IncrementalSearchEnabled = true
        Me.NodeSource.LeftMargin = 3
        Me.NodeSource.ParentColumn = Me.colSourceColumn
        Me.NodeSource.Trimming = System.Drawing.StringTrimming.Character
        '
        'WizardMain
        '
        Me.WizardMain.Controls.Add(Me.WizardPagePBX)
        Me.WizardMain.Controls.Add(Me.WizardPagePeriod)
        Me.WizardMain.Controls.Add(Me.WizardPageChooseSource)
        Me.WizardMain.Controls.Add(Me.WizardPageChooseType)
        Me.WizardMain.Controls.Add(Me.WizardPageProgress)
        Me.WizardMain.Controls.Add(Me.WizardFinish)
        Me.WizardMain.Controls.Add(Me.WizardPageChooseDestination)
        resources.ApplyResources(Me.WizardMain, "WizardMain")
        Me.WizardMain.HeaderImage = ResourceStrings.GetImage003()
        Me.WizardMain.Name = "WizardMain"
        Me.WizardMain.Pages.AddRange(New QuataRo.Shared.Components.WizardBuilder.WizardPage() {Me.WizardPageChooseType, Me.WizardPageChooseSource, Me.WizardPageChooseDestination, Me.WizardPagePBX, Me.WizardPagePeriod, Me.WizardPageProgress, Me.WizardFinish})
        Me.WizardMain.WelcomeImage = ResourceStrings.GetImage006()
        '
        'WizardPagePBX
        '
        Me.WizardPagePBX.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.Inherit
        Me.WizardPagePBX.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardPagePBX.Controls.Add(Me.lstEquipment)
        Me.WizardPagePBX.Controls.Add(Me.txtSearch)
        Me.WizardPagePBX.Controls.Add(Me.lblChooseEquipment)
        resources.ApplyResources(Me.WizardPagePBX, "WizardPagePBX")
        Me.WizardPagePBX.Name = "WizardPagePBX"
        Me.WizardPagePBX.NextPage = Nothing
        Me.WizardPagePBX.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.Inherit
        Me.WizardPagePBX.PreviousPage = Nothing
        Me.WizardPagePBX.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'lstEquipment
        '
        Me.lstEquipment.AllColumns.Add(Me.cName)
        Me.lstEquipment.AllColumns.Add(Me.colEquipmentType)
        Me.lstEquipment.AllColumns.Add(Me.cAddress)
        Me.lstEquipment.AllColumns.Add(Me.cID)
        Me.lstEquipment.AllowColumnReorder = true
        Me.lstEquipment.CheckedAspectName = String.Empty
        Me.lstEquipment.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.cName, Me.colEquipmentType, Me.cAddress, Me.cID})
        Me.lstEquipment.FullRowSelect = true
        Me.lstEquipment.HideSelection = false
        Me.lstEquipment.IncludeHiddenColumnsInDataTransfer = true
        resources.ApplyResources(Me.lstEquipment, "lstEquipment")
        Me.lstEquipment.MultiSelect = false
        Me.lstEquipment.Name = "lstEquipment"
        Me.lstEquipment.OwnerDraw = true
        Me.lstEquipment.ShowCommandMenuOnRightClick = true
        Me.lstEquipment.ShowGroups = false
        Me.lstEquipment.ShowImagesOnSubItems = true
        Me.lstEquipment.SmallImageList = Me.imlIcons
        Me.lstEquipment.UseCompatibleStateImageBehavior = false
        Me.lstEquipment.UseExplorerTheme = true
        Me.lstEquipment.UseFiltering = true
        Me.lstEquipment.UseOverlays = false
        Me.lstEquipment.View = System.Windows.Forms.View.Details
        Me.lstEquipment.VirtualMode = true
        '
        'cName
        '
        Me.cName.AspectName = "Name"
        Me.cName.AutoCompleteEditor = false
        Me.cName.AutoCompleteEditorMode = System.Windows.Forms.AutoCompleteMode.None
        Me.cName.FillsFreeSpace = true
        resources.ApplyResources(Me.cName, "cName")
        Me.cName.UseInitialLetterForGroup = true
        '
        'colEquipmentType
        '
        Me.colEquipmentType.AspectName = "TypeName"
        resources.ApplyResources(Me.colEquipmentType, "colEquipmentType")
        '
        'cAddress
        '
        Me.cAddress.AspectName = "Address"
        resources.ApplyResources(Me.cAddress, "cAddress")
        '
        'cID
        '
        Me.cID.AspectName = "ID"
        resources.ApplyResources(Me.cID, "cID")
        '
        'txtSearch
        '
        resources.ApplyResources(Me.txtSearch, "txtSearch")
        Me.txtSearch.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtSearch.ForeColor = System.Drawing.SystemColors.GrayText
        Me.txtSearch.InactiveBackColor = System.Drawing.SystemColors.InactiveBorder
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.SelectionLength = 0
        Me.txtSearch.SelectionStart = 0
        '
        'lblChooseEquipment
        '
        resources.ApplyResources(Me.lblChooseEquipment, "lblChooseEquipment")
        Me.lblChooseEquipment.BackColor = System.Drawing.SystemColors.Control
        Me.lblChooseEquipment.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblChooseEquipment.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblChooseEquipment.Name = "lblChooseEquipment"
        '
        'WizardPageChooseSource
        '
        Me.WizardPageChooseSource.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.Inherit
        Me.WizardPageChooseSource.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardPageChooseSource.Controls.Add(Me.chkRedefineEquipment)
        Me.WizardPageChooseSource.Controls.Add(Me.chkNoRestoreID)
        Me.WizardPageChooseSource.Controls.Add(Me.Label4)
        Me.WizardPageChooseSource.Controls.Add(Me.cmdBrowseSrc)
        Me.WizardPageChooseSource.Controls.Add(Me.txtFilenameSrc)
        resources.ApplyResources(Me.WizardPageChooseSource, "WizardPageChooseSource")
        Me.WizardPageChooseSource.Name = "WizardPageChooseSource"
        Me.WizardPageChooseSource.NextPage = Me.WizardPagePBX
        Me.WizardPageChooseSource.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.Inherit
        Me.WizardPageChooseSource.PreviousPage = Nothing
        Me.WizardPageChooseSource.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'chkRedefineEquipment
        '
        resources.ApplyResources(Me.chkRedefineEquipment, "chkRedefineEquipment")
        Me.chkRedefineEquipment.Name = "chkRedefineEquipment"
        Me.chkRedefineEquipment.UseVisualStyleBackColor = true
        '
        'chkNoRestoreID
        '
        resources.ApplyResources(Me.chkNoRestoreID, "chkNoRestoreID")
        Me.chkNoRestoreID.Name = "chkNoRestoreID"
        Me.chkNoRestoreID.UseVisualStyleBackColor = true
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'cmdBrowseSrc
        '
        resources.ApplyResources(Me.cmdBrowseSrc, "cmdBrowseSrc")
        Me.cmdBrowseSrc.Name = "cmdBrowseSrc"
        Me.cmdBrowseSrc.UseVisualStyleBackColor = true
        '
        'txtFilenameSrc
        '
        resources.ApplyResources(Me.txtFilenameSrc, "txtFilenameSrc")
        Me.txtFilenameSrc.Name = "txtFilenameSrc"
        '
        'WizardPageChooseType
        '
        Me.WizardPageChooseType.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[True]
        Me.WizardPageChooseType.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardPageChooseType.Controls.Add(Me.CommandLink3)
        Me.WizardPageChooseType.Controls.Add(Me.CommandLink2)
        Me.WizardPageChooseType.Controls.Add(Me.cmdLinkArchive)
        resources.ApplyResources(Me.WizardPageChooseType, "WizardPageChooseType")
        Me.WizardPageChooseType.Name = "WizardPageChooseType"
        Me.WizardPageChooseType.NextPage = Nothing
        Me.WizardPageChooseType.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[True]
        Me.WizardPageChooseType.PreviousPage = Nothing
        Me.WizardPageChooseType.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'CommandLink3
        '
        resources.ApplyResources(Me.CommandLink3, StringResolver.DecodeString(1237674675))
        Me.CommandLink3.Name = StringResolver.DecodeString(1237674675)
        '
        'CommandLink2
        '
        resources.ApplyResources(Me.CommandLink2, StringResolver.DecodeString(1237674656))
        Me.CommandLink2.Name = StringResolver.DecodeString(1237674656)
        '
        'cmdLinkArchive
        '
        resources.ApplyResources(Me.cmdLinkArchive, StringResolver.DecodeString(1237674645))
        Me.cmdLinkArchive.Name = StringResolver.DecodeString(1237674645)
        '
        'WizardPageProgress
        '
        Me.WizardPageProgress.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[True]
        Me.WizardPageProgress.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardPageProgress.Controls.Add(Me.lblProcessedCount)
        Me.WizardPageProgress.Controls.Add(Me.lblProcessedCountDescr)
        Me.WizardPageProgress.Controls.Add(Me.lblStatusDescr)
        Me.WizardPageProgress.Controls.Add(Me.lblStatus)
        Me.WizardPageProgress.Controls.Add(Me.ImportProgress)
        resources.ApplyResources(Me.WizardPageProgress, "WizardPageProgress")
        Me.WizardPageProgress.Name = "WizardPageProgress"
        Me.WizardPageProgress.NextPage = Nothing
        Me.WizardPageProgress.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[True]
        Me.WizardPageProgress.PreviousPage = Nothing
        Me.WizardPageProgress.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'lblProcessedCount
        '
        resources.ApplyResources(Me.lblProcessedCount, "lblProcessedCount")
        Me.lblProcessedCount.Name = "lblProcessedCount"
        '
        'lblProcessedCountDescr
        '
        resources.ApplyResources(Me.lblProcessedCountDescr, "lblProcessedCountDescr")
        Me.lblProcessedCountDescr.Name = "lblProcessedCountDescr"
        '
        'lblStatusDescr
        '
        resources.ApplyResources(Me.lblStatusDescr, "lblStatusDescr")
        Me.lblStatusDescr.Name = "lblStatusDescr"
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Name = "lblStatus"
        '
        'ImportProgress
        '
        resources.ApplyResources(Me.ImportProgress, "ImportProgress")
        Me.ImportProgress.ContainerControl = Me
        Me.ImportProgress.Name = "ImportProgress"
        Me.ImportProgress.State = QuataRo.Shared.Components.UI.ProgressBarState.Normal
        Me.ImportProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'WizardFinish
        '
        Me.WizardFinish.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardFinish.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardFinish.Controls.Add(Me.lblFinishDescription)
        resources.ApplyResources(Me.WizardFinish, "WizardFinish")
        Me.WizardFinish.Name = "WizardFinish"
        Me.WizardFinish.NextPage = Nothing
        Me.WizardFinish.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardFinish.PreviousPage = Nothing
        Me.WizardFinish.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Finish
        '
        'lblFinishDescription
        '
        resources.ApplyResources(Me.lblFinishDescription, "lblFinishDescription")
        Me.lblFinishDescription.AutoEllipsis = true
        Me.lblFinishDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblFinishDescription.Name = "lblFinishDescription"
        '
        'WizardPagePeriod
        '
        Me.WizardPagePeriod.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardPagePeriod.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardPagePeriod.Controls.Add(Me.Label3)
        Me.WizardPagePeriod.Controls.Add(Me.Label1)
        Me.WizardPagePeriod.Controls.Add(Me.optAll)
        Me.WizardPagePeriod.Controls.Add(Me.optPreviousMonth)
        Me.WizardPagePeriod.Controls.Add(Me.dtaTo)
        Me.WizardPagePeriod.Controls.Add(Me.dtaFrom)
        Me.WizardPagePeriod.Controls.Add(Me.optCustom)
        resources.ApplyResources(Me.WizardPagePeriod, "WizardPagePeriod")
        Me.WizardPagePeriod.Name = "WizardPagePeriod"
        Me.WizardPagePeriod.NextPage = Nothing
        Me.WizardPagePeriod.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardPagePeriod.PreviousPage = Nothing
        Me.WizardPagePeriod.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'optAll
        '
        resources.ApplyResources(Me.optAll, "optAll")
        Me.optAll.Name = "optAll"
        Me.optAll.TabStop = true
        Me.optAll.UseVisualStyleBackColor = true
        '
        'optPreviousMonth
        '
        resources.ApplyResources(Me.optPreviousMonth, "optPreviousMonth")
        Me.optPreviousMonth.Name = "optPreviousMonth"
        Me.optPreviousMonth.TabStop = true
        Me.optPreviousMonth.UseVisualStyleBackColor = true
        '
        'dtaTo
        '
        Me.dtaTo.Checked = false
        resources.ApplyResources(Me.dtaTo, "dtaTo")
        Me.dtaTo.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtaTo.Name = "dtaTo"
        Me.dtaTo.ShowCheckBox = true
        '
        'dtaFrom
        '
        Me.dtaFrom.Checked = false
        resources.ApplyResources(Me.dtaFrom, "dtaFrom")
        Me.dtaFrom.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtaFrom.Name = "dtaFrom"
        Me.dtaFrom.ShowCheckBox = true
        '
        'optCustom
        '
        resources.ApplyResources(Me.optCustom, "optCustom")
        Me.optCustom.Name = "optCustom"
        Me.optCustom.TabStop = true
        Me.optCustom.UseVisualStyleBackColor = true
        '
        'WizardPageChooseDestination
        '
        Me.WizardPageChooseDestination.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.Inherit
        Me.WizardPageChooseDestination.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[False]
        Me.WizardPageChooseDestination.Controls.Add(Me.chkRemoveCalls)
        Me.WizardPageChooseDestination.Controls.Add(Me.Label2)
        Me.WizardPageChooseDestination.Controls.Add(Me.cmdBrowseDest)
        Me.WizardPageChooseDestination.Controls.Add(Me.txtFilenameDest)
        resources.ApplyResources(Me.WizardPageChooseDestination, "WizardPageChooseDestination")
        Me.WizardPageChooseDestination.Name = "WizardPageChooseDestination"
        Me.WizardPageChooseDestination.NextPage = Nothing
        Me.WizardPageChooseDestination.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.Inherit
        Me.WizardPageChooseDestination.PreviousPage = Me.WizardPageChooseType
        Me.WizardPageChooseDestination.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'chkRemoveCalls
        '
        resources.ApplyResources(Me.chkRemoveCalls, "chkRemoveCalls")
        Me.chkRemoveCalls.Checked = true
        Me.chkRemoveCalls.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRemoveCalls.Name = "chkRemoveCalls"
        Me.chkRemoveCalls.UseVisualStyleBackColor = true
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'cmdBrowseDest
        '
        resources.ApplyResources(Me.cmdBrowseDest, "cmdBrowseDest")
        Me.cmdBrowseDest.Name = "cmdBrowseDest"
        Me.cmdBrowseDest.UseVisualStyleBackColor = true
        '
        'txtFilenameDest
        '
        resources.ApplyResources(Me.txtFilenameDest, "txtFilenameDest")
        Me.txtFilenameDest.Name = "txtFilenameDest"
        '
        'wndState
        '
        Me.wndState.AllowSaveMinimized = false
        Me.wndState.Parent = Me
        Me.wndState.RegistryPath = "Software\QuataRo Obneren\2011\AdministrativeApplets\ArchiveCallsWizard"
        '
        'frmArchiveCallsWizard
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WizardMain)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "frmArchiveCallsWizard"
        Me.WizardMain.ResumeLayout(false)
        Me.WizardPagePBX.ResumeLayout(false)
        Me.WizardPagePBX.PerformLayout
        CType(Me.lstEquipment,System.ComponentModel.ISupportInitialize).EndInit
        Me.WizardPageChooseSource.ResumeLayout(false)
        Me.WizardPageChooseSource.PerformLayout
        Me.WizardPageChooseType.ResumeLayout(false)
        Me.WizardPageProgress.ResumeLayout(false)
        Me.WizardPageProgress.PerformLayout
        Me.WizardFinish.ResumeLayout(false)
        Me.WizardPagePeriod.ResumeLayout(false)
        Me.WizardPagePeriod.PerformLayout
        Me.WizardPageChooseDestination.ResumeLayout(false)
        Me.WizardPageChooseDestination.PerformLayout
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents WizardMain As QuataRo.Shared.Components.WizardBuilder.Wizard
    Friend WithEvents colObnerenColumn As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents colSourceColumn As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents NodeObneren As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeSource As QuataRo.Controls.Tree.NodeControls.NodeComboBox
    Friend WithEvents WizardPageChooseType As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents WizardPagePBX As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents WizardPageProgress As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents lblProcessedCount As System.Windows.Forms.Label
    Friend WithEvents lblProcessedCountDescr As System.Windows.Forms.Label
    Friend WithEvents lblStatusDescr As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents ImportProgress As QuataRo.Shared.Components.UI.Windows7ProgressBar
    Friend WithEvents WizardFinish As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents lblFinishDescription As System.Windows.Forms.Label
    Friend WithEvents wndState As QuataRo.Shared.Components.UI.PersistWindowState
    Friend WithEvents CommandLink3 As QuataRo.Dialogs.vDialog.CommandLink
    Friend WithEvents CommandLink2 As QuataRo.Dialogs.vDialog.CommandLink
    Friend WithEvents cmdLinkArchive As QuataRo.Dialogs.vDialog.CommandLink
    Friend WithEvents WizardPageChooseSource As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents WizardPageChooseDestination As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Public WithEvents lstEquipment As BrightIdeasSoftware.TreeListView
    Friend WithEvents cName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colEquipmentType As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cAddress As BrightIdeasSoftware.OLVColumn
    Friend WithEvents cID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents imlIcons As System.Windows.Forms.ImageList
    Friend WithEvents txtSearch As SearchTextBox.SearchTextBox
    Public WithEvents lblChooseEquipment As System.Windows.Forms.Label
    Friend WithEvents WizardPagePeriod As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents dtaTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtaFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents optCustom As System.Windows.Forms.RadioButton
    Friend WithEvents optAll As System.Windows.Forms.RadioButton
    Friend WithEvents optPreviousMonth As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseDest As System.Windows.Forms.Button
    Friend WithEvents txtFilenameDest As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdBrowseSrc As System.Windows.Forms.Button
    Friend WithEvents txtFilenameSrc As System.Windows.Forms.TextBox
    Friend WithEvents chkRedefineEquipment As System.Windows.Forms.CheckBox
    Friend WithEvents chkNoRestoreID As System.Windows.Forms.CheckBox
    Friend WithEvents chkRemoveCalls As System.Windows.Forms.CheckBox

End Class
