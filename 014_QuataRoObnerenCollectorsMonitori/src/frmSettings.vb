''' <summary>The monitor's settings dialog: the UDP port the collectors send their heartbeats to.</summary>
Friend Class frmSettings
    Private CurrentSettings As New Settings

    Private Sub frmSettings_Load(sender As Object, e As EventArgs) Handles Me.Load
        SettingsBindingSource.DataSource = CurrentSettings
    End Sub

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        SettingsBindingSource.EndEdit()
        CurrentSettings.Save()
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
