''' <summary>
''' Obneren on the SQL Server stand-in for the tests that need it (compiled into each of them as a linked file).
''' </summary>
Friend Module ObnerenDatabase

    ''' <summary>
    ''' Makes Obneren on the server if it is missing and applies the schema steps it lacks, recording each as the
    ''' upgrade (013) does.
    ''' </summary>
    Friend Sub EnsureDatabase(ByVal server As String)
        Dim repoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))
        Using cn As New SqlConnection("Data Source=" & server & ";Initial Catalog=master;User ID=sa;Password=StandIn#2026")
            cn.Open()
            If IsDBNull(New SqlCommand("SELECT DB_ID('Obneren')", cn).ExecuteScalar()) Then
                Call New SqlCommand("CREATE DATABASE Obneren", cn).ExecuteNonQuery()
            End If
            cn.ChangeDatabase("Obneren")
            Dim version As Integer = 0
            Try
                Dim v As Object = New SqlCommand("SELECT MAX(Version) FROM DatabaseVersion", cn).ExecuteScalar()
                If Not IsDBNull(v) Then version = CInt(v)
            Catch ex As SqlException
            End Try
            For Each stepFile As String In Directory.GetFiles(Path.Combine(repoRoot, "Database", "Obneren"), "???_*.sql").OrderBy(Function(f) Path.GetFileName(f), StringComparer.Ordinal)
                Dim stepNo As Integer = CInt(Path.GetFileName(stepFile).Substring(0, 3))
                If stepNo <= version Then Continue For
                For Each batch As String In Text.RegularExpressions.Regex.Split(File.ReadAllText(stepFile), "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If batch.Trim.Length > 0 Then Call New SqlCommand(batch, cn).ExecuteNonQuery()
                Next
                Using cmd As New SqlCommand("DELETE FROM DatabaseVersion" & vbCrLf & "INSERT INTO DatabaseVersion (Version) VALUES (@Version)", cn)
                    cmd.Parameters.AddWithValue("@Version", stepNo)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    ''' <summary>Runs an INSERT (values as @p0, @p1, ...) and returns the identity it made.</summary>
    Friend Function Insert(ByVal cn As SqlConnection, ByVal sql As String, ParamArray values() As Object) As Integer
        Using cmd As New SqlCommand(sql & vbCrLf & "SELECT CAST(SCOPE_IDENTITY() AS int)", cn)
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function
End Module
