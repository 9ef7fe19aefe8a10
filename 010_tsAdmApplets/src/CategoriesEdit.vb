' Hosts an editor for a category tree as a COM-visible Windows Forms user control, and reads its
' UI language from the registry when it is constructed. A host first calls Init with its settings
' object. That object supplies the database connection string and receives a tree entry and
' toolbar buttons. Show then loads the tree and restores the list layout. Categories load from SQL
' Server under one synthetic root with ID 0, which the selection, key and delete code treat as not
' editable. Toolbar keys, context menu items, Enter, Delete and double-click all lead into Edit
' and Delete, which write to the database and then update the in-memory tree rather than reloading
' it.
Imports Microsoft.Win32
Imports QuataRo.Dialogs.Shared
Imports tsAdmApplets.Obneren.DAL
Imports BrightIdeasSoftware
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports tsSettingsModule
<Global.Microsoft.VisualBasic.ComClass("80f09d83-3a64-402a-9f8c-079781d7d2d1", "f722d1df-fb06-4b78-8f50-d44776a3f17a", "1cae623b-1e53-4ead-ad43-e8bc9d754269")> _
Public Class CategoriesEdit

    Public Sub New()

        ' The culture must be switched before InitializeComponent so that designer-loaded
        ' resources use the chosen language. If the subkey is missing, key is Nothing and the
        ' resulting exception is swallowed, leaving the current UI culture unchanged.
        Try
            Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\QuataRo\TSApplets")
                ' Reads the key's unnamed value as a culture name, with "en" as the fallback when
                ' that value is absent.
                Dim lang As String = key.GetValue(String.Empty, "en", RegistryValueOptions.None).ToString
                My.Application.ChangeUICulture(lang)
            End Using

        Catch
        End Try

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        OnCreateControl()

    End Sub

    ' The following constants are the same UUIDs as the ComClassAttribute has above. Note, however,
    ' that their formats are slightly different. Below is the "registry" format. Use this format for
    ' anything related to the system registry. In particular, anything that ties into your other code
    ' you wish to be able to look for in the system registry. For example, if you were invoking this
    ' from VBScript then you should look for guids in this format.
    Public Const ClassId As String = "80f09d83-3a64-402a-9f8c-079781d7d2d1"
    Public Const InterfaceId As String = "f722d1df-fb06-4b78-8f50-d44776a3f17a"
    Public Const EventsId As String = "1cae623b-1e53-4ead-ad43-e8bc9d754269"

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <Global.System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ' Called during COM registration of the assembly; the type-specific registry work is left
        ' to ComRegistration.
        ComRegistration.RegisterControl(t)
    End Sub

    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <Global.System.Runtime.InteropServices.ComUnregisterFunction()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    ' Events.
    Public Shadows Event Click()
    ''' <summary>
    ''' These events are raised from the base Click and DoubleClick handlers so that COM clients
    ''' receive parameterless events.
    ''' </summary>
    Public Event DblClick()

    Private Sub TrapMouseClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click
        ' Raise our own event based on this event.
        RaiseEvent Click()
    End Sub
    Private Sub TrapMouseDblClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DoubleClick
        ' Raise our own event based on this event.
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
    ''' COM callers exchange colours as Integer OLE colour values, which AxFocusHost converts to and
    ''' from System.Drawing.Color.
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
    ''' The getter always returns Nothing, and the setter always clears the base image. A non-null
    ''' assignment also shows a message box.
    ''' </summary>
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            If Not (value) Is Nothing Then
                MsgBox("<BackgroundImage> is not supported in UserControls.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    ''' <summary>
    ''' When the control loses focus, it passes the focus reset to AxFocusHost for this control.
    ''' </summary>
    Private Sub OnLostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Standard Win32 message numbers are used here. &H7 is WM_SETFOCUS, which raises Enter
        ' directly. For WM_PARENTNOTIFY, wParam &H201 and &H204 are left and right button presses
        ' in a child, which raise Enter only if focus is not already inside. &H2 is WM_DESTROY,
        ' which disposes the control once. Every message still reaches MyBase.WndProc afterwards.
        If m.Msg = &H7 Then
            OnEnter(New EventArgs)
        ElseIf m.Msg = &H210 AndAlso (m.WParam.ToInt32 = &H201 OrElse m.WParam.ToInt32 = &H204) Then
            ' WM_PARENTNOTIFY 

            'See if we've already entered
            If Not Me.ContainsFocus Then
                OnEnter(New System.EventArgs)
            End If
        ElseIf m.Msg = &H2 AndAlso Me.IsDisposed = False AndAlso Me.Disposing = False Then
            Dispose()
        End If
        MyBase.WndProc(m)
    End Sub

    Private Sub CtlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles MyBase.ControlAdded
        ' Each child added at runtime or by the designer is hooked so that HandleChildLeave runs
        ' when focus moves between children.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleChildLeave)
    End Sub
    ''' <summary>
    ''' Raises Leave and validation for the whole control only once focus has left all of its
    ''' children. If Validating is cancelled, focus goes back to the active child; otherwise
    ''' Validated is raised. No validation is raised when CausesValidation is False.
    ''' </summary>
    Friend Sub HandleChildLeave(ByVal sender As Object, ByVal e As EventArgs)
        If Me.ContainsFocus Then Return
        OnLeave(e)
        If Me.CausesValidation Then
            Dim x As New System.ComponentModel.CancelEventArgs
            OnValidating(x)
            If x.Cancel AndAlso Not Me.ActiveControl Is Nothing Then
                Me.ActiveControl.Focus()
            Else
                OnValidated(e)
            End If
        End If
    End Sub
    Dim mSettings As SetupSettings
    Dim ConnString As String
    ''' <summary>
    ''' This must run before Show, the tree load, Edit or Delete, because they all depend on
    ''' mSettings and ConnString. pSettings must be a SetupSettings, and its "DbCnn" option supplies
    ''' the connection string.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        mSettings = pSettings
        ConnString = mSettings.GetOption("DbCnn").ToString
        mSettings.AddTreeSubitem(tsSettingsModule.Consts.Categories, ResourceStrings.GetText059(), "Categories")
        ' The typed wrapper views the same list, so SelectedObjects can be read as Category items
        ' without casts in Delete and the key and selection handlers.
        catTreeOlv = New BrightIdeasSoftware.TypedObjectListView(Of Category)(lstCategories)
        ListViewState.ApplyMenuLabels(lstCategories)
    End Sub

    Dim catTreeOlv As BrightIdeasSoftware.TypedObjectListView(Of Category)

    ''' <summary>
    ''' Rebuilds the whole tree from the database on each call, using a new connection each time.
    ''' The fetched top-level categories become children of a fresh root with ID 0 and a localized
    ''' name. That root is the only object given to SetObjects, and it is expanded so that its first
    ''' level is visible.
    ''' </summary>
    Private Sub InitalizeTree()
        ' configure ObjectListView for a tree
        lstCategories.CanExpandGetter = AddressOf HasChildren
        'THIS IS NEEDED TO DETERMINE OF NODE IS A LEAF
        lstCategories.ChildrenGetter = AddressOf GetChildren

        Dim tree() As Category
        Dim root As New Category
        root.Name = ResourceStrings.GetText004()
        root.ID = 0
        Using conn = New SqlConnection(ConnString)
            conn.Open()

            Dim mSetDb As New CategoryAccess(conn)
            For Each cat In mSetDb.GetCategoryTree
                root.Categories.Add(cat)
            Next
        End Using
        tree = New Category() {root}
        lstCategories.SetObjects(tree)

        lstCategories.Expand(root)
    End Sub

    ''' <summary>
    ''' A node counts as a leaf when its Categories collection is Nothing or empty, so
    ''' ObjectListView shows an expander only on nodes that have children.
    ''' </summary>
    Private Shared Function HasChildren(ByVal x As Object) As Boolean
        Dim cat = CType(x, Category)


        If cat.Categories Is Nothing OrElse cat.Categories.Count = 0 Then
            Return False
        End If
        Return True
    End Function
    Private Shared Function GetChildren(ByVal x As Object) As IEnumerable
        Dim cat = CType(x, Category)

        Return cat.Categories

    End Function
    Public Function ItemClick(ByVal Key As String) As Boolean

    End Function

    Public Function PopupMenu(ByVal Key As String) As Boolean

    End Function

    ''' <summary>
    ''' The key is upper-cased before it is compared with the command constants. The function
    ''' returns True for the four handled commands and False for any other key, so the host can tell
    ''' whether the key was consumed. Refresh discards all in-memory edits and reloads from the
    ''' database.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case UCase(Key)
            Case tsSettingsModule.Consts.AddNewMeItem
                Me.Edit(True)
            Case tsSettingsModule.Consts.EditMeItem
                Me.Edit()
            Case tsSettingsModule.Consts.DeleteMeItem
                Me.Delete()
            Case tsSettingsModule.Consts.Refresh
                InitalizeTree()
            Case Else
                Return False
        End Select
        Return True
    End Function

    Public Function CanProcess(ByVal Key As String) As Boolean
        ' Like treats the constant as a pattern. Keys that do not match fall through, and the
        ' function returns False, the default for Boolean.
        If Key Like tsSettingsModule.Consts.Categories Then Return True
    End Function

    Public Function CanHide() As Boolean
        Dim retVal As Boolean = True
        Return retVal
    End Function

    ''' <summary>
    ''' Adds the toolbar buttons through the settings object, loads the tree and then restores the
    ''' list layout. Any exception is shown in a message box, but True is still returned.
    ''' </summary>
    Public Function Show(ByVal Key As String) As Boolean
        Dim mnu As SetupSettings
        Try
            With mSettings
                mnu = mSettings

                mnu.AddButton(Consts.CommandMine, String.Empty, 1)
                mnu.AddButton(tsSettingsModule.Consts.AddNewMeItem, ResourceStrings.GetText002(), 16)
                mnu.AddButton(tsSettingsModule.Consts.EditMeItem, ResourceStrings.GetText079(), 16)
                mnu.AddButton(tsSettingsModule.Consts.DeleteMeItem, ResourceStrings.GetText073(), 16)
            End With
            InitalizeTree()
            RefillValues()


            mnu = Nothing

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        Return True
    End Function

    Public Sub StartSearch(ByVal SearchString As String)
        StartSearch(Me.lstCategories, SearchString)
    End Sub

    Public Function IsSearchSupported() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Saves the list's current column state through ListViewState.
    ''' </summary>
    Private Sub InitPopup()
        Dim liststate As New ListViewState
        liststate.SaveObjectListViewState(Me.lstCategories, String.Empty)
        liststate = Nothing
    End Sub
    Private Sub RefillValues()
        Dim Layout As String = String.Empty
        ListViewState.RestoreObjectListViewState(Me.lstCategories, Layout)
    End Sub

    ''' <summary>
    ''' The public search uses case-insensitive matching under the current culture. For example,
    ''' "ab" matches a category named "Tab".
    ''' </summary>
    Private Sub StartSearch(ByVal lst As BrightIdeasSoftware.ObjectListView, ByVal SearchString As String)
        StartSearch(lst, SearchString, StringComparison.CurrentCultureIgnoreCase)
    End Sub
    ''' <summary>
    ''' A Nothing or empty search string leaves filter as Nothing, which clears both the
    ''' highlighting renderer and the model filter and so shows all rows again. Otherwise the same
    ''' TextMatchFilter drives the default renderer, any highlight renderer already on column 0, and
    ''' ModelFilter, which hides rows that do not match.
    ''' </summary>
    Private Sub StartSearch(ByVal lst As BrightIdeasSoftware.ObjectListView, ByVal SearchString As String, ByVal comp As StringComparison)
        Dim highlighter As BrightIdeasSoftware.HighlightTextRenderer
        Dim filter As BrightIdeasSoftware.TextMatchFilter = Nothing
        If Not String.IsNullOrEmpty(SearchString) Then
            filter = New BrightIdeasSoftware.TextMatchFilter(lst, SearchString, comp)
        End If
        If filter Is Nothing Then
            lst.DefaultRenderer = Nothing
        Else
            lst.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer(filter)
            lst.DefaultRenderer = New BrightIdeasSoftware.HighlightTextRenderer() With {.Filter = filter, .UseGdiTextRendering = False}

        End If
        highlighter = TryCast(lst.GetColumn(0).Renderer, BrightIdeasSoftware.HighlightTextRenderer)
        If Not highlighter Is Nothing Then
            highlighter.Filter = filter
        End If
        lst.ModelFilter = filter
    End Sub
    ''' <summary>
    ''' Edits a copy (tcat) so that cancelling the dialog leaves the listed object untouched. With
    ''' pid = -1, the category comes from the selection; otherwise it is loaded from the database,
    ''' and the function returns 0 if no row is found. The result is the category's ID after the
    ''' dialog, or 0 on any exception.
    ''' </summary>
    Public Function Edit(Optional ByVal Addnew As Boolean = False, Optional ByVal pid As Integer = -1) As Integer

        Dim ann As New frmCategoryEdit
        Dim cat As Category = Nothing
        Try

            Dim pcat As Category = Nothing
            Try
                pcat = CType(lstCategories.SelectedObject, Category)
            Catch
            End Try
            Try
                ' When nothing is selected and no pid is given, the first model object, the
                ' synthetic root, becomes the parent, so an added category goes to the top level
                ' with ParentID 0.
                If pcat Is Nothing = True And pid = -1 Then
                    pcat = CType(lstCategories.GetModelObject(0), Category)
                End If
            Catch
            End Try


            Dim tcat As Category
            ' A new category starts active, with colour 0, under pcat, with a localized default
            ' name and an empty description.
            If Addnew = True Then
                tcat = New Category
                tcat.Active = True
                tcat.Color = 0

                tcat.ParentID = pcat.ID

                tcat.Name = ResourceStrings.GetText158()
                tcat.Description = String.Empty
            Else
                If pid = -1 Then
                    cat = CType(lstCategories.SelectedObject, Category)
                Else

                    Using conn = New SqlConnection(ConnString)
                        conn.Open()
                        Dim mSetDb As New CategoryAccess(conn)
                        Using rd = mSetDb.GetCategoryReader(pid)
                            If rd.Read Then
                                cat = New Category(rd)
                            Else
                                Return 0
                            End If
                        End Using
                    End Using

                End If
                tcat = cat.Copy
            End If

            ann.GetCategoryBindingSource.DataSource = tcat
            Dim res As DialogResult = ann.ShowDialog

            If res = Windows.Forms.DialogResult.OK Then
                Cursor.Current = Cursors.WaitCursor

                Using conn = New SqlConnection(ConnString)
                    conn.Open()
                    Try
                        ' A failed save is reported but does not stop the method. The new-item
                        ' branch below runs only when tcat has a positive ID.
                        tcat.Save(conn)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try
                    ' A successful add is attached to its parent in memory, the parent row is
                    ' refreshed and the new row is selected, without reloading the tree. For an
                    ' edit, only Name and Description are copied back onto the listed object.
                    If Addnew = True And tcat.ID > 0 Then
                        pcat.Categories.Add(tcat)
                        Me.lstCategories.RefreshObject(pcat)
                        Me.lstCategories.SelectObject(tcat)
                    Else
                        cat.Name = tcat.Name
                        cat.Description = tcat.Description
                    End If
                End Using
            End If
            Return tcat.ID
        Catch
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Deletes every selected category after a Yes/No confirmation that shows the count. Items with
    ''' ID 0 or below, which includes the root, are skipped. Each item that the database deletes is
    ''' removed from its parent's Categories, and the distinct parents are refreshed once at the
    ''' end. For example, deleting two siblings refreshes their shared parent only once. Exceptions
    ''' are swallowed.
    ''' </summary>
    Private Sub Delete()
        Try
            Dim selItems As IList(Of Category) = Me.catTreeOlv.SelectedObjects
            If selItems Is Nothing Then Exit Sub
            If MessageBox.Show(String.Format(ResourceStrings.GetText075(), selItems.Count), Application.ProductName, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Exit Sub
            Cursor.Current = Cursors.WaitCursor
            Using conn = New SqlConnection(ConnString)
                conn.Open()
                Dim parents As New List(Of Category)
                For Each cat As Category In selItems
                    If cat.ID > 0 AndAlso cat.Delete(conn) Then
                        Dim pcat As Category = Me.lstCategories.GetParent(cat)
                        pcat.Categories.Remove(cat)

                        If parents.Contains(pcat) = False Then
                            parents.Add(pcat)
                        End If
                    End If
                Next
                Me.lstCategories.RefreshObjects(parents)
            End Using
        Catch
        End Try
    End Sub

    Private Sub ContextAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextAdd.Click
        Me.Edit(Addnew:=True)
    End Sub

    Private Sub ContextEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextEdit.Click
        Me.Edit()
    End Sub
    Private Sub ContextDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextDelete.Click
        Me.Delete()
    End Sub

    Private Sub lst_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles lstCategories.KeyPress

    End Sub

    ''' <summary>
    ''' Only the first selected item is checked, so Enter or Delete does nothing when that item is
    ''' the root with ID 0.
    ''' </summary>
    Private Sub lst_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles lstCategories.KeyDown

        If lstCategories.SelectedObjects.Count > 0 Then
            If Me.catTreeOlv.SelectedObjects(0).ID > 0 Then
                If e.KeyCode = Keys.Enter Then
                    Me.Edit()
                ElseIf e.KeyCode = Keys.Delete Then
                    Me.Delete()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking opens the editor for a selected real category; the root, with ID 0, is
    ''' ignored.
    ''' </summary>
    Private Sub lst_dblClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstCategories.DoubleClick
        If Not Me.lstCategories.SelectedObject Is Nothing Then
            If Me.catTreeOlv.SelectedObject.ID > 0 Then
                Me.Edit()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Edit and Delete are enabled on both the toolbar and the context menu only when the first
    ''' selected item is a real category. When the root is selected, Add stays enabled so that
    ''' top-level categories can be created, and Add is disabled when SelectedObject is Nothing.
    ''' </summary>
    Private Sub lst_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lstCategories.SelectionChanged
        If Me.lstCategories.SelectedObjects.Count = 0 OrElse Me.catTreeOlv.SelectedObjects(0).ID = 0 Then
            mSettings.SetEnabled(tsSettingsModule.Consts.EditMeItem, False)
            mSettings.SetEnabled(tsSettingsModule.Consts.DeleteMeItem, False)


            ContextEdit.Enabled = False
            ContextDelete.Enabled = False

            If Me.lstCategories.SelectedObject Is Nothing Then
                mSettings.SetEnabled(tsSettingsModule.Consts.AddNewMeItem, False)
                ContextAdd.Enabled = False
            Else
                mSettings.SetEnabled(tsSettingsModule.Consts.AddNewMeItem, True)
                ContextAdd.Enabled = True
            End If

        Else

            mSettings.SetEnabled(tsSettingsModule.Consts.EditMeItem, True)
            mSettings.SetEnabled(tsSettingsModule.Consts.DeleteMeItem, True)
            ContextEdit.Enabled = True
            ContextDelete.Enabled = True
            mSettings.SetEnabled(tsSettingsModule.Consts.AddNewMeItem, True)
            ContextAdd.Enabled = True

        End If
    End Sub

End Class
