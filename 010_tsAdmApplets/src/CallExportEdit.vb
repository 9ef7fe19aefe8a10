' A COM-visible WinForms user control that edits the call-export settings page of a setup host.
' Init takes the host settings object, reads its connection string, adds this page to the host
' tree and fills the script list, and Show then adds toolbar buttons and loads the settings file
' into the controls. ToolbarPressed sends "BCONNECT" to ReadConfiguration and "SAVE" to
' WriteConfiguration, which writes the file and runs the call-export service executable with
' /RESTART. Edit handlers set a shared dirty flag that both of those methods clear. Status labels
' show whether the export database matches the host's own database and whether the tsServer
' service is running.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Text
Imports System.ComponentModel
Imports System.Security.Permissions

Imports QuataRo.Shared.Components.Common.PConv
Imports QuataRo.Dialogs.Obneren
Imports QuataRo.Shared.CSV
Imports tsAdmApplets.CIPBX
Imports System.ServiceProcess

''' <summary>
''' ComClass exposes the class, its interface and its events to COM using the three GUID constants
''' below.
''' </summary>
<ComClass(CallExportEdit.ClassId, CallExportEdit.InterfaceId, CallExportEdit.EventsId)> _
Public Class CallExportEdit

#Region "Variable declaration"

    ''' <summary>
    ''' These ids go into the COM registration, so changing them breaks clients that registered
    ''' against the old ones.
    ''' </summary>
    Public Const ClassId As String = "51c0c865-1966-46f8-936a-083357a124de"
    Public Const InterfaceId As String = "e1a802ab-b107-4c5c-b4dd-52b6333ba190"
    Public Const EventsId As String = "43311e32-7967-4656-a65e-826e7d76038a"

#Region "Declaración de eventos"

    Public Event Click()
    Public Event DblClick()

#End Region

    ''' <summary>
    ''' Assigned only in Init; Show, CheckDatabaseConnection and ReStartService dereference it, so
    ''' Init has to run before them.
    ''' </summary>
    Private tsSetup As tsSettingsModule.SetupSettings
    ''' <summary>
    ''' The host's connection string, used by ReadConfiguration when the settings file holds none.
    ''' </summary>
    Private mConnectionString As String
    ''' <summary>
    ''' Dirty flag: edit handlers set it, and ReadConfiguration and WriteConfiguration clear it.
    ''' </summary>
    Private mChanged As Boolean = False
    ''' <summary>
    ''' Created in ReadConfiguration, so ConfigureConnection and WriteConfiguration need a read to
    ''' have happened first.
    ''' </summary>
    Private mConnection As SqlConnectionStringBuilder
    Private mSettings As CallExportSettings



    Private mAction As String

#End Region

#Region "Class implementation - Kernel Control"

    Public Sub New()
        MyBase.new()
        Call InitializeComponent()
        Me.OnCreateControl()
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#Region "Eventos de la intercaz del control"

    'Hace RaiseEvent de los eventos del control
    Private Sub __Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub
    Private Sub __DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub

#End Region

#Region "Propiedades exportadas con ComClass"

    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property
    ''' <summary>
    ''' OLE hosts pass colors as integers, so both accessors convert between that form and a .NET
    ''' Color.
    ''' </summary>
    Public Overloads Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property
    Public Overloads Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property
    ''' <summary>
    ''' The getter always returns Nothing, and the setter clears the base image even after telling
    ''' the user about a non-null value.
    ''' </summary>
    Public Overloads Overrides Property BackgroundImage() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Image)
            If Not (Value Is Nothing) Then
                MsgBox("BackGroundImage property not available in this control.", MsgBoxStyle.Information)
            End If

            MyBase.BackgroundImage = Nothing
        End Set
    End Property
    Public Overloads Overrides Sub Refresh()
        'Tell all childs objets to refresh too
        MyBase.Refresh()
    End Sub

#End Region

