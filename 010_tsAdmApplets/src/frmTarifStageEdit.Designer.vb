<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTarifStageEdit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTarifStageEdit))
        Me.pnlProcessControl = New System.Windows.Forms.TableLayoutPanel()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.DataItem = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblRate = New System.Windows.Forms.Label()
        Me.txtAmount = New System.Windows.Forms.TextBox()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.txtFactor = New System.Windows.Forms.TextBox()
        Me.pnlProcessControl.SuspendLayout()
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'DataItem
        '
        Me.DataItem.DataSource = GetType(tsAdmApplets.Obneren.DAL.TarifStage)
        '
        'lblRate
        '
        resources.ApplyResources(Me.lblRate, "lblRate")
        Me.lblRate.Name = "lblRate"
        '
        'txtAmount
        '
        resources.ApplyResources(Me.txtAmount, "txtAmount")
        Me.txtAmount.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Amount", True))
        Me.txtAmount.Name = "txtAmount"
        '
        'lblFrom
        '
        resources.ApplyResources(Me.lblFrom, "lblFrom")
        Me.lblFrom.Name = "lblFrom"
        '
        'txtFactor
        '
        resources.ApplyResources(Me.txtFactor, "txtFactor")
        Me.txtFactor.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DataItem, "Factor", True))
        Me.txtFactor.Name = "txtFactor"
        '
        'frmTarifStageEdit
        '
        Me.AcceptButton = Me.cmdOK
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.cmdCancel
        Me.Controls.Add(Me.lblFrom)
        Me.Controls.Add(Me.txtFactor)
        Me.Controls.Add(Me.lblRate)
        Me.Controls.Add(Me.txtAmount)
        Me.Controls.Add(Me.pnlProcessControl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTarifStageEdit"
        Me.pnlProcessControl.ResumeLayout(False)
        CType(Me.DataItem, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlProcessControl As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents DataItem As System.Windows.Forms.BindingSource
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents txtAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents txtFactor As System.Windows.Forms.TextBox
End Class
