Imports System.ComponentModel
Imports System.IO

Namespace tsDBUpgrade

    ''' <summary>
    ''' Applies the steps that the database lacks, one by one, and shows the progress.
    ''' </summary>
    Public Class Form1

        Public dbu As ObnerenDbUpdate

        Private Sub Form1_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
            Dim steps As List(Of String) = dbu.GetPendingSteps()
            prgSteps.Maximum = steps.Count
            cmdClose.Enabled = False
            UpgradeWorker.RunWorkerAsync(steps)
        End Sub

        Private Sub UpgradeWorker_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs) Handles UpgradeWorker.DoWork
            Dim steps = DirectCast(e.Argument, List(Of String))
            For i As Integer = 0 To steps.Count - 1
                UpgradeWorker.ReportProgress(i, Path.GetFileNameWithoutExtension(steps(i)))
                dbu.ApplyStep(steps(i))
            Next
            UpgradeWorker.ReportProgress(steps.Count, Nothing)
        End Sub

        Private Sub UpgradeWorker_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs) Handles UpgradeWorker.ProgressChanged
            prgSteps.Value = e.ProgressPercentage
            If e.UserState IsNot Nothing Then lblStatus.Text = String.Format("Applying step {0}...", e.UserState)
        End Sub

        Private Sub UpgradeWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs) Handles UpgradeWorker.RunWorkerCompleted
            cmdClose.Enabled = True
            If e.Error IsNot Nothing Then
                lblStatus.Text = String.Format(Tools.msg013, e.Error.Message)
                Me.DialogResult = DialogResult.Abort
                MsgBox(lblStatus.Text, MsgBoxStyle.Exclamation)
            Else
                lblStatus.Text = String.Format("The database has been upgraded to version {0}.", dbu.GetVersion())
            End If
        End Sub

        Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
            Me.Close()
        End Sub
    End Class

End Namespace
