Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class DateModifierRepository
    ''' <summary>
    ''' Every command in the class runs on this connection, which the caller supplies and must have
    ''' opened before any query runs.
    ''' </summary>
    Private connection As SqlConnection

    Friend Sub New(ByVal conn As SqlConnection)
        connection = conn
    End Sub

    ''' <summary>
    ''' Unlike the other methods, this builds its stored-procedure command directly instead of
    ''' through MSSQL.NewCommand and sets no parameters, so one row in the reader becomes one
    ''' DateModifier in the list.
    ''' </summary>
    Public Function GetAll() As List(Of DateModifier)
        Dim cmd As SqlCommand
        Dim result As New List(Of DateModifier)
        Dim reader As SqlDataReader
        cmd = New SqlCommand(StringResolver.DecodeString(1237698658), connection) With {.CommandType = CommandType.StoredProcedure}
        reader = cmd.ExecuteReader()
        Using reader
            While reader.Read()
                result.Add(New DateModifier(reader))
            End While
        End Using
        Return result
    End Function

    ''' <summary>
    ''' GetByOwner passes the same decoded procedure name to MSSQL.NewCommand. The two methods
    ''' differ only in which parameter they fill, here the id. Only the first row is read, and
    ''' Nothing is returned when there is none.
    ''' </summary>
    Public Function GetById(ByVal id As Integer) As DateModifier
        Dim cmd As SqlCommand = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237656104), True)
        cmd.Parameters(StringResolver.DecodeString(1237666021)).Value = id
        Using reader As SqlDataReader = cmd.ExecuteReader()
            If reader.Read() Then
                Return New DateModifier(reader)
            End If
        End Using
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills only the owner parameter of the procedure that GetById also uses, and collects every
    ''' returned row. An owner with no rows gives an empty list, not Nothing.
    ''' </summary>
    Public Function GetByOwner(ByVal ownerId As Integer) As List(Of DateModifier)
        Dim cmd As SqlCommand
        Dim result As New List(Of DateModifier)
        cmd = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237656104), True)
        cmd.Parameters(StringResolver.DecodeString(1237655454)).Value = ownerId
        Using reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                result.Add(New DateModifier(reader))
            End While
        End Using
        Return result
    End Function

    ''' <summary>
    ''' The new key is taken from the value of the command's first parameter after ExecuteNonQuery,
    ''' so the parameter order set up by MSSQL.NewCommand matters here.
    ''' </summary>
    Public Function Insert(ByVal dayDate As DateTime, ByVal everyYear As Boolean, ByVal dayType As Integer, ByVal description As String, ByVal ownerId As Integer) As Integer
        Dim cmd As SqlCommand = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237698637), True)
        With cmd
            .Parameters(StringResolver.DecodeString(1237698601)).Value = dayDate
            .Parameters(StringResolver.DecodeString(1237698586)).Value = everyYear
            .Parameters(StringResolver.DecodeString(1237698569)).Value = dayType
            .Parameters(StringResolver.DecodeString(1237655674)).Value = description
            .Parameters(StringResolver.DecodeString(1237655454)).Value = ownerId
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    ''' <summary>
    ''' Forwards to the id overload, so a modifier whose ID is zero or negative is not sent to the
    ''' database and yields False.
    ''' </summary>
    Public Function Delete(ByVal modifier As DateModifier) As Boolean
        Return Delete(modifier.ID)
    End Function

    ''' <summary>
    ''' Ids of zero or below return False without touching the database. Otherwise the result is
    ''' True only when the first parameter's value after execution is greater than zero.
    ''' </summary>
    Public Function Delete(ByVal id As Integer) As Boolean
        If id > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237699066), True)
            With cmd
                .Parameters(StringResolver.DecodeString(1237666021)).Value = id
                .ExecuteNonQuery()
                Return CInt(.Parameters(0).Value) > 0
            End With
        End If
        Return False
    End Function

    ''' <summary>
    ''' Unlike Delete, a non-positive ID here throws instead of returning False. The owner is not
    ''' sent, so an update cannot move a modifier to another owner.
    ''' </summary>
    Public Function Update(ByVal modifier As DateModifier) As Boolean
        If modifier.ID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237699035), True)
            With cmd
                .Parameters(StringResolver.DecodeString(1237666021)).Value = modifier.ID
                .Parameters(StringResolver.DecodeString(1237698601)).Value = modifier.DayDate
                .Parameters(StringResolver.DecodeString(1237698586)).Value = modifier.EveryYear
                .Parameters(StringResolver.DecodeString(1237698569)).Value = modifier.DayType
                .Parameters(StringResolver.DecodeString(1237655674)).Value = modifier.Description
            End With
            cmd.ExecuteNonQuery()
            Return CInt(cmd.Parameters(0).Value) > 0
        End If
        Throw New Exception(StringResolver.DecodeString(1237699014))
    End Function
