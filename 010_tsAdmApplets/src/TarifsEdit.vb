' A Windows Forms user control, exposed to COM, that lists the tarifs of the plane chosen in a
' combo box in an ObjectListView. It lets the host add, copy, edit, rename, delete and re-assign
' them, and every database step opens its own SqlConnection from the stored connection string.
' Init must run first: it creates the typed list wrapper, stores the settings object and reads the
' connection string. Show then adds toolbar buttons, fills the plane combo and restores saved
' state, and a change of the combo's selected value reloads the list. LoadTarifs fills three
' ID-to-name dictionaries that the column converters read when cells are drawn.
Imports BrightIdeasSoftware
Imports QuataRo.Shared.Components
Imports tsAdmApplets.Obneren.DAL

''' <summary>
''' The three GUID constants give the class, its default interface and its event interface fixed COM
''' identities, so changing any of them breaks clients bound to the registered IDs.
''' </summary>
<ComClass(TarifsEdit.ClassId, TarifsEdit.InterfaceId, TarifsEdit.EventsId)> _
Public Class TarifsEdit
    Inherits System.Windows.Forms.UserControl

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Each converter maps a stored ID or date to display text. The dictionaries behind them
        ' are filled only by LoadTarifs, so before the first load they fall back to the raw
        ' value's text.
        colProvider.AspectToStringConverter = AddressOf AsProviderName
        colCurrency.AspectToStringConverter = AddressOf AsCurrency
        colRateDate.AspectToStringConverter = AddressOf AsTarifDatePeriodValueGetter
        colPlan.AspectToStringConverter = AddressOf AsTarifCreator
        OnCreateControl()
    End Sub

#Region "COM Registration"

    Public Const ClassId As String = "2a151143-c637-4ba4-af65-4ecfaa8e47c7"
    Public Const InterfaceId As String = "f8a4a696-9d6c-49c3-861c-4315aaaa9f3b"
    Public Const EventsId As String = "148aca01-dd95-4ea0-889a-6e82ac6c5ad4"

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region

    '#####################################################################################
    ' Embedded raise Click
    '

