' Hosts a Windows Forms user control, exposed to COM as an ActiveX control, that shows and manages
' one Windows service picked from a settings tree. Init must run first: it keeps the SetupSettings
' host, adds three tree entries and adapts the UI to whether the process is elevated. Show maps a
' tree key to a service name, settings path and texts, then starts a timer whose ticks call
' RefreshStatus. RefreshStatus turns the service status into labels and enables the links. The
' link handlers start, stop, install or remove the service through ServiceManager, or send the
' host to another tree node.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Text
Imports QuataRo.Shared.Components
Imports System.IO

<ComClass("b06dec3c-670c-465c-906a-11575ebbec80", "e9fa7f57-5ed3-4f3e-a0a6-5fe1328442c1", "f9790062-e7ec-4ed1-9582-cb2c70037a30")> _
Public Class ServicesController
    Inherits UserControl

    ''' <summary>
    ''' Same GUIDs as the ComClass attribute, so the class, interface and events IDs match what COM
    ''' registration publishes.
    ''' </summary>
    Public Const ClassId  As String = "b06dec3c-670c-465c-906a-11575ebbec80"
    Public Const InterfaceId As String = "e9fa7f57-5ed3-4f3e-a0a6-5fe1328442c1"
    Public Const EventsId As String = "f9790062-e7ec-4ed1-9582-cb2c70037a30"

    Public Sub New()
        InitializeComponent()
        ' OnCreateControl is called straight from the constructor, so its work runs as soon as the
        ' object exists, even before any handle is created.
        Me.OnCreateControl()
    End Sub

    <ComRegisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ' Runs when the assembly is registered for COM; the helper writes the control-specific
        ' registration for type t. Unregister below reverses it.
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    Public Event Click()
    Public Event DblClick()

    Private Sub ServicesController_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        ' Re-raises the base Click as a parameterless event that COM clients can sink through the
        ' events interface.
        RaiseEvent Click()
    End Sub

    Private Sub ServicesController_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub

    'Propiedades implementadas:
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
            ' The property is an Integer so COM hosts can pass an OLE color; the getter and setter
            ' convert between that and a .NET Color.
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
            ' Always returns Nothing, so the control never reports a background image.
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' A non-null image triggers an information message, and the base image is cleared
            ' either way.
            If Not (Value Is Nothing) Then MsgBox(My.Resources.Message2022, MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    'Métodos implementados:
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub
    Private Sub ServicesController_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Losing focus makes the focus helper move focus to the first control inside this one.
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Win32 WM_SETFOCUS: the control itself got focus, so Enter is raised by hand.
        If m.Msg = &H7 Then
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 Then
            With m.WParam
                If .ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204 Then
                    ' Enter is raised only if focus is not already inside, so clicks between
                    ' children do not raise it again.
                    If Not ContainsFocus Then Me.OnEnter(New EventArgs)
                End If
            End With
        ElseIf m.Msg = &H2 AndAlso Not IsDisposed AndAlso Not Disposing Then
            Me.Dispose()    'Desaloja los objetos al momento de cerrarse la hoja
        End If
        ' Every message, handled above or not, still reaches the base WndProc.
        MyBase.WndProc(m)
    End Sub
    Private Sub ServicesController_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        ' Each child added at run time is hooked so that its leave event calls HandleChildLeave.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleChildLeave)
    End Sub

    ''' <summary>
    ''' Emulates Leave and Validating/Validated for the whole control, based on its children. It
    ''' does nothing while focus is still inside any child. If validation is cancelled and a child
    ''' is active, focus goes back to that child. If it is cancelled with no active child, Validated
    ''' is still raised.
    ''' </summary>
    Friend Sub HandleChildLeave(ByVal sender As Object, ByVal e As EventArgs)
        If ContainsFocus Then Exit Sub
        OnLeave(e)
        If CausesValidation Then
            Dim args As New CancelEventArgs
            OnValidating(args)
            If args.Cancel = True AndAlso Not ActiveControl Is Nothing Then
                ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If
    End Sub
    Public Sub Init(ByVal pSettings As Object)
        ' DirectCast throws if the argument is not a SetupSettings; the three AddTreeSubitem keys
        ' are the same ones CanProcess and Show accept.
        mSettings = DirectCast(pSettings, tsSettingsModule.SetupSettings)
        mSettings.AddTreeSubitem(My.Resources.strInternetConnection, ResourceStrings.GetText224(), String.Empty)
        mSettings.AddTreeSubitem(My.Resources.strFolderConnection, ResourceStrings.GetText150(), String.Empty)
        mSettings.AddTreeSubitem(My.Resources.strApplication, ResourceStrings.GetText040(), String.Empty)

        ' Any failure while reading the option or checking elevation is swallowed, which leaves
        ' the frame, link and shield at their designer state.
        Try
            mTestingMode = CStr(mSettings.GetOption(My.Resources.OPTION_TSADMAPPS_TESTINGMODE))
            mNotElevated = Not UAC.VistaTools.IsElevated()
            ' Without elevation the service controls are hidden, and a restart link with the UAC
            ' shield image is shown in their place.
            If mNotElevated Then
                framExecutionControl.Visible = False
                lnkRestartProcess.Visible = True
                picShieldInstall.Image = CType(UAC.VistaTools.GetUacShieldImage(), System.Drawing.Image)
            Else
                framExecutionControl.Visible = True
                lnkRestartProcess.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Function ItemClick(ByVal Key As String) As Boolean
        ' Always returns False; tree item clicks are never handled here.
        ItemClick = False
    End Function
    Public Function PopupMenu(ByVal Key As String) As Boolean
        PopupMenu = False
    End Function
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' The only key handled is "8198", which forces a status refresh and returns True; any
        ' other key returns False. RefreshStatus reads mProfileName, so Show must have run first.
        Select Case UCase(Key)
            Case "8198"
                RefreshStatus()
            Case Else
                Return False
        End Select
        Return True
    End Function
    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Or evaluates all four tests. A profile key is any text starting with "Profile|", for
        ' example "Profile|Sales".
        Return Key = My.Resources.strInternetConnection Or _
               Key = My.Resources.strFolderConnection Or _
               Key = My.Resources.strApplication Or _
               Key Like "Profile|*"
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    Public Function Show(ByVal Key As String) As Boolean
        Try
            ' Each branch sets the service name, the executable-relative settings path, the
            ' titles, the tip text and whether a user account is required. A key that matches no
            ' branch keeps the previous values.
            With mSettings
                If Key = My.Resources.strInternetConnection Then
                    mSettingKey = My.Resources.strInternetConnection
                    mServiceName = My.Resources.SERVICE_TSADMINSERVICES
                    mProfileName = String.Empty
                    ' The path is built from the folder of the running executable and wrapped in
                    ' double quotes (Chr(34)).
                    mSettingsPath = Chr(34) & Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), My.Resources.FILE_TSADMINSERVICES) & Chr(34)
                    mTitleBarPrefix = ResourceStrings.GetText226()
                    mServiceDescription = ResourceStrings.GetText225()
                    Me.lblsvcTip.Text = ResourceStrings.GetText227()
                    mUserNeeded = False
                ElseIf Key = My.Resources.strFolderConnection Then
                    mSettingKey = My.Resources.strFolderConnection
                    mServiceName = My.Resources.SERVICE_TSADMINSERVICESCONN
                    mProfileName = String.Empty
                    ' Here the file extension resource is appended after the file name and no
                    ' closing quote is added.
                    mSettingsPath = Chr(34) & Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), My.Resources.FILE_TSADMINSERVICESCONN) & My.Resources.FILE_TSADMINSERVICESCONN_EXT
                    mTitleBarPrefix = ResourceStrings.GetText152()
                    mServiceDescription = ResourceStrings.GetText151()
                    Me.lblsvcTip.Text = ResourceStrings.GetText157()
                    mUserNeeded = False
                ElseIf Key = My.Resources.strApplication Then
                    mSettingKey = My.Resources.strApplication
                    mServiceName = My.Resources.SERVICE_TSADMINSERVICESAPP
                    mProfileName = String.Empty
                    mSettingsPath = Chr(34) & Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), My.Resources.FILE_TSADMINSERVICESAPP) & Chr(34)
                    mTitleBarPrefix = ResourceStrings.GetText042()
                    mServiceDescription = ResourceStrings.GetText041()
                    Me.lblsvcTip.Text = ResourceStrings.GetText045()
                    mUserNeeded = False
                ElseIf Key Like "Profile|*" Then
                    mSettingKey = "Profile"
                    ' IndexOf finds the first "|", so "Profile|Sales" gives "Sales" and
                    ' "Profile|A|B" gives "A|B". The name is appended to the service prefix and to
                    ' the settings path.
                    mProfileName = Key.Substring(Key.IndexOf("|") + 1)
                    mServiceName = My.Resources.SERVICE_TSADMINSASERV & mProfileName
                    mSettingsPath = Chr(34) & Path.Combine(IO.Path.GetDirectoryName(Application.ExecutablePath), My.Resources.FILE_TSADMINASBACKUP) & My.Resources.FILE_TSADMINASBACKUP_EXT & mProfileName
                    mTitleBarPrefix = String.Format(ResourceStrings.GetText185(), mProfileName)
                    mServiceDescription = ResourceStrings.GetText184()
                    Me.lblsvcTip.Text = ResourceStrings.GetText190()
                    ' Profile services are the only ones flagged as needing a user, which affects
                    ' when lnkConfigure is enabled in RefreshStatus.
                    mUserNeeded = True
                End If
                RefreshStatus()
                SetupButtons()
                ' From here on the timer keeps the status current; errors in this block are shown
                ' as a message box, and True is returned anyway.
                tmrRefreshStatus.Start()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function

    Private Sub StoreSortState()
        Dim ha As New ListViewState
        ha = Nothing
    End Sub

    Private Sub SetupButtons()
        Try
        Catch
        End Try
    End Sub
    Private Sub lnkStart_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkStart.LinkClicked
        ' The link toggles: a running service is stopped, otherwise it is started. Only the start
        ' call is inside a Try, so an exception from stopping leaves this handler.
        If ServiceManager.IsServiceRunning(mServiceName) Then 'Detener
            ServiceManager.StopServiceByName(mServiceName)
        Else 'iniciar
            Try
                ServiceManager.StartServiceByName(mServiceName)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If

    End Sub

    Private Sub lnkInstall_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkInstall.LinkClicked
        If ServiceManager.ServiceExists(mServiceName) Then
            ' An existing service is removed only after the user answers Yes to the localized
            ' prompt.
            If MsgBox(LocalizedText.GetLocalizedText14(), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then ServiceManager.DeleteServiceIfExists(mServiceName)
        Else
            Dim lUseSytemAccount As Boolean
            lUseSytemAccount = Not Me.chkSystemAccount.Checked AndAlso String.Compare(txtUserAccount.Text, My.Resources.s_text0193, True) = 0
            ' And does not short-circuit, so GrantLogonAsServiceRight runs for the typed account
            ' on every install, whatever lUseSytemAccount is.
            Dim lNoUserOrPassword As Boolean = lUseSytemAccount And LsaAccountRights.GrantLogonAsServiceRight(txtUserAccount.Text)
            ' With the system-account box checked the account passed is Nothing; the password text
            ' is passed in both cases.
            ServiceManager.InstallService(mSettingsPath, mServiceName, mTitleBarPrefix, If(Not Me.chkSystemAccount.Checked, txtUserAccount.Text, Nothing), txtUserPassword.Text, mServiceDescription)
        End If
    End Sub


    Private Sub tmrRefreshStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrRefreshStatus.Tick
        RefreshStatus()
    End Sub

    ''' <summary>
    ''' Called by Show, the timer and the toolbar. It needs mProfileName to be non-null, because it
    ''' reads its Length.
    ''' </summary>
    Private Sub RefreshStatus()
        Me.lblProfileName.Text = mProfileName
        Me.lblProfileDescr.Visible = mProfileName.Length > 0
        Dim lStatus As System.ServiceProcess.ServiceControllerStatus = ServiceManager.GetServiceStatus(mServiceName)
        Dim lsStateText As String = String.Empty
        Select Case lStatus
            Case System.ServiceProcess.ServiceControllerStatus.Stopped
                lsStateText = LocalizedText.GetLocalizedText12()
            Case System.ServiceProcess.ServiceControllerStatus.StartPending
                lsStateText = LocalizedText.GetLocalizedText11()
            Case System.ServiceProcess.ServiceControllerStatus.StopPending
                lsStateText = LocalizedText.GetLocalizedText13()
            Case System.ServiceProcess.ServiceControllerStatus.Running
                lsStateText = LocalizedText.GetLocalizedText10()
            Case System.ServiceProcess.ServiceControllerStatus.ContinuePending
                lsStateText = LocalizedText.GetLocalizedText06()
            Case System.ServiceProcess.ServiceControllerStatus.PausePending
                lsStateText = LocalizedText.GetLocalizedText09()
            Case System.ServiceProcess.ServiceControllerStatus.Paused
                lsStateText = LocalizedText.GetLocalizedText08()
            ' Any status outside the seven defined values, including -1, is treated as not
            ' installed; only then can the account checkbox and credentials be edited.
            Case Else 'Not installed
                lsStateText = LocalizedText.GetLocalizedText07()
                Me.chkSystemAccount.Enabled = True
                Me.pnlCredentials.Enabled = Not Me.chkSystemAccount.Checked
        End Select
        ' An installed service locks the credential controls and shows the account value read back
        ' from the service. The checkbox is ticked when that value equals a fixed resource text.
        If lStatus <> -1 Then
            Me.pnlCredentials.Enabled = False
            Me.chkSystemAccount.Enabled = False
            Me.txtUserAccount.Text = ServiceManager.GetServiceImagePath(mServiceName)
            Me.chkSystemAccount.Checked = Me.txtUserAccount.Text.CompareTo(My.Resources.s_text0217) = 0
        End If
        Me.lblState.Text = lsStateText
        Dim lbStablestate As Boolean = False
        ' Any of the four Pending states counts as unstable; Stopped, Running, Paused and -1 count
        ' as stable.
        If Not (lStatus = ServiceProcess.ServiceControllerStatus.ContinuePending _
            Or lStatus = ServiceProcess.ServiceControllerStatus.StopPending _
            Or lStatus = ServiceProcess.ServiceControllerStatus.StartPending _
            Or lStatus = ServiceProcess.ServiceControllerStatus.PausePending) _
             Then
            lbStablestate = True
        End If

        If lStatus = System.ServiceProcess.ServiceControllerStatus.Running Then
            Me.lnkStart.Text = LocalizedText.GetLocalizedText04()
        Else
            Me.lnkStart.Text = LocalizedText.GetLocalizedText03()
        End If
        If lStatus = -1 Then
            Me.lnkInstall.Text = LocalizedText.GetLocalizedText02()
        Else
            Me.lnkInstall.Text = LocalizedText.GetLocalizedText05()
        End If
        ' Worked cases: Stopped (1) is stable and not Running, so Install and Start are enabled.
        ' Running (4) enables Start, which stops it, but not Install. -1 enables Install only,
        ' since -1 > -1 is False.
        Me.lnkInstall.Enabled = lbStablestate And (lStatus <> ServiceProcess.ServiceControllerStatus.Running)
        Me.lnkStart.Enabled = lbStablestate And lStatus > -1
        ' Non-profile services can always be configured; a profile service can be configured only
        ' while it is stable and not running.
        Me.lnkConfigure.Enabled = Not mUserNeeded Or (lStatus <> ServiceProcess.ServiceControllerStatus.Running And lbStablestate)
    End Sub

    Private Sub chkSystemAccount_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSystemAccount.CheckedChanged
        ' Credentials can be edited only while the system-account box is unchecked.
        Me.pnlCredentials.Enabled = Not Me.chkSystemAccount.Checked
    End Sub

    Private Sub lnkShowLog_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkShowLog.LinkClicked
        Try
            ' Builds the log node key from the setting key, the c_sep9 separator and "|" plus the
            ' profile name when one is set. A failed selection is ignored.
            Dim lsKey As String = mSettingKey & My.Resources.c_sep9 & If(mProfileName.Length > 0, "|" & mProfileName, String.Empty)
            mSettings.SelectNode(lsKey)
        Catch
            'No pudo seleccionar el elemento
        End Try
    End Sub

    Private Sub lnkConfigure_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkConfigure.LinkClicked
        If mSettingKey = "Profile" Then
            ' Profile services are configured through the shared ConfigureModule; the others
            ' select their node built with the c_sep1 separator instead.
            ConfigureModule(mProfileName, mSettings)
        Else
            Try
                mSettings.SelectNode(mSettingKey & My.Resources.c_sep1 & If(mProfileName.Length > 0, "|" & mProfileName, String.Empty))
            Catch
            End Try
        End If
    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUserAccount.KeyPress, txtUserPassword.KeyPress
        'Bloquea caracteres que no se usan en contraseñas:
        Dim a(0) As Char
        ' GetBytes takes a char array, so the typed character is wrapped in a one-element array;
        ' only the first encoded byte is read back.
        a(0) = e.KeyChar
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim convertedChar As Char = Chr(Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(a)(0))
        ' the user could "press" a char by some other means than typing
        If e.KeyChar <> convertedChar Then
            e.KeyChar = convertedChar
        End If
    End Sub
    Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUserAccount.TextChanged
    End Sub

    Private Sub txtUserPassword_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUserPassword.Enter
        ' Selecting the whole password on entry means new typing replaces it.
        Me.txtUserPassword.SelectAll()
    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Try
            Dim lUsers As tsADUsersBrowser.BrowserClass = New tsADUsersBrowser.BrowserClassClass
            Dim lUsersFound As Array
            ' The browser is given this control's window handle, presumably as its owner, and
            ' returns an array of results.
            lUsersFound = lUsers.GetObjects(CInt(Me.Handle))
            For Each lUser In lUsersFound
                Dim lLeftPart, lRightPart As String
                Dim lsuser As String = lUser.ToString()
                ' Each result is split on "/". With three or more parts, the last two are joined
                ' with a backslash, so "a/b/c" gives "b\c".
                Dim lArr() As String = lsuser.Split(Chr(47))
                Dim lLen As Integer = lArr.Length
                If lLen > 2 Then
                    lLeftPart = lArr(lArr.GetUpperBound(0) - 1)
                    lRightPart = lArr(lArr.GetUpperBound(0))
                    Me.txtUserAccount.Text = lLeftPart & "\" & lRightPart
                    Exit For
                End If
                ' Only the first result is examined: if it has fewer than three parts, the method
                ' returns without changing the account box. Any error is swallowed.
                Exit Sub
            Next
        Catch
        End Try
    End Sub

    Private Sub lnkRestartProcess_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkRestartProcess.LinkClicked
        UAC.VistaTools.RestartElevated()
    End Sub

#Region "Declaration"
    ''' <summary>
    ''' Set by Init and used by every handler that selects tree nodes; the fields below are set by
    ''' Show for the current service.
    ''' </summary>
    Dim mSettings As tsSettingsModule.SetupSettings
    Dim mServiceName As String
    Dim mSettingsPath As String
    Dim mProfileName As String
    Dim mSettingKey As String
    Dim mTitleBarPrefix As String
    Dim mServiceDescription As String
    ''' <summary>
    ''' Stays False unless Show has picked a profile key.
    ''' </summary>
    Dim mUserNeeded As Boolean = False
    Dim mTestingMode As String
    Dim mNotElevated As Boolean
#End Region

    ''' <summary>
    ''' Shows the wait cursor, fetches the "ToolsPanel" module object from the host and invokes it
    ''' late-bound with the profile name. Any exception is swallowed.
    ''' </summary>
    Friend Shared Sub ConfigureModule(ByVal profileName As String, ByVal parent As tsSettingsModule.SetupSettings)
        Try
            Cursor.Current = Cursors.WaitCursor
            Dim lObj As Object = parent.GetModuleObj("ToolsPanel")
            LateBoundHelpers.InvokeMethodRef(lObj, profileName)
        Catch ex As Exception
        End Try
    End Sub
End Class
