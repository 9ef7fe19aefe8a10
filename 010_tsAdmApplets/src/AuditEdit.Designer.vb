<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AuditEdit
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.CommandLink1 = New QuataRo.Dialogs.vDialog.CommandLink
        Me.SuspendLayout()
        '
        'CommandLink1
        '
        Me.CommandLink1.Location = New System.Drawing.Point(18, 63)
        Me.CommandLink1.Name = StringResolver.DecodeString(1237674455)
        Me.CommandLink1.Size = New System.Drawing.Size(132, 59)
        Me.CommandLink1.TabIndex = 0
        Me.CommandLink1.Text = StringResolver.DecodeString(1237674455)
        '
        'AuditEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.CommandLink1)
        Me.Name = StringResolver.DecodeString(1237674436)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents CommandLink1 As QuataRo.Dialogs.vDialog.CommandLink

End Class
