' Hosts a COM-visible user control that lists currency names from a SQL Server database and lets
' the host add, edit, rename, delete, filter and mark a main currency. The host must call Init
' first, with a settings object that supplies the connection string and registers this control's
' tree entry. Show then adds toolbar buttons and loads the rows, and later toolbar keys arrive
' through ToolbarPressed while menu, mouse and keyboard events route to the same private methods.
' Each database action opens its own SqlConnection and CurrencyNameRepository, then patches the
' list in place or reloads it through RefreshItems. The settings object, the connection string,
' the typed list wrapper and the main currency ID are shared across these methods.
Imports System.ComponentModel
Imports QuataRo.Shared.Components.SerializeExtensions
Imports BrightIdeasSoftware
Imports System.Text

<ComClass(CurrencyEdit.ClassId, CurrencyEdit.InterfaceId, CurrencyEdit.EventsId)> _
Public Class CurrencyEdit
    Inherits System.Windows.Forms.UserControl

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "6bbc7a0b-c725-4092-877b-264dbf804aae"
    Public Const InterfaceId As String = "d7b98222-7bb1-4643-9b5f-deabea9abf49"
    Public Const EventsId As String = "9f6d70ab-973b-428c-900c-6c0a83912428"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject.
    Public Sub New()
        ' OnCreateControl is called directly after InitializeComponent, so the base control's
        ' creation handling already runs during construction, before any host shows the control.
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.OnCreateControl()
    End Sub

