<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PBXEdit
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PBXEdit))
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblName = New System.Windows.Forms.Label
        Me.lblEquipmentType = New System.Windows.Forms.Label
        Me.lnkAdvancedSettings = New System.Windows.Forms.LinkLabel
        Me.txtAddress = New System.Windows.Forms.TextBox
        Me.lblAddress = New System.Windows.Forms.Label
        Me.txtContact = New System.Windows.Forms.TextBox
        Me.lblContact = New System.Windows.Forms.Label
        Me.txtTelephone = New System.Windows.Forms.TextBox
        Me.lblContactPhone = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.lblEmail = New System.Windows.Forms.Label
        Me.lblCountryCode = New System.Windows.Forms.Label
        Me.lblLongDistanceCode = New System.Windows.Forms.Label
        Me.cmbLongDistanceCode = New System.Windows.Forms.ComboBox
        Me.cmbInternationalCode = New System.Windows.Forms.ComboBox
        Me.lblInternationalCode = New System.Windows.Forms.Label
        Me.cmbCountry = New System.Windows.Forms.ComboBox
        Me.cmbRegion = New System.Windows.Forms.ComboBox
        Me.lblRegionCode = New System.Windows.Forms.Label
        Me.cmbPlane = New System.Windows.Forms.ComboBox
        Me.cmbTarif = New System.Windows.Forms.ComboBox
        Me.chkAutoAddSubscribers = New System.Windows.Forms.CheckBox
        Me.lnkRestrictionClasses = New System.Windows.Forms.LinkLabel
        Me.chkCompleteE164 = New System.Windows.Forms.CheckBox
        Me.lblDefaultPlane = New System.Windows.Forms.Label
        Me.lblInternalCallsTarif = New System.Windows.Forms.Label
        Me.picAdviceIcon = New System.Windows.Forms.PictureBox
        Me.cmdEditPlane = New System.Windows.Forms.Button
        Me.btnEditTarif = New System.Windows.Forms.Button
        Me.lnkObserversAdvice = New System.Windows.Forms.LinkLabel
        Me.framAbonents = New QuataRo.Shared.Components.UI.FrameBar
        Me.framLocation = New QuataRo.Shared.Components.UI.FrameBar
        Me.framContact = New QuataRo.Shared.Components.UI.FrameBar
        Me.mnuTreeContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTreeRename = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTreeDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTreeRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.tmrRefreshProfile = New System.Windows.Forms.Timer(Me.components)
        Me.lnkEquipmentAdvice = New System.Windows.Forms.LinkLabel
        Me.picAdvice2 = New System.Windows.Forms.PictureBox
        Me.cmdChooseType = New System.Windows.Forms.Button
        Me.cmbType = New System.Windows.Forms.TextBox
        CType(Me.picAdviceIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mnuTreeContext.SuspendLayout()
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.Name = "txtName"
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'lblEquipmentType
        '
        resources.ApplyResources(Me.lblEquipmentType, "lblEquipmentType")
        Me.lblEquipmentType.Name = "lblEquipmentType"
        '
        'lnkAdvancedSettings
        '
        resources.ApplyResources(Me.lnkAdvancedSettings, "lnkAdvancedSettings")
        Me.lnkAdvancedSettings.Name = "lnkAdvancedSettings"
        Me.lnkAdvancedSettings.TabStop = True
        '
        'txtAddress
        '
        resources.ApplyResources(Me.txtAddress, "txtAddress")
        Me.txtAddress.Name = "txtAddress"
        '
        'lblAddress
        '
        resources.ApplyResources(Me.lblAddress, "lblAddress")
        Me.lblAddress.Name = "lblAddress"
        '
        'txtContact
        '
        resources.ApplyResources(Me.txtContact, "txtContact")
        Me.txtContact.Name = "txtContact"
        '
        'lblContact
        '
        resources.ApplyResources(Me.lblContact, "lblContact")
        Me.lblContact.Name = "lblContact"
        '
        'txtTelephone
        '
        resources.ApplyResources(Me.txtTelephone, "txtTelephone")
        Me.txtTelephone.Name = "txtTelephone"
        '
        'lblContactPhone
        '
        resources.ApplyResources(Me.lblContactPhone, "lblContactPhone")
        Me.lblContactPhone.Name = "lblContactPhone"
        '
        'txtEmail
        '
        resources.ApplyResources(Me.txtEmail, "txtEmail")
        Me.txtEmail.Name = "txtEmail"
        '
        'lblEmail
        '
        resources.ApplyResources(Me.lblEmail, "lblEmail")
        Me.lblEmail.Name = "lblEmail"
        '
        'lblCountryCode
        '
        resources.ApplyResources(Me.lblCountryCode, "lblCountryCode")
        Me.lblCountryCode.Name = "lblCountryCode"
        '
        'lblLongDistanceCode
        '
        resources.ApplyResources(Me.lblLongDistanceCode, "lblLongDistanceCode")
        Me.lblLongDistanceCode.Name = "lblLongDistanceCode"
        '
        'cmbLongDistanceCode
        '
        Me.cmbLongDistanceCode.FormattingEnabled = True
        Me.cmbLongDistanceCode.Items.AddRange(New Object() {resources.GetString("cmbLongDistanceCode.Items"), resources.GetString("cmbLongDistanceCode.Items1")})
        resources.ApplyResources(Me.cmbLongDistanceCode, "cmbLongDistanceCode")
        Me.cmbLongDistanceCode.Name = "cmbLongDistanceCode"
        '
        'cmbInternationalCode
        '
        Me.cmbInternationalCode.FormattingEnabled = True
        Me.cmbInternationalCode.Items.AddRange(New Object() {resources.GetString("cmbInternationalCode.Items"), resources.GetString("cmbInternationalCode.Items1")})
        resources.ApplyResources(Me.cmbInternationalCode, "cmbInternationalCode")
        Me.cmbInternationalCode.Name = "cmbInternationalCode"
        '
        'lblInternationalCode
        '
        resources.ApplyResources(Me.lblInternationalCode, "lblInternationalCode")
        Me.lblInternationalCode.Name = "lblInternationalCode"
        '
        'cmbCountry
        '
        Me.cmbCountry.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbCountry.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbCountry.FormattingEnabled = True
        resources.ApplyResources(Me.cmbCountry, "cmbCountry")
        Me.cmbCountry.Name = "cmbCountry"
        '
        'cmbRegion
        '
        Me.cmbRegion.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.cmbRegion.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.cmbRegion.FormattingEnabled = True
        resources.ApplyResources(Me.cmbRegion, "cmbRegion")
        Me.cmbRegion.Name = "cmbRegion"
        '
        'lblRegionCode
        '
        resources.ApplyResources(Me.lblRegionCode, "lblRegionCode")
        Me.lblRegionCode.Name = "lblRegionCode"
        '
        'cmbPlane
        '
        resources.ApplyResources(Me.cmbPlane, "cmbPlane")
        Me.cmbPlane.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPlane.FormattingEnabled = True
        Me.cmbPlane.Name = "cmbPlane"
        '
        'cmbTarif
        '
        resources.ApplyResources(Me.cmbTarif, "cmbTarif")
        Me.cmbTarif.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTarif.FormattingEnabled = True
        Me.cmbTarif.Name = "cmbTarif"
        '
        'chkAutoAddSubscribers
        '
        resources.ApplyResources(Me.chkAutoAddSubscribers, "chkAutoAddSubscribers")
        Me.chkAutoAddSubscribers.Checked = True
        Me.chkAutoAddSubscribers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAutoAddSubscribers.Name = "chkAutoAddSubscribers"
        Me.chkAutoAddSubscribers.UseVisualStyleBackColor = True
        '
        'lnkRestrictionClasses
        '
        resources.ApplyResources(Me.lnkRestrictionClasses, "lnkRestrictionClasses")
        Me.lnkRestrictionClasses.Name = "lnkRestrictionClasses"
        Me.lnkRestrictionClasses.TabStop = True
        '
        'chkCompleteE164
        '
        resources.ApplyResources(Me.chkCompleteE164, "chkCompleteE164")
        Me.chkCompleteE164.Name = "chkCompleteE164"
        Me.chkCompleteE164.UseVisualStyleBackColor = True
        '
        'lblDefaultPlane
        '
        resources.ApplyResources(Me.lblDefaultPlane, "lblDefaultPlane")
        Me.lblDefaultPlane.Name = "lblDefaultPlane"
        '
        'lblInternalCallsTarif
        '
        resources.ApplyResources(Me.lblInternalCallsTarif, "lblInternalCallsTarif")
        Me.lblInternalCallsTarif.Name = "lblInternalCallsTarif"
        '
        'picAdviceIcon
        '
        Me.picAdviceIcon.Image = ImageResources.GetBitmap17()
        resources.ApplyResources(Me.picAdviceIcon, "picAdviceIcon")
        Me.picAdviceIcon.Name = "picAdviceIcon"
        Me.picAdviceIcon.TabStop = False
        '
        'cmdEditPlane
        '
        resources.ApplyResources(Me.cmdEditPlane, "cmdEditPlane")
        Me.cmdEditPlane.Image = ImageResources.GetBitmap04()
        Me.cmdEditPlane.Name = "cmdEditPlane"
        Me.cmdEditPlane.UseVisualStyleBackColor = True
        '
        'btnEditTarif
        '
        resources.ApplyResources(Me.btnEditTarif, "btnEditTarif")
        Me.btnEditTarif.Image = ImageResources.GetBitmap04()
        Me.btnEditTarif.Name = "btnEditTarif"
        Me.btnEditTarif.UseVisualStyleBackColor = True
        '
        'lnkObserversAdvice
        '
        resources.ApplyResources(Me.lnkObserversAdvice, "lnkObserversAdvice")
        Me.lnkObserversAdvice.AutoEllipsis = True
        Me.lnkObserversAdvice.Name = "lnkObserversAdvice"
        Me.lnkObserversAdvice.TabStop = True
        '
        'framAbonents
        '
        resources.ApplyResources(Me.framAbonents, "framAbonents")
        Me.framAbonents.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framAbonents.Name = "framAbonents"
        Me.framAbonents.TabStop = False
        '
        'framLocation
        '
        resources.ApplyResources(Me.framLocation, "framLocation")
        Me.framLocation.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framLocation.Name = "framLocation"
        Me.framLocation.TabStop = False
        '
        'framContact
        '
        resources.ApplyResources(Me.framContact, "framContact")
        Me.framContact.MinimumSize = New System.Drawing.Size(0, 26)
        Me.framContact.Name = "framContact"
        Me.framContact.TabStop = False
        '
        'mnuTreeContext
        '
        Me.mnuTreeContext.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTreeRename, Me.mnuTreeDelete, Me.ToolStripMenuItem1, Me.mnuTreeRefresh})
        Me.mnuTreeContext.Name = "mnuTreeContext"
        resources.ApplyResources(Me.mnuTreeContext, "mnuTreeContext")
        '
        'mnuTreeRename
        '
        Me.mnuTreeRename.Name = "mnuTreeRename"
        resources.ApplyResources(Me.mnuTreeRename, "mnuTreeRename")
        '
        'mnuTreeDelete
        '
        Me.mnuTreeDelete.Name = "mnuTreeDelete"
        resources.ApplyResources(Me.mnuTreeDelete, "mnuTreeDelete")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'mnuTreeRefresh
        '
        Me.mnuTreeRefresh.Name = "mnuTreeRefresh"
        resources.ApplyResources(Me.mnuTreeRefresh, "mnuTreeRefresh")
        '
        'tmrRefreshProfile
        '
        Me.tmrRefreshProfile.Interval = 5000
        '
        'lnkEquipmentAdvice
        '
        resources.ApplyResources(Me.lnkEquipmentAdvice, "lnkEquipmentAdvice")
        Me.lnkEquipmentAdvice.AutoEllipsis = True
        Me.lnkEquipmentAdvice.Name = "lnkEquipmentAdvice"
        Me.lnkEquipmentAdvice.TabStop = True
        '
        'picAdvice2
        '
        Me.picAdvice2.Image = ImageResources.GetBitmap17()
        resources.ApplyResources(Me.picAdvice2, "picAdvice2")
        Me.picAdvice2.Name = "picAdvice2"
        Me.picAdvice2.TabStop = False
        '
        'cmdChooseType
        '
        resources.ApplyResources(Me.cmdChooseType, "cmdChooseType")
        Me.cmdChooseType.Name = "cmdChooseType"
        Me.cmdChooseType.UseVisualStyleBackColor = True
        '
        'cmbType
        '
        resources.ApplyResources(Me.cmbType, "cmbType")
        Me.cmbType.Name = "cmbType"
        Me.cmbType.ReadOnly = True
        '
        'PBXEdit
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Controls.Add(Me.cmbType)
        Me.Controls.Add(Me.lnkEquipmentAdvice)
        Me.Controls.Add(Me.picAdvice2)
        Me.Controls.Add(Me.cmdChooseType)
        Me.Controls.Add(Me.lnkObserversAdvice)
        Me.Controls.Add(Me.picAdviceIcon)
        Me.Controls.Add(Me.cmdEditPlane)
        Me.Controls.Add(Me.btnEditTarif)
        Me.Controls.Add(Me.lblInternalCallsTarif)
        Me.Controls.Add(Me.lblDefaultPlane)
        Me.Controls.Add(Me.chkCompleteE164)
        Me.Controls.Add(Me.lnkRestrictionClasses)
        Me.Controls.Add(Me.chkAutoAddSubscribers)
        Me.Controls.Add(Me.cmbTarif)
        Me.Controls.Add(Me.cmbPlane)
        Me.Controls.Add(Me.framAbonents)
        Me.Controls.Add(Me.cmbRegion)
        Me.Controls.Add(Me.cmbCountry)
        Me.Controls.Add(Me.lblRegionCode)
        Me.Controls.Add(Me.cmbInternationalCode)
        Me.Controls.Add(Me.lblInternationalCode)
        Me.Controls.Add(Me.cmbLongDistanceCode)
        Me.Controls.Add(Me.framLocation)
        Me.Controls.Add(Me.lblLongDistanceCode)
        Me.Controls.Add(Me.txtEmail)
        Me.Controls.Add(Me.lblCountryCode)
        Me.Controls.Add(Me.lblEmail)
        Me.Controls.Add(Me.txtTelephone)
        Me.Controls.Add(Me.lblContactPhone)
        Me.Controls.Add(Me.txtContact)
        Me.Controls.Add(Me.lblContact)
        Me.Controls.Add(Me.txtAddress)
        Me.Controls.Add(Me.framContact)
        Me.Controls.Add(Me.lblAddress)
        Me.Controls.Add(Me.lnkAdvancedSettings)
        Me.Controls.Add(Me.lblEquipmentType)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Name = "PBXEdit"
        CType(Me.picAdviceIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mnuTreeContext.ResumeLayout(False)
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblEquipmentType As System.Windows.Forms.Label
    Friend WithEvents lnkAdvancedSettings As System.Windows.Forms.LinkLabel
    Friend WithEvents framContact As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents txtAddress As System.Windows.Forms.TextBox
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    Friend WithEvents lblContact As System.Windows.Forms.Label
    Friend WithEvents txtTelephone As System.Windows.Forms.TextBox
    Friend WithEvents lblContactPhone As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblCountryCode As System.Windows.Forms.Label
    Friend WithEvents framLocation As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents lblLongDistanceCode As System.Windows.Forms.Label
    Friend WithEvents cmbLongDistanceCode As System.Windows.Forms.ComboBox
    Friend WithEvents cmbInternationalCode As System.Windows.Forms.ComboBox
    Friend WithEvents lblInternationalCode As System.Windows.Forms.Label
    Friend WithEvents cmbCountry As System.Windows.Forms.ComboBox
    Friend WithEvents cmbRegion As System.Windows.Forms.ComboBox
    Friend WithEvents lblRegionCode As System.Windows.Forms.Label
    Friend WithEvents framAbonents As QuataRo.Shared.Components.UI.FrameBar
    Friend WithEvents cmbPlane As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTarif As System.Windows.Forms.ComboBox
    Friend WithEvents chkAutoAddSubscribers As System.Windows.Forms.CheckBox
    Friend WithEvents lnkRestrictionClasses As System.Windows.Forms.LinkLabel
    Friend WithEvents chkCompleteE164 As System.Windows.Forms.CheckBox
    Friend WithEvents lblDefaultPlane As System.Windows.Forms.Label
    Friend WithEvents lblInternalCallsTarif As System.Windows.Forms.Label
    Friend WithEvents btnEditTarif As System.Windows.Forms.Button
    Friend WithEvents cmdEditPlane As System.Windows.Forms.Button
    Friend WithEvents picAdviceIcon As System.Windows.Forms.PictureBox
    Friend WithEvents lnkObserversAdvice As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuTreeContext As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuTreeRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuTreeRefresh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrRefreshProfile As System.Windows.Forms.Timer
    Friend WithEvents lnkEquipmentAdvice As System.Windows.Forms.LinkLabel
    Friend WithEvents picAdvice2 As System.Windows.Forms.PictureBox
    Friend WithEvents mnuTreeDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdChooseType As System.Windows.Forms.Button
    Friend WithEvents cmbType As System.Windows.Forms.TextBox

End Class
