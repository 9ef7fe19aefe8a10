Namespace tsDBUpgrade

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class Form1
        Inherits System.Windows.Forms.Form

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

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.lblStatus = New System.Windows.Forms.Label()
            Me.prgSteps = New System.Windows.Forms.ProgressBar()
            Me.cmdClose = New System.Windows.Forms.Button()
            Me.UpgradeWorker = New System.ComponentModel.BackgroundWorker()
            Me.SuspendLayout()
            '
            'lblStatus
            '
            Me.lblStatus.AutoEllipsis = True
            Me.lblStatus.Location = New System.Drawing.Point(12, 9)
            Me.lblStatus.Name = "lblStatus"
            Me.lblStatus.Size = New System.Drawing.Size(376, 36)
            Me.lblStatus.TabIndex = 0
            '
            'prgSteps
            '
            Me.prgSteps.Location = New System.Drawing.Point(12, 48)
            Me.prgSteps.Name = "prgSteps"
            Me.prgSteps.Size = New System.Drawing.Size(376, 20)
            Me.prgSteps.TabIndex = 1
            '
            'cmdClose
            '
            Me.cmdClose.Location = New System.Drawing.Point(313, 78)
            Me.cmdClose.Name = "cmdClose"
            Me.cmdClose.Size = New System.Drawing.Size(75, 23)
            Me.cmdClose.TabIndex = 2
            Me.cmdClose.Text = "Close"
            Me.cmdClose.UseVisualStyleBackColor = True
            '
            'UpgradeWorker
            '
            Me.UpgradeWorker.WorkerReportsProgress = True
            '
            'Form1
            '
            Me.AcceptButton = Me.cmdClose
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(400, 111)
            Me.ControlBox = False
            Me.Controls.Add(Me.lblStatus)
            Me.Controls.Add(Me.prgSteps)
            Me.Controls.Add(Me.cmdClose)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "Form1"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "Obneren database upgrade"
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents lblStatus As System.Windows.Forms.Label
        Friend WithEvents prgSteps As System.Windows.Forms.ProgressBar
        Friend WithEvents cmdClose As System.Windows.Forms.Button
        Friend WithEvents UpgradeWorker As System.ComponentModel.BackgroundWorker
    End Class

End Namespace
