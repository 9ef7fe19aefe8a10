<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CallExportEdit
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CallExportEdit))
        Me.FrameBar3 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.picInfo2 = New System.Windows.Forms.PictureBox()
        Me.lblSvcTip = New System.Windows.Forms.LinkLabel()
        Me.chkAutoOpenConnection = New System.Windows.Forms.CheckBox()
        Me.lnkConfigureSQL = New System.Windows.Forms.LinkLabel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtDatabaseName = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtUserName = New System.Windows.Forms.TextBox()
        Me.tmrRefreshService = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSQLServerName = New System.Windows.Forms.TextBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.FrameBar2 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.picInfo = New System.Windows.Forms.PictureBox()
        Me.lblSQLTip = New System.Windows.Forms.Label()
        Me.FrameBar1 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.lblDatabaseInfo = New System.Windows.Forms.Label()
        Me.lstConnectionType = New System.Windows.Forms.ListBox()
        Me.lblDataSourceType = New System.Windows.Forms.Label()
        Me.lnkConfigureSource = New System.Windows.Forms.LinkLabel()
        Me.lblExportScript = New System.Windows.Forms.Label()
        Me.cmbScript = New System.Windows.Forms.ComboBox()
        CType(Me.picInfo2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrameBar3
        '
        resources.ApplyResources(Me.FrameBar3, "FrameBar3")
        Me.FrameBar3.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar3.Name = "FrameBar3"
        Me.FrameBar3.TabStop = False
        '
        'picInfo2
        '
        resources.ApplyResources(Me.picInfo2, "picInfo2")
        Me.picInfo2.Name = "picInfo2"
        Me.picInfo2.TabStop = False
        '
        'lblSvcTip
        '
        resources.ApplyResources(Me.lblSvcTip, "lblSvcTip")
        Me.lblSvcTip.Name = "lblSvcTip"
        Me.lblSvcTip.TabStop = True
        '
        'chkAutoOpenConnection
        '
        resources.ApplyResources(Me.chkAutoOpenConnection, "chkAutoOpenConnection")
        Me.chkAutoOpenConnection.Name = "chkAutoOpenConnection"
        Me.chkAutoOpenConnection.UseVisualStyleBackColor = True
        '
        'lnkConfigureSQL
        '
        resources.ApplyResources(Me.lnkConfigureSQL, "lnkConfigureSQL")
        Me.lnkConfigureSQL.Name = "lnkConfigureSQL"
        Me.lnkConfigureSQL.TabStop = True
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
        'tmrRefreshService
        '
        Me.tmrRefreshService.Interval = 5000
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtSQLServerName
        '
        resources.ApplyResources(Me.txtSQLServerName, "txtSQLServerName")
        Me.txtSQLServerName.Name = "txtSQLServerName"
        Me.txtSQLServerName.ReadOnly = True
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
        'FrameBar2
        '
        resources.ApplyResources(Me.FrameBar2, "FrameBar2")
        Me.FrameBar2.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar2.Name = "FrameBar2"
        Me.FrameBar2.TabStop = False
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
        'FrameBar1
        '
        resources.ApplyResources(Me.FrameBar1, "FrameBar1")
        Me.FrameBar1.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar1.Name = "FrameBar1"
        Me.FrameBar1.TabStop = False
        '
        'lblDatabaseInfo
        '
        resources.ApplyResources(Me.lblDatabaseInfo, "lblDatabaseInfo")
        Me.lblDatabaseInfo.Name = "lblDatabaseInfo"
        '
        'lstConnectionType
        '
        resources.ApplyResources(Me.lstConnectionType, "lstConnectionType")
        Me.lstConnectionType.FormattingEnabled = True
        Me.lstConnectionType.Items.AddRange(New Object() {resources.GetString("lstConnectionType.Items"), resources.GetString("lstConnectionType.Items1")})
        Me.lstConnectionType.Name = "lstConnectionType"
        '
        'lblDataSourceType
        '
        resources.ApplyResources(Me.lblDataSourceType, "lblDataSourceType")
        Me.lblDataSourceType.Name = "lblDataSourceType"
        '
        'lnkConfigureSource
        '
        resources.ApplyResources(Me.lnkConfigureSource, "lnkConfigureSource")
        Me.lnkConfigureSource.Name = "lnkConfigureSource"
        Me.lnkConfigureSource.TabStop = True
        '
        'lblExportScript
        '
        resources.ApplyResources(Me.lblExportScript, "lblExportScript")
        Me.lblExportScript.Name = "lblExportScript"
        '
        'cmbScript
        '
        resources.ApplyResources(Me.cmbScript, "cmbScript")
        Me.cmbScript.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbScript.FormattingEnabled = True
        Me.cmbScript.Name = "cmbScript"
        '
        'CallExportEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmbScript)
        Me.Controls.Add(Me.lblExportScript)
        Me.Controls.Add(Me.lnkConfigureSource)
        Me.Controls.Add(Me.lstConnectionType)
        Me.Controls.Add(Me.FrameBar3)
        Me.Controls.Add(Me.picInfo2)
        Me.Controls.Add(Me.lblSvcTip)
        Me.Controls.Add(Me.chkAutoOpenConnection)
        Me.Controls.Add(Me.lnkConfigureSQL)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtDatabaseName)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtUserName)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtSQLServerName)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.FrameBar2)
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.lblSQLTip)
        Me.Controls.Add(Me.FrameBar1)
        Me.Controls.Add(Me.lblDataSourceType)
        Me.Controls.Add(Me.lblDatabaseInfo)
        Me.Name = "CallExportEdit"
        CType(Me.picInfo2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FrameBar3 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents picInfo2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblSvcTip As System.Windows.Forms.LinkLabel
    Friend WithEvents chkAutoOpenConnection As System.Windows.Forms.CheckBox
    Friend WithEvents lnkConfigureSQL As System.Windows.Forms.LinkLabel
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtDatabaseName As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUserName As System.Windows.Forms.TextBox
    Friend WithEvents tmrRefreshService As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSQLServerName As System.Windows.Forms.TextBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents FrameBar2 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents lblSQLTip As System.Windows.Forms.Label
    Friend WithEvents FrameBar1 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents lblDatabaseInfo As System.Windows.Forms.Label
    Friend WithEvents lstConnectionType As System.Windows.Forms.ListBox
    Friend WithEvents lblDataSourceType As System.Windows.Forms.Label
    Friend WithEvents lnkConfigureSource As System.Windows.Forms.LinkLabel
    Friend WithEvents lblExportScript As System.Windows.Forms.Label
    Friend WithEvents cmbScript As System.Windows.Forms.ComboBox

End Class
