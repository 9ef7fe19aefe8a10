Imports System.Net
Imports System.Threading
Imports System.Net.Sockets
Imports System.Text

Friend Class frmMain
    ''' <summary>
    ''' Kept for the form's lifetime once the constructor has set its registry path and pointed its
    ''' parent at this form.
    ''' </summary>
    Dim wndState As PersistWindowState
    ''' <summary>
    ''' A System.Timers.Timer raises Elapsed on a worker thread, not the UI thread, so its handler
    ''' must go through Invoke to touch the list view.
    ''' </summary>
    Dim WithEvents tmrWatchman As System.Timers.Timer
    ''' <summary>
    ''' The single UDP socket in use; StartListenUDP closes any previous one before binding a new
    ''' one, and FormClosed closes it at the end.
    ''' </summary>
    Dim netListener As System.Net.Sockets.UdpClient
    ''' <summary>
    ''' Set only after the exit confirmation; while it is False, a close by the user hides the
    ''' window instead.
    ''' </summary>
    Dim NeedToClose As Boolean

    Private Sub frmMain_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' With On Error Resume Next, each clean-up step still runs if an earlier one throws.
        On Error Resume Next
        tmrWatchman.Stop()
        If Not netListener Is Nothing Then netListener.Close()
        Me.TrayIcon.Visible = False
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A user close without confirmation is cancelled and the window hidden, so listening and
        ' checks go on from the tray; other close reasons, or a confirmed exit, fall through to
        ' saving settings.
        If e.CloseReason = CloseReason.UserClosing And Not NeedToClose Then
            e.Cancel = True
            Me.Hide()
            Exit Sub
        End If
        My.Settings.TopMostCheck = tsbPinUnpin.Checked
        Dim tmpSetting As New List(Of String)
        For Each column As ColumnHeader In lvMonitoring.Columns
            ' Each column is stored as index:width:displayIndex and the entries are joined with
            ' commas, e.g. "0:40:0,1:120:2"; the constructor reads them back by position.
            tmpSetting.Add(column.Index & ":" & column.Width & ":" & column.DisplayIndex)
        Next
        My.Settings.ColumnsInfo = Join(tmpSetting.ToArray, ",")
        My.Settings.SplitterPos = splitterMain.SplitterDistance
        My.Settings.Save()
        modMain.frm = Nothing
    End Sub

    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
    End Sub

    Protected Overrides Sub WndProc(ByRef message As System.Windows.Forms.Message)
        ' The SingleInstance message is handled like the tray's Show item, bringing back a hidden
        ' or minimized window; the message still goes on to the base handler.
        If message.Msg = SingleInstance.WM_SHOWFIRSTINSTANCE Then
            Call tsmShow_Click(Nothing, Nothing)
        End If
        MyBase.WndProc(message)
    End Sub


    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        wndState = New PersistWindowState
        wndState.RegistryPath = "SOFTWARE\QuataRo\CollectorsMonitoring\Windowstate"
        wndState.Parent = Me
        ' From here on, a malformed or short ColumnsInfo only skips the failing assignment, and
        ' the rest of start-up, including the listener and the timer, still runs.
        On Error Resume Next
        ' Add any initialization after the InitializeComponent() call.
        Dim aSplit() As String = Split(My.Settings.ColumnsInfo, ",")
        Dim vSplit() As String
        For Each column As ColumnHeader In lvMonitoring.Columns
            ' Entries are matched by position, so entry n must describe column n; vSplit(1) is the
            ' width and vSplit(2) the display index, both converted implicitly from text.
            vSplit = aSplit(column.Index).Split(":")
            column.Width = vSplit(1)
            column.DisplayIndex = vSplit(2)
        Next
        splitterMain.SplitterDistance = My.Settings.SplitterPos
        ' Calling the click handler directly applies the button's current checked state to
        ' TopMost.
        Call tsbPinUnpin_Click(Nothing, Nothing)
        ' The shared dictionary must exist before listening starts, because the first datagram's
        ' callback locks it and fills it.
        modMain.CollectorInstances = New Dictionary(Of String, CollectorInstance)
        Call StartListenUDP()
        tmrWatchman = New System.Timers.Timer(1000)
        tmrWatchman.Start()

    End Sub

    ''' <summary>
    ''' Runs for each datagram on an I/O thread. It ends the pending receive, re-arms the next one
    ''' at once, then decodes the bytes and passes the text to ParseDataStream; any exception is
    ''' swallowed, and that ends the receive loop for that client.
    ''' </summary>
    Private Sub OnReceiveUDP(ByVal ar As IAsyncResult)
        Dim remoteEndPoint As IPEndPoint = Nothing
        Dim state As UDPState = DirectCast(ar.AsyncState, UDPState)
        Try
            'udp.EndReceive(ar) actually gives us the data. 
            'Note that we pass our IPEndPoint by reference
            Dim receivedBytes As Byte()

            SyncLock state.UdpClient
                ' If the client's socket is already gone, for example after StartListenUDP or
                ' FormClosed closed it, the callback returns without re-arming.
                If state.UdpClient.Client Is Nothing Then Exit Sub
                receivedBytes = state.UdpClient.EndReceive(ar, remoteEndPoint)
            End SyncLock
            'Begin listening for datagrams once again. 
            'This will return immediately since the method is meant to be asynchronous. 
            'When new data arrives, it will arrive in a separate thread, 
            'which is why you have to call Control.Invoke if you update the UI
            state.UdpClient.BeginReceive(AddressOf OnReceiveUDP, state)

            ' Encoding.Default is the machine's default encoding, so senders must encode non-ASCII
            ' text the same way.
            Dim strStream As String = Encoding.Default.GetString(receivedBytes)
            Call Me.ParseDataStream(strStream, remoteEndPoint)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Each datagram becomes a new CollectorInstance that replaces the stored one under the same
    ''' ItemKey. The four notify flags are carried over so the watchman does not log the same alert
    ''' or recovery again; the list view row is then created or updated on the UI thread.
    ''' </summary>
    Public Sub ParseDataStream(ByRef szData As String, ByVal RemoteIP As IPEndPoint)
        Dim tmpInstance As New CollectorInstance(szData, RemoteIP)
        SyncLock modMain.CollectorInstances
        If modMain.CollectorInstances.ContainsKey(tmpInstance.ItemKey) Then
            With modMain.CollectorInstances(tmpInstance.ItemKey)
                tmpInstance.IsAliveNotifyState = .IsAliveNotifyState
                tmpInstance.IsDatasourceOfflineNotifyState = .IsDatasourceOfflineNotifyState
                tmpInstance.IsNoCallsNotifyState = .IsNoCallsNotifyState
                tmpInstance.IsSQLOfflineNotifyState = .IsSQLOfflineNotifyState
            End With
            ' Remove followed by Add replaces the entry, because Add alone throws on a duplicate
            ' key.
            modMain.CollectorInstances.Remove(tmpInstance.ItemKey)
        End If
        modMain.CollectorInstances.Add(tmpInstance.ItemKey, tmpInstance)
        End SyncLock

        ' Only the cross-thread path updates the view; calls from the receive callback arrive on a
        ' worker thread, so InvokeRequired is true there.
        If lvMonitoring.InvokeRequired = True Then
            Me.Invoke(Sub()
                          Dim CurrName As String
                          CurrName = If(lvMonitoring.SelectedItems.Count = 0, "", lvMonitoring.SelectedItems(0).Name)
                          If Not lvMonitoring.Items.ContainsKey(tmpInstance.ItemKey) Then
                              ' A new row gets the key as its Name and a running number as its
                              ' first-column text, e.g. the fourth collector shows "4", with image
                              ' index 0.
                              Dim tmpItem As ListViewItem = lvMonitoring.Items.Add(tmpInstance.ItemKey, (lvMonitoring.Items.Count + 1).ToString, 0)
                              If CurrName = tmpItem.Name Then tmpItem.Selected = True
                              tmpItem = Nothing
                          End If
                          With lvMonitoring.Items(tmpInstance.ItemKey)
                              ' UpdateSubItem appends missing subitems, so on a new row they are
                              ' added in this order: Host, ConfigName, WorkDate, PortState,
                              ' DBState, LastCallDate.
                              Call UpdateSubItem(lvMonitoring.Items(tmpInstance.ItemKey), "Host", tmpInstance.IPAddress)
                              Call UpdateSubItem(lvMonitoring.Items(tmpInstance.ItemKey), "ConfigName", tmpInstance.ConfigName)
                              Call UpdateSubItem(lvMonitoring.Items(tmpInstance.ItemKey), "WorkDate", tmpInstance.LastPing.ToString)
                              Call UpdateSubItem(lvMonitoring.Items(tmpInstance.ItemKey), "PortState", tmpInstance.PortState.ToString)
                              Call UpdateSubItem(lvMonitoring.Items(tmpInstance.ItemKey), "DBState", tmpInstance.SQLServerState.ToString)
                              ' A LastCallDate equal to Nothing, which is DateTime.MinValue, is
                              ' shown as the NEVER resource text.
                              Call UpdateSubItem(lvMonitoring.Items(tmpInstance.ItemKey), "LastCallDate", If(tmpInstance.LastCallDate = Nothing, My.Resources.CollectorsMonitoring.NEVER, tmpInstance.LastCallDate.ToString))
                          End With
                      End Sub)
        End If

    End Sub
    ''' <summary>
    ''' Adds a named subitem the first time a key is seen and rewrites its text after that; subitems
    ''' sit by position, so the order of first calls decides which column each one falls under.
    ''' </summary>
    Sub UpdateSubItem(ByVal lvItem As ListViewItem, ByVal ColKey As String, ByVal Value As String)
        If Not lvItem.SubItems.ContainsKey(ColKey) Then
            lvItem.SubItems.Add(New ListViewItem.ListViewSubItem(lvItem, Value) With {.Name = ColKey})
        Else
            lvItem.SubItems.Item(ColKey).Text = Value
        End If

    End Sub
    ''' <summary>
    ''' Once a second, this reapplies the UI culture, then checks each collector against four
    ''' conditions. The notify flags work as edge detectors: a flag turns True with one alert
    ''' message and back to False with one recovery message, so steady states log nothing.
    ''' </summary>
    Private Sub tmrWatchman_ThatTime() Handles tmrWatchman.Elapsed
        Try
            Using regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\QuataRo\\Obneren\\Culture")
                ' A missing key leaves regKey as Nothing, and the caught exception leaves the
                ' culture unchanged; a key with no default value falls back to the given culture
                ' name.
                Dim strCulture = regKey.GetValue("", "ru").ToString
                My.Application.ChangeUICulture(strCulture)
            End Using
        Catch
        End Try
        ' Holding the lock keeps ParseDataStream from replacing entries during the pass; that
        ' method waits at its own SyncLock until the pass ends.
        SyncLock modMain.CollectorInstances
        For Each CollectorInstance As CollectorInstance In modMain.CollectorInstances.Values
            ' Example: a LastPing 3 minutes 30 seconds ago gives TotalMinutes 3.5, which is over
            ' 3, so the missing-module alert is logged once; the next ping within 3 minutes logs
            ' the recovery.
            If (Date.Now - CollectorInstance.LastPing).TotalMinutes > 3 Then
                If CollectorInstance.IsAliveNotifyState = False Then
                    CollectorInstance.IsAliveNotifyState = True
                    AddLog(String.Format(My.Resources.CollectorsMonitoring.NOMODULE, CollectorInstance.ItemKey))
                End If
            Else
                If CollectorInstance.IsAliveNotifyState = True Then
                    CollectorInstance.IsAliveNotifyState = False
                    AddLog(String.Format(My.Resources.CollectorsMonitoring.MODULERESTORE, CollectorInstance.ItemKey))
                End If
            End If

            ' Only the Closed state counts as down; any other state value is treated as restored.
            If CollectorInstance.PortState = CollectorInstance.EnumDataSourceConnectionState.Closed Then
                If CollectorInstance.IsDatasourceOfflineNotifyState = False Then
                    CollectorInstance.IsDatasourceOfflineNotifyState = True
                    AddLog(String.Format(My.Resources.CollectorsMonitoring.NODATASOURCE, CollectorInstance.ItemKey))
                End If
            Else
                If CollectorInstance.IsDatasourceOfflineNotifyState = True Then
                    CollectorInstance.IsDatasourceOfflineNotifyState = False
                    AddLog(String.Format(My.Resources.CollectorsMonitoring.DATASOURCERESTORE, CollectorInstance.ItemKey))
                End If
            End If
            If CollectorInstance.SQLServerState = CollectorInstance.EnumSQLConnectionState.Closed Then

                If CollectorInstance.IsSQLOfflineNotifyState = False Then
                    CollectorInstance.IsSQLOfflineNotifyState = True
                    AddLog(String.Format(My.Resources.CollectorsMonitoring.NOSQLSERVER, CollectorInstance.ItemKey))
                End If
            Else
                If CollectorInstance.IsSQLOfflineNotifyState = True Then
                    CollectorInstance.IsSQLOfflineNotifyState = False
                    AddLog(String.Format(My.Resources.CollectorsMonitoring.SQLSERVERRESTORE, CollectorInstance.ItemKey))
                End If
            End If
            ' If LastCallDate is DateTime.MinValue, the difference is huge, so the no-calls alert
            ' fires on the first pass.
            If (Date.Now - CollectorInstance.LastCallDate).TotalMinutes > 30 Then
                If CollectorInstance.IsNoCallsNotifyState = False Then
                    CollectorInstance.IsNoCallsNotifyState = True
                    AddLog(String.Format(My.Resources.CollectorsMonitoring.NOCALLS, CollectorInstance.ItemKey))
                End If
            Else
                If CollectorInstance.IsNoCallsNotifyState = True Then
                    CollectorInstance.IsNoCallsNotifyState = False
                    AddLog(String.Format(My.Resources.CollectorsMonitoring.CALLSRESTORE, CollectorInstance.ItemKey))
                End If
            End If
            ' A row is black when all four flags are clear and red if any alert is active; the Try
            ' absorbs failures such as a key with no row yet.
            Try
                Me.Invoke(Sub()
                              If CollectorInstance.IsAliveNotifyState = False AndAlso
                                  CollectorInstance.IsDatasourceOfflineNotifyState = False AndAlso
                                  CollectorInstance.IsNoCallsNotifyState = False AndAlso
                                  CollectorInstance.IsSQLOfflineNotifyState = False Then

                                  lvMonitoring.Items.Item(CollectorInstance.ItemKey).ForeColor = Color.Black
                              Else
                                  lvMonitoring.Items.Item(CollectorInstance.ItemKey).ForeColor = Color.Red
                              End If
                          End Sub)
            Catch ex As Exception
            End Try
        Next
        End SyncLock
    End Sub
    ''' <summary>
    ''' Binds on all local addresses at the configured port and starts the first asynchronous
    ''' receive, which OnReceiveUDP keeps going. If binding fails, a message shows the port and
    ''' netListener keeps the old, closed client.
    ''' </summary>
    Private Sub StartListenUDP()
        If Not netListener Is Nothing Then netListener.Close()
        Dim RemoteEndPoint As IPEndPoint = New IPEndPoint(System.Net.IPAddress.Any, My.Settings.PortNumber)
        Try
            netListener = New UdpClient(RemoteEndPoint)
            Dim state As UDPState = New UDPState()
            state.UdpClient = netListener
            state.RemoteEndPoint = RemoteEndPoint
            netListener.BeginReceive(AddressOf OnReceiveUDP, state)
        Catch ex As Exception
            MsgBox(String.Format(My.Resources.CollectorsMonitoring.CANNOTOPENPORT, My.Settings.PortNumber))
        End Try
    End Sub

    Private Sub TrayIcon_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrayIcon.MouseDoubleClick
        Me.Show()
    End Sub
    ''' <summary>
    ''' Prefixes the current time and appends the line to both the on-screen log and a file under
    ''' the user's application data folder; each part has its own Try, so a failure in one does not
    ''' stop the other.
    ''' </summary>
    Sub AddLog(ByVal Text As String)

        Dim newText As String = String.Format("{0}: {1}" & vbNewLine, Now, Text)
        Try
        Me.Invoke(Sub()

                      Threading.Monitor.Enter(txtLog)
                      ' Above 30000 characters the first 10000 are cut, e.g. 30500 becomes 20500,
                      ' before the new line is appended.
                      If txtLog.TextLength > 30000 Then
                          With txtLog
                              .SelectionStart = 0
                              .SelectionLength = 10000

                              .SelectedText = String.Empty
                              .SelectionStart = txtLog.TextLength
                          End With
                      End If
                      txtLog.AppendText(newText)
                      Threading.Monitor.Exit(txtLog)
                  End Sub)
        Catch
        End Try
        Try
        Dim TargetDir As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "QuataRo\Obneren\Logs\")
        If Not IO.Directory.Exists(TargetDir) Then IO.Directory.CreateDirectory(TargetDir)
        ' AppendAllText creates the file when needed and opens and closes it for each line.
        IO.File.AppendAllText(IO.Path.Combine(TargetDir, "CollectorsMonitor.log"), newText)
        Catch
        End Try
    End Sub


    Private Sub tsbPinUnpin_Click(sender As Object, e As EventArgs) Handles tsbPinUnpin.Click
        Me.TopMost = tsbPinUnpin.Checked
    End Sub

    Private Sub tsbExit_Click(sender As Object, e As EventArgs) Handles tsbExit.Click, tsmExit.Click
        ' TopMost is turned off while the confirmation is open, so the box cannot sit behind this
        ' window, then restored; Yes sets NeedToClose, so FormClosing lets the close through.
        Me.TopMost = False
        If MessageBox.Show(My.Resources.CollectorsMonitoring.CLOSEWARNING, "Obneren", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
            NeedToClose = True
            Me.Close()
        End If
        Me.TopMost = tsbPinUnpin.Checked
    End Sub

    Private Sub tsbHelp_Click(sender As Object, e As EventArgs) Handles tsbHelp.Click
        ' A missing help file or failed launch is ignored.
        On Error Resume Next
        Process.Start(IO.Path.Combine(My.Application.Info.DirectoryPath, "Obneren.chm"))
    End Sub

    Private Sub tsbSettings_Click(sender As Object, e As EventArgs) Handles tsbSettings.Click
        Me.TopMost = False
        Dim frm As New frmSettings
        If frm.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Rebuilding the listener picks up a changed PortNumber; StartListenUDP closes the old
            ' socket first.
            Call StartListenUDP()
        End If
        Me.TopMost = tsbPinUnpin.Checked
    End Sub

    Private Sub tsmShow_Click(sender As Object, e As EventArgs) Handles tsmShow.Click
        Me.Show()
        ' Show alone does not restore a minimized window, so the state is set back to Normal.
        If Me.WindowState = FormWindowState.Minimized Then Me.WindowState = FormWindowState.Normal
    End Sub


End Class
