<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIPNetwork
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmIPNetwork))
        Me.cmbZone = New System.Windows.Forms.ComboBox()
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblZone = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.DataItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblName = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.lblCategory = New System.Windows.Forms.Label()
        Me.txtMask = New QuataRo.Shared.Components.TextBoxIP()
        Me.txtNetwork = New QuataRo.Shared.Components.TextBoxIP()
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmbZone
        '
        resources.ApplyResources(Me.cmbZone, "cmbZone")
        Me.cmbZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbZone.FormattingEnabled = True
        Me.cmbZone.Name = "cmbZone"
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
        'lblZone
        '
        resources.ApplyResources(Me.lblZone, "lblZone")
        Me.lblZone.Name = "lblZone"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Description", True))
        Me.txtDescription.Name = "txtDescription"
        '
        'DataItem
        '
        Me.DataItem.DataSource = GetType(tsAdmApplets.Obneren.DAL.IPNetwork)
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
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
        'cmbCategory
        '
        resources.ApplyResources(Me.cmbCategory, "cmbCategory")
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Name = "cmbCategory"
        '
        'lblCategory
        '
        resources.ApplyResources(Me.lblCategory, "lblCategory")
        Me.lblCategory.Name = "lblCategory"
        '
        'txtMask
        '
        resources.ApplyResources(Me.txtMask, "txtMask")
        Me.txtMask.AllowedChars = String.Empty
        Me.txtMask.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Mask", True))
        Me.txtMask.DefaultMaskType = QuataRo.Shared.Components.TextBoxIP.enumMaskType.Mask
        Me.txtMask.Name = "txtMask"
        Me.txtMask.Style = QuataRo.Shared.Components.TextBoxIP.enumContentStyle.StaticIP
        '
        'txtNetwork
        '
        resources.ApplyResources(Me.txtNetwork, "txtNetwork")
        Me.txtNetwork.AllowedChars = String.Empty
        Me.txtNetwork.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Network", True))
        Me.txtNetwork.DefaultMaskType = QuataRo.Shared.Components.TextBoxIP.enumMaskType.Mask
        Me.txtNetwork.Name = "txtNetwork"
        Me.txtNetwork.Style = QuataRo.Shared.Components.TextBoxIP.enumContentStyle.IP
        '
        'frmIPNetwork
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmbCategory)
        Me.Controls.Add(Me.lblCategory)
        Me.Controls.Add(Me.txtMask)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtNetwork)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbZone)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.Controls.Add(Me.lblZone)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblName)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIPNetwork"
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbZone As System.Windows.Forms.ComboBox
    Friend WithEvents DataItem As System.Windows.Forms.BindingSource
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblZone As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtNetwork As QuataRo.Shared.Components.TextBoxIP
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMask As QuataRo.Shared.Components.TextBoxIP
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents lblCategory As System.Windows.Forms.Label
End Class
