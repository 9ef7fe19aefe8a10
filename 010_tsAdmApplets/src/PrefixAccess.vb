' Manages prefixes, which belong to a group, through stored procedures on the constructor's
' connection. GetPrefixes and GetPrefix share one procedure, filtering by group id or by record id
' respectively. AddPrefix takes raw values while UpdatePrefix takes a Prefix object, and both bind
' the same nine fields. Write results come from the command's first parameter after execution.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class PrefixAccess
    Private _connection As SqlConnection

    Public Sub New(ByVal connection As SqlConnection)
        _connection = connection
    End Sub

    Public Function GetPrefixes(ByVal groupId As Integer) As List(Of Prefix)
        Dim prefixes As New List(Of Prefix)
        ' This is the only method here that checks for a missing connection, and it throws instead
        ' of returning an empty list.
        If _connection IsNot Nothing Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237700808), True)
            cmd.Parameters(StringResolver.DecodeString(1237657629)).Value = groupId
            Using reader As SqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    prefixes.Add(New Prefix(reader))
                End While
            End Using
            Return prefixes
        End If
        Throw New Exception(StringResolver.DecodeString(1237697956))
    End Function

    ''' <summary>
    ''' Creates a prefix from separate values. The returned Integer is the command's first
    ''' parameter, not a row count computed here.
    ''' </summary>
    Public Function AddPrefix(ByVal groupId As Integer, ByVal name As String, ByVal code As String, ByVal replaceTo As String, ByVal providerId As Integer, ByVal isMask As Boolean, ByVal numberLength As Integer, ByVal fromDate As DateTime, ByVal toDate As DateTime) As Integer
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237700790), True)
        With cmd
            .Parameters(StringResolver.DecodeString(1237657629)).Value = groupId
            .Parameters(StringResolver.DecodeString(1237655694)).Value = name
            .Parameters(StringResolver.DecodeString(1237655628)).Value = code
            .Parameters(StringResolver.DecodeString(1237700760)).Value = replaceTo
            .Parameters(StringResolver.DecodeString(1237655454)).Value = providerId
            .Parameters(StringResolver.DecodeString(1237700751)).Value = isMask
            .Parameters(StringResolver.DecodeString(1237700729)).Value = numberLength
            .Parameters(StringResolver.DecodeString(1237700527)).Value = fromDate
            .Parameters(StringResolver.DecodeString(1237700511)).Value = toDate
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    Public Function UpdatePrefix(ByVal prefix As Prefix) As Boolean
        ' An ID above zero is required; otherwise the method throws before running anything. It
        ' returns True only when the first parameter comes back greater than zero.
        If prefix.ID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237700717), True)
            With cmd
                .Parameters(StringResolver.DecodeString(1237666021)).Value = prefix.ID
                .Parameters(StringResolver.DecodeString(1237655694)).Value = prefix.Name
                .Parameters(StringResolver.DecodeString(1237655628)).Value = prefix.Code
                .Parameters(StringResolver.DecodeString(1237700760)).Value = prefix.ReplaceTo
                .Parameters(StringResolver.DecodeString(1237655454)).Value = prefix.ProviderID
                .Parameters(StringResolver.DecodeString(1237700751)).Value = prefix.IsMask
                .Parameters(StringResolver.DecodeString(1237700729)).Value = prefix.NumberLength
                .Parameters(StringResolver.DecodeString(1237700527)).Value = prefix.FromDate
                .Parameters(StringResolver.DecodeString(1237700511)).Value = prefix.ToDate
            End With
            cmd.ExecuteNonQuery()
            Return CInt(cmd.Parameters(0).Value) > 0
        End If
        Throw New Exception(StringResolver.DecodeString(1237700694))
    End Function

    Public Function GetPrefix(ByVal id As Integer) As Prefix
        ' Same procedure as GetPrefixes, but it binds the record-id parameter instead of the group
        ' id. Only the first row is mapped, and Nothing comes back when there are no rows.
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237700808), True)
        cmd.Parameters(StringResolver.DecodeString(1237666021)).Value = id
        Using reader As SqlDataReader = cmd.ExecuteReader()
            If reader.Read() Then
                Return New Prefix(reader)
            End If
        End Using
        Return Nothing
    End Function

    Public Function DeletePrefix(ByVal prefix As Prefix) As Boolean
        ' A Nothing prefix throws rather than returning False.
        Return Me.DeletePrefixById(prefix.ID)
    End Function

    Public Function DeletePrefixById(ByVal id As Integer) As Boolean
        ' Non-positive ids return False without a database call. Otherwise the result is True when
        ' the first parameter is greater than zero.
        If id > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237700666), True)
            With cmd
                .Parameters(StringResolver.DecodeString(1237666021)).Value = id
                .ExecuteNonQuery()
                Return CInt(.Parameters(0).Value) > 0
            End With
        End If
        Return False
    End Function
End Class
