' Moves the data and log files of a chosen SQL Server database to a new folder, from a dialog that
' lists the server's databases and the files of the selected one. The form validates the name and
' folder, hooks server info messages to a progress label, and hands a command on the shared
' Connection to the nested MoveDatabaseWorker. The worker's Move reads the file paths, takes the
' database offline, moves each file, points the database at the new paths, and reports through the
' form's labels via Invoke. On failure the error is shown and SetProcessingMode(False) unlocks the
' form again.
Imports System.Data.SqlClient

Public Class frmMoveDatabase

    Public Connection As SqlConnection

    Public Property ConnectionSettings() As SqlConnectionStringBuilder

    Public Property DefaultDatabaseName() As String

    Public Property DataPartitionName() As String

    Public Property LogPartitionName() As String

    Public Property ForceDatabaseName() As Boolean = False

    Private Sub GetDefaultLogFilename()

    End Sub

    ''' <summary>
    ''' Locks the inputs and shows the progress picture and status panel while a move runs, and
    ''' clears both labels on each switch. The database combo stays disabled whenever
    ''' ForceDatabaseName is set, even when not processing.
    ''' </summary>
    Public Sub SetProcessingMode(ByVal IsProcessing As Boolean)

        lblProgress.Text = String.Empty
        lblProgress2.Text = String.Empty

        picProgress.Visible = IsProcessing
        pnlStatus.Visible = IsProcessing

        pnlProcessControl.Enabled = Not IsProcessing
        txtNewPath.Enabled = Not IsProcessing
        cmdBrowse.Enabled = Not IsProcessing
        cmbDatabaseName.Enabled = Not ForceDatabaseName AndAlso Not IsProcessing

        If IsProcessing Then
            Cursor.Current = Cursors.WaitCursor
        Else
            Cursor.Current = Cursors.Default
            GetDefaultLogFilename()
        End If
    End Sub

    ''' <summary>
    ''' Shows only the text after the last line break of a server info message. Invoke marshals the
    ''' label update to the form's thread.
    ''' </summary>
    Private Sub InfoMessageHandler(ByVal sender As Object, ByVal e As SqlInfoMessageEventArgs)

        Dim strInfoArgs() As String = Split(e.Message, Environment.NewLine)
        Invoke(Sub() lblProgress2.Text = strInfoArgs(strInfoArgs.GetUpperBound(0)))

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        ' Each check clears the ErrorProvider before the next one runs, so only one error icon
        ' shows at a time. A negative padding draws the icon over the control's right edge.
        If cmbDatabaseName.Text.Length = 0 Then
            Me.ErrorProvider1.SetIconPadding(cmbDatabaseName, -20)
            Me.ErrorProvider1.SetError(cmbDatabaseName, MessageResources.GetLocalizedText04())
            Exit Sub
        Else
            ErrorProvider1.Clear()
        End If

        If txtNewPath.Text.Length = 0 OrElse Not System.IO.Directory.Exists(txtNewPath.Text) Then
            Me.ErrorProvider1.SetIconPadding(txtNewPath, -20)
            Me.ErrorProvider1.SetError(txtNewPath, MessageResources.GetLocalizedText05())
            Exit Sub
        Else
            ErrorProvider1.Clear()
        End If

        ' SetProcessingMode(True) runs before BeginPerform so the inputs are locked before the
        ' worker's first progress update.
        AddHandler Connection.InfoMessage, AddressOf InfoMessageHandler

        With New MoveDatabaseWorker(New SqlCommand(String.Empty, Connection), Me)
            .SetDatabaseName(cmbDatabaseName.Text)
            ._destinationPath = txtNewPath.Text
            SetProcessingMode(True)
            .BeginPerform()
        End With

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fills the combo from the "DATABASES" schema collection's database_name column. Any
    ''' exception, such as SelectedIndex 0 on an empty list, is swallowed, so the form still opens.
    ''' </summary>
    Private Sub frmMoveDatabase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim schema As DataTable = Me.Connection.GetSchema("DATABASES")
            Dim databaseNames As New List(Of String)
            With databaseNames
                For Each databaseRow As DataRow In schema.Rows
                    .Add(databaseRow("database_name"))
                Next
            End With
            cmbDatabaseName.DataSource = databaseNames

            If cmbDatabaseName.Items.Contains(DefaultDatabaseName) Then
                cmbDatabaseName.Text = DefaultDatabaseName
            Else
                cmbDatabaseName.SelectedIndex = 0
            End If
        Catch ex As Exception

        End Try
        GetDefaultLogFilename()
    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim newFolderBrowser As New FolderBrowserDialog
        With newFolderBrowser
            .RootFolder = Environment.SpecialFolder.MyComputer
            .SelectedPath = txtNewPath.Text
            If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                txtNewPath.Text = .SelectedPath
            End If
        End With
    End Sub

    Private Sub cmbDatabaseName_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDatabaseName.SelectedIndexChanged
        lstFilenamesUsed.Items.Clear()
        ' The resource text is formatted with the database name as {0}. The first result set is
        ' skipped, and name and physical_name are read from the second, as Move also does.
        Dim commandText As String = My.Resources.dbGetFileNames
        Dim sqlCommand As New SqlCommand(String.Format(commandText, cmbDatabaseName.Text), Connection)
        Using sqlReader As SqlDataReader = sqlCommand.ExecuteReader
            sqlReader.NextResult()
            While sqlReader.Read()
                Dim newListViewItem As ListViewItem
                newListViewItem = Me.lstFilenamesUsed.Items.Add(sqlReader.Item("name"))
                newListViewItem.SubItems.Add(sqlReader.Item("physical_name"))
            End While
        End Using
    End Sub

    Private Sub cmd_CheckTextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtNewPath.TextChanged
        ' Enables OK only for a non-empty path. Whether the folder exists is checked when OK is
        ' clicked.
        cmdOK.Enabled = CType(sender, TextBox).Text.Length > 0
    End Sub

    Partial Public Class MoveDatabaseWorker

        ''' <summary>
        ''' Holds the database name that GetDatabaseName passes into every formatted statement.
        ''' </summary>
        Private _newFileName As String

        Public _destinationPath As String

        Private _sqlCommand As SqlCommand

        Public _owner As frmMoveDatabase

        Private _typeRunner As Threading.Thread

        Public Sub New(ByVal sqlCommand As SqlCommand, ByVal parentForm As frmMoveDatabase)
            _sqlCommand = sqlCommand
            _owner = parentForm
        End Sub

        Public Function GetDatabaseName() As String
            Return _newFileName
        End Function

        Public Sub SetDatabaseName(ByVal value As String)
            _newFileName = value
        End Sub

        ''' <summary>
        ''' Clears the second label so a stale server info line does not stay under the new step
        ''' text. It works from either thread.
        ''' </summary>
        Private Sub SetProgressInfo(ByVal progressInfo As String)

            If _owner.InvokeRequired Then
                _owner.Invoke(Sub()
                                  _owner.lblProgress.Text = progressInfo
                                  _owner.lblProgress2.Text = String.Empty
                              End Sub)
            Else
                _owner.lblProgress.Text = progressInfo
                _owner.lblProgress2.Text = String.Empty
            End If

        End Sub

        ''' <summary>
        ''' Errors from the first statement are ignored, while errors from the second propagate to
        ''' Move. The command passed in is a clone, so Move's own command keeps its offline text.
        ''' </summary>
        Private Sub ChangeDatabaseLogFile(ByVal sqlCommand As SqlCommand)
            Dim sqlLogCommandText As String = My.Resources.dbAlterLogFilePath
            sqlCommand.CommandText = String.Format(sqlLogCommandText, GetDatabaseName())
            Try
                sqlCommand.ExecuteNonQuery()
            Catch
                'Probably doesn't exist.
            End Try
            sqlCommand.CommandText = String.Format(My.Resources.dbAlterFileOnline, GetDatabaseName())
            Try
                sqlCommand.ExecuteNonQuery()
            Catch ex As Exception
                Throw ex
            End Try
            sqlCommand = Nothing
        End Sub

        ''' <summary>
        ''' The steps must run in this order: read file paths, go offline, move files, then record
        ''' the new paths. Any exception reaches the outer catch, which shows its message and
        ''' re-enables the form.
        ''' </summary>
        Private Sub Move()

            SetProgressInfo(MessageResources.GetLocalizedText08())
            Try
                '-Get a list of files on the database
                With _sqlCommand
                    Dim commandText As String = My.Resources.dbGetFileNames
                    .CommandText = String.Format(commandText, GetDatabaseName())

                    Dim listOfFiles As New List(Of String)
                    ' The paths are read before the offline statement, while the database is still
                    ' online.
                    Using sqlReader As SqlDataReader = .ExecuteReader
                        sqlReader.NextResult()
                        While sqlReader.Read()
                            listOfFiles.Add(CStr(sqlReader.Item("physical_name")))
                        End While
                    End Using

                    SetProgressInfo(MessageResources.GetLocalizedText07())
                    '-Take the database offline, doesn't matter if we log off, this will go as expected.
                    .CommandText = String.Format(My.Resources.dbAlterDatabaseOffline, GetDatabaseName())
                    Try
                        .ExecuteNonQuery()
                    Catch ex As SqlException
                        ' Only this error number leads to the prompt and the log file change. Any
                        ' other error stops the move, so the files of a database still online are
                        ' left where they are.
                        If ex.Number = 3703 Then
                            Dim result As DialogResult
                            ' Invoke blocks until the user answers, so result is set before the
                            ' next line reads it.
                            _owner.Invoke(Sub() result = MessageBox.Show(MessageResources.GetLocalizedText03(), Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning))
                            If result = Windows.Forms.DialogResult.OK Then
                                ' The clone carries the log-file statements, and the
                                ' ExecuteNonQuery below reruns the unchanged offline statement on
                                ' _sqlCommand.
                                ChangeDatabaseLogFile(.Clone)
                                'Proceeding now.... So "if we are here then everything should have worked!"
                                Try
                                    .ExecuteNonQuery()
                                Catch
                                    'This should not happen.
                                    Throw New Exception(MessageResources.GetLocalizedText02())
                                End Try
                            Else
                                ' An empty message makes the outer catch skip the message box and
                                ' only call SetProcessingMode(False), so Cancel ends quietly.
                                Throw New Exception(String.Empty)
                            End If
                        Else
                            Throw
                        End If
                    End Try

                    '-Move the files.
                    Dim listOfNewFiles As New List(Of String)
                    For Each opFile As String In listOfFiles
                        SetProgressInfo(String.Format(MessageResources.GetLocalizedText10(), System.IO.Path.GetFileName(opFile)))
                        ' Only the folder changes. For example, C:\Old\db.mdf with destination
                        ' D:\New becomes D:\New\db.mdf.
                        Dim newFileFullPath As String = System.IO.Path.Combine(_destinationPath, System.IO.Path.GetFileName(opFile))
                        Try
                            System.IO.File.Move(opFile, newFileFullPath)
                        Catch ex As Exception
                            ' The target path is appended to the message. Files moved before the
                            ' failure stay at the destination, and the database is left offline.
                            Throw New Exception(ex.Message & vbNewLine & newFileFullPath)
                        End Try
                        ' Each path is wrapped in doubled single quotes before joining. Two files
                        ' give ''D:\New\db.mdf'', ''D:\New\db_log.ldf''.
                        listOfNewFiles.Add(String.Format("''{0}''", newFileFullPath))
                    Next

                    SetProgressInfo(String.Format(MessageResources.GetLocalizedText01(), GetDatabaseName()))
                    ' {0} is the database name and {1} is the joined new paths, in the order the
                    ' files were read.
                    .CommandText = String.Format(My.Resources.dbAlterFilesLocation, _
                                                 GetDatabaseName(), String.Join(", ", listOfNewFiles.ToArray))
                    .ExecuteNonQuery()

                    ' The success message and the close with DialogResult OK run only when Move is
                    ' off the form's thread.
                    If _owner.InvokeRequired Then
                        _owner.Invoke(Sub()
                                          Dim result As DialogResult = MessageBox.Show(MessageResources.GetLocalizedText06(), _
                                                                              Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                          _owner.DialogResult = Windows.Forms.DialogResult.OK
                                          _owner.Close()
                                      End Sub)
                    End If
                End With

            Catch ex As Exception
                _owner.Invoke(Sub()
                                  Dim result As DialogResult
                                  If ex.Message.Length > 0 Then
                                      result = MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                  End If
                                  _owner.SetProcessingMode(False)
                              End Sub)
            End Try

        End Sub

    End Class

End Class
