' Works on one caller-supplied connection, reading logins through the APS_UM_SELECT_USERS query
' with or without a @LoginName parameter. Writes build T-SQL text with String.Format. Each name
' goes through QuoteIdentifier and each password through QuoteLiteral before being placed between
' brackets or quotes. Creating and dropping each run two statements in a fixed order, one switched
' to master and one to obneren with USE. All failures reach the caller as exceptions, except the
' errors CreateDatabaseUser deliberately swallows.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL
Imports System.Data.SqlClient

''' <summary>
''' Lists, creates, re-passwords and drops SQL Server logins and their users in the obneren
''' database. It builds T-SQL text with the quoting helpers below.
''' </summary>
Friend NotInheritable Class DatabaseUserRepository
    Private rconn As SqlConnection
    Public Sub New(ByVal conn As SqlConnection)
        rconn = conn
    End Sub

    Public Function ListDatabaseUsers() As List(Of DatabaseUser)
        Dim retv As New List(Of DatabaseUser)
        Dim found As New List(Of String)
        Dim tAtt As DatabaseUser
        Dim cmd As SqlCommand = MSSQL.NewCommand(rconn, APS_UM_SELECT_USERS, False)
        Using rd As SqlDataReader = cmd.ExecuteReader()
            While rd.Read()
                ' Rows are keyed by login. The first row for a login wins and later rows with the
                ' same login are skipped, so a login tied to several database users appears only
                ' once.
                If Not found.Contains(rd("login").ToString()) Then
                    tAtt = New DatabaseUser()
                    tAtt.Login = rd("login").ToString()
                    tAtt.Username = rd("db_name").ToString()
                    tAtt.UserID = CType(rd("db_id"), Integer)
                    tAtt.SID = rd("SID").ToString
                    retv.Add(tAtt)
                    found.Add(rd("login").ToString())
                End If
            End While
        End Using
        Return retv
    End Function
    Public Function GetDatabaseUser(ByVal name As String) As DatabaseUser
        Dim retv As DatabaseUser
        Dim cmd As SqlCommand = MSSQL.NewCommand(rconn, APS_UM_SELECT_USERS, False)
        ' Uses the same query text as the list, now with @LoginName added. Only the first row is
        ' read, and no match gives Nothing.
        cmd.Parameters.AddWithValue("@LoginName", name)
        Using rd As SqlDataReader = cmd.ExecuteReader()
            If rd.Read() Then
                Dim tAtt As New DatabaseUser()
                tAtt.Login = rd("login").ToString()
                tAtt.Username = rd("db_name").ToString()
                tAtt.UserID = CType(rd("db_id"), Integer)
                tAtt.SID = rd("SID").ToString
                retv = tAtt
                Return retv
            End If
        End Using
        Return Nothing
    End Function


    ''' <summary>
    ''' Password policy and expiration checks are turned off. The method returns True whenever the
    ''' statement completes; a failure surfaces as SqlException rather than False.
    ''' </summary>
    Public Function SetUserPassword(user As DatabaseUser) As Boolean
        Dim qry As New SqlCommand(String.Empty, rconn)
        qry.CommandText = "USE [master]; ALTER LOGIN [{0}] WITH PASSWORD=N'{1}' , CHECK_POLICY=OFF , CHECK_EXPIRATION=OFF"
        qry.CommandText = String.Format(qry.CommandText, QuoteIdentifier(user.Login), QuoteLiteral(user.Password))
        qry.ExecuteNonQuery()
        Return True
    End Function

    Public Sub CreateDatabaseUser(user As DatabaseUser)
        Dim qry As New SqlCommand(String.Empty, rconn)
        ' A login containing a backslash gets ALTER LOGIN, which sets its password and a default
        ' language from the current UI culture's display name. Other logins get CREATE LOGIN, and
        ' the third format argument goes unused.
        If user.Login.Contains("\") Then
            qry.CommandText =
                "USE [master]; ALTER LOGIN [{0}] WITH PASSWORD=N'{1}' , CHECK_POLICY=OFF , CHECK_EXPIRATION=OFF; ALTER LOGIN [{0}] WITH DEFAULT_LANGUAGE=[{2}]"
        Else
            qry.CommandText = "USE [master]; CREATE LOGIN [{0}] WITH PASSWORD=N'{1}' , CHECK_POLICY=OFF , CHECK_EXPIRATION=OFF"
        End If
        qry.CommandText = String.Format(qry.CommandText, QuoteIdentifier(user.Login), QuoteLiteral(user.Password), Threading.Thread.CurrentThread.CurrentUICulture.DisplayName)
        Try
            qry.ExecuteNonQuery()
        Catch e As SqlException
            ' The error is swallowed when its number is 15025 or when the login contains a
            ' backslash. Any other error on a plain login is rethrown, and the rename below then
            ' does not run.
            If e.Number <> 15025 AndAlso Not user.Login.Contains("\") Then
                Throw e
            End If
        End Try

        ' Renames the obneren user to the login's name. This runs after the login statement.
        qry.CommandText = "USE [obneren]; ALTER USER [{0}] WITH NAME=[{1}] "
        qry.CommandText = String.Format(qry.CommandText, QuoteIdentifier(user.Username), QuoteIdentifier(user.Login))
        qry.ExecuteNonQuery()
    End Sub

    Public Function DropDatabaseUser(user As DatabaseUser) As Boolean
        Dim qry As New SqlCommand(String.Empty, rconn)
        ' The obneren user is dropped before the login. If the first statement throws, the login
        ' stays in place. True is returned only after both have run.
        qry.CommandText = String.Format("USE [obneren]; DROP USER [{0}]", QuoteIdentifier(user.Username))
        qry.ExecuteNonQuery()
        qry.CommandText = String.Format("USE [master]; DROP LOGIN [{0}]", QuoteIdentifier(user.Login))
        qry.ExecuteNonQuery()
        Return True
    End Function

    ''' <summary>
    ''' Doubling each ] keeps the value inside a [...] identifier, so a]b becomes a]]b. Nothing
    ''' stays Nothing, which String.Format writes as empty text.
    ''' </summary>
    Private Shared Function QuoteIdentifier(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        Return value.Replace("]", "]]")
    End Function

    ''' <summary>
    ''' Doubling each single quote keeps the value inside the N'...' literal, so it's becomes it''s.
    ''' </summary>
    Private Shared Function QuoteLiteral(ByVal value As String) As String
        If value Is Nothing Then Return Nothing
        Return value.Replace("'", "''")
    End Function

End Class
