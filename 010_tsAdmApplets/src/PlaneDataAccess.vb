' Shared helpers that each run a stored procedure through MSSQL.NewCommand on a connection the
' caller supplies. Each one fills named parameters, executes the command and returns a string, a
' flag or a list. The login-name read lets errors reach the caller. The save, delete and
' property-list methods catch every exception and report it only as False or as a short or empty
' list.
Imports tsAdmApplets.Obneren.DAL
Friend NotInheritable Class PlaneDataAccess
    ''' <summary>
    ''' Sends an empty login name and returns what the procedure leaves in that parameter after
    ''' execution. A DBNull result becomes an empty string through ToString.
    ''' </summary>
    Public Shared Function UpdateAndReturnOutput(ByVal cn As SqlClient.SqlConnection, ByVal accountName As String) As String
        Dim cmd As SqlClient.SqlCommand = tsAdmApplets.Obneren.MSSQL.NewCommand(cn, sa.User_GetLoginName, True)
        With cmd
            .Parameters(sa.PramName_AccountName).Value = accountName
            .Parameters(sa.PramName_LoginName).Value = String.Empty
            .ExecuteNonQuery()
            Return .Parameters(sa.PramName_LoginName).Value.ToString()
        End With
    End Function
    Public Shared Function SaveKeyValue(ByVal cn As SqlClient.SqlConnection, ByVal accountName As String, ByVal loginName As String) As Boolean
        Try
            Dim cmd As SqlClient.SqlCommand = tsAdmApplets.Obneren.MSSQL.NewCommand(cn, sa.User_SetLoginName, True)
            With cmd
                .Parameters(sa.PramName_AccountName).Value = accountName
                .Parameters(sa.PramName_LoginName).Value = loginName
                .ExecuteNonQuery()
            End With
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Rows read before a failure stay in the list, so an error partway through returns fewer
    ''' properties instead of raising an exception.
    ''' </summary>
    Public Shared Function GetDbProperties(ByVal cn As SqlClient.SqlConnection) As Generic.List(Of tsAdmApplets.Obneren.DAL.DbProperty)
        Dim result As New Generic.List(Of tsAdmApplets.Obneren.DAL.DbProperty)
        Try
            Dim cmd As SqlClient.SqlCommand = tsAdmApplets.Obneren.MSSQL.NewCommand(cn, sa.User_GetPropertyNames, True)
            With cmd
                Using m_Reader As SqlClient.SqlDataReader = .ExecuteReader()
                    Do While m_Reader.Read()
                        result.Add(New tsAdmApplets.Obneren.DAL.DbProperty(m_Reader))
                    Loop
                End Using
            End With
        Catch
        End Try
        Return result
    End Function
    ''' <summary>
    ''' True means only that execution raised no error, not that a matching row existed.
    ''' </summary>
    Public Shared Function DeleteRecord(ByVal cn As SqlClient.SqlConnection, ByVal accountName As String) As Boolean
        Try
            Dim cmd As SqlClient.SqlCommand = tsAdmApplets.Obneren.MSSQL.NewCommand(cn, sa.User_Delete, True)
            With cmd
                .Parameters(sa.PramName_AccountName).Value = accountName
                .ExecuteNonQuery()
            End With
            Return True
        Catch
            Return False
        End Try
    End Function
End Class
