' Reads and writes IP network records through stored procedures on a connection supplied by the
' caller. Each method gets a command from MSSQL.NewCommand and fills its parameters by name. After
' the command runs, the method reads the first parameter in the collection as an integer: the new
' id for create, and a greater-than-zero success check for delete and update. Read methods build
' an IPNetwork from each row through its reader constructor.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class IpNetworkRepository

    ''' <summary>
    ''' The class neither opens nor closes this connection; it uses it for every command it builds.
    ''' </summary>
    Private _connection As SqlConnection

    Public Sub New(ByVal connection As SqlConnection)
        _connection = connection
    End Sub

    Public Function CreateNetwork(ByVal parentId As Integer, ByVal network As String, ByVal mask As String, ByVal description As String, ByVal categoryId As Integer, ByVal zoneId As Integer) As Integer
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237700372), True)
        With cmd
            ' Indexing by name throws if NewCommand did not put a parameter with that name into
            ' the collection.
            .Parameters(StringResolver.DecodeString(1237655454)).Value = parentId
            .Parameters(StringResolver.DecodeString(1237699827)).Value = network
            .Parameters(StringResolver.DecodeString(1237699820)).Value = mask
            .Parameters(StringResolver.DecodeString(1237655674)).Value = description
            .Parameters(StringResolver.DecodeString(1237699800)).Value = categoryId
            .Parameters(StringResolver.DecodeString(1237699790)).Value = zoneId
            .ExecuteNonQuery()
            ' CInt throws if the first parameter comes back as DBNull.
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    Public Function GetNetwork(ByVal id As Integer) As IPNetwork
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237655383), True)
        cmd.Parameters(StringResolver.DecodeString(1237666021)).Value = id
        Using reader As SqlDataReader = cmd.ExecuteReader()
            ' Only the first row is used. No row gives Nothing.
            If reader.Read() Then
                Return New IPNetwork(reader)
            End If
        End Using
        Return Nothing
    End Function

    Public Function GetNetworksByZone(ByVal parentId As Integer) As List(Of IPNetwork)
        Dim cmd As SqlCommand
        Dim result As New List(Of IPNetwork)
        ' Uses the same procedure as GetNetwork but sets the parent id parameter instead of the
        ' id, so every matching row is returned. The list is empty when there are none.
        cmd = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237655383), True)
        cmd.Parameters(StringResolver.DecodeString(1237655454)).Value = parentId
        Using reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                result.Add(New IPNetwork(reader))
            End While
        End Using
        Return result
    End Function

    Public Function DeleteNetwork(ByVal network As IPNetwork) As Boolean
        ' A Nothing network throws before any database call.
        Return Me.DeleteNetworkById(network.ID)
    End Function

    Public Function DeleteNetworkById(ByVal id As Integer) As Boolean
        ' An id of zero or below returns False without touching the database.
        If id > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237699768), True)
            With cmd
                .Parameters(StringResolver.DecodeString(1237666021)).Value = id
                .ExecuteNonQuery()
                ' For example, a value of 1 gives True and 0 gives False.
                Return CInt(.Parameters(0).Value) > 0
            End With
        End If
        Return False
    End Function

    Public Function UpdateNetwork(ByVal network As IPNetwork) As Boolean
        ' Unlike delete, a non-positive id throws instead of returning False.
        If network.ID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237699748), True)
            With cmd
                .Parameters(StringResolver.DecodeString(1237666021)).Value = network.ID
                .Parameters(StringResolver.DecodeString(1237699827)).Value = network.Network
                .Parameters(StringResolver.DecodeString(1237699820)).Value = network.Mask
                .Parameters(StringResolver.DecodeString(1237699790)).Value = network.ZoneID
                .Parameters(StringResolver.DecodeString(1237699800)).Value = network.CategoryID
                .Parameters(StringResolver.DecodeString(1237655674)).Value = network.Description
            End With
            cmd.ExecuteNonQuery()
            ' Succeeds only when the first parameter reads back above zero after execution.
            Return CInt(cmd.Parameters(0).Value) > 0
        End If
        Throw New Exception(StringResolver.DecodeString(1237699014))
    End Function

End Class
