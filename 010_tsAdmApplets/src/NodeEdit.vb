' A COM-visible Windows Forms user control that edits one tree node. It shows the node's name in a
' text box and lists the PBX records under that node in an ObjectListView. The host must call Init
' with its settings object first, which sets the connection string and the typed list wrapper.
' Show then parses the node ID, adds toolbar buttons and calls Populate. Toolbar keys, popup
' menus, context-menu items and list events lead to the add, delete, open, rename and save
' routines. Each routine opens its own SqlConnection and repository, then updates the host tree
' through the settings object or the late-bound helpers.
Imports tsAdmApplets.Obneren.DAL
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports tsSettingsModule

<ComClass("9147395b-e34b-4b5c-ab41-5717f9b4eabc", _
          "4c345f8a-2347-4829-bf5c-a3f91eba1be5", _
          "cfbc2dfd-7953-4436-80f4-8840593319af")> _
Partial Public Class NodeEdit
    Inherits UserControl

#Region "Form specifics"

    ''' <summary>
    ''' These three IDs must stay equal to the GUIDs in the ComClass attribute, which gives the COM
    ''' class, interface and event identities.
    ''' </summary>
    Public Const ClassId As String = "9147395b-e34b-4b5c-ab41-5717f9b4eabc"
    Public Const InterfaceId As String = "4c345f8a-2347-4829-bf5c-a3f91eba1be5"
    Public Const EventsId As String = "cfbc2dfd-7953-4436-80f4-8840593319af"

    Public Sub New()
        InitializeComponent()
        ' Calling OnCreateControl here runs the control's creation logic before a COM host sites
        ' the control.
        OnCreateControl()
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComRegisterFunctionAttribute()> _
    Private Shared Sub Register(ByVal t As Type)
        ' Runs when the assembly is registered for COM, so the control is written into the
        ' registry as an ActiveX control; Unregister reverses it.
        ComRegistration.RegisterControl(t)
    End Sub

    <EditorBrowsable(EditorBrowsableState.Never)> _
    <ComUnregisterFunctionAttribute()> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    ''' <summary>
    ''' Click is redeclared without parameters and shadows the base event, so COM clients receive a
    ''' plain event; OnClick forwards the base Click into it.
    ''' </summary>
    Public Shadows Event Click()

    Public Event DblClick()

    Private Sub OnClick(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub OnDblClick(ByVal sender As Object, ByVal e As EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

#End Region

#Region "Com visible properties/methods"

    ''' <summary>
    ''' Visible and Enabled are redeclared only to pass straight through to the base control, so
    ''' they appear on the COM interface.
    ''' </summary>
    Public Overloads Property Visible As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(value As Boolean)
            MyBase.Visible = value
        End Set
    End Property

    Public Overloads Property Enabled As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' COM clients exchange colours as OLE colour integers; AxFocusHost converts them to and from
    ''' System.Drawing.Color in both directions.
    ''' </summary>
    Public Property ForegroundColor As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    Public Property BackgroundColor As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    ''' <summary>
    ''' The getter always returns Nothing and the setter always stores Nothing, so no background
    ''' image is ever kept; a non-null value only shows the notice.
    ''' </summary>
    Public Overrides Property BackgroundImage As System.Drawing.Image
        Get
            Return Nothing
        End Get
        Set(value As System.Drawing.Image)
            If Not value Is Nothing Then
                MsgBox("Setting a backgound image for the pane will result in many redrawing glich and is not recommended", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

#End Region

#Region "Focus fixes (fix for the -now- hidden grid showing black )" '//////////////////////////////////////////////////////////
    Private Sub OnLostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        ' On focus loss, focus moves to the first child control so the area behind the hidden grid
        ' is not drawn black.
        AxFocusHost.FocusFirstControl(Me) 'Fix for black area comming up.
    End Sub

    ''' <summary>
    ''' Enter is raised from window messages here, because the control must also react to focus that
    ''' arrives directly or through a click on a child.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        'Filter windows messages and handle any that signify the 
        ' control receiving the focus
        If m.Msg = &H7 Then 'WM_SETFOCUS 
            'Force Got Focus event
            Me.OnEnter(New System.EventArgs)
        ElseIf m.Msg = &H210 Then 'WM_PARENTNOTIFY
            'Got a child focus - if I don't already contain the
            ' focus, fire Enter event
            Select Case m.WParam.ToInt32
                ' The low word of WParam carries the child's mouse message; Enter fires only when
                ' focus is not already inside, so it is not raised twice.
                Case &H201, &H204 'MouseDown or RButtonDown
                    If Not Me.ContainsFocus Then
                        Me.OnEnter(New System.EventArgs)
                    End If
            End Select
        ElseIf m.Msg = 2 Then ' WM_Destroy
            ' When the window is destroyed the control disposes itself; the guard stops a second
            ' disposal while disposal is already under way.
            If Not Me.IsDisposed AndAlso Not Me.Disposing Then
                Me.Dispose()
            End If
        End If

        'Do the normal handling if any
        MyBase.WndProc(m)
    End Sub

    Private Sub NodeEdit_ControlAdded(sender As Object, e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added gets its focus events hooked to HandleFocusLeave, so a Leave from any
        ' child reaches this control.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleFocusLeave)
    End Sub

    ''' <summary>
    ''' Raises Leave, Validating and Validated for the whole control, only once focus has left every
    ''' child. If validation is cancelled, focus goes back to the active child and Validated is not
    ''' raised.
    ''' </summary>
    Friend Sub HandleFocusLeave(sender As Object, e As EventArgs)
        If Me.ContainsFocus = False Then
            Me.OnLeave(e)
            If Me.CausesValidation Then
                Dim oEventArgs As CancelEventArgs = New CancelEventArgs()
                Me.OnValidating(oEventArgs)
                If oEventArgs.Cancel AndAlso Not ActiveControl Is Nothing Then
                    ActiveControl.Focus()
                Else
                    Me.OnValidated(e)
                End If
            End If
        End If
    End Sub 'HandleFocusLeave


#End Region 'Focus fixes///////////////////////////////////////////////////////////////////////////////////////////////////////

#Region "Form Handling"

    ''' <summary>
    ''' Shared state that Init fills: host settings, SQL connection string, typed wrapper over
    ''' PbxListView, the node being edited, and a flag that marks the name as edited.
    ''' </summary>
    Dim msSettings As SetupSettings
    Dim msConnection As String
    Dim moLVNodes As TypedObjectListView(Of PBX)
    Dim miNodeID As Integer
    Dim mbChanged As Boolean = False


    ''' <summary>
    ''' Init must run before Show or any database call, because every routine uses msConnection,
    ''' msSettings and moLVNodes.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        moLVNodes = New TypedObjectListView(Of PBX)(Me.PbxListView)
        msSettings = CType(pSettings, SetupSettings)

        ' The connection string comes from the settings object's ConstructSQLConnection member,
        ' read late-bound.
        msConnection = LateBoundHelpers.GetMemberText(msSettings, "ConstructSQLConnection")
        ListViewState.ApplyMenuLabels(Me.PbxListView)
    End Sub

    'Return true if the PopupMenu was handled
    Public Function ItemClick(ByVal Key As String) As Boolean

    End Function

    'Return true if the PopupMenu was handled
    Public Function PopupMenu(ByVal Key As String) As Boolean
        ' Like with "pbx:*" matches any key that starts with "pbx:"; "pbxedt:populate" has no
        ' wildcard, so it matches only that exact key. A match opens the tree context menu at the
        ' mouse pointer.
        If Key Like "pbx:*" Or Key Like "pbxedt:populate" Then
            TreeContextMenu.Show(Cursor.Position)
        End If
    End Function

    'Return true if the Toolbar item was handled
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        ' UCase makes the key match case-insensitive. The CANCEL key opens the selected PBX
        ' instead of discarding edits.
        Select Case UCase(Key)
            Case "REFESH"
                Populate() : Return True
            Case "ADD"
                AddPbx() : Return True
            Case "CANCEL"
                OpenSelectedPbx() : Return True
            Case "DELETE"
                DeleteItem() : Return True
            Case "SAVE"
                Save() : Return True
        End Select
        ' Unknown keys return False so the host can pass them to another handler.
        Return False
    End Function

    'Determines if the node belongs to this class
    Public Function CanProcess(ByVal Key As String) As Boolean
        ' A key that matches neither pattern reaches End Function and returns the default False.
        If Key Like "pbx:*" Then Return True
        If Key Like "pbxedt:populate" Then Return True
    End Function

    'Deals with node editing. Use SetupSettings.SelectNode only
    Public Function TreeAfterLabelEdit(ByVal Key As String, ByRef Cancel As Boolean, ByVal NewString As String) As Boolean
        If Key Like "pbx:*" Then
            ' RenamePBX returns True on success, so Cancel is set only when the rename failed, and
            ' the tree then keeps the old label.
            Cancel = Not RenamePBX(Key, NewString)
        End If
    End Function

    'Determines if the control can be hidden, when the other one enters the scene. 
    'When it returns false, the new form will be sent to background
    Public Function CanHide() As Boolean
        ' Returning True lets the host hide this control when another editor is shown.
        Return True 'Usually just return true. Only return false if you want THIS form to be silently inserted and popped as often as you want.
    End Function

    'Performs the docking 
    'Expects a Key like pbxedt:?
    Public Function Show(ByVal Key As String) As Boolean
        Try
            ' The node ID is read from index 5 of the key onward; a remainder that is not numeric
            ' makes CInt throw, and the Catch then shows the error and returns False.
            miNodeID = CInt(Key.Substring(5))

            Dim LocalMenu As SetupSettings = msSettings

            Dim iID As Integer = 0
            ' SAVECMD is added with an empty caption and value 0. The buttons after it take
            ' captions from ResourceStrings, with iID set to 16 again just before each call.
            LocalMenu.AddButton("SAVECMD", String.Empty, iID)

            iID = 16
            LocalMenu.AddButton("SAVE", ResourceStrings.GetText223(), iID)
            iID = 16
            LocalMenu.AddButton("ADD", ResourceStrings.GetText002(), iID)
            iID = 16
            LocalMenu.AddButton("CANCEL", ResourceStrings.GetText079(), iID)
            iID = 16
            LocalMenu.AddButton("ADDPBX", ResourceStrings.GetText214(), iID)
            iID = 16
            LocalMenu.AddButton("DELETE", ResourceStrings.GetText073(), iID)

            ' If the load fails, Populate has already shown the error, so Show only reports False
            ' to the host.
            If Not Populate() Then Return False ' Fails to load. 

            ' The saved column layout is restored after the rows are loaded, so it applies to the
            ' filled list.
            LoadListViewState()
            Return True

        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        End Try
    End Function

#Region "Search"

    Sub StartSearch(SearchString As String)
        ' Searching filters PbxListView with a culture-aware, case-insensitive match, so "ab"
        ' matches "AB".
        SearchNodeList(Me.PbxListView, SearchString)
    End Sub

    Function IsSearchSupported() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The layout is saved under the empty key, which is the same key that LoadListViewState
    ''' restores.
    ''' </summary>
    Private Sub SaveListViewState()
        Dim eNewListViewState As New ListViewState
        eNewListViewState.SaveObjectListViewState(PbxListView, String.Empty)
        eNewListViewState = Nothing
    End Sub

    Private Sub LoadListViewState()
        Try
            ' Restore errors are ignored, so a missing or unreadable saved state leaves the
            ' default layout.
            ListViewState.RestoreObjectListViewState(PbxListView, String.Empty)
        Catch
        End Try
    End Sub

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''   Sets/Resets the filtering depending on the text argument.
    ''' </summary>
    ''' <param name="listView">The ListView to be filtered</param>
    ''' <param name="txt">The text contains the filtering text</param>
    '''-----------------------------------------------------------------------------
    Private Sub SearchNodeList(listView As ObjectListView, txt As String)
        SearchNodeList(listView, txt, StringComparison.CurrentCultureIgnoreCase)
    End Sub

    ''' <summary>
    ''' A null or empty txt leaves the filter as Nothing. That removes the highlight renderer and
    ''' the ModelFilter, so every row shows again.
    ''' </summary>
    Private Sub SearchNodeList(listView As ObjectListView, txt As String, matchKind As StringComparison)
        Dim filter As TextMatchFilter = Nothing
        If Not String.IsNullOrEmpty(txt) Then

            filter = New TextMatchFilter(listView, txt, matchKind)
        End If

        ' Setup a default renderer to draw the filter matches
        If filter IsNot Nothing Then
            listView.DefaultRenderer = New HighlightTextRenderer(filter)

            ' The renderer that stays installed has the filter and draws text with GDI+ rather
            ' than GDI.
            listView.DefaultRenderer = New HighlightTextRenderer With {.Filter = filter, .UseGdiTextRendering = False}
        Else
            listView.DefaultRenderer = Nothing
        End If

        ' Some lists have multiple renderers, so setup these renderers too.
        Dim r As HighlightTextRenderer = TryCast(listView.GetColumn(0).Renderer, HighlightTextRenderer)
        ' If column 0 has its own highlight renderer, it gets the same filter, so its matches are
        ' highlighted like the other columns.
        If r IsNot Nothing Then
            r.Filter = filter
        End If

        ' Finally, install the filter so that only matching rows are displayed
        listView.ModelFilter = filter
    End Sub

#End Region

#Region "Support functions"
    Private Function RenamePBX(ByVal Key As String, NewString As String) As Boolean
        Cursor.Current = Cursors.WaitCursor
        Using oConn As New SqlConnection(msConnection)
            Try
                ' The node ID is the text after the first "|". For "pbx:3|42" this gives 42. With
                ' no "|", IndexOf returns -1, so the whole key is parsed, and CInt throws, which
                ' leads to False.
                Dim iNodeID As Integer = CInt(Key.Substring(Key.IndexOf("|") + 1))
                ' An empty name returns False at once, and the caller treats that as a cancelled
                ' label edit.
                If Not NewString.ToString.Length > 0 Then Return False

                oConn.Open()
                Dim otsNodes As New NodeRepository(oConn)
                ' The repository returns the number of rows it updated; only a positive count
                ' counts as success and reselects the node in the tree.
                If otsNodes.UpdateNodeFields(iNodeID, NewString, Nothing) > 0 Then
                    msSettings.SelectNode(Key)
                    Return True
                Else
                    Return False
                End If
            Catch
                Return False
            End Try
        End Using
    End Function

    'Opens the content of a tree node 
    Private Function Populate() As Boolean
        ' Loads the node's name and its PBX list over one connection. On any failure it shows the
        ' formatted error and returns False.
        Using oConn As New SqlConnection(msConnection)
            Try
                oConn.Open()
                Dim otsNodes As New NodeRepository(oConn)
                Dim tsPBX As Node = otsNodes.GetNodeById(miNodeID)
                Me.NameTextBox.Text = tsPBX.Name ' Set the tsPBX name.

                Dim otsPBX As New PbxRepository(oConn) 'Populate the list
                Dim lPBXs As List(Of PBX) = otsPBX.GetPbxsByNode(tsPBX)
                Me.PbxListView.SetObjects(lPBXs)
                ' mbChanged is cleared after NameTextBox.Text is set, because setting the text
                ' fires TextChanged, which marks the name as changed.
                mbChanged = False
                ' Selecting the first PBX raises SelectionChanged, which enables the open, delete
                ' and rename commands.
                If lPBXs.Count > 0 Then Me.PbxListView.SelectObject(lPBXs(0))
                Return True
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText200(), ex))
                Return False
            End Try
        End Using
    End Function

    'Adds a PBX to the current node.
    Private Sub AddPBX()
        Using oConn As New SqlConnection(msConnection)
            Try
                oConn.Open()
                Dim oPBXs As New PbxRepository(oConn)
                Dim oPBX As New PBX
                oPBX.NodeID = miNodeID
                ' A new PBX starts with a default name from ResourceStrings and belongs to the
                ' current node.
                oPBX.Name = ResourceStrings.GetText167()
                oPBXs.SavePbx(oPBX)

                ' An ID above 0 after SavePbx means the record was stored. Otherwise the exception
                ' below is caught in this method and shown as a message.
                If oPBX.GetId() > 0 Then
                    ' The module object registered under NodesEdit's type name is called
                    ' late-bound with the parent node ID, the new PBX ID and its name. The new
                    ' "pbxedt:" node is then selected.
                    LateBoundHelpers.InvokeWithMixedArgs(msSettings.GetModuleObj(GetType(NodesEdit).Name), miNodeID, oPBX.GetId(), oPBX.Name)
                    msSettings.SelectNode("pbxedt:" & oPBX.GetId())
                Else
                    Throw New Exception("Unable to add the PBX.")
                End If
                oPBXs = Nothing

            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText163(), ex.Message))
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Shared so other editors can delete a PBX by ID. Nothing happens unless the user answers Yes.
    ''' After a successful delete, the tree item is removed and the tree root is selected.
    ''' </summary>
    Friend Shared Sub DeleteNodeFromTree(ByVal mSettings As SetupSettings, ByVal msConnection As String, ByVal iID As Integer)
        If MessageBox.Show(ResourceStrings.GetText022(), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Using oConn As New SqlConnection(msConnection)
                Try
                    oConn.Open()
                    Dim oPBXs As New PbxRepository(oConn)
                    ' The tree entry is removed only when the PBX was deleted; database errors
                    ' are shown in a message box.
                    If oPBXs.DeletePbx(iID) Then
                        mSettings.RemoveTreeSubitem("pbxedt:" & iID)
                        mSettings.SelectNode(("vdir:root"))
                    Else
                        MessageBox.Show(ResourceStrings.GetText082())
                    End If
                    oPBXs = Nothing
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End Using
        End If
    End Sub

    'Deletes a PBX from the current node.
    Private Sub DeleteItem()
        ' Needs a selected row; the confirmation shows the selected PBX's name through the typed
        ' wrapper.
        If Me.PbxListView.SelectedObject Is Nothing Then Exit Sub
        If MessageBox.Show(String.Format(ResourceStrings.GetText022(), moLVNodes.SelectedObject.Name), Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub


        Using oConn As New SqlConnection(msConnection)
            Try
                oConn.Open()
                Dim oPBXs As New PbxRepository(oConn)
                ' The row and its tree item are removed only after the database delete succeeds,
                ' so the list never drops a record that still exists.
                If oPBXs.DeletePbx(moLVNodes.SelectedObject.GetId()) Then
                    msSettings.RemoveTreeSubitem("pbxedt:" & moLVNodes.SelectedObject.GetId())


                    Me.PbxListView.RemoveObject(Me.PbxListView.SelectedObject)
                Else
                    MessageBox.Show(ResourceStrings.GetText082())
                End If
                oPBXs = Nothing


            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Selecting the "pbxedt:" node for the selected PBX makes the host open its editor. Any
    ''' exception is swallowed, so a failed open does nothing visible.
    ''' </summary>
    Private Sub OpenSelectedPbx()
        Try
            If Not moLVNodes.SelectedObject Is Nothing Then
                msSettings.SelectNode("pbxedt:" & moLVNodes.SelectedObject.GetId().ToString)
            End If
        Catch

        End Try
    End Sub

    Public Sub Save()
        Cursor.Current = Cursors.WaitCursor
        Using oConn As New SqlConnection(msConnection)
            Try
                oConn.Open()
                ' An empty name skips the update without any message, and mbChanged keeps its
                ' value.
                If Me.NameTextBox.TextLength > 0 Then

                    Dim oTSNodes As New NodeRepository(oConn)
                    If oTSNodes.UpdateNodeFields(miNodeID, NameTextBox.Text, Nothing) > 0 Then
                        mbChanged = False
                        Dim tsLPBX As Node
                        ' The node is read back after the update, so the tree label shows the
                        ' stored name; the label is written late-bound at key "vdir:" plus the
                        ' node ID.
                        tsLPBX = oTSNodes.GetNodeById(miNodeID)
                        LateBoundHelpers.SetNestedProperty(msSettings.TreeObject, "vdir:" & miNodeID.ToString, tsLPBX.Name)
                        tsLPBX = Nothing
                    Else
                        Throw New Exception("Unable to save the PBX changes.")
                    End If
                    oTSNodes = Nothing
                End If
            Catch ex As Exception
                MessageBox.Show("Unable to rename the PBX." & ex.Message)
                ' Exit Sub inside the Catch still leaves the Using block, so the connection is
                ' disposed.
                Exit Sub
            End Try
        End Using

    End Sub

    'Pastes the new label.
    Private Sub olvPBXs_CellEditFinishing(sender As Object, e As CellEditEventArgs) Handles PbxListView.CellEditFinishing
        ' Edits that were already cancelled are not saved. An empty new value skips the update and
        ' leaves e.Cancel as it is.
        If e.Cancel Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        Using oConn As New SqlConnection(msConnection)
            Try
                If e.NewValue.ToString.Length > 0 Then
                    oConn.Open()
                    Dim oPBXs As New PbxRepository(oConn)
                    ' The ID comes from the selected row, so the edited cell is taken to belong to
                    ' the selected PBX; on success the tree label at "pbxedt:" plus the ID gets
                    ' the new name.
                    If oPBXs.UpdatePbxName(moLVNodes.SelectedObject.GetId(), e.NewValue.ToString) > 0 Then
                        LateBoundHelpers.AssignNamedProperty(msSettings.TreeObject, "pbxedt:" & moLVNodes.SelectedObject.GetId(), e.NewValue.ToString)
                    Else
                        ' Setting Cancel rejects the edit, so the cell keeps its old value when
                        ' the update changed no row or threw.
                        e.Cancel = True
                    End If
                End If
            Catch
                e.Cancel = True
            End Try
        End Using
    End Sub

#End Region

    Private Sub olvPBXs_CellEditStarting(sender As Object, e As CellEditEventArgs) Handles PbxListView.CellEditStarting
        ' The key filter is attached to each in-place editor as it opens, so typed characters go
        ' through the same code-page mapping as the name box.
        AddHandler e.Control.KeyPress, AddressOf ControlKeyPress
    End Sub

    Private Sub ControlKeyPress(sender As Object, e As KeyPressEventArgs)
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim ch As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        If e.KeyChar <> ch Then
            e.KeyChar = ch
        End If
    End Sub

    Private Sub PbxListView_DoubleClick(sender As Object, e As EventArgs) Handles PbxListView.DoubleClick
        Me.OpenSelectedPbx()
    End Sub

    Private Sub AddMenuItem_Click(sender As Object, e As EventArgs) Handles AddMenuItem.Click
        Me.AddPBX()
    End Sub

    Private Sub RenameMenuItem_Click(sender As Object, e As EventArgs) Handles RenameMenuItem.Click
        If Not Me.PbxListView.SelectedItem Is Nothing Then
            Me.PbxListView.EditSubItem(PbxListView.SelectedItem, 0)
        End If
    End Sub

    Private Sub DeleteMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteMenuItem.Click
        Me.DeleteItem()
    End Sub

    Private Sub OpenMenuItem_Click(sender As Object, e As EventArgs) Handles OpenMenuItem.Click
        Me.OpenSelectedPbx()
    End Sub

    Private Sub NodeEdits_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PbxListView.SelectionChanged
        ' The open, delete and rename menu items and the CANCEL and DELETE toolbar buttons need a
        ' selected PBX, so they follow whether one is selected.
        Dim bEnabled As Boolean = Not Me.PbxListView.SelectedObject Is Nothing
        Me.OpenMenuItem.Enabled = bEnabled
        Me.DeleteMenuItem.Enabled = bEnabled
        Me.RenameMenuItem.Enabled = bEnabled
        msSettings.SetEnabled("CANCEL", bEnabled)
        msSettings.SetEnabled("DELETE", bEnabled) 'Enable delete PBX button
    End Sub

    Private Sub OlvPBXNAmes_TextChanged(sender As Object, e As EventArgs) Handles NameTextBox.TextChanged
        ' Any change to the name text, including the one Populate makes, marks the node name as
        ' changed.
        Me.mbChanged = True
    End Sub

    Private Sub TextNameBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles NameTextBox.KeyPress
        ' The same code-page round trip as ControlKeyPress, so the node name and PBX names accept
        ' the same characters.
        Dim ch As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(New Char() {e.KeyChar})(0))
        If e.KeyChar <> ch Then
            e.KeyChar = ch
        End If
    End Sub

    Private Sub PbxListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PbxListView.SelectedIndexChanged
    End Sub

    Private Sub TreeRenameMenuItem_Click(sender As Object, e As EventArgs) Handles TreeRenameMenuItem.Click
        Try
            ' The tree object is called late-bound with no arguments, and any failure is ignored.
            LateBoundHelpers.InvokeNoArgs(msSettings.TreeObject)
        Catch

        End Try
    End Sub

    Private Sub TreeRefreshMenuItem_Click(sender As Object, e As EventArgs) Handles TreeRefreshMenuItem.Click
        Me.Populate()
    End Sub

    Private Sub TreeAddPbxMenuItem_Click(sender As Object, e As EventArgs) Handles TreeAddPbxMenuItem.Click
        Me.AddPBX()
    End Sub

    Private Sub lstPBXs_KeyDown(sender As Object, e As KeyEventArgs) Handles PbxListView.KeyDown
        With e
            ' The Delete key runs the same confirmed delete as the toolbar and the context menu.
            If .KeyCode = Keys.Delete Then
                Me.DeleteItem()
            End If
        End With
    End Sub

    Private Sub TreeDeleteMenuItem_Click(sender As Object, e As EventArgs) Handles TreeDeleteMenuItem.Click
        ' Deleting from the tree menu removes the whole node being edited, through NodesEdit,
        ' using the current node ID.
        NodesEdit.DeleteNodeAndTreeItem(msSettings, msConnection, miNodeID)
    End Sub
#End Region

End Class
