<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.progress = New System.Windows.Forms.ProgressBar()
        Me.WorkThread = New System.ComponentModel.BackgroundWorker()
        Me.lblStatusDescr = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'progress
        '
        Me.progress.AccessibleDescription = Nothing
        Me.progress.AccessibleName = Nothing
        resources.ApplyResources(Me.progress, "progress")
        Me.progress.BackgroundImage = Nothing
        Me.progress.Font = Nothing
        Me.progress.Name = "progress"
        Me.progress.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'WorkThread
        '
        '
        'lblStatusDescr
        '
        Me.lblStatusDescr.AccessibleDescription = Nothing
        Me.lblStatusDescr.AccessibleName = Nothing
        resources.ApplyResources(Me.lblStatusDescr, "lblStatusDescr")
        Me.lblStatusDescr.Font = Nothing
        Me.lblStatusDescr.Name = "lblStatusDescr"
        '
        'lblStatus
        '
        Me.lblStatus.AccessibleDescription = Nothing
        Me.lblStatus.AccessibleName = Nothing
        resources.ApplyResources(Me.lblStatus, "lblStatus")
        Me.lblStatus.Font = Nothing
        Me.lblStatus.Name = "lblStatus"
        '
        'frmMain
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.lblStatusDescr)
        Me.Controls.Add(Me.progress)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents progress As System.Windows.Forms.ProgressBar
    Friend WithEvents WorkThread As System.ComponentModel.BackgroundWorker
    Friend WithEvents lblStatusDescr As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label

End Class
