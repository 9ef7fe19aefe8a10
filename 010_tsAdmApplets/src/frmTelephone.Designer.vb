<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTelephone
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTelephone))
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.DataItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtCode = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.cmbZone = New QuataRo.Shared.Components.MultiColumnComboBox()
        Me.cmbCategory = New QuataRo.Shared.Components.MultiColumnComboBox()
        Me.cmbCallType = New QuataRo.Shared.Components.MultiColumnComboBox()
        Me.ErrorMessage = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorMessage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlProcessControl
        '
        resources.ApplyResources(Me.pnlProcessControl, "TableLayoutPanel2")
        Me.pnlProcessControl.Controls.Add(Me.cmdOK, 0, 0)
        Me.pnlProcessControl.Controls.Add(Me.cmdCancel, 1, 0)
        Me.pnlProcessControl.Name = "TableLayoutPanel2"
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
        'txtDescription
        '
        resources.ApplyResources(Me.txtDescription, "txtDescription")
        Me.txtDescription.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Description", True))
        Me.txtDescription.Name = "txtDescription"
        '
        'DataItem
        '
        Me.DataItem.DataSource = GetType(Global.tsAdmApplets.Obneren.DAL.TelephoneCode)
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'txtCode
        '
        Me.txtCode.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Code", True))
        Me.ErrorMessage.SetIconPadding(Me.txtCode, CType(resources.GetObject("txtCode.IconPadding"), Integer))
        resources.ApplyResources(Me.txtCode, "txtCode")
        Me.txtCode.Name = "txtCode"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'cmbZone
        '
        Me.cmbZone.AutoComplete = True
        Me.cmbZone.AutoDropdown = False
        Me.cmbZone.BackColorEven = System.Drawing.Color.White
        Me.cmbZone.BackColorOdd = System.Drawing.Color.White
        Me.cmbZone.ColumnNames = "Name"
        Me.cmbZone.ColumnWidthDefault = 75
        Me.cmbZone.ColumnWidths = "61"
        Me.cmbZone.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbZone.FormattingEnabled = True
        Me.cmbZone.LinkedColumnIndex = 0
        Me.cmbZone.LinkedTextBox = Nothing
        resources.ApplyResources(Me.cmbZone, "cmbZone")
        Me.cmbZone.Name = "cmbZone"
        '
        'cmbCategory
        '
        Me.cmbCategory.AutoComplete = True
        Me.cmbCategory.AutoDropdown = False
        Me.cmbCategory.BackColorEven = System.Drawing.Color.White
        Me.cmbCategory.BackColorOdd = System.Drawing.Color.White
        Me.cmbCategory.ColumnNames = "Name"
        Me.cmbCategory.ColumnWidthDefault = 75
        Me.cmbCategory.ColumnWidths = "280"
        Me.cmbCategory.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.LinkedColumnIndex = 0
        Me.cmbCategory.LinkedTextBox = Nothing
        resources.ApplyResources(Me.cmbCategory, "cmbCategory")
        Me.cmbCategory.Name = "cmbCategory"
        '
        'cmbCallType
        '
        Me.cmbCallType.AutoComplete = True
        Me.cmbCallType.AutoDropdown = False
        Me.cmbCallType.BackColorEven = System.Drawing.Color.White
        Me.cmbCallType.BackColorOdd = System.Drawing.Color.White
        Me.cmbCallType.ColumnNames = "Name"
        Me.cmbCallType.ColumnWidthDefault = 75
        Me.cmbCallType.ColumnWidths = "280"
        Me.cmbCallType.DataBindings.Add(New System.Windows.Forms.Binding("SelectedValue", Me.DataItem, "CallType", True))
        Me.cmbCallType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawVariable
        Me.cmbCallType.FormattingEnabled = True
        Me.cmbCallType.LinkedColumnIndex = 0
        Me.cmbCallType.LinkedTextBox = Nothing
        resources.ApplyResources(Me.cmbCallType, "cmbCallType")
        Me.cmbCallType.Name = "cmbCallType"
        '
        'ErrorMessage
        '
        Me.ErrorMessage.ContainerControl = Me
        '
        'frmTelephone
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.cmbCallType)
        Me.Controls.Add(Me.cmbCategory)
        Me.Controls.Add(Me.cmbZone)
        Me.Controls.Add(Me.LinkLabel1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtCode)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTelephone"
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorMessage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataItem As System.Windows.Forms.BindingSource
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents cmbZone As QuataRo.Shared.Components.MultiColumnComboBox
    Friend WithEvents cmbCategory As QuataRo.Shared.Components.MultiColumnComboBox
    Friend WithEvents cmbCallType As QuataRo.Shared.Components.MultiColumnComboBox
    Friend WithEvents ErrorMessage As System.Windows.Forms.ErrorProvider
End Class
