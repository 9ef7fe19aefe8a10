' Reads and writes currency records through stored procedures on a connection handed in at
' construction. No method here opens or closes that connection. Most methods build their command
' with MSSQL.NewCommand, fill named parameters and execute it. They then either map reader rows
' into CurrencyName objects or read the first parameter back after execution as the integer
' result. The connection field is the only state kept between calls.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class CurrencyNameRepository
    Private rconn As SqlClient.SqlConnection

    Friend Sub New(ByVal _conn As SqlClient.SqlConnection)
        Me.rconn = _conn
    End Sub

    ''' <summary>
    ''' Only the first row the procedure returns is mapped. An empty result gives Nothing, so
    ''' callers must check before use.
    ''' </summary>
    Public Function GetCurrencyName(ByVal ID As Integer) As CurrencyName
        Dim ret As CurrencyName
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "currency_select", True)
        cmd.Parameters("@ID").Value = ID
        Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            If rdr.Read() Then
                Dim tv As CurrencyName

                tv = New CurrencyName(rdr)
                ret = tv
            Else
                Return Nothing
            End If
        End Using

        Return ret
    End Function

    ''' <summary>
    ''' Runs "currency_clean" as plain command text rather than as a procedure, and converts the
    ''' first column of the first row with CInt. No rows makes ExecuteScalar return Nothing, which
    ''' CInt turns into 0. A database null makes CInt throw instead.
    ''' </summary>
    Public Function GetMainCurrencyId() As Integer
        Dim cmd As New SqlClient.SqlCommand("currency_clean", rconn)
        cmd.CommandType = CommandType.Text
        Return CInt(cmd.ExecuteScalar())
    End Function
    ''' <summary>
    ''' Errors are passed to the caller.
    ''' </summary>
    Public Function SetMainCurrency(ByVal currencyId As Integer) As Integer
        ' Parameters(0) is read only after ExecuteNonQuery, so its value is whatever the procedure
        ' left in that first parameter. It is returned unchanged.
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "currency_delete_datas", True)
        cmd.Parameters("@ID").Value = currencyId
        cmd.ExecuteNonQuery()
        Return CInt(cmd.Parameters(0).Value)
    End Function


    ''' <summary>
    ''' Name, description and code are passed as given. The returned integer is the first parameter
    ''' as the procedure left it after execution.
    ''' </summary>
    Public Function InsertCurrencyName(ByVal name As String, ByVal description As String, ByVal code As String) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "currency_insert", True)
        With cmd
            .Parameters("@Name").Value = name
            .Parameters("@Description").Value = description
            .Parameters("@Code").Value = code
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    Public Function UpdateCurrencyName(ByVal Tarif As CurrencyName) As Integer
        ' An ID of zero or below is refused with an ERR_NODBID exception before any database call.
        ' DeleteCurrencyNameById instead returns False for the same input.
        If Tarif.ID > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "currency_update", True)
            With cmd
                With .Parameters
                    .Item("@ID").Value = Tarif.ID
                    .Item("@Name").Value = Tarif.Name
                    .Item("@Description").Value = Tarif.Description
                    .Item("@Code").Value = Tarif.Code
                End With
                .ExecuteNonQuery()
            End With
            Dim affectedrows As Integer = CInt(cmd.Parameters(0).Value)
            Return affectedrows
        Else
            Throw New Exception(ERR_NODBID)
        End If
    End Function
    ''' <summary>
    ''' Delegates with the object's ID. A Nothing argument raises NullReferenceException before the
    ''' database is touched.
    ''' </summary>
    Public Function DeleteCurrencyName(ByVal Tarif As CurrencyName) As Boolean
        Return DeleteCurrencyNameById(Tarif.ID)
    End Function
    Public Function DeleteCurrencyNameById(ByVal id As Integer) As Boolean
        ' IDs of zero or below give False with no database call.
        If id > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "currency_delete", True)
            With cmd
                .Parameters("@ID").Value = id
                .ExecuteNonQuery()
            End With
            Dim affectedrows As Integer = CInt(cmd.Parameters(0).Value)
            ' True only when the first parameter reports at least one affected row.
            Return affectedrows > 0
        Else
            Return False
        End If
    End Function

    Public Function ListCurrencyNames() As List(Of CurrencyName)
        Dim ret As New List(Of CurrencyName)
        Dim cmd As SqlClient.SqlCommand
        cmd = MSSQL.NewCommand(rconn, "currency_select", True)
        Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            While rdr.Read()
                Dim tv As CurrencyName
                tv = New CurrencyName(rdr)
                ret.Add(tv)
            End While
        End Using

        Return ret
    End Function

End Class