#Region "Raise click"

    ''' <summary>
    ''' Re-raised without arguments, so hosts can receive the click through the COM event interface.
    ''' </summary>
    Public Event Click()

    Private Sub TarifsEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

#End Region

    '#####################################################################################
    ' Embedded raise DblClick
    '

#Region "Raise double click"
    Public Event DblClick()
    Private Sub TarifsEdit_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub
#End Region

    ''' <summary>
    ''' Redeclared so the property is a member of the class's own COM interface. It only forwards to
    ''' the base property, as Enabled below does.
    ''' </summary>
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
    ''' COM hosts pass colors as OLE integers, so both directions go through the AxFocusHost
    ''' conversion helpers; BackgroundColor below does the same for BackColor.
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
    ''' The getter always returns Nothing and the setter always clears the base image. A non-null
    ''' value only shows an information box first.
    ''' </summary>
    Public Overloads Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            If Value IsNot Nothing Then
                MsgBox("Background image is not yet supported.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#Region "Dispose"


    Private Sub TarifsEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub


    ''' <summary>
    ''' The base WndProc runs after every branch, so default message handling is kept. A mouse press
    ''' reported through parent-notify raises Enter only when focus is not already inside, which
    ''' avoids a second Enter for the same visit. WM_DESTROY disposes the control only if it is not
    ''' already disposed or disposing.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As Message)
        If m.Msg = 7 Then
            'WM_SETFOCUS message to this Usercontrol
            OnEnter(New EventArgs)
        ElseIf m.Msg = 528 Then
            '528 = WM_PARENTNOTIFY message
            Select Case m.WParam.ToInt32
                Case &H201, &H204
                    'WM_LBUTTONDOWN, WM_RBUTTONDOWN
                    If Not ContainsFocus Then
                        OnEnter(New EventArgs)
                    End If
            End Select
        ElseIf m.Msg = 2 Then
            'WM_DESTROY message
            If Not IsDisposed AndAlso Not Disposing Then
                Me.Dispose()
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Every child added to the control has its focus events hooked to HandleFocusLeave, so leaving
    ''' any child runs the leave-and-validate sequence below.
    ''' </summary>
    Private Sub TarifsEdit_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleFocusLeave)
    End Sub

    ''' <summary>
    ''' When focus moves from one child to another inside this control, ContainsFocus is still True
    ''' and nothing is raised. If a Validating handler cancels and there is no active control to
    ''' refocus, Validated is raised anyway.
    ''' </summary>
    Friend Sub HandleFocusLeave(ByVal sender As Object, ByVal e As System.EventArgs)

        ' If current control is focused, nothing to do
        If ContainsFocus Then Return

        ' Then it is leaving focus, call OnLeave
        OnLeave(e)

        ' If control requires validation, validate
        If CausesValidation Then

            Dim cancel As New System.ComponentModel.CancelEventArgs

            OnValidating(cancel)

            ' If validation cancelled, set focus
            If cancel.Cancel AndAlso ActiveControl IsNot Nothing Then
                ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If
    End Sub
#End Region


    '#####################################################################################
    ' Implemented Interface
    '


    Private tsSettings As tsSettingsModule.SetupSettings
    ''' <summary>
    ''' Read once in Init. Every database method builds a new connection from it and disposes that
    ''' connection when it returns.
    ''' </summary>
    Private m_ConnectionString As String
    ''' <summary>
    ''' Typed view over lstTarifs that yields SelectedObject and SelectedObjects as TarifView. It is
    ''' Nothing until Init runs, and LoadTarifs and the selection handler dereference it.
    ''' </summary>
    Private BlackList As TypedObjectListView(Of TarifView)
    ''' <summary>
    ''' Toggled between 0 and 1 by the toolbar. It is stored as the second field of the saved list
    ''' state and shown as the checked state of the matching toolbar item.
    ''' </summary>
    Private ToolbarSplitterState As Integer

    ''' <summary>
    ''' BlackList is created before anything else, because the later steps can trigger list events
    ''' that read it. The connection string is taken from the settings object by a late-bound member
    ''' lookup.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)

        BlackList = New TypedObjectListView(Of TarifView)(lstTarifs)

        ' pSettings arrives as Object and is converted implicitly to SetupSettings here. An object
        ' of another type fails at this line.
        tsSettings = pSettings

        m_ConnectionString = LateBoundHelpers.GetMemberText(tsSettings, StringResolver.DecodeString(1237675709))

        tsSettings.AddTreeSubitem(StringResolver.DecodeString(1237657466), ResourceStrings.GetText208(), StringResolver.DecodeString(1237675658))

        ListViewState.ApplyMenuLabels(lstTarifs)
    End Sub

    ''' <summary>
    ''' Returns the default False for every key, so item clicks are left unhandled.
    ''' </summary>
    Public Function ItemClick(ByVal Key As String) As Boolean
    End Function

    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' Accepts the same two Like patterns as CanProcess and shows the tree menu at the mouse
        ' position. The function returns the default False in every case.
        If Key Like StringResolver.DecodeString(1237657461) OrElse Key Like StringResolver.DecodeString(1237657466) Then
            mnuTree.Show(Windows.Forms.Cursor.Position)
        End If
    End Function


    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' Keys are compared in their uppercased form. Matched keys return True and unmatched ones
        ' return False, so the host can route them elsewhere.
        Select Case Key.ToUpper
            Case StringResolver.DecodeString(1237675621)
                LoadTarifs()
            Case StringResolver.DecodeString(1237675655)
                ATarifEdit(False)
            Case StringResolver.DecodeString(1237675645)
                ANewTarif()
            Case StringResolver.DecodeString(1237675626)
                ARemoveTarif()
            Case StringResolver.DecodeString(1237676756)
                ARenameTarif()
            Case StringResolver.DecodeString(1237676743)
                ATarifEdit(True)
            Case StringResolver.DecodeString(1237657446)
                ARestoreTarif()
            Case StringResolver.DecodeString(1237657431)
                ' Any nonzero state becomes 0 and 0 becomes 1, so 1 gives 0, 0 gives 1, and a
                ' restored 5 gives 0. The list is then reloaded.
                ToolbarSplitterState = If(ToolbarSplitterState <> 0, 0, 1)
                tsSettings.SetChecked(StringResolver.DecodeString(1237657431), ToolbarSplitterState > 0)
                LoadTarifs()

            Case Else
                Return False
        End Select
        Return True
    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean
        If Key Like StringResolver.DecodeString(1237657461) OrElse Key Like StringResolver.DecodeString(1237657466) Then
            Return True
        End If
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The text after the first colon becomes the block-carry ID, so "x:42" gives 42 and a key
    ''' without a colon gives 0. A non-numeric suffix throws and lands in the Catch, and the
    ''' function returns True either way.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            If Key.Contains(":") Then
                pBlockCarryID = CInt(Key.Substring(Key.IndexOf(":") + 1))
            Else
                pBlockCarryID = 0
            End If
            Dim btn As tsSettingsModule.SetupSettings = tsSettings
            ' The first button is added with empty text and kind 1, and the other five with
            ' localized captions and kind 16. Their keys are the ones ToolbarPressed dispatches
            ' on.
            btn.AddButton(StringResolver.DecodeString(1237675607), String.Empty, 1)
            btn.AddButton(StringResolver.DecodeString(1237675655), ResourceStrings.GetText002(), 16)
            btn.AddButton(StringResolver.DecodeString(1237676743), ResourceStrings.GetText001(), 16)
            btn.AddButton(StringResolver.DecodeString(1237675645), ResourceStrings.GetText079(), 16)
            btn.AddButton(StringResolver.DecodeString(1237657446), ResourceStrings.GetText067(), 16)
            btn.AddButton(StringResolver.DecodeString(1237675626), ResourceStrings.GetText073(), 16)
            ' The combo must be filled before LoadState, since LoadState selects a saved plane by
            ' ID among the combo's items.
            LoadPlanes()
            LoadState()
            btn = Nothing
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function

    Public Sub StartSearch(ByVal SearchString As String)
        ' An empty search string removes both the filter and the highlighting, so every row shows
        ' again.
        FilterList(lstTarifs, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function


    '#####################################################################################
    ' Internal methods
    '


    '=====================================================================================
    ' List related methods
    '
#Region "List related methods"

#Region "Common"

    Private Sub SaveState()
        Dim lc As New ListViewState
        Dim pp As Obneren.DAL.Plane = cmbPlane.SelectedItem
        ' The state text is "planeID;splitter". For example, plane 3 with the splitter on gives
        ' "3;1", and no selected plane gives "-1;1".
        Dim n As String = If(pp IsNot Nothing, pp.ID, -1).ToString & ";" & ToolbarSplitterState.ToString
        lc.SaveObjectListViewState(lstTarifs, n)
        lc = Nothing
    End Sub

    ''' <summary>
    ''' Reads the text in p after the list layout is restored. For "7;1" the splitter state becomes
    ''' 1 and the plane with ID 7 is selected. A non-numeric or empty first field selects index 0,
    ''' the entry LoadPlanes inserts. Every exception is swallowed, so bad saved state leaves the
    ''' defaults.
    ''' </summary>
    Private Sub LoadState()
        Try
            Dim p As String = String.Empty
            Dim prms() As String
            ListViewState.RestoreObjectListViewState(lstTarifs, p)
            prms = p.Split(";"c)
            If prms.Length > 1 AndAlso IsNumeric(prms(1)) Then
                ToolbarSplitterState = CInt(prms(1))
            End If
            If prms.Length > 0 AndAlso IsNumeric(prms(0)) Then
                LateBoundHelpers.SelectComboItem(cmbPlane, CInt(prms(0)))
            Else
                cmbPlane.SelectedIndex = 0
            End If
        Catch
        End Try
    End Sub

    Private Sub FilterList(ByVal olv As ObjectListView, ByVal txt As String)
        FilterList(olv, txt, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' A non-empty text builds one TextMatchFilter that both hides non-matching rows through
    ''' ModelFilter and drives highlighting. A null or empty text clears the renderer and the
    ''' filter.
    ''' </summary>
    Private Sub FilterList(ByVal olv As ObjectListView, ByVal txt As String, ByVal matchKind As StringComparison)
        Dim textFilter As TextMatchFilter = Nothing
        If Not String.IsNullOrEmpty(txt) Then
            textFilter = New TextMatchFilter(olv, txt, matchKind)
        End If
        If textFilter Is Nothing Then
            olv.DefaultRenderer = Nothing
        Else
            olv.DefaultRenderer = New HighlightTextRenderer(textFilter)
            ' This second assignment is the one that stays in effect: a highlighter holding the
            ' filter, with GDI text rendering turned off.
            olv.DefaultRenderer = New HighlightTextRenderer() With {.Filter = textFilter, .UseGdiTextRendering = False}
        End If
        ' Column 0 may have its own renderer. If it is a highlighter, it gets the same filter so
        ' that column highlights too.
        Dim highlightingRenderer As HighlightTextRenderer = TryCast(olv.GetColumn(0).Renderer, HighlightTextRenderer)
        If highlightingRenderer IsNot Nothing Then
            highlightingRenderer.Filter = textFilter
        End If
        olv.ModelFilter = textFilter
    End Sub

