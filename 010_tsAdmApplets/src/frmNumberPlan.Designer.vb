<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNumberPlan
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNumberPlan))
        Me.txtName = New System.Windows.Forms.TextBox
        Me.DataItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblItem = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmbType = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtDNTo = New QuataRo.Shared.Components.TextBoxIP
        Me.txtDNFrom = New QuataRo.Shared.Components.TextBoxIP
        Me.lnkAdvice = New System.Windows.Forms.LinkLabel
        Me.picAdvice2 = New System.Windows.Forms.PictureBox
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Name", True))
        Me.txtName.Name = "txtName"
        '
        'DataItem
        '
        Me.DataItem.DataSource = GetType(Global.tsAdmApplets.Obneren.DAL.DNRange)
        '
        'lblItem
        '
        resources.ApplyResources(Me.lblItem, "lblItem")
        Me.lblItem.Name = "lblItem"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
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
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cmbType
        '
        resources.ApplyResources(Me.cmbType, "cmbType")
        Me.cmbType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedIndex", Me.DataItem, "Type", True))
        Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbType.FormattingEnabled = True
        Me.cmbType.Name = "cmbType"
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
        'txtDNTo
        '
        Me.txtDNTo.AllowedChars = ""
        resources.ApplyResources(Me.txtDNTo, "txtDNTo")
        Me.txtDNTo.DefaultMaskType = CType(1, QuataRo.Shared.Components.TextBoxIP.enumMaskType)
        Me.txtDNTo.Name = "txtDNTo"
        Me.txtDNTo.Style = QuataRo.Shared.Components.TextBoxIP.enumContentStyle.DNWildcard
        '
        'txtDNFrom
        '
        Me.txtDNFrom.AllowedChars = StringResolver.DecodeString(1237657359)
        resources.ApplyResources(Me.txtDNFrom, "txtDNFrom")
        Me.txtDNFrom.DefaultMaskType = CType(1, QuataRo.Shared.Components.TextBoxIP.enumMaskType)
        Me.txtDNFrom.Name = "txtDNFrom"
        Me.txtDNFrom.Style = QuataRo.Shared.Components.TextBoxIP.enumContentStyle.DNWildcard
        '
        'lnkAdvice
        '
        resources.ApplyResources(Me.lnkAdvice, "lnkAdvice")
        Me.lnkAdvice.AutoEllipsis = True
        Me.lnkAdvice.Name = "lnkAdvice"
        '
        'picAdvice2
        '
        Me.picAdvice2.Image = ImageResources.GetBitmap11()
        resources.ApplyResources(Me.picAdvice2, "picAdvice2")
        Me.picAdvice2.Name = "picAdvice2"
        Me.picAdvice2.TabStop = False
        '
        'frmNumberPlan
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lnkAdvice)
        Me.Controls.Add(Me.picAdvice2)
        Me.Controls.Add(Me.txtDNTo)
        Me.Controls.Add(Me.txtDNFrom)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblItem)
        Me.Controls.Add(Me.lblName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNumberPlan"
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblItem As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents DataItem As System.Windows.Forms.BindingSource
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbType As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDNFrom As QuataRo.Shared.Components.TextBoxIP
    Friend WithEvents txtDNTo As QuataRo.Shared.Components.TextBoxIP
    Friend WithEvents lnkAdvice As System.Windows.Forms.LinkLabel
    Friend WithEvents picAdvice2 As System.Windows.Forms.PictureBox
End Class
