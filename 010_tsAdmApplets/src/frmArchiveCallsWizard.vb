' Runs a wizard that exports, removes or restores call records for telephone stations chosen in a
' two-level tree of nodes and their stations. A command link on the first page sets
' intPageOperationIndex and jumps ahead. Reaching the progress page builds an SQL filter from the
' checked stations and the chosen period, then starts one worker thread for the chosen operation.
' Workers never touch controls directly: they go through SetProcessedCount and ShowFinishPage,
' which use Invoke to run on the UI thread. TaskThread holds the running worker so Cancel can
' abort it. ArchiveFinish clears it once the finish page is shown.
Imports MSSQL = tsAdmApplets.Obneren.MSSQL
Imports DAL = tsAdmApplets.Obneren.DAL

Partial Public Class frmArchiveCallsWizard

    ''' <summary>
    ''' Every database access opens its own connection from this string, including Load. It must
    ''' therefore be set before the form is shown.
    ''' </summary>
    Public Property ConnectionString As String

    ''' <summary>
    ''' Chosen operation, set by the command links: 1 is export (WorkerExport), 2 is restore
    ''' (WorkerRestore) and 3 runs WorkerBackup. AfterSwitchPages and BeforeSwitchPages both branch
    ''' on it.
    ''' </summary>
    Private intPageOperationIndex As Integer
    ''' <summary>
    ''' Typed wrapper over lstEquipment. The check-state and image getters are attached through it,
    ''' and CheckedObjects and SelectedObject are read through it as presenters.
    ''' </summary>
    Private lstModel As BrightIdeasSoftware.TypedObjectListView(Of DAL.PBXNodePresenter)

    ''' <summary>
    ''' When not Nothing, any station whose ID is in this list comes up already checked when
    ''' NodeGetChildren loads it.
    ''' </summary>
    Private AllowCheckNodes As List(Of Integer)

    ''' <summary>
    ''' Current worker thread. The export worker replaces it when it chains into WorkerBackup, so
    ''' Cancel always aborts the thread that is doing the work.
    ''' </summary>
    Private TaskThread As System.Threading.Thread

#Region "Form state"

    Private Sub frmArchiveCallsWizard_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Back and Next start disabled, so the only way off the first page is one of the command
        ' links.
        Me.WizardMain.BackEnabled = False
        Me.WizardMain.NextEnabled = False

        ' The wrapper must exist before the getters below are attached through it.
        lstModel = New BrightIdeasSoftware.TypedObjectListView(Of DAL.PBXNodePresenter)(lstEquipment)


        '// Настраиваем дерево
        lstEquipment.CanExpandGetter = AddressOf NodeCanExpand
        ' Stations are fetched lazily: the tree calls NodeGetChildren, which runs a database
        ' query, for each group node it needs to open.
        lstEquipment.ChildrenGetter = AddressOf NodeGetChildren
        lstModel.CheckStateGetter = AddressOf MyCheckedState
        lstModel.CheckStatePutter = AddressOf MyCheckedStatePut
        lstModel.GetColumn(0).ImageGetter = AddressOf MyImageGetter

        ' The keys "folder" and "pbx" must match the strings MyImageGetter returns.
        imlIcons.Images.Clear()
        imlIcons.Images.Add("folder", ResourceStrings.GetImage005())
        imlIcons.Images.Add("pbx", ResourceStrings.GetImage001())


        lstEquipment.CheckBoxes = True
        ' Only top-level nodes are loaded on this connection. Station rows are loaded later on
        ' separate connections.
        Using con As New SqlClient.SqlConnection(ConnectionString)

            con.Open()
            Dim repo As New NodeRepository(con)

            Dim resultNodes As New List(Of DAL.PBXNodePresenter)

            '// Наполняем список
            For Each item As DAL.Node In repo.GetAllNodes()
                Dim current = DAL.PBXNodePresenter.FromObject(item)
                resultNodes.Add(current)
            Next
            lstEquipment.SetObjects(resultNodes)
        End Using
        ' Expanding every group makes the tree ask NodeGetChildren for each one now, so all
        ' station lists are queried during Load.
        lstEquipment.ExpandAll()

        ' Default export target is the user's documents folder plus today's date in yyyy_MM_dd
        ' form with a .csv extension. The file written there is actually a zip archive holding
        ' calls.csv.
        Me.txtFilenameDest.Text = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Date.Now.ToString("yyyy_MM_dd") & ".csv")
    End Sub

    Private Sub CommandLink3_Click(sender As Object, e As EventArgs) Handles CommandLink3.Click
        ' Operation 3 goes straight to station selection and skips the destination page.
        intPageOperationIndex = 3
        Me.WizardMain.ActivatePage(Me.WizardPagePBX)
    End Sub

    Private Sub CommandLink2_Click(sender As Object, e As EventArgs) Handles CommandLink2.Click
        ' Restore starts at the source file page.
        intPageOperationIndex = 2
        Me.WizardMain.ActivatePage(Me.WizardPageChooseSource)
    End Sub

    Private Sub cmdLinkArchive_Click(sender As Object, e As EventArgs) Handles cmdLinkArchive.Click
        ' Export starts at the destination file page.
        intPageOperationIndex = 1
        Me.WizardMain.ActivatePage(Me.WizardPageChooseDestination)
    End Sub


    Private Sub WizardMain_AfterSwitchPages(ByVal sender As Object, ByVal e As QuataRo.Shared.Components.WizardBuilder.Wizard.AfterSwitchPagesEventArgs) Handles WizardMain.AfterSwitchPages

        ' Work starts only on arrival at the progress page; all other page switches are ignored
        ' here.
        If e.NewIndex = Me.WizardMain.Pages.IndexOf(Me.WizardPageProgress) Then
            Dim IDs As New List(Of String)
            For Each item In (lstModel.CheckedObjects)
                ' Only stations contribute IDs. A checked group counts only through its children,
                ' which MyCheckedStatePut checks along with it.
                If item.NodeType = DAL.PBXNodePresenter.NodeKind.Child Then
                    IDs.Add(item.ID)
                End If
            Next
            ' The filter starts with AND so it can be appended to a WHERE clause in the resource
            ' SQL templates. With stations 4, 7 and 9 checked it reads "AND PBXID IN (4,7,9)".
            Dim filter As String = String.Format("AND PBXID IN ({0})", String.Join(",", IDs.ToArray))

            If optCustom.Checked Then

                If Me.dtaFrom.Checked Then
                    ' Each bound is added only if its picker's checkbox is ticked. The invariant
                    ' ISO-like format keeps the literal independent of the user's locale.
                    filter &= String.Format(" AND [date] >= '{0}'", dtaFrom.Value.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                End If

                If Me.dtaTo.Checked Then
                    filter &= String.Format(" AND [date] <= '{0}'", dtaTo.Value.ToString("yyyy-MM-ddTHH:mm:ss", System.Globalization.CultureInfo.InvariantCulture))
                End If

            ElseIf optPreviousMonth.Checked Then
                ' Previous month means the last month up to today, not a calendar month. Run on
                ' the 15th, it covers the 15th of the previous month through today, both written
                ' as yyyyMMdd.
                Dim stmpFrom As Date = Date.Now.AddMonths(-1)
                filter &= String.Format(" AND ([date] >= '{0}' AND [date] <= '{1}')", stmpFrom.ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture), Date.Now().ToString("yyyyMMdd", System.Globalization.CultureInfo.InvariantCulture))
            End If
            ' The trailing space keeps the filter apart from whatever text follows the {0}
            ' placeholder in the template.
            filter &= " "

            Select Case intPageOperationIndex

                Case 3
                    lblStatus.Text = ResourceStrings.GetText018()
                    lblProcessedCountDescr.Text = ResourceStrings.GetText017()

                    ' The bar stays marquee until a progress callback supplies a maximum.
                    ImportProgress.Style = ProgressBarStyle.Marquee
                    ImportProgress.ShowInTaskbar = True


                    TaskThread = New System.Threading.Thread(AddressOf WorkerBackup)
                    ' The worker copies the UI thread's UI culture, so any culture-dependent text
                    ' it builds matches the form's language.
                    TaskThread.CurrentUICulture = Threading.Thread.CurrentThread.CurrentUICulture
                    Dim param As New ArchiveWorkArgs
                    param.Filter = filter

                    ' This operation needs only the filter; no file is involved.
                    TaskThread.Start(param)

                Case 1

                    lblStatus.Text = ResourceStrings.GetText015()


                    ImportProgress.Style = ProgressBarStyle.Marquee
                    ImportProgress.ShowInTaskbar = True

                    TaskThread = New System.Threading.Thread(AddressOf WorkerExport)
                    TaskThread.CurrentUICulture = Threading.Thread.CurrentThread.CurrentUICulture


                    Dim param As New ArchiveWorkArgs
                    param.FileName = txtFilenameDest.Text
                    param.Filter = filter
                    ' With chkRemoveCalls checked, WorkerExport starts WorkerBackup with the same
                    ' filter after the file is written.
                    param.Archive = chkRemoveCalls.Checked

                    TaskThread.Start(param)


                Case 2
                    lblStatus.Text = ResourceStrings.GetText020()


                    ImportProgress.Style = ProgressBarStyle.Marquee
                    ImportProgress.ShowInTaskbar = True


                    TaskThread = New System.Threading.Thread(AddressOf WorkerRestore)
                    TaskThread.CurrentUICulture = Threading.Thread.CurrentThread.CurrentUICulture

                    ' Zero means keep the station IDs stored in the file. WorkerRestore overrides
                    ' them only when this is greater than zero.
                    Dim EquipmentID As Integer = 0

                    If lstModel.SelectedObject IsNot Nothing Then
                        ' On this path checkboxes may be hidden (see BeforeSwitchPages), so the
                        ' target station comes from the selected row rather than from check marks.
                        EquipmentID = lstModel.SelectedObject.ID
                    End If

                    Dim param As New ArchiveWorkArgs
                    param.FileName = Me.txtFilenameSrc.Text
                    param.Filter = filter
                    param.NoRestoreID = Me.chkNoRestoreID.Checked
                    param.EquipmentID = EquipmentID


                    TaskThread.Start(param)
            End Select


        End If

    End Sub

    Private Sub cmdBrowseDest_Click(sender As Object, e As EventArgs) Handles cmdBrowseDest.Click
        ' Both browse dialogs use the same file-type filter and open on the path already typed in
        ' the box.
        Dim dialog As New SaveFileDialog
        dialog.Filter = ResourceStrings.GetText245()
        dialog.FileName = Me.txtFilenameDest.Text
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.txtFilenameDest.Text = dialog.FileName
        End If
    End Sub

    Private Sub cmdBrowseSrc_Click(sender As Object, e As EventArgs) Handles cmdBrowseSrc.Click
        Dim dialog As New OpenFileDialog
        dialog.Filter = ResourceStrings.GetText245()
        dialog.FileName = Me.txtFilenameSrc.Text
        If dialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            Me.txtFilenameSrc.Text = dialog.FileName
        End If
    End Sub

#End Region

#Region "Working Threads"

    ''' <summary>
    ''' Runs the GetText233 SQL template with the filter on a worker thread. It forwards the
    ''' server's informational messages to the status label and ends with the finish page, on
    ''' success or error.
    ''' </summary>
    Private Sub WorkerBackup(ByVal a As [Object])
        Dim TotalRowsAffected As Integer = 0
        Dim ErrorOccured As Boolean = False
        Dim ErrorDescr As String = String.Empty

        Dim Params As ArchiveWorkArgs
        Params = CType(a, ArchiveWorkArgs)

        Using con As New SqlClient.SqlConnection(ConnectionString)
            Try
                con.Open()

                ' The handler is attached before the command runs, so messages the server sends
                ' during execution reach DefineProgress.
                AddHandler con.InfoMessage, AddressOf DefineProgress
                Dim cmd As New SqlClient.SqlCommand(String.Format(ResourceStrings.GetText233(), Params.Filter), con)
                ' Zero removes the command timeout, so a long run over many rows is not cut off.
                cmd.CommandTimeout = 0

                ' The query starts asynchronously and this thread polls it every 100 ms.
                ' EndExecuteReader then returns the reader, or rethrows a server error into the
                ' Catch below.
                Dim st = cmd.BeginExecuteReader()
                While Not st.IsCompleted
                    Threading.Thread.Sleep(100)
                End While

                Dim rep = cmd.EndExecuteReader(st)

                ' For a data reader, RecordsAffected counts rows changed by insert, update or
                ' delete statements. It is -1 when the batch only selects.
                TotalRowsAffected = rep.RecordsAffected


            Catch excThreadAbort As Threading.ThreadAbortException
                ' An abort from WizardMain_Cancel lands here. Finally still runs, so the finish
                ' page is shown even though the runtime rethrows the abort after this block.
                ErrorOccured = True
                ErrorDescr = excThreadAbort.Message
            Catch exc As Exception
                ErrorOccured = True
                ErrorDescr = exc.Message
            Finally
                '// Сообщаем, что потребности в потоке нет
                If Not ErrorOccured Then
                    ShowFinishPage(String.Format(ResourceStrings.GetText016(), TotalRowsAffected), True)
                Else
                    ShowFinishPage(String.Format(ResourceStrings.GetText014(), ErrorDescr), False)
                End If
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Writes the filtered rows from the GetText235 query into a zip archive holding one entry
    ''' named calls.csv. If requested, it then hands over to WorkerBackup on a new thread.
    ''' </summary>
    Private Sub WorkerExport(ByVal a As [Object])
        Dim ErrorOccured As Boolean = False
        Dim ErrorDescr As String = String.Empty

        '// Читаем аргументы
        Dim Params As ArchiveWorkArgs
        Params = CType(a, ArchiveWorkArgs)


        Dim writer As New CSV.CSVWriter
        ' The CSV writer reports position and maximum, which switch the progress bar to continuous
        ' mode.
        AddHandler writer.Progress, AddressOf DefineProgressCallCSV
        Try
            Using con As New SqlClient.SqlConnection(ConnectionString)
                con.Open()

                Dim cmd As New SqlClient.SqlCommand(String.Format(ResourceStrings.GetText235(), Params.Filter), con)
                cmd.CommandTimeout = 0
                Dim st = cmd.BeginExecuteReader()
                While Not st.IsCompleted
                    Threading.Thread.Sleep(100)
                End While

                Dim source = cmd.EndExecuteReader(st)
                ' The status changes only after the query has returned, before any row is written.
                SetProcessedCount(ResourceStrings.GetText021())

                Dim reportStream As New Ionic.Zip.ZipOutputStream(Params.FileName)

                ' WorkerRestore looks for exactly this entry name, so the two must stay the same.
                reportStream.PutNextEntry("calls.csv")
                Using Pw As New IO.StreamWriter(reportStream)
                    writer.Stream = Pw
                    writer.Write(source)
                    ' Closing the writer flushes the CSV text into the zip entry before the
                    ' archive itself is closed.
                    Pw.Close()
                End Using
                reportStream.Close()
            End Using


            ' ArchiveStart is run through Invoke because it changes labels. The new thread
            ' replaces TaskThread, and that thread reports the finish page itself.
            If Params.Archive Then
                '// Запускаем задание на архивирование
                Me.Invoke(New UiCallback(AddressOf ArchiveStart))

                TaskThread = New System.Threading.Thread(AddressOf WorkerBackup)
                TaskThread.CurrentUICulture = Threading.Thread.CurrentThread.CurrentUICulture
                Dim param As New ArchiveWorkArgs
                param.Filter = Params.Filter

                TaskThread.Start(param)

            End If

        Catch exc As Exception
            '// Выставляем состояние прогресса на ошибку
            ErrorOccured = True
            ErrorDescr = exc.Message

        Finally
            ' On success with chaining, this method shows no finish page, because WorkerBackup
            ' will show one. An error always ends here on the error page.
            If Not ErrorOccured And Not Params.Archive Then
                ShowFinishPage(String.Format(ResourceStrings.GetText013(), Params.FileName), True)
            ElseIf ErrorOccured Then
                ShowFinishPage(String.Format(ResourceStrings.GetText014(), ErrorDescr), False)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Shows the server's informational messages of the delete as the status text.
    ''' </summary>
    Private Sub DefineProgress(ByVal sender As Object, ByVal e As SqlClient.SqlInfoMessageEventArgs)
        ' This runs on whichever thread raises InfoMessage. SetProcessedCount moves the update
        ' onto the UI thread.
        SetProcessedCount(e.Message)
    End Sub

    Private Sub DefineProgressCallCSV(ByVal sender As Object, ByVal e As CSV.CSVWriter.CsvWriterEventHandlerProgress)
        ' A positive maximum gives a continuous bar; see UpdateProcessedCount.
        SetProcessedCount(e.Position, e.MaxPosition)
    End Sub

    ''' <summary>
    ''' Восстанавливает звонки из архива
    ''' </summary>
    ''' <param name="param">Параметры операции</param>
    Public Sub WorkerRestore(ByVal param As Object)
        ' Reads calls.csv from the chosen zip and runs one insert command per CSV row. It counts
        ' only the rows whose insert succeeded.
        Dim Params As ArchiveWorkArgs = CType(param, ArchiveWorkArgs)
        Dim ErrorOccured As Boolean = False
        Dim ErrorDescr As String = String.Empty
        Dim RestoredCount As Integer = 0

        Try
            Using con As New SqlClient.SqlConnection(ConnectionString)
                con.Open()

                ' A file with this extension ends the method before anything is read. Finally
                ' still shows the success page with a count of 0.
                If IO.Path.GetExtension(Params.FileName) = StringResolver.DecodeString(1237674026) Then
                    Return
                End If

                Dim cmd As SqlClient.SqlCommand
                ' One of two insert commands is chosen by NoRestoreID. Each CSV column is later
                ' bound to the command parameter named after its header.
                If Params.NoRestoreID Then
                    cmd = MSSQL.NewCommand(con, StringResolver.DecodeString(1237674023), True)
                Else
                    cmd = MSSQL.NewCommand(con, StringResolver.DecodeString(1237673985), True)
                End If

                Using zip As New Ionic.Zip.ZipInputStream(Params.FileName)
                Dim entry As Ionic.Zip.ZipEntry = zip.GetNextEntry()
                ' Entries are scanned in order until calls.csv is found; any other entry is
                ' skipped.
                While entry IsNot Nothing
                    If entry.FileName = "calls.csv" Then
                        Dim reader As New IO.StreamReader(zip)
                        ' The first record supplies the column headers. These are matched to
                        ' command parameter names for every row.
                        Dim csv As New QuataRo.Framework.IO.Csv.CsvReader(reader, True)
                        Dim headers As String() = csv.GetFieldHeaders()
                        Dim nextUpdate As Date = Date.Now.AddSeconds(0.2)

                        While csv.ReadNextRecord()
                            '// Обновляем прогресс не чаще, чем раз в 0.2 секунды
                            If Date.Now > nextUpdate Then
                                ' A maximum of 0 keeps the bar in marquee mode and shows only the
                                ' running record index.
                                SetProcessedCount(CInt(csv.CurrentRecordIndex), 0)
                                nextUpdate = Date.Now.AddSeconds(0.2)
                            End If

                            ' A column with no matching parameter makes the lookup throw. The
                            ' outer empty Catch then skips that column, and the row is still
                            ' inserted.
                            For i As Integer = 0 To csv.FieldCount - 1
                                Dim fieldName As String = headers(i)
                                Try
                                    Dim sqlParam As SqlClient.SqlParameter = cmd.Parameters(StringResolver.DecodeString(1237666277) & fieldName)
                                    ' With NoRestoreID the ID column is never bound, so the stored
                                    ' ID is not written.
                                    If Not (headers(i) = "ID" And Params.NoRestoreID) Then
                                        Try
                                            ' Text is converted by the parameter's declared type
                                            ' with the current culture. Any failure, such as empty
                                            ' text for an Int parameter, stores DBNull instead.
                                            Select Case sqlParam.SqlDbType
                                                Case SqlDbType.DateTime
                                                    sqlParam.Value = CDate(csv(i))
                                                Case SqlDbType.Int
                                                    sqlParam.Value = CInt(csv(i))
                                                Case SqlDbType.BigInt
                                                    sqlParam.Value = CLng(csv(i))
                                                Case SqlDbType.Decimal
                                                    sqlParam.Value = CDec(csv(i))
                                                Case Else
                                                    sqlParam.Value = csv(i)
                                            End Select
                                        Catch
                                            sqlParam.Value = DBNull.Value
                                        End Try
                                    End If

                                    ' When a target station was selected, reaching this header
                                    ' overwrites another parameter with that station's ID. This
                                    ' happens on every row, so all restored calls move to that
                                    ' station.
                                    If Params.EquipmentID > 0 And headers(i) = StringResolver.DecodeString(1237674472) Then
                                        cmd.Parameters(StringResolver.DecodeString(1237674468)).Value = Params.EquipmentID
                                    End If
                                Catch
                                End Try
                            Next

                            Try
                                ' A failed row is skipped silently. For example, 100 rows with 3
                                ' rejected inserts report 97.
                                cmd.ExecuteNonQuery()
                                RestoredCount += 1
                            Catch
                            End Try
                        End While
                        ' Only the first calls.csv entry is processed; entries after it are never
                        ' read.
                        Exit While
                    End If
                    entry = zip.GetNextEntry()
                End While
                End Using
            End Using
        Catch exc As Exception
            ErrorOccured = True
            ErrorDescr = exc.Message
        Finally
            If Not ErrorOccured Then
                ShowFinishPage(String.Format(ResourceStrings.GetText019(), RestoredCount), True)
            Else
                ShowFinishPage(String.Format(ResourceStrings.GetText014(), ErrorDescr), False)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks page changes before they happen. Leaving the station page for the period page either
    ''' skips ahead for restore or requires a checked station. Leaving the source page either
    ''' prepares the tree for picking one target station or skips straight to the progress page.
    ''' </summary>
    Private Sub WizardMain_BeforeSwitchPages(ByVal sender As Object, ByVal e As QuataRo.Shared.Components.WizardBuilder.Wizard.BeforeSwitchPagesEventArgs) Handles WizardMain.BeforeSwitchPages
        If CType(e, QuataRo.Shared.Components.WizardBuilder.Wizard.AfterSwitchPagesEventArgs).OldPage Is WizardPagePBX And CType(e, QuataRo.Shared.Components.WizardBuilder.Wizard.AfterSwitchPagesEventArgs).NewPage Is WizardPagePeriod Then

            If intPageOperationIndex = 2 Then
                ' Restore has no period step, so the wizard jumps to the progress page and cancels
                ' the normal move.
                Me.WizardMain.ActivatePage(WizardPageProgress)
                e.Cancel = True
                Exit Sub
            ElseIf CType(e, QuataRo.Shared.Components.WizardBuilder.Wizard.AfterSwitchPagesEventArgs).NewPage Is WizardPagePeriod Then
                '// Проверяем, был ли выбран хотя бы 1 узел
                For Each Node In lstModel.CheckedObjects
                    ' One checked station is enough to allow the move. Checked groups alone do not
                    ' count, so the move is then cancelled.
                    If Node.NodeType = DAL.PBXNodePresenter.NodeKind.Child Then
                        Exit Sub
                    End If
                Next
                e.Cancel = True

            End If

        ElseIf CType(e, QuataRo.Shared.Components.WizardBuilder.Wizard.AfterSwitchPagesEventArgs).OldPage Is WizardPageChooseSource Then
            If chkRedefineEquipment.Checked Then
                ' Checkboxes are turned off, with VirtualMode toggled around the change. The user
                ' then marks the target station by selecting it, which AfterSwitchPages reads as
                ' EquipmentID.
                lstEquipment.VirtualMode = False
                lstEquipment.CheckBoxes = False
                lstEquipment.VirtualMode = True
            Else

                e.Cancel = True
                Me.WizardMain.ActivatePage(WizardPageProgress)
            End If
        End If

    End Sub


    Private Sub ShowFinishPage(ByVal msg As String, ByVal result As Boolean)
        ' Invoke blocks the worker until the UI thread has switched to the finish page.
        Me.Invoke(New StringBooleanDelegate(AddressOf ArchiveFinish), msg, result)
    End Sub


    Private Delegate Sub ImportWorkerProgress(ByVal Position As Integer, ByVal maxPosition As Integer)
    ''' <summary>
    ''' Делегат на изменение статуса процесса
    ''' </summary>
    ''' <param name="Status">Текст статуса</param>
    ''' <remarks>Безопасное изменение свойства</remarks>
    Private Sub SetProcessedCount(ByVal Status As String)
        ' Called from a worker, the method re-enters itself on the UI thread through Invoke; on
        ' the UI thread it sets the label directly.
        If Me.InvokeRequired Then
            Me.Invoke(New StringDelegate(AddressOf SetProcessedCount), Status)
        Else
            lblStatus.Text = Status
        End If
    End Sub

    Private Delegate Sub StringDelegate(ByVal Status As String)

    Private Delegate Sub StringBooleanDelegate(ByVal Status As String, ByVal b As Boolean)

    Private Sub ArchiveFinish(ByVal msg As String, ByVal result As Boolean)
        ' Clearing TaskThread means a later Cancel finds nothing to abort.
        ImportProgress.ShowInTaskbar = False
        lblFinishDescription.Text = msg
        Me.WizardMain.ActivatePage(WizardFinish)

        TaskThread = Nothing
    End Sub

    Private Sub ArchiveStart()
        ' These are the same texts AfterSwitchPages sets when WorkerBackup is started directly.
        lblStatus.Text = ResourceStrings.GetText018()
        lblProcessedCountDescr.Text = ResourceStrings.GetText017()
    End Sub

    ''' <summary>
    ''' Делегат на обновление количества обработанных записей
    ''' </summary>
    ''' <param name="Position">Текущее значение</param>
    ''' <param name="maxPosition">Максимальное значение. Если это значение равно нулю или меньше - отображается как Marquee</param>
    ''' <remarks>Все процессы, выполняющиеся в отдельном потоке, выполняют обновление свойств через делегат.</remarks>
    Private Sub SetProcessedCount(ByVal Position As Integer, ByVal maxPosition As Integer)
        If Me.InvokeRequired Then
            ' Same marshalling pattern as the string overload. UpdateProcessedCount itself always
            ' runs on the UI thread.
            Me.Invoke(New ImportWorkerProgress(AddressOf SetProcessedCount), Position, maxPosition)
        Else
            UpdateProcessedCount(Position, maxPosition)
        End If
    End Sub

    ''' <summary>
    ''' Three cases. (50, 200) shows a continuous bar at 50 of 200. (50, 0) keeps marquee mode and
    ''' shows the count 50. (-1, 0) keeps marquee mode and hides the count and its caption.
    ''' Exceptions are discarded, for example a position above the maximum.
    ''' </summary>
    Private Sub UpdateProcessedCount(ByVal Position As Integer, ByVal maxPosition As Integer)
        Try
            If Position >= 0 And maxPosition > 0 Then
                If ImportProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous Then
                    '// Показываем прогресс
                Else
                    ImportProgress.Style = ProgressBarStyle.Continuous
                End If
                lblProcessedCount.Text = Position.ToString
                ' Maximum is set before Value, so the new position is checked against the new
                ' range.
                ImportProgress.Maximum = maxPosition
                ImportProgress.Value = Position
            Else
                If ImportProgress.Style = ProgressBarStyle.Marquee Then
                    '// Показываем прогресс
                Else
                    ImportProgress.Style = ProgressBarStyle.Marquee
                End If
                If Position >= 0 Then
                    lblProcessedCountDescr.Visible = True
                    lblProcessedCount.Text = Position.ToString

                Else
                    lblProcessedCountDescr.Visible = False
                    lblProcessedCount.Text = String.Empty

                End If

            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Обработчик события отмены мастера
    ''' </summary>
    ''' <param name="sender">Объект, инициировавший событие</param>
    ''' <param name="e">Аргументы события</param>
    Private Sub WizardMain_Cancel(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WizardMain.Cancel
        ' Only a Yes answer closes the wizard, and it first aborts any running worker. No keeps
        ' the wizard open.
        If MessageBox.Show(ResourceStrings.GetText047(), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            '// Пробуем приостановить поток
            Try
                If Me.TaskThread IsNot Nothing Then
                    TaskThread.Abort()
                End If
            Catch
            End Try
        Else
            e.Cancel = True
        End If
    End Sub


#End Region

    Private Sub WizardMain_CausesValidationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles WizardMain.CausesValidationChanged

    End Sub

#Region "TreeView DataSource Management"

    Private Sub lstEquipment_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstEquipment.KeyPress
        With e
            ' Typing a letter or digit in the tree starts a search: the character moves to an
            ' empty search box with the caret after it.
            If Char.IsLetterOrDigit(.KeyChar) AndAlso txtSearch.Text = String.Empty Then
                txtSearch.Text = e.KeyChar
                txtSearch.Focus()
                txtSearch.SelectionStart = txtSearch.Text.Length
            End If
        End With
    End Sub


#Region "Node Initialize"

    ''' <summary>
    ''' Only group nodes can be expanded; stations are leaves.
    ''' </summary>
    Private Shared Function NodeCanExpand(ByVal obj As Object) As Boolean
        With CType(obj, DAL.PBXNodePresenter)
            Return .NodeType = DAL.PBXNodePresenter.NodeKind.Node
        End With
    End Function

    ''' <summary>
    ''' Событие на получение дочерних объектов из перечня узлов Obneren
    ''' </summary>
    ''' <param name="obj">Родительский объект</param>
    ''' <returns>Список станций узла</returns>
    Private Function NodeGetChildren(ByVal obj As Object) As System.Collections.IEnumerable
        ' Each call opens a new connection, so every group the tree loads costs one query.
        Using con As New SqlClient.SqlConnection(ConnectionString)
            con.Open()

            Dim lst As New ArrayList


            Dim repo As New PbxRepository(con)
            ' The group's presenter ID is turned back into a node to query its stations.
            For Each item As DAL.PBX In repo.GetPbxsByNode(New DAL.Node(CType(obj, DAL.PBXNodePresenter).ID))
                Dim current = DAL.PBXNodePresenter.FromObject(item)
                If Me.AllowCheckNodes IsNot Nothing AndAlso Me.AllowCheckNodes.Contains(current.ID) Then
                    current.IsChecked = True
                End If
                lst.Add(current)
            Next

            Return lst
        End Using
    End Function

    ''' <summary>
    ''' Only Checked or Unchecked is ever returned, never Indeterminate, even for a partly checked
    ''' group.
    ''' </summary>
    Private Shared Function MyCheckedState(ByVal value As DAL.PBXNodePresenter) As CheckState
        With value
            If value.IsChecked = False Then
                Return CheckState.Unchecked
            Else
                Return CheckState.Checked
            End If
        End With
    End Function

    Private Function MyCheckedStatePut(ByVal value As DAL.PBXNodePresenter, ByVal newState As CheckState) As CheckState
        '// Выставляем текущему элементу новое состояние
        value.IsChecked = (newState = CheckState.Checked)

        '// Если элемент - группа, то необходимо применить новое состояние ко всем её дочерним элементам
        If value.NodeType = DAL.PBXNodePresenter.NodeKind.Node Then
            ' Getting the children may call NodeGetChildren and so query the database. The new
            ' state is copied onto each child, and RefreshObjects redraws them.
            Dim children = lstEquipment.GetChildren(value)
            For Each chld As DAL.PBXNodePresenter In children
                chld.IsChecked = value.IsChecked
            Next

            lstEquipment.RefreshObjects(CType(children, IList))
        End If
        Return newState
    End Function

    ''' <summary>
    ''' The keys returned here must match those added to imlIcons in Load.
    ''' </summary>
    Private Shared Function MyImageGetter(ByVal value As DAL.PBXNodePresenter) As Object
        With value
            If .NodeType = DAL.PBXNodePresenter.NodeKind.Node Then
                Return "folder"
            Else
                Return "pbx"
            End If
        End With
    End Function

#End Region


#End Region
End Class
