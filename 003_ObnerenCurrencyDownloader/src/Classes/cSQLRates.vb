' Stores and reads currency rates through stored procedures. Add returns the new id, and Delete
' and Save report a non-zero first parameter. Details returns an open reader filtered by rate id,
' currency id, both or neither.
Namespace Classes
Class cSQLRates
    Public Function Add(ByVal CurrencyID As Integer, ByVal Recdate As Date, ByVal Rate As Decimal) As Integer
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_rateadd", True)
        cmd.Parameters("@currencyid").Value = CurrencyID
        cmd.Parameters("@recdate").Value = Recdate
        cmd.Parameters("@rate").Value = Rate
        cmd.ExecuteNonQuery()
        Return cmd.Parameters(0).Value
        cmd = Nothing
    End Function

    Public Function Delete(ByVal id As Integer) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_ratedelete", True)
        cmd.Parameters("@id").Value = id
        cmd.ExecuteNonQuery()
        Return (CInt(cmd.Parameters(0).Value) <> 0)
        cmd = Nothing
    End Function

    Public Function Details(Optional ByVal id As Integer = Nothing, Optional ByVal CurrencyID As Integer = 0) As SqlClient.SqlDataReader
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_ratedetails", True)
        If id > 0 Then cmd.Parameters("@id").Value = id
        If CurrencyID > 0 Then cmd.Parameters("@currencyid").Value = CurrencyID
        Return cmd.ExecuteReader
    End Function

    Public Function Save(ByVal id As Integer, ByVal Recdate As Date, ByVal Rate As Decimal) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_ratesave", True)
        cmd.Parameters("@id").Value = id
        ' A Recdate equal to the default Date value, midnight on January 1 of year 1, is not sent,
        ' leaving @recdate to the procedure.
        If CDate(Recdate) <> CDate(Nothing) Then cmd.Parameters("@recdate").Value = Recdate
        ' Nothing as a Decimal is 0, so any rate of zero or more is sent and only a negative rate
        ' is left out: 0 is sent, while -1 is not.
        If Rate >= Nothing Then cmd.Parameters("@rate").Value = Rate

        cmd.ExecuteNonQuery()
        Return (CInt(cmd.Parameters(0).Value) <> 0)
        cmd = Nothing
    End Function
End Class
End Namespace
