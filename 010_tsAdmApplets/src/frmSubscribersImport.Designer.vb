Imports Microsoft.Win32
Imports QuataRo.Controls.Tree
Imports QuataRo.Controls.Tree.NodeControls
Imports QuataRo.Shared.Components
Imports BrightIdeasSoftware

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.Microsoft.InteropFormTools.InteropForm()> _
Partial Class frmSubscribersImport
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Do not delete the following line, required for Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: the following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubscribersImport))
        Me.splitMapping = New System.Windows.Forms.SplitContainer()
        Me.lvFields = New QuataRo.Controls.Tree.TreeViewAdv()
        Me.colObnerenColumn = New QuataRo.Controls.Tree.TreeColumn()
        Me.colSourceColumn = New QuataRo.Controls.Tree.TreeColumn()
        Me.NodeObneren = New QuataRo.Controls.Tree.NodeControls.NodeTextBox()
        Me.NodeSource = New QuataRo.Controls.Tree.NodeControls.NodeComboBox()
        Me.grdSourceSample = New System.Windows.Forms.DataGridView()
        Me.WizardMain = New QuataRo.Shared.Components.WizardBuilder.Wizard()
        Me.WizardPageRootDepartment = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.lstDepartments = New BrightIdeasSoftware.TreeListView()
        Me.colName = New BrightIdeasSoftware.OLVColumn()
        Me.colDepartmentsCount = New BrightIdeasSoftware.OLVColumn()
        Me.colSubscribersCount = New BrightIdeasSoftware.OLVColumn()
        Me.colID = New BrightIdeasSoftware.OLVColumn()
        Me.lblDepartments = New System.Windows.Forms.Label()
        Me.WizardPagePBX = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.chkAutoPBX = New System.Windows.Forms.CheckBox()
        Me.lstPBX = New System.Windows.Forms.ListBox()
        Me.lblEquipmentDescr = New System.Windows.Forms.Label()
        Me.WizardPageSubscriberKey = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.optSingleRow = New System.Windows.Forms.RadioButton()
        Me.optDescription = New System.Windows.Forms.RadioButton()
        Me.optTN = New System.Windows.Forms.RadioButton()
        Me.optNumber = New System.Windows.Forms.RadioButton()
        Me.optFullName = New System.Windows.Forms.RadioButton()
        Me.optLastName = New System.Windows.Forms.RadioButton()
        Me.WizardPageFields = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.WizardPageTable = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.lstTableNames = New System.Windows.Forms.ListBox()
        Me.lblTableDescription = New System.Windows.Forms.Label()
        Me.WizardPageChooseSource = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.cmbFileFormat = New System.Windows.Forms.ListBox()
        Me.cmdBrowseFile = New System.Windows.Forms.Button()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.lblFileFormatDescr = New System.Windows.Forms.Label()
        Me.lblFilenameDesription = New System.Windows.Forms.Label()
        Me.WizardWelcome = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.chkSkipPage = New System.Windows.Forms.CheckBox()
        Me.WizardPageProgress = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.ImportProgress = New QuataRo.Shared.Components.UI.Windows7ProgressBar()
        Me.lblUpdatedCount = New System.Windows.Forms.Label()
        Me.lblAddedCount = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAddedCountDescr = New System.Windows.Forms.Label()
        Me.lblProcessedCount = New System.Windows.Forms.Label()
        Me.lblProcessedCountDescr = New System.Windows.Forms.Label()
        Me.lblStatusDescr = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.WizardFinish = New QuataRo.Shared.Components.WizardBuilder.WizardPage()
        Me.lblFinishDescription = New System.Windows.Forms.Label()
        Me.lnkTryMore = New System.Windows.Forms.LinkLabel()
        Me.wndState = New QuataRo.Shared.Components.UI.PersistWindowState()
        Me.splitMapping.Panel1.SuspendLayout()
        Me.splitMapping.Panel2.SuspendLayout()
        Me.splitMapping.SuspendLayout()
        CType(Me.grdSourceSample, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardMain.SuspendLayout()
        Me.WizardPageRootDepartment.SuspendLayout()
        CType(Me.lstDepartments, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPagePBX.SuspendLayout()
        Me.WizardPageSubscriberKey.SuspendLayout()
        Me.WizardPageFields.SuspendLayout()
        Me.WizardPageTable.SuspendLayout()
        Me.WizardPageChooseSource.SuspendLayout()
        Me.WizardWelcome.SuspendLayout()
        Me.WizardPageProgress.SuspendLayout()
        Me.WizardFinish.SuspendLayout()
        Me.SuspendLayout()
        '
        'splitMapping
        '
        resources.ApplyResources(Me.splitMapping, "splitMapping")
        Me.splitMapping.Name = "splitMapping"
        '
        'splitMapping.Panel1
        '
        Me.splitMapping.Panel1.Controls.Add(Me.lvFields)
        '
        'splitMapping.Panel2
        '
        Me.splitMapping.Panel2.Controls.Add(Me.grdSourceSample)
        '
        'lvFields
        '
        Me.lvFields.BackColor = System.Drawing.SystemColors.Window
        Me.lvFields.Columns.Add(Me.colObnerenColumn)
        Me.lvFields.Columns.Add(Me.colSourceColumn)
        Me.lvFields.DefaultToolTipProvider = Nothing
        resources.ApplyResources(Me.lvFields, "lvFields")
        Me.lvFields.DragDropMarkColor = System.Drawing.Color.Black
        Me.lvFields.FullRowSelect = True
        Me.lvFields.LineColor = System.Drawing.SystemColors.ControlDark
        Me.lvFields.Model = Nothing
        Me.lvFields.Name = "lvFields"
        Me.lvFields.NodeControls.Add(Me.NodeObneren)
        Me.lvFields.NodeControls.Add(Me.NodeSource)
        Me.lvFields.SelectedNode = Nothing
        Me.lvFields.ShowLines = False
        Me.lvFields.ShowPlusMinus = False
        Me.lvFields.UseColumns = True
        '
        'colObnerenColumn
        '
        resources.ApplyResources(Me.colObnerenColumn, "colObnerenColumn")
        Me.colObnerenColumn.MinColumnWidth = 200
        Me.colObnerenColumn.Sortable = True
        Me.colObnerenColumn.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'colSourceColumn
        '
        resources.ApplyResources(Me.colSourceColumn, "colSourceColumn")
        Me.colSourceColumn.MinColumnWidth = 250
        Me.colSourceColumn.Sortable = True
        Me.colSourceColumn.SortOrder = System.Windows.Forms.SortOrder.None
        '
        'NodeObneren
        '
        Me.NodeObneren.DataPropertyName = "SourceField"
        Me.NodeObneren.IncrementalSearchEnabled = True
        Me.NodeObneren.LeftMargin = 3
        Me.NodeObneren.ParentColumn = Me.colObnerenColumn
        Me.NodeObneren.Trimming = System.Drawing.StringTrimming.Character
        '
        'NodeSource
        '
        Me.NodeSource.DataPropertyName = "DestinationField"
        Me.NodeSource.EditEnabled = True
        Me.NodeSource.EditOnClick = True
        Me.NodeSource.IncrementalSearchEnabled = True
        Me.NodeSource.LeftMargin = 3
        Me.NodeSource.ParentColumn = Me.colSourceColumn
        Me.NodeSource.Trimming = System.Drawing.StringTrimming.Character
        '
        'grdSourceSample
        '
        Me.grdSourceSample.AllowUserToAddRows = False
        Me.grdSourceSample.AllowUserToDeleteRows = False
        Me.grdSourceSample.BackgroundColor = System.Drawing.SystemColors.Window
        Me.grdSourceSample.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdSourceSample.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        resources.ApplyResources(Me.grdSourceSample, "grdSourceSample")
        Me.grdSourceSample.Name = "grdSourceSample"
        Me.grdSourceSample.ReadOnly = True
        Me.grdSourceSample.ShowEditingIcon = False
        '
        'WizardMain
        '
        Me.WizardMain.Controls.Add(Me.WizardPageRootDepartment)
        Me.WizardMain.Controls.Add(Me.WizardPagePBX)
        Me.WizardMain.Controls.Add(Me.WizardPageSubscriberKey)
        Me.WizardMain.Controls.Add(Me.WizardPageFields)
        Me.WizardMain.Controls.Add(Me.WizardPageTable)
        Me.WizardMain.Controls.Add(Me.WizardPageChooseSource)
        Me.WizardMain.Controls.Add(Me.WizardWelcome)
        Me.WizardMain.Controls.Add(Me.WizardPageProgress)
        Me.WizardMain.Controls.Add(Me.WizardFinish)
        resources.ApplyResources(Me.WizardMain, "WizardMain")
        Me.WizardMain.HeaderImage = ResourceStrings.GetImage002()
        Me.WizardMain.Name = "WizardMain"
        Me.WizardMain.Pages.AddRange(New QuataRo.Shared.Components.WizardBuilder.WizardPage() {Me.WizardWelcome, Me.WizardPageChooseSource, Me.WizardPageTable, Me.WizardPageFields, Me.WizardPageSubscriberKey, Me.WizardPagePBX, Me.WizardPageRootDepartment, Me.WizardPageProgress, Me.WizardFinish})
        Me.WizardMain.WelcomeImage = ResourceStrings.GetImage006()
        '
        'WizardPageRootDepartment
        '
        Me.WizardPageRootDepartment.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageRootDepartment.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageRootDepartment.Controls.Add(Me.lstDepartments)
        Me.WizardPageRootDepartment.Controls.Add(Me.lblDepartments)
        resources.ApplyResources(Me.WizardPageRootDepartment, "WizardPageRootDepartment")
        Me.WizardPageRootDepartment.Name = "WizardPageRootDepartment"
        Me.WizardPageRootDepartment.NextPage = Nothing
        Me.WizardPageRootDepartment.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageRootDepartment.PreviousPage = Nothing
        Me.WizardPageRootDepartment.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'lstDepartments
        '
        Me.lstDepartments.AllColumns.Add(Me.colName)
        Me.lstDepartments.AllColumns.Add(Me.colDepartmentsCount)
        Me.lstDepartments.AllColumns.Add(Me.colSubscribersCount)
        Me.lstDepartments.AllColumns.Add(Me.colID)
        Me.lstDepartments.AllowColumnReorder = True
        resources.ApplyResources(Me.lstDepartments, "lstDepartments")
        Me.lstDepartments.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colDepartmentsCount, Me.colSubscribersCount, Me.colID})
        Me.lstDepartments.FullRowSelect = True
        Me.lstDepartments.HideSelection = False
        Me.lstDepartments.Name = "lstDepartments"
        Me.lstDepartments.OwnerDraw = True
        Me.lstDepartments.RevealAfterExpand = False
        Me.lstDepartments.ShowCommandMenuOnRightClick = True
        Me.lstDepartments.ShowGroups = False
        Me.lstDepartments.UseCompatibleStateImageBehavior = False
        Me.lstDepartments.UseFiltering = True
        Me.lstDepartments.View = System.Windows.Forms.View.Details
        Me.lstDepartments.VirtualMode = True
        '
        'colName
        '
        Me.colName.AspectName = "Name"
        Me.colName.FillsFreeSpace = True
        Me.colName.IsEditable = False
        Me.colName.MinimumWidth = 100
        resources.ApplyResources(Me.colName, "colName")
        '
        'colDepartmentsCount
        '
        Me.colDepartmentsCount.AspectName = "DepartmentsCount"
        Me.colDepartmentsCount.IsEditable = False
        resources.ApplyResources(Me.colDepartmentsCount, "colDepartmentsCount")
        '
        'colSubscribersCount
        '
        Me.colSubscribersCount.AspectName = "SubscribersCount"
        Me.colSubscribersCount.IsEditable = False
        Me.colSubscribersCount.MinimumWidth = 80
        resources.ApplyResources(Me.colSubscribersCount, "colSubscribersCount")
        '
        'colID
        '
        Me.colID.AspectName = "ID"
        Me.colID.IsEditable = False
        resources.ApplyResources(Me.colID, "colID")
        '
        'lblDepartments
        '
        resources.ApplyResources(Me.lblDepartments, "lblDepartments")
        Me.lblDepartments.Name = "lblDepartments"
        '
        'WizardPagePBX
        '
        Me.WizardPagePBX.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPagePBX.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPagePBX.Controls.Add(Me.chkAutoPBX)
        Me.WizardPagePBX.Controls.Add(Me.lstPBX)
        Me.WizardPagePBX.Controls.Add(Me.lblEquipmentDescr)
        resources.ApplyResources(Me.WizardPagePBX, "WizardPagePBX")
        Me.WizardPagePBX.Name = "WizardPagePBX"
        Me.WizardPagePBX.NextPage = Nothing
        Me.WizardPagePBX.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPagePBX.PreviousPage = Nothing
        Me.WizardPagePBX.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'chkAutoPBX
        '
        resources.ApplyResources(Me.chkAutoPBX, "chkAutoPBX")
        Me.chkAutoPBX.Name = "chkAutoPBX"
        Me.chkAutoPBX.UseVisualStyleBackColor = True
        '
        'lstPBX
        '
        resources.ApplyResources(Me.lstPBX, "lstPBX")
        Me.lstPBX.FormattingEnabled = True
        Me.lstPBX.Name = "lstPBX"
        '
        'lblEquipmentDescr
        '
        resources.ApplyResources(Me.lblEquipmentDescr, "lblEquipmentDescr")
        Me.lblEquipmentDescr.Name = "lblEquipmentDescr"
        '
        'WizardPageSubscriberKey
        '
        Me.WizardPageSubscriberKey.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageSubscriberKey.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageSubscriberKey.Controls.Add(Me.optSingleRow)
        Me.WizardPageSubscriberKey.Controls.Add(Me.optDescription)
        Me.WizardPageSubscriberKey.Controls.Add(Me.optTN)
        Me.WizardPageSubscriberKey.Controls.Add(Me.optNumber)
        Me.WizardPageSubscriberKey.Controls.Add(Me.optFullName)
        Me.WizardPageSubscriberKey.Controls.Add(Me.optLastName)
        resources.ApplyResources(Me.WizardPageSubscriberKey, "WizardPageSubscriberKey")
        Me.WizardPageSubscriberKey.Name = "WizardPageSubscriberKey"
        Me.WizardPageSubscriberKey.NextPage = Nothing
        Me.WizardPageSubscriberKey.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageSubscriberKey.PreviousPage = Nothing
        Me.WizardPageSubscriberKey.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'optSingleRow
        '
        resources.ApplyResources(Me.optSingleRow, "optSingleRow")
        Me.optSingleRow.Name = "optSingleRow"
        Me.optSingleRow.UseVisualStyleBackColor = True
        '
        'optDescription
        '
        resources.ApplyResources(Me.optDescription, "optDescription")
        Me.optDescription.Name = "optDescription"
        Me.optDescription.UseVisualStyleBackColor = True
        '
        'optTN
        '
        resources.ApplyResources(Me.optTN, "optTN")
        Me.optTN.Name = "optTN"
        Me.optTN.UseVisualStyleBackColor = True
        '
        'optNumber
        '
        resources.ApplyResources(Me.optNumber, "optNumber")
        Me.optNumber.Name = "optNumber"
        Me.optNumber.UseVisualStyleBackColor = True
        '
        'optFullName
        '
        resources.ApplyResources(Me.optFullName, "optFullName")
        Me.optFullName.Checked = True
        Me.optFullName.Name = "optFullName"
        Me.optFullName.TabStop = True
        Me.optFullName.UseVisualStyleBackColor = True
        '
        'optLastName
        '
        resources.ApplyResources(Me.optLastName, "optLastName")
        Me.optLastName.Name = "optLastName"
        Me.optLastName.UseVisualStyleBackColor = True
        '
        'WizardPageFields
        '
        Me.WizardPageFields.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageFields.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageFields.Controls.Add(Me.splitMapping)
        resources.ApplyResources(Me.WizardPageFields, "WizardPageFields")
        Me.WizardPageFields.Name = "WizardPageFields"
        Me.WizardPageFields.NextPage = Nothing
        Me.WizardPageFields.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageFields.PreviousPage = Nothing
        Me.WizardPageFields.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'WizardPageTable
        '
        Me.WizardPageTable.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageTable.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageTable.Controls.Add(Me.lstTableNames)
        Me.WizardPageTable.Controls.Add(Me.lblTableDescription)
        resources.ApplyResources(Me.WizardPageTable, "WizardPageTable")
        Me.WizardPageTable.Name = "WizardPageTable"
        Me.WizardPageTable.NextPage = Nothing
        Me.WizardPageTable.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageTable.PreviousPage = Nothing
        Me.WizardPageTable.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'lstTableNames
        '
        resources.ApplyResources(Me.lstTableNames, "lstTableNames")
        Me.lstTableNames.FormattingEnabled = True
        Me.lstTableNames.Name = "lstTableNames"
        '
        'lblTableDescription
        '
        resources.ApplyResources(Me.lblTableDescription, "lblTableDescription")
        Me.lblTableDescription.Name = "lblTableDescription"
        '
        'WizardPageChooseSource
        '
        Me.WizardPageChooseSource.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageChooseSource.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageChooseSource.Controls.Add(Me.cmbFileFormat)
        Me.WizardPageChooseSource.Controls.Add(Me.cmdBrowseFile)
        Me.WizardPageChooseSource.Controls.Add(Me.txtFileName)
        Me.WizardPageChooseSource.Controls.Add(Me.lblFileFormatDescr)
        Me.WizardPageChooseSource.Controls.Add(Me.lblFilenameDesription)
        resources.ApplyResources(Me.WizardPageChooseSource, "WizardPageChooseSource")
        Me.WizardPageChooseSource.Name = "WizardPageChooseSource"
        Me.WizardPageChooseSource.NextPage = Nothing
        Me.WizardPageChooseSource.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageChooseSource.PreviousPage = Nothing
        Me.WizardPageChooseSource.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'cmbFileFormat
        '
        resources.ApplyResources(Me.cmbFileFormat, "cmbFileFormat")
        Me.cmbFileFormat.FormattingEnabled = True
        Me.cmbFileFormat.Items.AddRange(New Object() {resources.GetString("cmbFileFormat.Items"), resources.GetString("cmbFileFormat.Items1"), resources.GetString("cmbFileFormat.Items2"), resources.GetString("cmbFileFormat.Items3"), resources.GetString("cmbFileFormat.Items4"), resources.GetString("cmbFileFormat.Items5"), resources.GetString("cmbFileFormat.Items6"), resources.GetString("cmbFileFormat.Items7")})
        Me.cmbFileFormat.Name = "cmbFileFormat"
        '
        'cmdBrowseFile
        '
        resources.ApplyResources(Me.cmdBrowseFile, "cmdBrowseFile")
        Me.cmdBrowseFile.Name = "cmdBrowseFile"
        Me.cmdBrowseFile.UseVisualStyleBackColor = True
        '
        'txtFileName
        '
        resources.ApplyResources(Me.txtFileName, "txtFileName")
        Me.txtFileName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtFileName.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystem
        Me.txtFileName.Name = "txtFileName"
        '
        'lblFileFormatDescr
        '
        resources.ApplyResources(Me.lblFileFormatDescr, "lblFileFormatDescr")
        Me.lblFileFormatDescr.Name = "lblFileFormatDescr"
        '
        'lblFilenameDesription
        '
        resources.ApplyResources(Me.lblFilenameDesription, "lblFilenameDesription")
        Me.lblFilenameDesription.Name = "lblFilenameDesription"
        '
        'WizardWelcome
        '
        resources.ApplyResources(Me.WizardWelcome, "WizardWelcome")
        Me.WizardWelcome.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardWelcome.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardWelcome.Controls.Add(Me.chkSkipPage)
        Me.WizardWelcome.Name = "WizardWelcome"
        Me.WizardWelcome.NextPage = Nothing
        Me.WizardWelcome.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardWelcome.PreviousPage = Nothing
        Me.WizardWelcome.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Welcome
        '
        'chkSkipPage
        '
        resources.ApplyResources(Me.chkSkipPage, "chkSkipPage")
        Me.chkSkipPage.BackColor = System.Drawing.Color.Transparent
        Me.chkSkipPage.Name = "chkSkipPage"
        Me.chkSkipPage.UseVisualStyleBackColor = False
        '
        'WizardPageProgress
        '
        Me.WizardPageProgress.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageProgress.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageProgress.Controls.Add(Me.ImportProgress)
        Me.WizardPageProgress.Controls.Add(Me.lblUpdatedCount)
        Me.WizardPageProgress.Controls.Add(Me.lblAddedCount)
        Me.WizardPageProgress.Controls.Add(Me.Label2)
        Me.WizardPageProgress.Controls.Add(Me.lblAddedCountDescr)
        Me.WizardPageProgress.Controls.Add(Me.lblProcessedCount)
        Me.WizardPageProgress.Controls.Add(Me.lblProcessedCountDescr)
        Me.WizardPageProgress.Controls.Add(Me.lblStatusDescr)
        Me.WizardPageProgress.Controls.Add(Me.lblStatus)
        resources.ApplyResources(Me.WizardPageProgress, "WizardPageProgress")
        Me.WizardPageProgress.Name = "WizardPageProgress"
        Me.WizardPageProgress.NextPage = Nothing
        Me.WizardPageProgress.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardPageProgress.PreviousPage = Nothing
        Me.WizardPageProgress.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Standard
        '
        'ImportProgress
        '
        resources.ApplyResources(Me.ImportProgress, "ImportProgress")
        Me.ImportProgress.ContainerControl = Me
        Me.ImportProgress.Name = "ImportProgress"
        Me.ImportProgress.ShowInTaskbar = True
        Me.ImportProgress.State = QuataRo.Shared.Components.UI.ProgressBarState.Normal
        Me.ImportProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'lblUpdatedCount
        '
        resources.ApplyResources(Me.lblUpdatedCount, "lblUpdatedCount")
        Me.lblUpdatedCount.Name = "lblUpdatedCount"
        '
        'lblAddedCount
        '
        resources.ApplyResources(Me.lblAddedCount, "lblAddedCount")
        Me.lblAddedCount.Name = "lblAddedCount"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'lblAddedCountDescr
        '
        resources.ApplyResources(Me.lblAddedCountDescr, "lblAddedCountDescr")
        Me.lblAddedCountDescr.Name = "lblAddedCountDescr"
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
        'WizardFinish
        '
        Me.WizardFinish.BackVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardFinish.CancelVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardFinish.Controls.Add(Me.lblFinishDescription)
        Me.WizardFinish.Controls.Add(Me.lnkTryMore)
        resources.ApplyResources(Me.WizardFinish, "WizardFinish")
        Me.WizardFinish.Name = "WizardFinish"
        Me.WizardFinish.NextPage = Nothing
        Me.WizardFinish.NextVisible = QuataRo.Shared.Components.WizardBuilder.enumOverrideBoolean.[Default]
        Me.WizardFinish.PreviousPage = Nothing
        Me.WizardFinish.Style = QuataRo.Shared.Components.WizardBuilder.WizardPageStyle.Finish
        '
        'lblFinishDescription
        '
        resources.ApplyResources(Me.lblFinishDescription, "lblFinishDescription")
        Me.lblFinishDescription.AutoEllipsis = True
        Me.lblFinishDescription.BackColor = System.Drawing.Color.Transparent
        Me.lblFinishDescription.Name = "lblFinishDescription"
        '
        'lnkTryMore
        '
        resources.ApplyResources(Me.lnkTryMore, "lnkTryMore")
        Me.lnkTryMore.BackColor = System.Drawing.Color.Transparent
        Me.lnkTryMore.Name = "lnkTryMore"
        Me.lnkTryMore.TabStop = True
        '
        'wndState
        '
        Me.wndState.AllowSaveMinimized = False
        Me.wndState.Parent = Me
        Me.wndState.RegistryPath = StringResolver.DecodeString(1237665684)
        '
        'frmSubscribersImport
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.WizardMain)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSubscribersImport"
        Me.splitMapping.Panel1.ResumeLayout(False)
        Me.splitMapping.Panel2.ResumeLayout(False)
        Me.splitMapping.ResumeLayout(False)
        CType(Me.grdSourceSample, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardMain.ResumeLayout(False)
        Me.WizardMain.PerformLayout()
        Me.WizardPageRootDepartment.ResumeLayout(False)
        Me.WizardPageRootDepartment.PerformLayout()
        CType(Me.lstDepartments, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPagePBX.ResumeLayout(False)
        Me.WizardPagePBX.PerformLayout()
        Me.WizardPageSubscriberKey.ResumeLayout(False)
        Me.WizardPageSubscriberKey.PerformLayout()
        Me.WizardPageFields.ResumeLayout(False)
        Me.WizardPageTable.ResumeLayout(False)
        Me.WizardPageTable.PerformLayout()
        Me.WizardPageChooseSource.ResumeLayout(False)
        Me.WizardPageChooseSource.PerformLayout()
        Me.WizardWelcome.ResumeLayout(False)
        Me.WizardWelcome.PerformLayout()
        Me.WizardPageProgress.ResumeLayout(False)
        Me.WizardPageProgress.PerformLayout()
        Me.WizardFinish.ResumeLayout(False)
        Me.WizardFinish.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WizardMain As QuataRo.Shared.Components.WizardBuilder.Wizard
    Friend WithEvents WizardWelcome As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents chkSkipPage As System.Windows.Forms.CheckBox
    Friend WithEvents WizardPageChooseSource As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents WizardPageTable As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents lblTableDescription As System.Windows.Forms.Label
    Friend WithEvents lstTableNames As System.Windows.Forms.ListBox
    Friend WithEvents cmdBrowseFile As System.Windows.Forms.Button
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents WizardPageFields As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents lvFields As QuataRo.Controls.Tree.TreeViewAdv
    Friend WithEvents colObnerenColumn As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents colSourceColumn As QuataRo.Controls.Tree.TreeColumn
    Friend WithEvents NodeObneren As QuataRo.Controls.Tree.NodeControls.NodeTextBox
    Friend WithEvents NodeSource As QuataRo.Controls.Tree.NodeControls.NodeComboBox
    Friend WithEvents WizardFinish As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents WizardPageProgress As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents WizardPageSubscriberKey As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents optSingleRow As System.Windows.Forms.RadioButton
    Friend WithEvents optDescription As System.Windows.Forms.RadioButton
    Friend WithEvents optTN As System.Windows.Forms.RadioButton
    Friend WithEvents optNumber As System.Windows.Forms.RadioButton
    Friend WithEvents optFullName As System.Windows.Forms.RadioButton
    Friend WithEvents optLastName As System.Windows.Forms.RadioButton
    Friend WithEvents cmbFileFormat As System.Windows.Forms.ListBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lnkTryMore As System.Windows.Forms.LinkLabel
    Friend WithEvents lblFilenameDesription As System.Windows.Forms.Label
    Friend WithEvents lblFileFormatDescr As System.Windows.Forms.Label
    Friend WithEvents lblFinishDescription As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAddedCountDescr As System.Windows.Forms.Label
    Friend WithEvents lblProcessedCount As System.Windows.Forms.Label
    Friend WithEvents lblProcessedCountDescr As System.Windows.Forms.Label
    Friend WithEvents lblStatusDescr As System.Windows.Forms.Label
    Friend WithEvents lblUpdatedCount As System.Windows.Forms.Label
    Friend WithEvents lblAddedCount As System.Windows.Forms.Label
    Friend WithEvents WizardPagePBX As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents chkAutoPBX As System.Windows.Forms.CheckBox
    Friend WithEvents lstPBX As System.Windows.Forms.ListBox
    Friend WithEvents lblEquipmentDescr As System.Windows.Forms.Label
    Friend WithEvents splitMapping As System.Windows.Forms.SplitContainer
    Friend WithEvents grdSourceSample As System.Windows.Forms.DataGridView
    Friend WithEvents wndState As QuataRo.Shared.Components.UI.PersistWindowState
    Friend WithEvents ImportProgress As QuataRo.Shared.Components.UI.Windows7ProgressBar
    Friend WithEvents WizardPageRootDepartment As QuataRo.Shared.Components.WizardBuilder.WizardPage
    Friend WithEvents lblDepartments As System.Windows.Forms.Label
    Friend WithEvents lstDepartments As BrightIdeasSoftware.TreeListView
    Friend WithEvents colName As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colSubscribersCount As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colID As BrightIdeasSoftware.OLVColumn
    Friend WithEvents colDepartmentsCount As BrightIdeasSoftware.OLVColumn
End Class
