' Moves one customer's tariff data between a SQL Server database and an XML file that carries its
' own schema. ExportToFile fills a DataSet with twelve tables, maps every column to an XML
' attribute and writes the data with its schema. Import takes a file path, a stream or a URL (an
' XML file or a zip holding one) and runs on a worker thread behind a modal progress form. It
' inserts a new customer, then loads the tables in dependency order. Each step returns a map from
' IDs in the file to IDs in the database, and later steps use these maps to rewrite references.
Imports System.IO
Imports System.Threading
Imports System.Net
Imports System.Xml
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL
Imports Ionic.Zip

''' <summary>
''' The connection string, the telephone code map and the codes repository are instance fields
''' shared by every call, so two imports running at once on one instance would overwrite each
''' other's map.
''' </summary>
Friend NotInheritable Class TariffDataTransfer
    ''' <summary>
    ''' Carries one import job to the worker thread. Callers set either FilePath or DataStream, and
    ''' DoImport uses DataStream whenever it is not Nothing. Import fills in ProgressForm.
    ''' </summary>
    Private NotInheritable Class ImportRequest
        Public FilePath As String
        Public DataStream As Stream
        Public ProgressForm As frmProgress
    End Class

    Private mConString As String
    Private mTariffRule As Dictionary(Of Integer, Integer)
    Private mTelephoneCodes As TelephoneCodeRepository

    ''' <summary>
    ''' Export and import each open their own connection from this string, so it must be set before
    ''' either is called.
    ''' </summary>
    Public Function GetConnectionString() As String
        Return mConString
    End Function

    Public Sub SetConnectionString(ByVal NewValue As String)
        mConString = NewValue
    End Sub

    Public Sub ExportToFile(ByVal customerID As Integer, ByVal FileName As String)
        ' The DataSet takes the same name as the customer table, and that name becomes the root
        ' element of the written XML.
        Dim TMPSet As New DataSet(StringResolver.DecodeString(1237655072))
        TMPSet.ExtendedProperties.Add(StringResolver.DecodeString(1237655522), StringResolver.DecodeString(1237655516))

        Using Connection As New SqlConnection(GetConnectionString())
            Connection.Open()

            Dim Adapter As New SqlDataAdapter
            ' The parameter is looked up by name, so NewCommand must return the command with its
            ' parameters already present, or the indexer throws.
            Adapter.SelectCommand = MSSQL.NewCommand(Connection, StringResolver.DecodeString(1237655498), True)
            Adapter.SelectCommand.Parameters(StringResolver.DecodeString(1237666021)).Value = customerID
            ' DoImport reads row 0 of this table to create the new customer.
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237655072))

            Adapter.SelectCommand = MSSQL.NewCommand(Connection, StringResolver.DecodeString(1237655478), True)
            Adapter.SelectCommand.Parameters(StringResolver.DecodeString(1237655454)).Value = customerID
            ' ImportZones reads this table back on import.
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237655436))

            Adapter.SelectCommand = MSSQL.NewCommand(Connection, StringResolver.DecodeString(1237655416), True)
            Adapter.SelectCommand.Parameters(StringResolver.DecodeString(1237655454)).Value = customerID
            ' ImportTelephoneCodes reads this table.
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237655387))

            Adapter.SelectCommand = MSSQL.NewCommand(Connection, StringResolver.DecodeString(1237655383), True)
            Adapter.SelectCommand.Parameters(StringResolver.DecodeString(1237655454)).Value = customerID
            ' ImportIpNetworks reads this table.
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237655346))

            Adapter.SelectCommand = MSSQL.NewCommand(Connection, StringResolver.DecodeString(1237655329), True)
            ' No customer filter here, so the whole table is exported. ImportCategories matches
            ' these rows by name.
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237669769))

            Adapter.SelectCommand = MSSQL.NewCommand(Connection, StringResolver.DecodeString(1237655304), True)
            ' PrepareCurrenciesCache runs this same command against the target database, so the
            ' file and the cache have the same shape.
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237654772))

            Adapter.SelectCommand = MSSQL.NewCommand(Connection, StringResolver.DecodeString(1237654744), True)
            ' ImportPlanes reads this table.
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237654727))

            ' The customer ID is put into the query text with String.Format rather than passed as
            ' a parameter. ImportTariffs reads this table.
            Adapter.SelectCommand = New SqlCommand(String.Format(StringResolver.DecodeString(1237654706), customerID), Connection)
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237654600))

            ' ImportTariffDetails reads these rows, keyed by tariff, plan and date.
            Adapter.SelectCommand = New SqlCommand(String.Format(StringResolver.DecodeString(1237654587), customerID), Connection)
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237654945))

            ' ImportTariffModifiers reads these rows, each pointing at a tariff detail row ID.
            Adapter.SelectCommand = New SqlCommand(String.Format(StringResolver.DecodeString(1237654933), customerID), Connection)
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237656308))

            ' ImportProdIntervals reads these rows.
            Adapter.SelectCommand = New SqlCommand(String.Format(StringResolver.DecodeString(1237656287), customerID), Connection)
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237656122))

            ' ImportDateModifiers reads these rows.
            Adapter.SelectCommand = MSSQL.NewCommand(Connection, StringResolver.DecodeString(1237656104), True)
            Adapter.SelectCommand.Parameters(StringResolver.DecodeString(1237655454)).Value = customerID
            Adapter.Fill(TMPSet, StringResolver.DecodeString(1237656072))
        End Using

        ' With attribute mapping, each row is written as one element with its values as attributes
        ' instead of child elements.
        For Each Table As DataTable In TMPSet.Tables
            Dim DC As DataColumn
            For Each DC In Table.Columns
                DC.ColumnMapping = MappingType.Attribute
            Next
        Next

        Using SW As StreamWriter = File.CreateText(FileName)
            ' WriteSchema puts the table and column definitions into the file, so ReadSchema in
            ' DoImport rebuilds the same tables and column types.
            TMPSet.WriteXml(SW, XmlWriteMode.WriteSchema)
            SW.Close()
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the worker thread that Import starts. Every UI change goes through
    ''' ProgressForm.Invoke because the form belongs to the UI thread. The Finally block always
    ''' closes the form, which ends ShowDialog in Import.
    ''' </summary>
    Private Sub DoImport(ByVal O As Object)
        Dim Data As ImportRequest = CType(O, ImportRequest)
        Try
            Dim newSet As New DataSet
            Dim newCustomerID As Integer = 0
            ' DTDs are refused and external resources are not resolved, so the document is read
            ' only from the given stream or file.
            Dim readerSettings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}
            If (Data.DataStream IsNot Nothing) Then
                ' The stream is rewound first because ImportFromUrl passes a zip entry stream that
                ' Extract leaves positioned at its end.
                Data.DataStream.Position = 0
                Using XR As XmlReader = XmlReader.Create(Data.DataStream, readerSettings)
                    ' ReadSchema uses the schema embedded by ExportToFile to create the tables
                    ' before loading their rows.
                    newSet.ReadXml(XR, XmlReadMode.ReadSchema)
                End Using
            Else
                Using SR As StreamReader = File.OpenText(Data.FilePath)
                    Using XR As XmlReader = XmlReader.Create(SR, readerSettings)
                        newSet.ReadXml(XR, XmlReadMode.ReadSchema)
                    End Using
                End Using
            End If

            Using Connection As New SqlConnection(GetConnectionString())
                Connection.Open()

                ' This statement runs on the same connection before any insert, and its
                ' counterpart at the end runs only if every step succeeded.
                Dim Command As New SqlCommand(StringResolver.DecodeString(1237656572), Connection)
                Command.ExecuteNonQuery()
                Command = Nothing

                Dim customerTable = newSet.Tables(StringResolver.DecodeString(1237655072))
                ' Only the first customer row is used. An empty or missing customer table throws,
                ' and the general Catch reports the error.
                newCustomerID = ImportCustomer(customerTable.Rows(0), Connection)
                Data.ProgressForm.Invoke(New UiCallback(Sub() Data.ProgressForm.GetMessageLabel().Text = ResourceStrings.GetText132()))

                ' Currencies, plans, categories and date modifiers reference nothing else in the
                ' file, so they come first. Their maps feed the steps below.
                Dim dicCurrencies = ImportCurrencies(newSet, Connection)
                Dim dicPlanes = ImportPlanes(newSet, Connection)
                Dim dicCategories = ImportCategories(newSet, Connection)
                Dim dicDateModifiers = ImportDateModifiers(newSet, Connection, newCustomerID)
                Data.ProgressForm.Invoke(New UiCallback(Sub() Data.ProgressForm.GetMessageLabel().Text = ResourceStrings.GetText133()))

                ' Tariff details need the tariff, plan and currency maps. Modifiers and production
                ' intervals then need the tariff detail map.
                Dim dicTariffs = ImportTariffs(newSet, Connection, newCustomerID)
                Dim dicTariffDetails = ImportTariffDetails(newSet, Connection, newCustomerID, dicTariffs, dicPlanes, dicCurrencies)
                ImportTariffModifiers(newSet, Connection, newCustomerID, dicTariffDetails)
                ImportProdIntervals(newSet, Connection, newCustomerID, dicTariffDetails)
                ' Zones map their tariff through dicTariffs, and codes and networks need both the
                ' zone and the category maps. This is why the order cannot change.
                Dim dicZones = ImportZones(newSet, Connection, newCustomerID, dicTariffs)
                Data.ProgressForm.Invoke(New UiCallback(Sub() Data.ProgressForm.GetMessageLabel().Text = ResourceStrings.GetText134()))

                ' Codes may reference parent codes anywhere in the table, and ImportTelephoneCode
                ' resolves these recursively.
                ImportTelephoneCodes(newSet, Connection, newCustomerID, dicZones, dicCategories)
                ImportIpNetworks(newSet, Connection, newCustomerID, dicZones, dicCategories)
                ' This final statement is reached only when no step threw.
                Dim cmd As New SqlCommand(StringResolver.DecodeString(1237656548), Connection)
                cmd.ExecuteNonQuery()
                cmd = Nothing
            End Using
        Catch ex As ThreadAbortException
        Catch ex As Exception
            ' Any failure, including a missing key in one of the ID maps, stops the remaining
            ' steps and shows the message. A thread abort is caught silently above.
            Data.ProgressForm.Invoke(New UiCallback(Sub() MessageBox.Show(String.Format(ResourceStrings.GetText131(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)))
        Finally
            ' Closing the form ends the modal loop in Import, even after an error.
            Data.ProgressForm.Invoke(New UiCallback(Sub() Data.ProgressForm.Close()))
        End Try
    End Sub

    ''' <summary>
    ''' Blocks the caller until the import finishes, because ShowDialog returns only when DoImport
    ''' closes the form.
    ''' </summary>
    Private Sub Import(ByVal data As ImportRequest)
        Dim ImportThread As New Thread(AddressOf DoImport)
        ImportThread.Name = StringResolver.DecodeString(1237656515)
        Dim Progress As New frmProgress()
        data.ProgressForm = Progress
        ' The worker starts once the form is shown, so its window exists for every Invoke.
        AddHandler Progress.Shown, Sub() ImportThread.Start(data)
        ' The worker is not yet started here. It starts from the Shown handler once the dialog is
        ' visible.
        Progress.ShowDialog()
    End Sub

    Public Sub ImportFromFile(ByVal FileName As String)
        Dim data As New ImportRequest()
        data.FilePath = FileName
        Import(data)
    End Sub

    ''' <summary>
    ''' The stream is read from position 0, whatever its current position.
    ''' </summary>
    Public Sub ImportFromStream(ByVal XMLStream As Stream)
        Dim data As New ImportRequest()
        data.DataStream = XMLStream
        Import(data)
    End Sub

    ''' <summary>
    ''' Downloads the whole body into memory, then branches on the extension of the URL path. One
    ''' extension is treated as plain XML, another as a zip archive, and any other throws
    ''' InvalidDataException.
    ''' </summary>
    Public Sub ImportFromUrl(ByVal URL As String)
        Dim src As New Uri(URL)
        Dim wb As New WebClient
        Dim filedata = wb.DownloadData(src)
        If Path.GetExtension(src.AbsolutePath) = StringResolver.DecodeString(1237676663) Then
            ImportFromStream(New MemoryStream(filedata))
        ElseIf Path.GetExtension(src.AbsolutePath) = StringResolver.DecodeString(1237656501) Then
            Using ms As New MemoryStream(filedata)
                Using inms As New MemoryStream
                    ' Only the first entry whose extension matches the XML extension is imported.
                    ' If the archive has none, the method returns without importing or reporting
                    ' anything.
                    Using zip = ZipFile.Read(ms)
                        For Each e In zip
                            If Path.GetExtension(e.FileName).CompareTo(StringResolver.DecodeString(1237676663)) = 0 Then
                                Dim name = e.FileName
                                ' The entry is decompressed into inms, which remains open while
                                ' DoImport reads it synchronously through the modal dialog.
                                e.Extract(inms)
                                ImportFromStream(inms)
                                Exit Sub
                            End If
                        Next
                    End Using
                End Using
            End Using
        Else
            Throw New InvalidDataException(StringResolver.DecodeString(1237656482))
        End If
    End Sub

    ''' <summary>
    ''' Nothing happens if the operator list dialog is cancelled.
    ''' </summary>
    Public Sub ImportFromSelectedOperator()
        Dim frm As New frmOperatorList
        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ImportFromUrl(frm.URL)
        End If
    End Sub

    ''' <summary>
    ''' Matches file currencies to existing ones by a code column. Matches reuse the existing ID and
    ''' other rows are inserted. For example, if file ID 4 has a code already stored as ID 2, the
    ''' map gets 4 -&gt; 2.
    ''' </summary>
    Private Function ImportCurrencies(ByVal plansSet As DataSet, ByVal connection As SqlConnection) As Dictionary(Of Integer, Integer)
        Dim dicCurrencies = PrepareCurrenciesCache(connection)
        Dim newID As Integer
        Dim tblCurrencies = plansSet.Tables(StringResolver.DecodeString(1237654772))
        Dim row As DataRow
        Dim result As New Dictionary(Of Integer, Integer)
        For Each row In tblCurrencies.Rows
            If dicCurrencies.ContainsKey(row(StringResolver.DecodeString(1237666080)).ToString) Then
                ' A duplicate file ID makes Add throw here with no local handler, which aborts the
                ' whole import.
                result.Add(CInt(row(StringResolver.DecodeString(1237664641))), dicCurrencies(row(StringResolver.DecodeString(1237666080)).ToString))
            Else
                newID = ImportCurrency(row, connection)
                result.Add(CInt(row(StringResolver.DecodeString(1237664641))), newID)
            End If
        Next row
        Return result
    End Function

    ''' <summary>
    ''' The map is seeded with 1 -&gt; 1, so file plan 1 always maps to database plan 1. A file row
    ''' with ID 1 whose name is unknown is never inserted, and a matched row with ID 1 hits the
    ''' duplicate Add, which is ignored.
    ''' </summary>
    Private Function ImportPlanes(ByVal plansSet As DataSet, ByVal connection As SqlConnection) As Dictionary(Of Integer, Integer)
        Dim dicPlanes = PreparePlanesCache(connection)
        Dim newID As Integer
        Dim tblPlanes = plansSet.Tables(StringResolver.DecodeString(1237654727))
        Dim row As DataRow
        Dim result As New Dictionary(Of Integer, Integer)
        result.Add(1, 1)

        For Each row In tblPlanes.Rows
            If dicPlanes.ContainsKey(row(StringResolver.DecodeString(1237664761)).ToString) Then
                Try
                    ' Duplicate file IDs are ignored here, so the first mapping wins.
                    result.Add(CInt(row(StringResolver.DecodeString(1237664641))), dicPlanes(row(StringResolver.DecodeString(1237664761)).ToString))
                Catch ex As Exception
                End Try
            Else
                If (CInt(row(StringResolver.DecodeString(1237664641))) > 1) Then
                    Try
                        Dim Planes As New PlaneAccess(connection)
                        ' Insert failures are swallowed, leaving that file ID unmapped.
                        ' ImportTariffDetails then throws when it looks the ID up.
                        newID = Planes.AddPlane(row(StringResolver.DecodeString(1237664761)).ToString)
                        result.Add(CInt(row(StringResolver.DecodeString(1237664641))), newID)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Same matching scheme as ImportPlanes, by name and with 1 -&gt; 1 seeded.
    ''' </summary>
    Private Function ImportCategories(ByVal plansSet As DataSet, ByVal connection As SqlConnection) As Dictionary(Of Integer, Integer)
        Dim dicCategories = PrepareCategoriesCache(connection)
        Dim newID As Integer
        Dim tblCategories = plansSet.Tables(StringResolver.DecodeString(1237669769))
        Dim row As DataRow
        Dim result As New Dictionary(Of Integer, Integer)
        result.Add(1, 1)
        For Each row In tblCategories.Rows
            If dicCategories.ContainsKey(row(StringResolver.DecodeString(1237664761)).ToString) Then
                Try
                    result.Add(CInt(row(StringResolver.DecodeString(1237664641))), dicCategories(row(StringResolver.DecodeString(1237664761)).ToString))
                Catch ex As Exception
                End Try
            Else
                If (CInt(row(StringResolver.DecodeString(1237664641))) > 1) Then
                    Try
                        Dim categories As New CategoryAccess(connection)
                        ' New categories are created by RenameCategory with the name and the
                        ' second text column, and its return value is used as the new ID.
                        newID = categories.RenameCategory(CStr(row(StringResolver.DecodeString(1237664761))), CStr(row(StringResolver.DecodeString(1237666579))))
                        result.Add(CInt(row(StringResolver.DecodeString(1237664641))), newID)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Every row is inserted for the new customer, with no match against existing data. A duplicate
    ''' file ID throws and aborts the import.
    ''' </summary>
    Private Function ImportDateModifiers(ByVal plansSet As DataSet, ByVal connection As SqlConnection, ByVal CustomerID As Integer) As Dictionary(Of Integer, Integer)
        Dim tblModifiers = plansSet.Tables(StringResolver.DecodeString(1237656072))
        Dim result As New Dictionary(Of Integer, Integer)
        For Each row As DataRow In tblModifiers.Rows
            Dim Modifiers As New DateModifierRepository(connection)
            Dim NewID = Modifiers.Insert(CDate(row(StringResolver.DecodeString(1237652432))), CBool(row(StringResolver.DecodeString(1237652418))), CInt(row(StringResolver.DecodeString(1237652367))), CStr(row(StringResolver.DecodeString(1237666579))), CustomerID)
            result.Add(CInt(row(StringResolver.DecodeString(1237664641))), NewID)
        Next row
        Return result
    End Function

    ''' <summary>
    ''' An existing tariff is reused by name only when the checked column is DBNull. Otherwise the
    ''' row is always inserted as a new tariff for this customer, except file ID 1, which stays
    ''' mapped to 1.
    ''' </summary>
    Private Function ImportTariffs(ByVal plansSet As DataSet, ByVal connection As SqlConnection, ByVal CustomerID As Integer) As Dictionary(Of Integer, Integer)
        Dim dicTariffs = PrepareTariffsCache(connection)

        Dim tblPrices = plansSet.Tables(StringResolver.DecodeString(1237654600))
        Dim row As DataRow
        Dim result As New Dictionary(Of Integer, Integer)
        result.Add(1, 1)
        For Each row In tblPrices.Rows
            If row(StringResolver.DecodeString(1237652086)) Is DBNull.Value AndAlso dicTariffs.ContainsKey(CStr(row(StringResolver.DecodeString(1237664761)))) Then
                Try
                    result.Add(CInt(row(StringResolver.DecodeString(1237664641))), dicTariffs(CStr(row(StringResolver.DecodeString(1237664761)))))
                Catch ex As Exception
                End Try
            Else
                If CInt(row(StringResolver.DecodeString(1237664641))) > 1 Then
                    Dim Tariffs As New TarifRepository(connection)
                    ' Unlike plans, a failed insert here is not swallowed and aborts the import.
                    Dim NewID = Tariffs.AddTarif(CStr(row(StringResolver.DecodeString(1237664761))), CustomerID)
                    Try
                        result.Add(CInt(row(StringResolver.DecodeString(1237664641))), NewID)
                    Catch ex As Exception
                    End Try
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Each row's tariff and plan IDs are first translated through the maps. The row is then looked
    ''' up in the existing settings by the key from TarifSetting.GetKey. The cache is keyed by each
    ''' setting's ToString, so the two must yield the same text for a row to be reused instead of
    ''' saved again.
    ''' </summary>
    Private Function ImportTariffDetails(ByVal plansSet As DataSet, ByVal connection As SqlConnection, ByVal customerid As Integer, ByVal dicTariffs As Dictionary(Of Integer, Integer), ByVal dicPlans As Dictionary(Of Integer, Integer), ByVal dicCurrencies As Dictionary(Of Integer, Integer)) As Dictionary(Of Integer, Integer)
        Dim dicTariffDetails = PrepareTariffDetailsCache(connection)

        Dim tblPrices = plansSet.Tables(StringResolver.DecodeString(1237654945))
        Dim row As DataRow
        Dim result As New Dictionary(Of Integer, Integer)
        For Each row In tblPrices.Rows
            ' A tariff or plan ID missing from its map throws KeyNotFoundException here and stops
            ' the import.
            Dim TSKey = TarifSetting.GetKey(dicTariffs(CInt(row(StringResolver.DecodeString(1237675151)))), dicPlans(CInt(row(StringResolver.DecodeString(1237665929)))), CDate(row(StringResolver.DecodeString(1237677129))))
            If dicTariffDetails.ContainsKey(TSKey) Then
                Try
                    result.Add(CInt(row(StringResolver.DecodeString(1237664641))), dicTariffDetails(TSKey))
                Catch ex As Exception
                End Try
                Continue For
            End If

            Dim TD As New TarifSetting()
            TD.TarifID = dicTariffs(CInt(row(StringResolver.DecodeString(1237675151))))
            TD.PlaneID = dicPlans(CInt(row(StringResolver.DecodeString(1237665929))))
            TD.RecDate = CDate(row(StringResolver.DecodeString(1237677129)))
            ' The currency reference is also translated. A currency absent from the file's
            ' currency table cannot be mapped.
            TD.CurrencyID = dicCurrencies(CInt(row(StringResolver.DecodeString(1237656453))))
            TD.Tarif = CDec(row(StringResolver.DecodeString(1237653122)))
            TD.RoundTo = CShort(row(StringResolver.DecodeString(1237651770)))
            TD.FreeSeconds = CLng(row(StringResolver.DecodeString(1237654507)))
            TD.SubstractSeconds = CLng(row(StringResolver.DecodeString(1237654047)))
            TD.RoundCostTo = CByte(row(StringResolver.DecodeString(1237651911)))
            TD.ConnectionCostBefore = CDec(row(StringResolver.DecodeString(1237656436)))
            TD.ConnectionCostAfter = CDec(row(StringResolver.DecodeString(1237656401)))
            TD.ConnectionCostBound = CDec(row(StringResolver.DecodeString(1237656383)))
            TD.RoundDurationDown = CBool(row(StringResolver.DecodeString(1237651823)))
            TD.RoundCostDown = CBool(row(StringResolver.DecodeString(1237651870)))
            TD.RoundFirstMinute = CBool(row(StringResolver.DecodeString(1237656357)))
            TD.NoAccounts = CBool(row(StringResolver.DecodeString(1237656334)))
            TD.AccountsDescription = CStr(row(StringResolver.DecodeString(1237654391)))
            TD.AccountsDNs = CBool(row(StringResolver.DecodeString(1237654438)))

            Dim newID = (New TarifSettingRepository(connection)).SaveTarifSetting(TD)

            Try
                result.Add(CInt(row(StringResolver.DecodeString(1237664641))), newID)
            Catch ex As Exception
            End Try
        Next row

        Return result
    End Function

    ''' <summary>
    ''' The tariff column of each modifier row holds a tariff detail row ID, so it is translated
    ''' through the detail map. The map built here is never returned.
    ''' </summary>
    Private Sub ImportTariffModifiers(ByVal plansSet As DataSet, ByVal connection As SqlConnection, ByVal customerId As Integer, ByVal tariffDetailsDic As Dictionary(Of Integer, Integer))
        Dim tblModifiers = plansSet.Tables(StringResolver.DecodeString(1237656308))
        Dim result As New Dictionary(Of Integer, Integer)
        For Each row As DataRow In tblModifiers.Rows
            Dim M As New TarifModifier
            M.DayType = CInt(row(StringResolver.DecodeString(1237652367)))
            M.TarifID = tariffDetailsDic(CInt(row(StringResolver.DecodeString(1237675151))))
            M.TimeFrom = CInt(row(StringResolver.DecodeString(1237653057)))
            M.TimeTo = CInt(row(StringResolver.DecodeString(1237653024)))
            M.Tarif = CDec(row(StringResolver.DecodeString(1237653122)))

            Dim TM As New TarifModifierRepository(connection)
            Dim newID = TM.InsertTarifModifier(M)
            Try
                result.Add(CInt(row(StringResolver.DecodeString(1237664641))), newID)
            Catch ex As Exception
            End Try
        Next row
    End Sub

    ''' <summary>
    ''' Each interval is attached to the translated tariff detail ID. Like modifiers, every row is
    ''' inserted, with no match against existing data.
    ''' </summary>
    Private Sub ImportProdIntervals(ByVal plansSet As DataSet, ByVal connection As SqlConnection, ByVal customerId As Integer, ByVal tariffDetailsDic As Dictionary(Of Integer, Integer))
        Dim tblIntervals = plansSet.Tables(StringResolver.DecodeString(1237656122))
        Dim result As New Dictionary(Of Integer, Integer)
        For Each row As DataRow In tblIntervals.Rows
            Dim s As New TarifStage()
            s.TarifID = tariffDetailsDic(CInt(row(StringResolver.DecodeString(1237675151))))
            s.MaxAmount = CLng(row(StringResolver.DecodeString(1237653366)))
            s.ScaleFactor = CDbl(row(StringResolver.DecodeString(1237653321)))

            Dim ST As New TarifStageRepository(connection)
            Dim newID = ST.InsertStage(s)
            Try
                result.Add(CInt(row(StringResolver.DecodeString(1237664641))), newID)
            Catch ex As Exception
            End Try
        Next row
    End Sub

    ''' <summary>
    ''' Zones are always inserted for the new customer. The map is seeded with 1 -&gt; 1, so a file
    ''' zone ID of 1 keeps mapping to 1 even if a row with that ID is inserted.
    ''' </summary>
    Private Function ImportZones(ByVal plansSet As DataSet, ByVal connection As SqlConnection, ByVal customerId As Integer, ByVal dicTariffs As Dictionary(Of Integer, Integer)) As Dictionary(Of Integer, Integer)
        Dim result As New Dictionary(Of Integer, Integer)
        result.Add(1, 1)
        Dim tblZones = plansSet.Tables(StringResolver.DecodeString(1237655436))
        For Each row As DataRow In tblZones.Rows
            Dim zones As New ZoneRepository(connection)
            ' The integer type column is cast straight to ZoneType without a range check.
            Dim newID = zones.InsertZone(customerId, CStr(row(StringResolver.DecodeString(1237664761))), dicTariffs(CInt(row(StringResolver.DecodeString(1237675151)))), CType(CInt(row(StringResolver.DecodeString(1237656458))), ZoneType))
            Try
                result.Add(CInt(row(StringResolver.DecodeString(1237664641))), newID)
            Catch ex As Exception
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Each network is inserted for the new customer, with its category and zone translated. An
    ''' unmapped reference throws and ends the import.
    ''' </summary>
    Private Sub ImportIpNetworks(ByVal plansSet As DataSet, ByVal connection As SqlConnection, ByVal customerId As Integer, ByVal dicZones As Dictionary(Of Integer, Integer), ByVal dicCategories As Dictionary(Of Integer, Integer))
        Dim tblNetworks = plansSet.Tables(StringResolver.DecodeString(1237655346))
        For Each row As DataRow In tblNetworks.Rows
            Dim newID As Integer
            Dim networks As New IpNetworkRepository(connection)
            newID = networks.CreateNetwork(customerId, CStr(row(StringResolver.DecodeString(1237651593))), CStr(row(StringResolver.DecodeString(1237651629))), CStr(row(StringResolver.DecodeString(1237666579))), dicCategories(CInt(row(StringResolver.DecodeString(1237675505)))), dicZones(CInt(row(StringResolver.DecodeString(1237675028)))))
            networks = Nothing
        Next
    End Sub

    Private Sub ImportTelephoneCodes(ByVal plansSet As DataSet, ByVal connection As SqlConnection, ByVal customerId As Integer, ByVal dicZones As Dictionary(Of Integer, Integer), ByVal dicCategories As Dictionary(Of Integer, Integer))
        ' Maps code IDs in the file to new database IDs. It is reset on each import and seeded
        ' with 0 -> 0, so a code whose parent column is 0 is treated as a root. The codes
        ' repository is made anew on this import's connection.
        mTariffRule = New Dictionary(Of Integer, Integer) From {{0, 0}}
        mTelephoneCodes = Nothing
        Dim tblCodes = plansSet.Tables(StringResolver.DecodeString(1237655387))
        ' Sorting the default view by the ID column lets FindRows in ImportTelephoneCode find a
        ' parent row by its ID.
        tblCodes.DefaultView.Sort = StringResolver.DecodeString(1237664641)
        For Each row As DataRow In tblCodes.Rows
            ' Rows already inserted while resolving a child's parent are skipped here, so no code
            ' is inserted twice.
            If Not mTariffRule.ContainsKey(CInt(row(StringResolver.DecodeString(1237664641)))) Then
                ImportTelephoneCode(connection, customerId, row, tblCodes, dicZones, dicCategories)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Inserts a code only after its parent has a database ID. For example, if row 7 has parent 5
    ''' and 5 is unmapped, FindRows(5) finds row 5. Row 5 has parent 0, which is mapped, so row 5 is
    ''' inserted and mapped first. Row 7 is then retried and inserted with the new parent ID. The
    ''' depth of recursion equals the depth of the parent chain.
    ''' </summary>
    Private Sub ImportTelephoneCode(ByVal connection As SqlConnection, _
                                    ByVal customerId As Integer, _
                                    ByVal row As DataRow, _
                                    ByVal tblCodes As DataTable, _
                                    ByVal dicZones As Dictionary(Of Integer, Integer), _
                                    ByVal dicCategories As Dictionary(Of Integer, Integer))
        If (mTariffRule.ContainsKey(CInt(row(StringResolver.DecodeString(1237655805))))) Then
            If (mTelephoneCodes Is Nothing) Then
                ' The repository is created lazily on the first insert and bound to this import's
                ' connection.
                mTelephoneCodes = New TelephoneCodeRepository(connection)
            End If
            With mTelephoneCodes
                Dim newID = .InsertTelephoneCode(customerId, _
                                                 CStr(row(StringResolver.DecodeString(1237666080))), _
                                                 mTariffRule(CInt(row(StringResolver.DecodeString(1237655805)))), _
                                                 CStr(row(StringResolver.DecodeString(1237666579))), _
                                                 dicCategories(CInt(row(StringResolver.DecodeString(1237675505)))), _
                                                 dicZones(CInt(row(StringResolver.DecodeString(1237675028)))), _
                                                 CType(If(row(StringResolver.DecodeString(1237675210)) IsNot DBNull.Value, row(StringResolver.DecodeString(1237675210)), -1), Integer?))
                mTariffRule.Add(CInt(row(StringResolver.DecodeString(1237664641))), newID)
            End With
        Else
            Dim tmp = tblCodes.DefaultView.FindRows(row(StringResolver.DecodeString(1237655805)))
            If (tmp.Length > 0) Then
                ImportTelephoneCode(connection, customerId, tmp(0).Row, tblCodes, dicZones, dicCategories)
                ImportTelephoneCode(connection, customerId, row, tblCodes, dicZones, dicCategories)
            Else
                ' A parent that is not in the file stops the import, as a missing zone or
                ' category does.
                Throw New KeyNotFoundException(CStr(row(StringResolver.DecodeString(1237655805))))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Inserts the customer with a text command, passing the name and the second text column. The
    ''' new ID is read back from the output parameter, and a DBNull there makes the CType conversion
    ''' throw.
    ''' </summary>
    Private Function ImportCustomer(ByVal row As DataRow, ByVal connection As SqlConnection) As Integer
        Using cmd = New SqlCommand(StringResolver.DecodeString(1237655790), connection)
            cmd.Parameters.AddWithValue(StringResolver.DecodeString(1237655694), row(StringResolver.DecodeString(1237664761)))
            cmd.Parameters.AddWithValue(StringResolver.DecodeString(1237655674), row(StringResolver.DecodeString(1237666579)))
            Dim param = New SqlParameter(StringResolver.DecodeString(1237655663), Data.SqlDbType.Int)
            param.Direction = ParameterDirection.Output
            cmd.Parameters.Add(param)
            cmd.ExecuteNonQuery()
            Dim newid = CType(cmd.Parameters(StringResolver.DecodeString(1237655663)).Value, Integer)
            Return newid
        End Using
    End Function

    Private Function ImportCurrency(ByVal row As DataRow, ByVal connection As SqlConnection) As Integer
        Using cmd As SqlCommand = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237655652), True)
            With cmd
                .Parameters(StringResolver.DecodeString(1237655694)).Value = row(StringResolver.DecodeString(1237664761))
                .Parameters(StringResolver.DecodeString(1237655674)).Value = row(StringResolver.DecodeString(1237666579))
                .Parameters(StringResolver.DecodeString(1237655628)).Value = row(StringResolver.DecodeString(1237666080))
                cmd.ExecuteNonQuery()
                ' The ID is read from the first parameter by position rather than by name, so it
                ' depends on the parameter order NewCommand produces.
                Dim id = CType(.Parameters(0).Value, Integer)
                Return id
            End With
        End Using
    End Function

    ''' <summary>
    ''' Keys existing currencies by the code column text. A duplicate code throws on Add, which is
    ''' swallowed, so the first ID seen is kept.
    ''' </summary>
    Private Function PrepareCurrenciesCache(ByVal connection As SqlConnection) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)
        Using cmd = MSSQL.NewCommand(connection, StringResolver.DecodeString(1237655304), True)
            Using rdr = cmd.ExecuteReader
                While rdr.Read
                    Try
                        result.Add(rdr(StringResolver.DecodeString(1237666080)).ToString, CInt(rdr(StringResolver.DecodeString(1237664641))))
                    Catch ex As Exception
                    End Try
                End While
            End Using
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Keyed by plan name. When two plans share a name, the first returned wins, since the later
    ''' Add throws and is ignored.
    ''' </summary>
    Private Function PreparePlanesCache(ByVal connection As SqlConnection) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)
        Dim Planes As New PlaneAccess(connection)
        For Each Item In Planes.GetAllPlanes()
            Try
                result.Add(Item.Name, Item.ID)
            Catch
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Keyed by name across the whole category tree, so categories with the same name in different
    ''' branches resolve to the first one listed.
    ''' </summary>
    Private Function PrepareCategoriesCache(ByVal connection As SqlConnection) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)
        Dim categories As New CategoryAccess(connection)
        For Each Item In categories.GetCategoryTree()
            Try
                result.Add(Item.Name, Item.ID)
            Catch
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Passing Nothing to GetTarifs gives the list that name matching in ImportTariffs checks
    ''' against. A repeated name keeps the first ID.
    ''' </summary>
    Private Function PrepareTariffsCache(ByVal connection As SqlConnection) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)

        Dim Tariffs As New TarifRepository(connection)
        Dim List = Tariffs.GetTarifs(Nothing)
        For Each Item In List
            Try
                result.Add(Item.Name, Item.ID)
            Catch
            End Try
        Next
        Return result
    End Function

    ''' <summary>
    ''' Keys each existing setting by its ToString, which ImportTariffDetails compares with
    ''' TarifSetting.GetKey. Duplicate keys keep the first ID.
    ''' </summary>
    Private Function PrepareTariffDetailsCache(ByVal connection As SqlConnection) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)
        Dim TS As New TarifSettingRepository(connection)
        Dim List = TS.ListTarifSettings(Nothing)
        For Each Item In List
            Try
                result.Add(Item.ToString, Item.ID)
            Catch
            End Try
        Next
        Return result
    End Function
End Class
