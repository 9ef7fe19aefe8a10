' Hosts a COM-visible user control that lists providers from a SQL Server database in an
' ObjectListView and mirrors each provider as a branch of a settings tree owned by a host
' SetupSettings object. The host must call Init first, which stores the settings object and
' connection string and builds the tree branches, and then Show, which adds toolbar buttons and
' loads the list. Later toolbar keys arrive through ToolbarPressed and reach the same handlers as
' the context menus and keys. Each database action opens its own SqlConnection, works through
' ProviderRepository, and then updates the list and the tree so the two stay in step. Focus,
' enter, leave and validation events are raised by hand so the control behaves like a normal
' control inside its COM host.
Imports BrightIdeasSoftware

''' <summary>
''' The three GUID constants below are passed to ComClass and fix the identity of the class, its
''' interface and its event interface for COM clients, so changing any of them breaks existing
''' registrations.
''' </summary>
<ComClass(ProvidersEdit.ClassId, ProvidersEdit.InterfaceId, ProvidersEdit.EventsId)> _
Public Class ProvidersEdit

#Region "COM GUIDs"
    Public Const ClassId As String = "e50f075c-2469-4ce8-96e7-bbf6dd7f7a5a"
    Public Const InterfaceId As String = "83698fde-6091-400d-91b1-597881ec49bb"
    Public Const EventsId As String = "f4ee472f-f3be-42aa-86db-e9d3b7706c25"
#End Region

    ''' <summary>
    ''' Shadows the Control events so COM clients see parameterless Click and DblClick events,
    ''' raised by the two handlers further down.
    ''' </summary>
    Public Shadows Event Click()
    Public Shadows Event DblClick()

    ''' <summary>
    ''' The host's settings object, set in Init; it owns the tree and the toolbar, and every tree or
    ''' button change goes through it.
    ''' </summary>
    Private psetup As tsSettingsModule.SetupSettings
    ''' <summary>
    ''' Connection string read from the host options in Init; every database method opens a fresh
    ''' connection with it.
    ''' </summary>
    Private connstr As String
    ''' <summary>
    ''' Typed wrapper over lstProviders, created in Init, so SelectedObject and SelectedObjects come
    ''' back as Provider instead of Object.
    ''' </summary>
    Private ProviderList As BrightIdeasSoftware.TypedObjectListView(Of Obneren.DAL.Provider)
    ''' <summary>
    ''' ID of the row selected before a refresh, used to reselect the same provider afterwards; -1
    ''' means no row was selected.
    ''' </summary>
    Private CurrentID As Integer
    Private scriptIDListAvailable As Boolean = False

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Raise Load event
        Me.OnCreateControl()
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ' Registration is handed to ComRegistration, which runs when the assembly is registered
        ' for COM.
        ComRegistration.RegisterControl(t)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    Private Sub ProvidersEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Forwards the event to COM clients as the shadowed Click event.
        RaiseEvent Click()
    End Sub

    Private Sub ProvidersEdit_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DblClick()
    End Sub

    Public Shadows Property Visible() As Boolean
        Get
            ' Visible and Enabled are shadowed only to pass straight through to the base control,
            ' which exposes them again on the COM interface.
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

    Public Property ForegroundColor() As Integer
        Get
            ' COM clients pass colours as OLE colour integers, so both colour properties convert
            ' through AxFocusHost in each direction.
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
            ' The control never shows a background image: the getter always returns Nothing.
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            ' A non-null image only produces an information message; the base property is then
            ' cleared either way.
            If Not (Value Is Nothing) Then MsgBox(StringResolver.DecodeString(1237674420), MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub ProvidersEdit_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        ' When the control itself gets focus it passes it on to its first child control through
        ' AxFocusHost.
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    ' обрабатываем приход фокуса
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message 7 raises Enter directly. For message 528 only the WParam values 513 and 516
        ' count, and Enter is raised only when focus is not already inside the control, so
        ' clicking a child of an already-focused control does not raise Enter twice.
        If m.Msg = 7 Then
            OnEnter(New EventArgs())
        ElseIf m.Msg = 528 Then
            If m.WParam.ToInt32 = 513 _
            OrElse m.WParam.ToInt32 = 516 Then

                If Not Me.ContainsFocus Then
                    OnEnter(New EventArgs())
                End If
            End If
        ElseIf m.Msg = 2 Then
            ' Message 2 disposes the control unless disposal is already under way; MyBase.WndProc
            ' below still receives every message, including this one.
            If Not IsDisposed AndAlso Not Disposing Then Me.Dispose()
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub ProvidersEdit_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        ' Every child added to the control gets its focus events hooked, so HandleControlLeave
        ' runs whenever any child loses focus.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleControlLeave)
    End Sub

    ''' <summary>
    ''' Called when a child loses focus. It acts only when focus has left the whole control, then
    ''' raises Leave and, if CausesValidation is set, Validating; a cancelled Validating puts focus
    ''' back on the active child, otherwise Validated is raised.
    ''' </summary>
    Friend Sub HandleControlLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus Then Exit Sub

        OnLeave(e)
        If CausesValidation Then
            Dim ce As New System.ComponentModel.CancelEventArgs()
            OnValidating(ce)
            If ce.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If
    End Sub

    Public Sub Init(ByVal pSettings As Object)
        ' The typed wrapper must exist before fillServers and before any refresh, because
        ' btRefresh_Click reads its SelectedObject.
        ProviderList = New BrightIdeasSoftware.TypedObjectListView(Of Obneren.DAL.Provider)(lstProviders)
        psetup = CType(pSettings, tsSettingsModule.SetupSettings)
        connstr = CStr(psetup.GetOption(StringResolver.DecodeString(1237675709)))
        ' The "Providers" root node is added before fillServers, since every provider branch is
        ' attached under that key.
        psetup.AddTreeSubitem("Providers", ResourceStrings.GetText007(), StringResolver.DecodeString(1237675658))
        ListViewState.ApplyMenuLabels(lstProviders)
        fillServers()
    End Sub

    ''' <summary>
    ''' Has no body, so it always returns the default False.
    ''' </summary>
    Public Function ItemClick(ByVal Key As String) As Boolean
    End Function

    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' Only the "Providers" key opens the tree context menu at the cursor; the function always
        ' returns the default False.
        Select Case Key
            Case "Providers" : mnuTree.Show(Cursor.Position)
        End Select
    End Function

    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' The key is upper-cased first, so the button added in Show with the key "Providers" still
        ' matches the "PROVIDERS" case. Known keys return True; any other key returns False so the
        ' host can handle it.
        Select Case Key.ToUpper
            Case "AM_REFRESH" : btRefresh_Click()
            Case "AM_ADD" : btAdd_Click()
            Case "AM_EDIT" : btEdit_Click()
            Case "AM_REMOVE" : btRemove_Click()
            Case "AM_FIND" : btImportISX_Click()
            Case "AM_RENAME" : btRename_Click()
            Case "IMPORT" : btImport_Click(Nothing, EventArgs.Empty)
            Case "PROVIDERS" : mnuTreeImportOnline_Click(Nothing, EventArgs.Empty)
            Case "EXPORT" : mnuExport_Click(Nothing, EventArgs.Empty)
            Case StringResolver.DecodeString(1237676743) : btAddCopy_Click()
            Case Else : Return False
        End Select
        Return True
    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Like without wildcard characters works as a plain comparison here, so only the
        ' "Providers" key returns True and every other key returns the default False.
        If Key Like "Providers" Then Return True
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    Public Function Show(ByVal Key As String) As Boolean
        Try
            With psetup
                ' Adds the toolbar buttons whose keys ToolbarPressed and btEdit_Change use, then
                ' loads the list and restores the saved column layout; any error is shown and Show
                ' still returns True.
                .AddButton(StringResolver.DecodeString(1237675607), String.Empty, 1)
                .AddButton("AM_ADD", ResourceStrings.GetText002(), 16)
                .AddButton(StringResolver.DecodeString(1237676743), ResourceStrings.GetText001(), 16)
                .AddButton("AM_EDIT", ResourceStrings.GetText079(), 16)
                .AddButton("AM_REMOVE", ResourceStrings.GetText073(), 16)
                .AddButton("AM_RENAME", ResourceStrings.GetText214(), 16)
                .AddButton(StringResolver.DecodeString(1237676721), String.Empty, 1)
                .AddButton("IMPORT", LocalizedText.GetLocalizedText01(), 16)
                .AddButton("Providers", ResourceStrings.GetText130(), 16)
                .AddButton("EXPORT", ResourceStrings.GetText089(), 16)
                btRefresh_Click()
                RestoreColumnState()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function

    Public Sub StartSearch(ByVal SearchString As String)
        SearchListView(lstProviders, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

    Private Sub SaveColumnState()
        Dim lstState As New ListViewState
        ' Saves under an empty key, the same key RestoreColumnState reads back.
        lstState.SaveObjectListViewState(lstProviders, String.Empty)
        lstState = Nothing
    End Sub

    Private Sub RestoreColumnState()
        Try
            ' Errors are swallowed, so a missing or unreadable saved layout leaves the columns as
            ' they are.
            ListViewState.RestoreObjectListViewState(lstProviders, String.Empty)
        Catch
        End Try
    End Sub

    Private Sub btRefresh_Click()
        ' Remembers the selected ID before SetObjects replaces the rows, because the selection is
        ' lost when the list is reloaded.
        If Not ProviderList.SelectedObject Is Nothing Then
            Me.CurrentID = Me.ProviderList.SelectedObject.ID
        Else
            Me.CurrentID = -1
        End If
        Using connection As New SqlClient.SqlConnection(connstr)

            Try
                connection.Open()
                Dim ServersDAL As New ProviderRepository(connection)
                Dim res As List(Of Obneren.DAL.Provider) = ServersDAL.GetAllProviders()
                lstProviders.SetObjects(res)
                ' The first row is selected by default and then replaced by the remembered row if
                ' it is still there. Example: with ID 5 selected before the refresh, row 5 is
                ' selected again; if row 5 was deleted meanwhile, the first row stays selected. An
                ' ID of 0 or less is never looked up.
                If res.Count > 0 Then
                    lstProviders.SelectObject(res(0))
                End If
                If CurrentID > 0 Then
                    For Each p As Obneren.DAL.Provider In res
                        If p.ID = Me.CurrentID Then
                            lstProviders.SelectObject(p)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                ' Load errors are shown with the exception message inserted into a resource text;
                ' the list keeps whatever rows it had.
                MessageBox.Show(String.Format(ResourceStrings.GetText055(), ex.Message), _
                        Application.ProductName, _
                        MessageBoxButtons.OK, _
                        MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    Private Sub btAdd_Click()
        Using connection As New SqlClient.SqlConnection(connstr)
            Try
                connection.Open()
                Cursor.Current = Cursors.WaitCursor
                Dim ProvidersDAL As New ProviderRepository(connection)
                ' Inserts a provider with a default name from resources and reads it back by the
                ' returned ID, so the tree branch is built from the stored row.
                Dim itemID As Integer = ProvidersDAL.AddProvider(ResourceStrings.GetText159())
                Dim dataset As Obneren.DAL.Provider = ProvidersDAL.GetProviderById(itemID)
                ShowAddNodesToTree(dataset, connection)
                ' Selects the new provider's tree node, whose key is the provider prefix followed
                ' by the ID, as built in AddProviderTreeItems. Any error in this method is
                ' swallowed without a message.
                psetup.SelectNode(StringResolver.DecodeString(1237655916) & itemID)
                ProvidersDAL = Nothing
            Catch

            End Try

        End Using
    End Sub

    Private Sub btAddCopy_Click()
        Using iDialog As New ProviderPickerForm
            ' The picker is loaded from the same connection string; nothing happens unless the
            ' user confirms with OK.
            iDialog.LoadProviders(connstr, False)
            If iDialog.ShowDialog() = DialogResult.OK Then
                Dim iProvider As Obneren.DAL.Provider = iDialog.GetSelectedProvider()
                Cursor.Current = Cursors.WaitCursor
                Dim currentConnection As New SqlClient.SqlConnection(connstr)
                Try
                    Dim providerID As Integer
                    currentConnection.Open()
                    Dim providerDAL As New ProviderRepository(currentConnection)
                    ' Stores a name built from a resource format and the picked provider's name,
                    ' and takes the returned ID as the provider to load.
                    providerID = providerDAL.UpdateProviderName(iProvider.ID, _
                                                        String.Format(ResourceStrings.GetText068(), iProvider.Name))
                    ' A returned ID of 0 or less is turned into an exception so the message box
                    ' below reports it.
                    If providerID > 0 Then
                        iProvider = providerDAL.GetProviderById(providerID)
                    Else
                        Throw New Exception(ResourceStrings.GetText049())
                    End If
                    providerDAL = Nothing
                    ' The reloaded provider is added to the tree and to the list directly, without
                    ' a full refresh.
                    AddProviderTreeItems(iProvider, psetup)
                    lstProviders.AddObject(iProvider)
                Catch ex As Exception
                    MessageBox.Show(String.Format(ResourceStrings.GetText049(), ex.Message), _
                                    Application.ProductName, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)

                Finally
                    ' The connection is disposed in Finally, so it is closed on success and on
                    ' error.
                    If Not currentConnection Is Nothing Then currentConnection.Dispose()
                End Try
            End If
        End Using
    End Sub

    Private Sub btRemove_Click()
        Dim selectedList As New List(Of Obneren.DAL.Provider)
        Try
            ' Nothing happens when no rows are selected; the confirmation text receives the number
            ' of selected rows.
            If Me.ProviderList.SelectedObjects.Count > 0 Then
                If MessageBox.Show(String.Format(ResourceStrings.GetText075(), Me.ProviderList.SelectedObjects.Count), _
                                                Application.ProductName, _
                                                MessageBoxButtons.YesNo, _
                                                MessageBoxIcon.Question) = DialogResult.Yes Then
                    Cursor.Current = Cursors.WaitCursor
                    Dim connection As New SqlClient.SqlConnection(connstr)
                    Try
                        connection.Open()
                        Dim ProvidersDAL As New ProviderRepository(connection)
                        ' Each selected provider is deleted separately; only those the repository
                        ' reports as deleted are collected and have their tree branch removed.
                        For Each item As Obneren.DAL.Provider In ProviderList.SelectedObjects
                            If ProvidersDAL.DeleteProvider(item) Then
                                selectedList.Add(item)
                                psetup.RemoveTreeSubitem(StringResolver.DecodeString(1237655916) & item.ID)
                            End If
                        Next
                        ProvidersDAL = Nothing
                        Me.lstProviders.RemoveObjects(selectedList)
                    Catch ex As Exception
                        ' After an error only the providers already deleted are taken out of the
                        ' list, so the list still shows every row that remains in the database.
                        Me.lstProviders.RemoveObjects(selectedList)
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Finally
                        If Not connection Is Nothing Then connection.Dispose()
                    End Try
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then removes the provider's tree branch and moves the selection to
    ''' the "Providers" node. If the ID is not in the database, nothing changes. An error of the
    ''' delete is shown in a message box.
    ''' </summary>
    Friend Shared Sub DeleteProvider(ByVal psetup As tsSettingsModule.SetupSettings, ByVal connstr As String, ByVal id As Integer)
        Try
            If MessageBox.Show(ResourceStrings.GetText022(), _
                                            Application.ProductName, _
                                            MessageBoxButtons.YesNo, _
                                            MessageBoxIcon.Question) = DialogResult.Yes Then
                ' Shared so it can be called without an instance of this control; the settings
                ' object and connection string come in as arguments instead of fields.
                Cursor.Current = Cursors.WaitCursor
                Dim connection As New SqlClient.SqlConnection(connstr)
                Try
                    connection.Open()
                    Dim ProvidersDAL As New ProviderRepository(connection)
                    If ProvidersDAL.DeleteProviderById(id) Then
                        psetup.RemoveTreeSubitem(StringResolver.DecodeString(1237655916) & id)
                        psetup.SelectNode("Providers")
                    End If
                    ProvidersDAL = Nothing
                Catch ex As Exception
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    If Not connection Is Nothing Then connection.Dispose()
                End Try
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btEdit_Click()
        Try
            If Not ProviderList.SelectedObject Is Nothing Then
                ' Editing means selecting the provider's node in the host tree, whose key is the
                ' provider prefix plus the ID; errors are swallowed.
                psetup.SelectNode(StringResolver.DecodeString(1237655916) & ProviderList.SelectedObject.ID.ToString)
            End If
        Catch
        End Try
    End Sub

    Private Sub btRename_Click()
        If Not Me.lstProviders.SelectedItem Is Nothing Then
            ' Starts in-place editing of column 0; the result is handled by provider_Renamed.
            Me.lstProviders.EditSubItem(Me.lstProviders.SelectedItem, 0)
        End If
    End Sub

    Private Sub provider_Renamed(ByVal sender As Object, ByVal e As CellEditEventArgs) Handles lstProviders.CellEditFinishing
        ' A cancelled edit is ignored. An empty new name does nothing and leaves the edit in
        ' place.
        If e.Cancel Then Exit Sub
        Cursor.Current = Cursors.WaitCursor
        Using connection As New SqlClient.SqlConnection(connstr)
            Try
                If e.NewValue.ToString.Length > 0 Then
                    connection.Open()
                    Dim ProvidersDAL As New ProviderRepository(connection)
                    ' When the update reports more than zero, the tree node for the same ID is
                    ' fetched and its text set to the new name through late-bound calls, so the
                    ' tree shows the new name too.
                    If ProvidersDAL.UpdateProvider(ProviderList.SelectedObject.ID, e.NewValue.ToString, Nothing) > 0 Then
                        Dim treeItem As Object = CallByName(psetup.TreeObject, StringResolver.DecodeString(1237648007), CallType.Get, _
                                                            StringResolver.DecodeString(1237655916) & ProviderList.SelectedObject.ID)
                        CallByName(treeItem, StringResolver.DecodeString(1237676021), CallType.Let, e.NewValue.ToString)
                    Else
                        e.Cancel = True ' отменяем редактирование
                    End If
                End If
            Catch
                ' Any failure cancels the edit, so the list keeps the old name.
                e.Cancel = True
            End Try
        End Using
    End Sub

    Private Sub btEdit_Change(ByVal sender As Object, ByVal e As EventArgs) Handles lstProviders.SelectionChanged
        ' Actions that need a selected provider are enabled or disabled together, in the context
        ' menu and in the host toolbar; the toolbar keys match those added in Show.
        Dim enable As Boolean = Not ProviderList.SelectedObject Is Nothing
        mnuRemove.Enabled = enable
        mnuEdit.Enabled = enable
        mnuRename.Enabled = enable
        mnuExport.Enabled = enable
        psetup.SetEnabled("AM_EDIT", enable)
        psetup.SetEnabled("AM_REMOVE", enable)
        psetup.SetEnabled("AM_RENAME", enable)
        psetup.SetEnabled("EXPORT", enable)
    End Sub

    Private Sub prov_BeginEdit(ByVal sender As Object, ByVal e As CellEditEventArgs) Handles lstProviders.CellEditStarting
        ' The editor control exists only while editing, so the key filter is attached each time an
        ' edit starts.
        AddHandler e.Control.KeyPress, AddressOf ValidateText
    End Sub

    Private Sub ValidateText(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Encodes the typed character with the current culture's ANSI code page and turns the
        ' first byte back into a character. A character that code page can represent is left
        ' unchanged; any other is replaced by whatever byte the encoding substitutes, so names
        ' stay within that code page.
        Dim setvalue As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes({e.KeyChar})(0))
        If e.KeyChar <> setvalue Then e.KeyChar = setvalue
    End Sub

    Private Sub btImportISX_Click()
    End Sub

    ''' <summary>
    ''' Adds one tree branch for each provider in the database; errors are swallowed, which leaves
    ''' the tree with whatever branches were added before the failure.
    ''' </summary>
    Private Sub fillServers()
        Using connection As New SqlClient.SqlConnection(connstr)
            Try
                connection.Open()
                Dim ProvidersDAL As New ProviderRepository(connection)
                For Each prov As Obneren.DAL.Provider In ProvidersDAL.GetAllProviders()
                    ShowAddNodesToTree(prov, connection)
                Next
                ProvidersDAL = Nothing
            Catch

            End Try
        End Using
    End Sub

    Private Sub ShowAddNodesToTree(ByVal p As Obneren.DAL.Provider, ByVal c As SqlClient.SqlConnection)
        AddProviderTreeItems(p, psetup)
    End Sub

    Friend Shared Sub AddProviderTreeItems(ByVal p As Obneren.DAL.Provider, _
                                         ByVal pset As tsSettingsModule.SetupSettings)
        ' The parent key is a prefix plus the provider ID; the six child nodes use other prefixes
        ' with the same ID and hang under the parent. Example: for ID 12 each of the seven keys
        ' ends in "12", which is how other methods find the branch again by ID alone.
        Dim Name As String = String.Concat(StringResolver.DecodeString(1237655916), CStr(p.ID))
        pset.AddTreeSubitem(Name, p.Name, "Providers")
        pset.AddTreeSubitem(String.Concat(StringResolver.DecodeString(1237676718), CStr(p.ID)), ResourceStrings.GetText209(), Name)
        pset.AddTreeSubitem(String.Concat(StringResolver.DecodeString(1237657308), CStr(p.ID)), ResourceStrings.GetText210(), Name)
        pset.AddTreeSubitem(String.Concat(StringResolver.DecodeString(1237657281), CStr(p.ID)), ResourceStrings.GetText211(), Name)
        pset.AddTreeSubitem(String.Concat(StringResolver.DecodeString(1237657276), CStr(p.ID)), ResourceStrings.GetText207(), Name)
        pset.AddTreeSubitem(String.Concat(StringResolver.DecodeString(1237657250), CStr(p.ID)), ResourceStrings.GetText206(), Name)
        pset.AddTreeSubitem(String.Concat(StringResolver.DecodeString(1237657234), CStr(p.ID)), ResourceStrings.GetText208(), Name)
    End Sub

    Private Sub SearchListView(ByVal olv As BrightIdeasSoftware.ObjectListView, ByVal searchString As String)
        ' Searches without regard to case in the current culture.
        SearchListView(olv, searchString, System.StringComparison.CurrentCultureIgnoreCase)
    End Sub

    Private Sub SearchListView(ByVal olv As BrightIdeasSoftware.ObjectListView, ByVal searchString As String, ByVal stringComparison As StringComparison)
        ' Use an adaptor to an ObjectListView filter to do the real work.
        Dim txtFilter As BrightIdeasSoftware.TextMatchFilter = Nothing
        ' A null or empty string leaves the filter as Nothing, which clears filtering and
        ' highlighting and shows every row again.
        If Not String.IsNullOrEmpty(searchString) Then
            txtFilter = New BrightIdeasSoftware.TextMatchFilter(olv, searchString, stringComparison)
        End If

        ' If we have an adaptor, turn on the visual effects, else turn them off.
        If txtFilter Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            ' A non-empty search installs a renderer that highlights the matching text in every
            ' cell.
            olv.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer(txtFilter)
            olv.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer With {.Filter = txtFilter, .UseGdiTextRendering = False}
        End If

        ' Also turn on the visual highlighing on the filtered column.
        Dim columnRenderer As BrightIdeasSoftware.HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, BrightIdeasSoftware.HighlightTextRenderer)
        If columnRenderer IsNot Nothing Then
            columnRenderer.Filter = txtFilter
        End If

        ' Setting the model filter is what hides the rows that do not match.
        olv.ModelFilter = txtFilter
    End Sub

    Private Sub mnuRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        btRemove_Click()
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens the provider the same way as the Edit menu.
    ''' </summary>
    Private Sub mnuEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit.Click, lstProviders.DoubleClick
        btEdit_Click()
    End Sub

    Private Sub mnuRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        btRename_Click()
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdd.Click, mnuTreeAdd.Click
        btAdd_Click()
    End Sub

    Private Sub lstProviders_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstProviders.KeyPress
        ' Enter on a row opens the provider, like a double-click.
        If e.KeyChar = ControlChars.Cr Then
            btEdit_Click()
        End If
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            Dim tree As Object = psetup.TreeObject
            If tree Is Nothing Then Exit Sub
            ' Late-bound calls get the first child of the tree node keyed "Providers".
            Dim node As Object = CallByName(CallByName(CallByName(tree, StringResolver.DecodeString(1237648007), CallType.Get), _
                                                       StringResolver.DecodeString(1237647476), CallType.Get, "Providers"), _
                                            StringResolver.DecodeString(1237648305), CallType.Get)
            ' Each pass removes the current first child and reads the first child again, because
            ' removing a node changes which node comes first; the loop ends when no children are
            ' left.
            While node IsNot Nothing
                psetup.RemoveTreeSubitem(CStr(CallByName(node, StringResolver.DecodeString(1237648301), CallType.Get)))
                node = CallByName(CallByName(CallByName(tree, StringResolver.DecodeString(1237648007), CallType.Get), _
                                             StringResolver.DecodeString(1237647476), CallType.Get, "Providers"), _
                                  StringResolver.DecodeString(1237648305), CallType.Get)
            End While
            ' The tree is rebuilt from the database before the list is reloaded, so both show the
            ' same providers.
            fillServers()
            btRefresh_Click()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub mnuTree_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuTree.Opening

    End Sub

    Private Sub lstProviders_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstProviders.KeyDown
        ' Delete removes the selected rows after the same confirmation as the menu command.
        If e.KeyCode = Keys.Delete Then
            btRemove_Click()
        End If
    End Sub

    Private Sub mnuTreeAddCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeAddCopy.Click
        btAddCopy_Click()
    End Sub

    Private Sub mnuExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuExport.Click
        ' Export needs a selected provider and a file chosen by the user; only that provider's ID
        ' is passed to TariffDataTransfer.
        If Not ProviderList.SelectedObject Is Nothing Then
            Dim dd As New SaveFileDialog() With {.Filter = ResourceStrings.GetText251()}
            If dd.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Cursor.Current = Cursors.WaitCursor
                Dim edp As New TariffDataTransfer
                edp.SetConnectionString(connstr)
                Try
                    edp.ExportToFile(ProviderList.SelectedObject.ID, dd.FileName)
                Catch ex As Exception
                    ' Export errors are shown with the exception message inserted into a resource
                    ' text.
                    MessageBox.Show(String.Format(ResourceStrings.GetText090(), ex.Message))
                End Try
            End If
        End If
    End Sub

    Private Sub btImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTreeImport.Click, mnuImport.Click
        Dim od As New OpenFileDialog() With {.Filter = ResourceStrings.GetText251()}
        If od.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Cursor.Current = Cursors.WaitCursor
            Dim edp As New TariffDataTransfer
            edp.SetConnectionString(connstr)
            Try
                edp.ImportFromFile(od.FileName)
                ' After a successful import the tree and the list are rebuilt through
                ' mnuRefresh_Click, so imported providers appear in both.
                mnuRefresh_Click(Nothing, EventArgs.Empty)
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText131(), ex.Message))
            End Try
        End If
    End Sub

    Private Sub mnuTreeImportOnline_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTreeImportOnline.Click, ImportOnlineToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        Dim edp As New TariffDataTransfer
        edp.SetConnectionString(connstr)
        Try
            ' Imports through TariffDataTransfer without a file, then rebuilds the tree and the
            ' list the same way a file import does.
            edp.ImportFromSelectedOperator()
            mnuRefresh_Click(Nothing, EventArgs.Empty)
        Catch ex As Exception
            MessageBox.Show(String.Format(ResourceStrings.GetText131(), ex.Message))
        End Try
    End Sub

End Class
