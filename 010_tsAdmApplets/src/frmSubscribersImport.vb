' Runs a wizard that imports subscriber records from a spreadsheet, database, text or dBase file
' into the SQL database behind ConnectionString. The page handlers open the source through OleDb,
' list its tables, then its columns, and build a tree that maps source columns to destination
' fields. When the progress page opens, loadFieldsFromImport copies the chosen settings into
' private fields and starts loadData on a worker thread. loadData reads those fields and touches
' controls only through Invoke. The first matching row of each source record finds or creates a
' subscriber, then fills its numbers, cost center, department and detail commands.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports QuataRo.Dialogs.SQLConnect
Imports System.IO
Imports Microsoft.Win32
Imports QuataRo.Controls.Tree
Imports tsAdmApplets.Obneren.DAL
Imports System.Threading

Public Class frmSubscribersImport

    ''' <summary>
    ''' The locale is read from the default value of a LocalMachine registry key, with a fallback
    ''' default, before InitializeComponent so the designer resources load in that UI culture. If
    ''' the key is absent, OpenSubKey returns Nothing and the resulting exception is swallowed,
    ''' leaving the current culture in place.
    ''' </summary>
    Public Sub New()

        Try

            Dim strLocale As String = Registry.LocalMachine.OpenSubKey(StringResolver.DecodeString(1237667335), False).GetValue(String.Empty, StringResolver.DecodeString(1237667804), RegistryValueOptions.None).ToString
            My.Application.ChangeUICulture(strLocale)
        Catch ex As Exception

        End Try

        ' This call is required by the designer.
        InitializeComponent()

        ' These handlers are attached here instead of with Handles, so they are attached only
        ' after InitializeComponent has created the controls.
        AddHandler Me.Load, AddressOf frmSubscribersImport_Load
        AddHandler txtFileName.TextChanged, AddressOf txtFileName_TextChanged

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Connection string in ADO form; every SQL connection in this class first passes it through
    ''' ConnectionStringConverter.AdoToNet.
    ''' </summary>
    Public Property ConnectionString As String

    ''' <summary>
    ''' Node the subscribers are imported into; loadFieldsFromImport copies it into _ImportNodeID
    ''' before the worker starts.
    ''' </summary>
    Public Property NodeID As Integer

    ''' <summary>
    ''' The fields below are written on the UI thread by loadFieldsFromImport and read afterwards by
    ''' the worker thread in loadData, so they must be set before the thread starts.
    ''' </summary>
    Private _ImportFileName As String
    Private _ImportFormat As enumImportType
    Private _ImportTableName As String
    Private _FieldsMatch As Dictionary(Of String, FieldMatch)
    Private _AbonentsPrimaryKey As enumAbonentsPrimaryKey
    Private _ImportNodeID As Integer
    ''' <summary>
    ''' Zero means no PBX was chosen, and loadData then finds a PBX for each number on its own.
    ''' </summary>
    Private _ImportPBXID As Integer = 0
    ''' <summary>
    ''' Holds the ID of the department selected in lstDepartments, not a PBX ID; loadData attaches
    ''' new subscribers and created departments under it.
    ''' </summary>
    Private _PBXID As Integer

    ''' <summary>
    ''' Kept so that WizardMain_Cancel can abort a running import.
    ''' </summary>
    Private _ImportThread As Thread

#End Region
#Region "Visual events"

    Private Sub cmdBrowseFile_Click(sender As Object, e As EventArgs) Handles cmdBrowseFile.Click

        ' Create the object
        Dim fDialog As New OpenFileDialog

        ' Set the filter according to the import format
        Dim fFilter As String = String.Empty
        ' The branch is picked by list position, so the entries of cmbFileFormat must stay in the
        ' order of enumImportType.
        Select Case cmbFileFormat.SelectedIndex
            Case 0 : fFilter = StringResolver.DecodeString(1237665011)
            Case 1 : fFilter = StringResolver.DecodeString(1237665007)
            Case 2 : fFilter = StringResolver.DecodeString(1237665586)
            Case 3 : fFilter = StringResolver.DecodeString(1237665582)
            Case 4 : fFilter = StringResolver.DecodeString(1237665553)
            Case 5 : fFilter = StringResolver.DecodeString(1237664988)
            Case 6 : fFilter = StringResolver.DecodeString(1237665543)
            Case 7 : fFilter = StringResolver.DecodeString(1237664962)
        End Select

        ' Set the filter
        fDialog.Filter = String.Format(StringResolver.DecodeString(1237664945), cmbFileFormat.Text, fFilter)

        ' Show the FileDialog
        If fDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' Setting the text raises TextChanged, whose handler is attached in the constructor.
            txtFileName.Text = fDialog.FileName
        End If

    End Sub

    ''' <summary>
    ''' Auto mode disables the PBX list, and loadFieldsFromImport then leaves _ImportPBXID at zero
    ''' so each number finds its own PBX.
    ''' </summary>
    Private Sub chkAutoPBX_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutoPBX.CheckedChanged
        lblEquipmentDescr.Enabled = Not chkAutoPBX.Checked
        lstPBX.Enabled = Not chkAutoPBX.Checked
    End Sub

    Private Sub lnkTryMore_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnkTryMore.LinkClicked

        ' Clearing the file name and returning to the first page lets the user start another
        ' import from the finish page.
        txtFileName.Clear()
        WizardMain.ActivatePage(WizardPageChooseSource)

    End Sub

