' Holds LabeledEntry, an IdentityBox that also keeps a row's Prefix column as a label, and
' TelephoneCodeRepository, which reads and writes telephone codes for a PBX through stored
' procedures on a shared connection. The two CodeInfo readers swallow every error and return
' whatever rows they had read. The TelephoneCode readers and the writers let failures reach the
' caller. Insert, update and delete each build their command once and then reuse it, so parameter
' values persist between calls.
Imports Microsoft.Win32
Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren

Friend NotInheritable Class LabeledEntry
    Inherits IdentityBox

    Public Function GetLabel() As String
        Return _label
    End Function

    Public Sub SetLabel(ByVal value As String)
        _label = value
    End Sub

    Private _label As String

    ''' <summary>
    ''' The base constructor reads its columns from the same current row before Prefix is taken.
    ''' </summary>
    Public Sub New(ByVal rdr As SqlDataReader)
        MyBase.New(rdr)

        ' A DBNull Prefix becomes an empty string through ToString.
        Me.SetLabel(rdr("Prefix").ToString())

    End Sub

End Class

Friend NotInheritable Class TelephoneCodeRepository
    Private _sqlcon As SqlConnection
    ''' <summary>
    ''' All three commands are created on first use and kept for the life of the repository; a value
    ''' set by one call stays on the command until the next call overwrites it.
    ''' </summary>
    Private spInsertTelephoneCode As SqlCommand = Nothing
    Private spDeleteTelephoneCode As SqlCommand = Nothing
    Private spUpdateTelephoneCode As SqlCommand = Nothing

    Public Sub New(ByVal sqlcon As SqlConnection)
        _sqlcon = sqlcon
    End Sub

    Public Function GetCodeInfos(ByVal PBXID As Long) As List(Of DAL.CodeInfo)
        Dim result As New List(Of DAL.CodeInfo)

        ' Any failure, even partway through reading, is swallowed; the caller gets the rows read
        ' so far, possibly none.
        Try
            Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237702749), True)

            sqlcomm.Parameters("@PBXID").Value = PBXID

            Using rdr As SqlDataReader = sqlcomm.ExecuteReader()
                While rdr.Read()
                    ' Name is trimmed; Code is kept as stored.
                    result.Add(New DAL.CodeInfo() With {.Code = rdr("Code").ToString(), .Name = rdr("Name").ToString.Trim()})
                End While
            End Using
        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Vrati seznam uzemi pro dane PBX - podle pozadovanych udaju v reader-funci
    ''' </summary>
    Public Function GetCodeInfosByPrefix(ByVal PBXID As Integer, ByVal Prefix As String) As List(Of DAL.CodeInfo)
        Dim result As New List(Of DAL.CodeInfo)

        Try
            Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, "spGetCodes", True)

            sqlcomm.Parameters("@PBXID").Value = PBXID
            sqlcomm.Parameters("@prefix").Value = Prefix

            Using rdr As SqlDataReader = sqlcomm.ExecuteReader()
                While rdr.Read()
                    ' The prefix's length is cut from the front of Code, so with Prefix "42" a
                    ' stored "42601" gives "601". A code shorter than the prefix throws in
                    ' Substring, and the empty Catch then ends the list at that row.
                    result.Add(New DAL.CodeInfo() With {.Code = rdr("Code").ToString().Substring(Prefix.Length), .Name = rdr("Name").ToString.Trim()})
                End While
            End Using
        Catch
        End Try

        Return result
    End Function

    Public Function GetAllTelephoneCodes() As List(Of DAL.TelephoneCode)
        Return Nothing
    End Function

    Public Function FindTelephoneCode(ByVal PBXID As Integer) As DAL.TelephoneCode
        Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237702688), True)
        sqlcomm.Parameters("@PBXID").Value = PBXID

        Using rdr As SqlDataReader = sqlcomm.ExecuteReader()
            ' Only the first row is used; no rows returns Nothing.
            If rdr.Read() Then
                Return New DAL.TelephoneCode(rdr)
            Else
                Return Nothing
            End If
        End Using
    End Function

    Public Function GetTelephoneCodesByZone(ByVal PBXID As Integer) As List(Of DAL.TelephoneCode)
        Dim result As New List(Of DAL.TelephoneCode)

        ' GetTelephoneCodeById uses the same procedure but sets the ID parameter instead of
        ' @PBXID; each call builds a fresh command.
        Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237655416), True)
        sqlcomm.Parameters("@PBXID").Value = PBXID

        Using rdr As SqlDataReader = sqlcomm.ExecuteReader()
            While rdr.Read()
                ' One TelephoneCode per row; no rows gives an empty list.
                result.Add(New DAL.TelephoneCode(rdr))
            End While
        End Using

        Return result
    End Function

    Public Function GetTelephoneCodeById(ByVal id As Integer) As DAL.TelephoneCode
        Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237655416), True)
        sqlcomm.Parameters(StringResolver.DecodeString(1237666021)).Value = id

        Using rdr As SqlDataReader = sqlcomm.ExecuteReader()
            If rdr.Read() Then
                Return New DAL.TelephoneCode(rdr)
            End If
        End Using

        ' Reached when the procedure returns no row.
        Return Nothing
    End Function

    Public Function InsertTelephoneCode(ByVal PBXID As Integer, ByVal code As String, ByVal codeId As Integer, ByVal description As String, ByVal categoryId As Integer, ByVal zoneId As Integer?, ByVal callType As Integer?) As Integer
        If spInsertTelephoneCode Is Nothing Then
            spInsertTelephoneCode = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237702658), True)
        End If

        With spInsertTelephoneCode
            .Parameters("@PBXID").Value = PBXID
            .Parameters(StringResolver.DecodeString(1237655628)).Value = code
            .Parameters(StringResolver.DecodeString(1237699076)).Value = codeId
            .Parameters(StringResolver.DecodeString(1237655674)).Value = description
            .Parameters(StringResolver.DecodeString(1237699800)).Value = categoryId
            If zoneId.HasValue Then
                .Parameters(StringResolver.DecodeString(1237699790)).Value = zoneId
            Else
                ' The command is kept between inserts, so a code without a zone clears the zone
                ' an earlier insert set.
                .Parameters(StringResolver.DecodeString(1237699790)).Value = DBNull.Value
            End If
            .Parameters(StringResolver.DecodeString(1237703145)).Value = callType
            .ExecuteNonQuery()
            ' The first parameter's value after execution is converted with CInt and returned.
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    Public Function DeleteTelephoneCodeById(ByVal id As Integer) As Boolean
        Dim result As Boolean

        ' The command is created even for an ID that is then rejected.
        If spDeleteTelephoneCode Is Nothing Then
            spDeleteTelephoneCode = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237703129), True)
        End If

        ' An ID of zero or less returns False without calling the database.
        If id > 0 Then
            With spDeleteTelephoneCode
                .Parameters(StringResolver.DecodeString(1237666021)).Value = id
                .ExecuteNonQuery()
                ' True when the first parameter comes back greater than zero.
                Return CInt(.Parameters(0).Value) > 0
            End With
        End If

        Return result
    End Function

    Public Function UpdateTelephoneCode(ByVal telCode As DAL.TelephoneCode) As Integer
        If spUpdateTelephoneCode Is Nothing Then
            spUpdateTelephoneCode = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237703109), True)
        End If

        ' Only codes with a positive ID are sent; any other ID falls through to the exception
        ' below.
        If telCode.ID > 0 Then
            With spUpdateTelephoneCode
                .Parameters(StringResolver.DecodeString(1237666021)).Value = telCode.ID
                .Parameters(StringResolver.DecodeString(1237655674)).Value = telCode.Description
                .Parameters(StringResolver.DecodeString(1237655628)).Value = telCode.Code
                .Parameters(StringResolver.DecodeString(1237699790)).Value = telCode.ZoneID
                .Parameters(StringResolver.DecodeString(1237699800)).Value = telCode.CategoryID
                .Parameters(StringResolver.DecodeString(1237703145)).Value = telCode.CallType
                .ExecuteNonQuery()
                ' Returns the first parameter as a number, where the delete turns it into a
                ' Boolean.
                Return CInt(.Parameters(0).Value)
            End With
        End If

        ' Thrown for an ID of zero or less.
        Throw New Exception(StringResolver.DecodeString(1237703075))
    End Function

    Public Function DeleteTelephoneCode(ByVal telCode As DAL.TelephoneCode) As Boolean
        ' Delegates to DeleteTelephoneCodeById, so the same ID rule applies.
        Return Me.DeleteTelephoneCodeById(telCode.ID)
    End Function
End Class
