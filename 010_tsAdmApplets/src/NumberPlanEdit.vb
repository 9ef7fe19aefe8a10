' Hosts an editor for the DN ranges of one number plan as a COM-visible user control. A host calls
' Init with its settings object, then Show with a key whose text after the first dash is the
' number plan ID. Show registers toolbar buttons and loads the ranges. Toolbar keys, context-menu
' items and list events then route into shared load, add, edit, delete and rename helpers, each
' opening its own SqlConnection from the stored connection string and working through
' DnRangeRepository. The typed list selection drives which menu items and toolbar buttons are
' enabled.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports BrightIdeasSoftware
Imports QuataRo.Shared.Components
Imports tsAdmApplets.Obneren.DAL

''' <summary>
''' ComClass exposes the control to COM under the three fixed identifiers below, so hosts that
''' registered against them depend on these values staying the same.
''' </summary>
<ComClass(NumberPlanEdit.ClassId, NumberPlanEdit.InterfaceId, NumberPlanEdit.EventsId)> _
Public Class NumberPlanEdit

    Public Const ClassId As String = "4630f938-6ada-422e-847c-6187f9ace03d"
    Public Const InterfaceId As String = "ae330360-e1ed-4929-8bf9-c87cd55b3cbf"
    Public Const EventsId As String = "7196fda2-a649-4f3f-939e-34b6ab9d6281"

    ''' <summary>
    ''' Shadows replaces the inherited Click with a parameterless event for COM clients; RaiseClick
    ''' and RaiseDblClick are the forwarding handlers that fire these events.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    ''' <summary>
    ''' Runs when the assembly is registered or unregistered for COM, handing the control-specific
    ''' registration work to ComRegistration.
    ''' </summary>
    <ComRegisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction()> _
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    Private Sub RaiseClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent Click()
    End Sub

    Private Sub RaiseDblClick(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent DblClick()
    End Sub

    ''' <summary>
    ''' Declared on this class, Visible and Enabled become part of its COM interface; both only
    ''' forward to the base control.
    ''' </summary>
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
    ''' Colors cross the COM boundary as integers: Get converts the base ForeColor with AxFocusHost
    ''' and Set converts back, and BackgroundColor below does the same for BackColor.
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

    ''' <summary>
    ''' Background images are refused. Get always returns Nothing, and Set always clears the base
    ''' image, showing an information message first when a non-null image was supplied.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox(StringResolver.DecodeString(1237674420), MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' Receiving focus passes it on to a child through AxFocusHost, so keyboard input lands in an
    ''' inner control rather than the container.
    ''' </summary>
    Private Sub Me_OnGotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = 7 Then
            Me.OnEnter(New EventArgs)

        ElseIf m.Msg = 528 Then
            If m.WParam.ToInt32 = 513 OrElse m.WParam.ToInt32 = 516 Then
                If Not Me.ContainsFocus Then
                    Me.OnEnter(New EventArgs)
                End If
            End If

        ElseIf m.Msg = 2 Then
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                Me.Dispose()
            End If
        End If

        MyBase.WndProc(m)
    End Sub

    Private Sub Me_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        ' Each added child is hooked so that focus leaving it runs HandleChildLeave.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleChildLeave)
    End Sub

    ''' <summary>
    ''' Focus moving between children of this control is ignored. Only when focus leaves the control
    ''' entirely does it raise Leave, and then, if CausesValidation is set, Validating. A cancelled
    ''' validation puts focus back on the active child; otherwise Validated is raised.
    ''' </summary>
    Friend Sub HandleChildLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.ContainsFocus Then
            Return
        End If

        Me.OnLeave(e)

        If Me.CausesValidation Then
            Dim args As New CancelEventArgs()
            Me.OnValidating(args)

            If args.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Show sets _CurrentNumberPlan, which is used for both loading and inserting ranges.
    ''' _CurrentDNRange keeps the selected range ID across a reload and is -1 when nothing was
    ''' selected.
    ''' </summary>
    Private _pSetupSettings As tsSettingsModule.SetupSettings
    Private _ConnectionString As String
    Private _DNRangesData As TypedObjectListView(Of DNRange)
    Private _CurrentNumberPlan As Integer
    Private _CurrentDNRange As Integer

    ''' <summary>
    ''' Must run before Show or any list action, because it creates the typed list wrapper and reads
    ''' the connection string that every database helper uses.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        Me._DNRangesData = New TypedObjectListView(Of DNRange)(Me.lstDNRanges)
        Me._pSetupSettings = DirectCast(pSettings, tsSettingsModule.SetupSettings)
        Me._ConnectionString = CStr(Me._pSetupSettings.GetOption("ConnectionString"))
        ListViewState.ApplyMenuLabels(Me.lstDNRanges)
    End Sub

    Public Function ItemClick(ByVal Key As String) As Boolean
        Return ItemClick
    End Function


    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' Only this applet's keys ("NumberPlanEdit-<PBX ID>") open the menu, and the function always
        ' returns False.
        If Key Like "NumberPlanEdit*" Then
            mnuTree.Show(Cursor.Position)
        End If
    End Function


    ''' <summary>
    ''' Keys are matched case-insensitively, so "refresh" and "REFRESH" both reload. The function
    ''' returns True for the five handled keys and False for any other key.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case Key.ToUpper
            Case "REFRESH"
                Me.LoadDNRanges()

            Case "NEW"
                Me.AddNewDNRange()

            Case "EDIT"
                Me.EditDNRange()

            Case "DELETE"
                Me.DeleteDNRange()

            Case "RENAME"
                Me.BeginRename()

            Case Else
                Return False
        End Select

        Return True
    End Function


    ''' <summary>
    ''' Claims any key beginning with "NumberPlanEdit"; for any other key the function ends without
    ''' an assignment and returns False.
    ''' </summary>
    Public Function CanProcess(ByVal Key As String) As Boolean
        If Key Like "NumberPlanEdit*" Then
            Return True
        End If
    End Function

    Public Function CanHide() As Boolean
        Return True
    End Function

    Public Function Show(ByVal Key As String) As Boolean
        Try
            ' The ID is the text after the first dash: "NumberPlanEdit-12" has its dash at index
            ' 14, so Substring(15) gives "12". A key without a dash yields the whole key, CInt
            ' throws, and the error box appears while Show still returns True.
            Me._CurrentNumberPlan = CInt(Key.Substring(Key.IndexOf("-") + 1))
            Dim mypSetupSettings As tsSettingsModule.SetupSettings = Me._pSetupSettings
            ' The buttons are added on every Show call, before the list loads, so SelectionChanged
            ' can enable or disable them by key.
            mypSetupSettings.AddButton("REFRESH", String.Empty, 1)
            mypSetupSettings.AddButton("NEW", ResourceStrings.GetText002(), 16)
            mypSetupSettings.AddButton("EDIT", ResourceStrings.GetText079(), 16)
            mypSetupSettings.AddButton("DELETE", ResourceStrings.GetText073(), 16)
            mypSetupSettings.AddButton("RENAME", ResourceStrings.GetText214(), 16)

            Me.LoadDNRanges()
            Me.LoadColumnSettings()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Return True
    End Function

    Public Sub StartSearch(ByVal SearchString As String)
        SearchActivateColumnFilter(Me.lstDNRanges, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

#Region "Private Helper Functions"
    Private Sub ClearColumnSettings()
        Dim viewState As New ListViewState
        viewState.SaveObjectListViewState(Me.lstDNRanges, String.Empty)
        viewState = Nothing
    End Sub

    ''' <summary>
    ''' Any failure to restore the saved layout is swallowed, leaving the list with its current
    ''' columns.
    ''' </summary>
    Private Sub LoadColumnSettings()
        Try
            ListViewState.RestoreObjectListViewState(Me.lstDNRanges, String.Empty)
        Catch
        End Try
    End Sub
#End Region


#Region "Toolbar Menu Helpers"
    ''' <summary>
    ''' Reloads the ranges for the current number plan and keeps the user's place. The selected ID
    ''' is remembered first, the first row is selected as a fallback, and the remembered row is
    ''' reselected and scrolled into view if it still exists. Menus and buttons are then updated.
    ''' </summary>
    Private Sub LoadDNRanges()
        Dim objDNRanges As Generic.List(Of DNRange)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ' The type column shows text from AspectToStringConverter_DNRangeType instead of the
        ' stored number.
        Me.colType.AspectToStringConverter = AddressOf AspectToStringConverter_DNRangeType

        If Me._DNRangesData.SelectedObject IsNot Nothing Then
            Me._CurrentDNRange = Me._DNRangesData.SelectedObject.ID
        Else
            Me._CurrentDNRange = -1
        End If

        Using sqlConn As New SqlConnection(Me._ConnectionString)
            Try
                sqlConn.Open()

                Dim myDAO As New DnRangeRepository(sqlConn)

                objDNRanges = myDAO.GetDnRangesByPbx(Me._CurrentNumberPlan)

                Me.lstDNRanges.BeginUpdate()

                Me.lstDNRanges.SetObjects(objDNRanges)

                If objDNRanges.Count > 0 Then
                    Me.lstDNRanges.SelectObject(objDNRanges(0))
                End If

                ' Only positive IDs are searched for, so -1, meaning no previous selection, keeps
                ' the first-row fallback.
                If Me._CurrentDNRange > 0 Then
                    For Each objDN As DNRange In objDNRanges
                        If objDN.ID = Me._CurrentDNRange Then
                            Me.lstDNRanges.SelectObject(objDN)
                            Me.lstDNRanges.EnsureModelVisible(objDN)
                            Exit For
                        End If
                    Next
                End If

                'Execute the Selection Changed method
                Me.lstDNRanges_SelectionChanged(Nothing, New EventArgs)
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText088(), ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' EndUpdate runs after the Try, so it is reached even when the load fails after
            ' BeginUpdate.
            Me.lstDNRanges.EndUpdate()
        End Using
    End Sub

    ''' <summary>
    ''' The dialog is shown first, and the connection is opened only after OK. A cancelled dialog
    ''' therefore never touches the database.
    ''' </summary>
    Private Sub AddNewDNRange()
        Using sqlConn As New SqlConnection(Me._ConnectionString)
            Try
                Using myForm As New frmNumberPlan()

                    With myForm.GetDataItemSource()
                        Dim objDNRange As New DNRange()
                        objDNRange.Type = 0
                        .DataSource = objDNRange 'Make sure the default type, don't set name=Numberplan to get a proper warning/error message
                    End With

                    If myForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                        sqlConn.Open()

                        Dim myDAO As New DnRangeRepository(sqlConn)

                        ' The insert uses the dialog's text boxes and the combo index as the type,
                        ' and returns the new row's ID.
                        Dim liDNId As Integer = myDAO.InsertDnRange(Me._CurrentNumberPlan, myForm.GetNameTextBox().Text, myForm.cbType.SelectedIndex, myForm.GetFromIpTextBox().Text, myForm.GetToIpTextBox().Text)

                        ' The inserted row is read back by ID so the list holds the stored values
                        ' rather than the dialog input.
                        Dim liDN As DNRange = myDAO.GetDnRange(liDNId)


                        Me.lstDNRanges.AddObject(liDN)

                        'Highlight the new item
                        Me.lstDNRanges.SelectObject(liDN)

                        Me.lstDNRanges.EnsureModelVisible(liDN)
                        myDAO = Nothing
                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes every selected range after one confirmation that states their count. Ranges whose
    ''' delete returns False stay in the list.
    ''' </summary>
    Private Sub DeleteDNRange()
        Dim objDNRange As DNRange
        Dim lstDNRangesDeleted As New System.Collections.Generic.List(Of DNRange)

        Try
            If Me._DNRangesData.SelectedObjects.Count > 0 Then
                If System.Windows.Forms.MessageBox.Show(String.Format(ResourceStrings.GetText075(), Me._DNRangesData.SelectedObjects.Count), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                    System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                    Using sqlConn As New SqlConnection(Me._ConnectionString)
                        Try
                            sqlConn.Open()

                            Dim myDAO As New DnRangeRepository(sqlConn)

                            ' Rows are collected during the loop and removed from the list
                            ' afterwards, so the selection being iterated is not changed mid-loop.
                            For Each objDNRange In Me._DNRangesData.SelectedObjects
                                If myDAO.DeleteDnRange(objDNRange) Then
                                    lstDNRangesDeleted.Add(objDNRange)
                                End If
                            Next
                            myDAO = Nothing

                            Me.lstDNRanges.RemoveObjects(lstDNRangesDeleted)
                        Catch ex As Exception
                            ' On an exception, rows already deleted in the database are still
                            ' removed from the list before the error is shown, so the list matches
                            ' what was stored.
                            Me.lstDNRanges.RemoveObjects(lstDNRangesDeleted)
                            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End Using
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The dialog edits a copy of the selected range, so cancelling leaves the listed object
    ''' unchanged.
    ''' </summary>
    Private Sub EditDNRange()
        Try
            If Me._DNRangesData.SelectedObject Is Nothing Then
                Return
            End If

            Using myForm As New frmNumberPlan()

                Dim objDNRange As New DNRange()
                QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.CopyTo(Me._DNRangesData.SelectedObject, objDNRange)
                myForm.GetDataItemSource().DataSource = objDNRange

                If myForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    Using sqlConn As New SqlConnection(Me._ConnectionString)
                        sqlConn.Open()
                        Dim myDAO As New DnRangeRepository(sqlConn)

                        If myDAO.SaveDnRange(objDNRange) Then
                            ' After a successful save, the stored row is reread and copied onto
                            ' the listed object, and only the selected rows are redrawn.
                            objDNRange = myDAO.GetDnRange(objDNRange.ID)
                            QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.CopyTo(objDNRange, Me._DNRangesData.SelectedObject)
                            Me.lstDNRanges.RefreshSelectedObjects()
                        End If
                        myDAO = Nothing
                    End Using
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Starts in-place editing of column 0 of the selected row. The result is saved in
    ''' lstDNRanges_CellEditFinishing.
    ''' </summary>
    Private Sub BeginRename()
        If Me.lstDNRanges.SelectedItem IsNot Nothing Then

            Me.lstDNRanges.EditSubItem(Me.lstDNRanges.SelectedItem, 0)
        End If
    End Sub
#End Region

#Region "ListView Events"
    ''' <summary>
    ''' Saves an in-place rename. Only a non-empty new value is written to the database. A failed
    ''' save or an exception sets Cancel, so the row keeps its old name.
    ''' </summary>
    Private Sub lstDNRanges_CellEditFinishing(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstDNRanges.CellEditFinishing
        If e.Cancel Then Exit Sub
        Dim objDNRange As DNRange
        Dim liDNRangeNew As DNRange

        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        Using sqlConn As New SqlConnection(Me._ConnectionString)

            Try
                If e.NewValue.ToString.Length > 0 Then
                    sqlConn.Open()
                    liDNRangeNew = New DNRange()
                    objDNRange = DirectCast(e.RowObject, DNRange)

                    ' The new name is applied to a copy first, and the listed object receives it
                    ' only after SaveDnRange succeeds.
                    QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.CopyTo(objDNRange, liDNRangeNew)

                    liDNRangeNew.Name = e.NewValue.ToString

                    Dim myDAO As New DnRangeRepository(sqlConn)

                    'Try to apply the changes, cancel the edit if failed
                    If myDAO.SaveDnRange(liDNRangeNew) Then
                        QuataRo.Shared.Components.SerializeExtensions.CloneExtensions.CopyTo(liDNRangeNew, objDNRange)
                        Me.lstDNRanges.RefreshObject(objDNRange)
                    Else
                        e.Cancel = True
                    End If
                End If
            Catch ex As Exception
                e.Cancel = True
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Remove follows whether any rows are selected, while Edit and Rename need a single selected
    ''' object. The host toolbar buttons are set to match by key.
    ''' </summary>
    Private Sub lstDNRanges_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDNRanges.SelectionChanged
        Dim isSelected As Boolean = (Me._DNRangesData.SelectedObject IsNot Nothing)

        Me.mnuRemove.Enabled = Me._DNRangesData.SelectedObjects.Count > 0
        Me.mnuEdit.Enabled = isSelected
        Me.mnuRename.Enabled = isSelected

        _pSetupSettings.SetEnabled("EDIT", isSelected)
        _pSetupSettings.SetEnabled("DELETE", Me._DNRangesData.SelectedObjects.Count > 0)
        _pSetupSettings.SetEnabled("RENAME", isSelected)
        _pSetupSettings.SetEnabled("CHECK", isSelected)
    End Sub

    ''' <summary>
    ''' Every editor control opened for in-place editing gets the DateInput_KeyPress filter on its
    ''' typed characters.
    ''' </summary>
    Private Sub lstDNRanges_CellEditStarting(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstDNRanges.CellEditStarting
        AddHandler e.Control.KeyPress, AddressOf DateInput_KeyPress
    End Sub


    ''' <summary>
    ''' The Delete key goes through the same confirmation as the menu and toolbar.
    ''' </summary>
    Private Sub ListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstDNRanges.KeyDown
        If e.KeyCode = Keys.Delete Then
            DeleteDNRange()
        End If
    End Sub

    ''' <summary>
    ''' Enter opens the edit dialog for the selected range.
    ''' </summary>
    Private Sub ListView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstDNRanges.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            EditDNRange()
        End If
    End Sub

    Private Sub DateInput_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim CharKey As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))

        If e.KeyChar <> CharKey Then
            e.KeyChar = CharKey
        End If
    End Sub

    Private Sub SearchActivateColumnFilter(ByVal objListView As BrightIdeasSoftware.ObjectListView, ByVal searchString As String)
        SearchActivateColumnFilter(objListView, searchString, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' Activates or clears the textFilter according to the searchString from the search.
    ''' </summary>
    Private Sub SearchActivateColumnFilter(ByVal objListView As BrightIdeasSoftware.ObjectListView, ByVal searchString As String, ByVal stringComparison As StringComparison)
        ' A null or empty search string leaves textFilter as Nothing. That removes highlighting
        ' and the model filter, so all rows show again.
        Dim textFilter As TextMatchFilter = Nothing

        If Not String.IsNullOrEmpty(searchString) Then
            'filter
            textFilter = New TextMatchFilter(objListView, searchString, stringComparison)
        End If

        If textFilter Is Nothing Then
            'Unfilter
            objListView.DefaultRenderer = Nothing
        Else
            objListView.DefaultRenderer = New HighlightTextRenderer(textFilter)
            objListView.DefaultRenderer = New HighlightTextRenderer() With {.Filter = textFilter, .UseGdiTextRendering = False}
        End If

        'Also recolor the current search results
        Dim objTextRenderer As HighlightTextRenderer = TryCast(objListView.GetColumn(0).Renderer, HighlightTextRenderer)
        ' Column 0's own highlight renderer, when it has one, gets the same filter, so its
        ' highlighting follows the current search.
        If (Not objTextRenderer Is Nothing) Then
            objTextRenderer.Filter = textFilter
        End If

        ' Rows that do not match the filter are hidden from the list.
        objListView.ModelFilter = textFilter
    End Sub
#End Region


#Region "ContextMenu"
    Private Sub mnuRemove_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRemove.Click
        DeleteDNRange()
    End Sub

    Private Sub mnuRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRename.Click
        BeginRename()
    End Sub

    Private Sub mnuEdit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEdit.Click, lstDNRanges.DoubleClick
        EditDNRange()
    End Sub

    Private Sub mnuAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuAdd.Click
        AddNewDNRange()
    End Sub

    ''' <summary>
    ''' Any exception from the reload is shown in full in a message box instead of propagating to
    ''' the menu.
    ''' </summary>
    Private Sub mnuRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuRefresh.Click
        Try
            LoadDNRanges()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#Region "Converters"

    ''' <summary>
    ''' Turns the stored type number into display text: 0, 1 and 2 each have their own resource
    ''' text, and any other value, such as 5, gets a fallback text.
    ''' </summary>
    Private Shared Function AspectToStringConverter_DNRangeType(ByVal value As Object) As String
        Select Case CInt(value)
            Case 0
                Return ResourceStrings.GetText175()
            Case 1
                Return ResourceStrings.GetText173()
            Case 2
                Return ResourceStrings.GetText174()
            Case Else
                Return ResourceStrings.GetText248()
        End Select
    End Function
#End Region

End Class
