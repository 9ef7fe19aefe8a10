' A COM-registered user control shows a server backup log and starts database backups for a host
' settings window. The host calls Init first, which stores the settings object and the converted
' connection string that every database call reuses. It then calls Show to add toolbar buttons and
' fill the list, and sends toolbar keys through ToolbarPressed. A backup runs on a worker thread
' held in pBackupThread: the click handler picks the file, BackupDatabase runs the command and
' logs it, and Invoke carries progress text and the final refresh back to the UI thread. While
' pBackupThread is set, further backup requests are ignored and CanHide reports False.
Option Explicit On
Option Strict On
Option Infer Off

Imports QuataRo.Dialogs.SQLConnect
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text
Imports System.Threading
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports tsAdmApplets.SettingsHelper
Imports System.Text.RegularExpressions
Imports tsSettingsModule

''' <summary>
'''  Componente utilizzata per effettuare il backup del database server.
''' </summary>
<ComClass(DatabaseBackup.ClassId, DatabaseBackup.InterfaceId, DatabaseBackup.EventsId)> _
Partial Public Class DatabaseBackup
    Inherits UserControl

    ''' <summary>
    ''' These three constants feed the ComClass attribute as the COM identities of the class, its
    ''' interface and its events, so hosts registered against them depend on them staying fixed.
    ''' </summary>
    Public Const ClassId As String = "f8a0f7d6-c360-41cf-84ce-9485f984a4de"
    Public Const InterfaceId As String = "de948431-e0d2-4689-bf97-2f2a2e64ecaa"
    Public Const EventsId As String = "138f6bf3-4b59-4608-b6d5-a459db161f62"

    ''' <summary>
    ''' Shadows the base Click so COM hosts get a parameterless event, raised from the base Click
    ''' and DoubleClick handlers below.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    ''' <summary>
    ''' Host settings object set by Init; used for options, toolbar buttons, the settings tree and
    ''' node selection.
    ''' </summary>
    Private pSetupSettings As SetupSettings
    Private pConnString As String
    ''' <summary>
    ''' Not Nothing only while a backup runs; BackupDatabase clears it in its Finally block, which
    ''' re-enables new backups and CanHide.
    ''' </summary>
    Private pBackupThread As Thread
    ''' <summary>
    ''' The list item being edited through txtCellEdit, set by lstBackups_BeforeLabelEdit and read
    ''' by the text box handlers.
    ''' </summary>
    Private pSelItem As ListViewItem

    <ComRegisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    Private Sub DatabaseBackup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub DatabaseBackup_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Visible and Enabled are redeclared here so they are members of this class itself, and they
    ''' pass straight through to the base control.
    ''' </summary>
    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' COM hosts exchange colours as OLE integers, so both colour properties convert through
    ''' AxFocusHost on each get and set.
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Background images are refused: the getter always returns Nothing, and the setter clears the
    ''' base image and shows a notice if a non-Nothing image was given.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not (value Is Nothing) Then MsgBox(My.Resources.err_Info_ImageNotSupported, MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub DatabaseBackup_Enter(sender As Object, e As System.EventArgs) Handles MyBase.Enter
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        'System al gestisce il tabstop e il parent gestisce la selezione, per diventare visibile ed avere il focus
        'serve:
        ' 1 - che la parent la renda visibile
        ' 2 - che sia decorata col tabstop nella form
        'per risolvere il problema situazioni di concatenamento del problema, si valuteranno eventi di focus change
        'nel controllo e nei figli con la ricerca in chiamata ricorsiva
        If m.Msg = &H7 Then
            Me.OnEnter(New EventArgs())
        ElseIf (m.Msg = &H210) AndAlso (m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204) Then
            If Not Me.ContainsFocus Then Me.OnEnter(New EventArgs())
        ElseIf (m.Msg = &H2) AndAlso (Not Me.IsDisposed) AndAlso (Not Me.Disposing) Then
            Me.Dispose()
        End If

        MyBase.WndProc(m)
    End Sub

    Private Sub DatabaseBackup_ControlAdded(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleLeave)
    End Sub

    ''' <summary>
    ''' Hooked to every child as it is added, so Leave, Validating and Validated fire for the whole
    ''' control only once focus has left all of its children. If Validating is cancelled, focus
    ''' returns to the active child.
    ''' </summary>
    Friend Sub HandleLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus Then Exit Sub
        Me.OnLeave(e)

        If Me.CausesValidation Then
            Dim cancelEvt As New System.ComponentModel.CancelEventArgs
            Me.OnValidating(cancelEvt)

            If cancelEvt.Cancel AndAlso Not (Me.ActiveControl Is Nothing) Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Must run before Show or any database action, since pConnString and pSetupSettings are only
    ''' set here. The stored option is converted from ADO form to a SqlClient connection string.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        pSetupSettings = CType(pSettings, SetupSettings)
        pConnString = ConnectionStringConverter.AdoToNet(pSetupSettings.GetOption("CONNECTION_STRING").ToString())

        'Settings Tree
        pSetupSettings.AddTreeSubitem(SettingsHelper.APPLET_KEY, ResourceStrings.GetText025(), "MAINTENANCE")
    End Sub

    ''' <summary>
    ''' Always returns False for every key.
    ''' </summary>
    Public Function ItemClick(ByVal Key As String) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' No branch returns a value, so the result is False for every key, including APPLET_KEY.
    ''' </summary>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        Select Case Key
            Case SettingsHelper.APPLET_KEY
        End Select
    End Function

    ''' <summary>
    ''' Keys are upper-cased first, so matching ignores case. LABORATORY_BACKUP runs the PreClinic
    ''' backup, and FULL_BACKUP and DIFF_BACKUP reuse the click handler with the matching menu item
    ''' as sender. An unknown key returns False and a handled key returns True.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case UCase(Key)
            Case "REFRESH"
                Me.RefreshContents()
            Case "LABORATORY_BACKUP"
                Me.BackupDatabase_PreClinic()
            Case "FULL_BACKUP"
                Me.cmdCreateBackup_Click(Me.mnuFullBackup, New EventArgs())
            Case "DIFF_BACKUP"
                Me.cmdCreateBackup_Click(Me.mnuDiffBackup, New EventArgs())
            Case Else
                Return False
        End Select

        Return True
    End Function

    ''' <summary>
    ''' True only for APPLET_KEY; any other key falls through to the default False.
    ''' </summary>
    Public Function CanProcess(ByVal Key As String) As Boolean
        Select Case Key
            Case APPLET_KEY
                Return True
            Case Else
        End Select
    End Function

    ''' <summary>
    ''' The control may be hidden only while no backup thread is running.
    ''' </summary>
    Public Function CanHide() As Boolean
        Return pBackupThread Is Nothing
    End Function

    ''' <summary>
    ''' Registers the toolbar buttons, fills the list, then restores column widths. Any exception is
    ''' shown as text, and the function still returns True.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            With pSetupSettings
                .AddButton("REFRESH", String.Empty, 1)
                .AddButton("FULL_BACKUP", ResourceStrings.GetText034(), 16)
                .AddButton("DIFF_BACKUP", ResourceStrings.GetText031(), 16)
                .AddButton("LABORATORY_FULL_BACKUP", String.Empty, 1)
                .AddButton("LABORATORY_BACKUP", ResourceStrings.GetText215(), 16)

                RefreshContents()
                LoadView()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

        Return True
    End Function

    Private Sub SaveView()
        Dim lwState As New ListViewState

        lwState.SaveListViewColumns(Me.lstBackups)
    End Sub

    ''' <summary>
    ''' A failure while restoring the column layout is ignored, so the list keeps its designer
    ''' layout.
    ''' </summary>
    Private Sub LoadView()
        Try
            ListViewState.RestoreColumnLayout(Me.lstBackups)
        Catch

        End Try
    End Sub

    Private Sub lstBackups_ColumnWidthChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles lstBackups.ColumnWidthChanged
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, launches LaboratoryBackup.exe from the application folder and then
    ''' calls the toolbar object with LABORATORY_FULL_BACKUP. Any failure shows only the exception
    ''' message.
    ''' </summary>
    Private Sub BackupDatabase_Laboratory()
        Try
            If MsgBox(ResourceStrings.GetText149(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim pLabBackupExe As String = System.IO.Path.Combine(pSetupSettings.ApplicationPath, "LaboratoryBackup.exe")

                ' The raw CONNECTION_STRING option is wrapped in double quotes, so the whole
                ' string reaches the process as one argument even if it contains spaces.
                System.Diagnostics.Process.Start(pLabBackupExe, String.Format("""{0}""", pSetupSettings.GetOption("CONNECTION_STRING")))
                LateBoundHelpers.InvokeAndUpdateArgs(pSetupSettings.ToolbarObject, "LABORATORY_FULL_BACKUP")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as BackupDatabase_Laboratory, but it launches PreClinicBackup.exe after its own
    ''' confirmation text.
    ''' </summary>
    Private Sub BackupDatabase_PreClinic()
        Try
            If MsgBox(ResourceStrings.GetText216(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim pLabBackupExe As String = System.IO.Path.Combine(pSetupSettings.ApplicationPath, "PreClinicBackup.exe")

                System.Diagnostics.Process.Start(pLabBackupExe, String.Format("""{0}""", pSetupSettings.GetOption("CONNECTION_STRING")))
                LateBoundHelpers.InvokeAndUpdateArgs(pSetupSettings.ToolbarObject, "LABORATORY_FULL_BACKUP")
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    Private Sub SelectSettingsItem()
        pSetupSettings.SelectNode("DATABASE_BACKUP")
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the log and refreshes the last-backup label and the advice link. The
    ''' list is cleared before connecting, so it stays empty if the query fails.
    ''' </summary>
    Private Sub RefreshContents()
        Dim pDr As SqlDataReader
        Dim pExtraFields As Dictionary(Of String, DelimitedPairs)

        Cursor.Current = Cursors.WaitCursor

        Me.lstBackups.Items.Clear()

        Using pConn As New SqlClient.SqlConnection(pConnString)
            Try
                pConn.Open()

                ' Reads the stored LastBackupDate value into the label. The later date check
                ' parses this label text.
                Me.lblLastBackupDate.Text = PlaneDataAccess.UpdateAndReturnOutput(pConn, "LastBackupDate")

                pDr = LogRepository.GetReader(pConn)

                Try
                    ' These maps let FillListFromReader show text instead of the raw BACKUP_RESULT
                    ' and BACKUP_TYPE column values.
                    pExtraFields = New Dictionary(Of String, DelimitedPairs)

                    pExtraFields.Add("BACKUP_RESULT", New DelimitedPairs(ResourceStrings.GetText038()))
                    pExtraFields.Add("BACKUP_TYPE", New DelimitedPairs(ResourceStrings.GetText039()))

                    ListViewState.FillListFromReader(Me.lstBackups, pDr, pExtraFields)
                Finally
                    ' The reader is disposed before the connection's Using block closes the
                    ' connection.
                    If Not (pDr Is Nothing) Then pDr.Dispose()
                End Try
            Catch
            End Try
        End Using

        ' Any database error above is swallowed. The label then keeps its previous text, and that
        ' text decides the advice below.
        Dim pLastBackupDate As Date

        If Date.TryParse(Me.lblLastBackupDate.Text, pLastBackupDate) Then
            ' CType rounds the day count to the nearest integer, with halves going to the even
            ' number. For example, 3.4 days gives 3, which shows the up-to-date text, and 3.6 days
            ' gives 4, which shows the overdue text with 4.
            Dim pDays As Integer = CType((Now - pLastBackupDate).TotalDays, Integer)

            If pDays > 3 Then
                SetBackupAdviceLabelText(Me.lnkBackupAdvice, String.Format(ResourceStrings.GetText026(), APERTA_TONDA, pDays))
            Else
                SetBackupAdviceLabelText(Me.lnkBackupAdvice, ResourceStrings.GetText028())
            End If
        Else
            ' Text that does not parse as a date, such as a missing value, shows the no-backup
            ' advice.
            SetBackupAdviceLabelText(Me.lnkBackupAdvice, String.Format(ResourceStrings.GetText027(), APERTA_TONDA))
        End If
    End Sub

    ''' <summary>
    ''' Turns inline link markup into LinkLabel links. Markup is only parsed when the text contains
    ''' "#HISTORY#"; otherwise the text is shown as given.
    ''' </summary>
    Private Sub SetBackupAdviceLabelText(ByVal oLbl As LinkLabel, ByVal sText As String)
        oLbl.Links.Clear()

        If sText.Contains("#HISTORY#") Then
            ' Group 1 is the link data and group 2 the visible text. For example, "See
            ' #HISTORY#the log#/HISTORY# now" has Link "HISTORY" and Label "the log".
            Dim oRe As New Regex("#(?<Link>.*?)#(?<Label>.*?)#/(?<LabelX>.*?)#")

            While True
                Dim oMatch As Match = oRe.Match(sText)

                If Not oMatch.Success Then Exit While

                ' The match index is taken before replacement, and earlier markup is already
                ' stripped, so the index is where the visible text will sit. In the example above,
                ' that is a link at 4 with length 7 carrying "HISTORY".
                oLbl.Links.Add(oMatch.Index, oMatch.Groups.Item(2).Value.Length, oMatch.Groups.Item(1).Value)
                ' Replacing the markup with its label shrinks the string, so each pass of the loop
                ' finds the next marker until none is left.
                sText = sText.Replace(oMatch.Value, oMatch.Groups.Item(2).Value)
            End While
        End If

        oLbl.Text = sText
    End Sub

    ''' <summary>
    ''' Runs on pBackupThread with a BackupJob argument. Every change to a control goes through
    ''' Invoke, which blocks this thread until the UI thread has run the callback.
    ''' </summary>
    Private Sub BackupDatabase(ByVal oStartInfo As Object)
        Dim bBackupResult As Boolean = False
        Dim pOptions As BackupJob = CType(oStartInfo, BackupJob)

        Try
            Using pConn As New SqlClient.SqlConnection(pConnString)
                Dim pCmd As SqlCommand
                Dim sBackupCmd As String

                pConn.Open()
                ' Server info messages during the backup are routed to HandleSQLInfoMessages,
                ' which shows them as progress text.
                AddHandler pConn.InfoMessage, AddressOf HandleSQLInfoMessages

                sBackupCmd = LateBoundHelpers.GetNestedText(pSetupSettings.SettingsConnection, "SERVER_BACKUP_PATH")
                ' The tmpl_Backup resource takes the file name in slot 0, with each single quote
                ' doubled as a T-SQL string literal needs. Slot 1 gets tmpl_Backup_Diff when the
                ' job is not a full backup, and slot 2 gets the SERVER_BACKUP_PATH setting.
                pCmd = New SqlCommand(String.Format(My.Resources.tmpl_Backup, pOptions.GetFileName().Replace("'", "''"), If(pOptions.IsFullBackup(), String.Empty, My.Resources.tmpl_Backup_Diff), sBackupCmd), pConn)
                ' A timeout of 0 lets the command run with no time limit, however long the backup
                ' takes.
                pCmd.CommandTimeout = 0

                ' The reader is opened only to run the command and is disposed at once; no rows
                ' are read.
                Using pDr As SqlDataReader = pCmd.ExecuteReader
                End Using

                With New LogRepository(pConn)
                    ' The log type is 0 when the full flag is set and 1 otherwise.
                    ' mnuClearBackups_Click writes type 3.
                    .InsertLogEntry(Now, If(pOptions.IsFullBackup(), 0, 1), ResourceStrings.GetText033(), pOptions.GetFileName(), 0)
                End With

                ' This stored value is what RefreshContents reads into lblLastBackupDate to work
                ' out how many days have passed.
                PlaneDataAccess.SaveKeyValue(pConn, "LastBackupDate", Now.ToString)

                ' Set only after the command, the log row and the date have all succeeded, so the
                ' success message below appears only then.
                bBackupResult = True
            End Using
        Catch ex As Exception
            Invoke(New UiCallback(Sub()
                                      MessageBox.Show(String.Format(ResourceStrings.GetText035(), ex.Message))
                                  End Sub))
        Finally
            ' Cleared before the UI callback, so CanHide and new backup requests are allowed again
            ' whether the backup succeeded or failed.
            pBackupThread = Nothing
            Invoke(New UiCallback(Sub()
                                      Me.lblBackupProgress.Visible = False
                                      Me.picBackupProgress.Visible = False
                                      Me.cmdCreateBackup.Enabled = True
                                      Me.lnkBackupAdvice.Enabled = True

                                      Me.RefreshContents()

                                      If bBackupResult Then MsgBox(String.Format(ResourceStrings.GetText032(), pOptions.GetFileName()))
                                  End Sub))
        End Try
    End Sub

    ''' <summary>
    ''' Carries the full-backup flag and target file name from the click handler to the worker
    ''' thread as a single Start argument.
    ''' </summary>
    Private Class BackupJob
        Private cFullBackup As Boolean
        Private cFileName As String

        Public Function IsFullBackup() As Boolean
            Return cFullBackup
        End Function

        Public Sub SetFullBackup(ByVal bFullBackup As Boolean)
            cFullBackup = bFullBackup
        End Sub

        Public Function GetFileName() As String
            Return cFileName
        End Function

        Public Sub SetFileName(ByVal sFilename As String)
            cFileName = sFilename
        End Sub
    End Class

    ''' <summary>
    ''' Shared by the button and both menu items. The sender decides the backup kind.
    ''' </summary>
    Private Sub cmdCreateBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateBackup.Click, mnuFullBackup.Click, mnuDiffBackup.Click
        ' A second request is ignored while a backup thread exists.
        If pBackupThread IsNot Nothing Then Exit Sub

        Dim oSave As New SaveFileDialog

        With oSave
            Dim dNow As Date = Now
            oSave.Filter = ResourceStrings.GetText036()
            ' The suggested name is "LIS-", then the fld_Backup_Executor_SSMS resource, then a
            ' 14-digit timestamp from year to second, then ".bak".
            oSave.FileName = dNow.ToString("LIS-" + My.Resources.fld_Backup_Executor_SSMS + "-yyyyMMddHHmmss.bak")
        End With

        With oSave
            If .ShowDialog = DialogResult.OK Then
                pBackupThread = New Thread(AddressOf BackupDatabase)
                ' Copies the UI culture so that resource strings looked up on the worker thread
                ' use the same language as the UI.
                pBackupThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture

                With Me
                    .lblBackupProgress.Visible = True
                    .picBackupProgress.Visible = True

                    .cmdCreateBackup.Enabled = False
                    .lnkBackupAdvice.Enabled = False

                    .lblBackupProgress.Text = ResourceStrings.GetText037()
                End With

                Dim oJob As New BackupJob()
                ' Only the full-backup menu item and the button set the full flag; mnuDiffBackup
                ' leaves it False.
                oJob.SetFullBackup((sender Is Me.mnuFullBackup) Or (sender Is Me.cmdCreateBackup))
                oJob.SetFileName(.FileName)

                ' The controls are disabled before the thread starts, and BackupDatabase
                ' re-enables them in its Finally block.
                pBackupThread.Start(oJob)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Shows the part of each server message after its last APERTA_TONDA separator. Split returns
    ''' the whole message when the separator is absent.
    ''' </summary>
    Private Sub HandleSQLInfoMessages(ByVal sender As Object, ByVal e As System.Data.SqlClient.SqlInfoMessageEventArgs)
        Dim pComponents() As String = Split(e.Message, APERTA_TONDA)

        ' InfoMessage is raised on the thread running the command, so the label update is
        ' marshalled to the UI thread.
        Invoke(New UiCallback(Sub()
                                  Me.lblBackupProgress.Text = pComponents(pComponents.GetUpperBound(0))
                              End Sub))
    End Sub

    ''' <summary>
    ''' The link data comes from group 1 of the markup parsed in SetBackupAdviceLabelText.
    ''' </summary>
    Private Sub lnkBackupAdvice_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkBackupAdvice.LinkClicked
        Dim selItem As String = e.Link.LinkData.ToString

        Select Case selItem
            Case "FORCE_BACKUP"
                ' FORCE_BACKUP starts a full backup, because mnuFullBackup is passed as the
                ' sender.
                Me.cmdCreateBackup_Click(Me.mnuFullBackup, New EventArgs())
            Case "HISTORY"
                Me.pSetupSettings.SelectNode("DATABASE_BACKUP")
        End Select
    End Sub

    Private Sub mnuEditLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEditLabel.Click
        ' BeginEdit raises BeforeLabelEdit, which cancels the built-in edit and shows txtCellEdit
        ' instead.
        If lstBackups.SelectedItems.Count > 0 Then lstBackups.SelectedItems(0).BeginEdit()

    End Sub

    ''' <summary>
    ''' After confirmation, empties the log and then writes one type-3 entry recording the purge, so
    ''' the list is not left blank.
    ''' </summary>
    Private Sub mnuClearBackups_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClearBackups.Click
        If MsgBox(ResourceStrings.GetText030(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Dim pConn As SqlClient.SqlConnection

            Cursor.Current = Cursors.WaitCursor

            Try
                pConn = New SqlClient.SqlConnection(pConnString)

                Try
                    pConn.Open()

                    With New LogRepository(pConn)
                        .PurgeLog()
                        .InsertLogEntry(Now, 3, ResourceStrings.GetText029(), "-", 0)
                    End With
                Finally
                    If Not (pConn Is Nothing) Then
                        ' The connection is disposed before RefreshContents, which opens its own
                        ' connection.
                        pConn.Dispose()
                    End If
                End Try

                RefreshContents()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Also called directly by txtCellEdit_LostFocus with built arguments. Setting CancelEdit tells
    ''' that caller not to copy the text onto the item.
    ''' </summary>
    Private Sub lstBackups_LabelEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstBackups.AfterLabelEdit
        Dim pConn As SqlClient.SqlConnection

        ' Labels that are empty or longer than 200 characters are rejected before any database
        ' call.
        If (String.IsNullOrEmpty(e.Label)) OrElse (e.Label.Length = 0) OrElse (e.Label.Length > 200) Then
            e.CancelEdit = True
            Return
        End If

        Try
            pConn = New SqlClient.SqlConnection(pConnString)

            Try
                pConn.Open()

                With New LogRepository(pConn)
                    ' The item's Tag holds the log entry id and must convert to an Integer, or the
                    ' exception is shown as a message.
                    Dim pID As Integer = CInt(lstBackups.Items(e.Item).Tag)

                    .CheckEntryExists(pID, e.Label)
                End With
            Finally
                If Not (pConn Is Nothing) Then
                    pConn.Dispose()
                End If
            End Try

            ' The list is reloaded from the database, so it shows the stored label, not the edited
            ' text.
            RefreshContents()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub lstBackups_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstBackups.KeyPress
        Dim [cChar]() As Char = New Char() {e.KeyChar}
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim cKeyChar As Char = Chr(Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes([cChar])(0))

        If e.KeyChar <> cKeyChar Then e.KeyChar = cKeyChar
    End Sub

    ''' <summary>
    ''' Escape restores the item's text before hiding the box, and Enter just hides it. Other keys
    ''' go through the same code-page round trip as lstBackups_KeyPress.
    ''' </summary>
    Private Sub txtCellEdit_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCellEdit.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Escape)
                Me.txtCellEdit.Text = pSelItem.Text
                Me.txtCellEdit.Hide()
            Case Chr(Keys.Enter)
                Me.txtCellEdit.Hide()
            Case Else
                Dim [cChar]() As Char = New Char() {e.KeyChar}
                Dim cKeyChar As Char = Chr(Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes([cChar])(0))

                If e.KeyChar <> cKeyChar Then e.KeyChar = cKeyChar
        End Select
    End Sub

    ''' <summary>
    ''' Hiding the box and then running the label-edit validation here is the only path that saves
    ''' an edit, because the built-in edit is always cancelled.
    ''' </summary>
    Private Sub txtCellEdit_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCellEdit.Leave
        Me.txtCellEdit.Visible = False

        Dim labelEditEventArgs As New LabelEditEventArgs(pSelItem.Index, Me.txtCellEdit.Text)

        Me.lstBackups_LabelEdit(Me.lstBackups, labelEditEventArgs)

        If Not labelEditEventArgs.CancelEdit Then pSelItem.Text = Me.txtCellEdit.Text
    End Sub

    Private Sub lstBackups_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstBackups.BeforeLabelEdit
        Dim iRect As Rectangle

        ' The built-in label editor is always cancelled, and txtCellEdit is laid over the first
        ' column in its place.
        e.CancelEdit = True
        pSelItem = Me.lstBackups.Items(e.Item)

        If pSelItem IsNot Nothing Then
            With Me.lstBackups
                iRect = pSelItem.Bounds

                ' If the first column is scrolled fully out of view to the left, no edit box is
                ' shown at all.
                If iRect.Left + .Columns(0).Width < 0 Then Exit Sub

                ' For example, with the item at Left -30, a first column 100 wide and a list 300
                ' wide, -30 + 100 = 70 is not over 300, so the box is 70 wide at X 2.
                If iRect.Left < 0 Then
                    If iRect.Left + .Columns(0).Width > .Width Then
                        iRect.Width = .Width
                        iRect.X = 0
                    Else
                        iRect.Width = .Columns(0).Width + iRect.Left
                        iRect.X = 2
                    End If
                Else
                    ' When the first column is wider than the list, the box takes the list width
                    ' and keeps the item's X.
                    If .Columns(0).Width > .Width Then
                        iRect.Width = .Width
                    Else
                        iRect.Width = .Columns(0).Width
                        iRect.X = 2
                    End If
                End If
                ' Item bounds are relative to the list, so the list's own position is added to
                ' place the box over the item in the container's coordinates.
                iRect.Y = iRect.Y + .Top
                iRect.X = iRect.X + .Left

                txtCellEdit.Bounds = iRect
                txtCellEdit.Text = pSelItem.Text
                txtCellEdit.Visible = True
                txtCellEdit.BringToFront()
                txtCellEdit.Focus()
            End With
        End If
    End Sub

    Private Sub lstBackups_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstBackups.SelectedIndexChanged
    End Sub
End Class
