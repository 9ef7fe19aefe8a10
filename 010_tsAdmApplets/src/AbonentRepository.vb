Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

''' <summary>
''' Reads abonents and finds them by name, number, code or description on the caller's open
''' connection; the subscriber import also takes its prepared commands from here.
''' </summary>
Friend NotInheritable Class AbonentRepository
    Private _connection As SqlConnection

    Public Sub New(ByVal sqlConnection As SqlConnection)
        _connection = sqlConnection
    End Sub

    ''' <summary>
    ''' The abonents that have a number on the PBX; a department ID other than 0 narrows the list to
    ''' that department.
    ''' </summary>
    Public Function LoadAbonents(ByVal pbxId As Integer, ByVal departmentId As Integer?) As List(Of Abonent)
        Dim result As New List(Of Abonent)
        Dim cmd As New SqlCommand("SELECT DISTINCT a.ID, a.LastName, a.FirstName, a.SecondName, a.FullName, a.NodeID, a.DepartmentID, a.Code, a.Description" &
                                  " FROM tsAbonents a INNER JOIN tsTelephones t ON t.AbonentID = a.ID" &
                                  " WHERE t.PBXID = @PBXID AND (@DepartmentID = 0 OR a.DepartmentID = @DepartmentID)" &
                                  " ORDER BY a.LastName", _connection)
        cmd.Parameters.AddWithValue("@PBXID", pbxId)
        cmd.Parameters.AddWithValue("@DepartmentID", departmentId.GetValueOrDefault())
        Using reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                result.Add(New Abonent With {
                    .ID = DataReaderExtensions.DataReader.GetInt32(reader, "ID"),
                    .LastName = DataReaderExtensions.DataReader.GetString(reader, "LastName"),
                    .FirstName = DataReaderExtensions.DataReader.GetString(reader, "FirstName"),
                    .SecondName = DataReaderExtensions.DataReader.GetString(reader, "SecondName"),
                    .FullName = DataReaderExtensions.DataReader.GetString(reader, "FullName"),
                    .NodeID = DataReaderExtensions.DataReader.GetInt32(reader, "NodeID"),
                    .DepartmentID = DataReaderExtensions.DataReader.GetInt32(reader, "DepartmentID"),
                    .Code = DataReaderExtensions.DataReader.GetString(reader, "Code"),
                    .Description = DataReaderExtensions.DataReader.GetString(reader, "Description")})
            End While
        End Using
        Return result
    End Function

    Private Function LookupId(ByVal whereClause As String, ByVal nodeId As Integer, ByVal ParamArray values() As Object) As Integer
        Dim cmd As New SqlCommand("SELECT TOP 1 a.ID FROM tsAbonents a WHERE a.NodeID = @NodeID AND " & whereClause & " ORDER BY a.ID", _connection)
        cmd.Parameters.AddWithValue("@NodeID", nodeId)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
        Next
        Dim id As Object = cmd.ExecuteScalar()
        Return If(id Is Nothing OrElse IsDBNull(id), 0, CInt(id))
    End Function

    ''' <summary>
    ''' The ID of the node's abonent with this last name, or 0 (the import then adds one).
    ''' </summary>
    Public Function AddRecord(ByVal nodeId As Integer, ByVal lastName As String) As Integer
        Return LookupId("a.LastName = @p0", nodeId, lastName)
    End Function

    ''' <summary>
    ''' The ID of the node's abonent with this last, first and second name, or 0.
    ''' </summary>
    Public Function AddRecordDetailed(ByVal nodeId As Integer, ByVal lastName As String, ByVal firstName As String, ByVal secondName As String) As Integer
        Return LookupId("a.LastName = @p0 AND ISNULL(a.FirstName, '') = ISNULL(@p1, '') AND ISNULL(a.SecondName, '') = ISNULL(@p2, '')", nodeId, lastName, firstName, secondName)
    End Function

    ''' <summary>
    ''' The ID of the node's abonent who has this phone number, or 0.
    ''' </summary>
    Public Function GetIdByName(ByVal nodeId As Integer, ByVal number As String) As Integer
        Return LookupId("EXISTS (SELECT 1 FROM tsTelephones t WHERE t.AbonentID = a.ID AND t.Prefix + t.Number = @p0)", nodeId, number)
    End Function

    ''' <summary>
    ''' The ID of the node's abonent with this personal code, or 0.
    ''' </summary>
    Public Function GetIdByCode(ByVal nodeId As Integer, ByVal code As String) As Integer
        Return LookupId("a.Code = @p0", nodeId, code)
    End Function

    ''' <summary>
    ''' The ID of the node's abonent with this description, or 0.
    ''' </summary>
    Public Function GetIdByTitle(ByVal nodeId As Integer, ByVal description As String) As Integer
        Return LookupId("a.Description = @p0", nodeId, description)
    End Function

    ' The import's prepared commands: their parameters are read from the procedures.

    Public Shared Function CreateInsertCommand(ByVal cn As SqlConnection) As SqlCommand
        Return MSSQL.NewCommand(cn, "Abonents_Insert", True)
    End Function

    Public Shared Function CreateUpdateCommandFor(ByVal cn As SqlConnection) As SqlCommand
        Return MSSQL.NewCommand(cn, "Abonents_Update", True)
    End Function

    Public Shared Function CreateSelectCommand(ByVal cn As SqlConnection) As SqlCommand
        Return MSSQL.NewCommand(cn, "Abonents_UpdateExtended", True)
    End Function

    Public Shared Function CreateSearchCommand(ByVal cn As SqlConnection) As SqlCommand
        Return MSSQL.NewCommand(cn, "Abonents_SetDepartment", True)
    End Function

    Public Shared Function CreateCountCommand(ByVal cn As SqlConnection) As SqlCommand
        Return MSSQL.NewCommand(cn, "Abonents_UpdateGroupCode", True)
    End Function

End Class
