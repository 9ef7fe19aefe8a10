' Presents, as a COM-visible Windows Forms user control, an editable list of one provider's
' telephone codes stored in a SQL Server database. The host must call Init first, which binds the
' typed list wrapper and reads the connection string from the settings object. It then calls Show,
' whose key carries the provider ID and which registers the toolbar buttons and loads the list.
' After that the host drives the control through ToolbarPressed, PopupMenu and StartSearch, while
' menu items, keys and in-place editing reach the same add, edit, rename and remove routines. Each
' database operation opens its own short-lived connection, and eRefreshTree fills the category and
' zone dictionaries that the two column converters read. Enter, Leave and validation events are
' raised by hand from the child-control focus hooks and from WndProc.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports tsSettingsModule
Imports QuataRo.Shared.Components
Imports BrightIdeasSoftware
Imports Microsoft.InteropFormTools

''' <summary>
''' Exposes the class to COM, using the three GUID constants below as its class, interface and
''' events identifiers. The public members form the COM interface and the Click and DblClick events
''' form the COM event interface.
''' </summary>
<ComClass(TelephonesTEdit.ClassId, TelephonesTEdit.InterfaceId, TelephonesTEdit.EventsId)> _
Public Class TelephonesTEdit

#Region " Costanti con identificatori, devono essere GUID validi "
    ''' <summary>
    ''' Changing any of these values gives the control a new COM identity, so clients registered
    ''' against the old identifiers no longer find it.
    ''' </summary>
    Public Const ClassId As String = "c1289437-cbcf-4062-806c-ebd13b669cbb"
    Public Const InterfaceId As String = "9454b8a5-4549-4c10-bcc9-878f97cd9db5"
    Public Const EventsId As String = "e228d5ff-d847-4246-be67-8755f96a200e"
#End Region

#Region " Costruttore per Com Interop "
    ''' <summary>
    ''' The column converters set here read m_dCategories and m_dZones, which stay empty until
    ''' eRefreshTree runs, so before the first refresh both columns show the raw ID.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Impostazioni grafiche
        colCategory.AspectToStringConverter = New AspectToStringConverterDelegate(AddressOf ConvertCategory)
        colZone.AspectToStringConverter = New AspectToStringConverterDelegate(AddressOf ConvertZone)

        'Add any initialization after the InitializeComponent() call.
        Me.OnCreateControl()
        AddHandler tsbGotoTree.Click, AddressOf OnGotoTree
    End Sub

    ''' <summary>
    ''' Runs during COM registration of the assembly and hands the type to ComRegistration.
    ''' EditorBrowsable Never keeps it out of IntelliSense.
    ''' </summary>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

