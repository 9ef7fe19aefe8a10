Option Strict Off
Option Explicit On
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Menubar
	Inherits System.Windows.Forms.UserControl
#Region "Windows Form Designer generated code "
	'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	Friend WithEvents tsMenu As System.Windows.Forms.MenuStrip
	Friend WithEvents MenuContext As System.Windows.Forms.ContextMenuStrip
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tsMenu = New System.Windows.Forms.MenuStrip
        Me.MenuContext = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'tsMenu
        '
        Me.tsMenu.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.tsMenu.Location = New System.Drawing.Point(0, 0)
        Me.tsMenu.Name = "tsMenu"
        Me.tsMenu.Size = New System.Drawing.Size(150, 24)
        Me.tsMenu.TabIndex = 0
        Me.tsMenu.Text = "MenuStrip1"
        '
        'MenuContext
        '
        Me.MenuContext.Name = "MenuContext"
        Me.MenuContext.Size = New System.Drawing.Size(61, 4)
        '
        'Menubar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tsMenu)
        Me.DoubleBuffered = True
        Me.Name = "Menubar"
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub
#End Region 
End Class
