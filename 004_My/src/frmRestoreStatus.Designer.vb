<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRestoreStatus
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRestoreStatus))
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.pnlStatus = New System.Windows.Forms.Panel()
        Me.lblProgress2 = New System.Windows.Forms.Label()
        Me.OperationProgress = New System.Windows.Forms.ProgressBar()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.pnlStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblProgress
        '
        resources.ApplyResources(Me.lblProgress, "lblProgress")
        Me.lblProgress.AutoEllipsis = True
        Me.lblProgress.Name = "lblProgress"
        '
        'pnlStatus
        '
        resources.ApplyResources(Me.pnlStatus, "pnlStatus")
        Me.pnlStatus.Controls.Add(Me.lblProgress2)
        Me.pnlStatus.Controls.Add(Me.lblProgress)
        Me.pnlStatus.Name = "pnlStatus"
        '
        'lblProgress2
        '
        resources.ApplyResources(Me.lblProgress2, "lblProgress2")
        Me.lblProgress2.AutoEllipsis = True
        Me.lblProgress2.Name = "lblProgress2"
        '
        'OperationProgress
        '
        resources.ApplyResources(Me.OperationProgress, "OperationProgress")
        Me.OperationProgress.Name = "OperationProgress"
        Me.OperationProgress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'lblStatus
        '
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.AutoEllipsis = True
        Me.lblStatus.Name = "lblStatus"
        '
        'frmRestoreStatus
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.OperationProgress)
        Me.Controls.Add(Me.pnlStatus)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmRestoreStatus"
        Me.pnlStatus.ResumeLayout(False)
        Me.pnlStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents pnlStatus As System.Windows.Forms.Panel
    Friend WithEvents lblProgress2 As System.Windows.Forms.Label
    Friend WithEvents OperationProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
