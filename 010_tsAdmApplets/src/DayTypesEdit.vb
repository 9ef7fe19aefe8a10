' A COM-exposed Windows Forms user control that lists the date modifiers (day types) of one year
' in an ObjectListView and lets the host add, edit, delete, rename and text-filter them. The host
' calls Init first with a SetupSettings object, which supplies the connection string and toolbar,
' then Show with a key like "tree_<year>", which parses the year, adds toolbar buttons, loads the
' rows and restores the saved list state. Toolbar commands, context-menu items, double-click and
' keys all route to the same private add, edit, remove and rename methods. The add, edit and
' remove paths each open their own SqlConnection and work through DateModifierRepository. The
' WndProc override and focus handlers turn Win32 focus messages into Enter, Leave and Validating
' events so nested controls behave when the control is hosted through COM.
Option Strict On
Option Explicit On
Imports BrightIdeasSoftware
Imports QuataRo.Shared.Components
Imports System.ComponentModel
Imports QuataRo.Dialogs.Obneren
Imports System.Threading
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports QuataRo.Shared.Components.SerializeExtensions
Imports tsAdmApplets.Obneren.DAL
Imports System.Data.SqlClient
Imports tsSettingsModule

<ComClass("9669f0ec-3f82-4866-8712-5727ecb41a6b", "d184fba8-94aa-4a11-a0a5-c223f65164cb", "c723f93e-9c32-4e67-a2a9-bb2a982b82b6")> _
Partial Public Class DayTypesEdit
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' These constants repeat the GUIDs passed to the ComClass attribute, which name the class,
    ''' interface and event identities COM clients bind to, so the two must be kept in step.
    ''' </summary>
    Public Const ClassId As String = "9669f0ec-3f82-4866-8712-5727ecb41a6b"
    Public Const InterfaceId As String = "d184fba8-94aa-4a11-a0a5-c223f65164cb"
    Public Const EventsId As String = "c723f93e-9c32-4e67-a2a9-bb2a982b82b6"
