<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSerialDataSourceConfig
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSerialDataSourceConfig))
        Me.Label1 = New System.Windows.Forms.Label
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmbPort = New System.Windows.Forms.ComboBox
        Me.cmbBaudRate = New System.Windows.Forms.ComboBox
        Me.lblBaudRate = New System.Windows.Forms.Label
        Me.cmbDataBits = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmbParity = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbStopBits = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbFlowControl = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.pnlProcessControl.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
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
        'cmbPort
        '
        resources.ApplyResources(Me.cmbPort, "cmbPort")
        Me.cmbPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPort.FormattingEnabled = True
        Me.cmbPort.Name = "cmbPort"
        '
        'cmbBaudRate
        '
        resources.ApplyResources(Me.cmbBaudRate, "cmbBaudRate")
        Me.cmbBaudRate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBaudRate.FormattingEnabled = True
        Me.cmbBaudRate.Items.AddRange(New Object() {resources.GetString("cmbBaudRate.Items"), resources.GetString("cmbBaudRate.Items1"), resources.GetString("cmbBaudRate.Items2"), resources.GetString("cmbBaudRate.Items3"), resources.GetString("cmbBaudRate.Items4"), resources.GetString("cmbBaudRate.Items5"), resources.GetString("cmbBaudRate.Items6"), resources.GetString("cmbBaudRate.Items7"), resources.GetString("cmbBaudRate.Items8"), resources.GetString("cmbBaudRate.Items9"), resources.GetString("cmbBaudRate.Items10"), resources.GetString("cmbBaudRate.Items11"), resources.GetString("cmbBaudRate.Items12"), resources.GetString("cmbBaudRate.Items13"), resources.GetString("cmbBaudRate.Items14"), resources.GetString("cmbBaudRate.Items15"), resources.GetString("cmbBaudRate.Items16")})
        Me.cmbBaudRate.Name = "cmbBaudRate"
        '
        'lblBaudRate
        '
        resources.ApplyResources(Me.lblBaudRate, "lblBaudRate")
        Me.lblBaudRate.Name = "lblBaudRate"
        '
        'cmbDataBits
        '
        resources.ApplyResources(Me.cmbDataBits, "cmbDataBits")
        Me.cmbDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataBits.FormattingEnabled = True
        Me.cmbDataBits.Items.AddRange(New Object() {resources.GetString("cmbDataBits.Items"), resources.GetString("cmbDataBits.Items1"), resources.GetString("cmbDataBits.Items2"), resources.GetString("cmbDataBits.Items3"), resources.GetString("cmbDataBits.Items4")})
        Me.cmbDataBits.Name = "cmbDataBits"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'cmbParity
        '
        resources.ApplyResources(Me.cmbParity, "cmbParity")
        Me.cmbParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbParity.FormattingEnabled = True
        Me.cmbParity.Items.AddRange(New Object() {resources.GetString("cmbParity.Items"), resources.GetString("cmbParity.Items1"), resources.GetString("cmbParity.Items2"), resources.GetString("cmbParity.Items3"), resources.GetString("cmbParity.Items4")})
        Me.cmbParity.Name = "cmbParity"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'cmbStopBits
        '
        resources.ApplyResources(Me.cmbStopBits, "cmbStopBits")
        Me.cmbStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStopBits.FormattingEnabled = True
        Me.cmbStopBits.Items.AddRange(New Object() {resources.GetString("cmbStopBits.Items"), resources.GetString("cmbStopBits.Items1"), resources.GetString("cmbStopBits.Items2")})
        Me.cmbStopBits.Name = "cmbStopBits"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'cmbFlowControl
        '
        resources.ApplyResources(Me.cmbFlowControl, "cmbFlowControl")
        Me.cmbFlowControl.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFlowControl.FormattingEnabled = True
        Me.cmbFlowControl.Items.AddRange(New Object() {resources.GetString("cmbFlowControl.Items"), resources.GetString("cmbFlowControl.Items1"), resources.GetString("cmbFlowControl.Items2"), resources.GetString("cmbFlowControl.Items3")})
        Me.cmbFlowControl.Name = "cmbFlowControl"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'frmSerialDataSourceConfig
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmbFlowControl)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbStopBits)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbParity)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbDataBits)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbBaudRate)
        Me.Controls.Add(Me.lblBaudRate)
        Me.Controls.Add(Me.cmbPort)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSerialDataSourceConfig"
        Me.pnlProcessControl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmbPort As System.Windows.Forms.ComboBox
    Friend WithEvents cmbBaudRate As System.Windows.Forms.ComboBox
    Friend WithEvents lblBaudRate As System.Windows.Forms.Label
    Friend WithEvents cmbDataBits As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmbParity As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmbStopBits As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbFlowControl As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
