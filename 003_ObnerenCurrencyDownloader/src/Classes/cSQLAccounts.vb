' Wraps the subscriber account stored procedures. Each method asks NewCommand for a command on a
' named procedure, sets its parameters by name, executes it and turns the outcome into a plain
' value. Most write calls report success as a non-zero first parameter read after execution. The
' reader calls return the SqlDataReader still open, so the caller reads and closes it. The class
' keeps no fields, so each call stands alone.
Namespace Classes
''' <summary>
''' Subscriber account calls. Every method except GetDebt and GetPayment resumes past errors, so failures show up only as default
''' results.
''' </summary>
Class cSQLAccounts


    ''' <summary>
    ''' Records a cost for the subscriber on RecDate and returns whether the procedure's first
    ''' parameter came back non-zero.
    ''' </summary>
    Public Function AddCostToAccount(ByVal Abonentid As Integer, ByVal RecDate As Date, ByVal Amount As Decimal) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_addcosttoaccount", True)
        cmd.Parameters("@abonentid").Value = Abonentid
        cmd.Parameters("@recdate").Value = RecDate
        cmd.Parameters("@cost").Value = Amount
        cmd.ExecuteNonQuery()
        ' If CInt fails, for example on a NULL first parameter, Resume Next skips this assignment
        ' and the function keeps its default False.
        AddCostToAccount = (CInt(cmd.Parameters(0).Value) <> 0)
        cmd = Nothing
    End Function

    ''' <summary>
    ''' Posts a payment with its text, bank authority and payment type, and reads success as
    ''' AddCostToAccount does.
    ''' </summary>
    Public Function AddPayment(ByVal Abonentid As Integer, ByVal RecDate As Date, ByVal Amount As Decimal, ByVal Description As String, ByVal BankAuthority As String, ByVal PaymentType As Integer) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_addpayment", True)
        cmd.Parameters("@abonentid").Value = Abonentid
        cmd.Parameters("@recdate").Value = RecDate
        cmd.Parameters("@amount").Value = Amount
        cmd.Parameters("@description").Value = Description
        cmd.Parameters("@bankauthority").Value = BankAuthority
        cmd.Parameters("@paymenttype").Value = PaymentType

        cmd.ExecuteNonQuery()
        ' If this Return throws, execution resumes at the following line and the function ends
        ' with its default False.
        Return (CInt(cmd.Parameters(0).Value) <> 0)
        cmd = Nothing
    End Function

    ''' <summary>
    ''' DNid is ByRef but only read, so the caller's value is never changed.
    ''' </summary>
    Public Function AddCustomService(ByVal Abonentid As Integer, ByVal RecDate As Date, ByVal ServiceID As Integer, ByVal Amount As Decimal, ByVal Description As String, ByRef DNid As Integer) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_addcustomservice", True)
        cmd.Parameters("@abonentid").Value = Abonentid
        cmd.Parameters("@recdate").Value = RecDate
        cmd.Parameters("@serviceid").Value = ServiceID
        cmd.Parameters("@amount").Value = Amount
        cmd.Parameters("@description").Value = Description
        ' A DNid of zero or below is sent as DBNull: DNid 0 reaches the procedure as NULL, while
        ' DNid 7 is sent as 7.
        cmd.Parameters("@dnid").Value = IIf(DNid > 0, DNid, DBNull.Value)

        cmd.ExecuteNonQuery()
        Return (CInt(cmd.Parameters(0).Value) <> 0)
        cmd = Nothing
    End Function

    ''' <summary>
    ''' Returns the item's rows as an open reader; if executing fails, the Return is skipped and the
    ''' caller gets Nothing.
    ''' </summary>
    Public Function ItemDetails(ByRef id As Integer) As SqlClient.SqlDataReader
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_itemdetails", True)
        cmd.Parameters("@id").Value = id
        Return cmd.ExecuteReader
        cmd = Nothing
    End Function

    ''' <summary>
    ''' Each value is an Object passed to its parameter as given, so a DBNull from the caller
    ''' reaches the procedure unchanged; the ByRef arguments are never written.
    ''' </summary>
    Public Function ItemSave(ByVal id As Integer, ByRef Payment As Object, ByRef Charge As Object, ByRef BankAuthority As Object, ByRef PaymentType As Object, ByRef Description As Object) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_itemsave", True)
        cmd.Parameters("@id").Value = id
        cmd.Parameters("@payment").Value = Payment
        cmd.Parameters("@charge").Value = Charge
        cmd.Parameters("@bankauthority").Value = BankAuthority
        cmd.Parameters("@paymenttype").Value = PaymentType
        cmd.Parameters("@description").Value = Description
        cmd.ExecuteNonQuery()
        Return (CInt(cmd.Parameters(0).Value) <> 0)
        cmd = Nothing
    End Function

    ''' <summary>
    ''' Returns the month view for the subscriber from FirstDayOfMonth; any error leaves the result
    ''' Nothing, so check it before reading.
    ''' </summary>
    Public Function MonthState(ByVal CurrentAbonentID As Integer, ByVal FirstDayOfMonth As Date) As SqlClient.SqlDataReader
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_month", True)
        cmd.Parameters("@abonentid").Value = CurrentAbonentID
        cmd.Parameters("@fromdate").Value = FirstDayOfMonth
        Return cmd.ExecuteReader
        cmd = Nothing
    End Function

    ''' <summary>
    ''' Same pattern as MonthState on the list procedure, returning Nothing on error.
    ''' </summary>
    Public Function MonthList(ByVal CurrentAbonentID As Integer, ByVal FirstDayOfMonth As Date) As SqlClient.SqlDataReader
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_list", True)
        cmd.Parameters("@abonentid").Value = CurrentAbonentID
        cmd.Parameters("@fromdate").Value = FirstDayOfMonth
        Return cmd.ExecuteReader
        cmd = Nothing
    End Function

    Public Function MonthPrepaid(ByVal CurrentAbonentID As Integer, ByVal FirstDayOfMonth As Date) As SqlClient.SqlDataReader
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_prepaid", True)
        cmd.Parameters("@abonentid").Value = CurrentAbonentID
        cmd.Parameters("@fromdate").Value = FirstDayOfMonth
        Return cmd.ExecuteReader
        cmd = Nothing
    End Function

    Public Function GetDebt(ByVal CurrentAbonentID As Integer, ByVal FirstDayOfMonth As Date) As Decimal
        ' GoTo 0 disables any error handler, so a failed command or a non-decimal value raises an
        ' exception to the caller.
        On Error GoTo 0
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_getdebt", True)
        cmd.Parameters("@abonentid").Value = CurrentAbonentID
        ' The month start is sent as @todate here, while the other month calls send it as
        ' @fromdate.
        cmd.Parameters("@todate").Value = FirstDayOfMonth
        cmd.ExecuteNonQuery()
        ' If @debt comes back NULL or the call fails, the error is raised to the caller.
        Return (cmd.Parameters("@debt").Value)
        cmd = Nothing
    End Function

    Public Function GetPayment(ByVal CurrentAbonentID As Integer, ByVal FirstDayOfMonth As Date) As Decimal
        On Error GoTo 0
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_getpayment", True)
        cmd.Parameters("@abonentid").Value = CurrentAbonentID
        cmd.Parameters("@fromdate").Value = FirstDayOfMonth
        cmd.ExecuteNonQuery()
        ' If @payment comes back NULL or the call fails, the error is raised to the caller.
        Return (cmd.Parameters("@payment").Value)
        cmd = Nothing
    End Function

    Public Function GetSummary(ByVal CurrentAbonentID As Integer, ByVal FirstDayOfMonth As Date) As SqlClient.SqlDataReader
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_getsummary", True)
        cmd.Parameters("@abonentid").Value = CurrentAbonentID
        cmd.Parameters("@fromdate").Value = FirstDayOfMonth
        Return cmd.ExecuteReader
        cmd = Nothing
    End Function

    ''' <summary>
    ''' Deletes the account item by id; the result is False on any error or a zero first parameter.
    ''' </summary>
    Public Function Delete(ByVal id As Integer) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_delete", True)
        cmd.Parameters("@id").Value = id
        cmd.ExecuteNonQuery()
        Return (CInt(cmd.Parameters(0).Value) <> 0)
        cmd = Nothing
    End Function

    ''' <summary>
    ''' Nothing clears Err.Number after the On Error line, so an error from building the command or
    ''' setting a parameter also makes the result False.
    ''' </summary>
    Public Function WriteServices(ByVal Abonentid As Integer, ByVal RecDate As Date) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_writeservices", True)
        cmd.Parameters("@abonentid").Value = Abonentid
        cmd.Parameters("@recdate").Value = RecDate
        cmd.ExecuteNonQuery()
        ' False is set if ExecuteNonQuery raised an error, so the result reflects success.
        WriteServices = (Err.Number = 0)
        cmd = Nothing
    End Function

    ''' <summary>
    ''' Same as WriteServices but keyed by pbxid rather than a subscriber id, with the same
    ''' error-based result.
    ''' </summary>
    Public Function WriteAllServices(ByVal pbxid As Integer, ByVal RecDate As Date) As Boolean
        On Error Resume Next
        Dim cmd As SqlClient.SqlCommand = NewCommand("ab_accounts_writeallservices", True)
        cmd.Parameters("@pbxid").Value = pbxid
        cmd.Parameters("@recdate").Value = RecDate
        cmd.ExecuteNonQuery()
        ' Reached even when execution failed, because errors resume at the next line, so the error state is checked.
        Return (Err.Number = 0)
        cmd = Nothing
    End Function

End Class
End Namespace
