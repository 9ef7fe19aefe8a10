' Shows the most recent calls of one instance, read from a SQL Server calls table with subscriber
' names joined in, as a Windows Forms user control exposed to COM. The host calls Init with the
' settings object, which supplies the connection string, and then Show with a key naming the
' instance; Show checks the watcher service, starts loading and restores the list layout. Loading
' runs on a one-shot thread-pool timer: the first pass fetches the newest 500 calls, and each
' later pass, started 2 seconds after the previous one ends, fetches only IDs above _lastCallId.
' Results reach the list through Invoke, and the list is trimmed once it passes 500 rows. Search
' filters and highlights rows, and the toolbar "REFRESH" key restarts loading from scratch.
Option Strict On
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.Windows.Forms
Imports System.Threading
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing
Imports System.ServiceProcess
Imports BrightIdeasSoftware
Imports System.IO

<ComClass(ObserversLastCalls.ClassId, ObserversLastCalls.InterfaceId, ObserversLastCalls.EventsId)> _
Public Class ObserversLastCalls

    Public Sub New()
        ' The control calls OnCreateControl itself at the end of construction.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.OnCreateControl()
    End Sub

    ''' <summary>
    ''' These GUIDs identify the class, its interface and its event interface to the ComClass
    ''' attribute, so COM clients see the same identity on every registration.
    ''' </summary>
    Public Const ClassId As String = "d6fbc938-5c29-42df-a6bf-cfc3f84fa087"
    Public Const InterfaceId As String = "9e1725ee-30c6-4b38-8ffc-21e8605bfc65"
    Public Const EventsId As String = "0796e173-e808-49ae-b468-54fa02896f3a"

    <ComRegisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ' COM registration calls this when the assembly is registered, and
        ' ComRegistration.RegisterControl does the work for the control type.
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    Public Event Click()
    Public Event DblClick()


    Private Sub ObserversLastCalls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Click and DblClick are re-raised as parameterless events, which COM event sinks can
        ' receive.
        RaiseEvent Click()
    End Sub

    Private Sub ObserversLastCalls_DblClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DblClick()
    End Sub

    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

    Public Property ForegroundColor() As Integer
        Get
            ' COM callers pass colors as integers, so the getter converts the .NET Color to an OLE
            ' color value and the setter converts back.
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            ' The getter always returns Nothing, so no background image is ever exposed.
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not (value Is Nothing) Then
                ' A message is shown only for a non-null image, and the base image is cleared in
                ' both cases.
                MsgBox(My.Resources.BACKGROUND_IMAGE_ERR, MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub ObserversLastCalls_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When the control is entered, focus is handed to its first child control through
        ' AxFocusHost.FocusFirstControl.
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <System.Security.Permissions.SecurityPermission( _
    System.Security.Permissions.SecurityAction.LinkDemand, _
    Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = 7 Then ' WM_SETFOCUS
            ' Enter is raised by hand when the control's window gets focus.
            OnEnter(New EventArgs)
        ElseIf m.Msg = 528 AndAlso (m.WParam.ToInt32() = 513 OrElse m.WParam.ToInt32() = 516) Then ' WM_PARENTNOTIFY with WM_LBUTTONDOWN or WM_RBUTTONDOWN
            ' A mouse click on a child raises Enter only if focus was outside the control, so
            ' clicks inside an already focused control do not raise it again.
            If Not Me.ContainsFocus Then
                OnEnter(New EventArgs)
            End If
        ElseIf m.Msg = 2 AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then ' WM_DESTROY
            ' When the window is destroyed, the control disposes itself, and the IsDisposed and
            ' Disposing checks keep Dispose from running twice.
            Dispose()
        End If
        ' Every message, handled or not, still goes to the base WndProc.
        MyBase.WndProc(m)
    End Sub

    Private Sub ObserversLastCalls_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        ' The removed child control is passed to AxFocusHost.HookFocusEvents together with
        ' OnControlLeave.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf OnControlLeave)
    End Sub

    Friend Sub OnControlLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Since this is possibly a recursive event (progressive), make sure we've still lost focus
        If Me.ContainsFocus Then
            Return
        End If
        ' Leave is raised first, and Validating and Validated run only when CausesValidation is
        ' set.
        OnLeave(e)
        If Me.CausesValidation Then
            Dim ce As New System.ComponentModel.CancelEventArgs
            OnValidating(ce)
            If ce.Cancel AndAlso Not ActiveControl Is Nothing Then     ' If we cancel, then give the focus to the control that was cancelled
                ActiveControl.Focus()
            Else
                ' Validated runs when validation was not cancelled, or when it was cancelled but
                ' there is no active control to return focus to.
                OnValidated(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' _lastCallId holds the highest call ID already loaded, and zero means the next load is a full
    ''' reload.
    ''' </summary>
    Private _settings As tsSettingsModule.SetupSettings
    Private _connectionString As String
    Private _commonFolder As String
    Private _lastCallId As Long = 0
    Private _maxSize As Long = 640000
    Public Sub Init(ByVal pSettings As Object)
        Try
            ' Any failure here is swallowed and leaves the fields unset, so a failed cast or a
            ' missing "CDRS" option shows up only later, when loading fails to connect.
            _settings = CType(pSettings, tsSettingsModule.SetupSettings)
            _connectionString = CStr(_settings.GetOption("CDRS"))
            _commonFolder = ObnerenCommonPath.GetObnerenCommonFolder
        Catch
        End Try
    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean
        ItemClick = False
    End Function


    Private _popupKey As String
    Public Function PopupMenu(ByVal Key As String) As Boolean
        _popupKey = Key
        Select Case Key
            Case Else
                PopupMenu = False
        End Select
    End Function

    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' Keys are compared in upper case, so "refresh" and "Refresh" both match, and True is
        ' returned only for a key that was handled.
        Select Case UCase(Key)
            Case "REFRESH"
                RefreshCalls(False)
            Case Else
                Return False
        End Select
        Return True
    End Function

    Public Function TreeAfterLabelEdit(ByVal Key As String, ByRef Cancel As Integer, ByVal NewString As String) As Boolean
        TreeAfterLabelEdit = False
    End Function

    Public Function TreeBeforeLabelEdit(ByVal Key As String, ByVal Cancel As String) As Boolean
        TreeBeforeLabelEdit = False
    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Keys beginning with "TSLICENSE" return True, and any other key returns the default value
        ' False.
        If Key Like "TSLICENSE*" Then CanProcess = True
    End Function


    Public Function CanHide() As Boolean
        CanHide = True
    End Function

    Private _instanceName As String
    Private _instanceId As Integer
    Public Function Show(ByVal Key As String) As Boolean
        Try
            WarningBanner.Hide()
            ' The instance name is everything after the first colon, so "X:Main" gives "Main"; a
            ' key with no colon gives IndexOf -1, and the whole key is used.
            _instanceName = Key.Substring(Key.IndexOf(":") + 1)  'инстанция
            _instanceId = GetInstanceId(_instanceName)
            CheckWatcherService()
            Dim pSettings As tsSettingsModule.SetupSettings
            pSettings = Me._settings
            RefreshCalls(False)
            RestoreListState()
            pSettings = Nothing
        Catch ex As Exception
            ' Any exception from these steps is shown to the user, and Show still returns True.
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function


    Public Sub StartSearch(ByVal SearchString As String)
        SearchForText(lstLastCalls, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

    Private Sub SaveListState()
        Dim state As New ListViewState
        ' The list layout is saved under an empty key, which is the same key RestoreListState
        ' reads.
        state.SaveObjectListViewState(lstLastCalls, String.Empty)
        state = Nothing
    End Sub

    Private Sub RestoreListState()
        Try
            ' A failure to restore the saved layout is ignored, and the list keeps its current
            ' layout.
            ListViewState.RestoreObjectListViewState(lstLastCalls, String.Empty)
        Catch
        End Try
    End Sub


#Region " SearchForText - restores the normal search behaviour"


    Private Sub SearchForText(ByVal olv As BrightIdeasSoftware.ObjectListView, ByVal txt As String)
        FilterListView(olv, txt, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    Private Sub FilterListView(ByVal olv As BrightIdeasSoftware.ObjectListView, ByVal txt As String, ByVal comparison As StringComparison)
        Dim filter As TextMatchFilter = Nothing
        ' Null or empty text leaves the filter as Nothing, which removes the highlighting and the
        ' model filter, so every row is shown again.
        If Not String.IsNullOrEmpty(txt) Then
            filter = New TextMatchFilter(olv, txt, comparison)
        End If
        If filter Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            olv.DefaultRenderer = New HighlightTextRenderer(filter)
            olv.DefaultRenderer = New HighlightTextRenderer With {.Filter = filter, .UseGdiTextRendering = False}
        End If
        ' If column 0 has its own HighlightTextRenderer, it gets the same filter so that its
        ' highlighting matches the other columns.
        Dim highlightingRenderer As HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, HighlightTextRenderer)
        If highlightingRenderer IsNot Nothing Then
            highlightingRenderer.Filter = filter
        End If
        ' ModelFilter hides rows that do not match the text, using the comparison passed in;
        ' SearchForText passes a current-culture, case-insensitive comparison.
        olv.ModelFilter = filter
    End Sub

#End Region


#Region "Display control functions"
    Private _loadTimer As System.Threading.Timer

    Private Sub RefreshCalls(ByVal reverseOrder As Boolean)
        ' A timer left from an earlier refresh is disposed before a new one is created.
        If Me._loadTimer IsNot Nothing Then Me._loadTimer.Dispose()
        picLoading.Visible = True
        lstLastCalls.ClearObjects()
        ' Setting _lastCallId to zero makes the next LoadCalls fetch the newest 500 calls instead
        ' of only newer ones.
        Me._lastCallId = 0
        ' A due time of 0 with an infinite period fires LoadCalls once at once on a thread-pool
        ' thread, and LoadCalls schedules the next run itself.
        Me._loadTimer = New System.Threading.Timer(AddressOf LoadCalls, Nothing, 0, Timeout.Infinite)
    End Sub

    Private Shared Function GetInstanceId(ByVal ins As String) As Integer
        Try
            Dim configPath As String = Path.Combine(ObnerenCommonPath.GetObnerenCommonFolder, "Config")
            Dim configFile As String = Path.Combine(configPath, ins & ".xml")

            Dim xmlDoc As New XmlDocument
            ' With XmlResolver set to Nothing, no external resources such as DTDs are resolved
            ' while the file is loaded.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(configFile)
            ' The instance ID is read from the InstanceId attribute of the root "Instance" element
            ' in Config\<instance>.xml under the common folder.
            Dim instanceNode As XmlNode = xmlDoc.SelectSingleNode("Instance")
            Return CType(instanceNode.Attributes("InstanceId").Value, Integer)
        Catch
            ' Nothing converts to 0 for an Integer, so a missing file, a missing node or a
            ' non-numeric value all give instance ID 0.
            Return Nothing
        End Try
    End Function

    Private Sub CheckWatcherService()
        Dim strMsg As String
        ' The banner is hidden only when the instance's watcher service is running; Stopped shows
        ' one warning text, and any other status shows another.
        Select Case ServiceManager.GetServiceStatus("Telbebex_TS_watcher_" & Me._instanceName)
            Case ServiceControllerStatus.Running
                strMsg = ResourceStrings.GetText195()
                WarningBanner.Hide()
            Case ServiceControllerStatus.Stopped
                strMsg = ResourceStrings.GetText196()
                WarningBanner.Show(strMsg)
            Case Else
                strMsg = ResourceStrings.GetText194()
                WarningBanner.Show(strMsg)
        End Select
    End Sub

#End Region

    Private Sub WarningBanner_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles WarningBanner.LinkClicked
        Dim link As String = e.Link.LinkData.ToString
        ' Each banner link carries a LinkData key: two of them select settings nodes built from
        ' the instance name, and the third starts the watcher service.
        If link = "CONFIG_TS" Then
            Me._settings.SelectNode("1_100_3000_1_" & Me._instanceName)                   ' select node
        ElseIf link = "CONFIG_WATCHER" Then
            Me._settings.SelectNode("100_3000_2_" & Me._instanceName)             ' select node
        ElseIf link = "REFRESH_SERVICE_STATUS" Then
            ServiceManager.StartServiceByName("Telbebex_TS_watcher_" & Me._instanceName)       'запускаем службу
            ' The status is not checked straight away; tmrRefreshProfile checks it later, which
            ' gives the service time to start.
            Me.tmrRefreshProfile.Start()
        End If
    End Sub

    ''' <summary>
    ''' CallInfo is the row model for the list, and its properties match the columns selected by the
    ''' queries in LoadCalls.
    ''' </summary>
    Friend Class CallInfo
        Public Property ID() As Long
        Public Property CallDateTime() As Nullable(Of DateTime)
        Public Property NumberA() As String
        Public Property NumberB() As String
        Public Property CallDuration() As Integer
        Public Property Cost() As Decimal
        Public Property FromAbonent() As String
        Public Property ToAbonent() As String
        Public Property FromTelephone() As String
        Public Property ToTelephone() As String
    End Class

    Private Sub tmrRefreshProfile_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrRefreshProfile.Tick
        ' Stopping the timer first makes each Start give exactly one status check.
        Me.tmrRefreshProfile.Stop()
        CheckWatcherService()
    End Sub

    Private Sub LoadCalls(ByVal state As Object)
        ' {0} is the collation applied when prefix plus number is compared with the call numbers,
        ' {1} is the row limit, and the LEFT JOINs keep calls that have no matching telephone,
        ' leaving their subscriber names null.
        Const SELECT_LAST_CALLS As String = _
"SELECT TOP({1}) ct.ID, ct.CallDateTime, ct.NumberA, ct.NumberB, ct.CallDuration, ct.Cost, abA.NAME as FromAbonent, abB.NAME as ToAbonent, ct.FromTelephone, ct.ToTelephone" & vbCrLf & _
            "    FROM tsCalls ct WITH(NOLOCK)" & vbCrLf & _
            "     LEFT JOIN tsTelephones aA WITH(NOLOCK) ON aA.Prefix + aA.Number = ct.NumberA COLLATE {0}" & vbCrLf & _
            "      LEFT JOIN tsAbonents abA WITH(NOLOCK) ON abA.ID = aA.AbonentID" & vbCrLf & _
            "     LEFT JOIN tsTelephones aB WITH(NOLOCK) ON aB.Prefix + aB.Number = ct.NumberB COLLATE {0}" & vbCrLf & _
            "      LEFT JOIN tsAbonents abB WITH(NOLOCK) ON abB.ID = aB.AbonentID" & vbCrLf & _
            " ORDER BY ct.ID DESC"

        ' This form adds "ct.ID > {2}", so only calls newer than the last loaded ID are returned,
        ' up to {1} rows.
        Const SELECT_LAST_CALLS_WITH_LAST_ID As String = _
"SELECT TOP({1}) ct.ID, ct.CallDateTime, ct.NumberA, ct.NumberB, ct.CallDuration, ct.Cost, abA.NAME as FromAbonent, abB.NAME as ToAbonent, ct.FromTelephone, ct.ToTelephone" & vbCrLf & _
            "    FROM tsCalls ct WITH(NOLOCK)" & vbCrLf & _
            "     LEFT JOIN tsTelephones aA WITH(NOLOCK) ON aA.Prefix + aA.Number = ct.NumberA COLLATE {0}" & vbCrLf & _
            "      LEFT JOIN tsAbonents abA WITH(NOLOCK) ON abA.ID = aA.AbonentID" & vbCrLf & _
            "     LEFT JOIN tsTelephones aB WITH(NOLOCK) ON aB.Prefix + aB.Number = ct.NumberB COLLATE {0}" & vbCrLf & _
            "      LEFT JOIN tsAbonents abB WITH(NOLOCK) ON abB.ID = aB.AbonentID" & vbCrLf & _
            "    WHERE ct.ID > {2}" & vbCrLf & _
            " ORDER BY ct.ID DESC"

        Dim bIsMostRecentCallSelected As Boolean = False
        Dim lstCalls As New List(Of CallInfo)

        Using cnCallsDB As New SqlConnection(_connectionString)
            Try
                cnCallsDB.Open()
                Dim strSQL As String = String.Empty
                ' With _lastCallId at zero, the full query runs; otherwise only newer calls are
                ' fetched.
                If _lastCallId = 0 Then
                    strSQL = String.Format(SELECT_LAST_CALLS, "DATABASE_DEFAULT", 500)
                Else
                    strSQL = String.Format(SELECT_LAST_CALLS_WITH_LAST_ID, "DATABASE_DEFAULT", 500, _lastCallId)
                End If

                Using cmdSelect As New SqlCommand(strSQL, cnCallsDB)
                    Using drCalls As SqlDataReader = cmdSelect.ExecuteReader
                        If _lastCallId <> 0 Then
                            ' Add calls. They too arrive highest ID first, so each is inserted at
                            ' index 0 and _lastCallId keeps the highest ID of the batch.
                            While drCalls.Read
                                Dim ci As New CallInfo(drCalls)
                                lstCalls.Insert(0, ci)
                                _lastCallId = Math.Max(_lastCallId, ci.ID)
                            End While
                        Else
                            ' Insert calls
                            While drCalls.Read
                                Dim ci As New CallInfo(drCalls)
                                ' The rows arrive in ID DESC order, so the first row carries the
                                ' highest ID and becomes _lastCallId; inserting each row at index
                                ' 0 leaves lstCalls in ascending ID order.
                                If _lastCallId = 0 Then _lastCallId = ci.ID
                                lstCalls.Insert(0, ci)
                            End While
                        End If
                    End Using
                End Using

                ' Watch if most recent call added is visible
                If lstCalls.Count > 0 Then
                    Me.Invoke(Sub()
                                  ' Before adding, the code records whether the last row, which is
                                  ' the newest call, is selected. With an empty list and no
                                  ' selection, -1 equals -1, so the newest call gets selected
                                  ' after the first load.
                                  bIsMostRecentCallSelected = lstLastCalls.SelectedIndex = lstLastCalls.Items.Count - 1
                                  lstLastCalls.BeginUpdate()
                                  lstLastCalls.AddObjects(lstCalls)

                                  ' For example, with 500 rows present and 3 new calls added,
                                  ' there are 503 rows, and the loop takes the first 4 objects
                                  ' from Objects, lstCalls.Count + 1, before it exits.
                                  If lstLastCalls.Items.Count > 500 Then
                                      ' optimize memory and screen
                                      Dim lstCallsToFree As New List(Of CallInfo)
                                      Dim i As Integer = 0
                                      For Each cl As CallInfo In lstLastCalls.Objects
                                          lstCallsToFree.Add(cl)
                                          i += 1
                                          If i > lstCalls.Count Then Exit For
                                      Next
                                      lstLastCalls.RemoveObjects(lstCallsToFree)
                                  End If
                                  ' When the newest row was selected before the update, the
                                  ' selection and scroll position follow the new last row.
                                  If bIsMostRecentCallSelected Then
                                      lstLastCalls.EnsureVisible(lstLastCalls.Items.Count - 1)
                                      lstLastCalls.SelectedIndex = lstLastCalls.Items.Count - 1
                                  End If
                                  lstLastCalls.EndUpdate()
                              End Sub)
                End If
            Catch ex As Exception
            End Try
        End Using

        ' Any exception in loading is swallowed, but the loading picture is still hidden through
        ' Invoke, because this method runs off the UI thread.
        Me.Invoke(Sub()
                      picLoading.Visible = False
                  End Sub)

        ' The next load is scheduled 2 seconds after this one finishes, so loads never overlap,
        ' even when a query is slow.
        _loadTimer.Change(2000, Timeout.Infinite)

    End Sub
End Class
