' Hosts a list of IP networks for one provider inside a COM-visible WinForms control, and lets the
' user add, edit, delete, rename and search them. The host must call Init first, which sets up the
' typed list wrapper and reads the connection string. Show then takes the provider ID from its
' key, adds toolbar buttons and loads the list. Toolbar keys, context-menu items and list
' keystrokes all lead to RefreshList, AddObject, StartEdit or DeleteSelection, and each of these
' opens its own SQL connection. RefreshList fills the category and zone dictionaries that the
' column converters read. WndProc and the child focus hooks turn window messages into Enter, Leave
' and Validating events for the ActiveX host.
Imports QuataRo.Shared.CSV
Imports QuataRo.Shared.Components
Imports QuataRo.Dialogs.Shared
Imports System.ComponentModel
Imports System.Text
Imports BrightIdeasSoftware

''' <summary>
''' ComClass uses the three GUID constants below as the class, interface and event identities that
''' COM clients bind to.
''' </summary>
<ComClass(IPNetworksEdit.ClassId, IPNetworksEdit.InterfaceId, IPNetworksEdit.EventsId)> Public Class IPNetworksEdit

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "20d202a0-d497-4631-a5c0-4ea4fc78fc04"
    Public Const InterfaceId As String = "705c59ef-7ff7-4999-b5b5-fdf98815cfd3"
    Public Const EventsId As String = "5e0cc388-1d17-40aa-87c2-18be9ff323ea"
#End Region

#Region "COM Registration"
    ' These routines perform the additional COM registration needed by 
    ' Office apps and by OCXs and ActiveX controls. Do not remove them.
    <Runtime.InteropServices.ComRegisterFunctionAttribute(), EditorBrowsable(EditorBrowsableState.Never)> Private Shared Sub _
                                                    ComRegister(ByVal t As Type)
        ' The registry work beyond standard COM registration is handed to the shared helper,
        ' together with the type being registered. Unregistration below uses the matching call.
        ComRegistration.RegisterControl(t)
    End Sub

    <Runtime.InteropServices.ComUnregisterFunctionAttribute(), EditorBrowsable(EditorBrowsableState.Never)> Private Shared Sub _
                                                    ComUnregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region

