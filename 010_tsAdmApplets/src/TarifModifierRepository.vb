' Maps TarifModifier objects to stored procedures on one shared SqlConnection: insert, read by ID
' or by tarif, update and delete. Each command comes from MSSQL.NewCommand and has its parameters
' filled by name. After execution, the first parameter's value is read back as the new ID or as a
' positive-means-success result. Both read methods throw when the repository was built with no
' connection; the write methods do not check it.
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class TarifModifierRepository

    ''' <summary>
    ''' May be Nothing; only GetTarifModifier and GetTarifModifiersByTarif test for that.
    ''' </summary>
    Private _sqlcon As SqlConnection

    Public Sub New(ByVal sqlcon As SqlConnection)
        _sqlcon = sqlcon
    End Sub

    Public Function InsertTarifModifier(ByVal modifier As TarifModifier) As Integer
        Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237702421), True)
        Dim result As Integer

        With sqlcomm
            .Parameters(StringResolver.DecodeString(1237698569)).Value = modifier.DayType
            .Parameters(StringResolver.DecodeString(1237701872)).Value = modifier.TarifID
            .Parameters(StringResolver.DecodeString(1237701857)).Value = modifier.TimeFrom
            .Parameters(StringResolver.DecodeString(1237701841)).Value = modifier.TimeTo
            .Parameters(StringResolver.DecodeString(1237701827)).Value = modifier.Tarif
            .ExecuteNonQuery()
            ' The new ID is written back to the modifier, which UpdateTarifModifier and
            ' DeleteTarifModifier need because they reject an ID of zero or less.
            result = CInt(.Parameters(0).Value)
            modifier.ID = result
        End With

        Return result
    End Function

    Public Function GetTarifModifier(ByVal id As Integer) As TarifModifier
        If _sqlcon IsNot Nothing Then
            ' The same procedure as GetTarifModifiersByTarif, here given the ID parameter instead
            ' of the tarif; only the first row is used.
            Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237701822), True)
            sqlcomm.Parameters(StringResolver.DecodeString(1237666021)).Value = id

            Using rdr As SqlDataReader = sqlcomm.ExecuteReader()
                If rdr.Read() Then
                    Return New TarifModifier(rdr)
                End If
            End Using

            ' No matching row returns Nothing rather than throwing.
            Return Nothing
        End If

        ' Reached only when the connection is Nothing.
        Throw New Exception(StringResolver.DecodeString(1237697956))
    End Function

    Public Function GetTarifModifiersByTarif(ByVal tarifId As Integer) As List(Of TarifModifier)
        Dim result As New List(Of TarifModifier)

        If _sqlcon IsNot Nothing Then
            Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237701822), True)
            sqlcomm.Parameters(StringResolver.DecodeString(1237701872)).Value = tarifId

            Using rdr As SqlDataReader = sqlcomm.ExecuteReader()
                ' Every row becomes a modifier; no rows gives an empty list.
                While rdr.Read()
                    result.Add(New TarifModifier(rdr))
                End While
            End Using

            Return result
        End If

        Throw New Exception(StringResolver.DecodeString(1237697956))
    End Function

    Public Function UpdateTarifModifier(ByVal modifier As TarifModifier) As Boolean
        ' Only modifiers that already have a positive ID are updated. Unlike the insert, TarifID
        ' is not passed here.
        If modifier.ID > 0 Then
            Dim sqlcomm As SqlCommand = MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237701789), True)

            With sqlcomm
                .Parameters(StringResolver.DecodeString(1237666021)).Value = modifier.ID
                .Parameters(StringResolver.DecodeString(1237698569)).Value = modifier.DayType
                .Parameters(StringResolver.DecodeString(1237701857)).Value = modifier.TimeFrom
                .Parameters(StringResolver.DecodeString(1237701841)).Value = modifier.TimeTo
                .Parameters(StringResolver.DecodeString(1237701827)).Value = modifier.Tarif
            End With

            sqlcomm.ExecuteNonQuery()
            ' True when the first parameter comes back greater than zero.
            Return CInt(sqlcomm.Parameters(0).Value) > 0
        End If

        ' Thrown for an ID of zero or less.
        Throw New Exception(StringResolver.DecodeString(1237699014))
    End Function

    Public Function DeleteTarifModifier(ByVal modifier As TarifModifier) As Boolean
        Return Me.DeleteTarifModifierById(modifier.ID)
    End Function

    Public Function DeleteTarifModifierById(ByVal id As Integer) As Boolean
        Dim result As Boolean

        ' An ID of zero or less skips the database and returns False, the default value of result.
        If id > 0 Then
            With MSSQL.NewCommand(_sqlcon, StringResolver.DecodeString(1237701759), True)
                .Parameters(StringResolver.DecodeString(1237666021)).Value = id
                .ExecuteNonQuery()
                Return CInt(.Parameters(0).Value) > 0
            End With
        End If

        Return result
    End Function

End Class