#Region "COM Registration"

    ''' <summary>
    ''' COM registration tools call Register and Unregister for this type; both hand the Type to
    ''' ComRegistration, whose code decides which registry entries are written or removed.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region

#Region "Control Events"

    ''' <summary>
    ''' Shadows the inherited Click with a parameterless event that COM clients can sink; Me_Click
    ''' forwards every base Click to it.
    ''' </summary>
    Public Shadows Event Click()
    ''' <summary>
    ''' Raised from Me_DoubleClick for each base DoubleClick, again without sender or arguments.
    ''' </summary>
    Public Event DblClick()

    Private Sub Me_Click(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub Me_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

#End Region

#Region "Overrided Control Methods"

    ''' <summary>
    ''' Visible and Enabled pass values straight to and from the base control, so their behavior
    ''' matches the inherited properties while they appear on the class interface.
    ''' </summary>
    Public Overloads Property Visible() As Boolean
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
        Get
            Return MyBase.Visible
        End Get
    End Property

    Public Overloads Property Enabled() As Boolean
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
        Get
            Return MyBase.Enabled
        End Get
    End Property

    ''' <summary>
    ''' Colors cross the COM boundary as OLE color integers; AxFocusHost converts on every get and
    ''' set, and the base ForeColor remains the single stored value.
    ''' </summary>
    Public Overloads Property ForegroundColor() As Integer
        Set(ByVal value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
    End Property

    ''' <summary>
    ''' Same conversion as ForegroundColor, applied to the base BackColor.
    ''' </summary>
    Public Overloads Property BackgroundColor() As Integer
        Set(ByVal value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
    End Property

    ''' <summary>
    ''' A non-null image only triggers an informational message; the base image is cleared in every
    ''' case and the getter returns Nothing, so the control never draws a background image.
    ''' </summary>
    Public Overrides Property BackgroundImage() As Drawing.Image
        Set(ByVal value As System.Drawing.Image)
            If (Not value Is Nothing) Then
                MsgBox(My.Resources.SupportsBackColorOnlyMessage, MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Whenever the user control itself loses focus, AxFocusHost moves focus onto one of its
    ''' children.
    ''' </summary>
    Private Sub Control_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles Me.LostFocus
        'DO NOT LET IT LOSE FOCUS ON FIRST KEY PRESSED WHEN UNFOCUSED
        Call AxFocusHost.FocusFirstControl(Me)
    End Sub

    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message 7 is the Win32 WM_SETFOCUS; receiving it raises Enter, so focus arriving from
        ' the host is reported like a normal WinForms focus change.
        If (Not (m.Msg <> 7)) Then
            OnEnter(New System.EventArgs)
        End If
        ' Message 528 is WM_PARENTNOTIFY; a WParam of 513 or 516 (left or right button down on a
        ' child) raises Enter only when focus is not yet inside, so clicking a child of an
        ' unfocused control reports entry once.
        If (Not (m.Msg <> 528)) Then
            Select Case m.WParam.ToInt32
                Case 513, 516
                    If (Me.ContainsFocus = False) Then
                        OnEnter(New EventArgs)
                    End If
                Case Else

            End Select
        End If
        ' Message 2 is WM_DESTROY; the control disposes itself unless disposal is already done or
        ' in progress, and the message still goes on to the base WndProc afterwards.
        If (Not (m.Msg <> 2)) Then
            If (Me.IsDisposed = False) Then
                If (Me.Disposing = False) Then
                    Call Me.Dispose()
                End If
            End If
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' Every child added to the control is hooked through AxFocusHost to HandleFocusLeave, so focus
    ''' leaving any child gets checked against the user control as a whole.
    ''' </summary>
    Private Sub AddDefaultUserControlHandlers(ByVal sender As Object, ByVal e As ControlEventArgs) Handles Me.ControlAdded
        AxFocusHost.HookFocusEvents(e.Control, New EventHandler(AddressOf HandleFocusLeave))
    End Sub

    ''' <summary>
    ''' Runs the Leave and validation sequence for the whole control once focus has left all its
    ''' children: Leave, then Validating when CausesValidation is set; a cancelled validation pulls
    ''' focus back to the active child, otherwise Validated is raised. Focus moving between children
    ''' exits early because ContainsFocus is still True.
    ''' </summary>
    Friend Sub HandleFocusLeave(ByVal sender As Object, ByVal e As EventArgs)
        'DO NOT LET IT LOSE FOCUS ON FIRST KEY PRESSED WHEN UNFOCUSED
        If Me.ContainsFocus = True Then
            Exit Sub
        End If
        Me.OnLeave(e)
        If (Me.CausesValidation = True) Then
            Dim e2 As New CancelEventArgs()
            Me.OnValidating(e2)
            If e2.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region

#Region "obneRen-relative additions"
    ''' <summary>
    ''' Settings host received in Init; buttons, tree items and enabled states are all set through
    ''' it.
    ''' </summary>
    Private mpSetup As tsSettingsModule.SetupSettings
    Private mstrConnectionString As String
    ''' <summary>
    ''' Typed wrapper over lstCurrencyNames that returns selections as CurrencyName; it is created
    ''' in Init, so every method that reads the selection needs Init to have run.
    ''' </summary>
    Private mtlvColumnOrderList As TypedObjectListView(Of Obneren.DAL.CurrencyName)
    Public Sub Init(ByVal pSettings As Object)
        ' The wrapper must exist before RefreshItems or the selection handler run, because both
        ' read SelectedObject through it.
        mtlvColumnOrderList = New TypedObjectListView(Of Obneren.DAL.CurrencyName)(lstCurrencyNames)

        ' DirectCast throws InvalidCastException when the host passes any other settings type, and
        ' Init stops before the connection string is read.
        mpSetup = DirectCast(pSettings, tsSettingsModule.SetupSettings)

        mstrConnectionString = CStr(mpSetup.GetOption(OPTION_CONNECTIONSTRING))

        ' The tree item is keyed with the CurrencyEdit resource, the same key that CanProcess and
        ' PopupMenu match later.
        Call mpSetup.AddTreeSubitem(My.Resources.CurrencyEdit, ResourceStrings.GetText071(), StringResolver.DecodeString(1237675658))

        Call ListViewState.ApplyMenuLabels(lstCurrencyNames)
    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean
    End Function

    ''' <summary>
    ''' Only the CurrencyEdit key opens the tree context menu, at the current mouse position; other
    ''' keys do nothing.
    ''' </summary>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        Select Case Key
            Case My.Resources.CurrencyEdit
                mnuTree.Show(Cursor.Position)
        End Select
    End Function

    ''' <summary>
    ''' The key is upper-cased before matching, so it matches a resource string only when that
    ''' string equals its upper-case form. True tells the caller the key was handled, and False lets
    ''' it try elsewhere.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case Key.ToUpper
            Case My.Resources.Refrescar
                RefreshItems()
            Case My.Resources.tsOpcMnuAdicionar
                AddNewCurrency()
            Case My.Resources.tsOpcMnuModificar
                EditExistingCurrency()
            Case My.Resources.tsOpcMnuEliminar
                RemoveSelectedCurrencies()
            Case StringResolver.DecodeString(1237676767)
                SetAsMainCurrency()
            Case My.Resources.tsOpcMnuRenombrar
                ActivateInPlaceEdit()
            Case My.Resources.SetAsMainCurrency
                SetMainCurrency()
            Case My.Resources.ImportOnlineString
                ' The import menu handler is reused with no sender; it works from the current
                ' selection, so the toolbar and menu paths behave the same.
                ImportOnlineToolStripMenuItem_Click(Nothing, EventArgs.Empty)
            Case Else
                Return False
        End Select
        Return True
    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Like is a pattern match, so wildcard characters in the resource string would widen what
        ' matches; any key that does not match returns the default False.
        If Key Like My.Resources.CurrencyEdit Then
            Return True
        End If
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Adds this control's buttons to the host toolbar, then loads the rows and applies the stored
    ''' layout. Any exception is shown in full, and Show returns True even then.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            With mpSetup
                .AddButton(My.Resources.Refrescar, String.Empty, 1I)
                .AddButton(My.Resources.tsOpcMnuAdicionar, ResourceStrings.GetText002(), 16I)
                .AddButton(My.Resources.tsOpcMnuModificar, ResourceStrings.GetText079(), 16I)
                .AddButton(My.Resources.tsOpcMnuEliminar, ResourceStrings.GetText073(), 16I)
                .AddButton(My.Resources.tsOpcMnuRenombrar, ResourceStrings.GetText214(), 16I)
                .AddButton(My.Resources.tsOpcMnuCampos, String.Empty, 1I)
                .AddButton(My.Resources.SetAsMainCurrency, ResourceStrings.GetText229(), 16I)
                .AddButton(My.Resources.ImportOnlineString, ResourceStrings.GetText130(), 16I)

                RefreshItems()
                ' Despite its name this restores the stored list layout, and it runs after the
                ' rows are loaded.
                SaveCurrentState()
            End With
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Return True
    End Function

#End Region

#Region "Local Methods"
    Public Sub StartSearch(ByVal SearchString As String)
        ' Uses a case-insensitive comparison under the current culture; a null or empty string
        ' removes the filter and shows every row.
        FilterObjectListView(lstCurrencyNames, SearchString)
    End Sub
    Public Function IsSearchSupported() As Boolean
        Return True
    End Function
    Private Sub ClearState()

        ' Writes the list's current layout under an empty key, the same key SaveCurrentState
        ' restores from.
        Dim load As New ListViewState
        load.SaveObjectListViewState(lstCurrencyNames, String.Empty)
        load = Nothing

    End Sub
    Private Sub SaveCurrentState()

        Try
            ' The empty key must match the one ClearState saves under for a stored layout to be
            ' found.
            Call ListViewState.RestoreObjectListViewState(lstCurrencyNames, String.Empty)
        Catch

            'errores potenciales: los columnorders tradicionales coinciden con el numero de columnas con el que se grabaron
            'pero si se le agrego una columna al SELECT posterior a su uso, tira error de indexorange
            'o que se renombro
        End Try

    End Sub
    ''' <summary>
    ''' Main currency ID fetched by the last RefreshItems; FormatRow draws the row with this ID in
    ''' bold.
    ''' </summary>
    Private mintMainID As Integer
    ''' <summary>
    ''' ID of the row selected before a reload, or -1 when nothing was selected.
    ''' </summary>
    Private mintSelectedItemID As Integer
    Private ForceSave As Boolean = False
    ''' <summary>
    ''' Reloads every currency and keeps the selection. The selected ID is captured before
    ''' reloading, the first row is selected as a fallback, and then a row with the old ID, if still
    ''' present, is selected and scrolled into view. Example: with ID 5 selected and rows 3, 5 and 8
    ''' reloaded, row 5 ends up selected; if 5 was deleted elsewhere, row 3 is.
    ''' </summary>
    Private Sub RefreshItems()

        Cursor.Current = Cursors.WaitCursor
        If (mtlvColumnOrderList.SelectedObject IsNot Nothing) Then
            mintSelectedItemID = mtlvColumnOrderList.SelectedObject.ID
        Else
            mintSelectedItemID = -1
        End If
        Using conn As New SqlClient.SqlConnection(mstrConnectionString)

            Try
                conn.Open()

                Dim oDA As New CurrencyNameRepository(conn)
                Dim oCurrencies As List(Of Obneren.DAL.CurrencyName) = oDA.ListCurrencyNames()

                ' Fetched on each reload, so a main currency changed by SetMainCurrency is picked
                ' up here.
                mintMainID = oDA.GetMainCurrencyId()

                lstCurrencyNames.BeginUpdate()

                lstCurrencyNames.SetObjects(oCurrencies)

                If (oCurrencies.Count > 0) Then
                    lstCurrencyNames.SelectObject(oCurrencies(0))
                End If

                ' Only positive IDs are restored, so a row with ID 0 or less falls back to the
                ' first row.
                If (mintSelectedItemID > 0) Then
                    For Each oCurrency In oCurrencies
                        If (oCurrency.ID = mintSelectedItemID) Then
                            lstCurrencyNames.SelectObject(oCurrency)
                            lstCurrencyNames.EnsureModelVisible(oCurrency)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                ' The exception message is formatted into a resource template. If loading failed
                ' before SetObjects, the list keeps its previous rows.
                MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), _
                                Application.ProductName, _
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' EndUpdate runs in Finally, so the list keeps redrawing after a failed load.
                lstCurrencyNames.EndUpdate()
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Creates the record on the server first, reads it back by the returned ID so the list holds
    ''' the stored values, appends and selects it, then opens the name cell. The typed name is saved
    ''' by the CellEditFinishing handler.
    ''' </summary>
    Private Sub AddNewCurrency()

        Dim lintCurrencyID As Integer
        Using conn As New SqlClient.SqlConnection(mstrConnectionString)

            Try
                conn.Open()
                Cursor.Current = Cursors.WaitCursor

                Dim oDA As New CurrencyNameRepository(conn)

                ' All three fields start empty; the repository returns the new row's ID, which
                ' GetCurrencyName then reads.
                lintCurrencyID = oDA.InsertCurrencyName(String.Empty, String.Empty, String.Empty)

                ' add the object to our model
                Dim newTel As Obneren.DAL.CurrencyName = oDA.GetCurrencyName(lintCurrencyID)
                lstCurrencyNames.AddObject(newTel)

                ' scroll it into view
                lstCurrencyNames.SelectedObject = newTel
                lstCurrencyNames.EnsureModelVisible(newTel)

                'actualizamos al edicion inline
                ActivateInPlaceEdit()

                oDA = Nothing
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Asks once for confirmation showing the selection count, then deletes each selected currency
    ''' separately and removes from the list only those the repository reported as deleted. Example:
    ''' with three selected and the second returning False, two rows leave the list.
    ''' </summary>
    Private Sub RemoveSelectedCurrencies()

        Dim itemsToDelete As New List(Of Obneren.DAL.CurrencyName)

        Try
            If (mtlvColumnOrderList.SelectedObjects.Count > 0) Then
                If (MessageBox.Show(String.Format(ResourceStrings.GetText075(), mtlvColumnOrderList.SelectedObjects.Count), _
                                Application.ProductName, _
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes) Then

                    Cursor.Current = Cursors.WaitCursor
                    Using conn As New SqlClient.SqlConnection(mstrConnectionString)
                        Try
                            conn.Open()
                            Dim voDA As New CurrencyNameRepository(conn)

                            ' If we actually delete something off the server
                            For Each oCurrency In mtlvColumnOrderList.SelectedObjects
                                If (voDA.DeleteCurrencyName(oCurrency) = True) Then
                                    itemsToDelete.Add(oCurrency)
                                End If
                            Next

                            voDA = Nothing

                            ' Remove the deleted objects from the list
                            lstCurrencyNames.RemoveObjects(itemsToDelete)
                        Catch ex As Exception
                            ' When a delete throws partway, the rows already deleted are still
                            ' removed before the error is shown, so the list stays in step with
                            ' the server.
                            lstCurrencyNames.RemoveObjects(itemsToDelete)
                            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End Using
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The dialog edits a copy, not the listed object. Only after OK and an update affecting at
    ''' least one row is the stored record read back and copied onto the listed object, so Cancel or
    ''' a zero row count leaves the list untouched.
    ''' </summary>
    Private Sub EditExistingCurrency()
        Dim frm As frmCurrencyEdit
        Try
            If (mtlvColumnOrderList.SelectedObject IsNot Nothing) Then
                frm = New frmCurrencyEdit
                frm.ConnectionString = mstrConnectionString
                Using frm
                    Dim tsCurrencyName = New Obneren.DAL.CurrencyName
                    mtlvColumnOrderList.SelectedObject.CopyTo(tsCurrencyName)
                    frm.GetCurrencyDataSource.DataSource = tsCurrencyName
                    ' ShowRates runs after the data source is bound and before the dialog opens.
                    frm.ShowRates()
                    If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
                        Using conn As New SqlClient.SqlConnection(mstrConnectionString)
                            conn.Open()
                            Dim oDA As New CurrencyNameRepository(conn)
                            If oDA.UpdateCurrencyName(tsCurrencyName) > 0 Then
                                tsCurrencyName = oDA.GetCurrencyName(tsCurrencyName.ID)
                                tsCurrencyName.CopyTo(mtlvColumnOrderList.SelectedObject)
                                lstCurrencyNames.RefreshSelectedObjects()
                            End If
                            oDA = Nothing
                        End Using
                    End If
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the selected currency as main on the server, then reloads; the reload fetches
    ''' mintMainID again, so the bold row moves to the new main currency.
    ''' </summary>
    Public Sub SetMainCurrency()
        Cursor.Current = Cursors.WaitCursor
        If (lstCurrencyNames.SelectedItem IsNot Nothing) Then
            Using conn As New SqlClient.SqlConnection(mstrConnectionString)
                Try
                    conn.Open()
                    Dim oDA As New CurrencyNameRepository(conn)

                    ' The presence check reads SelectedItem on the list itself, while the ID comes
                    ' from the typed wrapper's SelectedObject.
                    oDA.SetMainCurrency(mtlvColumnOrderList.SelectedObject.ID)

                    'ahora ReBindeamos
                    RefreshItems()

                    oDA = Nothing

                Catch ex As Exception
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End Using
        End If
    End Sub

    Private Sub ActivateInPlaceEdit()
        If (lstCurrencyNames.SelectedItem IsNot Nothing) Then
            ' Opens the editor on column 0 of the selected row; CellEditFinishing saves the
            ' result.
            lstCurrencyNames.EditSubItem(lstCurrencyNames.SelectedItem, 0)
        End If

    End Sub

    ''' <summary>
    ''' Saves an in-place rename. A copy of the row object gets the new name and is sent to the
    ''' repository; only when at least one row is updated is the copy written back onto the listed
    ''' object and redrawn. An empty value does nothing, while a zero row count or any exception,
    ''' including one from a null value, cancels the edit.
    ''' </summary>
    Private Sub mtlvColumnOrderList_CellEditFinishing(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstCurrencyNames.CellEditFinishing
        If e.Cancel Then Exit Sub
        Dim oOriginal, oUpdated As Obneren.DAL.CurrencyName
        Cursor.Current = Cursors.WaitCursor
        Using conn As New SqlClient.SqlConnection(mstrConnectionString)
            Try
                If (e.NewValue.ToString.Length > 0) Then
                    conn.Open()
                    oUpdated = New Obneren.DAL.CurrencyName()
                    oOriginal = DirectCast(e.RowObject, Obneren.DAL.CurrencyName)

                    oOriginal.CopyTo(oUpdated)
                    ' update the new value
                    oUpdated.Name = e.NewValue.ToString

                    Dim oDA As New CurrencyNameRepository(conn)
                    ' Save it off
                    If (oDA.UpdateCurrencyName(oUpdated) > 0) Then
                        oUpdated.CopyTo(oOriginal)

                        ' refresh our model
                        lstCurrencyNames.RefreshObject(oOriginal)
                    Else
                        e.Cancel = True
                    End If
                End If
            Catch
                e.Cancel = True
            End Try
        End Using
    End Sub


    Private Sub mtlvColumnOrderList_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCurrencyNames.SelectionChanged
        ' Edit, remove and rename are enabled on both the context menu and the host toolbar only
        ' while a row is selected; the AddDocart button follows the same state.
        Dim lblnEnabled As Boolean = (mtlvColumnOrderList.SelectedObject IsNot Nothing)

        mnuEdit.Enabled = lblnEnabled
        mnuRemove.Enabled = lblnEnabled
        mnuRename.Enabled = lblnEnabled

        mpSetup.SetEnabled(My.Resources.tsOpcMnuModificar, lblnEnabled)
        mpSetup.SetEnabled(My.Resources.tsOpcMnuEliminar, lblnEnabled)
        mpSetup.SetEnabled(My.Resources.tsOpcMnuRenombrar, lblnEnabled)
        mpSetup.SetEnabled(My.Resources.AddDocart, lblnEnabled)

    End Sub

    Private Sub CurrencyNameEditor_Started(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstCurrencyNames.CellEditStarting
        ' Each cell editor gets Keys_Pressed attached to its KeyPress as the edit starts.
        AddHandler e.Control.KeyPress, AddressOf Keys_Pressed
    End Sub

    ''' <summary>
    ''' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
    ''' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
    ''' character becomes "?".
    ''' </summary>
    Private Sub Keys_Pressed(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' The typed character is encoded to the current culture's ANSI code page and its first
        ' byte read back with Chr; only when that differs is the key replaced.
        If (e.KeyChar <> Chr(Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))) Then
            e.KeyChar = Chr(Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        End If

    End Sub


    Private Sub SetAsMainCurrency()
    End Sub
#End Region

#Region "ContextMenu Methods"

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        RemoveSelectedCurrencies()
    End Sub

    ''' <summary>
    ''' Double-clicking a row opens the same edit dialog as the Edit menu item.
    ''' </summary>
    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click, lstCurrencyNames.DoubleClick
        EditExistingCurrency()
    End Sub

    Private Sub mnuRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        ActivateInPlaceEdit()
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        AddNewCurrency()
    End Sub

#End Region

#Region "TreeView Events & Methods"


    Private Sub objectListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstCurrencyNames.KeyDown
        ' The Delete key goes through the same confirmation as the menu before anything is
        ' removed.
        If (e.KeyCode = Windows.Forms.Keys.Delete) Then
            RemoveSelectedCurrencies()
        End If
    End Sub

    Private Sub ImportOnlineToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ImportOnlineToolStripMenuItem.Click
        Cursor.Current = Cursors.WaitCursor
        If (mtlvColumnOrderList.SelectedObject IsNot Nothing) Then
            ' FetchOnlineRate receives the connection string and the selected currency; only a
            ' non-null result triggers a full reload.
            If (frmCurrencyEdit.FetchOnlineRate(mstrConnectionString, mtlvColumnOrderList.SelectedObject) IsNot Nothing) Then
                RefreshItems()
            End If
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles tsbSetMainCurrency.Click
        ' The toolbar button takes the same path as the SetAsMainCurrency toolbar key.
        SetMainCurrency()
    End Sub

    Private Sub olvCurrencyNames_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles lstCurrencyNames.DrawItem

    End Sub

    ''' <summary>
    ''' One bold Font, created on first use, is shared by each row matching mintMainID.
    ''' </summary>
    Private Sub lstCurrencyNames_FormatRow(ByVal sender As Object, ByVal e As BrightIdeasSoftware.FormatRowEventArgs) Handles lstCurrencyNames.FormatRow

        ' CType throws if any model in the list is not a CurrencyName.
        Dim oCurrency As Obneren.DAL.CurrencyName = CType(e.Model, Obneren.DAL.CurrencyName)

        If (oCurrency.ID = mintMainID) Then
            If (mfntMainBold Is Nothing) Then
                ' The bold font is derived from the first matching row's font, so later font
                ' changes on the list do not reach it. Rows that do not match keep the font the
                ' list gave them.
                mfntMainBold = New Drawing.Font(e.Item.Font, FontStyle.Bold)
            End If
            e.Item.Font = mfntMainBold
        End If

    End Sub

    Private mfntMainBold As Drawing.Font

    ''' <summary>
    ''' The bold font is created lazily in FormatRow and may still be Nothing here; clearing the
    ''' field avoids a second Dispose.
    ''' </summary>
    Private Sub Me_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        If (mfntMainBold IsNot Nothing) Then
            mfntMainBold.Dispose()
            mfntMainBold = Nothing
        End If
    End Sub
#End Region

#Region "Filtering Methods"
    Private Sub FilterObjectListView(ByVal olv As ObjectListView, ByVal userText As String)
        ' Case-insensitive matching under the current culture is the default for searches.
        FilterObjectListView(olv, userText, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' A null or empty text leaves filter as Nothing, which clears the default renderer, the first
    ''' column's highlight and the model filter together, so every row shows again.
    ''' </summary>
    Private Sub FilterObjectListView(ByVal olv As ObjectListView, ByVal userText As String, ByVal comparison As StringComparison)

        Dim highlighter As HighlightTextRenderer = Nothing
        Dim filter As TextMatchFilter = Nothing

        If (Not String.IsNullOrEmpty(userText)) Then
            filter = New TextMatchFilter(olv, userText, comparison)
        End If

        ' Setup a default renderer to draw the filter matches
        If (Not filter Is Nothing) Then
            olv.DefaultRenderer = New HighlightTextRenderer(filter)
            ' This second assignment replaces the renderer set just before, drawing highlighted
            ' text without GDI rendering.
            olv.DefaultRenderer = New HighlightTextRenderer() With {.Filter = filter, .UseGdiTextRendering = False}
        Else
            olv.DefaultRenderer = Nothing
        End If

        ' Also give the first column's renderer the same filter
        highlighter = TryCast(olv.GetColumn(0).Renderer, HighlightTextRenderer)
        If (Not highlighter Is Nothing) Then
            highlighter.Filter = filter
        End If

        ' Tell the list to use the filter
        olv.ModelFilter = filter

    End Sub
#End Region

    Private Sub lstCurrencyNames_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstCurrencyNames.KeyPress
        ' Enter on the list opens the edit dialog, the same way a double-click does.
        If (e.KeyChar = Chr(Keys.Enter)) Then
            EditExistingCurrency()
        End If
    End Sub

    Private Sub MenuItem1_Click_1(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRefresh.Click
        Try
            ' RefreshItems handles its own load errors; anything thrown before its Try, such as
            ' when Init never ran, is shown here in full.
            RefreshItems()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

#Region "Form Tools Operations"

    Private Sub mnuTree_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuTree.Opening

    End Sub

#End Region

End Class
