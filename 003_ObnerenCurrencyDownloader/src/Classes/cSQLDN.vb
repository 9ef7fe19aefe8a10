' Wraps the stored procedures that manage DN records belonging to a subscriber. Each method fills
' a command from NewCommand, runs it, and either reads an id or flag from the command's first
' parameter or returns an open SqlDataReader. An unset date argument arrives as the minimum Date
' value. Add strips the time from both dates and Save sends them unchanged. IsExist2 widens unset
' dates to a 1900 to 3000 range before checking.
Option Explicit On

Namespace Classes
Friend Class cSQLDN
    Function Add(ByVal AbonentId As Integer, ByRef DN As String, Optional ByVal Description As String = vbNullString, Optional ByVal dtaFrom As Date = #12:00:00 AM#, Optional ByVal dtaTo As Date = #12:00:00 AM#, Optional ByVal AbonentPlaneID As Integer = 0, Optional ByVal PBXID As Integer = 0) As Integer
        Dim cmd As System.Data.SqlClient.SqlCommand


        On Error Resume Next
        cmd = NewCommand("ab_mc_dnadd", True)
        cmd.Parameters("@abonentid").Value = AbonentId
        cmd.Parameters("@dn").Value = DN
        cmd.Parameters("@description").Value = Description
        ' IsDBNull is always False for a Date, so both dates are always cut to midnight. The cut
        ' happens through a round trip via date text in the current culture.
        If Not IsDBNull(dtaFrom) Then dtaFrom = DateValue(dtaFrom.ToString)
        If Not IsDBNull(dtaTo) Then dtaTo = DateValue(dtaTo.ToString)
        cmd.Parameters("@fromdate").Value = dtaFrom
        cmd.Parameters("@todate").Value = dtaTo
        cmd.Parameters("@abonentplaneid").Value = AbonentPlaneID
        cmd.Parameters("@pbxid").Value = PBXID
        cmd.ExecuteNonQuery()
        ' Skipped errors mean a failed run returns the first parameter's value, or 0.
        Add = cmd.Parameters(0).Value
    End Function

    Function Save(ByVal id As Integer, ByVal DN As String, Optional ByVal Description As String = vbNullString, Optional ByVal dtaFrom As Date = #12:00:00 AM#, Optional ByVal dtaTo As Date = #12:00:00 AM#, Optional ByVal AbonentPlaneID As Integer = 0, Optional ByVal PBXID As Integer = 0) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand


        On Error Resume Next
        cmd = NewCommand("ab_mc_dnsave", True)
        cmd.Parameters("@id").Value = id
        cmd.Parameters("@dn").Value = DN
        cmd.Parameters("@description").Value = Description
        ' Unlike in Add, these dates keep their time part.
        cmd.Parameters("@fromdate").Value = dtaFrom
        cmd.Parameters("@todate").Value = dtaTo
        cmd.Parameters("@abonentplaneid").Value = AbonentPlaneID
        cmd.Parameters("@pbxid").Value = PBXID
        ' Discards any error skipped while filling parameters. Err is not read afterwards, so the
        ' result comes only from the first parameter.
        Err.Clear()
        cmd.ExecuteNonQuery()
        Save = cmd.Parameters(0).Value <> 0
    End Function

    Function IsExist(ByVal PBXID As Integer, ByRef DN As String) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_dnisexist", True)
        cmd.Parameters("@pbxid").Value = PBXID
        cmd.Parameters("@dn").Value = DN
        cmd.ExecuteNonQuery()
        ' Returns True when the first parameter converts to an Integer above 0. CInt throws on
        ' DBNull, and nothing here catches it.
        IsExist = CInt(cmd.Parameters(0).Value) > 0
    End Function

    Function SetPrimary(ByVal id As Integer) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand

        cmd = NewCommand("ab_mc_dnsetprimary", True)
        cmd.Parameters("@id").Value = id
        cmd.ExecuteNonQuery()
        ' Returns True whenever ExecuteNonQuery returns. A database error propagates instead of
        ' producing False.
        SetPrimary = True
    End Function

    Function Delete(ByVal id As Integer) As Boolean
        On Error Resume Next

        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_dndelete", True)
        cmd.Parameters("@id").Value = id
        cmd.ExecuteNonQuery()
        Delete = cmd.Parameters(0).Value <> 0
    End Function

    Function Details(Optional ByVal AbonentId As Integer = 0) As System.Data.SqlClient.SqlDataReader
        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_dnlist", True)
        ' The default 0 is sent as given. The reader is returned open.
        cmd.Parameters("@abonentid").Value = AbonentId
        Details = cmd.ExecuteReader
    End Function

    Function Details2(ByVal id As Integer) As System.Data.SqlClient.SqlDataReader
        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_dndetails", True)
        cmd.Parameters("@id").Value = id
        Details2 = cmd.ExecuteReader
    End Function

    Function AllDNs() As System.Data.SqlClient.SqlDataReader
        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_db_alldnlist", True)
        AllDNs = cmd.ExecuteReader
    End Function

    Function IDForDN(ByVal AbonentId As Integer, ByVal DN As String) As Integer
        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_dnidbydn", True)
        cmd.Parameters("@abonentid").Value = AbonentId
        cmd.Parameters("@dn").Value = DN
        cmd.ExecuteNonQuery()
        ' Returns the first parameter's value converted to Integer. There is no handler, so a
        ' DBNull result throws.
        IDForDN = cmd.Parameters(0).Value
    End Function

    Function IsExist2(ByVal PBXID As Integer, ByVal DN As String, ByVal DateFrom As Date, ByVal DateTo As Date, ByVal AbonentId As Integer) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand

        ' An unset date becomes an open end: 1900-01-01 for the start and 3000-01-01 for the end.
        ' These match the bounds CalculateAmount uses for missing dates.
        If DateFrom = #12:00:00 AM# Then DateFrom = DateSerial(1900, 1, 1)
        If DateTo = #12:00:00 AM# Then DateTo = DateSerial(3000, 1, 1)
        cmd = NewCommand("ab_mc_dnisexist2", True)
        cmd.Parameters("@PBXID").Value = PBXID
        cmd.Parameters("@abonentid").Value = AbonentId
        cmd.Parameters("@dn").Value = DN
        cmd.Parameters("@datefrom").Value = DateFrom
        cmd.Parameters("@dateto").Value = DateTo
        cmd.ExecuteNonQuery()
        IsExist2 = cmd.Parameters(0).Value <> 0
    End Function
End Class
End Namespace
