' A COM-visible WinForms user control that edits the name and description of one provider record
' for a host that drives it through string keys. The host must call Init first, which stores the
' settings object and reads the connection string from it. Show then takes the provider id from
' the key, registers toolbar buttons and loads the record. Toolbar, tree-menu and link actions
' route into load, save, rename, copy, delete and export routines. These share m_lProviderId,
' strConnectionString and the m_bChanged dirty flag.
Imports tsAdmApplets.Obneren.DAL
Imports System.Data.SqlClient


<ComClass(ProviderEdit.ClassId, ProviderEdit.InterfaceId, ProviderEdit.EventsId)> _
Public Class ProviderEdit
    Inherits UserControl


#Region "ClassID, InterfaceID and EventsID for COM"

    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. 
    Public Const ClassId As String = "c4fcaca3-7cfa-45c5-ae0c-04983028efcc"
    Public Const InterfaceId As String = "85504360-8506-4e62-a288-e339063dd8e8"
    Public Const EventsId As String = "77dfd8d6-eaa3-4443-a21b-b64c4edc29bd"

#End Region

    ''' <summary>
    ''' OnCreateControl is called explicitly once the designer-built children exist, so
    ''' creation-time handling runs during construction.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Me.OnCreateControl()
    End Sub

#Region "IDLL Interface"

    ''' <summary>
    ''' COM registration and unregistration call these shared hooks, which hand the type to
    ''' ComRegistration to add or remove the control's registration entries.
    ''' </summary>
    <System.Runtime.InteropServices.ComRegisterFunction(), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub RegisterClass(ByVal key As Type)
        ComRegistration.RegisterControl(key)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction(), System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub UnregisterClass(ByVal key As Type)
        ComRegistration.UnregisterControl(key)
    End Sub


#Region "Events"

    ''' <summary>
    ''' Shadows hides Control.Click behind a parameterless event. The private OnClick and OnDblClick
    ''' adapters drop the (sender, e) pair before raising the COM-facing events.
    ''' </summary>
    Public Shadows Event Click()


    Private Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent Click()
    End Sub


    Public Event DblClick()

    Private Sub OnDblClick(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent DblClick()
    End Sub

#End Region




#End Region

#Region "IUserControl_And_Controls"

    ''' <summary>
    ''' Visible and Enabled only re-expose the base properties on this class's public surface,
    ''' passing values straight through.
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
    ''' Colours cross the COM boundary as OLE colour integers, converted both ways by AxFocusHost.
    ''' BackgroundColor below works the same way on BackColor.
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
    ''' Reading BackgroundImage always gives Nothing, and any assignment is discarded. A non-null
    ''' image first triggers an informational message box.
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

    Public Overloads Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub


    ''' <summary>
    ''' When the control itself loses focus, AxFocusHost moves focus to its first child control.
    ''' </summary>
    Private Sub IUserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, Flags:=Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' WM_SETFOCUS raises Enter directly. A child's left or right button-down (WM_PARENTNOTIFY)
        ' raises Enter only when focus is still outside the control, so a click from elsewhere
        ' counts once. WM_DESTROY disposes the control unless disposal is already under way.
        ' MyBase.WndProc runs afterwards in every case, so default handling is kept.
        If m.Msg = 7 Then 'WM_SETFOCUS
            OnEnter(New EventArgs)
        ElseIf m.Msg = 528 Then    'WM_PARENTNOTIFY
            If m.WParam.ToInt32 = 513 OrElse m.WParam.ToInt32 = 516 Then ' WM_LBUTTONDOWN or WM_RBUTTONDOWN
                If Me.ContainsFocus = False Then
                    OnEnter(New System.EventArgs)
                End If
            End If
        ElseIf m.Msg = 2 AndAlso Not Me.IsDisposed AndAlso Not Me.Disposing Then
            ' WM_DESTROY
            Me.Dispose()
        End If
        MyBase.WndProc(m)
    End Sub

    ''' <summary>
    ''' A removed child's focus events are routed to HandleFocusLeave through AxFocusHost.
    ''' </summary>
    Private Sub UBaseControl_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs)
        AxFocusHost.HookFocusEvents(e.Control, AddressOf HandleFocusLeave)
    End Sub


    Friend Sub HandleFocusLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' See if we've left ourselves by leaving currentControl, e.g. 
        ' the user clicked on a label attached to the control we just left.
        ' Focus was moved to the label, but we're still within ourself,
        ' so don't raise the Leave / Enter events.
        If Me.ContainsFocus Then Exit Sub
        ' We've really left ourself, raise the event
        OnLeave(e)

        ' Give the control a chance to validate itself just before LostFocus,
        ' but only if it says that it CausesValidation and UserControl does.
        If Me.CausesValidation Then

            Dim ce As New System.ComponentModel.CancelEventArgs()

            OnValidating(ce)
            ' If Cancel is set but there is no ActiveControl, the Else branch runs and Validated
            ' is raised anyway.
            If ce.Cancel AndAlso Me.ActiveControl IsNot Nothing Then
                ' UserControl is saying "don't leave", so undo the focus change
                Me.ActiveControl.Focus()
            Else
                ' Accept this control's self-validation
                OnValidated(e)
            End If
        End If
    End Sub


    ''' <summary>
    ''' This must run before Show or any database routine, since both fields it sets are used
    ''' everywhere below. The CType throws when pSettings is not a SetupSettings.
    ''' </summary>
    Public Sub Init(ByVal pSettings As Object)
        mnuSettings = CType(pSettings, tsSettingsModule.SetupSettings)
        strConnectionString = (CType(Me.mnuSettings.GetOption(StringResolver.DecodeString(1237675709)), String))

    End Sub

    ''' <summary>
    ''' With no body, this returns the Boolean default False.
    ''' </summary>
    Public Function ItemClick(ByVal Key As String) As Boolean
    End Function

    ''' <summary>
    ''' Only keys matching the Like pattern pop up TreeMenu at the cursor. No Return is reached, so
    ''' the result is always False.
    ''' </summary>
    Public Function PopupMenu(ByVal Key As String) As Boolean
        If Key Like StringResolver.DecodeString(1237655937) Then
            TreeMenu.Show(System.Windows.Forms.Cursor.Position)
        End If

    End Function

    ''' <summary>
    ''' Case labels are compared with the upper-cased key, so a label containing lower-case letters
    ''' can never match. A matched key returns True and an unmatched key returns False. Export and
    ''' copy reuse their menu handlers with a Nothing sender.
    ''' </summary>
    Public Function ToolbarPressed(ByVal Key As String) As Boolean
        Select Case Key.ToUpper
            Case StringResolver.DecodeString(1237675621)
                ShowCurrentObjectProperties()
            Case StringResolver.DecodeString(1237676767)
                SaveCurrentObject()
            Case StringResolver.DecodeString(1237675626)
                DeleteProviderCustomers()
            Case StringResolver.DecodeString(1237677725)
                mnuTreeExport_Click(Nothing, EventArgs.Empty)
            Case StringResolver.DecodeString(1237676743)
                mnuTreeAddCopy_Click(Nothing, EventArgs.Empty)
            Case Else
                Return False
        End Select
        Return True
    End Function

    ''' <summary>
    ''' For matching keys, Cancel becomes the inverse of TreeRename's success, so the tree reverts
    ''' the label when the rename fails. The function itself always returns False.
    ''' </summary>
    Public Function TreeAfterLabelEdit(ByVal Key As String, ByRef Cancel As Boolean, ByVal NewString As String) As Boolean
        If Key Like StringResolver.DecodeString(1237655937) Then
            Cancel = Not TreeRename(Key, NewString)
        End If
    End Function

    ''' <summary>
    ''' True for keys matching the pattern; any other key falls through to the default False.
    ''' </summary>
    Public Function CanProcess(ByVal Key As String) As Boolean
        If Key Like StringResolver.DecodeString(1237655937) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' An empty name, or one made only of spaces, gives False.
    ''' </summary>
    Public Function CanHide() As Boolean
        Return Me.NameTextBox.Text.Trim <> String.Empty
    End Function

    Public Function Show(ByVal Key As String) As Boolean
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            ' The id is the text after the first separator. If the separator is at index 5,
            ' Substring(6) is converted. Without a separator, IndexOf gives -1 and the whole key
            ' is converted. A non-numeric remainder makes CInt throw into the Catch, which returns
            ' False.
            m_lProviderId = CInt(Key.Substring(Key.IndexOf(StringResolver.DecodeString(1237673435)) + 1))

            With mnuSettings
                ' Each call passes a key, a caption and a numeric style. Every key added here with
                ' style 16 matches a case in ToolbarPressed.
                .AddButton(StringResolver.DecodeString(1237675607), String.Empty, 1)
                .AddButton(StringResolver.DecodeString(1237676767), ResourceStrings.GetText223, 16)
                .AddButton(StringResolver.DecodeString(1237676743), ResourceStrings.GetText001, 16)
                .AddButton(StringResolver.DecodeString(1237676721), String.Empty, 1)
                .AddButton(StringResolver.DecodeString(1237675626), ResourceStrings.GetText073, 16)
                .AddButton(StringResolver.DecodeString(1237655927), String.Empty, 1)
                .AddButton(StringResolver.DecodeString(1237677725), ResourceStrings.GetText089, 16)
            End With

            ' The Finally clears this flag whatever the outcome, so it is True only while Show is
            ' running.
            m_bCurPageOwnerIdChanging = True

            ' The load routine has already shown its own error message, so Show just returns
            ' False.
            If Not ShowCurrentObjectProperties() Then
                Return False
            End If
            OnShowPageOwner()
            Return True
        Catch ex As Exception
            MsgBox(ex.ToString)
            Return False
        Finally
            m_bCurPageOwnerIdChanging = False
        End Try
    End Function

    Public Function IsSearchSupported() As Boolean
        Return False
    End Function


