' Hosts a COM-creatable user control that shows the telephone routes of one PBX as a tree in an
' ObjectListView and lets the host add, edit, rename, delete and auto-fill them. The host calls
' Init with a settings object first, then Show with a key whose text after the first underscore is
' the PBX number. Show adds toolbar buttons and loads the rows through GetRoutes. Toolbar keys,
' context menu clicks and list keystrokes all lead to the same Add, Edit, Delete, Rename and
' Templates methods. Each of these opens its own SqlConnection and works through RouteRepository.
' Child rows load when a node expands, and AdjustMenuItems keeps the menu and toolbar enabled
' state in step with the selection.
Option Explicit On

Imports QuataRo.Controls.Tree
Imports QuataRo.Shared.Components
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports BrightIdeasSoftware
Imports tsAdmApplets.Obneren.DAL

''' <summary>
''' ComClass takes the three constants below as the class, interface and event identities that COM
''' clients bind to.
''' </summary>
<ComClass(RoutesEdit.ClassId, RoutesEdit.InterfaceId, RoutesEdit.EventsId)> Public Class RoutesEdit

#Region "ComInterOP"
    'These  GUIDs provide the COM identity for this class 
    'and its COM interfaces. If you change them, existing 
    'clients will no longer be able to access the class.
    Public Const ClassId As String = "5e585af7-ecb6-4953-944f-47077aeeb10a"
    Public Const InterfaceId As String = "53ac8ce8-ab6b-4ab9-bdad-4d82724dfd9a"
    Public Const EventsId As String = "14673e52-f7c1-4d2f-9fb5-0b77637abd8d"

    'A creatable COM class must have a Public Sub New() 
    'With no parameters, otherwise, the class will not be 
    'registered in the COM registry and cannot be created 
    'via CreateObject.
    Public Sub New()
        MyBase.New()

        'This call is required by the designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        OnCreateControl()
    End Sub

    ' Utility methods for registration (no need to modify).
    ' Maybe move to an assembly that won't be exported for COM.
    <ComRegisterFunction(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Private Shared Sub COMRegister(ByVal t As Type)
        ' Registration runs when the assembly is registered for COM, and the work is handed to the
        ' ComRegistration helper.
        ComRegistration.RegisterControl(t)
    End Sub
    <ComUnregisterFunction(), System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> Private Shared Sub COMUnregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region

#Region "Control Events"
    ''' <summary>
    ''' Shadowed with no arguments, so COM clients get plain Click and DblClick events; the base
    ''' Click and DoubleClick handlers below raise them.
    ''' </summary>
    Public Shadows Event Click()
    Public Shadows Event DblClick()

    Private Sub RoutesEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub
    Private Sub RoutesEdit_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub
    ''' <summary>
    ''' Redeclared so the property is a member of this class's COM interface; get and set pass
    ''' straight to the base control.
    ''' </summary>
    Public Shadows Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Shadows Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Colours cross the COM boundary as OLE colour integers, converted with the AxFocusHost
    ''' helpers in both directions.
    ''' </summary>
    Public Property ForegroundColor As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter always clears the base image; a non-null
    ''' value also shows an information box first.
    ''' </summary>
    Public Overrides Property BackgroundImage() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Image)
            If value IsNot Nothing Then
                MsgBox("Background images are not supported by this control.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub RoutesEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    ''' <summary>
    ''' Message &amp;H7 is WM_SETFOCUS and &amp;H210 is WM_PARENTNOTIFY. For &amp;H210, a wParam of
    ''' WM_LBUTTONDOWN (&amp;H201) or WM_RBUTTONDOWN (&amp;H204) means a child was clicked. Both
    ''' cases raise Enter, but a click only does so when focus was outside the control.
    ''' </summary>
    <SecurityPermission(SecurityAction.LinkDemand, UnmanagedCode:=True)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If (m.Msg = &H7) Then
            Me.OnEnter(New EventArgs)
        ElseIf (m.Msg = &H210) Then
            Dim wparam As IntPtr = m.WParam
            If ((wparam.ToInt32 = &H201) OrElse (m.WParam.ToInt32 = &H204)) Then
                If (Not Me.ContainsFocus) Then
                    Me.OnEnter(New EventArgs)
                End If
            End If
        End If
        ' Message 2 is WM_DESTROY; the control disposes itself unless disposal is already under
        ' way, and the base WndProc still runs afterwards.
        If ((m.Msg = 2) AndAlso ((Not Me.IsDisposed) AndAlso (Not Me.Disposing))) Then
            Dispose()
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Each child control added gets focus hooks that route its focus loss to HandleFocusLeave.
    ''' </summary>
    Private Sub RoutesEdit_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleFocusLeave)
    End Sub

    ''' <summary>
    ''' Returns early while focus is still inside the control. Otherwise it raises Leave and then,
    ''' if CausesValidation is set, Validating. A cancelled validation puts focus back on the active
    ''' child; when there is none, or nothing was cancelled, Validated is raised.
    ''' </summary>
    Friend Sub HandleFocusLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus Then Return
        Me.OnLeave(e)
        If Me.CausesValidation Then
            Dim validatingArgs As New System.ComponentModel.CancelEventArgs
            Me.OnValidating(validatingArgs)
            If validatingArgs.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Host settings object, read in Init; it also owns the toolbar buttons that Show adds and
    ''' AdjustMenuItems enables.
    ''' </summary>
    Private m_SetupSettings As tsSettingsModule.SetupSettings
    Private m_SqlConString As String
    ''' <summary>
    ''' Typed wrapper over lstRoutes, so the selected rows come back as Route without casts.
    ''' </summary>
    Private m_Routes As TypedObjectListView(Of Route)
    ''' <summary>
    ''' Set by GetRoutes to the selected row's ID before the list is cleared, or -1 when nothing is
    ''' selected.
    ''' </summary>
    Private m_CurrentID As Integer
    Private m_IsLoaded As Boolean = False
    ''' <summary>
    ''' PBX number parsed from the key in Show; every repository call and template query here is
    ''' scoped by it.
    ''' </summary>
    Private m_PBXID As Integer

    ''' <summary>
    ''' Must run before Show, because GetRoutes and the other operations use m_Routes,
    ''' m_SetupSettings and m_SqlConString. CType throws if pSettings is not a SetupSettings. The
    ''' connection string comes from the "MySqlConnection" option.
    ''' </summary>
    Sub Init(ByVal pSettings As Object)
        m_Routes = New TypedObjectListView(Of Route)(lstRoutes)

        m_SetupSettings = CType(pSettings, tsSettingsModule.SetupSettings)
        m_SqlConString = CStr(m_SetupSettings.GetOption("MySqlConnection"))
        Call ListViewState.ApplyMenuLabels(lstRoutes)

    End Sub

    Function ItemClick(ByVal Key As String) As Boolean
        ItemClick = False
    End Function

    ''' <summary>
    ''' For keys starting with "PBX", shows the tree context menu at the mouse position. It returns
    ''' False in every case.
    ''' </summary>
    Function PopupMenu(ByVal Key As String) As Boolean
        If Key Like "PBX*" Then
            mnuTreeContext.Show(Cursor.Position)
        End If
        Return False
    End Function


    ''' <summary>
    ''' Keys are compared in upper case, so "ts_add" works too. Every listed key returns True,
    ''' including TS_TEMPLATES and TS_SETASNOTPREFERRED, which run nothing. Unknown keys return
    ''' False.
    ''' </summary>
    Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case Key.ToUpper
            Case "TS_REFRESH"
                GetRoutes()
            Case "TS_ADD"
                AddRoute()
            Case "TS_PROPERTIES"
                EditRoute()
            Case "TS_REMOVE"
                DeleteRoute()
            Case "TS_SETASPREFERRED"
                EnableInput()
            Case "TS_RENAME"
                EditName()
            Case "TS_AUTOFILLROUTES"
                Templates()
            Case "TS_TEMPLATES", "TS_SETASNOTPREFERRED"
            Case "TS_SET_AS_DEFAULT"
                Defaults()
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Like "PBX*" matches any key beginning with "PBX"; with no Option Compare the match is
    ''' case-sensitive.
    ''' </summary>
    Function CanProcess(ByVal Key As String) As Boolean
        If Key Like "PBX*" Then
            Return True
        End If
        Return False
    End Function

    Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Always returns True; any failure, including a bad key, is shown to the user with the full
    ''' exception text.
    ''' </summary>
    Function Show(ByVal Key As String) As Boolean
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Takes the text after the first underscore: "PBX_12" gives IndexOf 3, Substring(4) is
            ' "12", and m_PBXID is 12. Without an underscore IndexOf is -1, so the whole key
            ' reaches CInt and throws.
            m_PBXID = CInt(Key.Substring(Key.IndexOf("_") + 1))

            With m_SetupSettings
                ' Separators are added with 1 as the last argument and the action buttons with 16.
                .AddButton("TS_SEPARATOR1", String.Empty, 1)
                .AddButton("TS_ADD", ResourceStrings.GetText002(), 16)
                .AddButton("TS_PROPERTIES", ResourceStrings.GetText079(), 16)
                .AddButton("TS_REMOVE", ResourceStrings.GetText073(), 16)
                .AddButton("TS_RENAME", ResourceStrings.GetText214(), 16)
                .AddButton("TS_SEPARATOR2", String.Empty, 1)
                .AddButton("TS_AUTOFILLROUTES", ResourceStrings.GetText023(), 16)

                '' Refresh listview

                GetRoutes()
                ' Runs after GetRoutes, so the saved state is applied to rows that are already
                ' loaded.
                RestoreListState()
            End With

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Delegates to the overload below with a case-insensitive, current-culture match.
    ''' </summary>
    Sub StartSearch(ByVal SearchString As String)
        FilterObjectListView(lstRoutes, SearchString)
    End Sub

    Function IsSearchSupported() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Saves the column and view state of lstRoutes under an empty key.
    ''' </summary>
    Private Sub SaveListState()
        Dim lvState As New ListViewState
        lvState.SaveObjectListViewState(lstRoutes, String.Empty)
        lvState = Nothing
    End Sub

    ''' <summary>
    ''' Errors are swallowed, so a missing or unreadable saved state leaves the list as GetRoutes
    ''' loaded it.
    ''' </summary>
    Private Sub RestoreListState()
        Dim upFilter As String

        Try
            upFilter = String.Empty
            ListViewState.RestoreObjectListViewState(lstRoutes, upFilter)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the top-level rows for m_PBXID. It re-wires the tree and column delegates on each
    ''' call, records the selection in m_CurrentID, clears the list and adds the phone group and the
    ''' second group. ExpandAll then pulls in children through GetChildren.
    ''' </summary>
    Private Sub GetRoutes()
        'Children
        lstRoutes.CanExpandGetter = AddressOf CanExpand
        lstRoutes.ChildrenGetter = AddressOf GetChildren
        Me.colProvider.AspectToStringConverter = AddressOf GetProviderName
        ' The second provider column shares the first one's converter, so both show names looked
        ' up by GetProviderName.
        Me.colProvider2.AspectToStringConverter = Me.colProvider.AspectToStringConverter
        Me.colRestrictStatus.AspectToStringConverter = AddressOf DoRestrictStatus
        Me.colIsExtension.AspectToStringConverter = AddressOf IsExtensionAsString

        If m_Routes.SelectedObject IsNot Nothing Then
            m_CurrentID = m_Routes.SelectedObject.ID
        Else
            m_CurrentID = -1
        End If
        Using connection As New SqlConnection(m_SqlConString)
            Try
                connection.Open()
                Dim ShowPhone As Boolean = True
                'Проверка поддержки трафика
                Dim ShowBoth As Boolean = True

                ' Exceptions from feature detection are ignored, which leaves both flags at their
                ' default of True.
                Try
                    Call PBXAbstract.FindPBXFeatureSupported(m_PBXID, m_SetupSettings, ShowPhone, ShowBoth)
                Catch exNoOptionSupported As Exception
                Catch exNoMSPPSupported As Exception
                End Try

                'Выводим список как телефонных, так и трафик линий
                If Not ShowPhone And Not ShowBoth Then
                    'По какой-то причине не идентифицировались. Наверное, Mediant Server. Покажем обе группы.
                    ShowPhone = True
                    ShowBoth = True
                End If

                lstRoutes.ClearObjects()

                If ShowPhone Then
                    ' Both searches use parent 0 for top-level rows and share the one open
                    ' connection; the third argument chooses the group.
                    Dim pRouteData As New RouteRepository(connection)
                    Dim coll As List(Of Route) = pRouteData.SearchRoutes(0, m_PBXID, False)
                    Me.lstRoutes.AddObjects(coll)
                End If

                If ShowBoth Then
                    Dim pRouteData As New RouteRepository(connection)
                    Dim coll As List(Of Route) = pRouteData.SearchRoutes(0, m_PBXID, True)
                    lstRoutes.AddObjects(coll)
                End If

                ' Expanding every node calls GetChildren once for each row whose ChildsCount is
                ' positive, and each of those calls opens its own connection.
                Me.lstRoutes.ExpandAll()

            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using

    End Sub

    Private Sub AddRoute()
        Using connection As New SqlConnection(m_SqlConString)
            Try

                ' Adding needs a selected row whose ItemType is 1, 2 or 3, matching the rule
                ' AdjustMenuItems uses for mnuAdd.
                If m_Routes.SelectedObject Is Nothing Then Return

                If Not (m_Routes.SelectedObject.ItemType = 2 Or m_Routes.SelectedObject.ItemType = 1 Or m_Routes.SelectedObject.ItemType = 3) Then Return
                Cursor.Current = Cursors.WaitCursor

                Dim RouteAdd As New frmRouteEdit

                With RouteAdd
                    .cnString = m_SqlConString
                    .PBXID = m_PBXID
                    ._sourceRoute = m_Routes.SelectedObject
                End With

                If RouteAdd.ShowDialog = DialogResult.OK Then
                    ' Raising ChildsCount makes CanExpand return True for a node that had no
                    ' children, so Expand loads the new child through GetChildren.
                    m_Routes.SelectedObject.ChildsCount += 1

                    lstRoutes.RefreshObject(m_Routes.SelectedObject)
                    lstRoutes.Expand(m_Routes.SelectedObject)
                End If
            Catch

            End Try

        End Using
    End Sub

    Private Sub Defaults()

    End Sub

    Private Sub DeleteRoute()
        Dim Connection As SqlConnection
        Dim pRoutes As RouteRepository

        Dim deletedItems As New List(Of Route)
        Try
            If m_Routes.SelectedObjects.Count <= 0 Then Return
            ' Asks once for the whole selection, with the count of selected rows formatted into
            ' the question.
            If MessageBox.Show(String.Format(ResourceStrings.GetText075(), m_Routes.SelectedObjects.Count), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            Cursor.Current = Cursors.WaitCursor

            Connection = New SqlConnection(m_SqlConString)
            With Connection
                Try
                    .Open()
                    pRoutes = New RouteRepository(Connection)
                    For Each rt As Route In m_Routes.SelectedObjects

                        ' And binds tighter than Or, so a row is skipped when RouteNumber is -1,
                        ' or when it is -2 and Gateway is empty.
                        If rt.RouteNumber = -1 Or rt.RouteNumber = -2 And String.IsNullOrEmpty(rt.Gateway) Then Continue For

                        ' Only rows the repository reports as deleted are collected, and only
                        ' their parents are refreshed afterwards.
                        If pRoutes.DeleteRoute(rt) Then
                            deletedItems.Add(rt)
                        End If

                    Next
                    pRoutes = Nothing

                    For Each runRoute As Route In deletedItems
                        ' Refreshing the parent re-reads its children, so deleted rows drop out of
                        ' the tree.
                        lstRoutes.RefreshObject(lstRoutes.GetParent(runRoute))
                    Next

                Catch : Finally
                    ' The connection is disposed whether or not the loop fails; an error ends the
                    ' remaining deletes silently.
                    If Connection IsNot Nothing Then DirectCast(Connection, IDisposable).Dispose()
                End Try
            End With

        Catch ex As Exception
        End Try

    End Sub

    Private Sub EditRoute()
        Try
            If m_Routes.SelectedObject Is Nothing Then Return
            Dim RouteEdit As New frmRouteEdit
            With RouteEdit
                .cnString = m_SqlConString
                ' The dialog loads the route by ID, unlike AddRoute, which passes the selected
                ' Route as the source.
                .ID = m_Routes.SelectedObject.ID
                .PBXID = m_PBXID

            End With

            If RouteEdit.ShowDialog = DialogResult.OK Then
                Dim Sender As Object = lstRoutes.GetParent(m_Routes.SelectedObject)
                ' Top-level rows have no parent, so the whole list is reloaded; for a child, only
                ' its parent node is refreshed.
                If Sender Is Nothing Then
                    GetRoutes()
                Else
                    lstRoutes.RefreshObject(Sender)
                End If
            End If
        Catch
        End Try

    End Sub

    Private Sub EditName()
        If lstRoutes.SelectedItem IsNot Nothing Then
            ' Edits column 0, which raises CellEditStarting and then CellEditFinishing below.
            lstRoutes.EditSubItem(lstRoutes.SelectedItem, 0)
        End If
    End Sub

    Private Sub lstRoutes_CellEditFinishing(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstRoutes.CellEditFinishing
        If e.Cancel Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Using Connection As New SqlConnection(m_SqlConString)
            Try
                ' An empty name skips the update without cancelling the edit, so nothing is
                ' written to the database.
                If e.NewValue.ToString.Length > 0 Then
                    Connection.Open()
                    Dim pRoute As New RouteRepository(Connection)

                    ' The write goes to the selected row. On success, the edited row's parent is
                    ' refreshed. A false result or any exception cancels the edit and keeps the
                    ' old text.
                    If pRoute.UpdateRouteValue(m_Routes.SelectedObject, e.NewValue.ToString) Then
                        lstRoutes.RefreshObject(lstRoutes.GetParent(e.RowObject))
                    Else
                        e.Cancel = True
                    End If

                End If
            Catch
                e.Cancel = True
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Runs on every selection change and sets the context menu first. The toolbar then mirrors the
    ''' menu, so the two always agree.
    ''' </summary>
    Private Sub AdjustMenuItems(ByVal sender As Object, ByVal e As EventArgs) Handles lstRoutes.SelectionChanged
        Dim PBXSelected As Boolean = m_Routes.SelectedObject IsNot Nothing
        Dim RouteSelected As Boolean = m_Routes.SelectedObjects.Count > 0
        'Меню Объекта
        mnuAdd.Enabled = PBXSelected AndAlso (m_Routes.SelectedObject.ItemType = 2 Or m_Routes.SelectedObject.ItemType = 1 Or m_Routes.SelectedObject.ItemType = 3)
        mnuRemove.Enabled = RouteSelected
        mnuEdit.Enabled = PBXSelected
        ' Rename is refused for ItemType 1 and 2, while Add accepts 1, 2 and 3, so a type 3 row
        ' can be both renamed and added to.
        mnuRename.Enabled = PBXSelected AndAlso Not (m_Routes.SelectedObject.ItemType = 2 Or m_Routes.SelectedObject.ItemType = 1)
        'Меню панели инструментов
        m_SetupSettings.SetEnabled("TS_PROPERTIES", PBXSelected)
        m_SetupSettings.SetEnabled("TS_REMOVE", RouteSelected)
        m_SetupSettings.SetEnabled("TS_RENAME", mnuRename.Enabled)
        m_SetupSettings.SetEnabled("TS_ADD", mnuAdd.Enabled)
    End Sub

    Private Sub lstRoutes_CellEditStarting(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstRoutes.CellEditStarting
        Select Case DirectCast(e.RowObject, Route).ItemType
            ' Rows of these three kinds cannot be edited.
            Case Route.RouteItemKind.route_add, Route.RouteItemKind.route_cat, Route.RouteItemKind.contract_add
                e.Cancel = True
            Case Else
                Dim GlobalText As String = e.Value.ToString
                ' Only the text after the first "|" is edited: "12|North" becomes "North". With no
                ' "|", IndexOf is -1 and the whole text is kept.
                e.NewValue = GlobalText.Substring(GlobalText.IndexOf("|") + 1)
                e.Control.Text = (CStr(e.NewValue))
                ' The handler is attached to the editor each time an edit starts, so every typed
                ' character passes through NameKeyPress.
                AddHandler e.Control.KeyPress, AddressOf NameKeyPress
        End Select
    End Sub
    Private Sub NameKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim c As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        ' The character is replaced only when the round trip through the code page changed it.
        If e.KeyChar <> c Then e.KeyChar = c
    End Sub

    Private Sub EnableInput()
    End Sub

    Private Sub FilterObjectListView(ByVal olv As BrightIdeasSoftware.ObjectListView, ByVal text As String)
        FilterObjectListView(olv, text, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' An empty or null text removes the filter and the highlight renderer, so the full list shows
    ''' again. Otherwise rows are filtered by the text and matches are highlighted without GDI text
    ''' rendering.
    ''' </summary>
    Private Sub FilterObjectListView(ByVal olv As BrightIdeasSoftware.ObjectListView, ByVal text As String, ByVal comparison As StringComparison)
        Dim filter As BrightIdeasSoftware.TextMatchFilter = Nothing

        If Not String.IsNullOrEmpty(text) Then
            filter = New BrightIdeasSoftware.TextMatchFilter(olv, text, comparison)
        End If

        ' Setup a default renderer to draw the filter matches
        If filter Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            olv.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer(filter)
            olv.DefaultRenderer = New HighlightTextRenderer() With {
                .Filter = filter,
                .UseGdiTextRendering = False
                }
        End If

        ' Some lists have renderers already installed
        Dim highlighter As BrightIdeasSoftware.HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, BrightIdeasSoftware.HighlightTextRenderer)
        ' A column 0 renderer that already highlights is given the same filter, so it marks the
        ' same matches.
        If highlighter IsNot Nothing Then
            highlighter.Filter = filter
        End If

        ' The model filter is set last, after the renderers have been updated.
        olv.ModelFilter = filter
    End Sub

    Private Sub lstRoutes_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles lstRoutes.KeyPress
        ' Enter, character 13, opens the edit dialog for the selected row.
        If e.KeyChar = Chr(13) Then EditRoute()
    End Sub

    Private Sub lstRoutes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstRoutes.KeyDown
        ' Bound to KeyDown, so Delete starts the confirmation before the key is released.
        If e.KeyCode = Keys.Delete Then DeleteRoute()
    End Sub

    Private Sub lstRoutes_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstRoutes.DoubleClick
        EditRoute()
    End Sub

    Private Sub Templates()
        Cursor.Current = Cursors.WaitCursor
        Dim ChildCollection As New List(Of String)
        Using connection As New SqlConnection(m_SqlConString)
            Try
                connection.Open()

                Dim addCommand As New SqlCommand(ResourceStrings.GetText237(), connection)

                addCommand.Parameters.AddWithValue("@PBXID", m_PBXID)
                Dim pDataReader As SqlDataReader = addCommand.ExecuteReader
                ' Each reader is closed before the repository writes on the same connection,
                ' because a SqlConnection without multiple active result sets cannot run another
                ' command while a reader is open.
                Using pDataReader
                    While pDataReader.Read
                        ChildCollection.Add(pDataReader(0).ToString)
                    End While
                End Using

                Dim pRouteData As RouteRepository
                Dim pRoute As String
                pRouteData = New RouteRepository(connection)
                For Each pRoute In ChildCollection
                    ' A value CInt cannot convert throws; the empty Catch then stops the remaining
                    ' adds and skips the reload.
                    pRouteData.AddRoute(m_PBXID, CInt(pRoute), -1)
                Next
                pRouteData = Nothing
                ChildCollection.Clear()

                addCommand = New SqlCommand(ResourceStrings.GetText236(), connection)
                addCommand.Parameters.AddWithValue("@PBXID", m_PBXID)
                pDataReader = addCommand.ExecuteReader
                Using pDataReader
                    While pDataReader.Read
                        ChildCollection.Add(pDataReader(0).ToString)
                    End While
                End Using
                pRouteData = New RouteRepository(connection)
                For Each pRoute In ChildCollection
                    pRouteData.AddFeatureRoute(m_PBXID, pRoute)
                Next
                pRouteData = Nothing

                GetRoutes()
            Catch
            End Try
        End Using


    End Sub

    Private Sub mnuRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        DeleteRoute()
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        EditRoute()
    End Sub

    Private Sub mnuRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        EditName()
    End Sub

    Private Sub AutoFillRoutesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoFillRoutesToolStripMenuItem.Click
        Templates()
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        AddRoute()
    End Sub

    Private Sub mnuTreeRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeRefresh.Click
        Try
            GetRoutes()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' ChildsCount decides whether a node shows an expander; AddRoute raises it after a successful
    ''' add.
    ''' </summary>
    Private Shared Function CanExpand(ByVal model As Object) As Boolean
        Dim item As Route = CType(model, Route)
        Return item.ChildsCount > 0
    End Function

    ''' <summary>
    ''' Loads a node's children by parent ID with PBX 0, using a new connection on each expand. Any
    ''' error returns Nothing, and the node then shows no children.
    ''' </summary>
    Private Function GetChildren(ByVal model As Object) As IEnumerable
        Dim parentRoute As Route = CType(model, Route)
        Using connection As New SqlConnection(m_SqlConString)
            Try
                connection.Open()
                Dim pRouteData As New RouteRepository(connection)
                Return pRouteData.SearchRoutes(parentRoute.ID, 0, False)
            Catch
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Opens a connection for every provider cell it formats. Any exception, such as CInt failing
    ''' on the cell value, returns Nothing.
    ''' </summary>
    Private Function GetProviderName(ByVal value As Object) As String
        Using connection As New SqlConnection(m_SqlConString)
            Try
                connection.Open()
                Dim providers As New ProviderRepository(connection)
                Return providers.GetProviderById(CInt(value)).Name
            Catch
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Any nonzero status maps to resource text 218, and zero maps to text 172.
    ''' </summary>
    Private Shared Function DoRestrictStatus(ByVal value As Object) As String
        If CInt(value) <> 0 Then
            Return ResourceStrings.GetText218()
        End If
        Return ResourceStrings.GetText172()
    End Function

    ''' <summary>
    ''' False maps to resource text 162, and True maps to text 252.
    ''' </summary>
    Private Shared Function IsExtensionAsString(ByVal value As Object) As String
        If Not CBool(value) Then
            Return ResourceStrings.GetText162()
        End If
        Return ResourceStrings.GetText252()
    End Function
End Class