#End Region
#Region "Methods"

    ''' <summary>
    ''' Uses the OleDb schema restrictions {catalog, schema, table, type}; passing "TABLE" as the
    ''' type leaves out views and system tables, so only plain tables reach lstTableNames.
    ''' </summary>
    Private Function GetTableList(ByVal connection As OleDbConnection) As List(Of String)

        ' Instantiate a DataTable.
        Dim DT As DataTable

        ' Create the list.
        Dim arrayColl As New List(Of String)

        ' Retrieve the table definitions.
        DT = connection.GetOleDbSchemaTable _
            (OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})

        ' Add the table definitions to the list.
        For Each r As DataRow In DT.Rows

            ' For text and dBase sources the connection points at a folder, so each file in that
            ' folder is listed as a table.
            arrayColl.Add(r("TABLE_NAME").ToString)

        Next

        ' Return the entire list.
        Return arrayColl

    End Function

    ''' <summary>
    ''' Only the third restriction (the table name) is set, so the result holds every column of
    ''' strTable across catalogs and schemas, one row per column.
    ''' </summary>
    Private Function GetColumnList(ByVal connection As OleDbConnection, _
        ByVal strTable As String) As List(Of String)

        ' Instantiate a DataTable.
        Dim DT As DataTable

        ' Create the list.
        Dim arrayColl As New List(Of String)

        ' Retrieve the column definitions for the specified table.
        DT = connection.GetOleDbSchemaTable _
            (OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, strTable, Nothing})

        ' Add the column definitions to the list.
        For Each r As DataRow In DT.Rows

            arrayColl.Add(r("COLUMN_NAME").ToString)

        Next

        ' Return the entire list.
        Return arrayColl

    End Function

    ''' <summary>
    ''' Selects a connection string template by format and fills its placeholder with the path. The
    ''' caller owns the returned open connection and must dispose it; both callers do this with
    ''' Using.
    ''' </summary>
    Private Function OpenConnection(filePath As String, type As enumImportType) As OleDbConnection

        Dim strCon As String

        Select Case type
            ' Excel, Access and the last format put the file path itself into the template.
            Case enumImportType.Excel : strCon = StringResolver.DecodeString(1237664886)
            Case enumImportType.Excel2007 : strCon = StringResolver.DecodeString(1237665259)
            Case enumImportType.Access : strCon = StringResolver.DecodeString(1237665134)
            Case enumImportType.Access2007 : strCon = StringResolver.DecodeString(1237665079)
            ' For text and dBase files the template receives the folder that contains the file,
            ' and the file itself is then addressed as a table by name.
            Case enumImportType.CSVText
                strCon = StringResolver.DecodeString(1237666523)
                filePath = Path.GetDirectoryName(filePath)
            Case enumImportType.DBF
                strCon = StringResolver.DecodeString(1237666391)
                filePath = Path.GetDirectoryName(filePath)
            Case enumImportType.Obneren28
                strCon = StringResolver.DecodeString(1237666786)
            ' Any other value, including TabText and None, gives an empty connection string. Open
            ' then throws, and the page handler that called it reports the error.
            Case Else
                strCon = String.Empty

        End Select

        ' The function name serves as the return variable here, so the object created is the one
        ' opened and returned.
        OpenConnection = New OleDbConnection(String.Format(strCon, filePath))

        OpenConnection.Open()

        Return OpenConnection

    End Function

    ''' <summary>
    ''' Worker-thread body of the import. It runs one pass over all source rows and keeps per-run
    ''' caches of departments, planes, PBXs and number ranges, so that it does not query the
    ''' database for each row. UI updates go through Me.Invoke. Success moves the wizard forward; an
    ''' error shows a message and moves it back.
    ''' </summary>
    Private Sub loadData()

        Try

            ' Deadline for the next progress refresh; starting at the current time lets the first
            ' row trigger a refresh.
            Dim d As Date = Date.Now

            ' Open the connections
            Using conImport As OleDbConnection = OpenConnection(_ImportFileName, _ImportFormat),
                  conObneren As New SqlConnection(ConnectionStringConverter.AdoToNet(ConnectionString))

                ' nAddedCount and nUpdatedCount together give the number of subscribers shown on
                ' the finish page; the other counters count created numbers and created
                ' cost-center records.
                Dim totalAbonents, totalProcessedAbonents, nAddedCount, nUpdatedCount, totalProcessedDNs, totalProcessedPBX As Integer

                conObneren.Open()

                ' The whole source table is loaded into memory at once, so totalAbonents is known
                ' before the loop starts and can size the progress bar.
                Dim strSelect As String = String.Format(StringResolver.DecodeString(1237666680), _ImportTableName)
                Dim daSource As New OleDbDataAdapter(strSelect, conImport)
                Dim dsSource As New DataSet()

                ' Load the data...
                daSource.Fill(dsSource, StringResolver.DecodeString(1237666662))

                ' Create the commands used to save the data
                Dim cmdDS As SqlCommand = AbonentRepository.CreateInsertCommand(conObneren)
                ' The templates are never executed directly. Each row works on clones, so a
                ' parameter value set for one row cannot carry over to the next; cmdPBX is the
                ' exception and has both its values set before each use.
                Dim cmdCE As SqlCommand = AbonentRepository.CreateUpdateCommandFor(conObneren)
                Dim cmdExt As SqlCommand = AbonentRepository.CreateSelectCommand(conObneren)
                Dim cmdPBX As SqlCommand = AbonentRepository.CreateSearchCommand(conObneren)
                Dim cmdGC As SqlCommand = AbonentRepository.CreateCountCommand(conObneren)

                ' The tools for retrieving and saving data
                Dim tarSub As New AbonentRepository(conObneren)
                Dim tarEq As New DnRepository(conObneren)
                Dim tarCost As New AbonentDataAccess(conObneren)

                ' The destination department

                Dim dstDepts As New List(Of Department)

                Dim tarDep As New DepartmentRepository(conObneren)

                ' Every subscriber created below, and every department created on demand, goes
                ' under this one chosen department.
                dstDepts.Add(tarDep.GetDepartment(_PBXID))

                ' If we have no departments then we have nothing to do

                If dstDepts.Count = 0 Then
                    MsgBox(ResourceStrings.GetText053())
                    Return
                End If

                tarDep = Nothing

                ' Dictionary to handle the departments and retrieve ID
                ' Access to the database could be a bottleneck if performing checks on each iteration
                ' since there may be a thousand of records

                Dim dipartments As New Dictionary(Of String, Department)

                Dim daosBR As New DepartmentRepository(conObneren)
                ' Only the first department of each name is kept, so later rows that name a
                ' department reuse its ID without a query.
                Dim departmentsCollection As List(Of Department) = daosBR.QueryDepartments(_ImportNodeID, _PBXID)

                For Each departmentRecord As Department In departmentsCollection

                    If Not dipartments.ContainsKey(departmentRecord.Name) Then

                        dipartments.Add(departmentRecord.Name, departmentRecord)
                    End If

                Next

                daosBR = Nothing

                ' Create a cache that maps plane name to plane ID.

                Dim equipmentCache As New Dictionary(Of String, Integer)
                ' Dictionary.Add throws on a repeated plane name, and that exception ends the
                ' import through the outer handler.
                For Each planeRecord As Plane In (New PlaneAccess(conObneren)).GetAllPlanes()
                    equipmentCache.Add(planeRecord.Name, planeRecord.ID)
                Next

                ' Create a collection to cache DN ranges used to find the PBX
                Dim c_PBXSeries As New List(Of DNRange)
                ' Number ranges are only needed when no PBX was chosen, because only then is the
                ' PBX found from the number.
                If _ImportPBXID = 0 Then
                    c_PBXSeries = (New DnRangeRepository(conObneren)).GetDnRangesAcrossPbxes(_ImportNodeID)
                End If

                ' Cache PBX IDs by name

                Dim c_Pbxes As New Dictionary(Of String, Integer)

                Dim DAOpbx As New PbxRepository(conObneren)

                Dim dftPBXID As Integer = 0
                ' dftPBXID stays zero when the node has no PBX. Otherwise it is the first PBX
                ' returned, and it is used for numbers that no name or range resolves.
                Dim pbxList As List(Of PBX) = DAOpbx.GetPbxs(_ImportNodeID)

                ' If there is at least one PBX then we use it as the default

                If pbxList.Count > 0 Then
                    dftPBXID = pbxList(0).GetId()
                End If
                ' A repeated PBX name makes Add throw and is ignored, so the first PBX of that
                ' name is kept.
                For Each item As PBX In pbxList

                    Try
                        c_Pbxes.Add(item.Name, item.GetId())
                    Catch ex As Exception

                    End Try
                Next

                DAOpbx = Nothing

                totalAbonents = dsSource.Tables(0).Rows.Count
                totalProcessedAbonents = 0
                nAddedCount = 0
                nUpdatedCount = 0
                totalProcessedDNs = 0
                totalProcessedPBX = 0

                ' Control properties may only be set on the UI thread, hence Invoke here and
                ' below.
                Me.Invoke(New UiCallback(Sub() ImportProgress.Maximum = totalAbonents))

                ' Each source row becomes one subscriber: find or insert it, then route each
                ' mapped field to the command or repository that stores it, then run the commands
                ' that received at least one value.
                For Each drRecord As DataRow In dsSource.Tables(0).Rows

                    ' Increments the row counter

                    totalProcessedAbonents += 1

                    ' Load the values assigned to our Obneren's fields

                    Dim dstSubscriber As Dictionary(Of String, String) = loadRecordData(drRecord, _FieldsMatch)

                    ' Zero means not found. The SingleRow key has no case below, so with it every
                    ' row inserts a new subscriber.
                    Dim iID As Integer = 0

                    ' Find the subscriber by the chosen key

                    Select Case _AbonentsPrimaryKey

                        Case enumAbonentsPrimaryKey.LastName : iID = tarSub.AddRecord(_ImportNodeID, dstSubscriber(StringResolver.DecodeString(1237664500)))

                        Case enumAbonentsPrimaryKey.FullName : iID = tarSub.AddRecordDetailed(_ImportNodeID, dstSubscriber(StringResolver.DecodeString(1237664500)), dstSubscriber(StringResolver.DecodeString(1237666645)), dstSubscriber(StringResolver.DecodeString(1237666628)))

                        ' Every lookup reads dstSubscriber by a fixed key. This works because
                        ' loadRecordData gives every destination field an entry, using an empty
                        ' string when the field is not mapped.
                        Case enumAbonentsPrimaryKey.DN : iID = tarSub.GetIdByName(_ImportNodeID, dstSubscriber(StringResolver.DecodeString(1237666612)))

                        Case enumAbonentsPrimaryKey.TN : iID = tarSub.GetIdByCode(_ImportNodeID, dstSubscriber(StringResolver.DecodeString(1237666599)))

                        Case enumAbonentsPrimaryKey.Description : iID = tarSub.GetIdByTitle(_ImportNodeID, dstSubscriber(StringResolver.DecodeString(1237666579)))

                    End Select

                    ' If iID = 0 then add the subscriber

                    If iID = 0 Then

                        ' The insert returns the new subscriber ID through the first parameter,
                        ' which is read back after ExecuteNonQuery.
                        Dim cmdSelectDN As SqlCommand = cmdDS.Clone

                        ' Add the department...
                        cmdSelectDN.Parameters(StringResolver.DecodeString(1237666561)).Value = dstDepts(0).ID

                        cmdSelectDN.Parameters(StringResolver.DecodeString(1237666037)).Value = dstSubscriber(StringResolver.DecodeString(1237664500))

                        cmdSelectDN.ExecuteNonQuery()

                        ' Get the output value

                        iID = CInt(cmdSelectDN.Parameters(0).Value)

                        ' The decrement balances the increment made when the update command later
                        ' runs for this row. For example, a new row whose details are also written
                        ' ends at added 1, updated 0, so it is counted once.
                        nAddedCount += 1
                        nUpdatedCount -= 1

                    End If

                    ' All three clones address the subscriber through iID; cmdSelectGC gets its ID
                    ' only when a date field is met.
                    Dim cmdSelectCE As SqlCommand = cmdCE.Clone
                    Dim cmdSelectEXT As SqlCommand = cmdExt.Clone
                    Dim cmdSelectGC As SqlCommand = cmdGC.Clone

                    cmdSelectCE.Parameters(StringResolver.DecodeString(1237666021)).Value = iID
                    cmdSelectEXT.Parameters(StringResolver.DecodeString(1237666021)).Value = iID

                    ' Each flag records whether its command received a value, so a command with
                    ' nothing to write is not executed.
                    Dim blnCreateEq As Boolean = False
                    Dim blnCreateSb As Boolean = False
                    Dim blnCreateGC As Boolean = False

                    For Each diRecord As KeyValuePair(Of String, String) In dstSubscriber

                        ' Keys matching this pattern are directory numbers. An empty value is
                        ' skipped, so an unmapped number column adds nothing.
                        If diRecord.Key Like StringResolver.DecodeString(1237666003) And diRecord.Value.Length > 0 Then

                            Dim strDN As String = dstSubscriber(diRecord.Key)

                            ' Insert the DN onto the PBX with ID _ImportPBXID, or find the PBX automatically

                            Dim iCurrentImportPBXID As Integer = _ImportPBXID

                            ' PBX search only applies in auto mode and for numeric numbers. A
                            ' non-numeric number keeps a PBX ID of zero.
                            If _ImportPBXID = 0 And IsNumeric(strDN) Then

                                iCurrentImportPBXID = dftPBXID

                                ' A PBX name in the row is used first. A name missing from c_Pbxes
                                ' throws, and the default PBX is kept.
                                If dstSubscriber(StringResolver.DecodeString(1237665997)).Length > 0 Then
                                    Try

                                        iCurrentImportPBXID = c_Pbxes(dstSubscriber(StringResolver.DecodeString(1237665997)).Trim)
                                    Catch

                                    End Try
                                Else
                                    ' With no PBX name, each range is checked and the last one
                                    ' containing the number wins. For example, number 2150 with
                                    ' ranges 2000-2999 on PBX 5 and 2100-2199 on PBX 7 gives PBX
                                    ' 7.
                                    For Each x As DNRange In c_PBXSeries
                                        If (Convert.ToInt64(strDN) >= x.FromDN And Convert.ToInt64(strDN) <= x.ToDN) Then
                                            iCurrentImportPBXID = x.PBXID
                                        End If
                                    Next
                                End If

                            End If

                            ' A non-zero count means the number already exists on that PBX, so it
                            ' is neither created nor moved to this subscriber.
                            Dim tarDNid As Integer = tarEq.CountByPattern(iCurrentImportPBXID, strDN)

                            If tarDNid = 0 Then

                                Try

                                    ' A failed save is ignored, so one bad number does not stop
                                    ' the import, and it is not counted in totalProcessedDNs.
                                    tarEq.Save(New DN(Nothing) With {.DirectoryNumber = strDN, .AbonentID = iID, .Description = dstSubscriber(StringResolver.DecodeString(1237665969)), .PBXID = iCurrentImportPBXID})

                                    totalProcessedDNs += 1
                                Catch

                                End Try

                            End If

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237666599) And diRecord.Value.Length > 0 Then

                            ' A cost center is tied to the chosen PBX, or to the default PBX in
                            ' auto mode, never to a PBX found per number.
                            Dim pbxID As Integer = _ImportPBXID : If pbxID = 0 Then pbxID = dftPBXID

                            ' Zero means no cost-center record with this value exists for the PBX,
                            ' so one is created holding the value, its description field, the
                            ' subscriber ID and the PBX ID.
                            Dim intDPTid As Integer = tarCost.LookupIntValue(pbxID, dstSubscriber(diRecord.Key))

                            If intDPTid = 0 Then

                                Try

                                    Dim providerRecord As New ProviderRecord(Nothing)
                                    providerRecord.SetName(dstSubscriber(diRecord.Key))
                                    providerRecord.SetDescription(dstSubscriber(StringResolver.DecodeString(1237665957)))
                                    providerRecord.SetId2(iID)
                                    providerRecord.SetSortOrder(pbxID)
                                    tarCost.SaveRecord(providerRecord)
                                    totalProcessedPBX += 1
                                Catch

                                End Try

                            End If

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237665929) And Not IsNumeric(diRecord.Value) Then

                            ' A non-numeric value is treated as a plane name and turned into its
                            ' ID through the cache. A numeric value skips this branch and
                            ' continues down the chain.
                            Try
                                ' Get the plane ID from the value, and assign it to the statement parameter
                                If equipmentCache.ContainsKey(diRecord.Value) Then
                                    cmdSelectCE.Parameters(StringResolver.DecodeString(1237665915)).Value = equipmentCache(diRecord.Value)
                                    blnCreateEq = True
                                End If
                            Catch

                            End Try

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237665997) Then

                            ' Already used above to find the PBX

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237665901) And diRecord.Value.Length > 0 Then

                            ' Create the department if needed

                            Try

                                ' A department not seen before is created under the chosen
                                ' department and cached, so later rows with the same name reuse
                                ' it.
                                If Not dipartments.ContainsKey(diRecord.Value) Then

                                    Dim tarSC As New DepartmentRepository(conObneren)

                                    dipartments.Add(diRecord.Value, tarSC.AddDepartment(dstDepts(0).ID, diRecord.Value))

                                    tarSC = Nothing

                                End If

                                ' cmdPBX is used directly, not cloned, so both of its parameters
                                ' are set again before each run.
                                With cmdPBX

                                    .Parameters(StringResolver.DecodeString(1237666021)).Value = iID
                                    .Parameters(StringResolver.DecodeString(1237665884)).Value = dipartments(diRecord.Value).ID

                                    .ExecuteNonQuery()

                                End With

                            Catch ex As Exception

                            End Try

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237665859) AndAlso diRecord.Value.Length > 0 Then

                            ' Any non-empty value sets this parameter to 1; the content of the
                            ' value is not used.
                            cmdSelectCE.Parameters(StringResolver.DecodeString(1237665854)).Value = 1
                            blnCreateEq = True

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237665827) AndAlso diRecord.Value.Length > 0 Then

                            cmdSelectCE.Parameters(StringResolver.DecodeString(1237665820)).Value = diRecord.Value
                            blnCreateEq = True

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237665804) OrElse diRecord.Key = StringResolver.DecodeString(1237666290) Then

                            ' The parameter name is a fixed prefix plus the key in lower case, so
                            ' the destination field names must match the parameter names of the
                            ' command.
                            cmdSelectGC.Parameters(StringResolver.DecodeString(1237666021)).Value = iID

                            Dim dtmValue As Date = Nothing

                            ' A value that does not parse as a date sets no parameter and does not
                            ' mark the command to run.
                            If Date.TryParse(diRecord.Value, dtmValue) Then

                                cmdSelectGC.Parameters(StringResolver.DecodeString(1237666277) & diRecord.Key.ToLowerInvariant).Value = dtmValue

                                blnCreateGC = True

                            End If

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237666269) AndAlso diRecord.Value.Length > 0 Then

                            ' We call the method to save the record. A value that is not a number
                            ' is skipped, as a date that does not parse is above.

                            If IsNumeric(diRecord.Value) Then PlaneProcedures.InsertPlane(conObneren, iID, New Date(2000, 1, 1), CDec(diRecord.Value), StringResolver.DecodeString(1237666240), String.Empty, 0)

                        ElseIf diRecord.Key = StringResolver.DecodeString(1237666226) OrElse diRecord.Key = StringResolver.DecodeString(1237666208) OrElse diRecord.Key = StringResolver.DecodeString(1237666194) Then

                            ' These keys go to the cmdSelectEXT clone. If the parameter name does
                            ' not exist, the indexer throws, the exception is swallowed and the
                            ' field is ignored.
                            If diRecord.Value.Length > 0 Then

                                Try

                                    cmdSelectEXT.Parameters(StringResolver.DecodeString(1237666277) & diRecord.Key.ToLowerInvariant).Value = diRecord.Value
                                    blnCreateSb = True

                                Catch

                                End Try

                            End If

                        Else

                            ' Every other mapped field is written into the update command by a
                            ' parameter name built from the key. Fields with no matching parameter
                            ' are silently dropped.
                            If diRecord.Value.Length > 0 Then

                                Try

                                    cmdSelectCE.Parameters(StringResolver.DecodeString(1237666277) & diRecord.Key.ToLowerInvariant).Value = diRecord.Value
                                    blnCreateEq = True

                                Catch

                                End Try

                            End If

                        End If

                    Next

                    If blnCreateEq Then

                        cmdSelectCE.ExecuteNonQuery()

                        ' A subscriber counts as updated once per row, whichever detail command
                        ' ran.
                        nUpdatedCount += 1

                    End If

                    If blnCreateSb Then

                        cmdSelectEXT.ExecuteNonQuery()

                        ' The extension command counts only when the main update did not, so a row
                        ' that runs both is still counted once.
                        If Not blnCreateEq Then nUpdatedCount += 1

                    End If

                    If blnCreateGC Then

                        Try

                            cmdSelectGC.ExecuteNonQuery()

                        Catch

                        End Try

                    End If

                    ' If it's time to output the progress, do it

                    If d < Date.Now Then

                        ' Refreshes at most about once a second, because Invoke blocks the worker
                        ' until the UI thread has run the update.
                        d = Date.Now.AddSeconds(1)

                        ' The lambda captures dstSubscriber of the current row, so the status line
                        ' shows the subscriber being imported at that moment.
                        Me.Invoke(New UiCallback(Sub()
                                                     ImportProgress.Style = ProgressBarStyle.Continuous
                                                     ImportProgress.Value = totalProcessedAbonents
                                                     lblStatus.Text = String.Format(ResourceStrings.GetText204(), dstSubscriber(StringResolver.DecodeString(1237664500)))
                                                     lblAddedCount.Text = nAddedCount.ToString
                                                     lblUpdatedCount.Text = nUpdatedCount.ToString
                                                     lblProcessedCount.Text = String.Format(ResourceStrings.GetText232(), totalProcessedAbonents, totalAbonents)
                                                 End Sub))

                    End If

                Next

                ' On success the wizard moves to the finish page, which reports added plus updated
                ' subscribers, created numbers and created cost-center records.
                Me.Invoke(New UiCallback(Sub()
                                             ImportProgress.ShowInTaskbar = False
                                             WizardMain.NextEnabled = True
                                             WizardMain.Next()
                                             lblFinishDescription.Text = String.Format(ResourceStrings.GetText129(), nAddedCount + nUpdatedCount, totalProcessedDNs, totalProcessedPBX, _ImportFileName, StringResolver.DecodeString(1237664485))
                                         End Sub))

            End Using

        Catch ex As ThreadAbortException

        Catch ex As Exception

            ' On failure the wizard goes back one page with Back enabled, so the user can change
            ' the settings and try again.
            MsgBox(ex.ToString)

            Me.Invoke(New UiCallback(Sub()
                                         ImportProgress.ShowInTaskbar = False
                                         WizardMain.BackEnabled = True
                                         WizardMain.Back()
                                     End Sub))

        End Try

    End Sub

    ''' <summary>
    ''' Builds one entry per destination field, keyed by destination name, with the source value as
    ''' text.
    ''' </summary>
    Private Function loadRecordData(ByVal record As DataRow, ByVal dictionary As Dictionary(Of String, FieldMatch)) As Dictionary(Of String, String)

        Dim diData As New Dictionary(of String, String)

        For Each r as KeyValuePair(of String,FieldMatch) in dictionary

            diData.Add(r.Key, getFieldValue(r.Value.SourceField, record))

        Next

        Return diData

    End Function

    ''' <summary>
    ''' Returns an empty string for an unmapped field (empty name), for a column the row lacks (the
    ''' indexer throws) and for DBNull, whose ToString is empty.
    ''' </summary>
    Private Function getFieldValue(ByVal strFiled as String, ByVal record as DataRow) as String

        Try

            If strFiled.Length > 0 Then

                Dim obj = record(strFiled)

                Return obj.ToString

            Else

                Return string.Empty

            End If

        Catch ex As Exception

            Return string.Empty

        End Try

    End Function

''' <summary>
''' Builds one FieldMatch per destination field and pre-selects a source column for each where it
''' can. The order of the Add calls is the order shown in lvFields and the key order of
''' _FieldsMatch.
''' </summary>
Private Sub createTreeView(ByVal srcFields As List(Of String))

    Dim model As New QuataRo.Controls.Tree.TreeModel

    ' Nodes with the DN table kind are the number fields; some also carry a Synonym used as a
    ' third matching attempt.
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666612),
         .DestinationDescription = ResourceStrings.GetText114(), .DestinationTable = FieldMatch.DestinationTableKind.DN})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237665969),
         .DestinationDescription = ResourceStrings.GetText117(), .DestinationTable = FieldMatch.DestinationTableKind.DN})

    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237664500), .Synonym = StringResolver.DecodeString(1237666188), .DestinationDescription = ResourceStrings.GetText113()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666628), .Synonym = StringResolver.DecodeString(1237664761), .DestinationDescription = ResourceStrings.GetText106()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666645), .DestinationDescription = ResourceStrings.GetText120()})

    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666174), .DestinationDescription = ResourceStrings.GetText108()})

    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237665901), .DestinationDescription = ResourceStrings.GetText101(), .DestinationTable = FieldMatch.DestinationTableKind.Abonent})

    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666159), .DestinationDescription = ResourceStrings.GetText114() & StringResolver.DecodeString(1237666137), .DestinationTable = FieldMatch.DestinationTableKind.DN})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666129), .DestinationDescription = ResourceStrings.GetText114() & StringResolver.DecodeString(1237666115), .DestinationTable = FieldMatch.DestinationTableKind.DN})

    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237665859), .DestinationDescription = ResourceStrings.GetText112(), .DestinationTable = FieldMatch.DestinationTableKind.Abonent})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666599), .Synonym = StringResolver.DecodeString(1237666107), .DestinationDescription = ResourceStrings.GetText093(), .DestinationTable = FieldMatch.DestinationTableKind.CostCenter})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237665957), .DestinationDescription = ResourceStrings.GetText124(), .DestinationTable = FieldMatch.DestinationTableKind.CostCenter})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237665997), .DestinationDescription = ResourceStrings.GetText083(), .DestinationTable = FieldMatch.DestinationTableKind.Abonent})

    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666579), .DestinationDescription = ResourceStrings.GetText102()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666098), .DestinationDescription = ResourceStrings.GetText110()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237665827), .DestinationDescription = ResourceStrings.GetText105()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666080), .DestinationDescription = ResourceStrings.GetText097()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666077), .DestinationDescription = ResourceStrings.GetText118()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666194), .DestinationDescription = ResourceStrings.GetText123()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666226), .DestinationDescription = ResourceStrings.GetText094()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666208), .DestinationDescription = ResourceStrings.GetText095()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666050), .DestinationDescription = ResourceStrings.GetText100()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667569), .DestinationDescription = ResourceStrings.GetText099()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667558), .DestinationDescription = ResourceStrings.GetText119()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237665804), .DestinationDescription = ResourceStrings.GetText098()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666290), .DestinationDescription = ResourceStrings.GetText103()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667529), .DestinationDescription = ResourceStrings.GetText096()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667526), .DestinationDescription = ResourceStrings.GetText091()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667507), .DestinationDescription = ResourceStrings.GetText121()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667502), .DestinationDescription = ResourceStrings.GetText109()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667482), .DestinationDescription = ResourceStrings.GetText107()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667479), .DestinationDescription = ResourceStrings.GetText125()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667457), .DestinationDescription = ResourceStrings.GetText104()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237667453), .DestinationDescription = ResourceStrings.GetText092()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237666269), .DestinationDescription = ResourceStrings.GetText111()})
    model.Nodes.Add(New FieldMatch() With {.DestinationField = StringResolver.DecodeString(1237665929), .DestinationDescription = ResourceStrings.GetText122()})

    ' Attempt to match the source columns

    For Each x As FieldMatch In model.Nodes

        ' Copied into locals so the lambdas below capture plain strings.
        Dim destinationField As String = x.DestinationField
        Dim synonym As String = x.Synonym
        Dim destinationDescription As String = x.DestinationDescription

        ' Search the source headers by field name, by description or by synonym
        If srcFields.Find(Function(s As String) String.Compare(s, destinationField, True) = 0) IsNot Nothing Then

            ' First choice: a header equal to the field name, ignoring case. For example, a header
            ' that differs only in case maps to the field name itself.
            x.SourceField = destinationField

        ElseIf srcFields.Find(Function(s As String) s.StartsWith(destinationDescription, StringComparison.InvariantCultureIgnoreCase) And s.Length > 0) IsNot Nothing Then

            ' Second choice: the first header that starts with the translated description. The
            ' Length check excludes the empty entry added at the top of srcFields, which matches
            ' any StartsWith test.
            x.SourceField = srcFields.Find(Function(s As String) s.StartsWith(destinationDescription, StringComparison.InvariantCultureIgnoreCase) And s.Length > 0)

        ElseIf srcFields.Find(Function(s As String) String.Compare(s, synonym, True) = 0) IsNot Nothing Then
            ' Last choice: the synonym. Nodes without a synonym never match here, because
            ' String.Compare ranks Nothing below every string, including an empty one.
            x.SourceField = x.Synonym
        End If

    Next

    lvFields.Model = model

