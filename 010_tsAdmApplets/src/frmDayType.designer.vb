<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDayType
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDayType))
    Me.txtName = New System.Windows.Forms.TextBox()
    Me.DataItem = New System.Windows.Forms.BindingSource(Me.components)
    Me.lblItem = New System.Windows.Forms.Label()
    Me.lblName = New System.Windows.Forms.Label()
    Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
    Me.cmdOK = New System.Windows.Forms.Button()
    Me.cmdCancel = New System.Windows.Forms.Button()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.cmbType = New System.Windows.Forms.ComboBox()
    Me.dtaDate = New System.Windows.Forms.MonthCalendar()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.chkEveryYear = New System.Windows.Forms.CheckBox()
    CType(Me.DataItem, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlProcessControl.SuspendLayout()
    Me.SuspendLayout()
    '
    'txtName
    '
    resources.ApplyResources(Me.txtName, "txtName")
    Me.txtName.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Description", True))
    Me.txtName.Name = "txtName"
    '
    'DataItem
    '
    Me.DataItem.DataSource = GetType(Obneren.DAL.DateModifier)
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
    Me.cmbType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedIndex", Me.DataItem, "DayType", True))
    Me.cmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cmbType.FormattingEnabled = True
    Me.cmbType.Name = "cmbType"
    '
    'dtaDate
    '
    resources.ApplyResources(Me.dtaDate, "dtaDate")
    Me.dtaDate.Name = "dtaDate"
    '
    'Label2
    '
    resources.ApplyResources(Me.Label2, "Label2")
    Me.Label2.Name = "Label2"
    '
    'chkEveryYear
    '
    resources.ApplyResources(Me.chkEveryYear, "chkEveryYear")
    Me.chkEveryYear.DataBindings.Add(New System.Windows.Forms.Binding("Checked", Me.DataItem, "EveryYear", True))
    Me.chkEveryYear.Name = "chkEveryYear"
    Me.chkEveryYear.UseVisualStyleBackColor = True
    '
    'frmDayType
    '
    Me.AcceptButton = Me.cmdOK
    resources.ApplyResources(Me, "$this")
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.cmdCancel
    Me.Controls.Add(Me.chkEveryYear)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.dtaDate)
    Me.Controls.Add(Me.cmbType)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.pnlProcessControl)
    Me.Controls.Add(Me.txtName)
    Me.Controls.Add(Me.lblItem)
    Me.Controls.Add(Me.lblName)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmDayType"
    CType(Me.DataItem, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlProcessControl.ResumeLayout(False)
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
    Friend WithEvents dtaDate As System.Windows.Forms.MonthCalendar
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkEveryYear As System.Windows.Forms.CheckBox

End Class