#Region "COM Events"
    ' These delegates allow events to be raised and passed back to the 
    ' control's consumer.  Make sure that the consumer uses
    ' the ComSourceInterfacesAttribute to tell the container's
    ' IDispatch where to find the events.  If there is more than 
    ' one event interface, then separate them with commas.
    Public Event Click()
    Public Event DblClick()

    ''' <summary>
    ''' COM consumers receive a parameterless Click event, so no sender or mouse position reaches
    ''' them.
    ''' </summary>
    Private Sub Control_Click(sender As Object, e As EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub Control_DoubleClick(sender As Object, e As EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub
#End Region

#Region "Exposed Properties"
    ' Example exposed properties, use your own!
    Public Shadows Property Visible() As Boolean
        Get
            ' Declaring Visible here with Shadows makes it one of this class's own public members,
            ' which ComClass exports. Both accessors pass straight through to the base control.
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
            ' COM callers see the colour as an Integer. AxFocusHost converts between that Integer
            ' and ForeColor in both directions, and BackgroundColor below does the same for
            ' BackColor.
            Return AxFocusHost.OleColorFromColor(ForeColor)
        End Get
        Set(ByVal Value As Integer)
            ForeColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(BackColor)
        End Get
        Set(ByVal Value As Integer)
            BackColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    Public Overrides Property BackgroundImage() As Image
        Get
            ' The getter always reports no image. The setter clears the base image even after it
            ' shows its information message for a non-null value.
            Return Nothing
        End Get
        Set(ByVal Value As Image)
            If Not Value Is Nothing Then
                MsgBox("Imagenes en el fondo no soportado", MsgBoxStyle.Information)
            End If

            MyBase.BackgroundImage = Nothing

        End Set
    End Property

#End Region

#Region "Exposed Methods"
    ' Exposed methods:
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub Control_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        ' Each time the control loses focus, AxFocusHost.FocusFirstControl is called with this
        ' control.
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_DESTROY As Integer = &H2
        Const WM_PARENTNOTIFY As Integer = &H210
        Const WM_SETFOCUS As Integer = &H7
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204

        ' The host does not raise Enter for an embedded ActiveX control, so WM_SETFOCUS is turned
        ' into OnEnter here.
        If m.Msg = WM_SETFOCUS Then
            OnEnter(New EventArgs)
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32() = WM_LBUTTONDOWN OrElse m.WParam.ToInt32 = WM_RBUTTONDOWN) Then
            If Not Me.ContainsFocus Then
                OnEnter(New EventArgs)
            End If
        ElseIf m.Msg = WM_DESTROY AndAlso Not IsDisposed AndAlso Not Disposing Then
            Me.Dispose()
        End If

        ' Every message, including the three handled above, still reaches the base WndProc.
        MyBase.WndProc(m)

    End Sub

    Private Sub MessageFilter_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        ' Each child added is hooked so that its loss of focus is routed to OnChildControlLeave.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf OnChildControlLeave)
    End Sub

    ''' <summary>
    ''' When focus moves between children, ContainsFocus is still True and nothing is raised. When
    ''' focus leaves the control, Leave is raised and then, if CausesValidation is set, Validating.
    ''' A cancelled Validating sends focus back to ActiveControl; in every other case Validated is
    ''' raised.
    ''' </summary>
    Friend Sub OnChildControlLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus Then Return

        Me.OnLeave(e)

        If (Me.CausesValidation) Then
            Dim ea As CancelEventArgs = New CancelEventArgs()
            Me.OnValidating(ea)
            If ea.Cancel AndAlso (Not Me.ActiveControl Is Nothing) Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Init sets mSettings and sConnect. Show sets mProviderID from its key. mSelectedID carries
    ''' the selected row's ID across a reload, and -1 means nothing was selected. The two
    ''' dictionaries map IDs to names for the column converters.
    ''' </summary>
    Dim mSettings As tsSettingsModule.SetupSettings, sConnect As String
    Dim mList As TypedObjectListView(Of tsAdmApplets.Obneren.DAL.IPNetwork)
    Dim mSelectedID As Integer, mProviderID As Integer
    Dim mdCategory As New Dictionary(Of Integer, String)
    Dim mdZone As New Dictionary(Of Integer, String)

    ''' <summary>
    ''' Must run before Show or any list action, because mList and sConnect are both used there.
    ''' pSettings is assigned straight to the typed field.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)

        mList = New TypedObjectListView(Of tsAdmApplets.Obneren.DAL.IPNetwork)(lstDayTypes)

        mSettings = pSettings
        sConnect = mSettings.GetOption("DatabaseConnection")

        ListViewState.ApplyMenuLabels(lstDayTypes)

    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean

    End Function

    Public Function PopupMenu(ByVal Key As String) As Boolean

        ' Only this applet's keys ("FAVORITOS|<provider ID>") open the menu. The function always
        ' returns False.
        If Key Like "FAVORITOS*" Then
            mnuTree.Show(Cursor.Position)
        End If

    End Function


    ''' <summary>
    ''' Keys are matched in upper case, so "editar" runs StartEdit. Recognised keys return True; any
    ''' other key returns False so the caller can handle it.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean

        Select Case Key.ToUpper()
            Case "ACTUALIZAR"
                RefreshList()
            Case "AGREGAR"
                AddObject()
            Case "EDITAR"
                StartEdit()
            Case "ELIMINAR"
                DeleteSelection()
            Case "RENOMBRAR"
                StartCellEdit()
            Case Else
                Return False
        End Select
        Return True

    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean

        ' Only keys starting with "FAVORITOS" return True. Every other key falls through to False.
        If Key Like "FAVORITOS*" Then
            Return True
        End If

    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    Public Function Show(ByVal Key As String) As Boolean
        Try
            ' For "FAVORITOS|12", IndexOf gives 9, the substring from 10 is "12", and it is
            ' converted implicitly to the Integer 12. If the key has no "|", the whole key is
            ' converted; a non-numeric key throws, so the buttons and list are skipped, the error
            ' is shown, and the function still returns True.
            mProviderID = Key.Substring(Key.IndexOf("|") + 1)

            With mSettings
                .AddButton("ACTUALIZAR", String.Empty, 1)
                .AddButton("AGREGAR", ResourceStrings.GetText002(), 16)
                .AddButton("EDITAR", ResourceStrings.GetText079(), 16)
                .AddButton("ELIMINAR", ResourceStrings.GetText073(), 16)
            End With

            RefreshList()
            ' Saved column layout is restored after the rows are loaded.
            SetParameters()


        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Return True

    End Function

    Public Sub StartSearch(ByVal SearchString As String)
        ' Search uses a case-insensitive comparison under the current culture.
        DoObjectListViewSearchStringTextChanged(lstDayTypes, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

#End Region

#Region "Constructor"
    Sub New()

        InitializeComponent()

        OnCreateControl() ' Necessary if this control is being embedded as an Active X and is to be visible.
    End Sub
#End Region

#Region "List Support"
    ''' <summary>
    ''' Stores the list layout under the same key argument that SetParameters reads back.
    ''' </summary>
    Private Sub SaveSettings()

        Dim oState As New ListViewState
        oState.SaveObjectListViewState(lstDayTypes, String.Empty)
        oState = Nothing

    End Sub

    Private Sub SetParameters()

        Try
            ' Any failure to restore is ignored, and the list keeps its designer layout.
            ListViewState.RestoreObjectListViewState(lstDayTypes, String.Empty)
        Catch
        End Try

    End Sub