End Sub

    ''' <summary>
    ''' Copies the wizard's choices into the private fields on the UI thread, rebuilds _FieldsMatch
    ''' from the tree and starts loadData on a new thread. It must run after the field page has been
    ''' filled, because it reads lvFields and the table list.
    ''' </summary>
    Private Sub loadFieldsFromImport()

        _ImportFileName = txtFileName.Text
        ' The combo index becomes the format by value, matching the order used in
        ' cmdBrowseFile_Click and OpenConnection.
        _ImportFormat = CType(cmbFileFormat.SelectedIndex, enumImportType)

        ' The table
        _ImportTableName = lstTableNames.Text
        _ImportNodeID = NodeID
        _ImportPBXID = 0

        ' With no department selected the cast gives Nothing and reading ID throws; the exception
        ' reaches the message box in WizardMain_AfterSwitchPages before any thread starts.
        _PBXID = CType(lstDepartments.SelectedObject, Department).ID

        If Not chkAutoPBX.Checked Then

            Try

                ' If no PBX is selected, the cast or call throws and is ignored, so the import
                ' runs in auto mode with zero.
                _ImportPBXID = CType(lstPBX.SelectedItem, PBX).GetId()

            Catch

            End Try

        End If

        If optLastName.Checked Then

            _AbonentsPrimaryKey = enumAbonentsPrimaryKey.LastName

        ElseIf optFullName.Checked Then

            _AbonentsPrimaryKey = enumAbonentsPrimaryKey.FullName

        ElseIf optNumber.Checked Then

            _AbonentsPrimaryKey = enumAbonentsPrimaryKey.DN

        ElseIf optTN.Checked Then

            _AbonentsPrimaryKey = enumAbonentsPrimaryKey.TN

        ElseIf optDescription.Checked Then

            _AbonentsPrimaryKey = enumAbonentsPrimaryKey.Description

        ElseIf optSingleRow.Checked Then

            _AbonentsPrimaryKey = enumAbonentsPrimaryKey.SingleRow

        End If

        ' Prepare the FieldsMatch information

        _FieldsMatch = New Dictionary(Of String, FieldMatch)

        ' Dictionary.Add rejects a repeated destination field, so each node in the tree must have
        ' a distinct DestinationField.
        For Each x As TreeNodeAdv In lvFields.AllNodes

            Dim y As FieldMatch = CType(x.Tag, FieldMatch)

            _FieldsMatch.Add(y.DestinationField, y)

        Next

        lblStatus.Text = ResourceStrings.GetText213()

        ImportProgress.Style = ProgressBarStyle.Marquee
        ImportProgress.ShowInTaskbar = True

        ' Run the import on its own thread
        _ImportThread = New Thread(AddressOf Me.loadData)
        ' The worker gets the same UI culture as the form, so the resource texts it formats are in
        ' the same language.
        _ImportThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture
        _ImportThread.Start()

    End Sub

    ''' <summary>
    ''' Loads source data when the wizard moves forward between pages. Any error keeps the user on
    ''' the current page.
    ''' </summary>
    Private Sub WizardMain_BeforeSwitchPages(sender As Object, e As QuataRo.Shared.Components.WizardBuilder.Wizard.BeforeSwitchPagesEventArgs) Handles WizardMain.BeforeSwitchPages

        Cursor.Current = Cursors.WaitCursor

        Try

            If e.OldIndex = WizardMain.Pages.IndexOf(WizardPageChooseSource) And _
               e.NewIndex = WizardMain.Pages.IndexOf(WizardPageTable) Then
                ' Load the source tables in the list

                Using conImport As OleDbConnection = OpenConnection(txtFileName.Text, CType(cmbFileFormat.SelectedIndex, enumImportType))

                    ' The connection is closed when the Using block ends, because the list only
                    ' needs the table names.
                    lstTableNames.DataSource = GetTableList(conImport)

                End Using

            ElseIf e.OldIndex = WizardMain.Pages.IndexOf(WizardPageTable) And e.NewIndex = WizardMain.Pages.IndexOf(WizardPageFields) Then

                ' The chosen table is read again through a new connection, both for its columns
                ' and for the sample grid.
                Using conImport As OleDbConnection = OpenConnection(txtFileName.Text, CType(cmbFileFormat.SelectedIndex, enumImportType))

                    ' Load the column list...

                    Dim gLst As List(Of String) = GetColumnList(conImport, lstTableNames.Text)

                    ' Add an empty item

                    gLst.Insert(0, String.Empty)

                    ' Insert the source columns

                    NodeSource.DropDownItems.Clear()
                    ' The empty first entry lets the user clear a mapping in the drop-down.
                    NodeSource.DropDownItems.AddRange(gLst.ConvertAll(Of Object)(Function(x As String) CObj(x)))

                    ' Prepare the collection
                    createTreeView(gLst)

                    ' Load the sample grid from the table

                    Dim strSelect As String = String.Format(StringResolver.DecodeString(1237667438), lstTableNames.Text)

                    Dim daSource As OleDbDataAdapter = New OleDbDataAdapter(strSelect, conImport)

                    Dim dsSample As DataSet = New DataSet()

                    daSource.Fill(dsSample)

                    ' The first result table is the only one the sample fill creates.
                    grdSourceSample.DataSource = dsSample.Tables(0)

                End Using

            Else

                ' Leaving the field page in either direction keeps the mappings as edited and does
                ' nothing else.
                If e.OldIndex = WizardMain.Pages.IndexOf(WizardPageFields) Then Return

                If e.OldIndex = WizardMain.Pages.IndexOf(WizardPageSubscriberKey) And e.NewIndex = WizardMain.Pages.IndexOf(WizardPageProgress) Then

                    ' Resets the bar before the import starts, so a second run begins from zero.
                    ImportProgress.Value = 0

                End If

            End If

        Catch ex As Exception

            MsgBox(ex.Message)

            ' Keep the user on the current page

            e.NewIndex = e.OldIndex

        End Try

    End Sub

    Private Sub WizardMain_AfterSwitchPages(sender As Object, C As QuataRo.Shared.Components.WizardBuilder.Wizard.AfterSwitchPagesEventArgs) Handles WizardMain.AfterSwitchPages

        ' Returning to the first page re-runs the file name check to refresh the page state.
        If C.NewIndex = WizardMain.Pages.IndexOf(WizardPageChooseSource) Then

            txtFileName_TextChanged(Nothing, New EventArgs)

        ElseIf C.NewIndex = WizardMain.Pages.IndexOf(WizardPageProgress) Then ' Time to start the import

            Try

                ' Navigation stays disabled while the worker runs; loadData enables Next on
                ' success or Back on failure.
                WizardMain.NextEnabled = False : WizardMain.BackEnabled = False

                loadFieldsFromImport()

            Catch E As Exception

                MsgBox(E.ToString)

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Asks for confirmation. On Yes the import thread is aborted (loadData catches
    ''' ThreadAbortException without a message); if no thread was started, the resulting exception
    ''' is ignored. On No the cancel is refused.
    ''' </summary>
    Private Sub WizardMain_Cancel(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles WizardMain.Cancel

        If MessageBox.Show(ResourceStrings.GetText046(), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) _
            = Windows.Forms.DialogResult.Yes Then

            Try

                ' Abort the thread

                _ImportThread.Abort()

            Catch

            End Try

        Else

            e.Cancel = True

        End If

    End Sub

    ''' <summary>
    ''' Tree callback: a department can be expanded only when it reports child departments.
    ''' </summary>
    Private Shared Function DepartmentCanExpand(ByVal x As Object) As Boolean

        Return CType(x, Department).DepartmentsCount > 0

    End Function

    ''' <summary>
    ''' Tree callback that loads children on demand, opening a new connection for each expansion.
    ''' </summary>
    Private Function GetDepartmentChildren(ByVal x As Object) As IEnumerable

        Using con As New SqlConnection(ConnectionStringConverter.AdoToNet(ConnectionString))

            con.Open()

            Dim repository As New DepartmentRepository(con)

            Return repository.GetChildDepartments(CType(x, Department))

        End Using

    End Function

#End Region

    ''' <summary>
    ''' Stores the checkbox state under a CurrentUser key, creating the key if needed; a registry
    ''' error is ignored and does not block closing.
    ''' </summary>
    Private Sub WizardMain_Finish(sender As Object, e As EventArgs) Handles WizardMain.Finish

        Try

            Dim stuf As RegistryKey = Registry.CurrentUser.CreateSubKey(StringResolver.DecodeString(1237667405), RegistryKeyPermissionCheck.ReadWriteSubTree)
            stuf.SetValue(StringResolver.DecodeString(1237667345), chkSkipPage.Checked)

        Catch

        End Try

    End Sub

    Private Partial Class FieldMatch
        Inherits QuataRo.Controls.Tree.Node

        ''' <summary>
        ''' Name of the source column mapped to this destination; an empty or unset value means
        ''' unmapped, and getFieldValue then returns an empty string.
        ''' </summary>
        Public Property SourceField As String

        ''' <summary>
        ''' Alternative header name tried last in createTreeView.
        ''' </summary>
        Public Property Synonym As String

        ''' <summary>
        ''' Key of this field in _FieldsMatch and in each row's value dictionary. loadData also
        ''' builds parameter names from its lower-case form.
        ''' </summary>
        Public Property DestinationField As String

        ''' <summary>
        ''' Translated label shown in the tree, and also matched as a header prefix in
        ''' createTreeView.
        ''' </summary>
        Public Property DestinationDescription As String

        Public Property DestinationTable As DestinationTableKind

        Public Overrides Function ToString() As String
            ' Shows the source and destination joined by a separator.
            Return SourceField & StringResolver.DecodeString(1237664511) & DestinationField
        End Function

    End Class

    ''' <summary>
    ''' Chosen by the option buttons in loadFieldsFromImport; loadData looks up a subscriber by
    ''' LastName, FullName, DN, TN or Description, while SingleRow and None do no lookup.
    ''' </summary>
    Public Enum enumAbonentsPrimaryKey As Integer
        None = -1
        LastName = 0
        FullName = 1
        DN = 2
        TN = 3
        Description = 4
        SingleRow = 5
    End Enum

    ''' <summary>
    ''' Values must match the positions of the cmbFileFormat items, because the selected index is
    ''' cast to this type.
    ''' </summary>
    Public Enum enumImportType As Integer
        None = -1
        Excel = 0
        Excel2007 = 1
        Access = 2
        Access2007 = 3
        CSVText = 4
        TabText = 5
        DBF = 6
        Obneren28 = 7
    End Enum

End Class
