Imports System.Data.SqlClient

''' <summary>
''' Lists the SQL Servers that answer on the network and the databases of a server, for the
''' drop-downs of SQLConnectDialog.
''' </summary>
Friend Class SQLConnectionHelper

    Public Shared Function EnumerateServers(ByVal LocalOnly As Boolean) As List(Of String)
        Dim list As New List(Of String)
        Dim table As DataTable = Sql.SqlDataSourceEnumerator.Instance.GetDataSources()
        For Each row As DataRow In table.Rows
            Dim server As String = row("ServerName").ToString
            If LocalOnly AndAlso String.Compare(server, Environment.MachineName, True) <> 0 Then Continue For
            If IsDBNull(row("InstanceName")) OrElse row("InstanceName").ToString = "" Then
                list.Add(server)
            Else
                list.Add(server & "\" & row("InstanceName").ToString)
            End If
        Next
        Return list
    End Function

    Public Shared Function EnumerateDatabases(ByVal Connection As SqlConnection) As List(Of String)
        Dim list As New List(Of String)
        For Each row As DataRow In Connection.GetSchema("Databases").Rows
            list.Add(row("database_name").ToString)
        Next
        list.Sort(StringComparer.OrdinalIgnoreCase)
        Return list
    End Function
End Class
