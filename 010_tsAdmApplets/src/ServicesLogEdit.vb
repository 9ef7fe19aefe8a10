' Hosts a read-only, auto-refreshing view of a service log file as a COM-visible user control,
' driven by a host through Init, CanProcess, Show, ToolbarPressed and StartSearch. Show maps a
' tree key to a log path, points the file watcher at that file, adds toolbar buttons and loads the
' tail of the file into txtLog. Later watcher Changed events append only the newly written bytes,
' using fLogSize as the read offset shared between loads. For one family of keys, Show also checks
' the matching Windows service and shows a banner with links to settings or to start it.
Imports System.IO
Imports System.Runtime.InteropServices

Imports QuataRo.Dialogs.Shared
Imports QuataRo.Shared.Components
Imports QuataRo.Shared.Data

Imports tsAdmApplets.ObnerenCommonPath

<ComClass(ServicesLogEdit.ClassId, ServicesLogEdit.InterfaceId, ServicesLogEdit.EventsId)> _
Public Class ServicesLogEdit
	Public Const ClassId As String = "49b0cc48-6cd8-4883-8320-55e5aede02c5"
	Public Const InterfaceId As String = "8669d417-c236-46ed-b9d5-ffeb7f73ee19"
	Public Const EventsId As String = "4902d465-b7b0-4ec2-94ba-04479e5fcef1"

	''' <summary>
	''' Calling OnCreateControl here raises Load as soon as the control is constructed, so setup
	''' does not wait for a host to create the window.
	''' </summary>
	Public Sub New()
		InitializeComponent()

		'Raise Load event
		Me.OnCreateControl()
	End Sub

	<ComRegisterFunction()> _
	<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
	Private Shared Sub Register(ByVal t As Type)
		ComRegistration.RegisterControl(t)
	End Sub

	<System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
	<ComUnregisterFunction()> _
	Private Shared Sub Unregister(ByVal t As Type)
		ComRegistration.UnregisterControl(t)
	End Sub

#Region " Public COM events "
	Public Shadows Event Click()
	Public Shadows Event DblClick()
#End Region

#Region " Internal COM events "
	Private Sub ServicesLogEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click
		RaiseEvent Click()
	End Sub

	Private Sub ServicesLogEdit_DblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DoubleClick
		RaiseEvent DblClick()
	End Sub
#End Region

	''' <summary>
	''' Visible and Enabled are redeclared only so they appear on the COM interface; both pass
	''' straight through to the base control.
	''' </summary>
	Public Shadows Property Visible() As Boolean
		Get
			Return MyBase.Visible
		End Get
		Set(ByVal value As Boolean)
			MyBase.Visible = value
		End Set
	End Property

	Public Shadows Property Enabled() As Boolean
		Get
			Return MyBase.Enabled
		End Get
		Set(ByVal value As Boolean)
			MyBase.Enabled = value
		End Set
	End Property

	''' <summary>
	''' COM callers see colors as OLE color integers, so both color properties convert through
	''' AxFocusHost on every get and set.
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
	''' Always reads as Nothing, and any non-null assignment shows a message and leaves the base
	''' image cleared.
	''' </summary>
	Public Overrides Property BackgroundImage() As Image
		Get
			Return Nothing
		End Get
		Set(ByVal value As Image)
			If value IsNot Nothing Then
				MsgBox("Background image for control is not supported.", MsgBoxStyle.Information)
			End If
			MyBase.BackgroundImage = Nothing
		End Set
	End Property

	Public Overrides Sub Refresh()
		MyBase.Refresh()
	End Sub

	''' <summary>
	''' When the control loses focus, focus is handed to its first child through AxFocusHost.
	''' </summary>
	Private Sub ServicesLogEdit_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.LostFocus
		AxFocusHost.FocusFirstControl(Me)
	End Sub

	<Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
		If (m.Msg = &H7) Then
			Me.OnEnter(New EventArgs())
		ElseIf m.Msg = &H210 Then
			If m.WParam.ToInt32() = &H201 OrElse _
			 m.WParam.ToInt32() = &H204 Then
				If Not Me.ContainsFocus Then
					Me.OnEnter(New EventArgs())
				End If
			End If
		ElseIf (m.Msg = &H2) Then
			If (Not Me.IsDisposed AndAlso Not Me.Disposing) Then
				Me.Dispose()
			End If
		End If

		MyBase.WndProc(m)
	End Sub

	''' <summary>
	''' Each added child gets HandleLostFocus attached, so Leave and validation can run for the
	''' whole control rather than per child.
	''' </summary>
	Private Sub ServicesLogEdit_ControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles MyBase.ControlAdded
		AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleLostFocus)
	End Sub

	''' <summary>
	''' Does nothing while focus is still on another child. Once focus has left the control, it
	''' raises Leave and then Validating; a cancel puts focus back on the active child, and
	''' otherwise Validated is raised.
	''' </summary>
	Friend Sub HandleLostFocus(ByVal sender As Object, ByVal e As EventArgs)
		If Me.ContainsFocus Then
			Return
		End If
		Me.OnLeave(e)
		If Me.CausesValidation Then
			Dim validationArgs As New System.ComponentModel.CancelEventArgs()
			Me.OnValidating(validationArgs)
			If validationArgs.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
				Me.ActiveControl.Focus()
			Else
				Me.OnValidated(e)
			End If
		End If
	End Sub

