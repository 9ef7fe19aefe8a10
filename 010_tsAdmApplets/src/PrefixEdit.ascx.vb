' A COM-visible Windows Forms user control that lists the prefixes of one tariff from a SQL Server
' database and lets the user add, edit, rename, remove, search and refresh them. The host must
' call Init first: it stores the settings object, which supplies the connection string and later
' takes toolbar buttons. Show then reads the tariff number from its key, adds the buttons, loads
' the list and restores the saved column layout. Toolbar keys, menu items, keystrokes and
' double-clicks all lead to the same add, edit, remove and rename methods, and each of those opens
' its own short-lived connection. Edits work on a copy of the row, which is copied back only after
' the database update succeeds.
#Region " Imports "

Imports QuataRo.Shared.Components.SerializeExtensions
Imports System.Data.SqlClient
Imports BrightIdeasSoftware

#End Region

<ComClass(PrefixEdit.ClassId, PrefixEdit.InterfaceId, PrefixEdit.EventsId)> _
Partial Public Class PrefixEdit

    ''' <summary>
    ''' These three GUID strings are the class, interface and event identities that the ComClass
    ''' attribute gives this control when it is exposed to COM.
    ''' </summary>
    Public Const ClassId As String = "0edf31a0-2cf4-4958-a047-aad1b60ddc4d"
    Public Const InterfaceId As String = "6508a4db-e6c2-473c-a046-c47dc7944773"
    Public Const EventsId As String = "ad4751bf-6264-428a-b161-1ede4d5f9732"

#Region " Constructor "

    ''' <summary>
    ''' OnCreateControl is called directly, right after the designer has built the child controls.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        OnCreateControl()

    End Sub

#End Region

