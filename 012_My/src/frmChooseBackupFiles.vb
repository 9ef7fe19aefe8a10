Imports System.Data.SqlClient

''' <summary>
''' Dialog that collects an ordered list of backup files, a target database name and an optional
''' folder for the restored files, then hands them to the nested RestoreWorker. The worker restores
''' the files one after another and closes the form with OK after the last one.
''' </summary>
Public Class frmChooseBackupFiles
    Private tsConnectionSettings As SqlConnectionStringBuilder
    Private tsDefaultDatabaseName As String
    Private tsDataPartitionName As String
    Private tsLogPartitionName As String
    ''' <summary>
    ''' When True, SetProcessingMode keeps txtDatabaseName disabled even while idle, so the name
    ''' cannot be edited.
    ''' </summary>
    Private psForceDatabaseName As Boolean

    Public Sub New()
        ' Defaults to False, so the database name stays editable unless the caller sets
        ' ForceDatabaseName.
        Me.ForceDatabaseName = False
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Read only in cmdOK_Click, where its ConnectionString opens the connection the whole restore
    ''' runs on, so it must be set before OK is clicked.
    ''' </summary>
    Public Property ConnectionSettings() As SqlConnectionStringBuilder
        Get
            Return tsConnectionSettings
        End Get
        Set(ByVal value As SqlConnectionStringBuilder)
            tsConnectionSettings = value
        End Set
    End Property
    ''' <summary>
    ''' Copied into txtDatabaseName once, at Load; later changes do not reach the text box.
    ''' </summary>
    Public Property DefaultDatabaseName() As String
        Get
            Return Me.tsDefaultDatabaseName
        End Get
        Set(ByVal value As String)
            Me.tsDefaultDatabaseName = value
        End Set
    End Property
    ''' <summary>
    ''' Handed to the worker, which uses it only when a target folder is set, paired there with the
    ''' data file path built from that folder.
    ''' </summary>
    Public Property DataPartitionName() As String
        Get
            Return Me.tsDataPartitionName
        End Get
        Set(ByVal value As String)
            Me.tsDataPartitionName = value
        End Set
    End Property
    Public Property LogPartitionName() As String
        Get
            Return Me.tsLogPartitionName
        End Get
        Set(ByVal value As String)
            Me.tsLogPartitionName = value
        End Set
    End Property
    Public Property ForceDatabaseName() As Boolean
        Get
            Return Me.psForceDatabaseName
        End Get
        Set(ByVal value As Boolean)
            Me.psForceDatabaseName = value
        End Set
    End Property

    ''' <summary>
    ''' Recomputes button states from the list. The selection commands need at least one selected
    ''' item, and OK needs at least one file, which is what gives RestoreNextFile a file at index 0.
    ''' It also refreshes the target folder, since location choice 1 takes the folder of the first
    ''' listed file.
    ''' </summary>
    Private Sub ControlButtons()
        Dim bEnable As Boolean = lstBackupFiles.SelectedItems.Count > 0
        cmdRemove.Enabled = bEnable
        RemoveToolStripMenuItem.Enabled = bEnable
        cmdMoveUp.Enabled = bEnable
        cmdMoveDown.Enabled = bEnable
        cmdOK.Enabled = lstBackupFiles.Items.Count > 0

        ' A folder the user chose (index 2) stays; only the other choices follow the list.
        If cmbDatabaseLocation.SelectedIndex <> 2 Then cmdChooseDirectory_Click(cmbDatabaseLocation, New EventArgs())
    End Sub
    ''' <summary>
    ''' Switches the form between editing and restoring. While processing, the progress panel shows
    ''' and every input is disabled, so the list cannot change while the worker runs. On leaving, it
    ''' restores the cursor and reruns ControlButtons so the buttons match the list again.
    ''' </summary>
    Public Sub SetProcessingMode(ByVal IsProcessing As Boolean)
        picProgress.Visible = IsProcessing
        pnlStatus.Visible = IsProcessing
        pnlProcessControl.Enabled = Not IsProcessing
        pnlListControl.Enabled = Not IsProcessing
        lstBackupFiles.Enabled = Not IsProcessing
        txtDatabaseName.Enabled = Not Me.ForceDatabaseName AndAlso Not IsProcessing
        If IsProcessing Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
            ControlButtons()
        End If
    End Sub
    ''' <summary>
    ''' Info messages arrive on whatever thread runs the command, so the label update is marshalled
    ''' to the UI thread. Only the last line is shown: a message "a" &amp; vbNewLine &amp; "b" shows
    ''' "b".
    ''' </summary>
    Private Sub cnnTemp_InfoMessage(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        Dim sTemp = Split(e.Message, vbNewLine)
        Invoke(New MethodInvoker(Sub() lblProgress2.Text = sTemp(sTemp.GetUpperBound(0))))
    End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' An empty name marks the box with an error and stops. The mark is cleared by
        ' txtDatabaseName_TextChanged or by a later valid click.
        If txtDatabaseName.TextLength = 0 Then
            ErrorProvider1.SetError(txtDatabaseName, ResourceStrings.GetLocalizedText3())
            Exit Sub
        End If
        ErrorProvider1.Clear()
        ' If the connection cannot be opened, the message is shown and nothing else changes, so
        ' the user can try again.
        Dim cnnTemp As New Data.SqlClient.SqlConnection(ConnectionSettings.ConnectionString)
        Try
            cnnTemp.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        ' Attached before the first command, so progress messages from every restore reach
        ' lblProgress2.
        AddHandler cnnTemp.InfoMessage, AddressOf cnnTemp_InfoMessage
        ' The worker reuses one SqlCommand on this connection for every file. Files are copied in
        ' list order, which is the order they are restored in.
        With New RestoreWorker(New SqlCommand(String.Empty, cnnTemp), Me)

            .SetDataPartition(Me.DataPartitionName)
            .SetLogPartition(Me.LogPartitionName)
            For Each item In Me.lstBackupFiles.Items
                ._backupFiles.Add(item.ToString)
            Next

            ._databaseName = Me.txtDatabaseName.Text
            .SetBackupFolder(Me.txtDbLocation.Text)

            ' Inputs are locked before the first restore starts. After this the form regains
            ' control only through SetProcessingMode(False) on failure or cancel, or closes on
            ' success.
            SetProcessingMode(True)
            ' Returns once the first asynchronous command has started; the remaining files are
            ' chained from OnRestoreCompleted.
            .RestoreNextFile()
        End With
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    'maintain the selected items list
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' Files already in the list are skipped, so each path appears once.
        Using dlgOpen As New OpenFileDialog() With {.Filter = ResourceStrings.GetLocalizedText1(), .Multiselect = True}
            If dlgOpen.ShowDialog Then
                For Each sFn As String In dlgOpen.FileNames
                    If Not lstBackupFiles.Items.Contains(sFn) Then
                        lstBackupFiles.Items.Add(sFn)
                    End If
                Next
            End If
        End Using
        ControlButtons()
    End Sub
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        ' Removes the first selected item until none is left selected, so every selected item
        ' goes, however many there are.
        While lstBackupFiles.SelectedItems.Count > 0
            lstBackupFiles.Items.Remove(lstBackupFiles.SelectedItems(0))
        End While
        ControlButtons()
    End Sub
    Private Sub cmdMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveUp.Click
        ' Uses the first selected index; at index 0 nothing moves. Example: the item at 2 is
        ' removed and reinserted at 1, and the selection follows it.
        Dim iIndex As Integer = lstBackupFiles.SelectedIndex
        If iIndex > 0 Then
            Dim tsTemp = lstBackupFiles.SelectedItem
            lstBackupFiles.Items.RemoveAt(iIndex)
            lstBackupFiles.Items.Insert(iIndex - 1, tsTemp)
            lstBackupFiles.SelectedIndex = iIndex - 1
        End If
        ControlButtons()
    End Sub
    Private Sub cmdMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMoveDown.Click
        ' The last item cannot move further down. Order matters because the worker restores files
        ' in list order and treats the last file differently.
        Dim iIndex As Integer = lstBackupFiles.SelectedIndex
        If iIndex < lstBackupFiles.Items.Count - 1 Then
            Dim tsTemp = lstBackupFiles.SelectedItem
            lstBackupFiles.Items.RemoveAt(iIndex)
            lstBackupFiles.Items.Insert(iIndex + 1, tsTemp)
            lstBackupFiles.SelectedIndex = iIndex + 1
        End If
        ControlButtons()
    End Sub
    ''' <summary>
    ''' Setting SelectedIndex to 0 raises SelectedIndexChanged, which empties txtDbLocation before
    ''' ControlButtons runs.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        txtDatabaseName.Text = Me.DefaultDatabaseName
        txtDatabaseName.SelectAll()
        cmbDatabaseLocation.SelectedIndex = 0
        ControlButtons()
    End Sub
    Private Sub lstBackupFiles_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBackupFiles.MouseDown

    End Sub
    Private Sub lstBackupFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstBackupFiles.DragDrop
        ' Dropped paths are added with the same duplicate check as cmdAdd_Click.
        Dim fsEntries() As String = CType(e.Data.GetData(DataFormats.FileDrop), String())
        For Each sFn As String In fsEntries
            If Not lstBackupFiles.Items.Contains(sFn) Then
                lstBackupFiles.Items.Add(sFn)
            End If
        Next
        ControlButtons()
    End Sub
    Private Sub lstBackupFiles_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lstBackupFiles.DragEnter
        ' Only file drops get the Copy effect; for other data the effect keeps its default.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub
    Private Sub lstBackupFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstBackupFiles.SelectedIndexChanged
        ControlButtons()
    End Sub
    Private Sub txtDatabaseName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDatabaseName.TextChanged
        ErrorProvider1.Clear()
    End Sub
    ''' <summary>
    ''' Runs when the location choice changes and whenever ControlButtons calls it. Choice 2 opens a
    ''' folder browser that starts at the current text, choice 1 takes the folder of the first
    ''' listed file, and any other choice empties the text. An empty folder makes the worker leave
    ''' out the folder part of the restore command.
    ''' </summary>
    Private Sub cmdChooseDirectory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDatabaseLocation.SelectedIndexChanged
        Try
            If cmbDatabaseLocation.SelectedIndex = 2 Then
                Dim fsAddin As New FolderBrowserDialog()
                fsAddin.SelectedPath = txtDbLocation.Text
                fsAddin.RootFolder = Environment.SpecialFolder.MyComputer
                fsAddin.ShowNewFolderButton = True

                Dim fsTemp As FolderBrowserDialog = fsAddin
                ' Cancelling the browser keeps the previous folder text.
                If fsTemp.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    txtDbLocation.Text = fsTemp.SelectedPath
                End If
            Else
                If cmbDatabaseLocation.SelectedIndex = 1 Then
                    If Me.lstBackupFiles.Items.Count > 0 Then
                        txtDbLocation.Text = IO.Path.GetDirectoryName(Me.lstBackupFiles.Items(0).ToString)
                    Else
                        txtDbLocation.Text = String.Empty
                    End If

                Else
                    txtDbLocation.Text = String.Empty
                End If
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs the restore chain. Each RestoreNextFile call starts one asynchronous command for the
    ''' file at _currentIndex. OnRestoreCompleted then either advances and starts the next file, or
    ''' stops and returns control to the form, so only one command runs at a time.
    ''' </summary>
    Public NotInheritable Class RestoreWorker
        Private _dataPartition As String
        Private _logPartition As String
        Public _backupFiles As New List(Of String)
        ''' <summary>
        ''' Position in _backupFiles. It advances only after a file succeeds, so a retry repeats the
        ''' same file.
        ''' </summary>
        Public _currentIndex As Integer = 0
        Private _backupFolder As String
        ''' <summary>
        ''' One-shot flag. It is set when the user agrees to replace the database and cleared in
        ''' RestoreNextFile once the drop commands have run.
        ''' </summary>
        Private _dropExisting As Boolean
        Public _databaseName As String
        Private _command As SqlCommand
        Public _ownerForm As frmChooseBackupFiles

        ''' <summary>
        ''' Starts with no folder, no drop and an empty name; the form fills in files, name, folder
        ''' and partitions before the first RestoreNextFile.
        ''' </summary>
        Public Sub New(ByVal command As SqlCommand, ByVal frm As frmChooseBackupFiles)
            Me.SetBackupFolder(String.Empty)
            Me.SetDropExisting(False)
            _databaseName = String.Empty
            _command = command
            _ownerForm = frm
        End Sub

        Public Function GetDataPartition() As String
            Return Me._dataPartition
        End Function
        Public Sub SetDataPartition(ByVal value As String)
            Me._dataPartition = value
        End Sub
        Public Function GetLogPartition() As String
            Return Me._logPartition
        End Function
        Public Sub SetLogPartition(ByVal value As String)
            Me._logPartition = value
        End Sub
        Public Function GetBackupFolder() As String
            Return Me._backupFolder
        End Function
        Public Sub SetBackupFolder(ByVal value As String)
            Me._backupFolder = value
        End Sub
        Public Function ShouldDropExisting() As Boolean
            Return Me._dropExisting
        End Function
        Public Sub SetDropExisting(ByVal value As Boolean)
            Me._dropExisting = value
        End Sub

        Public Sub RestoreNextFile()
            Dim sFileName As String = _backupFiles(_currentIndex)
            ' The first call comes from the UI thread and later calls from the completion
            ' callback, so the labels are invoked on the form only when needed.
            If _ownerForm.InvokeRequired Then
                _ownerForm.Invoke(New UiCallback(Sub()
                                                     _ownerForm.lblProgress.Text = String.Format(ResourceStrings.GetLocalizedText6(), IO.Path.GetFileName(sFileName))
                                                     _ownerForm.lblProgress2.Text = String.Empty
                                                 End Sub))
            Else
                _ownerForm.lblProgress.Text = String.Format(ResourceStrings.GetLocalizedText6(), IO.Path.GetFileName(sFileName))
                _ownerForm.lblProgress2.Text = String.Empty
            End If
            ' Errors from both drop commands are swallowed, so the restore below runs even if a
            ' drop fails.
            If ShouldDropExisting() Then
                _command.CommandText = String.Format(StringResolver.DecodeString(348961787), _databaseName)
                Try
                    _command.ExecuteNonQuery()
                Catch ex As Exception
                End Try
                _command.CommandText = String.Format(StringResolver.DecodeString(348961669), _databaseName)
                Try
                    _command.ExecuteNonQuery()
                Catch ex As Exception
                End Try
                ' The drop is for this file alone; the later files of the chain restore onto it.
                SetDropExisting(False)
            End If
            ' Zero removes the command timeout, since one restore can take a long time.
            _command.CommandTimeout = 0
            ' Fills in the file, the database name, an extra fragment for every file except the
            ' last, and a folder part only when a folder is set. Example: with three files,
            ' indexes 0 and 1 get the extra fragment and index 2 does not.
            _command.CommandText = String.Format(StringResolver.DecodeString(348961350), _
                sFileName, _
                _databaseName, _
                If(_currentIndex < _backupFiles.Count - 1, StringResolver.DecodeString(348961340), String.Empty), _
                If(GetBackupFolder().Length > 0, _
                   String.Format(StringResolver.DecodeString(348961326), _
                                 GetDataPartition(), _
                                 IO.Path.Combine(GetBackupFolder(), _databaseName & StringResolver.DecodeString(348961508)), _
                                 GetLogPartition(), _
                                 IO.Path.Combine(GetBackupFolder(), _databaseName & StringResolver.DecodeString(348961425))), _
                   String.Empty))
            ' Returns at once; OnRestoreCompleted runs on a callback thread when the server
            ' finishes.
            _command.BeginExecuteReader(New AsyncCallback(AddressOf OnRestoreCompleted), Me)
        End Sub

        Private Sub OnRestoreCompleted(ByVal result As IAsyncResult)
            Dim cmdTemp As SqlCommand
            Try
                ' EndExecuteReader rethrows any server error from the restore. The reader is
                ' disposed without being read, since no rows are needed.
                Using reader As SqlDataReader = _command.EndExecuteReader(result)
                End Using
            Catch ex As Exception
                ' Error handling shows dialogs, so it runs on the UI thread.
                _ownerForm.Invoke(New UiCallback(Sub()
                                                     ' This error number is the only case offered a
                                                     ' retry. On OK the same file is restored again after
                                                     ' the drop, because _currentIndex has not moved. On
                                                     ' Cancel the form is unlocked.
                                                     If TypeOf ex Is SqlException AndAlso CType(ex, SqlException).Number = 3101 Then
                                                         If MessageBox.Show(ResourceStrings.GetLocalizedText2(), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.OK Then
                                                             Me.SetDropExisting(True)
                                                             Me.RestoreNextFile()
                                                         Else
                                                             Me._ownerForm.SetProcessingMode(False)
                                                         End If
                                                     Else
                                                         ' Any other error names the failing file and
                                                         ' message, then ends the chain and unlocks the form.
                                                         MsgBox(String.Format(ResourceStrings.GetLocalizedText7(), Me._backupFiles(Me._currentIndex), vbNewLine, ex.Message), MsgBoxStyle.Exclamation)
                                                         Me._ownerForm.SetProcessingMode(False)
                                                     End If
                                                 End Sub))
                ' Returning here keeps the index from advancing after a failure.
                Return
            End Try
            _currentIndex += 1
            ' After the last file, one more command runs on the same connection with its errors
            ' ignored.
            If _currentIndex >= _backupFiles.Count Then
                Try
                    cmdTemp = New SqlCommand(String.Format(StringResolver.DecodeString(348961438), _databaseName), _command.Connection)
                    cmdTemp.ExecuteNonQuery()
                Catch ex As Exception
                End Try
                ' The closing steps show a message and close the form, so they run on the UI
                ' thread.
                _ownerForm.Invoke(New UiCallback(Sub()
                                                     Dim sProcName As String = StringResolver.DecodeString(348961422)
                                                     Dim cmdLog As New SqlCommand(sProcName, _command.Connection) With {.CommandType = CommandType.StoredProcedure}
                                                     ' DeriveParameters reads the procedure's parameters
                                                     ' from the server, so the names set below must match
                                                     ' them.
                                                     SqlCommandBuilder.DeriveParameters(cmdLog)
                                                     With cmdLog
                                                         .Parameters(StringResolver.DecodeString(348961444)).Value = Now.ToString()
                                                         .Parameters(StringResolver.DecodeString(348961109)).Value = 3
                                                         ' Records how many files were restored and which
                                                         ' file started the chain.
                                                         .Parameters(StringResolver.DecodeString(348961089)).Value = String.Format(ResourceStrings.GetLocalizedText5(), _backupFiles.Count)
                                                         .Parameters(StringResolver.DecodeString(348961138)).Value = _backupFiles(0)
                                                         .Parameters(StringResolver.DecodeString(348961122)).Value = 0
                                                         .ExecuteScalar()
                                                     End With
                                                     MsgBox(ResourceStrings.GetLocalizedText4(), MsgBoxStyle.Information)
                                                     ' DialogResult OK tells the caller the whole chain
                                                     ' finished.
                                                     _ownerForm.DialogResult = Windows.Forms.DialogResult.OK
                                                     _ownerForm.Close()
                                                 End Sub))
            Else
                ' Starts the next file from the callback thread; the chain continues until the
                ' last file or a failure.
                RestoreNextFile()
            End If
        End Sub
    End Class

End Class