#End Region

#Region "Private Members"

    ''' <summary>
    ''' strConnectionString is set by Init, and m_lProviderId by Show. m_bChanged is cleared after a
    ''' successful load or save and set by any edit.
    ''' </summary>
    Private strConnectionString As String
    Private m_lProviderId As Integer
    Private mnuSettings As tsSettingsModule.SetupSettings
    Private m_bCurPageOwnerIdChanging As Boolean = False
    Private m_bChanged As Boolean = False

    Private Sub CreateProvider()
    End Sub

    Private Sub OnShowPageOwner()

    End Sub

    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles NameTextBox.KeyPress, DescriptionTextBox.KeyPress
        Dim enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage)
        Dim chars(0) As Char
        chars(0) = e.KeyChar
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0141 under a Polish culture, comes back unchanged. Any other
        ' character becomes "?".
        Dim newChar As Char = Chr(enc.GetBytes(chars)(0))
        If e.KeyChar <> newChar Then
            e.KeyChar = newChar
        End If
    End Sub

    ''' <summary>
    ''' The search is linear and returns the index of the first item whose IdentityBox id equals id,
    ''' or -1 if none does. An item that is not an IdentityBox makes the cast throw.
    ''' </summary>
    Private Function GetComboIndexById(ByVal cbo As System.Windows.Forms.ComboBox, ByVal id As Integer) As Integer
        For Each item As Object In cbo.Items
            If CType(item, IdentityBox).GetId() = id Then
                Return cbo.Items.IndexOf(item)
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' A provider lookup that yields Nothing fails at op.Name and ends in the same message box and
    ''' False result as a connection error.
    ''' </summary>
    Private Function ShowCurrentObjectProperties() As Boolean
        Dim op As Provider
        Using cn As New SqlConnection(strConnectionString)
            Try
                cn.Open()
                Dim DM As New ProviderRepository(cn)
                op = DM.GetProviderById(m_lProviderId)
                NameTextBox.Text = op.Name
                DescriptionTextBox.Text = op.Description
                ' This must follow the two text assignments, because they raise TextChanged, which
                ' sets m_bChanged back to True.
                m_bChanged = False
                Return True
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText054(), ex.Message))
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' UpdateProvider's result counts as success only when above zero. Zero is turned into an
    ''' exception so it reaches the same error message. On failure m_bChanged stays True.
    ''' </summary>
    Private Sub SaveCurrentObject()
        Dim DM As ProviderRepository
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        Using cn As New SqlConnection(strConnectionString)
            Try
                cn.Open()
                DM = New ProviderRepository(cn)
                If DM.UpdateProvider(m_lProviderId, NameTextBox.Text, DescriptionTextBox.Text) > 0 Then
                    m_bChanged = False
                    Dim op As Provider = DM.GetProviderById(m_lProviderId)
                    ' The saved name is re-read from the database and written to the tree node
                    ' through a late-bound property path made of a fixed prefix plus the id.
                    LateBoundHelpers.SetNestedProperty(mnuSettings.TreeObject, StringResolver.DecodeString(1237655916) & m_lProviderId.ToString, op.Name)
                    op = Nothing
                    DM = Nothing
                Else
                    Throw New Exception(ResourceStrings.GetText205())
                End If
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText057(), ex.Message))
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The id comes from the key the same way as in Show. The result is True only after an update
    ''' that affects rows, and that node is then reselected.
    ''' </summary>
    Private Function TreeRename(ByVal Key As String, ByVal NewString As String) As Boolean
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        Using cn As New SqlConnection(strConnectionString)
            Try
                Dim nvalueId As Integer = CInt(Key.Substring(Key.IndexOf(StringResolver.DecodeString(1237673435)) + 1))

                ' An empty new name is rejected before any connection is opened. A Nothing name
                ' throws into the Catch and also returns False.
                If NewString.ToString.Length > 0 Then
                    cn.Open()

                    Dim DM As New ProviderRepository(cn)
                    If DM.UpdateProvider(nvalueId, NewString, Nothing) > 0 Then

                        Me.mnuSettings.SelectNode(Key)

                    Else
                        Return False
                    End If

                Else
                    Return False
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
                Return False
            End Try
        End Using
        Return True

    End Function

    ''' <summary>
    ''' An edit in either box marks the record dirty.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameTextBox.TextChanged, DescriptionTextBox.TextChanged
        m_bChanged = True
    End Sub

    Private Sub mnuTreeRefresh_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TreeRefreshItem.Click
        ShowCurrentObjectProperties()
    End Sub


    ''' <summary>
    ''' Exceptions from the late-bound call on the tree object are swallowed, so a failed start of
    ''' editing is silent.
    ''' </summary>
    Private Sub mnuTreeRename_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TreeRenameItem.Click
        Try
            LateBoundHelpers.InvokeNoArgs(mnuSettings.TreeObject)
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Only after a Yes does this run. The result of UpdateProviderName is used as the id to fetch,
    ''' and a value of zero or below throws into the error box. The fetched provider is then added
    ''' to the tree by ProvidersEdit.AddProviderTreeItems.
    ''' </summary>
    Private Sub mnuTreeAddCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TreeAddCopyItem.Click

        If System.Windows.Forms.MessageBox.Show(String.Format(ResourceStrings.GetText069, NameTextBox.Text), System.Windows.Forms.Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim DB As New SqlConnection(strConnectionString)

            Try
                DB.Open()
                Dim DBCenterM As New ProviderRepository(DB)

                Dim retval As Integer = DBCenterM.UpdateProviderName(m_lProviderId, String.Format(ResourceStrings.GetText068, NameTextBox.Text))
                Dim op As Provider = Nothing
                If retval > 0 Then
                    op = DBCenterM.GetProviderById(retval)
                Else
                    Throw New Exception(ResourceStrings.GetText049)
                End If

                DBCenterM = Nothing

                ProvidersEdit.AddProviderTreeItems(op, mnuSettings)

            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText049(), ex.Message), System.Windows.Forms.Application.ProductName, _
                              MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' Here the connection is disposed in Finally rather than by Using, so it is
                ' released on both success and failure.
                If Not DB Is Nothing Then DB.Dispose()

            End Try

        End If


    End Sub


    Private Sub lnkDelete_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles DeleteLink.LinkClicked
        DeleteProviderCustomers()
    End Sub

    ''' <summary>
    ''' The toolbar, the delete link and the tree menu all reach this one call, which passes the
    ''' settings, connection string and current id to ProvidersEdit.DeleteProvider.
    ''' </summary>
    Private Sub DeleteProviderCustomers()
        ProvidersEdit.DeleteProvider(mnuSettings, strConnectionString, m_lProviderId)
    End Sub

    Private Sub mnuTreeDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeDeleteItem.Click
        DeleteProviderCustomers()
    End Sub


    Private Sub mnuTreeExport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TreeExportItem.Click

        Dim dlgExport As New System.Windows.Forms.SaveFileDialog
        dlgExport.Filter = ResourceStrings.GetText251

        ' Cancelling the dialog does nothing. On OK, TariffDataTransfer writes the current
        ' provider to the chosen file, and any error is shown in a message box.
        If dlgExport.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim mTransfer As New TariffDataTransfer
            Call mTransfer.SetConnectionString(strConnectionString)
            Try
                mTransfer.ExportToFile(m_lProviderId, dlgExport.FileName)
            Catch ex As Exception
                MessageBox.Show(String.Format(ResourceStrings.GetText090(), ex.Message))
            End Try
        End If
    End Sub

#End Region


End Class
