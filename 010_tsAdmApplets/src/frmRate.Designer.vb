<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRate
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRate))
        Me.dtaRateDate = New System.Windows.Forms.MonthCalendar()
        Me.DataRate = New System.Windows.Forms.BindingSource(Me.components)
        Me.txtRate = New System.Windows.Forms.TextBox()
        Me.txtToCurrency = New System.Windows.Forms.TextBox()
        Me.lblToCurrency = New System.Windows.Forms.Label()
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lblRate = New System.Windows.Forms.Label()
        Me.lnkNote = New System.Windows.Forms.LinkLabel()
        Me.picAdvice2 = New System.Windows.Forms.PictureBox()
        Me.lblDate = New System.Windows.Forms.Label()
        Me.lblCurrency = New System.Windows.Forms.Label()
        Me.txtCurrency = New System.Windows.Forms.TextBox()
        CType(Me.DataRate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dtaRateDate
        '
        resources.ApplyResources(Me.dtaRateDate, "dtaRateDate")
        Me.dtaRateDate.DataBindings.Add(New System.Windows.Forms.Binding("SelectionStart", Me.DataRate, "RateDate", True))
        Me.dtaRateDate.Name = "dtaRateDate"
        '
        'DataRate
        '
        Me.DataRate.DataSource = GetType(Obneren.DAL.CurrencyRate)
        '
        'txtRate
        '
        resources.ApplyResources(Me.txtRate, "txtRate")
        Me.txtRate.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataRate, "Rate", True))
        Me.txtRate.Name = "txtRate"
        '
        'txtToCurrency
        '
        resources.ApplyResources(Me.txtToCurrency, "txtToCurrency")
        Me.txtToCurrency.Name = "txtToCurrency"
        Me.txtToCurrency.ReadOnly = True
        '
        'lblToCurrency
        '
        resources.ApplyResources(Me.lblToCurrency, "lblToCurrency")
        Me.lblToCurrency.Name = "lblToCurrency"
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
        'lblRate
        '
        resources.ApplyResources(Me.lblRate, "lblRate")
        Me.lblRate.Name = "lblRate"
        '
        'lnkNote
        '
        resources.ApplyResources(Me.lnkNote, "lnkNote")
        Me.lnkNote.AutoEllipsis = True
        Me.lnkNote.Name = "lnkNote"
        '
        'picAdvice2
        '
        resources.ApplyResources(Me.picAdvice2, "picAdvice2")
        Me.picAdvice2.Image = ImageResources.GetBitmap11()
        Me.picAdvice2.Name = "picAdvice2"
        Me.picAdvice2.TabStop = False
        '
        'lblDate
        '
        resources.ApplyResources(Me.lblDate, "lblDate")
        Me.lblDate.Name = "lblDate"
        '
        'lblCurrency
        '
        resources.ApplyResources(Me.lblCurrency, "lblCurrency")
        Me.lblCurrency.Name = "lblCurrency"
        '
        'txtCurrency
        '
        resources.ApplyResources(Me.txtCurrency, "txtCurrency")
        Me.txtCurrency.Name = "txtCurrency"
        Me.txtCurrency.ReadOnly = True
        '
        'frmRate
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lblCurrency)
        Me.Controls.Add(Me.txtCurrency)
        Me.Controls.Add(Me.lblDate)
        Me.Controls.Add(Me.lnkNote)
        Me.Controls.Add(Me.picAdvice2)
        Me.Controls.Add(Me.lblRate)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.Controls.Add(Me.lblToCurrency)
        Me.Controls.Add(Me.txtToCurrency)
        Me.Controls.Add(Me.txtRate)
        Me.Controls.Add(Me.dtaRateDate)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRate"
        CType(Me.DataRate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.picAdvice2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents dtaRateDate As System.Windows.Forms.MonthCalendar
    Friend WithEvents txtRate As System.Windows.Forms.TextBox
    Friend WithEvents txtToCurrency As System.Windows.Forms.TextBox
    Friend WithEvents lblToCurrency As System.Windows.Forms.Label
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents lnkNote As System.Windows.Forms.LinkLabel
    Friend WithEvents picAdvice2 As System.Windows.Forms.PictureBox
    Friend WithEvents lblDate As System.Windows.Forms.Label
    Friend WithEvents DataRate As System.Windows.Forms.BindingSource
    Friend WithEvents lblCurrency As System.Windows.Forms.Label
    Friend WithEvents txtCurrency As System.Windows.Forms.TextBox
End Class
