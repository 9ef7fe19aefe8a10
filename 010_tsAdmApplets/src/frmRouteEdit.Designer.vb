<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRouteEdit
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRouteEdit))
        Me.ProcessPanel = New System.Windows.Forms.TableLayoutPanel
        Me.OkButton = New System.Windows.Forms.Button
        Me.CancelButton = New System.Windows.Forms.Button
        Me.DescriptionTextBox = New System.Windows.Forms.TextBox
        Me.RouteBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.PrimaryLabel = New System.Windows.Forms.Label
        Me.SecondaryLabel = New System.Windows.Forms.Label
        Me.AccessCodeTextBox = New System.Windows.Forms.TextBox
        Me.TertiaryLabel = New System.Windows.Forms.Label
        Me.ProviderComboBox = New System.Windows.Forms.ComboBox
        Me.Provider2ComboBox = New System.Windows.Forms.ComboBox
        Me.QuaternaryLabel = New System.Windows.Forms.Label
        Me.SubscriberComboBox = New System.Windows.Forms.ComboBox
        Me.VirtualLabel = New System.Windows.Forms.Label
        Me.IsRemoteCheckBox = New System.Windows.Forms.CheckBox
        Me.SixthLabel = New System.Windows.Forms.Label
        Me.RemoteCodeTextBox = New System.Windows.Forms.TextBox
        Me.SeventhLabel = New System.Windows.Forms.Label
        Me.CreditTextBox = New System.Windows.Forms.TextBox
        Me.CreditTypeComboBox = New System.Windows.Forms.ComboBox
        Me.DebitTextBox = New System.Windows.Forms.TextBox
        Me.EighthLabel = New System.Windows.Forms.Label
        Me.HardwareIdTextBox = New System.Windows.Forms.TextBox
        Me.HardwareIdLabel = New System.Windows.Forms.Label
        Me.NinthLabel = New System.Windows.Forms.Label
        Me.StatusTextBox = New System.Windows.Forms.TextBox
        Me.EquipmentAdviceLink = New System.Windows.Forms.LinkLabel
        Me.AdvicePictureBox = New System.Windows.Forms.PictureBox
        Me.StatusLinkLabel = New System.Windows.Forms.LinkLabel
        Me.ItemLabel = New System.Windows.Forms.Label
        Me.ItemTextBox = New System.Windows.Forms.TextBox
        Me.RestrictionsFrameBar = New QuataRo.Shared.Components.UI.FrameBar
        Me.TransitsFrameBar = New QuataRo.Shared.Components.UI.FrameBar
        Me.CueBannerProvider = New QuataRo.Shared.Components.UI.CueProvider
        Me.ProcessPanel.SuspendLayout()
        CType(Me.RouteBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AdvicePictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CueBannerProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ProcessPanel
        '
        resources.ApplyResources(Me.ProcessPanel, "pnlProcessControl")
        Me.ProcessPanel.Controls.Add(Me.OkButton, 0, 0)
        Me.ProcessPanel.Controls.Add(Me.CancelButton, 1, 0)
        Me.ProcessPanel.Name = "pnlProcessControl"
        '
        'OkButton
        '
        resources.ApplyResources(Me.OkButton, "cmdOK")
        Me.OkButton.Name = "cmdOK"
        '
        'CancelButton
        '
        resources.ApplyResources(Me.CancelButton, "cmdCancel")
        Me.CancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelButton.Name = "cmdCancel"
        '
        'DescriptionTextBox
        '
        resources.ApplyResources(Me.DescriptionTextBox, "txtDescription")
        Me.CueBannerProvider.SetCueText(Me.DescriptionTextBox, resources.GetString("txtDescription.CueText"))
        Me.DescriptionTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.RouteBindingSource, "Name", True))
        Me.DescriptionTextBox.Name = "txtDescription"
        '
        'RouteBindingSource
        '
        Me.RouteBindingSource.DataSource = GetType(tsAdmApplets.Obneren.DAL.Route)
        '
        'PrimaryLabel
        '
        resources.ApplyResources(Me.PrimaryLabel, "Label1")
        Me.PrimaryLabel.Name = "Label1"
        '
        'SecondaryLabel
        '
        resources.ApplyResources(Me.SecondaryLabel, "Label2")
        Me.SecondaryLabel.Name = "Label2"
        '
        'AccessCodeTextBox
        '
        resources.ApplyResources(Me.AccessCodeTextBox, "txtAccessCode")
        Me.CueBannerProvider.SetCueText(Me.AccessCodeTextBox, resources.GetString("txtAccessCode.CueText"))
        Me.AccessCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.RouteBindingSource, "ItemID", True))
        Me.AccessCodeTextBox.Name = "txtAccessCode"
        '
        'TertiaryLabel
        '
        resources.ApplyResources(Me.TertiaryLabel, "Label3")
        Me.TertiaryLabel.Name = "Label3"
        '
        'ProviderComboBox
        '
        resources.ApplyResources(Me.ProviderComboBox, "cmbProvider")
        Me.ProviderComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ProviderComboBox.FormattingEnabled = True
        Me.ProviderComboBox.Name = "cmbProvider"
        '
        'Provider2ComboBox
        '
        resources.ApplyResources(Me.Provider2ComboBox, "cmbProvider2")
        Me.Provider2ComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Provider2ComboBox.FormattingEnabled = True
        Me.Provider2ComboBox.Name = "cmbProvider2"
        '
        'QuaternaryLabel
        '
        resources.ApplyResources(Me.QuaternaryLabel, "Label4")
        Me.QuaternaryLabel.Name = "Label4"
        '
        'SubscriberComboBox
        '
        resources.ApplyResources(Me.SubscriberComboBox, "cmbSubscriber")
        Me.SubscriberComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SubscriberComboBox.FormattingEnabled = True
        Me.SubscriberComboBox.Name = "cmbSubscriber"
        '
        'VirtualLabel
        '
        resources.ApplyResources(Me.VirtualLabel, "lblVirtual")
        Me.VirtualLabel.Name = "lblVirtual"
        '
        'IsRemoteCheckBox
        '
        resources.ApplyResources(Me.IsRemoteCheckBox, "chkIsRemote")
        Me.IsRemoteCheckBox.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.RouteBindingSource, "IsRemote", True))
        Me.IsRemoteCheckBox.Name = "chkIsRemote"
        Me.IsRemoteCheckBox.UseVisualStyleBackColor = True
        '
        'SixthLabel
        '
        resources.ApplyResources(Me.SixthLabel, "Label6")
        Me.SixthLabel.Name = "Label6"
        '
        'RemoteCodeTextBox
        '
        resources.ApplyResources(Me.RemoteCodeTextBox, "txtRemoteCode")
        Me.CueBannerProvider.SetCueText(Me.RemoteCodeTextBox, resources.GetString("txtRemoteCode.CueText"))
        Me.RemoteCodeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.RouteBindingSource, "RemoteCode", True))
        Me.RemoteCodeTextBox.Name = "txtRemoteCode"
        '
        'SeventhLabel
        '
        resources.ApplyResources(Me.SeventhLabel, "Label7")
        Me.SeventhLabel.Name = "Label7"
        '
        'CreditTextBox
        '
        resources.ApplyResources(Me.CreditTextBox, "txtCredit")
        Me.CueBannerProvider.SetCueText(Me.CreditTextBox, resources.GetString("txtCredit.CueText"))
        Me.CreditTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.RouteBindingSource, "CreditAmount", True))
        Me.CreditTextBox.Name = "txtCredit"
        '
        'CreditTypeComboBox
        '
        resources.ApplyResources(Me.CreditTypeComboBox, "cmbCreditType")
        Me.CreditTypeComboBox.DataBindings.Add(New System.Windows.Forms.Binding("SelectedIndex", Me.RouteBindingSource, "CreditType", True))
        Me.CreditTypeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CreditTypeComboBox.FormattingEnabled = True
        Me.CreditTypeComboBox.Items.AddRange(New Object() {resources.GetString("cmbCreditType.Items")})
        Me.CreditTypeComboBox.Name = "cmbCreditType"
        '
        'DebitTextBox
        '
        resources.ApplyResources(Me.DebitTextBox, "txtDebit")
        Me.CueBannerProvider.SetCueText(Me.DebitTextBox, resources.GetString("txtDebit.CueText"))
        Me.DebitTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.RouteBindingSource, "DebitAmount", True))
        Me.DebitTextBox.Name = "txtDebit"
        Me.DebitTextBox.ReadOnly = True
        '
        'EighthLabel
        '
        resources.ApplyResources(Me.EighthLabel, "Label8")
        Me.EighthLabel.Name = "Label8"
        '
        'HardwareIdTextBox
        '
        resources.ApplyResources(Me.HardwareIdTextBox, "txtHardwareID")
        Me.CueBannerProvider.SetCueText(Me.HardwareIdTextBox, resources.GetString("txtHardwareID.CueText"))
        Me.HardwareIdTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.RouteBindingSource, "HardwareID", True))
        Me.HardwareIdTextBox.Name = "txtHardwareID"
        '
        'HardwareIdLabel
        '
        resources.ApplyResources(Me.HardwareIdLabel, "lblHardwareID")
        Me.HardwareIdLabel.Name = "lblHardwareID"
        '
        'NinthLabel
        '
        resources.ApplyResources(Me.NinthLabel, "Label9")
        Me.NinthLabel.Name = "Label9"
        '
        'StatusTextBox
        '
        resources.ApplyResources(Me.StatusTextBox, "txtStatus")
        Me.CueBannerProvider.SetCueText(Me.StatusTextBox, resources.GetString("txtStatus.CueText"))
        Me.StatusTextBox.Name = "txtStatus"
        Me.StatusTextBox.ReadOnly = True
        '
        'EquipmentAdviceLink
        '
        resources.ApplyResources(Me.EquipmentAdviceLink, "lnkEquipmentAdvice")
        Me.EquipmentAdviceLink.AutoEllipsis = True
        Me.EquipmentAdviceLink.Name = "lnkEquipmentAdvice"
        '
        'AdvicePictureBox
        '
        resources.ApplyResources(Me.AdvicePictureBox, "picAdvice2")
        Me.AdvicePictureBox.Image = ImageResources.GetBitmap11()
        Me.AdvicePictureBox.Name = "picAdvice2"
        Me.AdvicePictureBox.TabStop = False
        '
        'StatusLinkLabel
        '
        resources.ApplyResources(Me.StatusLinkLabel, "LinkLabel1")
        Me.StatusLinkLabel.Name = "LinkLabel1"
        Me.StatusLinkLabel.TabStop = True
        '
        'ItemLabel
        '
        resources.ApplyResources(Me.ItemLabel, "lblItem")
        Me.ItemLabel.Name = "lblItem"
        '
        'ItemTextBox
        '
        resources.ApplyResources(Me.ItemTextBox, "txtItem")
        Me.CueBannerProvider.SetCueText(Me.ItemTextBox, resources.GetString("txtItem.CueText"))
        Me.ItemTextBox.Name = "txtItem"
        '
        'RestrictionsFrameBar
        '
        resources.ApplyResources(Me.RestrictionsFrameBar, "framRestrictions")
        Me.RestrictionsFrameBar.MinimumSize = New System.Drawing.Size(0, 26)
        Me.RestrictionsFrameBar.Name = "framRestrictions"
        Me.RestrictionsFrameBar.TabStop = False
        '
        'TransitsFrameBar
        '
        resources.ApplyResources(Me.TransitsFrameBar, "framTransits")
        Me.TransitsFrameBar.MinimumSize = New System.Drawing.Size(0, 26)
        Me.TransitsFrameBar.Name = "framTransits"
        Me.TransitsFrameBar.TabStop = False
        '
        'frmRouteEdit
        '
        Me.AcceptButton = Me.OkButton
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        MyBase.CancelButton = Me.CancelButton
        Me.Controls.Add(Me.ItemTextBox)
        Me.Controls.Add(Me.ItemLabel)
        Me.Controls.Add(Me.StatusLinkLabel)
        Me.Controls.Add(Me.EquipmentAdviceLink)
        Me.Controls.Add(Me.AdvicePictureBox)
        Me.Controls.Add(Me.StatusTextBox)
        Me.Controls.Add(Me.NinthLabel)
        Me.Controls.Add(Me.HardwareIdTextBox)
        Me.Controls.Add(Me.HardwareIdLabel)
        Me.Controls.Add(Me.DebitTextBox)
        Me.Controls.Add(Me.EighthLabel)
        Me.Controls.Add(Me.CreditTypeComboBox)
        Me.Controls.Add(Me.CreditTextBox)
        Me.Controls.Add(Me.SeventhLabel)
        Me.Controls.Add(Me.RestrictionsFrameBar)
        Me.Controls.Add(Me.SixthLabel)
        Me.Controls.Add(Me.RemoteCodeTextBox)
        Me.Controls.Add(Me.IsRemoteCheckBox)
        Me.Controls.Add(Me.SubscriberComboBox)
        Me.Controls.Add(Me.VirtualLabel)
        Me.Controls.Add(Me.TransitsFrameBar)
        Me.Controls.Add(Me.Provider2ComboBox)
        Me.Controls.Add(Me.QuaternaryLabel)
        Me.Controls.Add(Me.ProviderComboBox)
        Me.Controls.Add(Me.TertiaryLabel)
        Me.Controls.Add(Me.SecondaryLabel)
        Me.Controls.Add(Me.AccessCodeTextBox)
        Me.Controls.Add(Me.PrimaryLabel)
        Me.Controls.Add(Me.DescriptionTextBox)
        Me.Controls.Add(Me.ProcessPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRouteEdit"
        Me.ProcessPanel.ResumeLayout(False)
        CType(Me.RouteBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AdvicePictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CueBannerProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProcessPanel As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend Shadows WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents DescriptionTextBox As System.Windows.Forms.TextBox
    Friend WithEvents PrimaryLabel As System.Windows.Forms.Label
    Friend WithEvents SecondaryLabel As System.Windows.Forms.Label
    Friend WithEvents AccessCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents TertiaryLabel As System.Windows.Forms.Label
    Friend WithEvents ProviderComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Provider2ComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents QuaternaryLabel As System.Windows.Forms.Label
    Friend WithEvents TransitsFrameBar As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents SubscriberComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents VirtualLabel As System.Windows.Forms.Label
    Friend WithEvents IsRemoteCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SixthLabel As System.Windows.Forms.Label
    Friend WithEvents RemoteCodeTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RestrictionsFrameBar As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents SeventhLabel As System.Windows.Forms.Label
    Friend WithEvents CreditTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CreditTypeComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents DebitTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EighthLabel As System.Windows.Forms.Label
    Friend WithEvents HardwareIdTextBox As System.Windows.Forms.TextBox
    Friend WithEvents HardwareIdLabel As System.Windows.Forms.Label
    Friend WithEvents NinthLabel As System.Windows.Forms.Label
    Friend WithEvents StatusTextBox As System.Windows.Forms.TextBox
    Friend WithEvents EquipmentAdviceLink As System.Windows.Forms.LinkLabel
    Friend WithEvents AdvicePictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents StatusLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents ItemLabel As System.Windows.Forms.Label
    Friend WithEvents ItemTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CueBannerProvider As QuataRo.Shared.Components.UI.CueProvider
    Friend WithEvents RouteBindingSource As System.Windows.Forms.BindingSource
End Class
