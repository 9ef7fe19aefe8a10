' Reads and writes planes through stored procedures on the connection passed to the constructor,
' which must already be open. List reads map each row to a Plane. Add, save and delete results
' come from the command's first parameter after execution. SavePlane only updates rows that exist,
' so new planes go through AddPlane.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class PlaneAccess
    Private _connection As SqlConnection

    Friend Sub New(ByVal connection As SqlConnection)
        _connection = connection
    End Sub

    Public Function GetAllPlanes() As List(Of Plane)
        Dim planes As New List(Of Plane)
        ' Differs from GetPlanesSummary only in the procedure it runs. Neither takes parameters.
        Dim cmd As SqlCommand = New SqlCommand(StringResolver.DecodeString(1237701124), _connection) With {.CommandType = CommandType.StoredProcedure}
        Using reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                planes.Add(New Plane(reader))
            End While
        End Using
        Return planes
    End Function

    Public Function GetPlanesSummary() As List(Of Plane)
        Dim planes As New List(Of Plane)
        Dim cmd As SqlCommand = New SqlCommand(StringResolver.DecodeString(1237654744), _connection) With {.CommandType = CommandType.StoredProcedure}
        Using reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                planes.Add(New Plane(reader))
            End While
        End Using
        Return planes
    End Function

    ''' <summary>
    ''' Uses the summary procedure filtered by id and maps the first row only. Returning inside
    ''' Using still closes the reader, and Nothing is returned when no row comes back.
    ''' </summary>
    Public Function GetPlane(ByVal id As Integer) As Plane
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237654744), True)
        cmd.Parameters(StringResolver.DecodeString(1237666021)).Value = id
        Using reader As SqlDataReader = cmd.ExecuteReader()
            If reader.Read() Then
                Return New Plane(reader)
            End If
        End Using
        Return Nothing
    End Function

    Public Function AddPlane(ByVal name As String) As Integer
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237701614), True)
        With cmd
            .Parameters(StringResolver.DecodeString(1237655694)).Value = name
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    Public Function DeletePlane(ByVal plane As Plane) As Boolean
        ' A Nothing plane throws here rather than returning False.
        Return Me.DeletePlaneById(plane.ID)
    End Function

    Public Function DeletePlaneById(ByVal id As Integer) As Boolean
        ' Ids of zero or below return False without touching the database. Otherwise success means
        ' the first parameter came back greater than zero.
        If id > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237701585), True)
            With cmd
                .Parameters(StringResolver.DecodeString(1237666021)).Value = id
                .ExecuteNonQuery()
                Return CInt(.Parameters(0).Value) > 0
            End With
        End If
        Return False
    End Function

    Public Function SavePlane(ByVal plane As Plane) As Integer
        ' An ID above zero marks a stored plane. Anything else throws before any command runs, so
        ' an unsaved Plane cannot be passed here.
        If plane.ID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237701561), True)
            With cmd.Parameters
                .Item(StringResolver.DecodeString(1237666021)).Value = plane.ID
                .Item(StringResolver.DecodeString(1237655694)).Value = plane.Name
                .Item(StringResolver.DecodeString(1237655674)).Value = plane.Description
                .Item(StringResolver.DecodeString(1237701539)).Value = plane.IsActive
            End With
            cmd.ExecuteNonQuery()
            Return CInt(cmd.Parameters(0).Value)
        End If
        Throw New Exception(StringResolver.DecodeString(1237699014))
    End Function
End Class
