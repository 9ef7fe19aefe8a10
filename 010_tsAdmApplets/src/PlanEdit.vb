' Hosts an editable list of plans inside a COM-visible Windows Forms control that a settings host
' drives through string keys. Init must run first: it builds the typed view over lstPlans, reads
' the connection string and registers a tree entry. Show then adds toolbar buttons and loads the
' list. Toolbar keys, context-menu clicks and list events all lead to the same add, edit, delete,
' rename and refresh routines, each of which opens its own SqlConnection and goes through
' PlaneAccess. Focus and validation events are raised by hand through WndProc and child-control
' hooks, because the control is hosted over COM.
Imports BrightIdeasSoftware
Imports System.Text
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports QuataRo.Shared.Components.SerializeExtensions
Imports tsSettingsModule
Imports tsAdmApplets.Obneren.DAL


<ComClass(PlanEdit.ClassId, PlanEdit.InterfaceId, PlanEdit.EventsId)> _
Public Class PlanEdit
    ''' <summary>
    ''' The three GUIDs fix the COM identity of the class, its interface and its event interface, so
    ''' registered clients keep binding to them.
    ''' </summary>
    Public Const ClassId As String = "d5c4fc10-edd6-4875-b5dd-1c33879eff75"
    Public Const InterfaceId As String = "8b0b3704-87cd-4913-ab16-4103533f16f5"
    Public Const EventsId As String = "5be8f1e3-20d0-450d-8caa-63451dcb442b"
    Public Event Click()
    Public Event DblClick()

    Dim mSettings As SetupSettings
    Dim mConnectionString As String
    ''' <summary>
    ''' A typed wrapper over lstPlans, created in Init, so SelectedObject and SelectedObjects come
    ''' back as Plane rather than Object.
    ''' </summary>
    Dim mPlansTree As TypedObjectListView(Of Plane)
    ''' <summary>
    ''' The ID of the plan selected before a reload, or -1 when nothing was selected; RefreshList
    ''' reselects it only when it is greater than zero.
    ''' </summary>
    Dim mSelectedPlanID As Integer
    Dim m_IsDisposed As Boolean = False

    Public Sub New()
        InitializeComponent()
        OnCreateControl()
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunction()> _
    Private Shared Sub RegisterClass(ByVal t As Type)
        ' Runs on COM registration and unregistration of the assembly and passes the type to the
        ' shared ComRegistration helper.
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub UnregisterClass(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    Private Sub ctlControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub ctlControl_DblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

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
    ''' COM clients pass colors as OLE color integers, so both color properties convert to and from
    ''' System.Drawing.Color on every get and set.
    ''' </summary>
    Public Shadows Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    Public Shadows Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)

            If Not value Is Nothing Then
                MsgBox("BackgroundImage not supported.", vbInformation + vbOKOnly)
            End If

            MyBase.BackgroundImage = Nothing

        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub PlanEdit_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    ''' <summary>
    ''' Windows messages are handled before the base class sees them. WM_SETFOCUS (&amp;H7) raises
    ''' Enter. WM_PARENTNOTIFY (&amp;H210) carrying a left or right button-down raises Enter, but
    ''' only while focus is not already inside the control, so a click moves focus in just once.
    ''' WM_DESTROY (&amp;H2) disposes the control unless it is already disposed or disposing.
    ''' </summary>
    <System.Security.Permissions.SecurityPermissionAttribute(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = &H7 Then
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 Then
            If (m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204) AndAlso Not Me.ContainsFocus Then
                Me.OnEnter(New EventArgs)
            End If
        ElseIf m.Msg = &H2 AndAlso Not (Me.IsDisposed OrElse Me.Disposing) Then
            Me.Dispose()
        End If

        MyBase.WndProc(m)
    End Sub

    Private Sub PlanEdit_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added to the control gets HandleFocusLeave hooked to its focus events, so the
        ' control can raise its own Leave and validation when focus leaves all of its children.
        AxFocusHost.HookFocusEvents(e.Control, New EventHandler(AddressOf HandleFocusLeave))
    End Sub

    ''' <summary>
    ''' Returns at once while focus is still on one of this control's children, so moving between
    ''' children raises nothing. Otherwise it raises Leave and, when CausesValidation is set,
    ''' Validating. If a handler cancels, focus goes back to the active child; if not, Validated is
    ''' raised.
    ''' </summary>
    Friend Sub HandleFocusLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MyEventArgs As New CancelEventArgs

        If Me.ContainsFocus Then Return

        Me.OnLeave(e)
        If Me.CausesValidation Then
            Me.OnValidating(MyEventArgs)

            If MyEventArgs.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Must run before Show, RefreshList or any handler that reads mPlansTree, mSettings or
    ''' mConnectionString, since all three are set only here.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        mPlansTree = New TypedObjectListView(Of Plane)(Me.lstPlans)
        mSettings = CType(pSettings, SetupSettings)

        mConnectionString = mSettings.GetOption("TsAdmWorkstationConnection")
        mSettings.AddTreeSubitem(StringResolver.DecodeString(1237696556), ResourceStrings.GetText244(), "TsAdmWorkstationPlanEdit")

        ListViewState.ApplyMenuLabels(Me.lstPlans)
    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean
    End Function

    Public Function PopupMenu(ByVal Key As String) As Boolean

        ' Opens the tree context menu at the mouse position only for the one key that Init
        ' registers; any other key returns the default False.
        Select Case Key
            Case StringResolver.DecodeString(1237696556)
                Me.mnuTree.Show(System.Windows.Forms.Cursor.Position)

        End Select
    End Function

    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Dim mKey As String

        ' The incoming key is upper-cased before it is compared. The function returns True when
        ' one of the five actions ran and False for any other key.
        mKey = Key.ToUpper()

        If mKey = StringResolver.DecodeString(1237675621) Then
            RefreshList()
        ElseIf mKey = StringResolver.DecodeString(1237675655) Then
            NewItem()
        ElseIf mKey = StringResolver.DecodeString(1237675645) Then
            EditItem()
        ElseIf mKey = StringResolver.DecodeString(1237675626) Then
            DeleteItem()
        ElseIf mKey = StringResolver.DecodeString(1237676756) Then
            RenameItem()
        Else
            Return False
        End If

        Return True
    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Like is used, so the decoded key is matched as a pattern. No match returns the default
        ' False.
        If Key Like StringResolver.DecodeString(1237696556) Then
            Return True
        End If
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    Public Function Show(ByVal Key As String) As Boolean
        Dim mSetup As SetupSettings

        Try
            mSetup = mSettings

            With mSetup
                ' The edit, delete and rename buttons registered here use the same keys that
                ' ToolbarPressed dispatches and that the SelectionChanged handler enables or
                ' disables.
                .AddButton(StringResolver.DecodeString(1237675607), "", 1)
                .AddButton(StringResolver.DecodeString(1237675655), ResourceStrings.GetText002(), 16)
                .AddButton(StringResolver.DecodeString(1237675645), ResourceStrings.GetText079(), 16)
                .AddButton(StringResolver.DecodeString(1237675626), ResourceStrings.GetText073(), 16)
                .AddButton(StringResolver.DecodeString(1237676756), ResourceStrings.GetText214(), 16)
            End With

            ' The list loads before the saved column state is restored. Any exception is shown in
            ' a message box, and True is still returned.
            RefreshList()
            RefreshCaption()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Return True
    End Function

    Public Sub StartSearch(ByVal SearchString As String)
        ApplyListFilter(Me.lstPlans, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Saves the current list layout under an empty key, the same key RefreshCaption restores from.
    ''' </summary>
    Private Sub ClearCurrentSort()
        Dim mState As New ListViewState

        mState.SaveObjectListViewState(Me.lstPlans, "")
        mState = Nothing
    End Sub

    Private Sub RefreshCaption()
        Try
            ' Restore failures are ignored, so a missing or unreadable saved state leaves the list
            ' in its default layout.
            ListViewState.RestoreObjectListViewState(Me.lstPlans, "")
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' Reloads all plans and keeps the earlier selection when possible. Example: if plan 7 was
    ''' selected, the reload first selects row 0 and then moves the selection to plan 7. If plan 7
    ''' is gone, row 0 stays selected. An empty result leaves nothing selected. Database errors are
    ''' reported through a formatted message, and EndUpdate runs in Finally so the list repaints
    ''' even after a failure.
    ''' </summary>
    Private Sub RefreshList()
        Cursor.Current = Cursors.WaitCursor  'Set the Cursor to an hourglass

        'remember the current selection to re-select it after reloading
        If mPlansTree.SelectedObject IsNot Nothing Then
            mSelectedPlanID = mPlansTree.SelectedObject.ID
        Else
            mSelectedPlanID = -1
        End If

        Using mCon As New System.Data.SqlClient.SqlConnection(mConnectionString)
            Try
                mCon.Open()
                Dim mObneren As New PlaneAccess(mCon)

                Dim mPlans As List(Of Plane) = mObneren.GetAllPlanes()

                lstPlans.BeginUpdate()

                Me.lstPlans.SetObjects(mPlans)

                If mPlans.Count > 0 Then
                    Me.lstPlans.SelectObject(mPlans(0))
                End If

                If (mSelectedPlanID > 0) Then
                    For Each item In mPlans
                        If (item.ID = mSelectedPlanID) Then
                            Me.lstPlans.SelectObject(item)
                            Me.lstPlans.EnsureModelVisible(item)
                            Exit For
                        End If
                    Next
                End If

            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                lstPlans.EndUpdate()
            End Try
        End Using
    End Sub

    Private Sub NewItem()
        Dim mNewID As Integer

        Using mCon As New System.Data.SqlClient.SqlConnection(mConnectionString)
            Try
                mCon.Open()
                Cursor.Current = Cursors.WaitCursor  'Set the Cursor to an hourglass

                Dim mObneren As New PlaneAccess(mCon)


                ' A new plan is inserted with a default name and read back by its returned ID, so
                ' the list shows the row as it is stored.
                mNewID = mObneren.AddPlane(ResourceStrings.GetText161())

                Dim mTariffPlan As Plane = mObneren.GetPlane(mNewID)

                Me.lstPlans.AddObject(mTariffPlan)
                Me.lstPlans.SelectObject(mTariffPlan)
                Me.lstPlans.EnsureModelVisible(mTariffPlan)

                ' Starts in-place editing of the new row's name. The typed name is saved by the
                ' CellEditFinishing handler, not here.
                Me.RenameItem()

                mObneren = Nothing
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Asks for confirmation with the count of selected plans and deletes them one by one. Only
    ''' plans whose DeletePlane returned True are removed from the list. If a delete throws partway,
    ''' the plans already deleted are still removed before the error is shown. Example: with three
    ''' selected and the second throwing, only the first leaves the list.
    ''' </summary>
    Private Sub DeleteItem()
        Dim mItemsToRemove As New List(Of Plane)

        Try
            If Me.mPlansTree.SelectedObjects.Count > 0 Then

                If System.Windows.Forms.MessageBox.Show( _
                                   String.Format(ResourceStrings.GetText075(), Me.mPlansTree.SelectedObjects.Count), _
                                   Application.ProductName, _
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then

                    Cursor.Current = Cursors.WaitCursor  'Set the Cursor to an hourglass

                    Using mCon As New System.Data.SqlClient.SqlConnection(mConnectionString)
                        Try
                            mCon.Open()
                            Dim mObneren As New PlaneAccess(mCon)

                            For Each item In Me.mPlansTree.SelectedObjects
                                If (mObneren.DeletePlane(item)) Then
                                    mItemsToRemove.Add(item)
                                End If
                            Next

                            mObneren = Nothing
                            Me.lstPlans.RemoveObjects(mItemsToRemove)
                        Catch ex As Exception
                            Me.lstPlans.RemoveObjects(mItemsToRemove)
                            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End Using
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EditItem()
        Try
            If Not mPlansTree.SelectedObject Is Nothing Then

                ' The dialog edits a copy of the selected plan, so cancelling leaves the listed
                ' object unchanged.
                Using mDialog As New frmPlanEdit

                    With mDialog
                        .ConnectionString = mConnectionString
                        Dim mPlan As New Plane

                        mPlansTree.SelectedObject.CopyTo(mPlan)
                        .GetDataItemSource().DataSource = mPlan
                        .ShowServices()

                        If .ShowDialog() = DialogResult.OK Then
                            Using mCon As New System.Data.SqlClient.SqlConnection(mConnectionString)
                                mCon.Open()
                                Dim mObneren As New PlaneAccess(mCon)

                                ' After a save that reports more than zero, the plan is reloaded
                                ' from the database and copied into the existing list object. The
                                ' list keeps the same model instance, and only the selected rows
                                ' are repainted.
                                If mObneren.SavePlane(mPlan) > 0 Then
                                    mPlan = mObneren.GetPlane(mPlan.ID)
                                    mPlan.CopyTo(mPlansTree.SelectedObject)
                                    Me.lstPlans.RefreshSelectedObjects()
                                End If
                                mObneren = Nothing
                            End Using
                        End If
                    End With
                End Using
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RenameItem()

        ' Opens the editor on column 0 of the selected row, which holds the name. With no
        ' selection it does nothing.
        If Not Me.lstPlans.SelectedItem Is Nothing Then
            Me.lstPlans.EditSubItem(Me.lstPlans.SelectedItem, 0)
        End If

    End Sub

#Region "ObjectListView events"

    ''' <summary>
    ''' Commits an in-place rename. An empty new value skips the save and leaves Cancel as it is.
    ''' Otherwise the name is set on a copy and saved. The copy is written back to the row only when
    ''' SavePlane returns more than zero; a zero result or any exception sets Cancel, so the row
    ''' keeps its old name.
    ''' </summary>
    Private Sub lstExpire_CellEditFinishing(ByVal sender As Object, ByVal e As CellEditEventArgs) Handles lstPlans.CellEditFinishing
        If e.Cancel Then Exit Sub
        Dim mOldPlan, mNewPlan As Plane

        Cursor.Current = Cursors.WaitCursor  'Set the Cursor to an hourglass

        Using mCon As New System.Data.SqlClient.SqlConnection(mConnectionString)
            Try
                If e.NewValue.ToString.Length > 0 Then
                    mCon.Open()
                    mNewPlan = New Plane
                    mOldPlan = CType(e.RowObject, Plane)

                    mOldPlan.CopyTo(mNewPlan)
                    mNewPlan.Name = e.NewValue.ToString

                    Dim mObneren As New PlaneAccess(mCon)

                    If mObneren.SavePlane(mNewPlan) > 0 Then
                        mNewPlan.CopyTo(mOldPlan)
                        Me.lstPlans.RefreshObject(mOldPlan)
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
    ''' Menu items and toolbar buttons that need a selection are enabled only while a plan is
    ''' selected.
    ''' </summary>
    Private Sub mPlansTree_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPlans.SelectionChanged
        Dim mEnabled As Boolean

        mEnabled = Not Me.mPlansTree.SelectedObject Is Nothing

        Me.mnuRemove.Enabled = mEnabled
        Me.mnuEdit.Enabled = mEnabled
        Me.mnuRename.Enabled = mEnabled

        mSettings.SetEnabled(StringResolver.DecodeString(1237675645), mEnabled)
        mSettings.SetEnabled(StringResolver.DecodeString(1237675626), mEnabled)
        mSettings.SetEnabled(StringResolver.DecodeString(1237676756), mEnabled)
    End Sub

    Private Sub lstExpire_CellEditStarting(ByVal sender As Object, ByVal e As CellEditEventArgs) Handles lstPlans.CellEditStarting
        ' Every key typed into the cell editor goes through ctrl_KeyPress while the edit is open.
        AddHandler e.Control.KeyPress, AddressOf ctrl_KeyPress
    End Sub

    Private Sub ctrl_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' The key is encoded in the current culture's ANSI code page and the first byte is turned
        ' back into a character with Chr.
        Dim utf As Encoding = Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
        Dim charValue As Char() = New Char(0) {}

        charValue(0) = e.KeyChar
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim newValue As Char = Chr(utf.GetBytes(charValue)(0))
        If e.KeyChar <> newValue Then
            e.KeyChar = newValue
        End If
    End Sub

    ''' <summary>
    ''' Matches using the current culture and ignores case.
    ''' </summary>
    Private Sub ApplyListFilter(ByVal list As ObjectListView, ByVal filterText As String)
        ApplyListFilter(list, filterText, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    Private Sub ApplyListFilter(ByVal list As ObjectListView, ByVal filterText As String, ByVal comparison As StringComparison)
        Dim filter As TextMatchFilter = Nothing
        ' Text filtering requires some preprocessing of the text to make it efficient.
        If Not String.IsNullOrEmpty(filterText) Then
            filter = New TextMatchFilter(list, filterText, comparison)
        End If

        If filter Is Nothing Then
            list.DefaultRenderer = Nothing
        Else
            list.DefaultRenderer = New HighlightTextRenderer(filter)

            ' The default renderer ends up as a highlight renderer that uses the filter and has
            ' GDI text rendering switched off.
            Dim intelligentHighlight = New HighlightTextRenderer() _
                   With {.Filter = filter, _
                        .UseGdiTextRendering = False}

            list.DefaultRenderer = intelligentHighlight
        End If

        ' If column 0 has its own highlight renderer, it gets the same filter, or Nothing, so its
        ' highlighting follows the search.
        Dim highlightRenderer = TryCast(list.GetColumn(0).Renderer, HighlightTextRenderer)
        If highlightRenderer IsNot Nothing Then
            highlightRenderer.Filter = filter
        End If

        ' Finally, perform the filtering
        list.ModelFilter = filter
    End Sub

#End Region

#Region "mnuContext clicks"
    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        NewItem()
    End Sub

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        DeleteItem()
    End Sub

    ''' <summary>
    ''' Wired to the rename menu item and starts in-place editing of the name.
    ''' </summary>
    Private Sub mnuReload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        RenameItem()
    End Sub

    ''' <summary>
    ''' Errors are already caught inside RefreshList; this catch shows only those that escape it.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            Me.RefreshList()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

    Private Sub mPlansTree_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstPlans.KeyDown
        If e.KeyCode = Keys.Delete Then
            DeleteItem()
        End If
    End Sub

    Private Sub mPlansTree_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstPlans.KeyPress
        ' The Enter key (character 13) opens the edit dialog for the selected plan, the same as a
        ' double-click or the edit menu item.
        If e.KeyChar = Chr(13) Then
            EditItem()
        End If
    End Sub

    Private Sub mPlansTree_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles lstPlans.DoubleClick, mnuEdit.Click
        EditItem()
    End Sub
End Class
