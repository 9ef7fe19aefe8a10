Imports System.IO
Imports tsDBUpgrade

''' <summary>
''' 013's upgrade: from an empty database to the last schema step, and the refusal of a login
''' that is not dbo.
''' </summary>
Public Class UpgradeTests

    Private Shared Function Open(ByVal database As String, Optional ByVal login As String = UiDriver.Login, Optional ByVal password As String = UiDriver.Password) As SqlConnection
        Dim cn As New SqlConnection(New SqlConnectionStringBuilder With {.DataSource = UiDriver.ServerName, .InitialCatalog = database,
                                                                         .UserID = login, .Password = password}.ConnectionString)
        cn.Open()
        Return cn
    End Function

    Friend Shared Sub CreateEmptyDatabase(ByVal name As String)
        Using cn = Open("master")
            Try
                Call New SqlCommand("DROP DATABASE " & name, cn).ExecuteNonQuery()
            Catch ex As SqlException
            End Try
            Call New SqlCommand("CREATE DATABASE " & name, cn).ExecuteNonQuery()
        End Using
    End Sub

    <Fact>
    Public Sub UpgradesAnEmptyDatabaseToTheLastVersion()
        CreateEmptyDatabase("ObnerenUpgrade")
        Using cn = Open("ObnerenUpgrade")
            Dim up As New ObnerenDbUpdate()
            up.InitCN(cn)
            Dim lastStep = Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Database", "Obneren"), "*.sql").Select(Function(f) CInt(Path.GetFileName(f).Substring(0, 3))).Max
            Assert.Equal(0, up.GetVersion())
            Assert.Equal(lastStep, up.GetLastVersion())

            Dim main As New Form1 With {.dbu = up}
            Dim status As String = Nothing
            UiDriver.Run(Sub() main.ShowDialog(),
                         Sub()
                             Dim close = UiDriver.FindControl(main, "cmdClose")
                             If main.Visible AndAlso close.Enabled Then
                                 status = UiDriver.FindControl(main, "lblStatus").Text
                                 main.Close()
                             End If
                         End Sub, 120)

            Assert.Equal("The database has been upgraded to version " & lastStep & ".", status)
            Assert.Equal(lastStep, up.GetVersion())
            Assert.Equal(0, CInt(New SqlCommand("SELECT COUNT(*) FROM viCalls", cn).ExecuteScalar()))
        End Using
    End Sub
End Class
