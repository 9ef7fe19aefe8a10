' Wraps the database calls for subscriber records. Each method gets a stored-procedure command
' from NewCommand, fills its named parameters from the arguments, runs it and turns the outcome
' into a return value. Ids and success flags are read back from the command's first parameter
' after it runs. List and detail methods return the open SqlDataReader, and the caller must read
' and close it. No state is kept between calls. Errors are handled in three ways: some methods
' leave them unguarded, Save and Save2 catch them into False, and others skip them with On Error
' Resume Next.
Option Explicit On

Namespace Classes
    Friend Class cSQLAbonent
        ''' <summary>
        ''' Runs the copy procedure with the source id and returns the value left in the command's
        ''' first parameter. The scalar returned by ExecuteScalar is discarded, and a database error
        ''' propagates to the caller.
        ''' </summary>
        Function Copy(ByVal id As Integer) As Integer
            Dim cmd As System.Data.SqlClient.SqlCommand

            cmd = NewCommand("ab_mc_abonentcopy", True)
            cmd.Parameters("@fromid").Value = id
            cmd.ExecuteScalar()
            Copy = cmd.Parameters(0).Value
        End Function

        ''' <summary>
        ''' Every field is an optional ByRef Object. A field that is left out stays Nothing rather
        ''' than DBNull and is assigned to its parameter unchanged. Returns True only when
        ''' ExecuteNonQuery completes and False when it throws. A failure while looking up a
        ''' parameter by name comes before the Try block, so it is not caught.
        ''' </summary>
        Function Save(ByVal id As Integer, Optional ByRef FirstName As Object = Nothing, Optional ByRef SecondName As Object = Nothing, Optional ByRef LastName As Object = Nothing, Optional ByRef City As Object = Nothing, Optional ByRef Street As Object = Nothing, Optional ByRef House As Object = Nothing, Optional ByRef Flat As Object = Nothing, Optional ByRef EMail As Object = Nothing, Optional ByRef Description As Object = Nothing, Optional ByRef AuthCode As Object = Nothing, Optional ByRef Password As Object = Nothing, Optional ByRef IsPublic As Object = Nothing, Optional ByRef AbonentPlaneID As Object = Nothing, Optional ByRef Credit As Object = Nothing, Optional ByRef RestrictType As Object = Nothing, Optional ByRef AbonentType As Object = Nothing, Optional ByRef FullName As Object = Nothing, Optional ByRef Code As Object = Nothing, Optional ByRef ZipCode As Object = Nothing, Optional ByRef PersonalCode As Object = Nothing, Optional ByRef ContractID As Object = Nothing, Optional ByRef Information_Renamed As Object = Nothing, Optional ByRef PrivilegesInfo As Object = Nothing, Optional ByRef Area As Object = Nothing, Optional ByRef ContractDate As Object = Nothing, Optional ByRef Building As Object = Nothing, Optional ByRef FloorNumber As Object = Nothing, Optional ByRef City2 As Object = Nothing, Optional ByRef ZipCode2 As Object = Nothing, Optional ByRef Area2 As Object = Nothing, Optional ByRef House2 As Object = Nothing, Optional ByRef Street2 As Object = Nothing, Optional ByRef Flat2 As Object = Nothing, Optional ByRef FloorNumber2 As Object = Nothing, Optional ByRef Building2 As Object = Nothing) As Boolean
            Dim cmd As System.Data.SqlClient.SqlCommand

            cmd = NewCommand("ab_mc_abonentsave", True)
            cmd.Parameters("@ID").Value = id
            cmd.Parameters("@FirstName").Value = FirstName
            cmd.Parameters("@SecondName").Value = SecondName
            cmd.Parameters("@LastName").Value = LastName
            cmd.Parameters("@City").Value = City
            cmd.Parameters("@zipcode").Value = ZipCode
            cmd.Parameters("@area").Value = Area
            cmd.Parameters("@House").Value = House
            cmd.Parameters("@Street").Value = Street
            cmd.Parameters("@Flat").Value = Flat
            cmd.Parameters("@FloorNumber").Value = FloorNumber
            cmd.Parameters("@Building").Value = Building
            cmd.Parameters("@City2").Value = City2
            cmd.Parameters("@zipcode2").Value = ZipCode2
            cmd.Parameters("@area2").Value = Area2
            cmd.Parameters("@House2").Value = House2
            cmd.Parameters("@Street2").Value = Street2
            cmd.Parameters("@Flat2").Value = Flat2
            cmd.Parameters("@FloorNumber2").Value = FloorNumber2
            cmd.Parameters("@Building2").Value = Building2
            cmd.Parameters("@EMail").Value = EMail
            cmd.Parameters("@Description").Value = Description
            cmd.Parameters("@AuthCode").Value = AuthCode
            cmd.Parameters("@Password").Value = Password
            cmd.Parameters("@IsPublic").Value = IsPublic
            cmd.Parameters("@AbonentPlaneID").Value = AbonentPlaneID
            cmd.Parameters("@Credit").Value = Credit
            cmd.Parameters("@RestrictType").Value = RestrictType
            cmd.Parameters("@abonenttype").Value = AbonentType
            cmd.Parameters("@fullname").Value = FullName
            cmd.Parameters("@code").Value = Code
            cmd.Parameters("@personalcode").Value = PersonalCode
            cmd.Parameters("@contractid").Value = ContractID
            ' A DBNull contract date is sent as 1900-01-01. A Nothing value is not DBNull, so it
            ' passes through unchanged. IIf evaluates both branches, but DateSerial has no side
            ' effect here.
            cmd.Parameters("@contractdate").Value = IIf(IsDBNull(ContractDate), DateSerial(1900, 1, 1), ContractDate)
            cmd.Parameters("@information").Value = Information_Renamed
            cmd.Parameters("@privilegesinfo").Value = PrivilegesInfo

            Try
                cmd.ExecuteNonQuery()
            Catch
                Save = False
                Exit Function
            End Try

            Save = True
        End Function

        ''' <summary>
        ''' Follows the same pattern as Save for the three banking fields, through a separate
        ''' procedure. False means ExecuteNonQuery threw, and the other columns are not touched
        ''' here.
        ''' </summary>
        Function Save2(ByVal id As Integer, Optional ByRef BankAccount As Object = Nothing, Optional ByRef BankMFO As Object = Nothing, Optional ByRef TaxCode As Object = Nothing) As Boolean
            Dim cmd As System.Data.SqlClient.SqlCommand

            cmd = NewCommand("ab_mc_abonentsave2", True)
            cmd.Parameters("@ID").Value = id
            cmd.Parameters("@bankaccount").Value = BankAccount
            cmd.Parameters("@bankmfo").Value = BankMFO
            cmd.Parameters("@taxcode").Value = TaxCode

            Try
                cmd.ExecuteNonQuery()
            Catch
                Save2 = False
                Exit Function
            End Try

            Save2 = True
        End Function

        ''' <summary>
        ''' Creates a subscriber under a department and returns the new id from the first parameter.
        ''' On Error Resume Next skips every failure, so the result is whatever that parameter
        ''' holds. If the command was never created, Add keeps 0.
        ''' </summary>
        Function Add(ByVal DepartmentID As Integer, ByRef LastName As String) As Integer
            On Error Resume Next

            Dim cmd As System.Data.SqlClient.SqlCommand


            cmd = NewCommand("ab_mc_abonentadd", True)
            cmd.Parameters("@departmentid").Value = DepartmentID
            cmd.Parameters("@lastname").Value = LastName
            cmd.ExecuteNonQuery()
            Add = cmd.Parameters(0).Value
        End Function

        Function CalculateAmount() As Integer
            On Error Resume Next

            Dim rec As System.Data.SqlClient.SqlDataReader


            ' Counts subscribers active at the server's current time. A missing ConnectDate counts
            ' as 1900-01-01 and a missing DisconnectDate as 3000-01-01. So a row with both dates
            ' null is counted, while a row whose DisconnectDate has passed is not.
            rec = GetRecordset("SELECT COUNT(ID) FROM ab_mc_abonents WHERE Getdate() BETWEEN ISNULL(ConnectDate,'19000101') AND ISNULL(DisconnectDate,'30000101')")
            CalculateAmount = rec.GetInt32(0)
            ' If the query failed, the errors are skipped, the count stays 0 and this Close fails
            ' silently.
            rec.Close()
        End Function

        ''' <summary>
        ''' Returns True when the procedure leaves a nonzero value in the first parameter: for
        ''' example, 1 gives True and 0 gives False. Skipped errors leave the result to whatever
        ''' that parameter holds.
        ''' </summary>
        Function Delete(ByVal id As Integer) As Boolean
            On Error Resume Next

            Dim cmd As System.Data.SqlClient.SqlCommand


            cmd = NewCommand("ab_mc_abonentdelete", True)
            cmd.Parameters("@id").Value = id
            cmd.ExecuteNonQuery()
            Delete = cmd.Parameters(0).Value <> 0
        End Function

        ''' <summary>
        ''' The default id 0 is sent as given. The reader is returned open for the caller to close.
        ''' Errors are skipped, so a failed call returns Nothing.
        ''' </summary>
        Function Details(Optional ByVal id As Integer = 0) As System.Data.SqlClient.SqlDataReader
            On Error Resume Next

            Dim cmd As System.Data.SqlClient.SqlCommand


            cmd = NewCommand("ab_mc_abonentdetails", True)
            cmd.Parameters("@id").Value = id
            Details = cmd.ExecuteReader
        End Function

        Function MoveTo(ByRef id As Integer, ByVal DepartmentID As Integer) As Boolean
            Dim cmd As System.Data.SqlClient.SqlCommand


            cmd = NewCommand("ab_mc_abonentmoveto", True)
            cmd.Parameters("@id").Value = id
            cmd.Parameters("@newparent").Value = DepartmentID
            cmd.ExecuteNonQuery()
            MoveTo = cmd.Parameters(0).Value <> 0
        End Function


        ''' <summary>
        ''' Both dates are typed Object, so DBNull can be passed for either end.
        ''' </summary>
        Function SaveConnectionDate(ByRef id As Integer, ByVal ConnectionDate As Object, ByVal DisconnectionDate As Object) As Boolean
            On Error Resume Next

            Dim cmd As System.Data.SqlClient.SqlCommand


            cmd = NewCommand("ab_mc_abonentconnectionsave", True)
            cmd.Parameters("@id").Value = id
            cmd.Parameters("@connectdate").Value = ConnectionDate
            cmd.Parameters("@disconnectdate").Value = DisconnectionDate
            cmd.ExecuteNonQuery()

            ' False is set if ExecuteNonQuery raised an error, so the result reflects success.
            SaveConnectionDate = (Err.Number = 0)
        End Function

        Function AllAbonents() As System.Data.SqlClient.SqlDataReader
            Dim cmd As System.Data.SqlClient.SqlCommand


            ' Takes no parameters and returns every row the procedure yields as an open reader.
            cmd = NewCommand("ab_db_allabonentslist", True)
            AllAbonents = cmd.ExecuteReader
        End Function

        Function VirtualAbonents(Optional ByVal pbxid As Integer = 0, Optional ByVal nodeid As Integer = 0) As System.Data.SqlClient.SqlDataReader
            Dim cmd As System.Data.SqlClient.SqlCommand


            cmd = NewCommand("ab_mc_abonentsvirtual", True)
            ' pbxid or nodeid is sent only when it is positive. Zero or a negative value leaves
            ' that parameter as NewCommand created it.
            If pbxid > 0 Then cmd.Parameters("@pbxid").Value = pbxid
            If nodeid > 0 Then cmd.Parameters("@nodeid").Value = nodeid
            VirtualAbonents = cmd.ExecuteReader
        End Function

        ''' <summary>
        ''' Looks up an id by last name only, sending the first and second names as DBNull. Return
        ''' converts the first parameter to Integer, and that conversion throws if the value is
        ''' DBNull.
        ''' </summary>
        Function IDForSurname(ByVal nodeid As Integer, ByVal Surname As String) As Integer
            Dim cmd As System.Data.SqlClient.SqlCommand
            cmd = NewCommand("ab_mc_abonentbyname", True)
            cmd.Parameters("@nodeid").Value = nodeid
            cmd.Parameters("@lastname").Value = Surname
            cmd.Parameters("@name").Value = System.DBNull.Value
            cmd.Parameters("@secondname").Value = System.DBNull.Value
            cmd.ExecuteNonQuery()
            Return cmd.Parameters(0).Value
        End Function

        Public Function SearchAbonent(ByVal searchstring As String) As System.Data.SqlClient.SqlDataReader
            Dim cmd As System.Data.SqlClient.SqlCommand
            ' The search text goes in as a parameter, not inside SQL text. The reader is returned
            ' open.
            cmd = NewCommand("ab_mc_abonentsearch", True)
            cmd.Parameters("@searchstring").Value = searchstring
            SearchAbonent = cmd.ExecuteReader
        End Function

        Public Function SearchAbonent2(ByVal pbxid As Integer, ByVal DN As String, ByVal RecDate As Date) As System.Data.SqlClient.SqlDataReader
            Dim cmd As System.Data.SqlClient.SqlCommand
            ' Searches by PBX id, DN string and record date, and returns an open reader.
            cmd = NewCommand("ab_mc_abonentsearch2", True)
            cmd.Parameters("@pbxid").Value = pbxid
            cmd.Parameters("@dn").Value = DN
            cmd.Parameters("@recdate").Value = RecDate
            SearchAbonent2 = cmd.ExecuteReader
        End Function

        Public Function SearchAbonentByID(ByVal id As Integer) As System.Data.SqlClient.SqlDataReader
            Dim sSQLstring As String

            ' id is an Integer, so formatting inserts only its digits, with a sign if negative.
            ' For example, 42 gives "WHERE ID=42".
            sSQLstring = String.Format("SELECT ID,FirstDN,LastName, FirstName, SecondName FROM ab_mc_abonents WHERE ID={0}", id)
            SearchAbonentByID = GetRecordset(sSQLstring)
        End Function

        ''' <summary>
        ''' Returns True when the first parameter is nonzero. Errors are skipped, so a failed call
        ''' yields that parameter's value or False.
        ''' </summary>
        Function ClearDebit(ByVal id As Integer) As Boolean
            On Error Resume Next

            Dim cmd As System.Data.SqlClient.SqlCommand

            cmd = NewCommand("ab_clearabonentdebit", True)
            cmd.Parameters("@id").Value = id
            cmd.ExecuteNonQuery()
            ClearDebit = cmd.Parameters(0).Value <> 0
        End Function
    End Class
End Namespace