End Class

Friend NotInheritable Class DnRepository
    ''' <summary>
    ''' Shared by both cached commands below and by every query in this class.
    ''' </summary>
    Private connection As SqlConnection
    ''' <summary>
    ''' Created on the first insert and then reused. Each later Save overwrites every parameter it
    ''' sets, so values from one call are not left behind for the next.
    ''' </summary>
    Private insertCommand As SqlCommand = Nothing
    Private updateCommand As SqlCommand = Nothing

    Public Sub New(ByVal conn As SqlConnection)
        connection = conn
    End Sub

    Public Function GetDns(ByVal owner As Abonent) As List(Of DN)
        Return GetDnsByAbonentId(owner.ID)
    End Function

    ''' <summary>
    ''' This command is built with False passed to MSSQL.NewCommand, and its single parameter is
    ''' added by name. If no connection was given, the method throws rather than returning an empty
    ''' list.
    ''' </summary>
    Public Function GetDnsByAbonentId(ByVal abonentId As Integer) As List(Of DN)
        Dim result As New List(Of DN)
        If connection IsNot Nothing Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237700565), False)
            cmd.Parameters.AddWithValue(StringResolver.DecodeString(1237697544), abonentId)
            Using reader As SqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    result.Add(New DN(reader))
                End While
            End Using
            Return result
        End If
        Throw New Exception(StringResolver.DecodeString(1237697956))
    End Function

    ''' <summary>
    ''' A positive id selects the update path, which returns 0. Any other id inserts and returns the
    ''' new key. For example, a new DN with id 0 and AbonentPlaneID 0 is inserted with a null plane,
    ''' gets a key such as 57 through SetId, and a second Save of that same item then updates it and
    ''' returns 0.
    ''' </summary>
    Public Function Save(ByVal item As DN) As Integer
        If item.GetId() > 0 Then
            If updateCommand Is Nothing Then
                updateCommand = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237700538), True)
            End If
            With updateCommand
                .Parameters(StringResolver.DecodeString(1237666021)).Value = item.GetId()
                .Parameters(StringResolver.DecodeString(1237698288)).Value = item.DirectoryNumber
                .Parameters(StringResolver.DecodeString(1237655674)).Value = item.Description
                .Parameters(StringResolver.DecodeString(1237700527)).Value = item.FromDate
                .Parameters(StringResolver.DecodeString(1237700511)).Value = item.ToDate
                .Parameters(StringResolver.DecodeString(1237665915)).Value = item.AbonentPlaneID
                .Parameters(StringResolver.DecodeString(1237657629)).Value = item.PBXID
                .ExecuteNonQuery()
            End With
            Return 0
        Else
            If insertCommand Is Nothing Then
                insertCommand = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237700489), True)
            End If
            With insertCommand
                .Parameters(StringResolver.DecodeString(1237697544)).Value = item.AbonentID
                .Parameters(StringResolver.DecodeString(1237698288)).Value = item.DirectoryNumber
                .Parameters(StringResolver.DecodeString(1237655674)).Value = item.Description
                ' New rows are always inserted with both date bounds null, whatever FromDate and
                ' ToDate hold on the item.
                .Parameters(StringResolver.DecodeString(1237700527)).Value = DBNull.Value
                .Parameters(StringResolver.DecodeString(1237700511)).Value = DBNull.Value
                ' A plane id of 0 is stored as a database null. The update path above writes
                ' AbonentPlaneID as it is, zero included.
                .Parameters(StringResolver.DecodeString(1237665915)).Value = If(item.AbonentPlaneID = 0, DBNull.Value, CObj(item.AbonentPlaneID))
                .Parameters(StringResolver.DecodeString(1237657629)).Value = item.PBXID
                .ExecuteNonQuery()
                ' Writes the generated key back into the item, so later Save calls on the same
                ' object take the update branch.
                item.SetId(CInt(.Parameters(0).Value))
            End With
            Return item.GetId()
        End If
    End Function

    ''' <summary>
    ''' The command text comes from a decoded format string filled with the pattern, after one
    ''' decoded substring in it is replaced by another, and with the id. Only the first column of
    ''' the first row is read as Int32, and the method returns 0 when no row comes back.
    ''' </summary>
    Public Function CountByPattern(ByVal id As Integer, ByVal pattern As String) As Integer
        Dim result As Integer
        Dim cmd As New SqlCommand(String.Empty, connection)
        cmd.CommandText = String.Format(StringResolver.DecodeString(1237700479), pattern.Replace(StringResolver.DecodeString(1237697804), StringResolver.DecodeString(1237697796)), id)
        Using reader As SqlDataReader = cmd.ExecuteReader()
            If reader.Read() Then
                result = reader.GetInt32(0)
            End If
        End Using
        Return result
    End Function
End Class
