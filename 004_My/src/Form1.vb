Imports System.Windows.Forms
Imports QuataRo.Dialogs
Imports QuataRo.Dialogs.SQLConnect
Imports System.Data.SqlClient
Imports System.Security
Imports System.IO


Public Class frmRestoreStatus

    Public Property ConnectionSettings As SqlConnectionStringBuilder
    Public Property ActiveConnection As SqlConnection
    Public Property DataPartitionName As String
    Public Property LogPartitionName As String
    Public Property ForceDatabaseName As Boolean = False
    Public Property DirectoryName As String = ""
    Public Property BackupItems As New List(Of String)

    Public Sub SetProcessingMode(ByVal IsProcessing As Boolean)
        OperationProgress.Visible = IsProcessing
        pnlStatus.Visible = IsProcessing
        lblStatus.Text = String.Format(My.Resources.SQLRestore.InstallingDatabase, ConnectionSettings.InitialCatalog)

        If IsProcessing = True Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
        End If
    End Sub

    Private Sub OnConnectionInfoMessage(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        Dim items As String() = Split(e.Message, vbCrLf)
        Invoke(Sub()
                   lblProgress2.Text = items(items.GetUpperBound(0))
                   Dim ival As Integer = CInt(Val(items(items.GetUpperBound(0))))
                   If (ival > 0 And ival <= 100) Then
                       OperationProgress.Style = ProgressBarStyle.Blocks
                       OperationProgress.Value = ival
                   Else
                       OperationProgress.Style = ProgressBarStyle.Marquee
                   End If

               End Sub)
    End Sub

    Public Function StartProcess() As DialogResult
        With ActiveConnection
            AddHandler .InfoMessage, AddressOf OnConnectionInfoMessage

            Dim state As New RestoreStateClass(New SqlCommand("", ActiveConnection), Me) With {.DataPartitionName = DataPartitionName, .LogPartitionName = LogPartitionName}
            state.BackupItems = BackupItems
            state.DatabaseName = ConnectionSettings.InitialCatalog
            state.DirectoryName = DirectoryName
            state.ForcePath = True
            SetProcessingMode(True)
            state.DoRestore()
            Return ShowDialog()
        End With
    End Function
End Class

Friend Class RestoreStateClass
    Public BackupItems As New List(Of String)
    Public CurrentIndex As Integer = 0
    Public Property DataPartitionName As String
    Public Property LogPartitionName As String
    Public DirectoryName As String
    Public Property ForcePath As Boolean = False
    Public DatabaseName As String = ""
    Private cmd As SqlCommand
    Public frmUI As frmRestoreStatus

    Public Sub New(ByVal cmd As SqlCommand, ByVal frm As frmRestoreStatus)
        Me.cmd = cmd
        Me.frmUI = frm
    End Sub

    Public Sub DoRestore()
        If BackupItems.Count > CurrentIndex Then

            Dim item As String = BackupItems.Item(CurrentIndex)
            If frmUI.InvokeRequired Then
                frmUI.Invoke(Sub()
                                 frmUI.lblProgress.Text = String.Format(My.Resources.SQLRestore.FileProgress, IO.Path.GetFileName(item))
                                 frmUI.lblProgress2.Text = String.Empty
                             End Sub)
            Else
                frmUI.lblProgress.Text = String.Format(My.Resources.SQLRestore.FileProgress, IO.Path.GetFileName(item))
                frmUI.lblProgress2.Text = String.Empty
            End If

            cmd.CommandTimeout = 0
            cmd.Parameters.Clear()
            cmd.Parameters.AddWithValue("@BackupFile", item)
            cmd.Parameters.AddWithValue("@DatabaseName", DatabaseName)
            If ForcePath Then
                cmd.Parameters.AddWithValue("@DataPartitionName", DataPartitionName)
                cmd.Parameters.AddWithValue("@DataFile", IO.Path.Combine(DirectoryName, DatabaseName & ".mdf"))
                cmd.Parameters.AddWithValue("@LogPartitionName", LogPartitionName)
                cmd.Parameters.AddWithValue("@LogFile", IO.Path.Combine(DirectoryName, DatabaseName & "_log.ldf"))
            End If
            cmd.CommandText = String.Format("RESTORE DATABASE @DatabaseName FROM  DISK = @BackupFile WITH  FILE = 1, {1}  {0}  STATS = 10",
                                             If(CurrentIndex < BackupItems.Count - 1, "NORECOVERY,", ""),
                                             If(Not ForcePath, "", " MOVE @DataPartitionName TO @DataFile,  MOVE @LogPartitionName TO @LogFile,"))
            cmd.BeginExecuteReader(New System.AsyncCallback(AddressOf OnExecuteComplete), Me)
        End If
    End Sub

    Private Sub OnExecuteComplete(ByVal Ar As System.IAsyncResult)
        Try
            Using rdr As SqlDataReader = cmd.EndExecuteReader(Ar)

            End Using
        Catch ex As Exception
            frmUI.Invoke(Sub()
                             MsgBox(String.Format(My.Resources.SQLRestore.RestoreDatabaseFailedOnFile, BackupItems(CurrentIndex), vbCrLf, ex.Message), MsgBoxStyle.Exclamation, Nothing)
                             frmUI.DialogResult = DialogResult.Retry
                             frmUI.Close()
                         End Sub)

            Exit Sub
        End Try
        CurrentIndex += 1
        If CurrentIndex >= BackupItems.Count Then

            Try
                If DatabaseName = "Obneren" Then
                    Dim cmd As New SqlCommand(String.Format("USE [master]", DatabaseName), Me.cmd.Connection)
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "exec sp_configure 'show advanced options', 1"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "RECONFIGURE"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "exec sp_configure 'Ole Automation Procedures', 1"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "RECONFIGURE"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = ("" & "GRANT EXECUTE ON [sp_OACreate] TO [public]" & vbCrLf &
                                       "GRANT EXECUTE ON [sp_OAMethod] TO [public]" & vbCrLf &
                                       "GRANT EXECUTE ON [sp_OADestroy] TO [public]")
                    cmd.ExecuteNonQuery()
                End If

            Catch : End Try
            frmUI.Invoke(Sub()
                             frmUI.lblProgress2.Text = ""
                             MsgBox(My.Resources.SQLRestore.DatabaseRestoreCompletedSuccessfully, MsgBoxStyle.Information, Nothing)
                             frmUI.DialogResult = DialogResult.OK
                             frmUI.Close()
                         End Sub)
        Else
            DoRestore()
        End If
    End Sub
End Class