#Region " Eventi "
    ''' <summary>
    ''' Parameterless events, so COM clients receive no sender or arguments, only the notification.
    ''' </summary>
    Public Event Click()
    Public Event DblClick()

    Private Sub Me_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub Me_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub
#End Region

#Region " Proprietà "

    ''' <summary>
    ''' Visible and Enabled are re-declared as plain pass-throughs to the base control so that they
    ''' appear on the COM interface.
    ''' </summary>
    Public Property Visible() As Boolean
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
    ''' COM hosts pass colours as OLE colour integers; AxFocusHost converts them to and from the
    ''' .NET Color used by the base control.
    ''' </summary>
    Public Property ForegroundColor() As Integer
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
    ''' Background images are refused. The getter returns Nothing, and the setter clears any image,
    ''' showing a message only when a non-null image was assigned.
    ''' </summary>
    Public Overrides Property BackgroundImage() As Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Drawing.Image)
            If Not Value Is Nothing Then MsgBox(My.Resources.BackgroundNotAvailable, MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub Me_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub
#End Region

#Region " Procedure per Com Interop "
    ' <summary>
    '   Aggancia l'evento GotFocus di tutti i controlli durante la creazione.
    ' </summary>
    Private Sub _OnControlAdded(ByVal sender As Object, ByVal e As ControlEventArgs) Handles MyBase.ControlAdded
        ' Aggancia l'evento per il trasferimento automatico del focus.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleFocusLeave)
    End Sub

    ''' <summary>
    ''' Runs for each child control through the hook installed in _OnControlAdded. It raises Leave
    ''' and then, if CausesValidation is set, Validating. When a handler cancels validation, focus
    ''' returns to ActiveControl and Validated is not raised. With CausesValidation off, only Leave
    ''' is raised.
    ''' </summary>
    Friend Sub HandleFocusLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Verifica se il focus è già passato
        If Me.ContainsFocus Then Return 'evita di generare duplicazioni
        Me.OnLeave(e)
        If Me.CausesValidation = True Then
            Dim ev As New System.ComponentModel.CancelEventArgs
            Me.OnValidating(ev)
            If (ev.Cancel = True) AndAlso (Me.ActiveControl IsNot Nothing) Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Raises Enter when the window gets focus or a child is clicked, and disposes the control when
    ''' its window is destroyed. Every message, handled or not, still goes on to the base WndProc.
    ''' </summary>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        Const WM_GETFOCUS As Int32 = &H7
        Const WM_PARENTNOTIFY As Int32 = &H210
        Const WM_DESTROY As Int32 = &H2

        Select Case m.Msg

            Case WM_GETFOCUS

                Me.OnEnter(New System.EventArgs())

            Case WM_PARENTNOTIFY

                'Come sopra, considera attivo il controllo anche al clic del mouse
                If ((m.WParam.ToInt32 = &H201) OrElse (m.WParam.ToInt32 = &H204)) Then
                    ' The check avoids a second Enter when the click lands inside a control that
                    ' already holds the focus.
                    If Not Me.ContainsFocus Then
                        Me.OnEnter(New System.EventArgs())
                    End If
                End If

            Case WM_DESTROY

                'Dispose all subcontrols
                If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                    Dispose()
                End If

        End Select
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Must run before Show, StartSearch or any toolbar command, since they use treTelephones,
    ''' m_pSetup and m_ConnectionString. pSettings is stored in a SetupSettings field, so an object
    ''' of another type fails the conversion.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        treTelephones = New TypedObjectListView(Of Obneren.DAL.TelephoneCode)(lstTelephones)

        m_pSetup = pSettings
        m_ConnectionString = m_pSetup.GetOption(tsADFolder.ConnectionString)

        ListViewState.ApplyMenuLabels(lstTelephones)
    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean
    End Function

    ''' <summary>
    ''' The Like pattern matches any key that starts with POPUP, for example "POPUP_LIST", and
    ''' compares case-sensitively unless Option Compare Text is in effect.
    ''' </summary>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        If Key Like "POPUP*" Then
            mnuTree.Show(Cursor.Position)
        End If
    End Function

    ''' <summary>
    ''' The key is upper-cased first, so "id_add" works like "ID_ADD". Listed keys return True, and
    ''' any other key returns False.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case Key.ToUpper
            Case "ID_REFRESH"
                eRefreshTree()
            Case "ID_ADD"
                eAddTelephone()
            Case "ID_EDIT"
                eEditTelephone()
            Case "ID_REMOVE"
                eRemoveTelephones()
            Case "ID_RENAME"
            Case "ID_MENUTREE"
                eGotoTree()
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Returns True only for POPUP* keys; for any other key the function ends without Return and
    ''' yields False.
    ''' </summary>
    Public Function CanProcess(ByVal Key As String) As Boolean
        If Key Like "POPUP*" Then
            Return True
        End If
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    ' <summary>
    '   Prepara il controllo per la visualizzazione.
    ' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        ' The provider ID is the text after the first "*". For example, "PROV*42" gives 42, and a
        ' key without "*" gives IndexOf -1 + 1 = 0, so the whole key is converted. Non-numeric
        ' text throws here; the Catch then shows it, and no buttons are added and no list is
        ' loaded.
        Try
            'Imposta il provider corrente
            m_ProviderID = CType(Key.Substring(Key.IndexOf("*") + 1), Int32)
            'Crea i bottoni superiori
            With m_pSetup
                ' The button keys registered here are the same keys that
                ' LstTelephones_SelectedIndexChanged enables and disables through m_pSetup.
                .AddButton("ID_REFRESH", String.Empty, 1)
                .AddButton("ID_ADD", ResourceStrings.GetText002(), 16)
                .AddButton("ID_ADDCOPY", ResourceStrings.GetText001(), 16)
                .AddButton("ID_EDIT", ResourceStrings.GetText079(), 16)
                .AddButton("ID_REMOVE", ResourceStrings.GetText073(), 16)
                .AddButton("ID_MENUTREE", ResourceStrings.GetText214(), 16)
                .AddButton("ID_MENUPHONENUMBERS", String.Empty, 1)
            End With
            'Visualizza la lista dei telefoni a disposizione
            eRefreshTree()
            'Ripristina lo stato della lista
            eSaveProvider()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        ' True is returned even when the Catch above ran.
        Return True
    End Function

    ''' <summary>
    ''' Matching is case-insensitive under the current culture; a null or empty string clears the
    ''' filter and shows every row again.
    ''' </summary>
    Public Sub StartSearch(ByVal SearchString As String)
        'Forza l'inizio di un processo di ricerca
        FilterList(lstTelephones, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        'Ricerca supportata
        Return True
    End Function
#End Region

#Region " eProcedure private "

    ''' <summary>
    ''' Typed view over lstTelephones, created in Init and used for all selection reads.
    ''' </summary>
    Dim treTelephones As TypedObjectListView(Of Obneren.DAL.TelephoneCode)
    Dim m_pSetup As SetupSettings
    Dim m_ConnectionString As String
    ''' <summary>
    ''' ID selected before the last refresh, or -1 when nothing was selected; eRefreshTree uses it
    ''' to restore the selection.
    ''' </summary>
    Dim m_CurrentItemID As Int32
    ''' <summary>
    ''' Set by Show; it scopes both the zones and the telephone codes loaded by eRefreshTree.
    ''' </summary>
    Dim m_ProviderID As Int32
    ''' <summary>
    ''' ID-to-name maps rebuilt on every refresh and read by ConvertCategory and ConvertZone.
    ''' </summary>
    Dim m_dCategories As New Dictionary(Of Int32, String)
    Dim m_dZones As New Dictionary(Of Int32, String)

    ''' <summary>
    ''' Saves the list's view state under an empty key, the same key eSaveProvider restores from.
    ''' </summary>
    Private Sub eClearTree()
        'Salva lo stato della lista
        Dim stateList As New ListViewState
        stateList.SaveObjectListViewState(lstTelephones, String.Empty)
        stateList = Nothing
    End Sub

    ''' <summary>
    ''' Restore errors are swallowed, so a missing or unreadable saved state leaves the list as it
    ''' is.
    ''' </summary>
    Private Sub eSaveProvider()
        'Ripristina lo stato della lista
        Try
            ListViewState.RestoreObjectListViewState(lstTelephones, String.Empty)
        Catch
            'Exception: Resta vuoto
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both lookup dictionaries, then replaces the rows and restores the selection. The
    ''' first row is selected, then replaced by the remembered one if it is still there. For
    ''' example, with ID 7 selected and rows 3, 7, 9 reloaded, row 7 ends selected and scrolled into
    ''' view; if 7 is gone, row 3 stays selected.
    ''' </summary>
    Private Sub eRefreshTree()
        'Ripopola la lista dei telefoni
        Cursor.Current = Cursors.WaitCursor

        'Memorizza l'elemento selezionato
        If treTelephones.SelectedObject IsNot Nothing Then
            m_CurrentItemID = treTelephones.SelectedObject.ID
        Else
            m_CurrentItemID = -1
        End If

        'Svuota dizionari
        m_dCategories.Clear()
        m_dZones.Clear()

        Using cnT As New SqlConnection(m_ConnectionString)
            Try
                'Apre una connessione provvisoria
                cnT.Open()

                'Carica la categoria dei telefoni
                With New CategoryAccess(cnT)
                    For Each pCat As Obneren.DAL.Category In .GetAllCategories()
                        ' A repeated category or zone ID makes Add throw. The Catch then reports
                        ' it, and the list keeps its old rows because SetObjects has not run yet.
                        m_dCategories.Add(pCat.ID, pCat.Name)
                    Next
                End With
                'Carica le zone del provider corrente
                With New ZoneRepository(cnT)
                    ' Only the current provider's zones are loaded, so any other zone ID shows as
                    ' its number through ConvertZone's fallback.
                    For Each pZone As Obneren.DAL.Zone In .GetZones(m_ProviderID)
                        m_dZones.Add(pZone.ID, pZone.Name)
                    Next
                End With

                'Carica la lista dei telefoni
                With New TelephoneCodeRepository(cnT)
                    Dim oTelephones As List(Of Obneren.DAL.TelephoneCode) = .GetTelephoneCodesByZone(m_ProviderID)

                    lstTelephones.SetObjects(oTelephones)
                    'Seleziona il primo elemento se disponibile
                    If oTelephones.Count > 0 Then
                        lstTelephones.SelectedObject = oTelephones.Item(0)
                    End If

                    'Cerca e visualizza l'ultimo elemento selezionato
                    If m_CurrentItemID > 0 Then
                        For Each pCode As Obneren.DAL.TelephoneCode In oTelephones
                            If pCode.ID = m_CurrentItemID Then
                                lstTelephones.SelectedObject = pCode
                                lstTelephones.EnsureModelVisible(pCode)
                                Exit For
                            End If
                        Next
                    End If

                End With
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Inserts a blank code for the current provider, reads it back by its new ID and appends it to
    ''' the list. It then selects the row and opens in-place editing of its first column, so the
    ''' description typed there is saved by LstTelephones_CellEditFinishing.
    ''' </summary>
    Private Sub eAddTelephone()
        Dim oTelephone As Obneren.DAL.TelephoneCode

        Using cnT As New SqlConnection(m_ConnectionString)
            oTelephone = treTelephones.SelectedObject
            Try
                cnT.Open()
                Cursor.Current = Cursors.WaitCursor
                With New TelephoneCodeRepository(cnT)
                    Dim iZoneID As Int32
                    Dim iTelephoneID As Int32

                    ' The new code takes the zone of this lookup. If the lookup returns Nothing,
                    ' the Catch below reports the error and no row is added.
                    iZoneID = .FindTelephoneCode(m_ProviderID).ID
                    iTelephoneID = .InsertTelephoneCode(m_ProviderID, String.Empty, iZoneID, String.Empty, 1, Nothing, -1)

                    ' The row is reread by its new ID, so the list shows the values as stored
                    ' rather than those passed to the insert.
                    oTelephone = .GetTelephoneCodeById(iTelephoneID)
                    lstTelephones.AddObject(oTelephone)

                    'Seleziona il nuovo elemento e inizia l'editing
                    lstTelephones.SelectedObject = oTelephone
                    lstTelephones.EnsureModelVisible(oTelephone)
                    eGotoTree()
                End With
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Asks for confirmation showing the count of selected rows, then deletes them one by one. An
    ''' exception thrown before the inner Try, such as by the SqlConnection constructor, ends in the
    ''' outer Catch without a message.
    ''' </summary>
    Private Sub eRemoveTelephones()
        Dim oList As New List(Of Obneren.DAL.TelephoneCode)

        Try
            'Conferma la rimozione dei telefoni selezionati
            If treTelephones.SelectedObjects.Count > 0 Then
                If MessageBox.Show(String.Format(ResourceStrings.GetText075(), treTelephones.SelectedObjects.Count), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Cursor.Current = Cursors.WaitCursor
                    Using cnT As New SqlConnection(m_ConnectionString)
                        Try
                            cnT.Open()
                            With New TelephoneCodeRepository(cnT)
                                'Rimuove gli elementi selezionati
                                For Each oTariff As Obneren.DAL.TelephoneCode In treTelephones.SelectedObjects
                                    ' Only rows the repository reports as deleted are taken off
                                    ' the list. If a delete throws, the loop stops and the
                                    ' Catch takes the rows already deleted off the list and
                                    ' reports the error.
                                    If .DeleteTelephoneCodeById(oTariff.ID) = True Then
                                        oList.Add(oTariff)
                                    End If
                                Next
                            End With
                            ' Rows are taken off after the loop, so SelectedObjects is not changed
                            ' while it is being enumerated.
                            lstTelephones.RemoveObjects(oList)
                        Catch ex As Exception
                            lstTelephones.RemoveObjects(oList)
                            MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End Using
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works only when exactly one row is selected. The dialog edits a copy, so Cancel leaves the
    ''' row in the list untouched. A failed save marks the code text box with the error and reopens
    ''' the dialog still bound to the user's edited copy, until a save succeeds or the user cancels.
    ''' </summary>
    Private Sub eEditTelephone()
        Try
            'Aggiorna le proprietà del telefono selezionato
            If treTelephones.SelectedObjects.Count = 1 Then
                Using frmDetail As New frmTelephone With {.cnString = m_ConnectionString, .ProviderID = m_ProviderID}

                    'Mostra la proprietà
                    Dim bSuccess As Boolean = False
                    Dim oTelephone As New Obneren.DAL.TelephoneCode
                    SerializeExtensions.CloneExtensions.CopyTo(treTelephones.SelectedObject, oTelephone)
                    frmDetail.GetDataItem.DataSource = oTelephone

                    Do Until bSuccess = True
                        If frmDetail.ShowDialog() = DialogResult.OK Then
                            'Aggiorna il Telefono nel database 
                            Using cnT As New SqlConnection(m_ConnectionString)
                                ' Open is outside the inner Try, so a connection failure leaves
                                ' the loop and is reported by the outer Catch.
                                cnT.Open()
                                With New TelephoneCodeRepository(cnT)
                                    Try
                                        Dim iResult As Integer
                                        iResult = .UpdateTelephoneCode(oTelephone)
                                        'Verifica il risultato 
                                        If iResult <> 0 Then
                                            ' The saved row is reread and copied into the list's
                                            ' own object, so the row shows the stored values and
                                            ' keeps its identity in the list.
                                            oTelephone = .GetTelephoneCodeById(oTelephone.ID)
                                            SerializeExtensions.CloneExtensions.CopyTo(oTelephone, treTelephones.SelectedObject)
                                            lstTelephones.RefreshSelectedObjects()
                                            bSuccess = True
                                        Else
                                            ' A zero row count is turned into an exception so that
                                            ' it takes the same path as a database error: the
                                            ' message is shown on the form and the dialog reopens.
                                            Throw New Exception(String.Format(ResourceStrings.GetText056(), oTelephone.Description))
                                        End If
                                    Catch ex As Exception
                                        bSuccess = False
                                        frmDetail.GetValidationErrorProvider.SetError(frmDetail.GetCodeTextBox, ex.Message)
                                    End Try
                                End With
                            End Using
                        Else
                            'L'utente ha premuto "Cancel", esce senza modificare nulla
                            bSuccess = True
                        End If
                    Loop
                End Using
            ElseIf treTelephones.SelectedObjects.Count > 1 Then
            End If
        Catch ex As Exception
            'Se ci sono errori segnala e annulla l'operazione
            MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Opens in-place editing of column 0 on the selected row; with no selection nothing happens.
    ''' The edit is saved in LstTelephones_CellEditFinishing.
    ''' </summary>
    Private Sub eGotoTree()
        If lstTelephones.SelectedItem IsNot Nothing Then
            lstTelephones.EditSubItem(lstTelephones.SelectedItem, 0)
        End If
    End Sub

    ''' <summary>
    ''' Saves the new description of an in-place edit. A copy of the row is changed and updated, and
    ''' only when the update reports rows affected is the copy written back into the row object. An
    ''' empty value leaves without saving or cancelling. Any exception, including a null NewValue or
    ''' a failed connection, cancels the edit.
    ''' </summary>
    Private Sub LstTelephones_CellEditFinishing(sender As Object, e As BrightIdeasSoftware.CellEditEventArgs) Handles lstTelephones.CellEditFinishing
        If e.Cancel Then Exit Sub
        Dim oValue As String

        Cursor.Current = Cursors.WaitCursor
        Using cnT As New SqlConnection(m_ConnectionString)
            Try
                oValue = e.NewValue.ToString
                If oValue.Length > 0 Then
                    cnT.Open()
                    Dim oItem As New Obneren.DAL.TelephoneCode
                    Dim oTel As Obneren.DAL.TelephoneCode
                    'Aggiorna la descrizione del telefono
                    oTel = e.RowObject
                    SerializeExtensions.CloneExtensions.CopyTo(oTel, oItem)
                    oItem.Description = oValue
                    With New TelephoneCodeRepository(cnT)
                        If .UpdateTelephoneCode(oItem) > 0 Then
                            'Aggiorna le proprietà del telefono corrente
                            SerializeExtensions.CloneExtensions.CopyTo(oItem, oTel)
                            lstTelephones.RefreshObject(oTel)
                        Else
                            'Operazione cancellata
                            e.Cancel = True
                        End If
                    End With
                End If
            Catch
                'Annulla la modifica
                e.Cancel = True
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Enables the commands that need a selection, both in the context menu and on the host's
    ''' toolbar through m_pSetup, so Init must have run before the selection changes.
    ''' </summary>
    Private Sub LstTelephones_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstTelephones.SelectionChanged
        Dim oEnabled As Boolean = Not treTelephones.SelectedObject Is Nothing

        'Imposta comandi editabili
        mnuRemove.Enabled = oEnabled
        mnuEdit.Enabled = oEnabled
        mnuRename.Enabled = oEnabled
        'Imposta bottoni superiori
        m_pSetup.SetEnabled("ID_ADDCOPY", oEnabled)
        m_pSetup.SetEnabled("ID_EDIT", oEnabled)
        m_pSetup.SetEnabled("ID_REMOVE", oEnabled)
        m_pSetup.SetEnabled("ID_MENUTREE", oEnabled)
    End Sub

    ''' <summary>
    ''' Attaches the character filter below to the editor control each time in-place editing starts.
    ''' </summary>
    Private Sub mabox1_CellEditStarting(sender As Object, e As CellEditEventArgs) Handles lstTelephones.CellEditStarting
        AddHandler CType(e.Control, Control).KeyPress, New KeyPressEventHandler(AddressOf mabox1_KeyPress)
    End Sub

    ''' <summary>
    ''' Replaces each typed character with its round trip through the current culture's ANSI code
    ''' page, so the edited description holds only characters that page can represent.
    ''' </summary>
    Private Sub mabox1_KeyPress(sender As Object, e As KeyPressEventArgs)
        Dim oEncoding As System.Text.Encoding = System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
        Dim c As Char
        Dim b() As Char

        ReDim b(0)
        b(0) = e.KeyChar
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        c = Chr((oEncoding.GetBytes(b))(0))
        If e.KeyChar <> c Then
            e.KeyChar = c
        End If
    End Sub

    ''' <summary>
    ''' Default search comparison: current culture, ignoring case.
    ''' </summary>
    Private Sub FilterList(lst As ObjectListView, filterText As String)
        Me.FilterList(lst, filterText, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' A non-empty text builds one TextMatchFilter that both hides rows without a match, through
    ''' ModelFilter, and highlights the matching text, through HighlightTextRenderer. An empty or
    ''' null text sets the filter and default renderer to Nothing, showing every row unhighlighted.
    ''' </summary>
    Private Sub FilterList(lst As ObjectListView, filterText As String, sc As StringComparison)
        Dim tmf As TextMatchFilter = Nothing
        If Not String.IsNullOrEmpty(filterText) Then
            tmf = New TextMatchFilter(lst, filterText, sc)
        End If
        If tmf Is Nothing Then
            lst.DefaultRenderer = Nothing
        Else
            'Visualizza risultati
            lst.DefaultRenderer = New HighlightTextRenderer(tmf)
            lst.DefaultRenderer = New HighlightTextRenderer With {.Filter = tmf, .UseGdiTextRendering = False}
        End If
        ' Column 0 can carry its own renderer, which takes precedence over the default one, so its
        ' filter is set too, including back to Nothing when the search is cleared.
        Dim rend = TryCast(lst.GetColumn(0).Renderer, HighlightTextRenderer)
        If rend IsNot Nothing Then
            rend.Filter = tmf
        End If
        lst.ModelFilter = tmf
    End Sub
#End Region

#Region " Eventi applicativi "

    Private Sub OnAdd(sender As Object, e As EventArgs) Handles mnuAdd.Click
        eAddTelephone()
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens the same edit dialog as the Edit menu.
    ''' </summary>
    Private Sub OnEdit(sender As Object, e As EventArgs) Handles mnuEdit.Click, lstTelephones.DoubleClick
        eEditTelephone()
    End Sub

    Private Sub OnRemove(sender As Object, e As EventArgs) Handles mnuRemove.Click
        eRemoveTelephones()
    End Sub

    Private Sub OnRename(sender As Object, e As EventArgs) Handles mnuRename.Click
        eGotoTree()
    End Sub

    ''' <summary>
    ''' Enter (character 13) also opens the edit dialog for the selected row.
    ''' </summary>
    Private Sub OnKeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstTelephones.KeyPress
        If e.KeyChar = ChrW(13) Then eEditTelephone()
    End Sub

    ''' <summary>
    ''' eRefreshTree reports database errors itself; this Catch covers exceptions thrown outside its
    ''' inner Try, such as by the SqlConnection constructor.
    ''' </summary>
    Private Sub OnRefresh(sender As Object, e As EventArgs) Handles mnuRefresh.Click
        Try
            eRefreshTree()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Private Sub OnOpeningTreeMenu(sender As Object, e As CancelEventArgs) Handles mnuTree.Opening

    End Sub

    ''' <summary>
    ''' The Delete key goes through the same confirmation as the Remove command.
    ''' </summary>
    Private Sub OnKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstTelephones.KeyDown
        If e.KeyCode = Keys.Delete Then
            eRemoveTelephones()
        End If
    End Sub
#End Region

#Region " Conversione valori "
    ''' <summary>
    ''' Maps a category ID to its name. An ID not in the dictionary, or a value that is not an
    ''' integer, falls back to its own text; for example, unknown category 5 shows as "5".
    ''' </summary>
    Private Function ConvertCategory(ByVal value As Object) As String
        Try
            Return m_dCategories(CType(value, Integer))
        Catch
            Return value.ToString
        End Try
    End Function

    ''' <summary>
    ''' Same lookup for zones; the dictionary holds only the current provider's zones, so any other
    ''' zone shows its ID.
    ''' </summary>
    Private Function ConvertZone(ByVal value As Object) As String
        Try
            Return m_dZones(CType(value, Integer))
        Catch
            Return value.ToString
        End Try
    End Function

#End Region

End Class