#Region " COM Registration "

    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    <Global.System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <Global.System.Runtime.InteropServices.ComUnregisterFunction()> _
    <Global.System.ComponentModel.EditorBrowsable(Global.System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

#End Region

#Region " Events "

    ''' <summary>
    ''' These are parameterless events for COM clients, raised from the base control's Click and
    ''' DoubleClick handlers below.
    ''' </summary>
    Public Event Click()
    Public Event DblClick()

    Private Sub Component_Click(ByVal sender As Object, _
                                ByVal e As System.EventArgs) Handles MyBase.Click

        RaiseEvent Click()

    End Sub

    Private Sub Component_DblClick(ByVal sender As Object, _
                                   ByVal e As System.EventArgs) Handles MyBase.DoubleClick

        RaiseEvent DblClick()

    End Sub

#End Region

#Region " Common control properties "

#Region " Visible "

    ''' <summary>
    ''' Visible is redeclared so it becomes a member of this class itself, and it passes straight
    ''' through to the base control.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property

#End Region

#Region " Enabled "

    Public Shadows Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property

#End Region

#Region " ForegroundColor "

    ''' <summary>
    ''' The colour is exposed as an OLE colour integer. The getter converts the base ForeColor to
    ''' that form and the setter converts it back, so COM hosts can use plain integers.
    ''' </summary>
    Public Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

#End Region

#Region " BackgroundColor "

    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

#End Region

#Region " BackgroundImage "

    ''' <summary>
    ''' A background image is never kept: the getter always returns Nothing, and the setter always
    ''' clears the base image. It also shows a message box when a non-null image is given.
    ''' </summary>
    Public Overrides Property BackgroundImage() As Image
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Image)
            If (Not Value Is Nothing) Then
                MsgBox("BackgroundImage property does not supported", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

#End Region

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#End Region

#Region " LostFocus "

    Private Sub Component_LostFocus(ByVal sender As Object, _
                                    ByVal e As System.EventArgs) Handles Me.LostFocus
        ' When the control loses focus, the focus helper moves focus to its first child control.
        AxFocusHost.FocusFirstControl(Me)
    End Sub

#End Region

#Region " ControlAdded "

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message number 7 always raises Enter. Message 528 raises Enter only when wParam is 513
        ' or 516 and focus is not already inside the control. Message 2 disposes the control once,
        ' unless disposal has already started. Every message still reaches the base handler at the
        ' end.
        If m.Msg = 7 Then
            Me.OnEnter(New EventArgs)
        ElseIf m.Msg = 528 AndAlso (m.WParam.ToInt32 = 513 OrElse m.WParam.ToInt32 = 516) Then
            If Not Me.ContainsFocus Then Me.OnEnter(New EventArgs)
        ElseIf m.Msg = 2 AndAlso Me.IsDisposed = False AndAlso Me.Disposing = False Then
            Me.Dispose()
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub Component_ControlAdded(ByVal sender As Object, _
                                       ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added directly to this control has its focus events hooked, so that leaving
        ' the child runs HandleControlLeave.
        AxFocusHost.HookFocusEvents(e.Control, New EventHandler(AddressOf HandleControlLeave))
    End Sub

    ''' <summary>
    ''' This runs when a child loses focus. If focus has only moved to another child, nothing
    ''' happens. Otherwise it raises Leave and, when CausesValidation is set, runs Validating. A
    ''' cancelled validation puts focus back on the active child; otherwise Validated is raised.
    ''' </summary>
    Friend Sub HandleControlLeave(ByVal sender As Object, _
                                  ByVal e As System.EventArgs)
        If Me.ContainsFocus Then Exit Sub
        Me.OnLeave(e)
        If Me.CausesValidation Then
            Dim ValidationArgs As New System.ComponentModel.CancelEventArgs
            Me.OnValidating(ValidationArgs)
            If ValidationArgs.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                Me.ActiveControl.Focus()
            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region

#Region " Init "

    Private m_Settings As tsSettingsModule.SetupSettings
    Private m_ConnectionString As String
    ''' <summary>
    ''' This is a typed wrapper over lstPrefixes, so that SelectedObject and SelectedObjects come
    ''' back as Prefix objects without casts.
    ''' </summary>
    Private m_TypedPrefixesListView As TypedObjectListView(Of Obneren.DAL.Prefix)

    ''' <summary>
    ''' Init must run before any other member, because every database method reads
    ''' m_ConnectionString and Show and SelectionChanged use m_Settings. The settings object arrives
    ''' untyped and is converted implicitly to SetupSettings.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        m_TypedPrefixesListView = New TypedObjectListView(Of Obneren.DAL.Prefix)(lstPrefixes)
        m_Settings = pSettings
        m_ConnectionString = m_Settings.GetOption(cnMain)
        ListViewState.ApplyMenuLabels(lstPrefixes)
    End Sub

#End Region

#Region " ItemClick "

    Public Function ItemClick(ByVal Key As String) As Boolean
        Return False
    End Function

#End Region

#Region " PopupMenu "

    ''' <summary>
    ''' The Key is matched as a Like pattern against cnMain; on a match the tree menu opens at the
    ''' mouse pointer. Result is never assigned, so the function returns False in every case.
    ''' </summary>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        Dim Result As Boolean
        If Key Like cnMain Then
            mnuTree.Show(Cursor.Position)
        End If
        Return Result
    End Function

#End Region

#Region " ToolbarPressed "

    ''' <summary>
    ''' The key is upper-cased before it is compared with the button constants. It returns True when
    ''' one of the five actions ran and False for any other key.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case Key.ToUpper
            Case ucRefresh
                RefreshList()
            Case ucAdd
                AddItem()
            Case ucEdit
                EditItem()
            Case ucRemove
                RemoveItem()
            Case onRename
                RenameItem()
            Case Else
                Return False
        End Select
        Return True
    End Function

#End Region

#Region " CanProcess "

    ''' <summary>
    ''' This returns True only when Key matches cnMain as a Like pattern.
    ''' </summary>
    Public Function CanProcess(ByVal Key As String) As Boolean
        Dim Result As Boolean
        If Key Like cnMain Then
            Return True
        End If
        Return Result
    End Function

#End Region

#Region " CanHide "

    Public Function CanHide() As Boolean
        Return True
    End Function

#End Region

#Region " Show "

    Public Function Show(ByVal Key As String) As Boolean
        Try
            ' The tariff number is the text after the first cnDelimeter. For example, "x" &
            ' cnDelimeter & "42" gives 42. Without a delimiter, IndexOf returns -1, so the whole
            ' key is parsed. Non-numeric text throws, and the Catch shows the error.
            CurrentTariff = CInt(Key.Substring(Key.IndexOf(cnDelimeter) + 1))
            With m_Settings
                .AddButton(ucSeparator, String.Empty, 1)
                .AddButton(ucAdd, ResourceStrings.GetText002, 16)
                .AddButton(ucEdit, ResourceStrings.GetText079, 16)
                .AddButton(ucRemove, ResourceStrings.GetText073, 16)
                .AddButton(onRename, ResourceStrings.GetText214, 16)
            End With
            ' The list is loaded before the layout is restored, and any failure in these steps is
            ' only shown in a message box. Show still returns True.
            RefreshList()
            InitializeApplet()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function

#End Region

#Region " StartSearch "

    ''' <summary>
    ''' Search text is applied as a row filter on the list, with highlighting; see Filter.
    ''' </summary>
    Public Sub StartSearch(ByVal SearchString As String)
        Filter(lstPrefixes, SearchString)
    End Sub
#End Region

#Region " IsSearchSupported "

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function

#End Region

#Region " Custom Subs&Functions "

#Region " PersistLayout "
    ''' <summary>
    ''' This saves the column layout under an empty key, which is the same key InitializeApplet
    ''' restores from.
    ''' </summary>
    Private Sub PersistLayout()
        Dim objState As New ListViewState
        objState.SaveObjectListViewState(lstPrefixes, String.Empty)
        objState = Nothing
    End Sub
#End Region

#Region " InitializeApplet "

    Private Sub InitializeApplet()
        Try
            ' A missing or unreadable saved layout is ignored, so the list keeps its designer
            ' layout.
            ListViewState.RestoreObjectListViewState(lstPrefixes, String.Empty)
        Catch ex As Exception

        End Try
    End Sub

#End Region

#Region " RefreshList "

    ''' <summary>
    ''' CurrentItem is the ID of the row that was selected before a reload, or -1 when nothing was
    ''' selected.
    ''' </summary>
    Private CurrentItem As Integer
    ''' <summary>
    ''' CurrentTariff is set by Show and used by RefreshList to load rows and by AddItem to store
    ''' new ones.
    ''' </summary>
    Private CurrentTariff As Integer
    ''' <summary>
    ''' CountryCodes maps a provider ID to its name for the provider column, and key 0 holds the
    ''' resource text for no provider.
    ''' </summary>
    Private CountryCodes As New Dictionary(Of Integer, String)

    Private Sub RefreshList()
        Cursor.Current = Cursors.WaitCursor

        ' These converters format the cells: the template flag becomes text, the provider ID
        ' becomes a name, a negative length becomes a resource text, and the sentinel dates become
        ' blank.
        colTemplate.AspectToStringConverter = AddressOf GetStringFromBool
        colProvider.AspectToStringConverter = AddressOf GetProviderName
        colLength.AspectToStringConverter = AddressOf GetReplacedValue
        colFromDate.AspectToStringConverter = AddressOf GetDateTimeValue
        colToDate.AspectToStringConverter = AddressOf GetValueFromBool

        If Not m_TypedPrefixesListView.SelectedObject Is Nothing Then
            CurrentItem = m_TypedPrefixesListView.SelectedObject.ID
        Else
            CurrentItem = -1
        End If

        Using objConnection As New SqlConnection(m_ConnectionString)
            Try

                objConnection.Open()

                Dim objProviders As New ProviderRepository(objConnection)

                ' The dictionary is rebuilt on every refresh. If a provider already has ID 0, or
                ' two share an ID, Add throws and the Catch reports the error before the list is
                ' reloaded.
                CountryCodes.Clear()
                For Each objProvider As Obneren.DAL.Provider In objProviders.GetAllProvidersByProcedure
                    CountryCodes.Add(objProvider.ID, objProvider.Name)
                Next
                CountryCodes.Add(0, ResourceStrings.GetText171)

                objProviders = Nothing

                Dim objManager As New PrefixAccess(objConnection)
                Dim objList As List(Of Obneren.DAL.Prefix) = objManager.GetPrefixes(CurrentTariff)

                lstPrefixes.BeginUpdate()

                lstPrefixes.SetObjects(objList)
                ' The first row is selected by default, and the loop below replaces it with the
                ' remembered row. Since only IDs above 0 are looked up, a remembered ID of 0 falls
                ' back to the first row.
                If objList.Count > 0 Then lstPrefixes.SelectedObject = objList(0)

                If CurrentItem > 0 Then
                    For Each objItem As Obneren.DAL.Prefix In objList
                        If objItem.ID = CurrentItem Then
                            lstPrefixes.SelectedObject = objItem
                            lstPrefixes.EnsureModelVisible(objItem)
                            Exit For
                        End If
                    Next
                End If

                ' This is called directly so the menu and toolbar enablement matches the new
                ' selection even when no SelectionChanged event fires.
                Component_SelectionChanged(Nothing, New EventArgs)

            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText088, ex.Message), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
            ' EndUpdate sits outside the Try, so the list is released after both success and
            ' failure.
            lstPrefixes.EndUpdate()
        End Using

    End Sub

#End Region

#Region " Add "

    Private Sub AddItem()
        Using objConnection As New SqlConnection(m_ConnectionString)
            Try
                Using frmEdit As New frmPrefix
                    frmEdit.ConnectionString = m_ConnectionString

                    ' The new row starts with length -1 and the dates 1900-01-01 and 3000-01-01.
                    ' The column converters treat these values as unset and show them as the
                    ' length resource text and blank dates.
                    Dim objItem As New Obneren.DAL.Prefix
                    objItem.NumberLength = -1
                    With objItem
                        .FromDate = New DateTime(1900, 1, 1)
                        .ToDate = New DateTime(3000, 1, 1)
                    End With
                    frmEdit.GetDataItemSource.DataSource = objItem

                    If frmEdit.ShowDialog = DialogResult.OK Then
                        Cursor.Current = Cursors.WaitCursor
                        ' The connection is opened only after the dialog returns OK, so a
                        ' cancelled dialog never touches the database.
                        objConnection.Open()

                        Dim objManager As New PrefixAccess(objConnection)
                        ' An unchecked length box sends -1. Val reads the leading number, so "12a"
                        ' gives 12 and "" gives 0. If no provider is selected, the DirectCast
                        ' result is Nothing, its .ID throws, and the Catch shows the error.
                        Dim intID As Integer = objManager.AddPrefix(CurrentTariff, _
                                                                    frmEdit.GetNameTextBox.Text, _
                                                                    frmEdit.GetCodeTextBox.Text, _
                                                                    frmEdit.GetReplaceToTextBox.Text, _
                                                                    DirectCast(frmEdit.GetProviderComboBox.SelectedItem, Obneren.DAL.Provider).ID, _
                                                                    frmEdit.GetIsMaskCheckBox.Checked, _
                                                                    If(frmEdit.GetNumberLengthCheckBox.Checked, CInt(Val(frmEdit.GetNumberLengthTextBox.Text)), -1), _
                                                                    objItem.FromDate, _
                                                                    objItem.ToDate)

                        ' The stored row is read back by the ID that AddPrefix returned, so the
                        ' list shows the database values and not the form's raw input.
                        objItem = objManager.GetPrefix(intID)
                        lstPrefixes.AddObject(objItem)
                        lstPrefixes.SelectObject(objItem)
                        lstPrefixes.EnsureModelVisible(objItem)
                        objManager = Nothing

                    End If
                End Using
            Catch ex As Exception
                MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Using

    End Sub

#End Region

#Region " Remove "

    Private Sub RemoveItem()
        Dim lstItemsToDelete As New List(Of Obneren.DAL.Prefix)

        Try
            ' The confirmation text includes the number of selected rows, and nothing is deleted
            ' unless the answer is Yes.
            If m_TypedPrefixesListView.SelectedObjects.Count > 0 AndAlso _
               System.Windows.Forms.MessageBox.Show(String.Format(ResourceStrings.GetText075, m_TypedPrefixesListView.SelectedObjects.Count), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                Cursor.Current = Cursors.WaitCursor

                Dim objConnection As New SqlConnection(m_ConnectionString)
                Try
                    objConnection.Open()

                    Dim objManager As New PrefixAccess(objConnection)

                    For Each objItem As Obneren.DAL.Prefix In m_TypedPrefixesListView.SelectedObjects

                        ' A row leaves the view only when DeletePrefix reports success, so rows
                        ' that failed to delete stay visible.
                        If objManager.DeletePrefix(objItem) Then lstItemsToDelete.Add(objItem)

                    Next

                    objManager = Nothing
                    lstPrefixes.RemoveObjects(lstItemsToDelete)

                Catch ex As Exception
                    ' If one deletion throws, the rows already deleted are still removed from the
                    ' view before the error is shown, so the list stays in step with the database.
                    lstPrefixes.RemoveObjects(lstItemsToDelete)
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Finally
                    objConnection.Dispose()
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region " Edit "

    Private Sub EditItem()
        Try
            If Not m_TypedPrefixesListView.SelectedObject Is Nothing Then

                Using frmEdit As New frmPrefix
                    frmEdit.ConnectionString = m_ConnectionString

                    Dim objNewItem As New Obneren.DAL.Prefix
                    ' The dialog edits a copy of the selected row, so cancelling it or a failed
                    ' update leaves the row in the list unchanged.
                    CloneExtensions.CopyTo(m_TypedPrefixesListView.SelectedObject, objNewItem)
                    frmEdit.GetDataItemSource.DataSource = objNewItem

                    If frmEdit.ShowDialog = DialogResult.OK Then
                        Using objConnection As New SqlConnection(m_ConnectionString)
                            objConnection.Open()

                            Dim objManager As New PrefixAccess(objConnection)
                            If objManager.UpdatePrefix(objNewItem) Then
                                ' After a successful update, the row is reloaded from the database
                                ' and copied into the list's own object. RefreshSelectedObjects
                                ' then redraws it in place without a full reload.
                                objNewItem = objManager.GetPrefix(objNewItem.ID)
                                CloneExtensions.CopyTo(objNewItem, m_TypedPrefixesListView.SelectedObject)
                                lstPrefixes.RefreshSelectedObjects()
                            End If
                            objManager = Nothing
                        End Using
                    End If
                End Using

            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

#Region " Rename "

    Private Sub RenameItem()
        If Not lstPrefixes.SelectedItem Is Nothing Then
            ' This starts an in-place edit of column 0. CellEditFinishing below writes the new
            ' name to the database.
            lstPrefixes.EditSubItem(lstPrefixes.SelectedItem, 0)
        End If
    End Sub

#End Region

#Region " Component_CellEditFinishing "

    Private Sub Component_CellEditFinishing(ByVal sender As Object, _
                                            ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstPrefixes.CellEditFinishing
        If e.Cancel Then Exit Sub

        Cursor.Current = Cursors.WaitCursor
        Using objConnection As New SqlConnection(m_ConnectionString)
            Try
                ' Empty text skips the database update entirely. A NewValue of Nothing makes
                ' ToString throw, and the Catch then cancels the edit.
                If e.NewValue.ToString.Length > 0 Then

                    objConnection.Open()
                    Dim objNewItem As New Obneren.DAL.Prefix
                    Dim objCurItem As Obneren.DAL.Prefix = CType(e.RowObject, Obneren.DAL.Prefix)
                    ' The new name is applied to a copy first; the list's object receives it only
                    ' after UpdatePrefix succeeds. A False result or an exception cancels the edit
                    ' so the old name stays.
                    CloneExtensions.CopyTo(objCurItem, objNewItem)
                    objNewItem.Name = e.NewValue.ToString

                    Dim objManager As New PrefixAccess(objConnection)
                    If objManager.UpdatePrefix(objNewItem) Then
                        CloneExtensions.CopyTo(objNewItem, objCurItem)
                        lstPrefixes.RefreshObject(objCurItem)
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

#Region " Component_SelectionChanged "

    Private Sub Component_SelectionChanged(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) Handles lstPrefixes.SelectionChanged
        ' Edit and rename need a single selected row, while remove is enabled whenever at least
        ' one row is selected. The same rules are applied to the context menu and to the host
        ' toolbar.
        Dim boolEnabled As Boolean = Not m_TypedPrefixesListView.SelectedObject Is Nothing

        mnuRemove.Enabled = m_TypedPrefixesListView.SelectedObjects.Count > 0
        mnuEdit.Enabled = boolEnabled
        mnuRename.Enabled = boolEnabled

        m_Settings.SetEnabled(ucEdit, boolEnabled)
        m_Settings.SetEnabled(ucRemove, m_TypedPrefixesListView.SelectedObjects.Count > 0)
        m_Settings.SetEnabled(onRename, boolEnabled)
    End Sub

#End Region

#Region " Component_CellEditStarting "

    Private Sub Component_CellEditStarting(ByVal sender As Object, ByVal e As BrightIdeasSoftware.CellEditEventArgs) Handles lstPrefixes.CellEditStarting
        ' The edit box's KeyPress is hooked each time editing starts, so typed characters pass
        ' through EditBox_KeyPress.
        AddHandler e.Control.KeyPress, AddressOf EditBox_KeyPress
    End Sub

#End Region

#Region " EditBox_KeyPress "

    Private Sub EditBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim NewChar As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        If e.KeyChar <> NewChar Then
            e.KeyChar = NewChar
        End If
    End Sub

#End Region

#Region " Component_KeyDown "

    Private Sub Component_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstPrefixes.KeyDown
        ' The Delete key leads to the same confirmed removal as the menu and toolbar.
        If e.KeyCode = Keys.Delete Then RemoveItem()
    End Sub

#End Region

#Region " Component_KeyPress "

    Private Sub Component_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstPrefixes.KeyPress
        ' Enter (character 13) opens the edit dialog for the selected row.
        If e.KeyChar = Chr(13) Then
            EditItem()
        End If
    End Sub

#End Region

#Region " Filter "

    Private Sub Filter(ByVal targetList As ObjectListView, ByVal textToMatch As String)

        ' The default comparison is case-insensitive under the current culture.
        Me.Filter(targetList, textToMatch, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    Private Sub Filter(ByVal targetList As ObjectListView, ByVal textToMatch As String, ByVal comparison As StringComparison)

        Dim matchFilter As TextMatchFilter = Nothing
        ' Null or empty search text leaves matchFilter as Nothing, which clears highlighting, and
        ' setting ModelFilter to Nothing at the end shows every row again.
        If Not String.IsNullOrEmpty(textToMatch) Then
            matchFilter = New TextMatchFilter(targetList, textToMatch, comparison)
        End If

        ' Text highlighting requires at least a default renderer
        If matchFilter Is Nothing Then
            targetList.DefaultRenderer = Nothing
        Else
            targetList.DefaultRenderer = New HighlightTextRenderer(matchFilter)

            ' This renderer is the one left in place. It highlights matches of the filter and
            ' draws text without GDI text rendering.
            targetList.DefaultRenderer = New HighlightTextRenderer() With {.Filter = matchFilter, .UseGdiTextRendering = False}

        End If

        ' Also pass the filter to the renderer so that it can change the way it renders based on it.
        Dim highlightingRenderer = TryCast(targetList.GetColumn(0).Renderer, HighlightTextRenderer)
        If highlightingRenderer IsNot Nothing Then
            highlightingRenderer.Filter = matchFilter
        End If

        ' Assigning ModelFilter last applies the filter once the renderers already know it, so
        ' hidden rows and highlights agree.
        targetList.ModelFilter = matchFilter

    End Sub

#End Region

#Region " Menu Handeling "

#Region " mnuRemove_Click "

    Private Sub mnuRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRemove.Click
        RemoveItem()
    End Sub

#End Region

#Region " mnuEdit_Click "

    ''' <summary>
    ''' A double-click on the list is also routed here, so it opens the same edit dialog.
    ''' </summary>
    Private Sub mnuEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuEdit.Click, lstPrefixes.DoubleClick
        EditItem()
    End Sub

#End Region

#Region " mnuRename_Click "

    Private Sub mnuRename_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRename.Click
        RenameItem()
    End Sub

#End Region

#Region " mnuAdd_Click "

    Private Sub mnuAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAdd.Click
        AddItem()
    End Sub

#End Region

#Region " mnuRefresh_Click "

    Private Sub mnuRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuRefresh.Click
        Try
            ' Any error that escapes RefreshList is shown in full in a message box.
            RefreshList()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

#End Region

#End Region

#Region " GetStringFromBool "

    Private Shared Function GetStringFromBool(ByVal Value As Object) As String
        ' CBool treats Nothing and False alike and returns GetText162 for them; True gives
        ' GetText252.
        If Not CBool(Value) Then
            Return ResourceStrings.GetText162
        Else
            Return ResourceStrings.GetText252
        End If
    End Function

    Private Function GetProviderName(ByVal Value As Object) As String
        Try
            ' The provider ID is looked up in CountryCodes. An unknown ID or a failed conversion
            ' falls back to the raw value as text, or to an empty string when it is Nothing.
            Return CountryCodes(CType(Value, Integer))
        Catch ex As Exception
            Return If(Not Value Is Nothing, Value, String.Empty).ToString
        End Try
    End Function

    Private Shared Function GetReplacedValue(ByVal Value As Object) As String
        ' Any negative length, such as the -1 a new row starts with, shows the resource text.
        ' Other values are returned as their number, for example 11 gives "11".
        If CType(Value, Integer) < 0 Then
            Return ResourceStrings.GetText009
        Else
            Return Value
        End If
    End Function

    Private Shared Function GetDateTimeValue(ByVal Value As Object) As String
        ' Only exactly 1900-01-01, the start date AddItem sets, is shown blank; any other date is
        ' returned as its default text.
        Const c_Min2000 As Date = #1/1/1900#
        Select Case CType(Value, Date)
            Case c_Min2000
                Return ""
            Case Else
                Return Value
        End Select
    End Function

    Private Shared Function GetValueFromBool(ByVal Value As Object) As String
        ' Only exactly 3000-01-01, the end date AddItem sets, is shown blank; any other date is
        ' returned as its default text.
        Const c_Min2000 As Date = #1/1/3000#
        Select Case CType(Value, Date)
            Case c_Min2000
                Return ""
            Case Else
                Return Value
        End Select
    End Function

#End Region

#End Region

End Class
