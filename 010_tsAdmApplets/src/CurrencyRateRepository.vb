' Wraps currency-rate stored procedures on a connection passed to the constructor. The class never
' opens or closes that connection, so it must be open before any call. Reads turn each reader row
' into a CurrencyRate. Save, delete and insert run ExecuteNonQuery and take their outcome from the
' first parameter of the command built by MSSQL.NewCommand. Parameters are looked up by name, so a
' procedure that does not declare one makes the lookup throw.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class CurrencyRateRepository

    Private m_conn As SqlClient.SqlConnection

    Public Sub New(ByVal oConnection As SqlClient.SqlConnection)
        m_conn = oConnection
    End Sub

    ''' <summary>
    ''' Builds one CurrencyRate per row; no rows give an empty list, not Nothing.
    ''' </summary>
    Public Function GetRates(ByVal CurrencyID As Integer) As List(Of CurrencyRate)
        Dim l As New List(Of CurrencyRate)

        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, StringResolver.DecodeString(1237699363), True)
        cmd.Parameters("@CurrencyID").Value = CurrencyID
        Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            While dr.Read()
                l.Add(New CurrencyRate(dr))
            End While
        End Using
        Return l
    End Function

    Public Function GetRate(ByVal ID As Integer) As CurrencyRate
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, StringResolver.DecodeString(1237699363), True)
        cmd.Parameters("@ID").Value = ID
        ' Only the first row is used, and the Using block disposes the reader on both returns so
        ' the connection is free for the next command.
        Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            If dr.Read() Then
                Return New CurrencyRate(dr)
            Else
                Return Nothing
            End If
        End Using
    End Function

#Region " Курсы "

    Public Function SaveRate(ByVal rate As CurrencyRate) As Boolean
        ' An ID of zero or below is refused before any database call.
        If rate.ID <= 0 Then
            Throw New Exception("Нельзя сохранить курс без указания валюты!")
        Else
            Const SQL As String = "CurrencyRates_Save"

            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
            With cmd.Parameters
                .Item("@ID").Value = rate.ID
                .Item("@Date").Value = rate.RateDate
                .Item("@Value").Value = rate.RateValue
            End With
            cmd.ExecuteNonQuery()
            ' Any positive first-parameter value counts as success; zero or negative gives False.
            Return CType(cmd.Parameters(0).Value, Integer) > 0
        End If
    End Function

    Public Function DeleteRateById(ByVal ID As Integer) As Boolean
        Const SQL As String = "CurrencyRates_Delete"
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
        With cmd
            .Parameters("@ID").Value = ID
            .ExecuteNonQuery()
            Return CType(.Parameters(0).Value, Integer) > 0
        End With
    End Function

    Public Function DeleteRate(ByVal rate As CurrencyRate) As Boolean
        With rate
            If .ID > 0 Then
                Return DeleteRateById(rate.ID)
            Else
                ' Nothing converts to False here, so an unsaved rate reports no deletion without
                ' touching the database.
                Return Nothing
            End If
        End With
    End Function

    Public Function AddRate(ByVal CurrencyID As Integer, ByVal RateDate As Date, ByVal RateValue As Decimal) As Integer
        Const SQL As String = "CurrencyRates_Insert"

        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
        With cmd
            .Parameters("@CurrencyID").Value = CurrencyID
            .Parameters("@Date").Value = RateDate
            .Parameters("@Value").Value = RateValue
            .ExecuteNonQuery()
            ' Unlike save and delete, the raw first-parameter value is returned, not compared with
            ' zero.
            Return CType(.Parameters(0).Value, Integer)
        End With
    End Function

#End Region

End Class
