''' <summary>
''' Hosts a database monitoring panel as a COM-visible control and shows server settings plus live
''' connections in two list views. The host calls Init first to store the settings object and server
''' name. It then calls Show, which adds toolbar buttons, restores column layout and starts a
''' one-shot thread-pool timer. Each timer tick runs DisplayInfo off the UI thread, marshals list
''' state changes through Invoke, and rearms the timer for three seconds later. Toolbar keys and
''' context menu items both lead to the shared backup, restore, move and refresh routines.
''' </summary>
<ComClass(DatabaseInfo.ClassId, DatabaseInfo.InterfaceId, DatabaseInfo.EventsId)>
Public Class DatabaseInfo
    Public Const ClassId As String = "b2b2914a-d58e-4348-a81e-c80f440d6372"
    Public Const InterfaceId As String = "78471fde-a303-4a8f-acf5-2704dcb725c5"
    Public Const EventsId As String = "595f92b6-a4fb-4c5c-87d1-073ffd8f7aab"

    '------------------------------------------------------------
    '   COM registration
    '------------------------------------------------------------
    <Global.System.Runtime.InteropServices.ComRegisterFunction(), Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <Global.System.Runtime.InteropServices.ComUnregisterFunction(), Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    '------------------------------------------------------------
    '   Public events
    '------------------------------------------------------------
    Public Shadows Event Click()
    Public Shadows Event DblClick()
    ''' <summary>
    ''' Re-raises the control's click as the parameterless COM event, so COM clients need no sender
    ''' or EventArgs.
    ''' </summary>
    Private Sub ThisClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Click()
    End Sub
    ''' <summary>
    ''' Same as ThisClick, for double clicks.
    ''' </summary>
    Private Sub ThisDblClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Shadowed so the member is declared on this class and visible to COM, while the state stays
    ''' in the base control.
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
    ''' Exposes the foreground colour as an OLE colour integer; AxFocusHost converts between that
    ''' integer and a .NET Color in both directions.
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' Same conversion as ForegroundColor, applied to the background colour.
    ''' </summary>
    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing, and the setter always clears the base image, so no
    ''' background image can be shown. A non-null value only triggers an informational message box.
    ''' </summary>
    Public Overrides Property BackgroundImage() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If Not value Is Nothing Then
                MsgBox(StringResolver.DecodeString(1237674420), MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Moves focus to the first child control through AxFocusHost when this handler is raised.
    ''' </summary>
    Private Sub FocusFirstChild(ByVal sender As Object, ByVal e As EventArgs)
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <Global.System.Security.Permissions.SecurityPermission(Global.System.Security.Permissions.SecurityAction.LinkDemand, Flags:=Global.System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' WM_Focus
        If (m.Msg = &H7) Then
            Me.OnEnter(New EventArgs())
        Else
            ' If WM_ParentNotify && (WParam = WM_LButtonDown || WM_RButtonDown)
            If m.Msg = &H210 AndAlso (m.WParam.ToInt32() = &H201 OrElse m.WParam.ToInt32() = &H204) Then
                If Not Me.ContainsFocus Then Me.OnEnter(New EventArgs())
            ElseIf m.Msg = &H2 AndAlso (Not Me.IsDisposed AndAlso Not Me.Disposing) Then
                Dispose()
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Hooks each added child's focus events to ValidateOnLeave, so leaving through any child can
    ''' end up running validation for the whole control.
    ''' </summary>
    Private Sub ThisControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        AxFocusHost.HookFocusEvents(e.Control, AddressOf ValidateOnLeave)
    End Sub
    ''' <summary>
    ''' Does nothing while any child still holds focus. Once focus has left entirely, it raises
    ''' Leave. If CausesValidation is set, it also raises Validating. A cancelled validation puts
    ''' focus back on the active child. If validation is not cancelled, or no child is active,
    ''' Validated is raised.
    ''' </summary>
    Friend Sub ValidateOnLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not Me.ContainsFocus Then
            ' Me.Leave
            OnLeave(e)
            If (Me.CausesValidation) Then
                ' Validating Event
                Dim oValidate As New System.ComponentModel.CancelEventArgs
                Me.OnValidating(oValidate)
                If (oValidate.Cancel AndAlso Not Me.ActiveControl Is Nothing) Then
                    ' Focus Me if validation Error
                    Me.ActiveControl.Focus()
                Else
                    OnValidated(e)
                End If
            End If
        End If
    End Sub
#Region "IApplet Implementation"
    ''' <summary>
    ''' Settings object from the host; it is Nothing until Init runs, and every method that uses it
    ''' depends on that.
    ''' </summary>
    Private m_Settings As tsSettingsModule.SetupSettings
    ''' <summary>
    ''' Read from the settings in Init. It serves as the SqlConnection connection string in
    ''' DisplayInfo and is formatted into the backup and restore process arguments.
    ''' </summary>
    Private m_ServerName As String
    ''' <summary>
    ''' One-shot timer created in Show. It is never periodic: each tick schedules the next one
    ''' through Change, so ticks cannot overlap.
    ''' </summary>
    Private m_UpdateTimer As System.Threading.Timer
    ''' <summary>
    ''' Applet must implement this function for initialization
    ''' </summary>
    ''' <param name="pSettings">Applet SetupSettings object</param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal pSettings)
        ' Must come first, because the option lookup and tree registration below both go through
        ' the settings object.
        m_Settings = pSettings
        m_ServerName = m_Settings.GetOption(StringResolver.DecodeString(1237675709))
        ' Registers the tree item under the same key that PopupMenu and CanProcess match against.
        m_Settings.AddTreeSubitem(StringResolver.DecodeString(1237679061), ResourceStrings.GetText072(), StringResolver.DecodeString(1237675658))
        ListViewState.ApplyMenuLabels(lstConnections)
        ListViewState.ApplyMenuLabels(lstDatabase)
    End Sub

    ''' <summary>
    ''' Applet must implement this function to respond to item click event
    ''' </summary>
    ''' <param name="Key">Item key</param>
    ''' <returns>value True if event was processed otherwise return False</returns>
    ''' <remarks></remarks>
    Public Function ItemClick(ByVal Key As String) As Boolean
        ' No item click is handled, so the host always receives False.
        ItemClick = False
    End Function

    ''' <summary>
    ''' Applet must implement this function to display context menu
    ''' </summary>
    ''' <param name="Key">Item key</param>
    ''' <returns>value True if event was processed otherwise return False</returns>
    ''' <remarks></remarks>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' Shows the context menu at the current mouse position only for this applet's own tree
        ' key. No return value is assigned, so the function returns the default False.
        Select Case Key
            Case StringResolver.DecodeString(1237679061)
                ContextPopup.Show(System.Windows.Forms.Cursor.Position)
        End Select
    End Function

    ''' <summary>
    ''' Applet must implement this function to process toolbar event
    ''' </summary>
    ''' <param name="Key">Item key</param>
    ''' <returns>value True if event was processed otherwise return False</returns>
    ''' <remarks></remarks>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' The key is upper-cased before matching, so each case value is compared against the
        ' upper-case form of the host key. Unknown keys return False so the host can handle them.
        ' The refresh case needs Show to have created the timer.
        Select Case UCase(Key)
            Case StringResolver.DecodeString(1237675621) 'refresh
                ' Due time 0 fires the timer callback immediately on a pool thread; the callback
                ' then sets the normal three-second delay again.
                m_UpdateTimer.Change(0, System.Threading.Timeout.Infinite)
            Case StringResolver.DecodeString(1237678676) 'backup
                ContextBackup()
            Case StringResolver.DecodeString(1237679655) 'restore
                ContextRestore()
            Case StringResolver.DecodeString(1237678681) 'move database file
                ContextMove()
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Applet must implement this function to hide toolbar Refresh button
    ''' </summary>
    ''' <param name="Key">Item key</param>
    ''' <returns>value True if Refresh button must be hidden</returns>
    ''' <remarks></remarks>
    Public Function CanProcess(ByVal Key As String) As Boolean
        ' True only for this applet's own tree key; the host uses it to hide its Refresh button.
        Select Case Key
            Case StringResolver.DecodeString(1237679061)
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Applet must implement this function. Applet window is docking with hidden content when
    ''' this function return True
    ''' </summary>
    ''' <returns>value True if applet can be hidden</returns>
    ''' <remarks></remarks>
    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Applet must implement this function to add it's toolbar and tree item
    ''' </summary>
    ''' <param name="Key">Item key</param>
    ''' <returns>value True if Show process was successful</returns>
    ''' <remarks></remarks>
    Public Function Show(ByVal Key As String) As Boolean
        ' Any failure is shown in a message box and swallowed, so Show still returns True even
        ' when the buttons or the timer were not set up.
        Try
            With m_Settings
                .AddButton(StringResolver.DecodeString(1237675607), String.Empty, 1)
                ' The button keys match the cases in ToolbarPressed, so pressing a button routes
                ' back to the backup, move and restore routines.
                .AddButton(StringResolver.DecodeString(1237678676), ResourceStrings.GetText215(), 16)
                .AddButton(StringResolver.DecodeString(1237678681), ResourceStrings.GetText024(), 16)
                .AddButton(StringResolver.DecodeString(1237679655), ResourceStrings.GetText148(), 16)

                'Initialize columns ordering
                RestoreColumnsState()

                'Initialize update timer
                m_UpdateTimer = New System.Threading.Timer(AddressOf UpdateTimerCallBack, Nothing, 0, System.Threading.Timeout.Infinite)
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function

