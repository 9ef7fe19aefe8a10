<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Toolbar
    Inherits System.Windows.Forms.UserControl

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents tsMain As System.Windows.Forms.ToolStrip
    Friend WithEvents tmrToolbarPress As System.Windows.Forms.Timer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tsMain = New System.Windows.Forms.ToolStrip
        Me.tmrToolbarPress = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'tsMain
        '
        Me.tsMain.Location = New System.Drawing.Point(0, 0)
        Me.tsMain.Name = "tsMain"
        Me.tsMain.Size = New System.Drawing.Size(374, 25)
        Me.tsMain.TabIndex = 0
        Me.tsMain.Text = "ToolStrip1"
        '
        'tmrToolbarPress
        '
        Me.tmrToolbarPress.Interval = 1
        '
        'Toolbar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tsMain)
        Me.Name = "Toolbar"
        Me.Size = New System.Drawing.Size(374, 163)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
