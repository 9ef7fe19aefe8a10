''' <summary>
''' Obneren on the SQL Server stand-in for the tests that need it (compiled into each of them as a linked file).
''' </summary>
Friend Module ObnerenDatabase

    ''' <summary>
    ''' Makes Obneren on the server if it is missing and applies the schema steps it lacks with the upgrade's own
    ''' engine (013's ObnerenDbUpdate; the build copies its steps beside the test).
    ''' </summary>
    Friend Sub EnsureDatabase(ByVal server As String)
        Using cn As New SqlConnection("Data Source=" & server & ";Initial Catalog=master;User ID=sa;Password=StandIn#2026")
            cn.Open()
            If IsDBNull(New SqlCommand("SELECT DB_ID('Obneren')", cn).ExecuteScalar()) Then
                Call New SqlCommand("CREATE DATABASE Obneren", cn).ExecuteNonQuery()
            End If
            cn.ChangeDatabase("Obneren")
            Dim dbu As New tsDBUpgrade.ObnerenDbUpdate
            dbu.InitCN(cn)
            For Each stepFile As String In dbu.GetPendingSteps()
                dbu.ApplyStep(stepFile)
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
