' Reads and writes a DatabaseUser's program roles, PBX and department permissions, and blocked
' flag. Roles come from plain queries on UserAppMap and are filtered by username in memory.
' Permission IDs come from a stored procedure. The procedure-based writers count a zero in the
' first parameter as success, swallow any exception and then return False. The plain-SQL methods
' and the readers let errors through to the caller.
Imports System.Data
Imports System.Data.SqlClient
Imports tsADUsersBrowser
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class UserRepository

    Private _sqlcon As SqlConnection

    Public Sub New(ByVal sqlcon As SqlConnection)
        _sqlcon = sqlcon
    End Sub

    Public Function GetAllRoleNames() As List(Of String)
        Dim result As New List(Of String)

        ' distinct lists each program name once.
        Dim sqlcomm As SqlCommand = New SqlCommand("select distinct(Program) from UserAppMap", _sqlcon)

        ' ExecuteReader runs before the Try, so its failure propagates; once the reader is open,
        ' Finally disposes it even if reading fails.
        Dim rdr As SqlDataReader = sqlcomm.ExecuteReader(CommandBehavior.SingleResult)

        Try
            While rdr.Read()
                Dim p As String = rdr.Item("Program").ToString()
                result.Add(p)
            End While
        Finally
            If rdr IsNot Nothing Then rdr.Dispose()
        End Try


        Return result
    End Function

    Public Function GetUserRoles(ByVal user As DatabaseUser) As List(Of String)
        Dim result As New List(Of String)

        ' Every mapping is fetched and filtered by username below, so the work grows with the
        ' whole table.
        Dim sqlcomm As SqlCommand = New SqlCommand("select Program, Username from UserAppMap", _sqlcon)

        Dim rdr As SqlDataReader = sqlcomm.ExecuteReader(CommandBehavior.SingleResult)

        Try
            While rdr.Read()
                Dim p As String = rdr.Item("Program").ToString()
                Dim name As String = rdr.Item("Username").ToString()
                ' Only rows whose Username equals the user's are kept; a user with no mappings
                ' gets an empty list.
                If name = user.Username Then result.Add(p)
            End While
        Finally
            If rdr IsNot Nothing Then rdr.Dispose()
        End Try


        Return result
    End Function

    Public Function GetPermissionIds(ByVal user As DatabaseUser, ByVal what As enumPermissionType) As List(Of Integer)
        Dim result As New List(Of Integer)

        ' A failure of the query is passed on to the caller.
        Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, "spGetUserRecords", True)

        ' A failure setting the parameter, for example a Nothing Username, is ignored and the
        ' procedure still runs; an empty Username is sent as DBNull.
        Try
            sqlcomm.Parameters("@Username").Value = If(user.Username.Length > 0, CObj(user.Username), DBNull.Value)
        Catch ex As Exception
        End Try
        Dim rdr As SqlDataReader = sqlcomm.ExecuteReader(CommandBehavior.SingleResult)

        Try
            While rdr.Read()

                Dim name As String = rdr.Item("Username").ToString()

                ' And evaluates both sides, so PermissionType is converted even on rows for other
                ' users. Matching rows of the requested type add their RefID.
                If name = user.Username And CInt(rdr.Item("PermissionType")) = what Then result.Add(CInt(rdr.Item("RefID")))
            End While
        Finally
            If rdr IsNot Nothing Then rdr.Dispose()
        End Try


        Return result
    End Function

    Public Sub LoadRoles(ByVal user As DatabaseUser)
        ' Replaces the user's role list instead of merging into it.
        user.Roles = GetUserRoles(user)
    End Sub

    ' vyplni informace o pravech uzivatele
    Public Sub LoadPermissions(ByVal user As DatabaseUser)
        ' Two procedure calls, one for each permission type.
        user.PBXs = GetPermissionIds(user, enumPermissionType.PBXPermission)
        user.Departments = GetPermissionIds(user, enumPermissionType.DepartmentPermission)
    End Sub

    Public Function ChangePassword(ByVal user As DatabaseUser, ByVal program As String) As Boolean
        Dim result As Boolean

        With MSSQL.NewCommand(_sqlcon, "spAddUserRecord", False)
            Try
                ' The return-value parameter is added before the others; after execution
                ' Parameters(0) is compared with zero.
                With .Parameters.Add(New SqlParameter("@ReturnValue", SqlDbType.Int))
                    .Direction = ParameterDirection.ReturnValue
                End With
                .Parameters.AddWithValue("@Program", program)
                .Parameters.AddWithValue("@Username", user.Username)
                .ExecuteNonQuery()
                ' True only for a zero return value; any exception leaves result False.
                result = CInt(.Parameters(0).Value) = 0
            Catch ex As Exception
            End Try
        End With

        Return result
    End Function


    ''' <summary>
    ''' Mazani pra
    ''' </summary>
    Public Function UpdatePassword(ByVal user As DatabaseUser, ByVal program As String) As Boolean
        Dim result As Boolean

        ' Runs spDeleteUserRecord with the program and Username, with the same return-value
        ' handling as ChangePassword.
        With MSSQL.NewCommand(_sqlcon, "spDeleteUserRecord", False)
            Try
                With .Parameters.Add(New SqlParameter("@ReturnValue", SqlDbType.Int))
                    .Direction = ParameterDirection.ReturnValue
                End With
                .Parameters.AddWithValue("@Program", program)
                .Parameters.AddWithValue("@Username", user.Username)
                .ExecuteNonQuery()
                result = CInt(.Parameters(0).Value) = 0
            Catch ex As Exception
            End Try
        End With

        Return result
    End Function

    ''' <summary>
    ''' Ulozeni konkretniho prava
    ''' </summary>
    Public Function AddPermission(ByVal user As DatabaseUser, ByVal what As enumPermissionType, ByVal refID As Integer) As Boolean
        Dim result As Boolean

        ' Unlike the two methods above, this command comes from NewCommand with True, and its
        ' parameters are filled by name.
        Dim sqlComm As SqlCommand = MSSQL.NewCommand(_sqlcon, "spAddUserRecordRefTypeRefID", True)
        Try
            sqlComm.Parameters("@PermissionType").Value = what
            sqlComm.Parameters("@RefID").Value = refID
            sqlComm.Parameters("@Username").Value = user.Username
            sqlComm.ExecuteNonQuery()
            result = CInt(sqlComm.Parameters(0).Value) = 0
        Catch ex As Exception
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Smazani konkretniho prava
    ''' </summary>
    Public Function SetPermission(ByVal user As DatabaseUser, ByVal what As enumPermissionType, ByVal refID As Integer) As Boolean
        Dim result As Boolean

        Dim sqlComm As SqlCommand = MSSQL.NewCommand(_sqlcon, "spDeleteUserRecordRefTypeRefID", True)
        Try
            sqlComm.Parameters("@PermissionType").Value = what
            ' A refID of 0 is sent as DBNull, so SetPermission(user, what, 0) calls the delete
            ' procedure with no RefID.
            sqlComm.Parameters("@RefID").Value = If(refID = 0, DBNull.Value, CObj(refID))
            sqlComm.Parameters("@Username").Value = user.Username
            sqlComm.ExecuteNonQuery()
            result = CInt(sqlComm.Parameters(0).Value) = 0
        Catch ex As Exception
        End Try
        Return result

    End Function

    ''' <summary>
    ''' Vytvoreni uzivatele
    ''' </summary>
    Public Sub SetLoginEnabled(ByVal user As DatabaseUser, ByVal enabled As Boolean)
        ' Inserts a new [user] row rather than updating one: blocked is '1' when enabled is False
        ' and '0' when it is True, and deleted is always '0'. Only these fixed literals are
        ' formatted into the SQL, while the login goes in as a parameter.
        Dim cmd As SqlCommand = New SqlCommand(String.Format("insert [user](userName, blocked, deleted) Values(@userName, '{0}', '0')", If(enabled = True, "0", "1")), _sqlcon)
        cmd.Parameters.AddWithValue("@userName", user.Login)
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Ziskani udaje o tom zda je uzivatel blokovany
    ''' </summary>
    Public Function IsLoginEnabled(ByVal user As DatabaseUser) As Boolean
        ' Looks the user up by Login, not Username.
        Dim cmd As SqlCommand = New SqlCommand("select Blocked from [user] where userName = @userName", _sqlcon)
        cmd.Parameters.AddWithValue("@userName", user.Login)

        Using rdr As SqlDataReader = cmd.ExecuteReader(CommandBehavior.SingleRow)
            If rdr.Read() Then
                ' Blocked is inverted. With no row, the function ends without a Return and yields
                ' False, the Boolean default.
                Return Not CBool(rdr(0))
            End If
        End Using
    End Function
End Class
