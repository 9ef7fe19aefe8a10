Imports System.IO

''' <summary>
''' 004's install job: frmRestoreStatus restores the clean backup that the build made beside
''' tsDBInstall.exe, the way modMain starts it after the connect dialog.
''' </summary>
Public Class RestoreTests

    ' The folder of tsDBInstall.exe as the build leaves it (the clean backup lies there).
    Private Shared ReadOnly ExeFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../004_My/src/bin/Debug"))

    Private Shared Function OpenMaster(Optional ByVal database As String = "master") As SqlConnection
        Dim cn As New SqlConnection(New SqlConnectionStringBuilder With {.DataSource = UiDriver.ServerName, .InitialCatalog = database,
                                                                         .UserID = UiDriver.Login, .Password = UiDriver.Password}.ConnectionString)
        cn.Open()
        Return cn
    End Function

    ''' <summary>Runs frmRestoreStatus as modMain does and returns its result and the message shown.</summary>
    Private Shared Function Restore(ByVal cn As SqlConnection, ByVal database As String, ByVal backup As String, ByRef message As String, ByRef progress As Integer) As DialogResult
        Dim result As DialogResult
        Dim shown As String = Nothing
        Dim reached As Integer
        Dim form As frmRestoreStatus = Nothing
        Dim settings As New SqlConnectionStringBuilder(cn.ConnectionString) With {.InitialCatalog = database}
        Dim folder As String = Path.Combine(Path.GetTempPath(), "dbinstall-tests")
        Directory.CreateDirectory(folder)
        ' Files left by an earlier run belong to no database and would block the restore.
        For Each stale In Directory.GetFiles(folder, database & "*")
            File.Delete(stale)
        Next
        UiDriver.Run(Sub()
                         form = New frmRestoreStatus With {.ActiveConnection = cn, .ConnectionSettings = settings, .DataPartitionName = database,
                                                           .LogPartitionName = String.Concat(database, "_log"), .DirectoryName = folder}
                         form.BackupItems.Add(backup)
                         result = form.StartProcess()
                     End Sub,
                     Sub()
                         Dim box = UiDriver.MessageBoxForm()
                         If box IsNot Nothing Then
                             shown = UiDriver.MessageBoxText(box)
                             reached = DirectCast(UiDriver.FindControl(form, "OperationProgress"), ProgressBar).Value
                             box.Close()
                         End If
                     End Sub, 120)
        message = shown
        progress = reached
        Return result
    End Function

    <Fact>
    Public Sub RestoresTheCleanDatabaseWithProgress()
        Using cn = OpenMaster()
            Try
                Call New SqlCommand("DROP DATABASE Obneren", cn).ExecuteNonQuery()
            Catch ex As SqlException
            End Try
            Call New SqlCommand("EXEC sp_configure 'show advanced options', 1" & vbCrLf & "RECONFIGURE" & vbCrLf &
                                "EXEC sp_configure 'Ole Automation Procedures', 0" & vbCrLf & "RECONFIGURE", cn).ExecuteNonQuery()
            Dim message As String = Nothing, progress As Integer
            ' The backup path as modMain builds it.
            Dim result = Restore(cn, "Obneren", IO.Path.Combine(ExeFolder, "Database\" & "Obneren".ToLower & "_clear.bak"), message, progress)

            Assert.True(result = DialogResult.OK, message)
            Assert.Contains("installed successfully", message)
            Assert.Equal(100, progress)
            Dim lastStep = Directory.GetFiles(Path.Combine(ExeFolder, "../../../../Database/Obneren"), "*.sql").Select(Function(f) CInt(Path.GetFileName(f).Substring(0, 3))).Max
            Using rd = New SqlCommand("EXEC sp_configure 'Ole Automation Procedures'", cn).ExecuteReader()
                Assert.True(rd.Read())
                Assert.Equal(1, CInt(rd("run_value")))
            End Using
            Using db = OpenMaster("Obneren")
                Assert.Equal(lastStep, CInt(New SqlCommand("SELECT Version FROM DatabaseVersion", db).ExecuteScalar()))
                Assert.Equal(0, CInt(New SqlCommand("SELECT COUNT(*) FROM viCalls", db).ExecuteScalar()))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub MissingBackupFileShowsTheServerError()
        Using cn = OpenMaster()
            Dim missing = IO.Path.Combine(ExeFolder, "Database\" & "nothere_clear.bak")
            Dim message As String = Nothing, progress As Integer
            Dim result = Restore(cn, "nothere", missing, message, progress)

            Assert.Equal(DialogResult.Retry, result)
            Assert.Contains("Restoring the database failed on file " & missing, message)
            Assert.Contains("nothere_clear.bak", message.Substring(message.IndexOf(vbCrLf)))
        End Using
    End Sub
End Class
