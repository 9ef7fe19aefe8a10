' A COM-registered user control that loads telephone codes from SQL Server into an ObjectListView
' and is driven by a host through string keys. The host must call Init first, which stores the
' settings object and the connection string derived from it; Show then adds toolbar buttons, loads
' the codes and restores the column layout. ToolbarPressed routes button keys to private handlers,
' and StartSearch filters and highlights rows. WndProc and the child focus hooks turn native focus
' and destroy messages into Enter, Leave and validation events.
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports System.Data.SqlClient
Imports QuataRo.Shared.Components
Imports tsAdmApplets.Obneren.DAL

''' <summary>
''' The three constants below are the COM identities of the class, its interface and its event
''' interface; changing them gives the control new identities, so hosts registered against the
''' current ones no longer find it.
''' </summary>
<ComClass(TelephonesEdit.ClassId, TelephonesEdit.InterfaceId, TelephonesEdit.EventsId)> _
Public Class TelephonesEdit

    Public Const ClassId As String = "9e0b5a5d-4264-4515-b9c5-0e57aa69592e"
    Public Const InterfaceId As String = "ea28653e-b56e-4b64-b8dc-38f77da799a9"
    Public Const EventsId As String = "70b44f00-20ca-45e5-b732-025be0f5fd89"

    <System.Runtime.InteropServices.ComRegisterFunctionAttribute(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub RegisterFramework(ByVal type As Type)

        ' Runs when the assembly is registered for COM and hands the control type to
        ' ComRegistration.
        ComRegistration.RegisterControl(type)

    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunctionAttribute(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub UnregisterFramework(ByVal type As Type)

        ComRegistration.UnregisterControl(type)

    End Sub

#Region "Events implemented"

    ''' <summary>
    ''' COM-visible events without arguments, raised from the base control's Click and DoubleClick
    ''' handlers below.
    ''' </summary>
    Public Event Click()
    Public Event DblClick()

#End Region

    Private Sub OnClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub OnDblClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub


#Region "Properties implemented"

    'winforms-----------------------------------------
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

    ''' <summary>
    ''' COM hosts pass colors as OLE color integers, so both accessors convert through AxFocusHost
    ''' instead of exposing System.Drawing.Color.
    ''' </summary>
    Public Shadows Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    Public Shadows Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            ' The getter returns Nothing whatever was assigned, and the setter clears the base
            ' image, so a background image can never be shown.
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            If Not Value Is Nothing Then MsgBox("Property not Supported for this Applet.", MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

#End Region

#Region "Methods implemented"

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub OnMyEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        'If we've been disposed then we need to
        'detach from all events as we are unloaded
        'without actually being disposed.

        'This is the code for handling the
        'GotFocus/LostFocus Events. We must do it here as
        'the FrameWork does not handle these events properly for
        'UserControls.

        If m.Msg = &H7 Then 'WM_SETFOCUS = &H7
            ' Raising Enter here runs OnMyEnter, which moves focus to the first child control.
            OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 Then                       'SHDOCVW_WM_MOUSEACTIVATE=&H210
            If m.WParam.ToInt32 = &H201 _
                OrElse m.WParam.ToInt32 = &H204 Then    'SWHDOCVW_WM_LBUTTONDOWN=&H201;SWHDOCVW_WM_RBUTTONDOWN=&H204
                ' Checked so that a click on another child while focus is already inside the
                ' control does not raise Enter a second time.
                If Not Me.ContainsFocus Then
                    OnEnter(New EventArgs)
                End If
            End If
        ElseIf m.Msg = &H2 Then                         '&H2=WM_DESTROY
            ' The guard keeps a WM_DESTROY that arrives during or after disposal from calling
            ' Dispose again.
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                Me.Dispose()
            End If
        End If
        ' Every message, including the ones handled above, still reaches the base procedure, so
        ' normal processing is kept.
        MyBase.WndProc(m)

    End Sub

    Private Sub OnControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        ' Each child gets ValidateOnLeave hooked through AxFocusHost, so focus leaving any child
        ' triggers the check for leaving the whole control.
        AxFocusHost.HookFocusEvents(e.Control, New System.EventHandler(AddressOf ValidateOnLeave))
    End Sub


    Friend Sub ValidateOnLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Focus moving between children keeps ContainsFocus true, so Leave and validation are
        ' raised only when focus goes outside the control.
        If Me.ContainsFocus Then
            Exit Sub
        Else
            OnLeave(e)
        End If

        If CausesValidation Then
            Dim cancel As New CancelEventArgs
            OnValidating(cancel)
            If cancel.Cancel Then
                ' A Validating handler that cancels pulls focus back to the active child;
                ' otherwise Validated is raised.
                If Me.ActiveControl IsNot Nothing Then Me.ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If

    End Sub


#End Region

#Region "Collections & Objects implemented"

    Private st As tsSettingsModule.SetupSettings
    Private strConnection As String

    Public Sub Init(ByVal pSettings As Object)

        ' pSettings is converted implicitly to SetupSettings, so any other object type throws
        ' here; Show and SetFilterPressed depend on st and strConnection set in this call.
        st = pSettings
        strConnection = Common.GetConnectionStringByContext(st, Common.CODE_CONTEXT_TELEPHONE_ETC)

        ' Adds the "RECHERCHE" tree entry, the only key CanProcess answers True for.
        st.AddTreeSubitem("RECHERCHE", "Code recherche", "")
    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean
    End Function

    Public Function PopupMenu(ByVal Key As String) As Boolean
        Select Case Key
            Case "RECHERCHE"
        End Select
    End Function

    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' Keys are upper-cased before matching, so "delete" and "DELETE" behave alike; unknown
        ' keys return False, and known keys return True even when the handler fails silently.
        Select Case UCase(Key)
            Case "SET_FILTER"
                Call SetFilterPressed()
            Case "SET_TARIFF"
                Call SetTariffPressed()
            Case "BEGIN_EDIT"
                Call BeginEditPressed()
            Case "DELETE"
                Call DeletePressed()
            Case Else
                ToolbarPressed = False
                Exit Function
        End Select
        ToolbarPressed = True
    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean
        CanProcess = False
        ' Unlike ToolbarPressed, this match is case-sensitive, so "recherche" returns False.
        Select Case Key
            Case "RECHERCHE"
                CanProcess = True
        End Select
    End Function

    Public Function CanHide() As Boolean
        CanHide = True
    End Function

    Public Function Show(ByVal Key As String) As Boolean
        Try
            Dim s As tsSettingsModule.SetupSettings
            Dim ret As Integer
            s = st
            s.AddButton("SET_FILTER", String.Empty, ret)
            s.AddButton("SET_TARIFF", ResourceStrings.GetText002(), 16)
            s.AddButton("BEGIN_EDIT", ResourceStrings.GetText079(), 16)
            s.AddButton("DELETE", ResourceStrings.GetText073(), 16)
            ' Codes are loaded before the column layout is restored; any exception is shown in a
            ' message box, and Show still returns True.
            Call SetFilterPressed()
            Call LoadColumnsConf()
            s = Nothing
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Show = True

    End Function

    Public Function Hide() As Boolean

    End Function

    Public Sub StartSearch(ByVal SearchString As String)
        ' Uses the overload below with a culture-aware, case-insensitive comparison.
        SearchInList(lstCodes, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        IsSearchSupported = True
    End Function

#End Region

#Region "Private Methods"
    Private Sub LoadTeleconf()
        Dim ls As New ListViewState
        ls.SaveObjectListViewState(lstCodes, String.Empty)
        ls = Nothing

    End Sub

    Private Sub LoadColumnsConf()
        Dim colSpec As String
        Try
            colSpec = String.Empty
            ' Restores the layout from an empty spec; any exception is swallowed so Show
            ' continues.
            ListViewState.RestoreObjectListViewState(lstCodes, colSpec)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SetFilterPressed()
        Dim codes As TelephoneCodeRepository
        ' A new connection is opened for each load and closed by Using; if opening or querying
        ' fails, the method exits quietly and the list keeps the codes it already had.
        Using oConnection As New SqlConnection(Me.strConnection)
            Try
                oConnection.Open()
                codes = New TelephoneCodeRepository(oConnection)

                With codes
                    Me.m_lstCodes = .GetAllTelephoneCodes
                End With

                codes = Nothing
                ' The list loaded into m_lstCodes is the object handed to the view.
                Me.lstCodes.SetObjects(Me.m_lstCodes)
            Catch ex As Exception
                Exit Sub
            End Try
        End Using

    End Sub


    Private Sub SetTariffPressed()

    End Sub

    Private Sub BeginEditPressed()
        Try
            ' With no row selected nothing happens; otherwise in-place editing starts on the first
            ' column of the selected row.
            If Not Me.lstCodes.SelectedObject Is Nothing Then
                Me.lstCodes.EditSubItem(Me.lstCodes.SelectedItem, 0)
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeletePressed()

    End Sub


    Private Sub SearchInList(ByVal olv As BrightIdeasSoftware.ObjectListView, ByVal searchString As String)
        SearchInList(olv, searchString, System.StringComparison.CurrentCultureIgnoreCase)
    End Sub

#End Region

#Region "Proprites"
    ''' <summary>
    ''' The most recent result of GetAllTelephoneCodes, replaced on every successful load.
    ''' </summary>
    Private m_lstCodes As List(Of TelephoneCode)
