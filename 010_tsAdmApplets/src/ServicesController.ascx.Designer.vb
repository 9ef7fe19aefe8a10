<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ServicesController
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ServicesController))
        Me.lblProfileDescr = New System.Windows.Forms.Label()
        Me.lblStatusDescr = New System.Windows.Forms.Label()
        Me.lblUserAccount = New System.Windows.Forms.Label()
        Me.lblPassword = New System.Windows.Forms.Label()
        Me.lnkInstall = New System.Windows.Forms.LinkLabel()
        Me.lnkStart = New System.Windows.Forms.LinkLabel()
        Me.lnkShowLog = New System.Windows.Forms.LinkLabel()
        Me.lnkConfigure = New System.Windows.Forms.LinkLabel()
        Me.lblProfileName = New System.Windows.Forms.Label()
        Me.lblState = New System.Windows.Forms.Label()
        Me.txtUserAccount = New System.Windows.Forms.TextBox()
        Me.txtUserPassword = New System.Windows.Forms.TextBox()
        Me.tmrRefreshStatus = New System.Windows.Forms.Timer(Me.components)
        Me.chkSystemAccount = New System.Windows.Forms.CheckBox()
        Me.pnlCredentials = New System.Windows.Forms.Panel()
        Me.btnBrowse = New System.Windows.Forms.Button()
        Me.lblsvcTip = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.FrameBar1 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.framExecutionControl = New QuataRo.Shared.Components.UI.FrameBar()
        Me.picShieldInstall = New System.Windows.Forms.PictureBox()
        Me.lnkRestartProcess = New System.Windows.Forms.LinkLabel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlCredentials.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picShieldInstall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProfileDescr
        '
        resources.ApplyResources(Me.lblProfileDescr, "lblProfileDescr")
        Me.lblProfileDescr.Name = "lblProfileDescr"
        '
        'lblStatusDescr
        '
        resources.ApplyResources(Me.lblStatusDescr, "lblStatusDescr")
        Me.lblStatusDescr.Name = "lblStatusDescr"
        '
        'lblUserAccount
        '
        resources.ApplyResources(Me.lblUserAccount, "lblUserAccount")
        Me.lblUserAccount.Name = "lblUserAccount"
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'lnkInstall
        '
        resources.ApplyResources(Me.lnkInstall, "lnkInstall")
        Me.lnkInstall.Name = "lnkInstall"
        Me.lnkInstall.TabStop = True
        '
        'lnkStart
        '
        resources.ApplyResources(Me.lnkStart, "lnkStart")
        Me.lnkStart.Name = "lnkStart"
        Me.lnkStart.TabStop = True
        '
        'lnkShowLog
        '
        resources.ApplyResources(Me.lnkShowLog, "lnkShowLog")
        Me.lnkShowLog.Name = "lnkShowLog"
        Me.lnkShowLog.TabStop = True
        '
        'lnkConfigure
        '
        resources.ApplyResources(Me.lnkConfigure, "lnkConfigure")
        Me.lnkConfigure.Name = "lnkConfigure"
        Me.lnkConfigure.TabStop = True
        '
        'lblProfileName
        '
        resources.ApplyResources(Me.lblProfileName, "lblProfileName")
        Me.lblProfileName.Name = "lblProfileName"
        '
        'lblState
        '
        resources.ApplyResources(Me.lblState, "lblState")
        Me.lblState.Name = "lblState"
        '
        'txtUserAccount
        '
        resources.ApplyResources(Me.txtUserAccount, "txtUserAccount")
        Me.txtUserAccount.Name = "txtUserAccount"
        '
        'txtUserPassword
        '
        resources.ApplyResources(Me.txtUserPassword, "txtUserPassword")
        Me.txtUserPassword.Name = "txtUserPassword"
        Me.txtUserPassword.UseSystemPasswordChar = True
        '
        'tmrRefreshStatus
        '
        Me.tmrRefreshStatus.Interval = 500
        '
        'chkSystemAccount
        '
        resources.ApplyResources(Me.chkSystemAccount, "chkSystemAccount")
        Me.chkSystemAccount.Checked = True
        Me.chkSystemAccount.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSystemAccount.Name = "chkSystemAccount"
        Me.chkSystemAccount.UseVisualStyleBackColor = True
        '
        'pnlCredentials
        '
        Me.pnlCredentials.Controls.Add(Me.btnBrowse)
        Me.pnlCredentials.Controls.Add(Me.txtUserAccount)
        Me.pnlCredentials.Controls.Add(Me.lblUserAccount)
        Me.pnlCredentials.Controls.Add(Me.txtUserPassword)
        Me.pnlCredentials.Controls.Add(Me.lblPassword)
        resources.ApplyResources(Me.pnlCredentials, "pnlCredentials")
        Me.pnlCredentials.Name = "pnlCredentials"
        '
        'btnBrowse
        '
        resources.ApplyResources(Me.btnBrowse, "btnBrowse")
        Me.btnBrowse.Name = "btnBrowse"
        Me.btnBrowse.UseVisualStyleBackColor = True
        '
        'lblsvcTip
        '
        resources.ApplyResources(Me.lblsvcTip, "lblsvcTip")
        Me.lblsvcTip.Name = "lblsvcTip"
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'FrameBar1
        '
        resources.ApplyResources(Me.FrameBar1, "FrameBar1")
        Me.FrameBar1.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar1.Name = "FrameBar1"
        Me.FrameBar1.TabStop = False
        '
        'framExecutionControl
        '
        resources.ApplyResources(Me.framExecutionControl, "framExecutionControl")
        Me.framExecutionControl.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framExecutionControl.Name = "framExecutionControl"
        Me.framExecutionControl.TabStop = False
        '
        'picShieldInstall
        '
        resources.ApplyResources(Me.picShieldInstall, "picShieldInstall")
        Me.picShieldInstall.Name = "picShieldInstall"
        Me.picShieldInstall.TabStop = False
        '
        'lnkRestartProcess
        '
        resources.ApplyResources(Me.lnkRestartProcess, "lnkRestartProcess")
        Me.lnkRestartProcess.Name = "lnkRestartProcess"
        Me.lnkRestartProcess.TabStop = True
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.lnkInstall)
        Me.Panel1.Controls.Add(Me.lnkStart)
        Me.Panel1.Name = "Panel1"
        '
        'ServicesController
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lnkRestartProcess)
        Me.Controls.Add(Me.picShieldInstall)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.FrameBar1)
        Me.Controls.Add(Me.framExecutionControl)
        Me.Controls.Add(Me.lblsvcTip)
        Me.Controls.Add(Me.pnlCredentials)
        Me.Controls.Add(Me.chkSystemAccount)
        Me.Controls.Add(Me.lblState)
        Me.Controls.Add(Me.lblProfileName)
        Me.Controls.Add(Me.lnkConfigure)
        Me.Controls.Add(Me.lnkShowLog)
        Me.Controls.Add(Me.lblStatusDescr)
        Me.Controls.Add(Me.lblProfileDescr)
        Me.Name = "ServicesController"
        Me.pnlCredentials.ResumeLayout(False)
        Me.pnlCredentials.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picShieldInstall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProfileDescr As System.Windows.Forms.Label
    Friend WithEvents lblStatusDescr As System.Windows.Forms.Label
    Friend WithEvents lblUserAccount As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lnkInstall As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkStart As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkShowLog As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkConfigure As System.Windows.Forms.LinkLabel
    Friend WithEvents lblProfileName As System.Windows.Forms.Label
    Friend WithEvents lblState As System.Windows.Forms.Label
    Friend WithEvents txtUserAccount As System.Windows.Forms.TextBox
    Friend WithEvents txtUserPassword As System.Windows.Forms.TextBox
    Friend WithEvents tmrRefreshStatus As System.Windows.Forms.Timer
    Friend WithEvents chkSystemAccount As System.Windows.Forms.CheckBox
    Friend WithEvents lblsvcTip As System.Windows.Forms.Label
    Friend WithEvents framExecutionControl As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents FrameBar1 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents pnlCredentials As System.Windows.Forms.Panel
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents picShieldInstall As System.Windows.Forms.PictureBox
    Friend WithEvents lnkRestartProcess As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