#Region " IItem interface "
	Private fSettings As tsSettingsModule.SetupSettings
	Private fCurrentAppl As String
	Private fCurrentSubRoot As String
	Private fObnerenCommonFolder As String
	Private fCurrentPath As String
	''' <summary>
	''' Length of the file in bytes at the last read, and the offset from which the next append-read
	''' starts.
	''' </summary>
	Private fLogSize As Long = 0
	''' <summary>
	''' Upper bound on bytes loaded into the view; larger files show only their last fMaxLogSize
	''' bytes.
	''' </summary>
	Private fMaxLogSize As Long = 640000

	Private fCurrentRoot As String
	Private fApplName As String

	Private fSearcher As RichTextBoxFinder
	Private fPopupMenuKey As String

	''' <summary>
	''' Stores the host settings object, reads the current application option and registers three
	''' tree subitems under their roots; any exception is swallowed, leaving later fields unset.
	''' </summary>
	Public Sub Init(ByVal pSettings As Object)
		Try
			fSettings = pSettings
			fCurrentAppl = fSettings.GetOption(CP_CURRENT_APPL).ToString()
			fObnerenCommonFolder = GetObnerenCommonFolder()

			fSettings.AddTreeSubitem(CP_SUBROOT_BOSSRV, ResourceStrings.GetText186(), CP_ROOT_BOS)
			fSettings.AddTreeSubitem(CP_SUBROOT_FWDSRV, ResourceStrings.GetText186(), CP_ROOT_TRUNKING)
			fSettings.AddTreeSubitem(CP_SUBROOT_COREDMP, ResourceStrings.GetText186(), CP_ROOT_TEMS)
		Catch ex As Exception
		End Try
	End Sub

	Public Function ItemClick(ByVal Key As String) As Boolean
		Return False
	End Function

	Public Function PopupMenu(ByVal Key As String) As Boolean
		fPopupMenuKey = Key
		If Key = CP_MAIN_POPUP_MENU Then
		ElseIf Key Like CP_CHILDFORM_POPUP_MENU Then
		End If
	End Function

	''' <summary>
	''' The key is upper-cased before matching, so it is handled only if a constant equals that
	''' upper-cased form. The return is True for handled keys and False otherwise; the scroll button
	''' simply reloads the whole file.
	''' </summary>
	Public Function ToolbarPressed(ByVal Key As String) As Boolean
		Select Case UCase(Key)
			Case CP_TB_BTN_SCROLL_TO_BOTTOM
				LoadLogFile(False)
			Case CP_TB_BTN_CLEAR_LOG
				ClearLogFile(Nothing, New EventArgs())
			Case CP_TB_BTN_OPEN_LOGS
				OpenLogFoldFromToolbar()
			Case Else
				Return False
		End Select
		Return True
	End Function

	Public Function TreeAfterLabelEdit(ByVal Key As String, ByRef Cancel As Integer, ByVal NewString As String) As Boolean
		Return False
	End Function

	Public Function TreeBeforeLabelEdit(ByVal Key As String, ByVal Cancel As String) As Boolean
		Return False
	End Function

	''' <summary>
	''' Keys are matched as Like patterns; when none match, the function falls back to the Boolean
	''' default of False.
	''' </summary>
	Public Function CanProcess(ByVal Key As String) As Boolean
		If (Key Like CP_SUBROOT_TEMS OrElse _
			Key Like CP_SUBROOT_TSCHUSRV OrElse _
			Key Like CP_SUBROOT_FWDSRV OrElse _
			Key Like CP_SUBROOT_COREDMP OrElse _
			Key Like CP_SUBROOT_BOSSRV) Then
			Return True
		End If
	End Function

	Public Function CanHide() As Boolean
		Return True
	End Function

	''' <summary>
	''' Each branch sets fCurrentRoot, fApplName and fCurrentPath; for pattern keys the application
	''' name is the text after the first separator. If no branch matches, the path from the previous
	''' Show stays in use. Errors are shown in a message box, but the return is always True.
	''' </summary>
	Public Function Show(ByVal Key As String) As Boolean
		Try
			fCurrentSubRoot = Key
			WarningBanner.Hide()
			If Key Like CP_SUBROOT_TEMS Then
				fCurrentRoot = CP_MAIN_POPUP_MENU
				fApplName = Key.Substring(Key.IndexOf(CP_RM_PRJ_PATH_SEPARATOR) + 1)
				fCurrentPath = Path.Combine(fObnerenCommonFolder, fApplName + CP_GENREP_EXT)
			ElseIf Key Like CP_SUBROOT_TSCHUSRV Then
				fCurrentRoot = CP_MAIN_POPUP_MENU
				fApplName = Key.Substring(Key.IndexOf(CP_RM_PRJ_PATH_SEPARATOR) + 1)
				fCurrentPath = GetLogFilePath(fApplName)
				' An empty file is created if missing so that the watcher and LoadLogFile have an
				' existing file to work with.
				If Not File.Exists(fCurrentPath) Then File.WriteAllText(fCurrentPath, String.Empty)
				DetermineLogServiceState()
			ElseIf Key = CP_SUBROOT_FWDSRV Then
				fCurrentRoot = CP_ROOT_TRUNKING
				fApplName = String.Empty
				fCurrentPath = Path.Combine(GetQuataRoCommonFolder(), CP_FWDLOGFILE)
			ElseIf Key = CP_SUBROOT_COREDMP Then
				fCurrentRoot = CP_ROOT_TEMS
				fApplName = String.Empty
				fCurrentPath = Path.Combine(fObnerenCommonFolder, "CoreDump.log")
			ElseIf Key = CP_SUBROOT_BOSSRV Then
				fCurrentRoot = CP_ROOT_BOS
				fApplName = String.Empty
				fCurrentPath = Path.Combine(fObnerenCommonFolder, "Bossrv.log")
			End If
			' The watcher is narrowed to this file's directory and exact name, so Changed events
			' come only from the displayed log.
			fsWatch.Path = Path.GetDirectoryName(fCurrentPath)
			fsWatch.Filter = Path.GetFileName(fCurrentPath)
			fsWatch.EnableRaisingEvents = True

			fSettings.AddButton(StringResolver.DecodeString(1237675607), String.Empty, 1)
			' Logs for this key family get no Clear button.
			If Not fCurrentSubRoot Like CP_SUBROOT_TSCHUSRV Then
				fSettings.AddButton(CP_TB_BTN_CLEAR_LOG, ResourceStrings.GetText064(), 16)
			End If
			fSettings.AddButton(CP_TB_BTN_OPEN_LOGS, ResourceStrings.GetText191(), 16)
			LoadLogFile(False)
			UpdateView()
		Catch ex As Exception
			MsgBox(ex.ToString)
		End Try
		Return True
	End Function

	Private Sub ClearListViewSearchResult()
		Dim lvs As New ListViewState()
		lvs = Nothing
	End Sub

	Public Sub StartSearch(ByVal SearchString As String)
		' Reverse search starts from the end of the text, where the newest log lines are.
		txtLog.Find(SearchString, RichTextBoxFinds.Reverse)
	End Sub

	Public Function IsSearchSupported() As Boolean
		Return True
	End Function

