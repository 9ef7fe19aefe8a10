Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPrefix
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrefix))
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.DataItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.lblCode = New System.Windows.Forms.Label()
        Me.chkIsMask = New System.Windows.Forms.CheckBox()
        Me.chkNumberLength = New System.Windows.Forms.CheckBox()
        Me.txtNumberLength = New System.Windows.Forms.TextBox()
        Me.txtReplaceTo = New System.Windows.Forms.TextBox()
        Me.lblReplaceTo = New System.Windows.Forms.Label()
        Me.lblProvider = New System.Windows.Forms.Label()
        Me.cmbProvider = New System.Windows.Forms.ComboBox()
        Me.lnkEquipmentAdvice = New System.Windows.Forms.LinkLabel()
        Me.picAdvice2 = New System.Windows.Forms.PictureBox()
        Me.dtaFrom = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtaTo = New System.Windows.Forms.DateTimePicker()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.cmdOK.Name = "cmdOK"
        '
        'cmdCancel
        '
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Name = "cmdCancel"
        '
        'txtName
        '
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Name", True))
        Me.txtName.Name = "txtName"
        '
        'DataItem
        '
        Me.DataItem.DataSource = GetType(tsAdmApplets.Obneren.DAL.Prefix)
        '
        'lblName
        '
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'txtCode
        '
        resources.ApplyResources(Me.txtCode, "txtCode")
        Me.txtCode.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Code", True))
        Me.txtCode.Name = "txtCode"
        '
        'lblCode
        '
        resources.ApplyResources(Me.lblCode, "lblCode")
        Me.lblCode.Name = "lblCode"
        '
        'chkIsMask
        '
        resources.ApplyResources(Me.chkIsMask, "chkIsMask")
        Me.chkIsMask.Checked = True
        Me.chkIsMask.CheckState = System.Windows.Forms.CheckState.Indeterminate
        Me.chkIsMask.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.DataItem, "IsMask", True))
        Me.chkIsMask.Name = "chkIsMask"
        Me.chkIsMask.UseVisualStyleBackColor = True
        '
        'chkNumberLength
        '
        resources.ApplyResources(Me.chkNumberLength, "chkNumberLength")
        Me.chkNumberLength.Name = "chkNumberLength"
        Me.chkNumberLength.UseVisualStyleBackColor = True
        '
        'txtNumberLength
        '
        Me.txtNumberLength.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "NumberLength", True))
        resources.ApplyResources(Me.txtNumberLength, "txtNumberLength")
        Me.txtNumberLength.Name = "txtNumberLength"
        '
        'txtReplaceTo
        '
        resources.ApplyResources(Me.txtReplaceTo, "txtReplaceTo")
        Me.txtReplaceTo.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "ReplaceTo", True))
        Me.txtReplaceTo.Name = "txtReplaceTo"
        '
        'lblReplaceTo
        '
        resources.ApplyResources(Me.lblReplaceTo, "lblReplaceTo")
        Me.lblReplaceTo.Name = "lblReplaceTo"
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
        'lnkEquipmentAdvice
        '
        resources.ApplyResources(Me.lnkEquipmentAdvice, "lnkEquipmentAdvice")
        Me.lnkEquipmentAdvice.AutoEllipsis = True
        Me.lnkEquipmentAdvice.Name = "lnkEquipmentAdvice"
        '
        'picAdvice2
        '
        Me.picAdvice2.Image = ImageResources.GetBitmap11()
        resources.ApplyResources(Me.picAdvice2, "picAdvice2")
        Me.picAdvice2.Name = "picAdvice2"
        Me.picAdvice2.TabStop = False
        '
        'dtaFrom
        '
        resources.ApplyResources(Me.dtaFrom, "dtaFrom")
        Me.dtaFrom.Name = "dtaFrom"
        Me.dtaFrom.ShowCheckBox = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'dtaTo
        '
        resources.ApplyResources(Me.dtaTo, "dtaTo")
        Me.dtaTo.Name = "dtaTo"
        Me.dtaTo.ShowCheckBox = True
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'frmPrefix
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.dtaTo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtaFrom)
        Me.Controls.Add(Me.lnkEquipmentAdvice)
        Me.Controls.Add(Me.picAdvice2)
        Me.Controls.Add(Me.cmbProvider)
        Me.Controls.Add(Me.lblProvider)
        Me.Controls.Add(Me.txtReplaceTo)
        Me.Controls.Add(Me.lblReplaceTo)
        Me.Controls.Add(Me.txtNumberLength)
        Me.Controls.Add(Me.chkNumberLength)
        Me.Controls.Add(Me.chkIsMask)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.lblCode)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrefix"
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents DataItem As System.Windows.Forms.BindingSource
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents lblCode As System.Windows.Forms.Label
    Friend WithEvents chkIsMask As System.Windows.Forms.CheckBox
    Friend WithEvents chkNumberLength As System.Windows.Forms.CheckBox
    Friend WithEvents txtNumberLength As System.Windows.Forms.TextBox
    Friend WithEvents txtReplaceTo As System.Windows.Forms.TextBox
    Friend WithEvents lblReplaceTo As System.Windows.Forms.Label
    Friend WithEvents lblProvider As System.Windows.Forms.Label
    Friend WithEvents cmbProvider As System.Windows.Forms.ComboBox
    Friend WithEvents lnkEquipmentAdvice As System.Windows.Forms.LinkLabel
    Friend WithEvents picAdvice2 As System.Windows.Forms.PictureBox
    Friend WithEvents dtaFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtaTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
