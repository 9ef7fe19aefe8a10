<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class IPCollectorEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(IPCollectorEdit))
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.chkNetworkLevelAggregation = New System.Windows.Forms.CheckBox()
        Me.picInfo = New System.Windows.Forms.PictureBox()
        Me.lblSQLTip = New System.Windows.Forms.Label()
        Me.lblLogPath = New System.Windows.Forms.Label()
        Me.txtSQLServerName = New System.Windows.Forms.TextBox()
        Me.txtLogsFolder = New System.Windows.Forms.TextBox()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.lblMaxLogSize = New System.Windows.Forms.Label()
        Me.txtMaxLogSize = New System.Windows.Forms.TextBox()
        Me.lblLogSize2 = New System.Windows.Forms.Label()
        Me.lblDatabaseInfo = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDatabaseName = New System.Windows.Forms.TextBox()
        Me.lnkConfigureSQL = New System.Windows.Forms.LinkLabel()
        Me.lblDbSaveInterval = New System.Windows.Forms.Label()
        Me.txtDatabaseSaveInterval = New System.Windows.Forms.TextBox()
        Me.lblSaveInterval2 = New System.Windows.Forms.Label()
        Me.chkOnlineBilling = New System.Windows.Forms.CheckBox()
        Me.FrameBar2 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.FrameBar1 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.lblSvcTip = New System.Windows.Forms.LinkLabel()
        Me.picInfo2 = New System.Windows.Forms.PictureBox()
        Me.FrameBar3 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.tmrRefreshService = New System.Windows.Forms.Timer(Me.components)
        Me.cmbLogLevel = New System.Windows.Forms.ComboBox()
        Me.lblLogLevel = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.lblPortsDescription = New System.Windows.Forms.Label()
        Me.lblNewFileInterval = New System.Windows.Forms.Label()
        Me.cmbNewLogPeriod = New System.Windows.Forms.ComboBox()
        Me.cmbCompressionMode = New System.Windows.Forms.ComboBox()
        Me.lblCompressionMode = New System.Windows.Forms.Label()
        Me.chkRespectTimeZone = New System.Windows.Forms.CheckBox()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInfo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtPort
        '
        resources.ApplyResources(Me.txtPort, "txtPort")
        Me.txtPort.Name = "txtPort"
        '
        'lblPort
        '
        resources.ApplyResources(Me.lblPort, "lblPort")
        Me.lblPort.Name = "lblPort"
        '
        'chkNetworkLevelAggregation
        '
        resources.ApplyResources(Me.chkNetworkLevelAggregation, "chkNetworkLevelAggregation")
        Me.chkNetworkLevelAggregation.Checked = True
        Me.chkNetworkLevelAggregation.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNetworkLevelAggregation.Name = "chkNetworkLevelAggregation"
        Me.chkNetworkLevelAggregation.UseVisualStyleBackColor = True
        '
        'picInfo
        '
        resources.ApplyResources(Me.picInfo, "picInfo")
        Me.picInfo.Name = "picInfo"
        Me.picInfo.TabStop = False
        '
        'lblSQLTip
        '
        resources.ApplyResources(Me.lblSQLTip, "lblSQLTip")
        Me.lblSQLTip.Name = "lblSQLTip"
        '
        'lblLogPath
        '
        resources.ApplyResources(Me.lblLogPath, "lblLogPath")
        Me.lblLogPath.Name = "lblLogPath"
        '
        'txtSQLServerName
        '
        resources.ApplyResources(Me.txtSQLServerName, "txtSQLServerName")
        Me.txtSQLServerName.Name = "txtSQLServerName"
        Me.txtSQLServerName.ReadOnly = True
        '
        'txtLogsFolder
        '
        resources.ApplyResources(Me.txtLogsFolder, "txtLogsFolder")
        Me.txtLogsFolder.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.txtLogsFolder.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.FileSystemDirectories
        Me.txtLogsFolder.Name = "txtLogsFolder"
        '
        'cmdBrowse
        '
        resources.ApplyResources(Me.cmdBrowse, "cmdBrowse")
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'lblMaxLogSize
        '
        resources.ApplyResources(Me.lblMaxLogSize, "lblMaxLogSize")
        Me.lblMaxLogSize.Name = "lblMaxLogSize"
        '
        'txtMaxLogSize
        '
        resources.ApplyResources(Me.txtMaxLogSize, "txtMaxLogSize")
        Me.txtMaxLogSize.Name = "txtMaxLogSize"
        '
        'lblLogSize2
        '
        resources.ApplyResources(Me.lblLogSize2, "lblLogSize2")
        Me.lblLogSize2.Name = "lblLogSize2"
        '
        'lblDatabaseInfo
        '
        resources.ApplyResources(Me.lblDatabaseInfo, "lblDatabaseInfo")
        Me.lblDatabaseInfo.Name = "lblDatabaseInfo"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtUserName
        '
        resources.ApplyResources(Me.txtUserName, "txtUserName")
        Me.txtUserName.Name = "txtUserName"
        Me.txtUserName.ReadOnly = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'txtDatabaseName
        '
        resources.ApplyResources(Me.txtDatabaseName, "txtDatabaseName")
        Me.txtDatabaseName.Name = "txtDatabaseName"
        Me.txtDatabaseName.ReadOnly = True
        '
        'lnkConfigureSQL
        '
        resources.ApplyResources(Me.lnkConfigureSQL, "lnkConfigureSQL")
        Me.lnkConfigureSQL.Name = "lnkConfigureSQL"
        Me.lnkConfigureSQL.TabStop = True
        '
        'lblDbSaveInterval
        '
        resources.ApplyResources(Me.lblDbSaveInterval, "lblDbSaveInterval")
        Me.lblDbSaveInterval.Name = "lblDbSaveInterval"
        '
        'txtDatabaseSaveInterval
        '
        resources.ApplyResources(Me.txtDatabaseSaveInterval, "txtDatabaseSaveInterval")
        Me.txtDatabaseSaveInterval.Name = "txtDatabaseSaveInterval"
        '
        'lblSaveInterval2
        '
        resources.ApplyResources(Me.lblSaveInterval2, "lblSaveInterval2")
        Me.lblSaveInterval2.Name = "lblSaveInterval2"
        '
        'chkOnlineBilling
        '
        resources.ApplyResources(Me.chkOnlineBilling, "chkOnlineBilling")
        Me.chkOnlineBilling.Name = "chkOnlineBilling"
        Me.chkOnlineBilling.UseVisualStyleBackColor = True
        '
        'FrameBar2
        '
        resources.ApplyResources(Me.FrameBar2, "FrameBar2")
        Me.FrameBar2.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar2.Name = "FrameBar2"
        Me.FrameBar2.TabStop = False
        '
        'FrameBar1
        '
        resources.ApplyResources(Me.FrameBar1, "FrameBar1")
        Me.FrameBar1.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar1.Name = "FrameBar1"
        Me.FrameBar1.TabStop = False
        '
        'lblSvcTip
        '
        resources.ApplyResources(Me.lblSvcTip, "lblSvcTip")
        Me.lblSvcTip.Name = "lblSvcTip"
        Me.lblSvcTip.TabStop = True
        '
        'picInfo2
        '
        resources.ApplyResources(Me.picInfo2, "picInfo2")
        Me.picInfo2.Name = "picInfo2"
        Me.picInfo2.TabStop = False
        '
        'FrameBar3
        '
        resources.ApplyResources(Me.FrameBar3, "FrameBar3")
        Me.FrameBar3.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar3.Name = "FrameBar3"
        Me.FrameBar3.TabStop = False
        '
        'tmrRefreshService
        '
        Me.tmrRefreshService.Interval = 5000
        '
        'cmbLogLevel
        '
        resources.ApplyResources(Me.cmbLogLevel, "cmbLogLevel")
        Me.cmbLogLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLogLevel.FormattingEnabled = True
        Me.cmbLogLevel.Name = "cmbLogLevel"
        '
        'lblLogLevel
        '
        resources.ApplyResources(Me.lblLogLevel, "lblLogLevel")
        Me.lblLogLevel.Name = "lblLogLevel"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Image = ImageResources.GetBitmap11()
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'lblPortsDescription
        '
        resources.ApplyResources(Me.lblPortsDescription, "lblPortsDescription")
        Me.lblPortsDescription.Name = "lblPortsDescription"
        '
        'lblNewFileInterval
        '
        resources.ApplyResources(Me.lblNewFileInterval, "lblNewFileInterval")
        Me.lblNewFileInterval.Name = "lblNewFileInterval"
        '
        'cmbNewLogPeriod
        '
        resources.ApplyResources(Me.cmbNewLogPeriod, "cmbNewLogPeriod")
        Me.cmbNewLogPeriod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNewLogPeriod.FormattingEnabled = True
        Me.cmbNewLogPeriod.Name = "cmbNewLogPeriod"
        '
        'cmbCompressionMode
        '
        resources.ApplyResources(Me.cmbCompressionMode, "cmbCompressionMode")
        Me.cmbCompressionMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCompressionMode.FormattingEnabled = True
        Me.cmbCompressionMode.Name = "cmbCompressionMode"
        '
        'lblCompressionMode
        '
        resources.ApplyResources(Me.lblCompressionMode, "lblCompressionMode")
        Me.lblCompressionMode.Name = "lblCompressionMode"
        '
        'chkRespectTimeZone
        '
        resources.ApplyResources(Me.chkRespectTimeZone, "chkRespectTimeZone")
        Me.chkRespectTimeZone.Checked = True
        Me.chkRespectTimeZone.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkRespectTimeZone.Name = "chkRespectTimeZone"
        Me.chkRespectTimeZone.UseVisualStyleBackColor = True
        '
        'IPCollectorEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.chkRespectTimeZone)
        Me.Controls.Add(Me.cmbCompressionMode)
        Me.Controls.Add(Me.lblCompressionMode)
        Me.Controls.Add(Me.cmbNewLogPeriod)
        Me.Controls.Add(Me.lblNewFileInterval)
        Me.Controls.Add(Me.lblPortsDescription)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.lblLogLevel)
        Me.Controls.Add(Me.cmbLogLevel)
        Me.Controls.Add(Me.FrameBar3)
        Me.Controls.Add(Me.picInfo2)
        Me.Controls.Add(Me.lblSvcTip)
        Me.Controls.Add(Me.chkOnlineBilling)
        Me.Controls.Add(Me.lblSaveInterval2)
        Me.Controls.Add(Me.lblDbSaveInterval)
        Me.Controls.Add(Me.txtDatabaseSaveInterval)
        Me.Controls.Add(Me.lnkConfigureSQL)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDatabaseName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblLogSize2)
        Me.Controls.Add(Me.txtMaxLogSize)
        Me.Controls.Add(Me.lblMaxLogSize)
        Me.Controls.Add(Me.cmdBrowse)
        Me.Controls.Add(Me.txtLogsFolder)
        Me.Controls.Add(Me.txtSQLServerName)
        Me.Controls.Add(Me.lblLogPath)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.chkNetworkLevelAggregation)
        Me.Controls.Add(Me.FrameBar2)
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.lblSQLTip)
        Me.Controls.Add(Me.FrameBar1)
        Me.Controls.Add(Me.lblDatabaseInfo)
        Me.Name = "IPCollectorEdit"
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInfo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents chkNetworkLevelAggregation As System.Windows.Forms.CheckBox
    Friend WithEvents FrameBar2 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents lblSQLTip As System.Windows.Forms.Label
    Friend WithEvents FrameBar1 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents lblLogPath As System.Windows.Forms.Label
    Friend WithEvents txtSQLServerName As System.Windows.Forms.TextBox
    Friend WithEvents txtLogsFolder As System.Windows.Forms.TextBox
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents lblMaxLogSize As System.Windows.Forms.Label
    Friend WithEvents txtMaxLogSize As System.Windows.Forms.TextBox
    Friend WithEvents lblLogSize2 As System.Windows.Forms.Label
    Friend WithEvents lblDatabaseInfo As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents lnkConfigureSQL As System.Windows.Forms.LinkLabel
    Friend WithEvents lblDbSaveInterval As System.Windows.Forms.Label
    Friend WithEvents txtDatabaseSaveInterval As System.Windows.Forms.TextBox
    Friend WithEvents lblSaveInterval2 As System.Windows.Forms.Label
    Friend WithEvents chkOnlineBilling As System.Windows.Forms.CheckBox
    Friend WithEvents lblSvcTip As System.Windows.Forms.LinkLabel
    Friend WithEvents picInfo2 As System.Windows.Forms.PictureBox
    Friend WithEvents FrameBar3 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents tmrRefreshService As System.Windows.Forms.Timer
    Friend WithEvents cmbLogLevel As System.Windows.Forms.ComboBox
    Friend WithEvents lblLogLevel As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents lblPortsDescription As System.Windows.Forms.Label
    Friend WithEvents lblNewFileInterval As System.Windows.Forms.Label
    Friend WithEvents cmbNewLogPeriod As System.Windows.Forms.ComboBox
    Friend WithEvents cmbCompressionMode As System.Windows.Forms.ComboBox
    Friend WithEvents lblCompressionMode As System.Windows.Forms.Label
    Friend WithEvents chkRespectTimeZone As System.Windows.Forms.CheckBox


End Class
