Imports QuataRo.Shared.Components.UI
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NotificationsEdit
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not (components Is Nothing) Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NotificationsEdit))
        Me.txtServerName = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picInfo = New System.Windows.Forms.PictureBox()
        Me.lblsvcTip = New System.Windows.Forms.Label()
        Me.chkAuthentication = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtLogin = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPassword = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtFromAddress = New System.Windows.Forms.TextBox()
        Me.txtFromName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSubject = New System.Windows.Forms.TextBox()
        Me.lblSubject = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtMessage = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmdTest = New System.Windows.Forms.Button()
        Me.lblPort = New System.Windows.Forms.Label()
        Me.picMessageHelp = New System.Windows.Forms.PictureBox()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.chkSSL = New System.Windows.Forms.CheckBox()
        Me.pnlAuthentication = New System.Windows.Forms.Panel()
        Me.FrameBar4 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.FrameBar3 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.FrameBar2 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.FrameBar1 = New QuataRo.Shared.Components.UI.FrameBar()
        Me.Tooltip = New System.Windows.Forms.ToolTip(Me.components)
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picMessageHelp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAuthentication.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtServerName
        '
        resources.ApplyResources(Me.txtServerName, "txtServerName")
        Me.txtServerName.Name = "txtServerName"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'picInfo
        '
        resources.ApplyResources(Me.picInfo, "picInfo")
        Me.picInfo.Name = "picInfo"
        Me.picInfo.TabStop = False
        '
        'lblsvcTip
        '
        resources.ApplyResources(Me.lblsvcTip, "lblsvcTip")
        Me.lblsvcTip.Name = "lblsvcTip"
        '
        'chkAuthentication
        '
        resources.ApplyResources(Me.chkAuthentication, "chkAuthentication")
        Me.chkAuthentication.Checked = True
        Me.chkAuthentication.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAuthentication.Name = "chkAuthentication"
        Me.chkAuthentication.UseVisualStyleBackColor = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'txtLogin
        '
        resources.ApplyResources(Me.txtLogin, "txtLogin")
        Me.txtLogin.Name = "txtLogin"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtPassword
        '
        resources.ApplyResources(Me.txtPassword, "txtPassword")
        Me.txtPassword.Name = "txtPassword"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'txtFromAddress
        '
        resources.ApplyResources(Me.txtFromAddress, "txtFromAddress")
        Me.txtFromAddress.Name = "txtFromAddress"
        '
        'txtFromName
        '
        resources.ApplyResources(Me.txtFromName, "txtFromName")
        Me.txtFromName.Name = "txtFromName"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'txtSubject
        '
        resources.ApplyResources(Me.txtSubject, "txtSubject")
        Me.txtSubject.Name = "txtSubject"
        '
        'lblSubject
        '
        resources.ApplyResources(Me.lblSubject, "lblSubject")
        Me.lblSubject.Name = "lblSubject"
        '
        'txtTo
        '
        resources.ApplyResources(Me.txtTo, "txtTo")
        Me.txtTo.Name = "txtTo"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'txtMessage
        '
        resources.ApplyResources(Me.txtMessage, "txtMessage")
        Me.txtMessage.Name = "txtMessage"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'cmdTest
        '
        resources.ApplyResources(Me.cmdTest, "cmdTest")
        Me.cmdTest.Name = "cmdTest"
        Me.cmdTest.UseVisualStyleBackColor = True
        '
        'lblPort
        '
        resources.ApplyResources(Me.lblPort, "lblPort")
        Me.lblPort.Name = "lblPort"
        '
        'picMessageHelp
        '
        resources.ApplyResources(Me.picMessageHelp, "picMessageHelp")
        Me.picMessageHelp.Name = "picMessageHelp"
        Me.picMessageHelp.TabStop = False
        Me.Tooltip.SetToolTip(Me.picMessageHelp, resources.GetString("picMessageHelp.ToolTip"))
        '
        'txtPort
        '
        resources.ApplyResources(Me.txtPort, "txtPort")
        Me.txtPort.Name = "txtPort"
        '
        'chkSSL
        '
        resources.ApplyResources(Me.chkSSL, "chkSSL")
        Me.chkSSL.Name = "chkSSL"
        Me.chkSSL.UseVisualStyleBackColor = True
        '
        'pnlAuthentication
        '
        Me.pnlAuthentication.Controls.Add(Me.Label2)
        Me.pnlAuthentication.Controls.Add(Me.chkSSL)
        Me.pnlAuthentication.Controls.Add(Me.txtLogin)
        Me.pnlAuthentication.Controls.Add(Me.txtPassword)
        Me.pnlAuthentication.Controls.Add(Me.Label3)
        resources.ApplyResources(Me.pnlAuthentication, "pnlAuthentication")
        Me.pnlAuthentication.Name = "pnlAuthentication"
        '
        'FrameBar4
        '
        resources.ApplyResources(Me.FrameBar4, "FrameBar4")
        Me.FrameBar4.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar4.Name = "FrameBar4"
        Me.FrameBar4.TabStop = False
        '
        'FrameBar3
        '
        resources.ApplyResources(Me.FrameBar3, "FrameBar3")
        Me.FrameBar3.MinimumSize = New System.Drawing.Size(0, 26)
        Me.FrameBar3.Name = "FrameBar3"
        Me.FrameBar3.TabStop = False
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
        'Tooltip
        '
        Me.Tooltip.IsBalloon = True
        '
        'NotificationsEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.pnlAuthentication)
        Me.Controls.Add(Me.txtPort)
        Me.Controls.Add(Me.picMessageHelp)
        Me.Controls.Add(Me.lblPort)
        Me.Controls.Add(Me.cmdTest)
        Me.Controls.Add(Me.txtMessage)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtSubject)
        Me.Controls.Add(Me.lblSubject)
        Me.Controls.Add(Me.txtTo)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.FrameBar4)
        Me.Controls.Add(Me.txtFromName)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtFromAddress)
        Me.Controls.Add(Me.FrameBar3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkAuthentication)
        Me.Controls.Add(Me.FrameBar2)
        Me.Controls.Add(Me.picInfo)
        Me.Controls.Add(Me.lblsvcTip)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FrameBar1)
        Me.Controls.Add(Me.txtServerName)
        Me.Name = "NotificationsEdit"
        CType(Me.picInfo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picMessageHelp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAuthentication.ResumeLayout(False)
        Me.pnlAuthentication.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtServerName As System.Windows.Forms.TextBox
    Friend WithEvents FrameBar1 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents picInfo As System.Windows.Forms.PictureBox
    Friend WithEvents lblsvcTip As System.Windows.Forms.Label
    Friend WithEvents FrameBar2 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents chkAuthentication As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtLogin As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtPassword As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FrameBar3 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents txtFromAddress As System.Windows.Forms.TextBox
    Friend WithEvents txtFromName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FrameBar4 As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents txtSubject As System.Windows.Forms.TextBox
    Friend WithEvents lblSubject As System.Windows.Forms.Label
    Friend WithEvents txtTo As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtMessage As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdTest As System.Windows.Forms.Button
    Friend WithEvents lblPort As System.Windows.Forms.Label
    Friend WithEvents picMessageHelp As System.Windows.Forms.PictureBox
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents chkSSL As System.Windows.Forms.CheckBox
    Friend WithEvents pnlAuthentication As System.Windows.Forms.Panel
    Friend WithEvents Tooltip As System.Windows.Forms.ToolTip

End Class
