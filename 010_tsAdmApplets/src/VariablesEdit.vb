' A user control exposed to COM that lists key/value variables from a SQL Server database in an
' ObjectListView and lets the host add, edit in place, delete and search them. The host must call
' Init first, because Init supplies the settings object and connection string that every later
' call uses. Show then adds the toolbar buttons, loads the rows and restores the column layout.
' Toolbar keys, menu items and keyboard shortcuts all lead to the same add, edit and delete
' methods, each of which opens its own SqlConnection and updates the list and dbProperties only
' after the database call succeeds. Window messages and child focus hooks are turned into Enter,
' Leave and validation events for the ActiveX host.
Imports BrightIdeasSoftware
Imports System.Data.SqlClient

<ComClass(VariablesEdit.ClassId, VariablesEdit.InterfaceId, VariablesEdit.EventsId)> _
Public Class VariablesEdit

    ''' <summary>
    ''' Parameterless events that forward the base Click and DoubleClick, so COM clients can receive
    ''' them through the events interface.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    Public Const ClassId As String = "5a087f87-7436-4867-b61c-022312cac9ec"
    Public Const InterfaceId As String = "42868fe9-8730-4bca-8f6d-f732fb21dea2"
    Public Const EventsId As String = "363df743-5a39-456b-b641-cd4bcf412bbc"

    ''' <summary>
    ''' Assigned in Init. It is used by Show and SelectionChanged, so both fail if Init has not run.
    ''' </summary>
    Private lSettings As tsSettingsModule.SetupSettings
    Private lConnectionString As String
    ''' <summary>
    ''' Holds the rows loaded by RefreshVariables. Add and delete keep it in step with the list so
    ''' the list does not have to be reloaded.
    ''' </summary>
    Private dbProperties As List(Of tsAdmApplets.Obneren.DAL.DbProperty)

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

    Private Sub VariablesEdit_Click(ByVal pSender As System.Object, ByVal pE As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub VariablesEdit_DblClick(ByVal pSender As System.Object, ByVal pE As System.EventArgs) Handles MyBase.DoubleClick
        RaiseEvent DblClick()
    End Sub

#Region "Shadows properties"
    ''' <summary>
    ''' Visible and Enabled are redeclared here only to pass through to the base, so they are
    ''' declared on this class itself for COM clients.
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
    ''' COM clients pass colors as OLE integers, so the getter and setter convert through
    ''' AxFocusHost instead of using System.Drawing.Color.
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
    ''' A background image is never kept. The getter always returns Nothing, and the setter clears
    ''' the base image, showing a message only when a non-null image was offered.
    ''' </summary>
    Public Overrides Property BackgroundImage() As Global.System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As Global.System.Drawing.Image)
            If value IsNot Nothing Then
                MsgBox("A background image cannot be set for this control.", MsgBoxStyle.Information + MsgBoxStyle.OkOnly)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    ''' <summary>
    ''' Refreshes the control.
    ''' </summary>
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Is triggered when the mouse enters the user control 
    ''' </summary>
    Private Sub VariablesEdit_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.MouseEnter
        Call AxFocusHost.FocusFirstControl(Me)
    End Sub

    ''' <summary>
    ''' Raises Enter when the control gets the focus or is clicked,
    ''' and disposes the control when its window is destroyed.
    ''' </summary>
    ''' <param name="m">The window message.</param>
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_DESTROY As Integer = &H2
        Const WM_SETFOCUS As Integer = &H7
        Const WM_LBUTTONDOWN As Integer = &H201
        Const WM_RBUTTONDOWN As Integer = &H204
        Const WM_PARENTNOTIFY As Integer = &H210

        ' A focus message for the control window itself raises Enter directly.
        If m.Msg = WM_SETFOCUS Then
            OnEnter(New EventArgs)
        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso (m.WParam.ToInt32() = WM_LBUTTONDOWN OrElse m.WParam.ToInt32() = WM_RBUTTONDOWN) Then
            If Not ContainsFocus Then OnEnter(New EventArgs)
        ElseIf m.Msg = WM_DESTROY AndAlso Not Me.IsDisposed AndAlso Not Disposing Then
            Dispose()
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    '''     Is triggered whenever a new control is added.
    ''' </summary>
    ''' <param name="sender">The sender control.</param>
    ''' <param name="e">The ControlEventArgs.</param>
    Private Sub VariablesEdit_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added to the control is hooked with HandleLeave as its handler. This lets the
        ' control as a whole detect when focus leaves all of its children.
        AxFocusHost.HookFocusEvents(e.Control, New EventHandler(AddressOf HandleLeave))
    End Sub

    ''' <summary>
    ''' Is triggered whenever a added control losts the focus.
    ''' </summary>
    ''' <param name="sender">The sender control.</param>
    ''' <param name="e">The EventArgs.</param>
    Friend Sub HandleLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focus that moved to another child is still inside the control, so no Leave or validation
        ' happens.
        If Me.ContainsFocus Then
            Return
        Else
            Me.OnLeave(e)

            If (Me.CausesValidation) Then
                Dim cancel As New System.ComponentModel.CancelEventArgs()
                Me.OnValidating(cancel)

                ' A cancelled validation pulls focus back to the active child. When there is no
                ' active child, Validated is raised even though validation was cancelled.
                If (cancel.Cancel = True AndAlso Me.ActiveControl IsNot Nothing) Then
                    Me.ActiveControl.Focus()
                Else
                    Me.OnValidated(e)
                End If
            End If
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Initialise the user control
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        ' pSettings is late bound and assigned to the typed field, so an object of another type
        ' fails here.
        lSettings = pSettings

        lConnectionString = lSettings.GetOption("ConnectionString").ToString

        ' Registers the "VariablesNode" tree entry under "ToolbarNode". The same key is the one
        ' CanProcess accepts.
        lSettings.AddTreeSubitem("VariablesNode", ResourceStrings.GetText241(), "ToolbarNode")
        Call ListViewState.ApplyMenuLabels(Me.lstVariables)
    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean
        Return False
    End Function

    Public Function PopupMenu(ByVal Key As String) As Boolean
        Select Case Key
            Case "VariablesNode"
        End Select
    End Function

    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' Keys are uppercased first, so matching ignores case. For example, "cmdToolbarAdd"
        ' becomes "CMDTOOLBARADD", runs AddVariable and returns True. Unknown keys return False.
        Key = UCase(Key)
        Select Case Key
            Case "CMDTOOLBARREFRESH"
                Call RefreshVariables()

            Case "CMDTOOLBARADD"
                Call AddVariable()

            Case "CMDTOOLBAREDIT"
                Call EditVariable()

            Case "CMDTOOLBARDELETE"
                Call DeleteVariable()

            Case Else
                Return False
        End Select

        Return True
    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean
        ' The match is exact and case-sensitive. Any other key falls through and returns the
        ' default value, False.
        Select Case Key
            Case "VariablesNode"
                Return True
        End Select
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Make the usercontrol visible
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Try
            With lSettings
                ' The buttons are added before the data is loaded. Any exception from loading is
                ' shown in a message box, and Show still returns True.
                .AddButton("CMDTOOLBARREFRESH", String.Empty, 1)
                .AddButton("CMDTOOLBARADD", ResourceStrings.GetText002(), 16)
                .AddButton("CMDTOOLBAREDIT", ResourceStrings.GetText079(), 16)
                .AddButton("CMDTOOLBARDELETE", ResourceStrings.GetText073(), 16)
            End With

            ' Rows are loaded before the saved column state is restored.
            RefreshVariables()
            FillVariables()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Do a search.
    ''' </summary>
    ''' <param name="SearchString">String to search for.</param>
    Public Sub StartSearch(ByVal SearchString As String)
        Call ApplyTextFilter(Me.lstVariables, SearchString)
    End Sub

    ''' <summary>
    ''' This applet has a Search method.
    ''' </summary>
    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Save the current column state.
    ''' </summary>
    Private Sub SaveColumnState()
        Dim ls As New ListViewState()
        ' Saves under an empty name, the same name FillVariables restores from.
        ls.SaveObjectListViewState(Me.lstVariables, String.Empty)
        ls = Nothing
    End Sub


    ''' <summary>
    ''' Restore the saved column state of the ListView
    ''' </summary>
    Private Sub FillVariables()
        Try
            ' Any failure while restoring is ignored, and the columns keep their current layout.
            Call ListViewState.RestoreObjectListViewState(Me.lstVariables, String.Empty)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the Variables from the database
    ''' </summary>
    Private Sub RefreshVariables()
        Using lConnection As New SqlConnection(lConnectionString)
            Try
                lConnection.Open()
                ' If opening the connection or loading fails, the error is shown and the list
                ' and dbProperties keep their previous contents.
                dbProperties = PlaneDataAccess.GetDbProperties(lConnection)
                ' SetObjects replaces the list's whole contents with the newly loaded rows.
                Me.lstVariables.SetObjects(dbProperties)
            Catch x As Exception
                MsgBox(x.ToString)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Add a new Variable
    ''' </summary>
    Private Sub AddVariable()
        Dim dlg As frmVariable = New frmVariable()

        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim Property1 As tsAdmApplets.Obneren.DAL.DbProperty = New tsAdmApplets.Obneren.DAL.DbProperty()
            ' The key and value are taken from the dialog's text boxes as typed, without any check
            ' here.
            Property1.Key = dlg.txtKey.Text
            Property1.Value = dlg.txtValue.Text

            Using oConnection As New SqlConnection(lConnectionString)
                Try
                    oConnection.Open()
                    ' The list and dbProperties are updated only after SaveKeyValue returns
                    ' without throwing. Any exception ends the add with a message.
                    PlaneDataAccess.SaveKeyValue(oConnection, Property1.Key, Property1.Value)
                    ' The object is appended to both the list and dbProperties, so no reload is
                    ' needed to show it.
                    Me.lstVariables.AddObject(Property1)
                    dbProperties.Add(Property1)
                Catch x As Exception
                    MsgBox(x.ToString)
                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Delete Variable
    ''' </summary>
    Private Sub DeleteVariable()
        ' Delete works on the single selected object. With no selection, nothing happens.
        Dim Variable As tsAdmApplets.Obneren.DAL.DbProperty = CType(Me.lstVariables.SelectedObject, tsAdmApplets.Obneren.DAL.DbProperty)

        If Variable IsNot Nothing Then
            If MessageBox.Show(String.Format(ResourceStrings.GetText074(), Variable.Key), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then
                Using oConnection As New SqlConnection(lConnectionString)
                    Try
                        oConnection.Open()
                        ' The row is removed from the list and dbProperties only when DeleteRecord
                        ' returns True. A False result leaves everything as it was, with no
                        ' message.
                        If (PlaneDataAccess.DeleteRecord(oConnection, Variable.Key)) Then
                            Me.lstVariables.RemoveObject(Variable)
                            dbProperties.Remove(Variable)
                        End If
                    Catch x As Exception
                        MsgBox(x.ToString)
                    End Try
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Start editing a cell in the Variables ListView
    ''' </summary>
    Private Sub EditVariable()
        Try
            With Me.lstVariables
                ' Opens an in-place editor on column 0 of the selected row. The value is saved
                ' later in CellEditFinishing. Any exception here is ignored.
                If .SelectedObject IsNot Nothing Then .EditSubItem(.SelectedItem, 0)
            End With
        Catch
        End Try
    End Sub

#Region "Events"
    ''' <summary>
    ''' Finish editing the ListView by updating the Variable
    ''' </summary>
    Private Sub lstVariables_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lstVariables.AfterLabelEdit
        Dim Variable As tsAdmApplets.Obneren.DAL.DbProperty
        Dim dataAccess As New PlaneDataAccess()

        Using oConnection As New SqlConnection(lConnectionString)
            Try
                oConnection.Open()
                Variable = CType(Me.lstVariables.Items(e.Item), OLVListItem).RowObject()

                ' The edited label is saved under the row's Key. A False result is raised as an
                ' exception so that both kinds of failure take the same path and cancel the edit.
                If Not PlaneDataAccess.SaveKeyValue(oConnection, Variable.Key, e.Label) Then
                    Throw New Exception()
                End If
            Catch x As Exception
                e.CancelEdit = True
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Finish editing the ListView by updating the Variable
    ''' </summary>
    Private Sub lstVariables_CellEditFinishing(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstVariables.CellEditFinishing
        ' An edit already cancelled is not saved.
        If e.Cancel Then Return
        Dim dataAccess As New PlaneDataAccess()
        Using oConnection As New SqlConnection(lConnectionString)
            Try
                oConnection.Open()

                Dim Variable As tsAdmApplets.Obneren.DAL.DbProperty = e.RowObject
                ' The new value is saved under the row object's Key. A Nothing NewValue throws on
                ' ToString, and that throw, like a failed save or a connection error, sets Cancel
                ' so the edit is discarded.
                If Not PlaneDataAccess.SaveKeyValue(oConnection, Variable.Key, e.NewValue.ToString) Then
                    Throw New Exception()
                End If

            Catch x As Exception
                e.Cancel = True
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Add variable
    ''' </summary>
    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        AddVariable()
    End Sub

    ''' <summary>
    ''' Edit Variable
    ''' </summary>
    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click
        EditVariable()
    End Sub

    ''' <summary>
    ''' Delete Variable
    ''' </summary>
    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        DeleteVariable()
    End Sub

    ''' <summary>
    ''' Enable or disable the Delete/Edit buttons when another item is selected.
    ''' </summary>
    Private Sub lstVariables_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstVariables.SelectionChanged
        ' The edit and delete commands are enabled only while a row is selected, both in the
        ' context menu and on the host toolbar.
        Dim lIsEnabled As Boolean = Not (Me.lstVariables.SelectedObject Is Nothing)

        Me.mnuDelete.Enabled = lIsEnabled
        Me.mnuEdit.Enabled = lIsEnabled

        lSettings.SetEnabled("CMDTOOLBAREDIT", lIsEnabled)
        lSettings.SetEnabled("CMDTOOLBARDELETE", lIsEnabled)
    End Sub

    ''' <summary>
    ''' Edit or delete Variable
    ''' </summary>
    Private Sub lstVariables_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstVariables.KeyDown
        ' Enter starts an in-place edit and Delete asks before deleting, giving the same actions
        ' as the toolbar and menu.
        If e.KeyCode = Keys.Enter Then
            EditVariable()
        ElseIf e.KeyCode = Keys.Delete Then
            DeleteVariable()
        End If
    End Sub

    Private Sub lstVariables_CellEditStarting(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstVariables.CellEditStarting
        ' Each editor control that ObjectListView creates for a cell gets the KeyPress filter
        ' below before typing starts.
        AddHandler e.Control.KeyPress, AddressOf EditorControl_KeyPress
    End Sub

    ''' <summary>
    ''' Setting e.KeyChar changes the character that the editor control receives.
    ''' </summary>
    Private Sub EditorControl_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim expected As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        If e.KeyChar <> expected Then
            e.KeyChar = expected
        End If
    End Sub
#End Region

#Region "Search implementation"
    Private Sub ApplyTextFilter(ByVal listView As ObjectListView, ByVal txt As String)
        ' The default comparison is current culture ignoring case, so for example "abc" matches a
        ' cell containing "ABC".
        ApplyTextFilter(listView, txt, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    Private Sub ApplyTextFilter(ByVal listView As ObjectListView, ByVal txt As String, ByVal comparison As StringComparison)
        Dim filter As TextMatchFilter = Nothing

        ' Nothing or an empty string leaves filter as Nothing, which clears the filter, the
        ' highlighting and any hidden rows.
        If Not String.IsNullOrEmpty(txt) Then
            filter = New TextMatchFilter(listView, txt, comparison)
        End If

        If filter Is Nothing Then
            listView.DefaultRenderer = Nothing
        Else
            listView.DefaultRenderer = New HighlightTextRenderer(filter)
            listView.DefaultRenderer = New HighlightTextRenderer() With {
            .Filter = filter,
            .UseGdiTextRendering = False
        }
        End If

        ' When column 0 has its own highlighting renderer, it gets the same filter, or Nothing, so
        ' that column highlights the same text as the default renderer.
        Dim highlightingRenderer = TryCast(listView.GetColumn(0).Renderer, HighlightTextRenderer)
        If highlightingRenderer IsNot Nothing Then highlightingRenderer.Filter = filter

        ' ModelFilter hides every row that does not match. Setting it to Nothing shows all rows
        ' again.
        listView.ModelFilter = filter
    End Sub

#End Region

End Class
