Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions

Namespace tsDBUpgrade

    ''' <summary>
    ''' Brings the Obneren database up to the last schema step shipped. The steps are the files
    ''' Database\Obneren\NNN_name.sql beside the exe, applied in order; the table DatabaseVersion
    ''' (created by step 001) holds the number of the last step applied.
    ''' </summary>
    Public Class ObnerenDbUpdate

        Private cn As SqlConnection

        Public Sub InitCN(ByVal Connection As SqlConnection)
            cn = Connection
        End Sub

        ''' <summary>
        ''' The step the database is at; 0 for a database without the version record.
        ''' </summary>
        Public Function GetVersion() As Integer
            Try
                Dim value As Object = New SqlCommand("SELECT MAX(Version) FROM DatabaseVersion", cn).ExecuteScalar()
                Return If(IsDBNull(value) OrElse value Is Nothing, 0, CInt(value))
            Catch ex As SqlException When ex.Number = 208
                ' Invalid object name: the database has no schema yet.
                Return 0
            End Try
        End Function

        Public Function GetLastVersion() As Integer
            Dim steps = GetSteps()
            Return If(steps.Count = 0, 0, StepNumber(steps.Last))
        End Function

        ''' <summary>
        ''' The step files that the database lacks, in order.
        ''' </summary>
        Public Function GetPendingSteps() As List(Of String)
            Dim version As Integer = GetVersion()
            Return GetSteps().Where(Function(f) StepNumber(f) > version).ToList
        End Function

        ''' <summary>
        ''' Runs one step file batch by batch (batches are separated by GO lines) and records its
        ''' number as the version reached.
        ''' </summary>
        Public Sub ApplyStep(ByVal FileName As String)
            For Each batch As String In Regex.Split(File.ReadAllText(FileName), "^\s*GO\s*$", RegexOptions.Multiline Or RegexOptions.IgnoreCase)
                If batch.Trim.Length > 0 Then
                    Using cmd As New SqlCommand(batch, cn) With {.CommandTimeout = 0}
                        cmd.ExecuteNonQuery()
                    End Using
                End If
            Next
            Using cmd As New SqlCommand("DELETE FROM DatabaseVersion" & vbCrLf & "INSERT INTO DatabaseVersion (Version) VALUES (@Version)", cn)
                cmd.Parameters.AddWithValue("@Version", StepNumber(FileName))
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Private Shared Function GetSteps() As List(Of String)
            Dim folder As String = Path.Combine(Path.GetDirectoryName(New Uri(GetType(ObnerenDbUpdate).Assembly.CodeBase).LocalPath), "Database", "Obneren")
            Return Directory.GetFiles(folder, "*.sql").Where(Function(f) Regex.IsMatch(Path.GetFileName(f), "^\d{3}_")).
                OrderBy(Function(f) Path.GetFileName(f), StringComparer.Ordinal).ToList
        End Function

        Public Shared Function StepNumber(ByVal FileName As String) As Integer
            Return CInt(Path.GetFileName(FileName).Substring(0, 3))
        End Function
    End Class

End Namespace
