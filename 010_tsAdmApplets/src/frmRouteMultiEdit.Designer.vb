<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRouteMultiEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRouteMultiEdit))
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.RouteBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.lblAccessCode = New System.Windows.Forms.Label()
        Me.txtAccessCode = New System.Windows.Forms.TextBox()
        Me.lblProvider = New System.Windows.Forms.Label()
        Me.cmbProvider = New System.Windows.Forms.ComboBox()
        Me.cmbProvider2 = New System.Windows.Forms.ComboBox()
        Me.lblProvider2 = New System.Windows.Forms.Label()
        Me.cmbSubscriber = New System.Windows.Forms.ComboBox()
        Me.lblVirtual = New System.Windows.Forms.Label()
        Me.chkIsRemote = New System.Windows.Forms.CheckBox()
        Me.lblRemoteCode = New System.Windows.Forms.Label()
        Me.txtRemoteCode = New System.Windows.Forms.TextBox()
        Me.lblCredit = New System.Windows.Forms.Label()
        Me.txtCredit = New System.Windows.Forms.TextBox()
        Me.cmbCreditType = New System.Windows.Forms.ComboBox()
        Me.txtHardwareID = New System.Windows.Forms.TextBox()
        Me.lblHardwareID = New System.Windows.Forms.Label()
        Me.framRestrictions = New QuataRo.Shared.Components.UI.FrameBar()
        Me.framTransits = New QuataRo.Shared.Components.UI.FrameBar()
        Me.CueBanner = New QuataRo.Shared.Components.UI.CueProvider()
        Me.picAdvice2 = New System.Windows.Forms.PictureBox()
        Me.lnkEquipmentAdvice = New System.Windows.Forms.LinkLabel()
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.RouteBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CueBanner, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.CueBanner.SetCueText(Me.txtDescription, resources.GetString("txtDescription.CueText"))
        Me.txtDescription.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.RouteBindingSource, "Name", True))
        Me.txtDescription.Name = "txtDescription"
        '
        'RouteBindingSource
        '
        Me.RouteBindingSource.DataSource = GetType(Obneren.DAL.Route)
        '
        'lblDescription
        '
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.Name = "lblDescription"
        '
        'lblAccessCode
        '
        resources.ApplyResources(Me.lblAccessCode, "lblAccessCode")
        Me.lblAccessCode.Name = "lblAccessCode"
        '
        'txtAccessCode
        '
        resources.ApplyResources(Me.txtAccessCode, "txtAccessCode")
        Me.CueBanner.SetCueText(Me.txtAccessCode, resources.GetString("txtAccessCode.CueText"))
        Me.txtAccessCode.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.RouteBindingSource, "AccessCode", True))
        Me.txtAccessCode.Name = "txtAccessCode"
        '
        'lblProvider
        '
        resources.ApplyResources(Me.lblProvider, "lblProvider")
        Me.lblProvider.Name = "lblProvider"
        '
        'cmbProvider
        '
        resources.ApplyResources(Me.cmbProvider, "cmbProvider")
        Me.cmbProvider.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProvider.FormattingEnabled = True
        Me.cmbProvider.Name = "cmbProvider"
        '
        'cmbProvider2
        '
        resources.ApplyResources(Me.cmbProvider2, "cmbProvider2")
        Me.cmbProvider2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProvider2.FormattingEnabled = True
        Me.cmbProvider2.Name = "cmbProvider2"
        '
        'lblProvider2
        '
        resources.ApplyResources(Me.lblProvider2, "lblProvider2")
        Me.lblProvider2.Name = "lblProvider2"
        '
        'cmbSubscriber
        '
        resources.ApplyResources(Me.cmbSubscriber, "cmbSubscriber")
        Me.cmbSubscriber.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSubscriber.FormattingEnabled = True
        Me.cmbSubscriber.Name = "cmbSubscriber"
        '
        'lblVirtual
        '
        resources.ApplyResources(Me.lblVirtual, "lblVirtual")
        Me.lblVirtual.Name = "lblVirtual"
        '
        'chkIsRemote
        '
        resources.ApplyResources(Me.chkIsRemote, "chkIsRemote")
        Me.chkIsRemote.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.RouteBindingSource, "HasCallback", True))
        Me.chkIsRemote.Name = "chkIsRemote"
        Me.chkIsRemote.UseVisualStyleBackColor = True
        '
        'lblRemoteCode
        '
        resources.ApplyResources(Me.lblRemoteCode, "lblRemoteCode")
        Me.lblRemoteCode.Name = "lblRemoteCode"
        '
        'txtRemoteCode
        '
        resources.ApplyResources(Me.txtRemoteCode, "txtRemoteCode")
        Me.txtRemoteCode.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.RouteBindingSource, "RemoteCode", True))
        Me.txtRemoteCode.Name = "txtRemoteCode"
        '
        'lblCredit
        '
        resources.ApplyResources(Me.lblCredit, "lblCredit")
        Me.lblCredit.Name = "lblCredit"
        '
        'txtCredit
        '
        Me.txtCredit.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.RouteBindingSource, "CreditLimit", True))
        resources.ApplyResources(Me.txtCredit, "txtCredit")
        Me.txtCredit.Name = "txtCredit"
        '
        'cmbCreditType
        '
        resources.ApplyResources(Me.cmbCreditType, "cmbCreditType")
        Me.cmbCreditType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedItem", Me.RouteBindingSource, "CreditType", True))
        Me.cmbCreditType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCreditType.FormattingEnabled = True
        Me.cmbCreditType.Items.AddRange(New Object() {resources.GetString("cmbCreditType.Items")})
        Me.cmbCreditType.Name = "cmbCreditType"
        '
        'txtHardwareID
        '
        resources.ApplyResources(Me.txtHardwareID, "txtHardwareID")
        Me.CueBanner.SetCueText(Me.txtHardwareID, resources.GetString("txtHardwareID.CueText"))
        Me.txtHardwareID.DataBindings.Add(New System.Windows.Forms.Binding("Tag", Me.RouteBindingSource, "HardwareID", True))
        Me.txtHardwareID.Name = "txtHardwareID"
        '
        'lblHardwareID
        '
        resources.ApplyResources(Me.lblHardwareID, "lblHardwareID")
        Me.lblHardwareID.Name = "lblHardwareID"
        '
        'framRestrictions
        '
        resources.ApplyResources(Me.framRestrictions, "framRestrictions")
        Me.framRestrictions.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framRestrictions.Name = "framRestrictions"
        Me.framRestrictions.TabStop = False
        '
        'framTransits
        '
        resources.ApplyResources(Me.framTransits, "framTransits")
        Me.framTransits.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framTransits.Name = "framTransits"
        Me.framTransits.TabStop = False
        '
        'picAdvice2
        '
        Me.picAdvice2.Image = ImageResources.GetBitmap11()
        resources.ApplyResources(Me.picAdvice2, "picAdvice2")
        Me.picAdvice2.Name = "picAdvice2"
        Me.picAdvice2.TabStop = False
        '
        'lnkEquipmentAdvice
        '
        resources.ApplyResources(Me.lnkEquipmentAdvice, "lnkEquipmentAdvice")
        Me.lnkEquipmentAdvice.AutoEllipsis = True
        Me.lnkEquipmentAdvice.Name = "lnkEquipmentAdvice"
        '
        'frmRouteMultiEdit
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lnkEquipmentAdvice)
        Me.Controls.Add(Me.picAdvice2)
        Me.Controls.Add(Me.txtHardwareID)
        Me.Controls.Add(Me.lblHardwareID)
        Me.Controls.Add(Me.cmbCreditType)
        Me.Controls.Add(Me.txtCredit)
        Me.Controls.Add(Me.lblCredit)
        Me.Controls.Add(Me.framRestrictions)
        Me.Controls.Add(Me.lblRemoteCode)
        Me.Controls.Add(Me.txtRemoteCode)
        Me.Controls.Add(Me.chkIsRemote)
        Me.Controls.Add(Me.cmbSubscriber)
        Me.Controls.Add(Me.lblVirtual)
        Me.Controls.Add(Me.framTransits)
        Me.Controls.Add(Me.cmbProvider2)
        Me.Controls.Add(Me.lblProvider2)
        Me.Controls.Add(Me.cmbProvider)
        Me.Controls.Add(Me.lblProvider)
        Me.Controls.Add(Me.lblAccessCode)
        Me.Controls.Add(Me.txtAccessCode)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRouteMultiEdit"
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.RouteBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CueBanner, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblAccessCode As System.Windows.Forms.Label
    Friend WithEvents txtAccessCode As System.Windows.Forms.TextBox
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents cmbProvider As System.Windows.Forms.ComboBox
    Friend WithEvents cmbProvider2 As System.Windows.Forms.ComboBox
    Friend WithEvents lblProvider2 As System.Windows.Forms.Label
    Friend WithEvents framTransits As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents cmbSubscriber As System.Windows.Forms.ComboBox
    Friend WithEvents lblVirtual As System.Windows.Forms.Label
    Friend WithEvents chkIsRemote As System.Windows.Forms.CheckBox
    Friend WithEvents lblRemoteCode As System.Windows.Forms.Label
    Friend WithEvents txtRemoteCode As System.Windows.Forms.TextBox
    Friend WithEvents framRestrictions As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents txtCredit As System.Windows.Forms.TextBox
    Friend WithEvents cmbCreditType As System.Windows.Forms.ComboBox
    Friend WithEvents txtHardwareID As System.Windows.Forms.TextBox
    Friend WithEvents lblHardwareID As System.Windows.Forms.Label
    Friend WithEvents CueBanner As QuataRo.Shared.Components.UI.CueProvider
    Friend WithEvents RouteBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents picAdvice2 As System.Windows.Forms.PictureBox
    Friend WithEvents lnkEquipmentAdvice As System.Windows.Forms.LinkLabel
    Friend WithEvents lblCredit As System.Windows.Forms.Label
End Class