#Region "ComRegisterFunction/ComUnregisterFunction"
    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunction()> _
    Private Overloads Shared Sub RegisterFunction(ByVal t As Type)
        ' Runs when the assembly is registered for COM and hands the control type to
        ' ComRegistration so hosts can find it as an ActiveX control.
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunction()> _
    Private Overloads Shared Sub UnregisterFunction(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

#Region "COM events"
    ''' <summary>
    ''' The delegates take no parameters, so COM clients get Click and DblClick without any .NET
    ''' sender or event-args objects.
    ''' </summary>
    Public Delegate Sub ClickEventHandler()
    Public Event Click As ClickEventHandler
    Public Delegate Sub DblClickEventHandler()
    Public Event DblClick As DblClickEventHandler

    Private Sub OnClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Click()
    End Sub
    Private Sub OnDblClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DblClick()
    End Sub
#End Region 'COM events

    ''' <summary>
    ''' Visible and Enabled are redeclared with Shadows only to make them members this class
    ''' declares for COM. Both simply forward to the base control.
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
    ''' COM hosts pass colours as OLE colour integers. AxFocusHost converts between that form and
    ''' System.Drawing.Color in both directions.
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
    ''' Reading always gives Nothing and any value set is thrown away. A non-null value also shows
    ''' an information message first.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If value IsNot Nothing Then MsgBox("Setting the background image is not supported.", MsgBoxStyle.Information)
            MyBase.BackgroundImage = Nothing
        End Set
    End Property
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub FocusNestedControls(ByVal sender As Object, ByVal e As EventArgs)
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    ''' <summary>
    ''' костыльный обработчик для обеспечения коррекной обработки ввода с клавиатуры во вложенных контролах
    ''' </summary>
    ''' <param name="m"></param>
    ''' <remarks></remarks>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' WM_SETFOCUS on the control's own window raises Enter, because a COM host may move focus
        ' without the usual WinForms activation.
        If m.Msg = &H7 Then ' WM_SETFOCUS 
            Me.OnEnter(New System.EventArgs())
        ElseIf m.Msg = &H210 Then ' WM_PARENTNOTIFY
            ' A left or right click on a child while focus is outside this control raises Enter
            ' once, so the host sees the control become active before the child takes focus.
            If m.WParam.ToInt32() = &H201 OrElse m.WParam.ToInt32() = &H204 Then ' WM_LBUTTONDOWN, WM_RBUTTONDOWN
                If (Not (Me.ContainsFocus)) Then
                    Me.OnEnter(New System.EventArgs())
                End If
            End If
        ElseIf m.Msg = &H2 Then ' WM_DESTROY
            ' When the host destroys the window the control disposes itself. The guard stops a
            ' second Dispose during or after disposal.
            If (Not (Me.IsDisposed) AndAlso Not (Me.Disposing)) Then
                Me.Dispose()
            End If
        End If
        ' Base processing runs for every message, including the ones handled above.
        MyBase.WndProc(m)
    End Sub ' WndProc 

    Private Sub OnControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        ' Each child added to the control is hooked so that leaving it is routed to
        ' HandleControlLeave.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleControlLeave)
    End Sub

    Friend Sub HandleControlLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focus moving between child controls is ignored. Only focus leaving the whole control
        ' raises Leave and validation.
        If (Me.ContainsFocus) Then
            Return
        End If
        Me.OnLeave(e)
        If (Me.CausesValidation) Then
            Dim args As New CancelEventArgs()
            Me.OnValidating(args)
            ' If validation is cancelled, focus goes back to the active child so the user stays
            ' inside. Otherwise Validated is raised.
            If (args.Cancel AndAlso (Not (Me.ActiveControl) Is Nothing)) Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub ' HandleControlLeave 

    Private _Settings As SetupSettings
    Private _ConnectionString As String
    ''' <summary>
    ''' The typed wrapper over lstDayTypes is created in Init. Every method that reads the selection
    ''' through it needs Init to have run.
    ''' </summary>
    Private _tlvDayTypes As TypedObjectListView(Of DateModifier)
    ''' <summary>
    ''' Holds the ID selected before a reload so it can be chosen again afterwards. It is -1 when
    ''' nothing was selected.
    ''' </summary>
    Private _SelectedDayTypeId As Integer
    ''' <summary>
    ''' The year parsed from the Show key. It is used as the owner both when loading rows and when
    ''' inserting new ones.
    ''' </summary>
    Private _CurrentYear As Integer
    ''' <summary>
    ''' обработка команды реадктирования видимой панели
    ''' </summary>
    ''' <param name="pSettings"></param>
    ''' <remarks></remarks>
    Public Sub Init(ByVal pSettings As Object)
        ' Init must run before Show or any command, since it sets the typed wrapper, the settings
        ' and the connection string they all use.
        _tlvDayTypes = New TypedObjectListView(Of DateModifier)(lstDayTypes)
        Me._Settings = CType(pSettings, SetupSettings)
        Me._ConnectionString = CStr(Me._Settings.GetOption("ConnectionString"))
        ListViewState.ApplyMenuLabels(Me.lstDayTypes)
    End Sub
    ''' <summary>
    ''' обработка команд перехода в разделах админки
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ItemClick(ByVal Key As String) As Boolean
        ' Always returns False, so this control handles no navigation commands.
        Return False
    End Function
    ''' <summary>
    ''' обработка команды показа меню
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' The page's keys are "tree_<year>". Any other key shows nothing, and the function returns
        ' the default False.
        If Key Like "tree*" Then
            Me.mnuTree.Show(Cursor.Position)
        End If
    End Function

    ''' <summary>
    ''' обработка команд, приходящих от панели инструментов
    ''' </summary>
    ''' <param name="Key">команда</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' The key is upper-cased before matching, and a Nothing key throws here. Handled commands
        ' return True. RefreshNode and RenameNode are handled here even though Show adds no button
        ' for them.
        Select Case Key.ToUpper
            Case AdminConstants.RefreshNode
                Me.RefreshDayTypes()
            Case AdminConstants.CreateNode
                Me.AddDayType()
            Case AdminConstants.DetailNode
                Me.editDayType()
            Case AdminConstants.RemoveNode
                Me.RemoveDatModifier()
            Case AdminConstants.RenameNode
                Me.RenameDayType()
            Case Else
                Return False
        End Select
        Return True
    End Function
    ''' <summary>
    ''' возвращает true в случае если текущий контрол готов обработать команду
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Keys other than "tree_<year>" fall through and return the default False.
        If Key Like "tree*" Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' возвращает true в случае если текущий контрол может быть скукрыт
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' обработка команды перехода в раздел
    ''' </summary>
    ''' <param name="Key"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Show(ByVal Key As String) As Boolean
        Dim pSettings As SetupSettings = Nothing

        Try
            ' The year is the text after the first underscore. For "tree_12", IndexOf gives 4 and
            ' Substring(5) gives "12". A key with no underscore gives IndexOf -1, so the whole key
            ' goes to CInt, fails, and the error is shown in a message box.
            Me._CurrentYear = CInt(Key.Substring(Key.IndexOf("_") + 1))
            pSettings = Me._Settings
            ' The buttons are added on every call to Show: a separator, then create, detail and
            ' remove.
            pSettings.AddButton(AdminConstants.Separator, String.Empty, 1)
            pSettings.AddButton(AdminConstants.CreateNode, ResourceStrings.GetText002(), 16)
            pSettings.AddButton(AdminConstants.DetailNode, ResourceStrings.GetText079(), 16)
            pSettings.AddButton(AdminConstants.RemoveNode, ResourceStrings.GetText073(), 16)
            ' The rows are loaded before the saved list state is restored, so the restored state
            ' is applied to the current rows.
            Me.RefreshDayTypes()
            Me.GetState()
            pSettings = Nothing
        Catch ex As System.Exception
            MsgBox(ex.ToString)
        End Try
        ' Show returns True even when parsing or loading failed.
        Return True
    End Function

    Public Sub StartSearch(ByVal SearchString As String)
        ' Search is case-insensitive under the current culture. An empty string clears the filter.
        Me.StartFilter(Me.lstDayTypes, SearchString)
    End Sub

    ''' <summary>
    ''' проверка на поддерку поиска в разделе
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

    Private Sub ResetState()
        Dim lsState As ListViewState = New ListViewState()
        ' Saves the list's current layout with an empty search string.
        lsState.SaveObjectListViewState(Me.lstDayTypes, String.Empty)
        lsState = Nothing
    End Sub

    Private Sub GetState()
        Dim SearchString As String = String.Empty
        Try
            ' Any failure while restoring the saved state is ignored, and the list keeps its
            ' current layout.
            ListViewState.RestoreObjectListViewState(Me.lstDayTypes, SearchString)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RefreshDayTypes()
        Dim lstDayTypes As List(Of DateModifier)
        Cursor.Current = Cursors.WaitCursor
        ' The display converters are reassigned on every refresh. They turn the every-year flag
        ' into yes/no text, dates into year-aware text, dates into weekday names, and the day-type
        ' enum into labels.
        Me.colEveryYear.AspectToStringConverter = AddressOf GetYesNo
        Me.colDate.AspectToStringConverter = AddressOf GetYear3000
        Me.colRegularDayType.AspectToStringConverter = AddressOf GetDayName
        Me.colDayType.AspectToStringConverter = AddressOf GetDayType
        ' The selected ID is captured before SetObjects swaps in freshly loaded objects. The old
        ' object references are gone after the swap, so the selection can only be matched again by
        ' ID.
        If Me._tlvDayTypes.SelectedObject IsNot Nothing Then
            Me._SelectedDayTypeId = Me._tlvDayTypes.SelectedObject.ID
        Else
            Me._SelectedDayTypeId = -1
        End If

        Using objConnection As New SqlConnection(Me._ConnectionString)
            Try
                objConnection.Open()
                Dim objDataAccessObject As New DateModifierRepository(objConnection)
                lstDayTypes = objDataAccessObject.GetByOwner(Me._CurrentYear)
                Me.lstDayTypes.BeginUpdate()
                Me.lstDayTypes.SetObjects(lstDayTypes)
                ' The first row is selected by default. A previous selection whose ID is still
                ' present replaces it and is scrolled into view. For example, ID 7 is found again,
                ' selected and shown. An ID of zero or less is never matched again.
                If lstDayTypes.Count > 0 Then Me.lstDayTypes.SelectObject(lstDayTypes(0))
                If Me._SelectedDayTypeId > 0 Then
                    For Each Edit As DateModifier In lstDayTypes
                        If Edit.ID = Me._SelectedDayTypeId Then
                            Me.lstDayTypes.SelectObject(Edit)
                            Me.lstDayTypes.EnsureModelVisible(Edit)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
            ' EndUpdate sits after the Try, so the list repaints even when loading raised an
            ' error.
            Me.lstDayTypes.EndUpdate()
        End Using
    End Sub

    Private Sub AddDayType()
        Using objConnection As New SqlConnection(Me._ConnectionString)
            Try
                ' The dialog edits a new DateModifier that starts as today's date with the Work
                ' type. The connection is opened only after OK, so Cancel never touches the
                ' database.
                Using objFormDayEdit As New frmDayType()
                    Dim bsDayType As BindingSource = objFormDayEdit.GetDataItemSource()
                    Dim objDayType As New DateModifier()
                    objDayType.DayDate = Date.Now
                    objDayType.DayType = DayTypeType.Work
                    bsDayType.DataSource = objDayType
                    If objFormDayEdit.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Dim NewDayTypeId As Integer
                        Cursor.Current = Cursors.WaitCursor
                        objConnection.Open()

                        With CType(objFormDayEdit.GetDataItemSource().DataSource, DateModifier)
                            Dim DayObject As DateModifierRepository = New DateModifierRepository(objConnection)
                            ' The insert uses the current year as owner. The row is then read back
                            ' by its returned ID, so the list shows the values as stored rather
                            ' than as typed.
                            NewDayTypeId = DayObject.Insert(.DayDate, .EveryYear, .DayType, .Description, Me._CurrentYear)
                            Dim NewDayTypeEdit As DateModifier = DayObject.GetById(NewDayTypeId)
                            Me.lstDayTypes.AddObject(NewDayTypeEdit)
                            Me.lstDayTypes.SelectObject(NewDayTypeEdit)
                            Me.lstDayTypes.EnsureModelVisible(NewDayTypeEdit)
                            DayObject = Nothing
                        End With
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End Try
        End Using
    End Sub
    Private Sub RemoveDatModifier()
        Dim objConnection As SqlConnection
        Dim arrToRemove As New List(Of DateModifier)
        Dim objDayType As DateModifier

        Try
            ' With no selection nothing happens. Otherwise the confirmation message is formatted
            ' with the number of selected rows.
            If Me._tlvDayTypes.SelectedObjects.Count > 0 Then
                If MessageBox.Show(String.Format(ResourceStrings.GetText075(), Me._tlvDayTypes.SelectedObjects.Count), _
                            Application.ProductName, _
                            MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                    Cursor.Current = Cursors.WaitCursor
                    objConnection = New SqlConnection(Me._ConnectionString)
                    Using objConnection
                        Try
                            objConnection.Open()
                            Dim objDataAccessObject As DateModifierRepository = New DateModifierRepository(objConnection)
                            For Each objDayType In Me._tlvDayTypes.SelectedObjects
                                ' Only rows whose Delete returned True are removed from the list.
                                ' The list is changed once, after the loop finishes; if an
                                ' exception stops the loop, the rows deleted so far are removed in the Catch.
                                If objDataAccessObject.Delete(objDayType) Then arrToRemove.Add(objDayType)
                            Next
                            objDataAccessObject = Nothing
                            Me.lstDayTypes.RemoveObjects(arrToRemove)
                        Catch ex As Exception
                            ' The rows deleted before the failure are still taken out of the list,
                            ' so the list matches the database.
                            Me.lstDayTypes.RemoveObjects(arrToRemove)
                            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
                        End Try
                    End Using
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    Private Sub editDayType()
        Dim objConnection As SqlConnection

        Try
            If Me._tlvDayTypes.SelectedObject IsNot Nothing Then
                Using objDayEdit As New frmDayType
                    ' The dialog edits a copy, so Cancel or a failed save leaves the listed object
                    ' unchanged.
                    Dim objNewDayTypeEdit As New DateModifier
                    CloneExtensions.CopyTo(Me._tlvDayTypes.SelectedObject, objNewDayTypeEdit)
                    objDayEdit.GetDataItemSource().DataSource = objNewDayTypeEdit
                    If objDayEdit.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        objConnection = New SqlConnection(Me._ConnectionString)
                        Using objConnection
                            objConnection.Open()
                            Dim objDataAccessObject As DateModifierRepository = New DateModifierRepository(objConnection)
                            ' Only when Update reports success is the row read back. The stored
                            ' values are then copied into the existing list object, which keeps
                            ' the same model reference, and the row is redrawn.
                            If objDataAccessObject.Update(objNewDayTypeEdit) Then
                                objNewDayTypeEdit = objDataAccessObject.GetById(objNewDayTypeEdit.ID)
                                CloneExtensions.CopyTo(objNewDayTypeEdit, Me._tlvDayTypes.SelectedObject)
                                Me.lstDayTypes.RefreshSelectedObjects()
                            End If
                            objDataAccessObject = Nothing
                        End Using
                    End If
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Hand)
        End Try
    End Sub

    Private Sub RenameDayType()
        If Me.lstDayTypes.SelectedItem IsNot Nothing Then
            ' Starts in-place editing of the first column of the selected row. Nothing in this
            ' control writes that edit to the database.
            Me.lstDayTypes.EditSubItem(Me.lstDayTypes.SelectedItem, 0)
        End If
    End Sub
    Private Sub DayTypes_CellEditFinishing(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstDayTypes.CellEditFinishing
    End Sub
    Private Sub DayTypes_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDayTypes.SelectionChanged
        Dim DayTypeSelected As Boolean = (Me._tlvDayTypes.SelectedObject IsNot Nothing)
        ' Remove works with any number of selected rows, so it checks the count. Edit, rename and
        ' details need a single SelectedObject.
        Me.mnuRemove.Enabled = (Me._tlvDayTypes.SelectedObjects.Count > 0)
        Me.mnuEdit.Enabled = DayTypeSelected
        Me.mnuRename.Enabled = DayTypeSelected
        Me._Settings.SetEnabled(AdminConstants.DetailNode, DayTypeSelected)
        Me._Settings.SetEnabled(AdminConstants.RemoveNode, (Me._tlvDayTypes.SelectedObjects.Count > 0))
    End Sub

    Private Sub DayTypes_CellEditStarting(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstDayTypes.CellEditStarting
        ' The key filter is attached to the editor control each time editing starts, so typed
        ' characters pass through DayTypes_keyPressEdit.
        AddHandler e.Control.KeyPress, AddressOf DayTypes_keyPressEdit
    End Sub

    Private Sub DayTypes_keyPressEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim CorrectKey As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        If e.KeyChar <> CorrectKey Then e.KeyChar = CorrectKey
    End Sub

    Private Sub StartFilter(ByVal tree As BrightIdeasSoftware.ObjectListView, ByVal SearchString As String)
        Me.StartFilter(tree, SearchString, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    Private Sub StartFilter(ByVal tree As BrightIdeasSoftware.ObjectListView, ByVal SearchString As String, ByVal comparisonType As StringComparison)
        Dim txtMatchFilter As TextMatchFilter = Nothing
        ' A null or empty search string leaves the filter as Nothing. That removes highlighting
        ' and, through ModelFilter, shows every row again.
        If Not String.IsNullOrEmpty(SearchString) Then
            txtMatchFilter = New TextMatchFilter(tree, SearchString, comparisonType)
        End If

        If txtMatchFilter Is Nothing Then
            tree.DefaultRenderer = Nothing
        Else
            tree.DefaultRenderer = New HighlightTextRenderer(txtMatchFilter)
            ' This second assignment replaces the renderer set on the line before. The renderer
            ' that stays in effect has GDI text rendering turned off.
            tree.DefaultRenderer = New HighlightTextRenderer() With {.Filter = txtMatchFilter, .UseGdiTextRendering = False}
        End If

        ' If the first column has its own highlight renderer, it gets the same filter, or Nothing
        ' when clearing, so its highlighting matches the rows shown.
        Dim highlightingRenderer = TryCast(tree.GetColumn(0).Renderer, HighlightTextRenderer)
        If highlightingRenderer IsNot Nothing Then
            highlightingRenderer.Filter = txtMatchFilter
        End If

        tree.ModelFilter = txtMatchFilter
    End Sub
    Private Sub DayTypes_Delete(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        Me.RemoveDatModifier()
    End Sub
    Private Sub DayTypes_Edit(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuEdit.Click, lstDayTypes.DoubleClick
        Me.editDayType()
    End Sub
    Private Sub DayTypes_Rename(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        Me.RenameDayType()
    End Sub
    Private Sub DayTypes_AddNew(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        Me.AddDayType()
    End Sub

    Private Sub DayTypesEdit_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstDayTypes.KeyPress
        ' Pressing Enter in the list opens the edit dialog for the selected row.
        If e.KeyChar = Chr(13) Then Me.editDayType()
    End Sub
    Private Sub DayTypes_refresh(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            Me.RefreshDayTypes()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub
    Private Sub DayTypesTree_Opening(ByVal sender As Object, ByVal e As CancelEventArgs) Handles mnuTree.Opening
    End Sub
    Private Sub DayTypes_keyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstDayTypes.KeyDown
        ' The Delete key goes through the same confirmation and removal as the menu item.
        If e.KeyCode = Keys.Delete Then Me.RemoveDatModifier()
    End Sub

    Private Shared Function GetYesNo(ByVal oValue As Object) As String
        If CBool(oValue) Then Return ResourceStrings.GetText252()
        Return ResourceStrings.GetText162()
    End Function
    ''' <summary>
    ''' Dates in year 3000 are shown as day and full month name with no year. Other dates use the
    ''' culture's short date pattern. A value that cannot convert to a date shows "---".
    ''' </summary>
    Private Shared Function GetYear3000(ByVal oValue As Object) As String
        Try
            If DateAndTime.Year(CDate(oValue)) = 3000 Then
                Dim dDateValue As Date = CDate(oValue)
                Return dDateValue.ToString("dd MMMM")
            Else
                Dim dDateValue As Date = CDate(oValue)
                Return dDateValue.ToString("d")
            End If
        Catch
            Return "---"
        End Try
    End Function

    Private Shared Function GetDayName(ByVal oValue As Object) As String
        Try
            ' Year-3000 dates get no weekday. Other dates show the weekday name in the current
            ' thread's culture. Values that cannot be converted show "---".
            If DateAndTime.Year(CDate(oValue)) = 3000 Then
                Return "---"
            Else
                Dim dtFormatInfo As DateTimeFormatInfo = Thread.CurrentThread.CurrentCulture.DateTimeFormat
                Dim dDateValue As Date = CDate(oValue)
                Return dtFormatInfo.GetDayName(dDateValue.DayOfWeek)
            End If
        Catch
            Return "---"
        End Try
    End Function

    Private Shared Function GetDayType(ByVal oValue As Object) As String
        ' Each known enum value maps to its own resource label. Any other value falls back to
        ' GetText248.
        Select Case CType(oValue, DayTypeType)
            Case DayTypeType.FederalHolyday
                Return ResourceStrings.GetText250()
            Case DayTypeType.Short
                Return ResourceStrings.GetText221()
            Case DayTypeType.Work
                Return ResourceStrings.GetText240()
            Case Obneren.DAL.DayTypeType.NationalHoliday
                Return ResourceStrings.GetText128()
            Case Else
                Return ResourceStrings.GetText248()
        End Select
    End Function

End Class
