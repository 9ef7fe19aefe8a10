Imports System.Data.Common
Imports System.Data.SqlClient

''' <summary>
''' Turns an ADO (OLE DB) connection string into one SqlConnection takes, and back.
''' </summary>
Friend NotInheritable Class ConnectionStringConverter

    ''' <summary>The database drivers, in the order SQLLogin's driver list shows them.</summary>
    Public Enum enumDatabaseDriver
        SqlServer = 0
        SqlServerCompact = 1
        Firebird = 2
    End Enum

    Private Shared ReadOnly Providers() As String = {"SQLOLEDB", "Microsoft.SQLSERVER.CE.OLEDB.3.5", "LCPI.IBProvider.3"}

    ''' <summary>
    ''' Drops the OLE DB provider and every other keyword SqlConnection does not know; a string
    ''' without a provider comes back as it was.
    ''' </summary>
    Public Shared Function AdoToNet(ByVal adoConnectionString As String) As String
        Dim ado As New DbConnectionStringBuilder() With {.ConnectionString = adoConnectionString}
        If Not ado.ContainsKey("Provider") Then Return adoConnectionString
        Dim net As New SqlConnectionStringBuilder()
        For Each key As String In ado.Keys
            If String.Equals(key, "Provider", StringComparison.OrdinalIgnoreCase) Then Continue For
            Try
                net(key) = ado(key)
            Catch ex As ArgumentException
                ' An OLE DB-only keyword.
            End Try
        Next
        Return net.ConnectionString
    End Function

    ''' <summary>
    ''' Puts the driver's OLE DB provider in front of the .NET connection string.
    ''' </summary>
    Public Shared Function NetToAdo(ByVal netConnectionString As String, ByVal driver As enumDatabaseDriver) As String
        Dim ado As New DbConnectionStringBuilder() With {.ConnectionString = netConnectionString}
        ado.Remove("Provider")
        Return "Provider=" & Providers(CInt(driver)) & ";" & ado.ConnectionString
    End Function

End Class
