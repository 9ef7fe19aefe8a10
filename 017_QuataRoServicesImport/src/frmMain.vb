' Main window for an import run: the user picks data files and a script from the ImportServices
' folder next to the executable, and the form hands both to modMain.ServicesProcessor, which does
' the work. The processor's IsProcessing, ScriptName, Files and PBXID are shared state that this
' form reads and writes. The constructor fills the script list and restores the saved script; Load
' then applies the processor's own script and files and starts at once if any files were given.
' SetProcessingMode and AddUpdateRecordStatus may be called from other threads, so they marshal
' their work onto the UI thread.
Imports QuataRo.Dialogs.Obneren

Friend Class frmMain

    Private Sub lstFiles_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragDrop, tsToolbar.DragDrop, lnkAddFiles.DragDrop
        ' An invalid path is reported and skipped; the other dropped files are still added.
        Dim strFiles() As String = e.Data.GetData(DataFormats.FileDrop)
        For Each s As String In strFiles
            Try
                ' Turning a missing path into an exception sends it to the same catch as other
                ' failures, so it is reported with ex.Message and the loop moves on.
                If Not IO.File.Exists(s) Then Throw New IO.FileNotFoundException(Nothing, s)
                lstFiles.AddObject(FileItemPresenter.FromObject(New IO.FileInfo(s)))
            Catch ex As Exception
                MsgBox(String.Format(My.Resources.ImportServices.ErrorMessage, ex.Message), MsgBoxStyle.Exclamation)
            End Try
        Next
        SetButtonState()
    End Sub

    Private Sub lstFiles_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles lstFiles.DragEnter, tsToolbar.DragEnter, lnkAddFiles.DragEnter
        ' The effect is set to Copy only when the data holds files and no run is active; otherwise
        ' it stays at None and the drop is refused.
        If e.Data.GetDataPresent(DataFormats.FileDrop) = True AndAlso Not modMain.ServicesProcessor.IsProcessing Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub frmMain_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Load runs after the constructor, so a script name already held by the processor replaces
        ' the one restored from settings.
        If modMain.ServicesProcessor.ScriptName.Length > 0 Then
            Try
                tsComboScript.Text = modMain.ServicesProcessor.ScriptName
            Catch ex As Exception
            End Try
        End If
        For Each file As String In modMain.ServicesProcessor.Files
            lstFiles.AddObject(FileItemPresenter.FromObject(New IO.FileInfo(file)))
        Next
        SetButtonState()
        ' If the processor already had files, the run starts at once, just as if Start had been
        ' clicked.
        If lstFiles.Items.Count > 0 Then
            cmdParse_Click(Nothing, EventArgs.Empty)
        End If
    End Sub

    Sub New()
        InitializeComponent()
        RefreshScriptsList()
        Try
            If My.Settings.ScriptName.Length > 0 Then
                tsComboScript.Text = My.Settings.ScriptName
            End If
        Catch
        End Try
        ' Putting the form in idle mode also clears the list and sets the counter Tag to "0",
        ' which pAddUpdateRecordStatus counts up from.
        SetProcessingMode(False)
    End Sub

    Public Sub RefreshScriptsList()
        ' With no scripts, Dir returns an empty string, the loop is skipped, and setting
        ' SelectedIndex to 0 on an empty list throws; that error is ignored here.
        On Error Resume Next
        Dim filename As String

        tsComboScript.Items.Clear()
        filename = Dir(AddSlash(My.Application.Info.DirectoryPath) & "ImportServices\*.vb")
        Do While Len(filename) > 0
            ' InStrRev finds the last dot, so only the extension is dropped: "a.b.vb" becomes
            ' "a.b".
            tsComboScript.Items.Add(Strings.Left(filename, InStrRev(filename, ".") - 1))
            filename = Dir()
        Loop
        tsComboScript.SelectedIndex = 0
    End Sub

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsmAdd.Click, tsbAddFiles.Click, lnkAddFiles.LinkClicked
        Dim dlg As New OpenFileDialog
        dlg.Filter = My.Resources.ImportServices.FilesMask
        dlg.Multiselect = True
        With dlg
            Try
                If .ShowDialog(Me) Then
                    For Each f As String In .FileNames
                        lstFiles.AddObject(FileItemPresenter.FromObject(New IO.FileInfo(f)))
                    Next
                    SetButtonState()
                End If
            Catch
            Finally
                ' The dialog is disposed in Finally, so it is released even if adding a file
                ' throws.
                .Dispose()
            End Try
        End With
    End Sub

    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsmRemove.Click, tsbExcludeFile.Click
        If modMain.ServicesProcessor.IsProcessing Then Return
        If MessageBox.Show(My.Resources.ImportServices.ExcludeFilesQuestion, Application.ProductName, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
            lstFiles.RemoveObjects(lstFiles.SelectedObjects)
            SetButtonState()
        End If
    End Sub

    Private Sub lstFiles_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lstFiles.KeyDown
        If e.KeyCode = Keys.Delete Then
            ' The Delete key goes through the same confirmation and processing check as the
            ' toolbar button.
            cmdRemove_Click(lstFiles, EventArgs.Empty)
        End If
    End Sub

    Private Sub cmdParse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsbStart.Click
        If lstFiles.Items.Count = 0 Then
            MsgBox(My.Resources.ImportServices.ErrorChooseDataFiles, MsgBoxStyle.Exclamation)
            Return
        End If
        ' The Start button also serves as Stop: while a run is active, a click stops it and starts
        ' nothing.
        If modMain.ServicesProcessor.IsProcessing Then
            modMain.ServicesProcessor.Stop()
            Return
        End If

        'set PBXID
        If modMain.ServicesProcessor.PBXID <= 0 Then
            Using dlg As New frmSelectActivePBX
                dlg.LastSelectedItem = My.MySettings.Default.LastSelectedPBX
                dlg.SelectCheckboxes = False
                Dim id As List(Of Integer) = dlg.GetItems(modMain.ServicesProcessor.ConnectionString, frmSelectActivePBX.EnumSQLConnectionType.ADONET)
                If id.Count = 0 Then Return
                modMain.ServicesProcessor.PBXID = id(0)
                My.MySettings.Default.LastSelectedPBX = modMain.ServicesProcessor.PBXID
            End Using
        End If

        'Start TariScop Services Import
        SetProcessingMode(True)

        With modMain.ServicesProcessor
            .ScriptName = tsComboScript.Text
            ' Files is rebuilt from the list in display order, so the processor gets exactly the
            ' files shown now.
            .Files.Clear()
            For Each item As FileItemPresenter In lstFiles.Objects
                .Files.Add(item.FilePath)
            Next
            .Start()
        End With


    End Sub

    Private Sub tsbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click
        Me.Close()
    End Sub

    Private Sub frmMain_FormClosing(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The window cannot close while a run is active.
        If modMain.ServicesProcessor.IsProcessing Then eventArgs.Cancel = True
    End Sub

    Private Sub frmMain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        ' The saved name is read back by the constructor on the next start. A failure while saving
        ' is ignored.
        My.Settings.ScriptName = tsComboScript.Text
        My.Settings.Save()
    End Sub

    Private Sub frmMain_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' Dividing with / gives a Double, which VB rounds to an Integer: a width of 400 and a link
        ' width of 101 give 149.5, which rounds to 150.
        lnkAddFiles.Location = New Point((ClientSize.Width - lnkAddFiles.Size.Width) / 2, (ClientSize.Height - lnkAddFiles.Size.Height) / 2)
    End Sub

    Private Sub tsbEditProfile_Click(sender As System.Object, e As System.EventArgs) Handles tsbEditProfile.Click
        Try
            ' The path is built the same way RefreshScriptsList finds scripts, so the selected
            ' name maps back to its .vb file.
            Process.Start("notepad", AddSlash(My.Application.Info.DirectoryPath) & "ImportServices\" & tsComboScript.Text & ".vb")
        Catch ex As Exception
            MsgBox(String.Format(My.Resources.ImportServices.ErrorMessage, ex.Message))
        End Try
    End Sub

    Friend Sub AddUpdateRecordStatus()
        ' Invoke blocks the calling thread until the label has been updated on the UI thread.
        If Me.InvokeRequired Then
            ' Invokes a delegate to the correct thread
            Dim ptuw As New SetUpdateRecordDelegate(AddressOf pAddUpdateRecordStatus)
            Me.Invoke(ptuw)
            Return
        End If
        pAddUpdateRecordStatus()
    End Sub

    Private Delegate Sub SetUpdateRecordDelegate()

    Private Sub pAddUpdateRecordStatus()
        ' Tag holds the running count. Val reads it whether it is the string "0" or a number
        ' stored earlier: a Tag of 4 shows 5 and becomes 5.
        tsLabelFilesCount.Text = String.Format(My.Resources.ImportServices.RecordsAdded, Val(tsLabelFilesCount.Tag) + 1)
        tsLabelFilesCount.Tag = Val(tsLabelFilesCount.Tag) + 1
    End Sub

    Private Sub SetButtonState()
        ' The add-files link shows only while the list is empty. During a run, the remove controls
        ' keep the state pSetProcessingMode gave them.
        lnkAddFiles.Visible = lstFiles.Items.Count = 0
        If modMain.ServicesProcessor.IsProcessing Then Return
        tsbExcludeFile.Enabled = lstFiles.SelectedObjects.Count > 0
        tsmRemove.Enabled = lstFiles.SelectedObjects.Count > 0
    End Sub

    Private Delegate Sub SetProcessingModeDelegate(ByVal p1 As Boolean)

    Friend Sub SetProcessingMode(ByVal IsProcessing As Boolean)
        If Me.InvokeRequired Then
            ' Invokes a delegate to the correct thread
            Dim sus As New SetProcessingModeDelegate(AddressOf pSetProcessingMode)
            Me.Invoke(sus, New Object() {IsProcessing})
            Return
        End If
        pSetProcessingMode(IsProcessing)
    End Sub

    Private Sub pSetProcessingMode(ByVal IsProcessing As Boolean)
        tsbAddFiles.Enabled = Not IsProcessing
        tsbExcludeFile.Enabled = Not IsProcessing
        tsComboScript.Enabled = Not IsProcessing
        tsbStart.Text = If(IsProcessing, My.Resources.ImportServices.StopProcessing, My.Resources.ImportServices.StartProcessing)
        Cursor.Current = If(IsProcessing, Cursors.AppStarting, Cursors.Default)
        tsProgress.Visible = IsProcessing


        tsmAdd.Enabled = Not IsProcessing
        tsmRemove.Enabled = Not IsProcessing

        ' Returning to idle empties the file list and resets the record counter, so the next run
        ' starts from a clean state.
        If Not IsProcessing Then
            tsLabelStatus.Text = My.Resources.ImportServices.Ready
            lstFiles.ClearObjects()
            SetButtonState()
            lnkAddFiles.Visible = True
            tsLabelFilesCount.Tag = "0"
        End If
    End Sub

End Class
