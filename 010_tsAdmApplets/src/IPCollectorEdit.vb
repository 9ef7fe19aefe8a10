' A COM-registered Windows Forms user control that edits the IP collector service's settings
' inside a host settings tree. The host calls Init first, which stores the settings object that
' Show, DisplayDatabaseInfo and the link handlers depend on; CanProcess, Show, ToolbarPressed and
' the other Key-based functions then route host requests to the control. Saving loads Config.xml
' from the common folder, overlays the form's values, writes the file back and sends a command to
' the service. WndProc, HandleFocusLeave and AxFocusHost together translate the host's window
' messages into the control's Enter, Leave and validation events.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml
Imports IPCollector

<ComClass(IPCollectorEdit.ClassId, IPCollectorEdit.InterfaceId, IPCollectorEdit.EventsId)> _
Partial Public Class IPCollectorEdit

    ''' <summary>
    ''' The three GUIDs passed to ComClass fix the COM identities of the class, its interface and
    ''' its event interface.
    ''' </summary>
    Public Const ClassId As String = "3eda6a88-e5d8-491e-bf60-3ce2e820b843"
    Public Const InterfaceId As String = "8a829e9f-a92c-4705-8694-9f32bef20874"
    Public Const EventsId As String = "a1e387cc-1ef7-4193-a1f7-c633370ca40a"

    ''' <summary>
    ''' Obtained from the Object passed to Init; every call to GetOption, AddButton, AddTreeSubitem
    ''' and SelectNode goes through it.
    ''' </summary>
    Private _settings As tsSettingsModule.SetupSettings
    Private _connectionString As String
    ''' <summary>
    ''' Set by any edit on the form or an accepted SQL dialog, and cleared only after Config.xml is
    ''' written successfully.
    ''' </summary>
    Private _ckHasChanged As Boolean = False
    ''' <summary>
    ''' The database connection that SaveAppletSettings writes into the config and that the SQL
    ''' login dialog edits.
    ''' </summary>
    Private _sc As System.Data.SqlClient.SqlConnectionStringBuilder
    Private _ContextMenuKey As String

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        Me.OnCreateControl()
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ' Called at COM registration and unregistration of the assembly so the type is registered
        ' or removed as a control.
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    ''' <summary>
    ''' Parameterless events replace the base Click with EventArgs, and each base event below is
    ''' re-raised through them.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    Private Sub IPCollectorEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub
    Private Sub IPCollectorEdit_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Visible and Enabled only forward to the base control.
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
    ''' Exposes colours as OLE colour integers, converting to and from System.Drawing.Color through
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
    ''' The getter always returns Nothing, and the setter clears the base image whatever it
    ''' receives, showing a message only for a non-null image.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value Is Nothing = False Then
                MsgBox("Not supported", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
    Private Sub IPCollectorEdit_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' WM_SETFOCUS raises Enter straight away.
        If m.Msg = &H7 Then
            Me.OnEnter(New EventArgs())
        Else
            ' WM_PARENTNOTIFY carrying a left or right button-down raises Enter only when focus is
            ' not already inside, so clicking a child does not raise it twice.
            If m.Msg = &H210 Then
                If m.WParam.ToInt32() = &H201 OrElse m.WParam.ToInt32() = &H204 Then
                    If Not Me.ContainsFocus Then
                        Me.OnEnter(New EventArgs())
                    End If
                End If
            Else
                If m.Msg = &H2 Then
                    'WM_DESTROY
                    If Me.IsDisposed = False AndAlso Me.Disposing = False Then
                        Dispose()
                    End If
                End If
            End If
        End If
        ' Every message, handled above or not, still reaches the base procedure.
        MyBase.WndProc(m)
    End Sub
    Private Sub IPCollectorEdit_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added gets HandleFocusLeave attached, so the control can see when focus
        ' leaves the whole control and not just one child.
        AxFocusHost.HookFocusEvents(e.Control, New EventHandler(AddressOf HandleFocusLeave))
    End Sub
    ''' <summary>
    ''' Does nothing while focus stays inside the control. Otherwise it raises Leave, then, if
    ''' CausesValidation is set, Validating. If that is cancelled and a child is active, focus
    ''' returns to that child; in every other case, including a cancel with no active control,
    ''' Validated is raised.
    ''' </summary>
    Friend Sub HandleFocusLeave(ByVal sender As Object, ByVal e As EventArgs)
        If ContainsFocus Then Exit Sub
        OnLeave(e)
        If CausesValidation Then
            Dim ev As New System.ComponentModel.CancelEventArgs()
            OnValidating(ev)
            If ev.Cancel AndAlso Not ActiveControl Is Nothing Then ActiveControl.Focus() Else OnValidated(e)
        End If
    End Sub

    ''' <summary>
    ''' Failures while reading the connection string or adding the tree item are swallowed, and so
    ''' is any failure creating the IPCollector folder; an existing folder is left as it is.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        Try
            _settings = pSettings
            _connectionString = _settings.GetOption(Keys.ConnectionString).ToString
            _settings.AddTreeSubitem(Keys.IPCollectorSettings, ResourceStrings.GetText010(), Keys.IPAddresses)
        Catch ex As Exception

        End Try
        Try : IO.Directory.CreateDirectory(IO.Path.Combine(ObnerenCommonPath.GetQuataRoCommonFolder, "IPCollector")) : Catch : End Try
    End Sub
    Public Function ItemClick(ByVal Key As String) As Boolean
        Return False
    End Function
    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' Only records the key and leaves the menu unhandled.
        _ContextMenuKey = Key
        Return False
    End Function
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' The key is upper-cased before matching. Any unmatched key returns False; both handled
        ' keys return True.
        Select Case UCase(Key)
            Case tsAdmKeys.RestartIPCollector
                RestartIPCollector()
            Case Keys.FindAgentsNow
                SaveAppletSettings()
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
    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Any other key leaves the function with its default result of False.
        If Key <> Keys.IPCollectorSettings Then Exit Function
        Return True
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Adds the restart and find-agents toolbar buttons and calls RestartIPCollector. Errors are
    ''' shown as a message, and True is returned either way.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            With _settings
                .AddButton(Keys.RestartIPCollector, String.Empty, 1)
                .AddButton(Keys.FindAgentsNow, ResourceStrings.GetText223(), 16)
                RestartIPCollector()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Selects the first item whose text equals value exactly; if none matches, the current
    ''' selection is kept.
    ''' </summary>
    Private Sub SelectItem(ByVal combo As ComboBox, ByVal value As String)
        For i As Integer = 0 To combo.Items.Count - 1
            If combo.Items(i).ToString() = value Then
                combo.SelectedIndex = i
                Return
            End If
        Next
    End Sub
    Private Sub SaveAppletSettings()
        Dim configFilePath As String = Path.Combine(ObnerenCommonPath.GetQuataRoCommonFolder, "IPCollector\Config.xml")
        ' The existing file is loaded first so that fields with no control on the form keep their
        ' stored values; if loading fails, a fresh default config is used.
        Dim config As New FlowCollectorConfig
        Try
            config = QuataRo.Shared.Components.SerializeExtensions.Serializer.FromXMLFile(Of FlowCollectorConfig)(config, configFilePath)
        Catch
        End Try
        config.Ports = txtPort.Text
        config.BinLogPath = txtLogsFolder.Text
        ' Binary and text logs share the one folder typed in the form.
        config.TextLogPath = txtLogsFolder.Text
        config.AggregateType = FlowCollectorConfig.AggregatorTypeEnum.ObnerenDatabase
        config.OnlineCharging = chkOnlineBilling.Checked
        ' The text box holds megabytes, so "5" gives 5 × 1048576 = 5242880 bytes; Val of an empty
        ' box gives 0.
        config.MaxBinFileSize = Val(txtMaxLogSize.Text) * (1024 * 1024)
        config.AggregateMode = If(chkNetworkLevelAggregation.Checked, FlowCollectorConfig.AggregateModeEnum.Network, FlowCollectorConfig.AggregateModeEnum.Address)
        config.ConnectionString = _sc.ConnectionString
        config.LogLevel = System.Enum.Parse(GetType(LogLevels), cmbLogLevel.SelectedItem.ToString())
        config.CompressionMode = System.Enum.Parse(GetType(FlowCollectorConfig.CompressionModeEnum), cmbCompressionMode.SelectedItem.ToString())
        config.NewLogPeriod = System.Enum.Parse(GetType(FlowCollectorConfig.NewLogPeriodEnum), cmbNewLogPeriod.SelectedItem.ToString())
        config.RespectTimeZone = chkRespectTimeZone.Checked
        Dim flushInterval As Integer
        ' Text that does not parse as an integer leaves the loaded interval unchanged.
        If Integer.TryParse(txtDatabaseSaveInterval.Text, flushInterval) Then config.DatabaseFlushInterval = flushInterval
        Dim resOK As Boolean = QuataRo.Shared.Components.SerializeExtensions.Serializer.ToXMLFile(config, configFilePath)

        If resOK = False Then
            MessageBox.Show(String.Format(MsgNotSaved, IO.Path.GetFileName(configFilePath)))
        Else
            ' The service is sent command 129 and the changed flag is cleared only once the file
            ' has been written.
            ServiceManager.SendServiceCommand(Keys.IPCollectorService, 129)
            _ckHasChanged = False
        End If
    End Sub
    Private Sub settings_subitem_change(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged, chkNetworkLevelAggregation.CheckedChanged, txtSQLServerName.TextChanged, txtLogsFolder.TextChanged, txtMaxLogSize.TextChanged, txtDatabaseSaveInterval.TextChanged, chkOnlineBilling.CheckedChanged, cmbLogLevel.SelectedIndexChanged, cmbNewLogPeriod.SelectedIndexChanged, cmbCompressionMode.SelectedIndexChanged, chkRespectTimeZone.CheckedChanged
        _ckHasChanged = True
    End Sub

    ''' <summary>
    ''' Converts the node's text according to the type of the default value. Both Integer and Int64
    ''' defaults give Int32, and other types give the raw text. A missing node or a failed
    ''' conversion gives the default; for example, a default of 0 with text "abc" returns 0.
    ''' </summary>
    Private Function GetProperty(ByVal xmlDoc As XmlDocument, ByVal xmlPath As String, ByVal _DefaultValue As Object) As Object
        Dim child As XmlNode = xmlDoc.SelectSingleNode(xmlPath)
        If child IsNot Nothing Then
            Try
                If _DefaultValue.GetType Is GetType(String) Then
                    Return child.InnerText
                ElseIf _DefaultValue.GetType Is GetType(Integer) Or _DefaultValue.GetType Is GetType(Int64) Then
                    Return Convert.ToInt32(child.InnerText)
                ElseIf _DefaultValue.GetType Is GetType(Boolean) Then
                    Return Convert.ToBoolean(child.InnerText)
                Else
                    Return child.InnerText
                End If
            Catch ex As Exception
                Return _DefaultValue
            End Try
        End If
        Return _DefaultValue
    End Function

    Private Sub numeric_only_key_press(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress, txtMaxLogSize.KeyPress, txtDatabaseSaveInterval.KeyPress
        With e
            ' Allows only the digits 0 to 9 (codes 48 to 57) plus Backspace (code 8); every other
            ' key is swallowed.
            If Asc(.KeyChar) < 48 OrElse Asc(.KeyChar) > 57 Then .Handled = True
            If Asc(e.KeyChar) = System.Windows.Forms.Keys.Back Then e.Handled = False
        End With
    End Sub
    Private Sub NumericAscii_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txtLogsFolder.KeyPress
        Dim chars As [Char]() = {e.KeyChar}
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim result As [Char] = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(chars)(0))
        If e.KeyChar <> result Then
            ' then replacement was necesary, so replace in form
            e.KeyChar = result
        End If
    End Sub

    Private Sub lnkConfigureSQL_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lnkConfigureSQL.LinkClicked
        Dim frmSQLLogin As New SQLLogin()
        With frmSQLLogin
            .AutoConnectVisible = False
            .DriverVisible = False
        End With
        With frmSQLLogin
            .InitObnerenLanguage()
            ' Integrated security is assumed whenever no user name is stored, before the dialog
            ' opens.
            _sc.IntegratedSecurity = (_sc.UserID.Length = 0)
            Try
                ' A connection string the dialog cannot take falls back to an empty one, so the
                ' dialog still opens.
                .Create(_sc.ConnectionString)
            Catch
                .Create(String.Empty)
            End Try
            .SavePassword = True
            .SavePasswordVisible = False
        End With

        If frmSQLLogin.ShowDialog = vbOK Then
            _sc.ConnectionString = frmSQLLogin.ConnectionString
            _ckHasChanged = True
        End If
        frmSQLLogin.Dispose()
        ' After the dialog, integrated security clears any user name so it is neither shown nor
        ' saved.
        If _sc.IntegratedSecurity = True Then _sc.UserID = String.Empty
        DisplayDatabaseInfo()

    End Sub

    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim fb As New FolderBrowserDialog() : fb.SelectedPath = txtLogsFolder.Text : fb.ShowNewFolderButton = True
        If fb.ShowDialog <> DialogResult.OK Then Exit Sub
        txtLogsFolder.Text = fb.SelectedPath
    End Sub
    Private Sub DisplayDatabaseInfo()
        ' Server and database are compared with String.Compare, which is case-sensitive. A match
        ' with the main database settings shows the plain tip; any difference shows the other text
        ' in red with the other image.
        If String.Compare(_settings.GetOption(Keys.ServerName).ToString, _sc.DataSource) = 0 AndAlso String.Compare(_settings.GetOption(Keys.DatabaseName).ToString, _sc.InitialCatalog) = 0 Then
            lblSQLTip.Text = ResourceStrings.GetText156()
            lblSQLTip.ForeColor = SystemColors.ControlText
            picInfo.Image = ImageResources.GetBitmap11()
        Else
            lblSQLTip.Text = ResourceStrings.GetText155()
            lblSQLTip.ForeColor = Drawing.Color.Red
            picInfo.Image = ImageResources.GetBitmap17()
        End If
        txtDatabaseName.Text = _sc.InitialCatalog
        txtUserName.Text = _sc.UserID
        txtSQLServerName.Text = _sc.DataSource
    End Sub
    Private Sub CheckIPCollectorService()
        ' Any status other than Running, including StartPending, is shown with the same
        ' not-running text and image.
        Select Case ServiceManager.GetServiceStatus(Keys.IPCollectorService)
            Case System.ServiceProcess.ServiceControllerStatus.Running
                LinkLabelHelper.SetLinkText(lblSvcTip, ResourceStrings.GetText154())
                picInfo2.Image = ImageResources.GetBitmap11()
            Case Else
                LinkLabelHelper.SetLinkText(lblSvcTip, ResourceStrings.GetText153())
                picInfo2.Image = ImageResources.GetBitmap17()
        End Select
    End Sub
    Private Sub lblSvcTip_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles lblSvcTip.LinkClicked
        ' The link data chooses the action: open the database node, start the service, or open the
        ' IP address node.
        Dim value As String = e.Link.LinkData.ToString
        Select Case value
            Case Names.Database
                _settings.SelectNode(Keys.DatabaseSettings)
            Case Names.Service
                ' The link stays disabled until the timer's first tick, which stops the timer,
                ' enables it again and re-reads the service status.
                lblSvcTip.Enabled = False
                ServiceManager.StartServiceByName(Keys.IPCollectorService)
                tmrRefreshService.Start()
            Case Names.IPCollectorSettings
                _settings.SelectNode(Keys.IPAddresses)
        End Select

    End Sub

    Private Sub tmrRefreshService_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefreshService.Tick
        tmrRefreshService.Stop()
        lblSvcTip.Enabled = True
        CheckIPCollectorService()
    End Sub
End Class
