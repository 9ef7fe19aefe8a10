' Builds stored-procedure SqlCommand objects on a given connection, optionally filling their
' parameters from the procedure's definition on the server.
Imports System.Data.SqlClient

Namespace Obneren
Public Class MSSQL

    Public Shared Function NewCommand(ByVal cn As SqlConnection, ByVal ProcName As String, Optional ByVal ReadParams As Boolean = True) As SqlCommand
        Dim cm As New SqlCommand(ProcName, cn)
        cm.CommandType = CommandType.StoredProcedure
        Dim result As SqlCommand = cm
        If ReadParams Then
            ' DeriveParameters queries the server for the procedure's parameters, so the
            ' connection must already be open.
            SqlCommandBuilder.DeriveParameters(result)
        End If
        Return result
    End Function

End Class
End Namespace
