' Runs log commands and one rate list query against a caller-owned connection that must already be
' open. The insert and the existence check read their outcome from the first parameter after
' ExecuteNonQuery.
Imports tsAdmApplets.Obneren

Friend NotInheritable Class LogRepository

    Private m_conn As SqlClient.SqlConnection
    Private m_spList As SqlClient.SqlCommand = Nothing

    Public Sub New(ByVal oConnection As SqlClient.SqlConnection)
        m_conn = oConnection
    End Sub

    ''' <summary>
    ''' Shared and independent of the instance connection. The returned reader stays open, so the
    ''' caller must dispose it before using that connection again.
    ''' </summary>
    Public Shared Function GetReader(ByVal oConn As SqlClient.SqlConnection) As SqlClient.SqlDataReader
        Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("CurrencyRates_GetList", oConn) With {.CommandType = CommandType.StoredProcedure}
        Return cmd.ExecuteReader()
    End Function

    Public Function InsertLogEntry(ByVal LogDate As Date, ByVal TypeID As Integer, ByVal Description As String, ByVal Details As String, ByVal SourceID As Integer) As Boolean
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, StringResolver.DecodeString(1237699284), True)
        With cmd
            .Parameters("@Date").Value = LogDate
            .Parameters(StringResolver.DecodeString(1237699262)).Value = TypeID
            .Parameters("@Description").Value = Description
            .Parameters(StringResolver.DecodeString(1237699242)).Value = Details
            .Parameters(StringResolver.DecodeString(1237699226)).Value = SourceID
            .ExecuteNonQuery()
            ' Any positive first-parameter value means the entry was written.
            Return CType(.Parameters(0).Value, Integer) > 0
        End With
    End Function

    Public Function CheckEntryExists(ByVal ID As Integer, ByVal Description As String) As Boolean
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, StringResolver.DecodeString(1237699220), True)
        With cmd
            .Parameters("@ID").Value = ID
            .Parameters("@Description").Value = Description
            .ExecuteNonQuery()
            ' Any non-zero first-parameter value, negative included, counts as an existing entry.
            Return Not (CType(.Parameters(0).Value, Integer) = 0)
        End With
    End Function

    Public Sub PurgeLog()
        ' No CommandType is set, so the decoded text runs as plain command text with no
        ' parameters.
        Dim cmd As New SqlClient.SqlCommand(StringResolver.DecodeString(1237699197), m_conn)
        cmd.ExecuteNonQuery()
    End Sub

End Class
