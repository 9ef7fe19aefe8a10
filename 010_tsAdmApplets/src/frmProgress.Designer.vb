<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProgress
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProgress))
        Me.Message = New System.Windows.Forms.Label
        Me.EventLog1 = New System.Diagnostics.EventLog
        Me.ProgressMain = New QuataRo.Shared.Components.UI.Windows7ProgressBar
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Message
        '
        resources.ApplyResources(Me.Message, "Message")
        Me.Message.Name = "Message"
        '
        'EventLog1
        '
        Me.EventLog1.SynchronizingObject = Me
        '
        'ProgressMain
        '
        resources.ApplyResources(Me.ProgressMain, "ProgressMain")
        Me.ProgressMain.ContainerControl = Me
        Me.ProgressMain.Name = "ProgressMain"
        Me.ProgressMain.ShowInTaskbar = True
        Me.ProgressMain.State = QuataRo.Shared.Components.UI.ProgressBarState.Normal
        Me.ProgressMain.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'frmProgress
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ControlBox = False
        Me.Controls.Add(Me.ProgressMain)
        Me.Controls.Add(Me.Message)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmProgress"
        CType(Me.EventLog1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Message As System.Windows.Forms.Label
    Friend WithEvents EventLog1 As System.Diagnostics.EventLog
    Friend WithEvents ProgressMain As QuataRo.Shared.Components.UI.Windows7ProgressBar
End Class