#Region "Propiedades internas (no usadas en ComClass)"

    Private Sub __LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub
    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_DESTROY As Integer = &H2
        Const WM_SETFOCUS As Integer = &H7
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204

        If m.Msg = WM_SETFOCUS Then
            OnEnter(New System.EventArgs())
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32() = WM_LBUTTONDOWN OrElse m.WParam.ToInt32() = WM_RBUTTONDOWN) Then
            If Not Me.ContainsFocus Then
                OnEnter(New System.EventArgs())
            End If
        ElseIf m.Msg = WM_DESTROY AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            Dispose()
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Each child added gets HandleLeave hooked, which lets the control as a whole raise Leave and
    ''' validation.
    ''' </summary>
    Private Sub __ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleLeave)
    End Sub
    ''' <summary>
    ''' Returns at once while focus is still inside the control. Otherwise it raises Leave and then,
    ''' when CausesValidation is set, Validating; a cancel puts focus back on the active child and
    ''' skips Validated.
    ''' </summary>
    Friend Sub HandleLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus Then Exit Sub
        Me.OnLeave(e)
        If Me.CausesValidation Then
            Dim oCancel As New CancelEventArgs
            Me.OnValidating(oCancel)
            If oCancel.Cancel AndAlso (Not Me.ActiveControl Is Nothing) Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region

#End Region

#Region "ToolBar and PopupMenu"

    ''' <summary>
    ''' The three Try blocks are independent, so a failure in one step does not stop the later ones.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        Try
            tsSetup = CType(pSettings, tsSettingsModule.SetupSettings)

            Me.mConnectionString = tsSetup.GetOption(COMPATIBLE_CONNECTION_STRING).ToString()
            tsSetup.AddTreeSubitem(SECTION_KEY_CALL_EXPORT, CALL_EXPORT_DESCRIPTION, SECTION_KEY_ADVANCED)
        Catch ex As Exception

        End Try
        Try
            ' The scripts folder is created under the common folder, while the list below is read
            ' from ApplicationPath.
            System.IO.Directory.CreateDirectory(System.IO.Path.Combine(ObnerenCommonPath.GetQuataRoCommonFolder(), "ExportScripts"))
        Catch ex As Exception

        End Try
        Try
            cmbScript.Items.Clear()
            Dim cmbScriptDirectory As New DirectoryInfo(System.IO.Path.Combine(tsSetup.ApplicationPath, "ExportScripts"))
            ' Only *.xml files are listed, and the combo holds FileInfo objects rather than
            ' strings.
            cmbScript.Items.AddRange(cmbScriptDirectory.GetFiles("*.xml"))
        Catch
        End Try
    End Sub
    Public Function ItemClick(ByVal Key As String) As Boolean

    End Function

    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' Records the key and returns False.
        mAction = Key
        Return False
    End Function

    ''' <summary>
    ''' Keys are matched without regard to case. Returns True when the key was handled and False for
    ''' any other key.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case UCase(Key)
            Case "BCONNECT"
                ' Reloading from the file drops any edits that were not saved.
                ReadConfiguration()
            Case "SAVE"
                WriteConfiguration()
            Case Else
                Return False
        End Select
        Return True
    End Function

    Public Function TreeAfterLabelEdit(ByVal Key As String, ByRef Cancel As Integer, ByVal NewString As String) As Boolean
    End Function
    Public Function TreeBeforeLabelEdit(ByVal Key As String, ByVal Cancel As String) As Boolean
    End Function

    ''' <summary>
    ''' True only for the call-export section key; for any other key the function ends without a
    ''' Return and gives the default False.
    ''' </summary>
    Public Function CanProcess(ByVal Key As String) As Boolean
        If Key = SECTION_KEY_CALL_EXPORT Then
            Return True
        End If
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Adds the two toolbar buttons, then reloads the file, so each Show shows what is on disk.
    ''' Errors go to a message box, and the function returns True in every case.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            With tsSetup
                Dim intKey As Integer
                .AddButton("BConnect", String.Empty, intKey)
                .AddButton("Save", ResourceStrings.GetText223(), 16)
                ReadConfiguration()
            End With


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function

#End Region

#Region "Settings access"

    'Read configuration from file
    Private Sub ReadConfiguration()
        mSettings = CallExportSettings.FromFile(CALL_EXPORT_SETTINGS_FILENAME)
        Dim csBuilder As New SqlClient.SqlConnectionStringBuilder

        With mSettings

            txtPort.Text = .RPCUDPPort.ToString()

            ' A stored connection string is used unchanged. Otherwise the host's string is used,
            ' with ApplicationName set to "tsCDR".
            If Not String.IsNullOrEmpty(.ConnectionString) Then

                csBuilder.ConnectionString = .ConnectionString
            Else
                csBuilder.ConnectionString = mConnectionString
                csBuilder.ApplicationName = "tsCDR"
            End If
        End With

        mConnection = csBuilder

        Me.lstConnectionType.Text = mSettings.DataSource
        Me.chkAutoOpenConnection.Checked = mSettings.AutoOpenDataSource
        Me.cmbScript.Text = mSettings.ScriptName

        ' Runs after the builder is in place, because both checks read from it.
        CheckDatabaseConnection()
        CheckServerService()

        ' Setting the control texts above fires the change handlers, which set the flag, so it has
        ' to be cleared last.
        Me.mChanged = False
    End Sub

    Private Sub WriteConfiguration()
        'Setting properties
        With mSettings

            .DataSource = Me.lstConnectionType.Text

            ' A port box that is not numeric, such as an empty one, keeps the port already in the
            ' settings.
            If IsNumeric(txtPort.Text) Then
                .RPCUDPPort = CInt(txtPort.Text)
            End If

            .ConnectionString = mConnection.ConnectionString
            .AutoOpenDataSource = chkAutoOpenConnection.Checked
            .ScriptName = cmbScript.Text

            ' When saving fails, the error is shown and the flag stays set until the line below.
            Try
                'Escríbe la configuración en el archivo XML
                mSettings.ToFile(CALL_EXPORT_SETTINGS_FILENAME)
                Me.mChanged = False
            Catch ex As Exception
                MessageBox.Show(String.Format("An error has occurred while saving settings.{0}", ex.Message))
            End Try
        End With

        ' Runs whether or not the save worked. The UI thread blocks until the hidden process
        ' exits, and a failure to start it is ignored.
        Try
            Dim ceProcess As New Process
            ceProcess.StartInfo.FileName = Path.Combine(Application.StartupPath, "tsAdmCallExportService.exe")
            ceProcess.StartInfo.Arguments = "/RESTART"
            ceProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
            ceProcess.Start()
            ceProcess.WaitForExit()
            ceProcess.Close()
        Catch
        End Try

        ' Cleared here whatever the outcome of the save above.
        Me.mChanged = False

    End Sub

    ''' <summary>
    ''' One shared handler for these four controls; the connection-type list sets the flag in
    ''' EnableDatabaseOptions.
    ''' </summary>
    Private Sub CheckChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtPort.TextChanged _
                                                                                    , txtSQLServerName.TextChanged _
                                                                                    , chkAutoOpenConnection.CheckedChanged _
                                                                                    , cmbScript.SelectedIndexChanged
        Me.mChanged = True
    End Sub

    ''' <summary>
    ''' Only codes 48 to 57 (the digits) and 8 (backspace) get through. For example, "a" (97) is
    ''' swallowed, and backspace, first marked handled because 8 is below 48, is let through again.
    ''' </summary>
    Private Sub CheckNumericInput(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPort.KeyPress
        With e
            If Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57 Then
                .Handled = True
            End If
            If Asc(e.KeyChar) = 8 Then
                .Handled = False
            End If 'backspace
        End With

    End Sub

    'Force keyboard all characters for SQL configuration
    Private Sub SetKeyboardAllAscii(ByVal sender As Object, _
                                       ByVal e As KeyPressEventArgs)
        Dim ch(0) As Char
        ch(0) = e.KeyChar
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim by As Char = Chr(CInt(Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(ch)(0)))
        ' The key is written back only when the round trip changed it.
        Select Case e.KeyChar
            Case by
            Case Else
                e.KeyChar = by
        End Select

    End Sub

    Private Sub ConfigureConnection(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkConfigureSQL.LinkClicked
        Dim CalledProgram As New SQLLogin
        With CalledProgram
            .AutoConnectVisible = False
            .DriverVisible = False
            .InitObnerenLanguage()
            ' The string handed to the dialog carries integrated security whenever no user id is
            ' set.
            mConnection.IntegratedSecurity = mConnection.UserID.Length = 0

            Try
                ' If the dialog rejects the current string, it opens from an empty one.
                .Create(mConnection.ConnectionString)
            Catch ex As Exception
                .Create(String.Empty)
            End Try

            .SavePassword = True
            .SavePasswordVisible = False

            If .ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mConnection.ConnectionString = CalledProgram.ConnectionString
                Me.mChanged = True
            End If

            .Dispose()   'Dispose to unblock all GDI handles

            ' With integrated security a leftover user id is cleared, so txtUserName shows empty.
            If mConnection.IntegratedSecurity Then mConnection.UserID = String.Empty

        End With

        CheckDatabaseConnection()

    End Sub


    Private Sub CheckDatabaseConnection()
        ' Both the server and the catalog have to match the host's options for the normal tip; any
        ' difference shows the red warning.
        If String.Compare(tsSetup.GetOption(COMPATIBLE_DATASOURCE).ToString, Me.mConnection.DataSource) = 0 AndAlso String.Compare(tsSetup.GetOption(COMPATIBLE_DATABASE).ToString, Me.mConnection.InitialCatalog) = 0 Then
            Me.lblSQLTip.Text = ResourceStrings.GetText044()
            Me.lblSQLTip.ForeColor = SystemColors.ControlText
            Me.picInfo.Image = ImageResources.GetBitmap11()
        Else
            Me.lblSQLTip.Text = ResourceStrings.GetText155()
            Me.lblSQLTip.ForeColor = System.Drawing.Color.Red
            Me.picInfo.Image = ImageResources.GetBitmap17()
        End If

        ' Filling txtSQLServerName fires CheckChanged, which marks the page changed.
        Me.txtDatabaseName.Text = Me.mConnection.InitialCatalog
        Me.txtUserName.Text = Me.mConnection.UserID
        Me.txtSQLServerName.Text = Me.mConnection.DataSource
    End Sub

    Private Sub CheckServerService()
        Dim SError As ServiceControllerStatus = ServiceManager.GetServiceStatus("tsServer")
        ' Only Running gives the first message; stopped, paused and pending states all give the
        ' second.
        Select Case SError
            Case ServiceControllerStatus.Running
                LinkLabelHelper.SetLinkText(Me.lblSvcTip, ResourceStrings.GetText154())
                Me.picInfo2.Image = ImageResources.GetBitmap11()
            Case Else
                LinkLabelHelper.SetLinkText(Me.lblSvcTip, ResourceStrings.GetText043())
                Me.picInfo2.Image = ImageResources.GetBitmap17()
        End Select

    End Sub

    Private Sub ReStartService(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblSvcTip.LinkClicked

        ' "*" moves the host to the server node, "R" starts tsServer and rechecks it later through
        ' the timer, and "D" reselects this node. Any other value does nothing.
        Select Case e.Link.LinkData.ToString()
            Case "*"
                tsSetup.SelectNode(SECTION_KEY_SERVER)
            Case "R"
                ' The link stays disabled until the timer tick turns it back on, which blocks
                ' repeated start requests.
                Me.lblSvcTip.Enabled = False
                ServiceManager.StartServiceByName("tsServer")
                Me.tmrRefreshService.Start()
            Case "D"
                tsSetup.SelectNode(SECTION_KEY_CALL_EXPORT)
        End Select
    End Sub

    Private Sub RefreshServerService(ByVal sender As Object, ByVal e As EventArgs) Handles tmrRefreshService.Tick
        ' Stopping the timer on its first tick makes it a one-shot recheck after a start request.
        Me.tmrRefreshService.Stop()
        lblSvcTip.Enabled = True
        CheckServerService()
    End Sub

    Private Sub ConfigureDataSource(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkConfigureSource.LinkClicked
        ' Index 0 has no source settings to edit, so the dialog opens only for later entries, and
        ' a cancelled dialog leaves the settings as they were.
        If Me.lstConnectionType.SelectedIndex > 0 Then
            Dim frmConfig As New frmSerialDataSourceConfig
            frmConfig.Configuration = mSettings.DataSourceSettings
            If frmConfig.ShowDialog() = Windows.Forms.DialogResult.OK Then
                mSettings.DataSourceSettings = frmConfig.Configuration
                mChanged = True
            End If
        End If
    End Sub

    Private Sub EnableDatabaseOptions(ByVal sender As Object, ByVal e As EventArgs) Handles lstConnectionType.SelectedIndexChanged
        ' Uses the same index test as ConfigureDataSource, so the link is enabled only when that
        ' dialog would open.
        Me.lnkConfigureSource.Enabled = Me.lstConnectionType.SelectedIndex > 0
        mChanged = True
    End Sub

#End Region

End Class