#End Region

    Private Sub RefreshList()

        Cursor.Current = Cursors.WaitCursor
        ' The zone and category columns show names from the dictionaries through GetNetwork and
        ' GetCategory. The network column is built by GetCIDR.
        colZone.AspectToStringConverter = AddressOf GetNetwork
        colCategory.AspectToStringConverter = AddressOf GetCategory
        colCIDR.AspectGetter = AddressOf GetCIDR

        ' The selected ID is captured before SetObjects replaces the rows, because the old objects
        ' are gone afterwards.
        If Not mList.SelectedObject Is Nothing Then
            mSelectedID = mList.SelectedObject.ID
        Else
            mSelectedID = -1
        End If

        Using mConn As New SqlClient.SqlConnection(sConnect)
            Try
                Dim oTimes As CategoryAccess
                Dim oPrefixes As ZoneRepository
                Dim lList As List(Of tsAdmApplets.Obneren.DAL.IPNetwork)
                Dim oNetworks As IpNetworkRepository

                mConn.Open()

                oTimes = New CategoryAccess(mConn)

                ' Each reload rebuilds both dictionaries. A duplicate ID makes Add throw, which
                ' ends the load and shows the error message.
                mdCategory.Clear()
                For Each oTime As Obneren.DAL.Category In oTimes.GetCategoryTree()
                    mdCategory.Add(oTime.ID, oTime.Name)
                Next
                oTimes = Nothing

                oPrefixes = New ZoneRepository(mConn)

                mdZone.Clear()
                For Each oPrefix As Obneren.DAL.Zone In oPrefixes.GetZones(mProviderID)
                    mdZone.Add(oPrefix.ID, oPrefix.Name)
                Next
                oPrefixes = Nothing

                oNetworks = New IpNetworkRepository(mConn)

                lList = oNetworks.GetNetworksByZone(mProviderID)

                lstDayTypes.BeginUpdate()
                lstDayTypes.SetObjects(lList)

                ' The first row is always selected. A remembered ID above zero then moves the
                ' selection: if row 7 was selected and row 7 is still present after reload, it is
                ' reselected and scrolled into view.
                If lList.Count > 0 Then
                    lstDayTypes.SelectObject(lList(0))
                End If

                If mSelectedID > 0 Then
                    For Each oNetwork As tsAdmApplets.Obneren.DAL.IPNetwork In lList
                        If oNetwork.ID = mSelectedID Then
                            lstDayTypes.SelectObject(oNetwork)
                            lstDayTypes.EnsureModelVisible(oNetwork)
                            Exit For
                        End If
                    Next
                End If

            Catch Ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText088(), Ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' EndUpdate sits outside the Try, so it runs whether or not loading succeeded.
            lstDayTypes.EndUpdate()
        End Using

    End Sub

    Private Sub AddObject()

        Cursor.Current = Cursors.WaitCursor

        Using mConn As New SqlClient.SqlConnection(sConnect)

            Try
                Using oFrm As New frmIPNetwork
                    With oFrm
                        .cnString = sConnect

                        .ProviderID = mProviderID

                        Dim oNetwork As New Obneren.DAL.IPNetwork
                        oNetwork.Network = "0.0.0.0"
                        oNetwork.Mask = "0.0.0.0"
                        oNetwork.ZoneID = 1
                        oNetwork.CategoryID = 1
                        oNetwork.ProviderID = mProviderID

                        .GetDataItem().DataSource = oNetwork

                        If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                            Dim ID As Integer, oCopy As Obneren.DAL.IPNetwork

                            ' The wait cursor is set again after the dialog closes, so it shows
                            ' during the database work. The connection is opened only when the
                            ' user confirms.
                            Cursor.Current = Cursors.WaitCursor

                            mConn.Open()

                            Dim oNetworks As New IpNetworkRepository(mConn)

                            ' The object saved is the one the form's binding holds, read back from
                            ' its DataSource.
                            oNetwork = oFrm.GetDataItem().DataSource

                            ID = oNetworks.CreateNetwork(oNetwork.ProviderID, oNetwork.Network, oNetwork.Mask, oNetwork.Description, oNetwork.CategoryID, oNetwork.ZoneID)

                            'Cuando necesitamos obtener los campos que calcula la bd, los tenemos que copiar de la nueva instancia
                            oCopy = oNetworks.GetNetwork(ID)
                            ' The new row is appended and selected without a full reload.
                            lstDayTypes.AddObject(oCopy)
                            lstDayTypes.SelectObject(oCopy)
                            lstDayTypes.EnsureModelVisible(oCopy)

                            oNetworks = Nothing
                        End If
                    End With
                End Using

            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using

    End Sub

    Private Sub DeleteSelection()
        Dim oNetworks As IpNetworkRepository
        Dim aToDelete As New List(Of Obneren.DAL.IPNetwork)

        Try

            ' Nothing happens if no row is selected or the user answers No. The selection count is
            ' put into the confirmation text.
            If mList.SelectedObjects.Count > 0 AndAlso MessageBox.Show(String.Format(ResourceStrings.GetText075(), mList.SelectedObjects.Count), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                Cursor.Current = Cursors.WaitCursor

                Using oConn As New SqlClient.SqlConnection(sConnect)

                    Try
                        ' If Open fails, aToDelete is still empty, so the catch removes no rows
                        ' and only shows the error.
                        oConn.Open()

                        oNetworks = New IpNetworkRepository(oConn)

                        For Each oNetwork As tsAdmApplets.Obneren.DAL.IPNetwork In mList.SelectedObjects
                            ' Only rows the repository reports as deleted leave the list. If a
                            ' later delete throws, this loop stops and the rows already deleted
                            ' are removed from the list before the error is shown.
                            If oNetworks.DeleteNetwork(oNetwork) Then
                                aToDelete.Add(oNetwork)
                            End If
                        Next
                        oNetworks = Nothing
                        lstDayTypes.RemoveObjects(aToDelete)

                    Catch ex As Exception
                        lstDayTypes.RemoveObjects(aToDelete)
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End Using

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub StartEdit()
        Cursor.Current = Cursors.WaitCursor

        Dim oFrm As frmIPNetwork

        Try
            If Not mList.SelectedObject Is Nothing Then
                oFrm = New frmIPNetwork
                With oFrm
                    .cnString = sConnect
                    With oFrm
                        .ProviderID = mProviderID

                        Using oFrm

                            Dim oNetwork As New Obneren.DAL.IPNetwork


                            ' The dialog edits a copy, so cancelling leaves the listed object as
                            ' it was.
                            SerializeExtensions.CloneExtensions.CopyTo(mList.SelectedObject, oNetwork)

                            oFrm.GetDataItem().DataSource = oNetwork

                            If oFrm.ShowDialog() = Windows.Forms.DialogResult.OK Then

                                Using mConn As New SqlClient.SqlConnection(sConnect)

                                    mConn.Open()

                                    Dim oForms As New IpNetworkRepository(mConn)

                                    ' When UpdateNetwork returns True, the row is re-read from the
                                    ' database, and its values are copied into the listed object
                                    ' so that the row shows stored values. When it returns False,
                                    ' the list is left unchanged.
                                    If oForms.UpdateNetwork(oNetwork) Then
                                        oNetwork = oForms.GetNetwork(oNetwork.ID)
                                        SerializeExtensions.CloneExtensions.CopyTo(oNetwork, mList.SelectedObject)
                                        lstDayTypes.RefreshSelectedObjects()
                                    End If

                                    oForms = Nothing
                                End Using
                            End If

                        End Using

                    End With
                End With
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub StartCellEdit()

        If Not (lstDayTypes.SelectedItem Is Nothing) Then
            ' In-place editing starts on the first column of the selected item.
            lstDayTypes.EditSubItem(lstDayTypes.SelectedItem, 0)
        End If

    End Sub

    Private Sub lstDayTypes_CellEditFinishing(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstDayTypes.CellEditFinishing

    End Sub

    Private Sub lstDayTypes_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDayTypes.SelectionChanged
        ' Edit and Rename follow SelectedObject. Remove and the ELIMINAR button only need at least
        ' one selected object. The toolbar buttons mirror the menu items.
        Dim lEnabled As Boolean = Not (mList.SelectedObject Is Nothing)

        mnuRemove.Enabled = mList.SelectedObjects.Count > 0
        mnuEdit.Enabled = lEnabled
        mnuRename.Enabled = lEnabled

        mSettings.SetEnabled("EDITAR", lEnabled)
        mSettings.SetEnabled("ELIMINAR", mList.SelectedObjects.Count > 0)

    End Sub

    Private Sub lstDayTypes_CellEditStarting(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstDayTypes.CellEditStarting
        With e
            ' Each time a cell editor opens, its KeyPress is routed through NoBeeps.
            AddHandler .Control.KeyPress, AddressOf NoBeeps
        End With
    End Sub

    Private Sub NoBeeps(sender As Object, e As KeyPressEventArgs)
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim c As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        If e.KeyChar <> c Then
            e.KeyChar = c
        End If
    End Sub

#Region "Filter Support"
    ''' <summary>
    ''' The default overload compares with CurrentCultureIgnoreCase.
    ''' </summary>
    Private Sub DoObjectListViewSearchStringTextChanged(ByVal olv As ObjectListView, ByVal searchText As String)
        DoObjectListViewSearchStringTextChanged(olv, searchText, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    Private Sub DoObjectListViewSearchStringTextChanged(ByVal olv As ObjectListView, ByVal searchText As String, ByVal comparison As StringComparison)
        Dim filter As TextMatchFilter = Nothing
        ' An empty or Nothing search text leaves filter as Nothing. That removes the highlight
        ' renderer and clears ModelFilter, so every row shows again.
        If Not String.IsNullOrEmpty(searchText) Then
            filter = New TextMatchFilter(olv, searchText, comparison)
        End If

        ' Setup a default renderer to draw the filter matches
        If filter Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            olv.DefaultRenderer = New HighlightTextRenderer(filter)
            ' The renderer that is left in place highlights filter matches and draws without GDI
            ' text rendering.
            olv.DefaultRenderer = New HighlightTextRenderer() With {.Filter = filter, .UseGdiTextRendering = False}
        End If

        ' Some lists have renderers already installed
        Dim highlightingRenderer As HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, HighlightTextRenderer)
        If highlightingRenderer IsNot Nothing Then
            highlightingRenderer.Filter = filter
        End If

        ' ModelFilter hides the rows the filter does not match.
        olv.ModelFilter = filter
    End Sub

#End Region

#Region "ObjectListView Events"

    Private Sub mnuRename_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        StartCellEdit()
    End Sub

    ''' <summary>
    ''' Double-clicking a row and the Edit menu item both open the edit dialog.
    ''' </summary>
    Private Sub mnuEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDayTypes.DoubleClick, mnuEdit.Click
        StartEdit()
    End Sub

    Private Sub mnuRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        DeleteSelection()
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        AddObject()
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            ' RefreshList already catches database errors itself. This catch shows anything that
            ' escapes it, such as an error before the connection is created.
            RefreshList()
        Catch Ex As Exception
            MsgBox(Ex.ToString)
        End Try
    End Sub

    Private Sub lstObjects_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstDayTypes.KeyPress
        ' Enter arrives as the carriage-return character, Chr(13), and it opens the edit dialog
        ' for the selected row.
        If e.KeyChar = Chr(Keys.Enter) Then
            StartEdit()
        End If
    End Sub

    Private Sub mnuTree_Opening(sender As Object, e As CancelEventArgs) Handles mnuTree.Opening

    End Sub

    Private Sub lstObjects_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstDayTypes.KeyDown
        ' The Delete key goes through the same confirmation as the Remove menu item.
        If e.KeyCode = Keys.Delete Then
            DeleteSelection()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Looks up the category name by ID. If the value cannot be converted or the ID is not in
    ''' mdCategory, the raw value's text is shown instead; for example, an unknown ID 3 is shown as
    ''' "3".
    ''' </summary>
    Private Function GetCategory(ByVal a As Object) As String
        Try
            Return mdCategory(CInt(a))
        Catch ex As Exception
            Return a.ToString
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as GetCategory, but against mdZone, so zone IDs are shown as zone names with the
    ''' same fallback.
    ''' </summary>
    Private Function GetNetwork(ByVal a As Object) As String
        Try
            Return mdZone(CInt(a))
        Catch ex As Exception
            Return a.ToString
        End Try
    End Function

    Private Shared Function GetCIDR(ByVal row As Object) As Object
        Dim oVersion As Obneren.DAL.IPNetwork

        Try
            oVersion = DirectCast(row, Obneren.DAL.IPNetwork)

            Return oVersion.Network & "/" & oVersion.Mask
        Catch ex As Exception
            Return row.ToString
        End Try
    End Function


End Class