#End Region
    ''' <summary>
    ''' Save connections list state
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveColumnsState()
        ' Saves the lstConnections layout under the empty key, the same key RestoreColumnsState
        ' reads back.
        Dim state As New ListViewState
        state.SaveObjectListViewState(lstConnections, String.Empty)
        state = Nothing
    End Sub

    Private Sub RestoreColumnsState()
        ' Any exception is ignored, so missing or unreadable saved state leaves the columns as
        ' designed.
        Try
            ListViewState.RestoreObjectListViewState(lstConnections, String.Empty)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Backup database via external applet
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ContextBackup()
        Dim sCommand As String
        Try
            ' Nothing runs unless the user answers Yes. Any failure in launching the tool or
            ' calling the toolbar is shown as a message, not thrown.
            If MsgBox(ResourceStrings.GetText216(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' The executable is looked up in the application folder, and the server name is
                ' formatted into its arguments.
                sCommand = IO.Path.Combine(m_Settings.ApplicationPath, StringResolver.DecodeString(1237679075))
                Process.Start(sCommand, String.Format(StringResolver.DecodeString(1237678595), m_ServerName))
                'Show applet if needed
                LateBoundHelpers.InvokeAndUpdateArgs(m_Settings.ToolbarObject, StringResolver.DecodeString(1237679100))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Restore database via external applet
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ContextRestore()
        Dim sCommand As String
        Try
            If MsgBox(ResourceStrings.GetText149(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' Same steps as ContextBackup, but with a different executable and confirmation
                ' text; the argument format is shared.
                sCommand = IO.Path.Combine(m_Settings.ApplicationPath, StringResolver.DecodeString(1237678628))
                Process.Start(sCommand, String.Format(StringResolver.DecodeString(1237678595), m_ServerName))
                'Show applet if needed
                LateBoundHelpers.InvokeAndUpdateArgs(m_Settings.ToolbarObject, StringResolver.DecodeString(1237679100))
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Move database file via file explorer applet
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ContextMove()
        ' Moves the host tree to the node whose key matches the move toolbar button.
        m_Settings.SelectNode(StringResolver.DecodeString(1237678681))
    End Sub

    ''' <summary>
    ''' Update database connection and configuration info
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DisplayInfo()
        ' These hold each list's selection, top row and horizontal scroll, captured before
        ' clearing and put back afterwards, so the periodic refresh does not move the user's view.
        Dim nSelectedIndex As Integer
        Dim nTopIndex As Integer
        Dim nHorizontalScroll As Integer
        ' The list whose update has begun and not yet ended, if any.
        Dim lstInUpdate As ListView = Nothing
        'Set-up application related cursor
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' Any failure from here on, including connection, query or a missing column, is swallowed
        ' by the outer Catch. That refresh is then abandoned, a list left in update is ended and
        ' the window update lock released, and the timer still rearms.
        Using oConnection = New SqlClient.SqlConnection(m_ServerName)
            ' Runs on the timer's pool thread, or on the UI thread when called from the menu; in
            ' that case Invoke below runs its delegate inline.
            Try
                oConnection.Open()
                Dim oCommand As New SqlClient.SqlCommand(String.Empty, oConnection)
                ' The database name comes from the host's settings connection object and is
                ' formatted into both queries.
                Dim sDatabase As String = LateBoundHelpers.GetNestedText(m_Settings.SettingsConnection, StringResolver.DecodeString(1237679029))
                oCommand.CommandText = String.Format(StringResolver.DecodeString(1237679644), sDatabase)
                ' The first query returns two result sets: one row of configuration values, then
                ' any number of numbered rows.
                Dim oDataReader As SqlClient.SqlDataReader = oCommand.ExecuteReader()
                Try
                    ' Capturing state, BeginUpdate and the window lock must run on the UI thread.
                    ' lstInUpdate records which list is mid-update so the outer Catch can end it.
                    Me.Invoke(New UiCallback(Sub()
                                                 nSelectedIndex = ListViewState.GetSelectedIndex(lstDatabase)
                                                 nTopIndex = ListViewState.GetTopIndex(lstDatabase)
                                                 nHorizontalScroll = ListViewState.GetHorizontalScroll(lstDatabase)
                                                 lstDatabase.BeginUpdate()
                                                 lstInUpdate = lstDatabase
                                                 ListViewState.LockWindowUpdate(lstDatabase.Handle)
                                             End Sub))
                    lstDatabase.ClearObjects()
                    'Now process DB config information
                    If oDataReader.Read Then
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText178(), oDataReader(StringResolver.DecodeString(1237680121)).ToString.Trim))
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText180(), oDataReader(StringResolver.DecodeString(1237680118)).ToString.Trim))
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText179(), oDataReader(StringResolver.DecodeString(1237680096)).ToString.Trim))
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText177(), oDataReader(StringResolver.DecodeString(1237680092)).ToString.Trim))
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText070(), oDataReader(StringResolver.DecodeString(1237680073)).ToString.Trim))
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText181(), oDataReader(StringResolver.DecodeString(1237680059)).ToString.Trim))
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText176(), oDataReader(StringResolver.DecodeString(1237680054)).ToString.Trim))
                    End If
                    ' Each row of the second set adds three entries whose labels end in a running
                    ' number starting at 1. Two rows, for example, give labels ending in 1, 1, 1,
                    ' then 2, 2, 2.
                    oDataReader.NextResult()
                    Dim nRowIndex As Integer = 0
                    While oDataReader.Read
                        nRowIndex += 1
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText178() & CStr(nRowIndex), oDataReader(StringResolver.DecodeString(1237680121)).ToString.Trim))
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText126() & CStr(nRowIndex), oDataReader(StringResolver.DecodeString(1237680028)).ToString.Trim))
                        lstDatabase.AddObject(New KeyValuePair(Of String, String)(ResourceStrings.GetText180() & CStr(nRowIndex), oDataReader(StringResolver.DecodeString(1237680013)).ToString.Trim))
                    End While
                Finally
                    ' The reader is disposed before the next query runs on the same command and
                    ' connection, because the connection cannot run a new command while this
                    ' reader is open.
                    If Not oDataReader Is Nothing Then
                        oDataReader.Dispose()
                    End If
                End Try
                Dim oInfoSetting As InfoSetting
                ' Ends the lstDatabase update and restores its view, then captures lstConnections
                ' state and starts its update in the same UI call. lstInUpdate therefore always
                ' names the list the Catch must finish.
                Me.Invoke(New UiCallback(Sub()
                                             ' Selection is restored before EndUpdate, and the top
                                             ' row and scroll after it.
                                             ListViewState.SetSelectedIndex(lstDatabase, nSelectedIndex)
                                             lstDatabase.EndUpdate()
                                             ListViewState.SetTopIndex(lstDatabase, nTopIndex)
                                             ListViewState.SetHorizontalScroll(lstDatabase, nHorizontalScroll)
                                             nSelectedIndex = ListViewState.GetSelectedIndex(lstConnections)
                                             nTopIndex = ListViewState.GetTopIndex(lstConnections)
                                             nHorizontalScroll = ListViewState.GetHorizontalScroll(lstConnections)
                                             lstConnections.BeginUpdate()
                                             lstInUpdate = lstConnections
                                             ListViewState.LockWindowUpdate(lstConnections.Handle)
                                         End Sub))
                ' Reuses the same command and connection for the connection list query, again
                ' filtered by the database name.
                oCommand.CommandText = String.Format(StringResolver.DecodeString(1237679994), sDatabase)
                lstConnections.ClearObjects()
                Using oConnectionReader = oCommand.ExecuteReader()
                    While oConnectionReader.Read
                        ' Builds one InfoSetting per returned connection row. Every column is
                        ' converted to text, and only Status is trimmed.
                        oInfoSetting = New InfoSetting
                        With oInfoSetting
                            .ProcessID = oConnectionReader(StringResolver.DecodeString(1237679917)).ToString()
                            .User = oConnectionReader(StringResolver.DecodeString(1237678155)).ToString()
                            .Database = oConnectionReader(StringResolver.DecodeString(1237678140)).ToString()
                            .Status = oConnectionReader(StringResolver.DecodeString(1237678109)).ToString.Trim()
                            .Transactions = oConnectionReader(StringResolver.DecodeString(1237679900)).ToString()
                            .Command = oConnectionReader(StringResolver.DecodeString(1237678547)).ToString()
                            .Application = oConnectionReader(StringResolver.DecodeString(1237678526)).ToString()
                            .WaitTime = oConnectionReader(StringResolver.DecodeString(1237679876)).ToString()
                            .CPU = oConnectionReader(StringResolver.DecodeString(1237678450)).ToString()
                            .IO = oConnectionReader(StringResolver.DecodeString(1237679348)).ToString()
                            .MemoryUsage = oConnectionReader(StringResolver.DecodeString(1237679322)).ToString()
                            .LoginTime = oConnectionReader(StringResolver.DecodeString(1237679311)).ToString()
                            .LastBatch = oConnectionReader(StringResolver.DecodeString(1237679294)).ToString()
                            .Host = oConnectionReader(StringResolver.DecodeString(1237679843)).ToString()
                            .NetLib = oConnectionReader(StringResolver.DecodeString(1237679277)).ToString()
                            .NetAddress = oConnectionReader(StringResolver.DecodeString(1237679251)).ToString()
                        End With
                        lstConnections.AddObject(oInfoSetting)
                    End While
                End Using
                ' Finishes lstConnections, restores its view and releases the window lock.
                ' Clearing lstInUpdate tells the Catch that no list is left mid-update.
                Me.Invoke(New UiCallback(Sub()
                                             ListViewState.SetSelectedIndex(lstConnections, nSelectedIndex)
                                             lstConnections.EndUpdate()
                                             ListViewState.SetTopIndex(lstConnections, nTopIndex)
                                             ListViewState.SetHorizontalScroll(lstConnections, nHorizontalScroll)
                                             ListViewState.LockWindowUpdate(IntPtr.Zero)
                                             lstInUpdate = Nothing
                                         End Sub))
            Catch
                If lstInUpdate IsNot Nothing Then
                    Me.Invoke(New UiCallback(Sub()
                                                 lstInUpdate.EndUpdate()
                                                 ListViewState.LockWindowUpdate(IntPtr.Zero)
                                             End Sub))
                End If
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Rearms only after DisplayInfo returns, so refreshes run three seconds apart from the end of
    ''' the previous one. A failure to rearm is ignored, which leaves the timer stopped.
    ''' </summary>
    Private Sub UpdateTimerCallBack(ByVal sender As Object)
        DisplayInfo()
        Try
            m_UpdateTimer.Change(3000, System.Threading.Timeout.Infinite)
        Catch
        End Try
    End Sub

#Region "Context menu handlers"
    ''' <summary>
    ''' Context menu items call the same routines as the toolbar keys, so both paths behave alike.
    ''' </summary>
    Private Sub BackupClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContextBackup.Click
        ContextBackup()
    End Sub

    Private Sub RestoreClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContextRestore.Click
        ContextRestore()
    End Sub

    Private Sub MoveClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContextMove.Click
        ContextMove()
    End Sub

    ''' <summary>
    ''' Refreshes directly on the UI thread without touching the timer, so the timer's own refresh
    ''' still comes on its schedule.
    ''' </summary>
    Private Sub RefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuContextRefresh.Click
        DisplayInfo()
    End Sub
#End Region
End Class