#End Region

    '-------------------------------------------------------------------------------------
    ' Plane related methods
    '

#Region "Plane related methods"

    ''' <summary>
    ''' Binds all planes to the combo, with an extra entry at index 0 that has ID 0 and a localized
    ''' name. LoadTarifs passes that 0 to GetTarifViews when the entry is chosen. Any failure is
    ''' swallowed and leaves the combo as it was.
    ''' </summary>
    Private Sub LoadPlanes()
        Dim pPlanes As List(Of Obneren.DAL.Plane)
        Using SqlCN2 As New SqlClient.SqlConnection(m_ConnectionString)
            Try
                SqlCN2.Open()
                Dim az As New PlaneAccess(SqlCN2)
                pPlanes = az.GetAllPlanes()
                pPlanes.Insert(0, New Obneren.DAL.Plane With {.ID = 0, .Description = "", .Name = ResourceStrings.GetText006()})
                cmbPlane.DataSource = pPlanes
                az = Nothing
            Catch
            End Try
        End Using
    End Sub

#End Region


    '-------------------------------------------------------------------------------------
    ' Tarif related methods
    '

#Region "Tarif related methods"


    ''' <summary>
    ''' Despite its name, it holds the ID of the tarif selected before a reload, or -1 when none was
    ''' selected, so LoadTarifs can select it again.
    ''' </summary>
    Private pPlaneID As Integer
    ''' <summary>
    ''' Set by Show from the key suffix. It is passed to GetTarifViews as a filter and to the edit
    ''' dialog as its selected tarif ID.
    ''' </summary>
    Private pBlockCarryID As Integer?
    ''' <summary>
    ''' The three dictionaries are ID-to-name caches for the provider, currency and plan columns.
    ''' LoadTarifs clears and refills them on each load.
    ''' </summary>
    Private pProvidersNames As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Private pCurrencyNames As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)
    Private pPlanesNames As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

    ''' <summary>
    ''' With no plane selected, the list is cleared and disabled. Otherwise the name caches are
    ''' rebuilt, the tarifs for the block-carry ID and plane are loaded, and the first row is
    ''' selected. If a tarif was selected before, say ID 15, and it is still present, row 15 is
    ''' selected and scrolled into view instead.
    ''' </summary>
    Private Sub LoadTarifs()
        Dim p As Obneren.DAL.Provider
        Dim tt As TarifRepository

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        If BlackList.SelectedObject IsNot Nothing Then
            pPlaneID = BlackList.SelectedObject.ID
        Else
            pPlaneID = -1
        End If

        Dim p3 As Obneren.DAL.Plane = cmbPlane.SelectedItem
        If Not p3 Is Nothing Then
            lstTarifs.Enabled = True
            Using SqlCN2 As New SqlClient.SqlConnection(m_ConnectionString)
                Try
                    SqlCN2.Open()
                    Dim az As New ProviderRepository(SqlCN2)
                    'LOADING STATIC REFERENCES
                    pProvidersNames.Clear()
                    For Each p In az.GetAllProviders()
                        ' Dictionary.Add throws on a repeated ID. That sends control to the Catch,
                        ' which shows the error and skips the rest of the load.
                        pProvidersNames.Add(p.ID, p.Name)
                    Next
                    az = Nothing
                    Dim az3 As New CurrencyNameRepository(SqlCN2)
                    pCurrencyNames.Clear()
                    For Each c As Obneren.DAL.CurrencyName In az3.ListCurrencyNames()
                        pCurrencyNames.Add(c.ID, c.Name)
                    Next
                    az3 = Nothing
                    Dim az2 As New PlaneAccess(SqlCN2)
                    pPlanesNames.Clear()
                    For Each p2 As Obneren.DAL.Plane In az2.GetAllPlanes()
                        pPlanesNames.Add(p2.ID, p2.Name)
                    Next
                    az2 = Nothing
                    tt = New TarifRepository(SqlCN2)
                    Dim pl As List(Of Obneren.DAL.TarifView) = tt.GetTarifViews(pBlockCarryID, p3.ID)
                    lstTarifs.BeginUpdate()
                    Try
                        lstTarifs.SetObjects(pl)
                    Catch
                    End Try

                    If pl.Count > 0 Then
                        lstTarifs.SelectedObject = pl(0)
                    End If
                    If pPlaneID > 0 Then
                        For Each t As Obneren.DAL.TarifView In pl
                            If t.ID = pPlaneID Then
                                lstTarifs.SelectedObject = t
                                lstTarifs.EnsureModelVisible(t)
                                Exit For
                            End If
                        Next
                    End If
                Catch ex As Exception
                    MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                lstTarifs.EndUpdate()

            End Using
        Else
            lstTarifs.ClearObjects()
            lstTarifs.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' The database row is created before the dialog opens: a new tarif when restore is False, or a
    ''' copy of the selected one when it is True. OK saves the dialog's edits, re-reads the view and
    ''' adds it to the list. Any other result deletes the created row again. A plane must be
    ''' selected, because p2.ID is read.
    ''' </summary>
    Private Sub ATarifEdit(ByVal restore As Boolean)
        Dim t As Obneren.DAL.TarifView
        Dim tt As TarifRepository
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Using SqlCN2 As New SqlClient.SqlConnection(m_ConnectionString)
            Try
                SqlCN2.Open()
                Dim p2 As Obneren.DAL.Plane = cmbPlane.SelectedItem
                Using p As New frmTarifEdit With {._connectionString = m_ConnectionString, ._selectedTarifId = pBlockCarryID}
                    With p
                        tt = New TarifRepository(SqlCN2)
                        Dim Code As Integer = 0
                        If Not restore Then
                            ' A block-carry ID of 0 and a missing value both reach AddTarif as
                            ' Nothing.
                            Code = tt.AddTarif(ResourceStrings.GetText160(), If(pBlockCarryID = 0, Nothing, pBlockCarryID))
                        Else
                            t = BlackList.SelectedObject
                            ' With no selected row nothing is copied, and the Using blocks still
                            ' dispose the dialog and the connection.
                            If t Is Nothing Then Exit Sub
                            Code = tt.CopyTarif(t.ID, String.Format(ResourceStrings.GetText068(), t.Name))
                        End If
                        .GetTarifBindingSource.DataSource = tt.GetTarifView(Code, p2.ID)
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            Windows.Forms.Cursor.Current = Cursors.WaitCursor
                            t = .GetTarifBindingSource.DataSource
                            tt.SaveTarifView(t)
                            t = tt.GetTarifView(Code, p2.ID)
                            lstTarifs.AddObject(t)
                            lstTarifs.SelectedObject = t
                            lstTarifs.EnsureModelVisible(t)
                        Else
                            tt.DeleteTarifById(Code)
                        End If
                        tt = Nothing
                    End With
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Copies each selected tarif using the plane picked in the dialog and the current combo plane.
    ''' A nonzero result from CopyTarifToPlane counts as success. For those rows the fresh view is
    ''' copied onto the existing row object, so only those rows need refreshing. Cancelling the
    ''' dialog does nothing.
    ''' </summary>
    Private Sub ARestoreTarif()
        Dim lst1 As New List(Of TarifView)
        Using dlgPlane As New PlaneSelectionDialog
            dlgPlane.LoadPlanes(m_ConnectionString)
            If dlgPlane.ShowDialog = Windows.Forms.DialogResult.OK Then
                Using SqlCN2 As New SqlClient.SqlConnection(m_ConnectionString)
                    Try
                        SqlCN2.Open()
                        Dim p2 As Obneren.DAL.Plane = cmbPlane.SelectedItem
                        Dim az As New TarifRepository(SqlCN2)
                        For Each p3 As TarifView In BlackList.SelectedObjects
                            If az.CopyTarifToPlane(p3.ID, dlgPlane.GetSelectedPlane().ID, p2.ID) <> 0 Then
                                lst1.Add(p3)
                                Dim p As Obneren.DAL.TarifView = az.GetTarifView(p3.ID, p2.ID)
                                SerializeExtensions.CloneExtensions.CopyTo(p, p3)
                            End If
                        Next
                        az = Nothing
                        lstTarifs.RefreshObjects(lst1)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try

                End Using
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Sets the picked provider on each selected tarif, following the same pattern as
    ''' ARestoreTarif. Each view is re-read with the row's own PlaneID rather than the combo's. The
    ''' picker is disposed in the Finally even if loading or saving fails.
    ''' </summary>
    Private Sub ARestoreTarif2()
        Dim lst1 As New List(Of TarifView)
        Dim dlgTDS = New ProviderPickerForm()
        Try
            dlgTDS.LoadProviders(m_ConnectionString, True)
            If dlgTDS.ShowDialog = Windows.Forms.DialogResult.OK Then
                Using SqlCN2 As New SqlClient.SqlConnection(m_ConnectionString)
                    Try
                        SqlCN2.Open()
                        Dim az As New TarifRepository(SqlCN2)
                        For Each p3 As TarifView In BlackList.SelectedObjects
                            ' The picked provider's ID is passed through unchanged, and 0 stays 0.
                            If az.SetTarifProvider(p3.ID, If(dlgTDS.GetSelectedProvider().ID <> 0, dlgTDS.GetSelectedProvider().ID, 0)) Then
                                lst1.Add(p3)
                                Dim p As Obneren.DAL.TarifView = az.GetTarifView(p3.ID, p3.PlaneID)
                                SerializeExtensions.CloneExtensions.CopyTo(p, p3)
                            End If
                        Next
                        az = Nothing
                        lstTarifs.RefreshObjects(lst1)
                    Catch ex As Exception
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Using
            End If
        Finally
            If dlgTDS IsNot Nothing Then
                dlgTDS.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Asks for confirmation, showing the number of selected rows. Only rows whose delete returns
    ''' True leave the list.
    ''' </summary>
    Private Sub ARemoveTarif()
        Dim lst1 As New List(Of TarifView)
        Try
            If BlackList.SelectedObjects.Count > 0 AndAlso _
                MessageBox.Show(String.Format(ResourceStrings.GetText075(), BlackList.SelectedObjects.Count), _
                                 Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) _
                    = Windows.Forms.DialogResult.Yes Then
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                Using SqlCN2 As New SqlClient.SqlConnection(m_ConnectionString)
                    Try
                        SqlCN2.Open()
                        Dim az As New TarifRepository(SqlCN2)
                        For Each p As Obneren.DAL.TarifView In BlackList.SelectedObjects
                            If az.DeleteTarifById(p.ID) Then
                                lst1.Add(p)
                            End If
                        Next
                        az = Nothing
                        lstTarifs.RemoveObjects(lst1)
                    Catch ex As Exception
                        ' If a delete throws partway through, the rows already deleted are still
                        ' removed from the list before the error is shown, so the list matches the
                        ' finished deletes.
                        lstTarifs.RemoveObjects(lst1)
                        MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Try
                End Using
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Opens the dialog for the selected tarif on a separate TarifView filled from the row, so
    ''' cancelling leaves the row untouched. On OK only ID and Name are saved. The saved view is
    ''' then re-read and copied onto the selected row.
    ''' </summary>
    Private Sub ANewTarif()
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Try
            If BlackList.SelectedObject IsNot Nothing Then
                Using frmTarifEdit1 As New frmTarifEdit With {._connectionString = m_ConnectionString, ._selectedTarifId = pBlockCarryID}
                    With frmTarifEdit1
                        Dim t As New Obneren.DAL.TarifView
                        .GetTarifBindingSource.DataSource = t
                        SerializeExtensions.CloneExtensions.CopyTo(BlackList.SelectedObject, t)
                        If .ShowDialog = Windows.Forms.DialogResult.OK Then
                            Using SqlCN2 As New SqlClient.SqlConnection(m_ConnectionString)
                                SqlCN2.Open()
                                Dim az As New TarifRepository(SqlCN2)
                                If az.SaveTarif(New Obneren.DAL.Tarif With {.ID = t.ID, .Name = t.Name}) Then
                                    t = az.GetTarifView(t.ID, t.PlaneID)
                                    SerializeExtensions.CloneExtensions.CopyTo(t, BlackList.SelectedObject)
                                    lstTarifs.RefreshSelectedObjects()
                                End If
                                az = Nothing
                            End Using
                        End If
                    End With
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ARenameTarif()
        If lstTarifs.SelectedItem IsNot Nothing Then
            ' Starts an in-place edit of column 0. The new name is saved in CellEditFinishing.
            lstTarifs.EditSubItem(lstTarifs.SelectedItem, 0)
        End If
    End Sub

    ''' <summary>
    ''' The new name is saved from a copy of the row, and the row itself changes only after the save
    ''' returns True. For example, renaming "A" to "B" sets the row's Name to "B" only on success. A
    ''' failed save or any exception cancels the edit, so the cell keeps its old text. An empty new
    ''' value saves nothing.
    ''' </summary>
    Private Sub lstTarifs_CellEditFinishing(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstTarifs.CellEditFinishing
        If e.Cancel Then Exit Sub
        Dim t As Obneren.DAL.TarifView
        Dim p As Obneren.DAL.TarifView
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Using SqlCN2 As New SqlClient.SqlConnection(m_ConnectionString)
            Try
                If e.NewValue.ToString.Length > 0 Then
                    SqlCN2.Open()
                    p = New Obneren.DAL.TarifView
                    t = e.RowObject
                    SerializeExtensions.CloneExtensions.CopyTo(t, p)
                    p.Name = e.NewValue.ToString
                    Dim az As New TarifRepository(SqlCN2)
                    If az.SaveTarifView(p) Then
                        t.Name = p.Name
                        lstTarifs.RefreshObject(t)
                    Else
                        e.Cancel = True
                    End If
                End If
            Catch
                e.Cancel = True
            End Try
        End Using
    End Sub

#End Region

#Region "List events"
    Private Sub lstTarifs_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstTarifs.SelectionChanged

        ' Menus and buttons that act on one row follow SelectedObject. Remove, copy and
        ' copy-to-plane follow the count of selected objects.
        Dim bHasData As Boolean = BlackList.SelectedObject IsNot Nothing
        mnuRemove.Enabled = BlackList.SelectedObjects.Count > 0
        mnuEdit.Enabled = bHasData
        mnuRename.Enabled = bHasData
        tsSettings.SetEnabled(StringResolver.DecodeString(1237675645), bHasData)
        tsSettings.SetEnabled(StringResolver.DecodeString(1237675626), BlackList.SelectedObjects.Count > 0)
        tsSettings.SetEnabled(StringResolver.DecodeString(1237676743), BlackList.SelectedObjects.Count > 0)
        tsSettings.SetEnabled(StringResolver.DecodeString(1237657446), BlackList.SelectedObjects.Count > 0)
    End Sub

    Private Sub lstTarifs_CellEditStarting(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstTarifs.CellEditStarting
        ' A new KeyPress handler is attached to the editor control each time an edit starts, so
        ' typed characters pass through the code-page filter below.
        AddHandler e.Control.KeyPress, AddressOf lstTarifs_CellEditStartingKeyPress
    End Sub

    Private Sub lstTarifs_CellEditStartingKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim p As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        If e.KeyChar <> p Then
            e.KeyChar = p
        End If
    End Sub
#End Region


    '#####################################################################################
    ' MenuManager events
    '

#Region "Obneren menu manager events"

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        ARemoveTarif()
    End Sub

    ''' <summary>
    ''' A double-click on the list and the Edit menu both open the dialog for the selected tarif.
    ''' </summary>
    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click, lstTarifs.DoubleClick
        ANewTarif()
    End Sub

    Private Sub mnuRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        ARenameTarif()
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        ATarifEdit(False)
    End Sub

    Private Sub lstTarifs_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstTarifs.KeyPress
        If e.KeyChar = ControlChars.Cr Then
            ANewTarif()
        End If
    End Sub

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            LoadTarifs()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub mnuTree_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuTree.Opening

    End Sub

    Private Sub lstTarifs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstTarifs.KeyDown
        ' Delete removes the selected rows after confirmation, and Enter opens the dialog for the
        ' selected tarif.
        If e.KeyCode = Keys.Delete Then
            ARemoveTarif()
        ElseIf e.KeyCode = Keys.Enter Then
            ANewTarif()
        End If
    End Sub

    ''' <summary>
    ''' Any change of the combo's selected value reloads the list, including changes made in code by
    ''' LoadPlanes and LoadState.
    ''' </summary>
    Private Sub cmbPlans_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPlane.SelectedValueChanged
        LoadTarifs()
    End Sub

    Private Sub AddCopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddCopyToolStripMenuItem.Click
        ATarifEdit(True)
    End Sub

    Private Sub CopyFromPlanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyFromPlanToolStripMenuItem.Click
        ARestoreTarif()
    End Sub

    Private Sub SetProviderToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetProviderToolStripMenuItem.Click
        ARestoreTarif2()
    End Sub