#End Region

#Region "Private methods"
    Private Sub SearchInList(ByVal olv As BrightIdeasSoftware.ObjectListView, ByVal searchString As String, ByVal comparison As StringComparison)

        Dim filter As BrightIdeasSoftware.TextMatchFilter = Nothing
        ' A null or empty search leaves filter as Nothing, which further down clears the renderer
        ' and the model filter so every row shows again; "ab" instead builds a filter matching
        ' "ab", "AB" or "Ab" under the default comparison.
        If Not String.IsNullOrEmpty(searchString) Then
            filter = New BrightIdeasSoftware.TextMatchFilter(olv, searchString, comparison)
        End If

        ' Text highlighting requires at least a default renderer
        If filter Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            ' The renderer assigned on the next line replaces this one, so the renderer kept has
            ' the filter and GDI text rendering turned off.
            olv.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer(filter)
            olv.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer() With {.Filter = filter, .UseGdiTextRendering = False}
        End If

        ' Some renderers keep their own copy of the filter. Let them know about our new filter
        Dim highlightingRenderer As BrightIdeasSoftware.HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, BrightIdeasSoftware.HighlightTextRenderer)
        If Not highlightingRenderer Is Nothing Then highlightingRenderer.Filter = filter

        ' Also, we can filter the whole list so only matching rows are shown
        olv.ModelFilter = filter

    End Sub

#End Region

End Class