#End Region

#Region " Help members "
	Private Sub UpdateView()
		Try

		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Reads the file with ReadWrite sharing so the service can keep writing. With pAppend False,
	''' or when the append test fails, the view is replaced by the last fMaxLogSize bytes. Example:
	''' a 700000-byte file loads from offset 60000, reading 640000 bytes, and fLogSize becomes
	''' 700000.
	''' </summary>
	Private Sub LoadLogFile(ByVal pAppend As Boolean)
		Dim incr() As Byte
		Dim fs As FileStream
		' Worked out before any text changes: the view follows new output only if the caret was on
		' the last line, so a user reading older lines keeps their place.
		Dim needToScroll As Boolean = ((txtLog.GetLineFromCharIndex(txtLog.SelectionStart) = txtLog.GetLineFromCharIndex(txtLog.TextLength)))

		Try
			fs = File.Open(fCurrentPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
			Using (fs)
				If (pAppend) Then
					' A file shorter than fLogSize was cleared or replaced, so appending from the
					' old offset would be wrong and the whole view is reloaded instead. The view is
					' also reloaded when appending would make it longer than fMaxLogSize.
					If (fs.Length >= fLogSize) AndAlso (txtLog.TextLength + (fs.Length - fLogSize) <= fMaxLogSize) Then
						' Example: fLogSize 700000, file now 700300 and view 600000 characters, so
						' 600300 fits the limit and only the 300 new bytes are read.
						fs.Seek(fLogSize, SeekOrigin.Begin)
					Else
						If fs.Length > fMaxLogSize Then
							fs.Seek(fs.Length - fMaxLogSize, SeekOrigin.Begin)
						End If
						' Clearing pAppend here makes the later ResetText replace the view instead
						' of adding to it.
						pAppend = False
					End If
				Else
					If (fs.Length > fMaxLogSize) Then
						fs.Seek(fs.Length - fMaxLogSize, SeekOrigin.Begin)
					End If
				End If

				' Sized to the bytes left after the seek; when nothing is left, the upper bound is
				' -1 and the array is empty.
				ReDim incr(fs.Length - fs.Position - 1)
				fs.Read(incr, 0, incr.Length)
				' Taken from the stream length, not from the bytes read, so the next append starts
				' where this read stopped.
				fLogSize = fs.Length
			End Using

			If Not pAppend Then txtLog.ResetText()
			' Bytes are decoded with the system default ANSI code page.
			txtLog.AppendText(System.Text.Encoding.Default.GetString(incr))

			If needToScroll Then txtLog.SelectionStart = txtLog.TextLength
			lblNoInfo.Visible = False
		Catch ex As Exception
			lblNoInfo.Text = ResourceStrings.GetText228() + vbNewLine + ex.Message
			lblNoInfo.Visible = True
		End Try
	End Sub

	Private Sub fsWatch_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles fsWatch.Changed
		LoadLogFile(True)
	End Sub

	Private Sub RefreshLogView(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopupRefresh.Click
		LoadLogFile(False)
	End Sub

	Private Sub CopyToClipboard(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopupCopy.Click
		Try
			txtLog.Copy()
		Catch ex As Exception
		End Try
	End Sub

	Private Sub SaveAllToFile(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopupSave.Click
		Dim saveFileDialog As New System.Windows.Forms.SaveFileDialog
		saveFileDialog.Filter = ResourceStrings.GetText220()

		With saveFileDialog
			If .ShowDialog = Windows.Forms.DialogResult.OK Then
				Try
					txtLog.SaveFile(.FileName)
				Catch ex As Exception
					MsgBox(ex.Message)
				End Try
			End If
		End With
	End Sub

	''' <summary>
	''' The watcher is switched off while the file is overwritten with one timestamped line, so the
	''' write does not trigger an append-load; Finally turns it back on even if the write fails.
	''' </summary>
	Private Sub ClearLogFile(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopupClearLog.Click
		If MessageBox.Show(ResourceStrings.GetText063(), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
			Try
				fsWatch.EnableRaisingEvents = False
				File.WriteAllBytes(fCurrentPath, System.Text.Encoding.Default.GetBytes(String.Format(ResourceStrings.GetText062(), Date.Now) + vbNewLine))
				LoadLogFile(False)
			Catch ex As Exception
				MsgBox(ex.Message)
			Finally
				fsWatch.EnableRaisingEvents = True
			End Try
		End If
	End Sub

	Private Sub ChooseFont(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopupConfiguration.Click
		Dim lmFontDialog As New Windows.Forms.FontDialog
		lmFontDialog.Font = txtLog.Font
		If lmFontDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
			txtLog.Font = lmFontDialog.Font
		End If
	End Sub

	''' <summary>
	''' A single finder is created on first use and reused after that, so its state carries over
	''' between searches.
	''' </summary>
	Private Sub LaunchSearch(ByVal sender As Object, ByVal e As EventArgs) Handles mnuPopupFind.Click
		If fSearcher Is Nothing Then
			fSearcher = New RichTextBoxFinder(txtLog)
		End If
		fSearcher.Show(Me.ParentForm)
	End Sub

	Private Sub HiglightErrorLines()
		Dim myRichTextBox As System.Windows.Forms.RichTextBox = txtLog
		Dim lPt As New System.Drawing.Point(0, 0)
		Dim lStart As Integer = myRichTextBox.GetCharIndexFromPosition(lPt)
		Dim lEnd As Integer = txtLog.GetCharIndexFromPosition(CType(txtLog.Size, System.Drawing.Point))
		Dim line As String = txtLog.Text.Substring(lStart, lEnd - lStart)
		Dim stringSeparators() As Char = New Char() {vbCr}
		Dim lines() As String = line.Split(stringSeparators)
		Dim startLine As Integer = txtLog.GetLineFromCharIndex(lStart)
		Dim lineNumber As Integer = startLine
		For Each lineToHL As String In lines
			If lineToHL.Contains("ERRORS_BEGINS") Then
			End If
			lineNumber += 1
		Next
	End Sub

	''' <summary>
	''' Opens the log's folder through the shell; a failure to launch is ignored.
	''' </summary>
	Private Sub OpenLogFoldFromToolbar()
		Dim myStart As String = System.IO.Path.GetDirectoryName(fCurrentPath)
		Try
			System.Diagnostics.Process.Start(myStart)
		Catch
		End Try
	End Sub

	''' <summary>
	''' Running hides the banner, Stopped shows one message, and every other state, such as pending
	''' ones, shows a general message.
	''' </summary>
	Private Sub DetermineLogServiceState()
		Select Case ServiceManager.GetServiceStatus(SVC_NAME_PREFIX + fApplName)
			Case System.ServiceProcess.ServiceControllerStatus.Running
				Dim strMessage As String = ResourceStrings.GetText195()
				WarningBanner.Hide()
			Case System.ServiceProcess.ServiceControllerStatus.Stopped
				Dim strMessage As String = ResourceStrings.GetText196()
				WarningBanner.Show(strMessage)
			Case Else
				Dim strMessage As String = ResourceStrings.GetText194()
				WarningBanner.Show(strMessage)
		End Select
	End Sub

	''' <summary>
	''' The link data picks the action: two links select a settings node for this application, and
	''' the third starts its service and arms the timer so the status is checked again later.
	''' </summary>
	Private Sub WarningBanner_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles WarningBanner.LinkClicked
		Dim lnkData As String = e.Link.LinkData.ToString
		If lnkData = LV_LINKNAME_DAS Then
			fSettings.SelectNode(CP_SVC_SETTINGS_TAG + fApplName)
		ElseIf lnkData = LV_LINKNAME_MEM_LOGGING Then
			fSettings.SelectNode(CP_LOG_TO_TAG + fApplName)
		ElseIf lnkData = LV_LINKNAME_START_SERVICE Then
			ServiceManager.StartServiceByName(SVC_NAME_PREFIX + fApplName)
			tmrRefreshProfile.Start()
		End If
	End Sub

	''' <summary>
	''' The timer is stopped first so each service start leads to exactly one delayed status check.
	''' </summary>
	Private Sub ServiceActivityTimer_Tic(ByVal sender As Object, ByVal e As EventArgs) Handles tmrRefreshProfile.Tick
		tmrRefreshProfile.Stop()
		DetermineLogServiceState()
	End Sub

#End Region
End Class