#End Region
#End Region


#Region "Objectlists Formatting"
    ''' <summary>
    ''' A missing key or a value that cannot be converted to Integer throws, and the raw value's
    ''' text is shown instead. For example, 99 with no cached plane shows "99", and Nothing shows an
    ''' empty string. AsCurrency below works the same way.
    ''' </summary>
    Private Function AsTarifCreator(ByVal a As Object) As String
        Try
            Return pPlanesNames(CInt(a))
        Catch ex As Exception
            Return If(a, String.Empty).ToString
        End Try
    End Function

    Private Function AsCurrency(ByVal a As Object) As String
        Try
            Return pCurrencyNames(CInt(a))
        Catch ex As Exception
            Return If(a, String.Empty).ToString
        End Try
    End Function

    ''' <summary>
    ''' Null or non-date values show as empty text. Dates are formatted with the decoded format
    ''' string.
    ''' </summary>
    Private Shared Function AsTarifDatePeriodValueGetter(ByVal a As Object) As String
        If a Is Nothing OrElse Not IsDate(a) Then Return String.Empty
        Return CDate(a).ToString(StringResolver.DecodeString(1237652280))
    End Function

    Private Function AsProviderName(ByVal a As Object) As String
        Try
            ' A null value is checked first and shows as empty text. Other values fall back to
            ' their own text when the ID is not cached.
            If a Is Nothing Then Return String.Empty Else Return pProvidersNames(CInt(a))
        Catch ex As Exception
            Return If(a, String.Empty).ToString
        End Try
    End Function
#End Region
End Class
