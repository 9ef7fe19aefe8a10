' Wraps a ToolStrip named tsMain in a user control that is exposed to COM through ComClass, so a
' host can build a toolbar by string key and then read or change each item through keyed indexed
' properties. The Add* methods create the items and attach the shared private handlers. Those
' handlers raise this class's events and also call same-named methods, late-bound, on whatever
' object is assigned to EventHandler; for clicks, that call is deferred through tmrToolbarPress.
' WndProc, ValidationHandler and the LostFocus handler raise Enter, Leave and validation events
' themselves, working with AxFocusHost.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Permissions

<ComClass(Toolbar.ClassId, Toolbar.InterfaceId, Toolbar.EventsId)> _
Public Class Toolbar

#Region " ActiveX Registration "

    ''' <summary>
    ''' These three GUIDs are the control's COM identity as passed to ComClass; changing any of them
    ''' gives the class a different identity from the one already registered for existing hosts.
    ''' </summary>
    Public Const ClassId As String = "f7b71fc1-7eab-40b2-abbd-a4043cbb6006"
    Public Const InterfaceId As String = "7d7fbaa0-f70d-4728-a188-3b92a384c9ec"
    Public Const EventsId As String = "26f0f68e-c7fe-4129-9d1e-25e4582fefc7"

    ''' <summary>
    ''' Called by COM registration of the assembly; the work is handed to ComRegistration with the
    ''' control's type.
    ''' </summary>
    <ComRegisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Register(ByVal t As Type)
        ComRegistration.RegisterControl(t)
    End Sub

    <ComUnregisterFunction(), EditorBrowsable(EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub

    ''' <summary>
    ''' Shadows the inherited Click so a parameterless event can be declared here, and MyBase.Click
    ''' is forwarded to it.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    Private Sub Toolbar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub Toolbar_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

#End Region

#Region " Interop form boilerplate code "

    'this code can be pasted into any interop control

    Public Overloads Property Visible() As Boolean
        Get
            ' Visible and Enabled are redeclared here so they belong to this class's own public
            ' members, which is what the ComClass interface exposes; they only pass through to the
            ' base control.
            Return MyBase.Visible
        End Get
        Set(ByVal value As Boolean)
            MyBase.Visible = value
        End Set
    End Property
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Exposes ForeColor to COM as an Integer, converted through AxFocusHost in both directions;
    ''' BackgroundColor does the same for BackColor.
    ''' </summary>
    Public Overloads Property ForegroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property
    Public Overloads Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(value)
        End Set
    End Property

    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            'no UserControl background can be supported in ActiveX
            ' use a PictureBox instead
            Return Nothing
        End Get
        Set(ByVal value As System.Drawing.Image)
            ' The base image is cleared even when value is Nothing, and any non-Nothing value only
            ' produces the message, so the getter and the base image stay Nothing.
            If Not value Is Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, " & _
                    "please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    'VB6 Tab Stop emulation
    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus
        AxFocusHost.FocusFirstControl(Me)
    End Sub

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        ' OnCreateControl is called directly, so its work runs during construction.
        OnCreateControl()
    End Sub

    <SecurityPermission(SecurityAction.LinkDemand, Flags:=SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        'Windows Forms does not support a Parent Hwnd assignment.
        ' Therefore our UserControl and its child controls cannot
        ' receive focus using normal mechanisms.  We have to detect
        ' this and handle it ourselves.

        If m.Msg = 7 Then
            'WM_SETFOCUS, sent when focus enters the Hwnd
            OnEnter(New EventArgs())
        ElseIf m.Msg = 528 AndAlso _
            (m.WParam.ToInt32 = 513 OrElse _
             m.WParam.ToInt32 = 516) Then
            '1- WM_PARENTNOTIFY, WM_LBUTTONDOWN 
            '2- WM_PARENTNOTIFY, WM_RBUTTONDOWN
            ' we are being activated by mouse click.
            If ContainsFocus = False Then
                OnEnter(New EventArgs())
            End If
        ElseIf m.Msg = 2 AndAlso Not IsDisposed AndAlso Not Disposing Then
            'WM_DESTROY
            Dispose()
        End If

        ' Every branch above falls through to here, so the default processing still happens for
        ' these messages as well.
        MyBase.WndProc(m)

    End Sub

    Private Sub Toolbar_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Each child added to the control has its focus events hooked to ValidationHandler, so
        ' leaving any child can trigger the Leave and validation sequence below.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf ValidationHandler)
    End Sub

    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focus only moved between this control's own children, so no Leave or validation is
        ' raised.
        If ContainsFocus = True Then
            Exit Sub
        End If
        OnLeave(e)
        If CausesValidation Then
            Dim ce As New CancelEventArgs
            OnValidating(ce)
            ' If validation is cancelled, focus goes back to the active child and Validated is
            ' skipped; when cancelled with no active child, the Else branch still raises
            ' Validated.
            If ce.Cancel = True AndAlso Not ActiveControl Is Nothing Then ActiveControl.Focus() Else OnValidated(e)
        End If
    End Sub

#End Region

#Region " Toolbar "

    Public Enum ButtonTypeEnum
        Button = 0
        Label = 1
        SplitButton = 2
        DropDownButton = 3
        Separator = 4
        Combobox = 5
        Textbox = 6
        ProgressBar = 7
        MenuItem = 8
    End Enum

    ''' <summary>
    ''' These values match System.Windows.Forms.ComboBoxStyle (Simple 0, DropDown 1, DropDownList
    ''' 2), which lets AddCombo cast directly; for example, DropDownList = 2 becomes
    ''' ComboBoxStyle.DropDownList.
    ''' </summary>
    Public Enum ComboBoxStyleEnum
        DropDown = 1
        DropDownList = 2
        Simple = 0
    End Enum

    Public Event ButtonClick(ByVal Key As String)
    Public Event ButtonCheckChanged(ByVal Key As String)
    Public Event ComboDropdown(ByVal Key As String)
    Public Event SelectedIndexChanged(ByVal Key As String)
    Public Event MouseHoverItem(ByVal Key As String)

    ''' <summary>
    ''' Backing field for EventHandler; it holds any object, and its methods are called by name at
    ''' run time.
    ''' </summary>
    Private pEventHandler As Object

    Public Function AddButton(Optional ByVal Key As String = "", Optional ByVal Caption As String = "", _
        Optional ByVal ButtonType As ButtonTypeEnum = ButtonTypeEnum.Button, Optional ByVal ParentKey As String = "", _
        Optional ByVal ImageFile As String = "", Optional ByVal Tooltip As String = "") As Integer

        ' An empty tooltip falls back to the caption, so AddButton("save", "Save") gives a tooltip
        ' of "Save".
        If Tooltip.Length = 0 Then Tooltip = Caption

        Dim tsButton As New ToolStripButton With {.Name = Key, .Text = Caption, .ToolTipText = Tooltip}

        Try
            ' An empty or unreadable ImageFile throws here, and the exception is swallowed,
            ' leaving the button without an image.
            tsButton.Image = Image.FromFile(ImageFile)
        Catch
            'do nothing
        End Try

        ' Keeps the control's height in step with the ToolStrip after the new item.
        Me.Height = tsMain.Height

        AddHandler tsButton.Click, AddressOf Button_Click
        AddHandler tsButton.CheckedChanged, AddressOf Button_CheckChanged
        AddHandler tsButton.MouseHover, AddressOf Button_MouseHover

        ' The return value is the item's position in tsMain.Items, which ButtonKey accepts;
        ' positions after a removed item shift down by one.
        Return tsMain.Items.Add(tsButton)

    End Function

    Public Function AddCombo(Optional ByVal Key As String = "", Optional ByVal Text As String = "", _
        Optional ByVal DropDownStyle As ComboBoxStyleEnum = ComboBoxStyleEnum.DropDown, _
        Optional ByVal Tooltip As String = "") As Integer

        Dim tsCombo As New ToolStripComboBox With {.Name = Key, .Text = Text, .ToolTipText = Tooltip, _
            .DropDownStyle = CType(DropDownStyle, ComboBoxStyle)}

        AddHandler tsCombo.Click, AddressOf Button_Click
        AddHandler tsCombo.DropDown, AddressOf Button_DropDown
        AddHandler tsCombo.SelectedIndexChanged, AddressOf Button_SelectedIndexChanged

        Return tsMain.Items.Add(tsCombo)

    End Function

    Public Function AddSeparator(Optional ByVal Key As String = "") As Integer

        Dim tsSeparator As New ToolStripSeparator With {.Name = Key, .Text = ""}

        AddHandler tsSeparator.Click, AddressOf Button_Click

        Return tsMain.Items.Add(tsSeparator)

    End Function

    Public Function RemoveButton(ByVal Key As String) As Boolean

        Try
            ' The method returns False only when this call throws.
            tsMain.Items.RemoveByKey(Key)
        Catch ex As Exception
            Return False
        End Try

        Return True

    End Function

    Public Property ButtonEnabled(ByVal Key As String) As Boolean
        Get
            ' Every keyed member looks up the item by its Name; a key matching no item yields
            ' Nothing and the member access then fails, and with duplicate keys the first match is
            ' used.
            Return tsMain.Items(Key).Enabled
        End Get
        Set(ByVal value As Boolean)
            tsMain.Items(Key).Enabled = value
        End Set
    End Property

    Public Property ButtonChecked(ByVal Key As String) As Boolean
        Get
            Dim tsItem As ToolStripItem = tsMain.Items(Key)
            ' For items that are not ToolStripButtons, the getter ends without a Return and so
            ' yields False, and the setter does nothing.
            If TypeOf tsItem Is ToolStripButton Then Return CType(tsItem, ToolStripButton).Checked
        End Get
        Set(ByVal value As Boolean)
            Dim tsItem As ToolStripItem = tsMain.Items(Key)
            If TypeOf tsItem Is ToolStripButton Then CType(tsItem, ToolStripButton).Checked = value
        End Set
    End Property

    Public Property ButtonVisible(ByVal Key As String) As Boolean
        Get
            Return tsMain.Items(Key).Visible
        End Get
        Set(ByVal value As Boolean)
            tsMain.Items(Key).Visible = value
        End Set
    End Property

    Public Property ButtonText(ByVal Key As String) As String
        Get
            Return tsMain.Items(Key).Text
        End Get
        Set(ByVal value As String)
            tsMain.Items(Key).Text = value
        End Set
    End Property

    Public Property ButtonTooltip(ByVal Key As String) As String
        Get
            Return tsMain.Items(Key).ToolTipText
        End Get
        Set(ByVal value As String)
            tsMain.Items(Key).ToolTipText = value
        End Set
    End Property

    Public ReadOnly Property ButtonItems(ByVal Key As String) As System.Windows.Forms.ComboBox.ObjectCollection
        Get
            ' The keyed combo members convert the item to ToolStripComboBox implicitly, so a key
            ' naming any other kind of item fails at this conversion.
            Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
            Return tsCombo.Items()
        End Get
    End Property

    Public ReadOnly Property ButtonsCount(ByVal Key As String) As Integer
        Get
            Return tsMain.Items.Count()
        End Get
    End Property

    Public ReadOnly Property ButtonKey(ByVal Index As Integer) As String
        Get
            Dim tsItem As ToolStripItem = tsMain.Items(Index)
            Return tsItem.Name
        End Get
    End Property

    Public Sub ComboItemAdd(ByVal Key As String, ByVal Item As String)

        Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
        tsCombo.Items.Add(Item)

    End Sub

    Public Sub ComboItemRemove(ByVal Key As String, ByVal Index As Integer)

        Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
        tsCombo.Items.RemoveAt(Index)

    End Sub

    Public Sub ComboItemClear(ByVal Key As String)

        Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
        tsCombo.Items.Clear()

    End Sub

    Public ReadOnly Property ComboItemCount(ByVal Key As String) As Integer
        Get
            Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
            Return tsCombo.Items.Count()
        End Get
    End Property

    Public Property ComboItem(ByVal Key As String, ByVal Index As Integer) As String
        Get
            Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
            Return tsCombo.Items(Index)
        End Get
        Set(ByVal value As String)
            Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
            tsCombo.Items(Index) = value
        End Set
    End Property

    Public Property ComboListIndex(ByVal Key As String) As Integer
        Get
            Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
            Return tsCombo.SelectedIndex
        End Get
        Set(ByVal value As Integer)
            Dim tsCombo As ToolStripComboBox = tsMain.Items(Key)
            ' Setting -1 clears the selection; a change raises SelectedIndexChanged, which reaches
            ' Button_SelectedIndexChanged and so the host.
            tsCombo.SelectedIndex = value
        End Set
    End Property

    Private Sub Button_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Shared by buttons, combos and separators, so the sender is handled only as a
        ' ToolStripItem and identified by its Name.
        Dim tsItem As ToolStripItem = CType(sender, ToolStripItem)

        RaiseEvent ButtonClick(tsItem.Name)

        ' The EventHandler call for a click is not made here; the key is parked in the timer's Tag
        ' and delivered on its next tick, after this handler has returned. Because Tag is
        ' overwritten, only the latest clicked key is held.
        If EventHandler Is Nothing = False Then
            tmrToolbarPress.Tag = tsItem.Name
            tmrToolbarPress.Start()
        End If

    End Sub

    Private Sub Button_CheckChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tsItem As ToolStripItem = CType(sender, ToolStripItem)

        RaiseEvent ButtonCheckChanged(tsItem.Name)

        If EventHandler Is Nothing = False Then
            ' Called by name at run time, so the object must provide a ButtonCheckChanged method
            ' taking a string; the other handlers need methods named the same way.
            EventHandler.ButtonCheckChanged(tsItem.Name)
        End If

    End Sub

    Private Sub Button_DropDown(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tsItem As ToolStripItem = CType(sender, ToolStripItem)

        RaiseEvent ComboDropdown(tsItem.Name)

        If EventHandler Is Nothing = False Then
            EventHandler.ComboDropdown(tsItem.Name)
        End If

    End Sub

    Private Sub Button_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tsItem As ToolStripItem = CType(sender, ToolStripItem)

        RaiseEvent SelectedIndexChanged(tsItem.Name)

        If EventHandler Is Nothing = False Then
            EventHandler.SelectedIndexChanged(tsItem.Name)
        End If

    End Sub

    Private Sub Button_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tsItem As ToolStripItem = CType(sender, ToolStripItem)

        RaiseEvent MouseHoverItem(tsItem.Name)

        If EventHandler Is Nothing = False Then
            EventHandler.MouseHoverItem(tsItem.Name)
        End If

    End Sub

    Private Sub tmrToolbarPress_Tick(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles tmrToolbarPress.Tick

        ' Stopping first makes each Start produce one delivery; errors are ignored, including when
        ' EventHandler has been cleared since the click or lacks a ButtonClick method.
        On Error Resume Next
        tmrToolbarPress.Stop()
        ' sender is the timer, so its Tag is the key stored by Button_Click.
        EventHandler.ButtonClick(sender.Tag)

    End Sub

    Public ReadOnly Property ToolbarHeight() As Integer
        Get
            Return tsMain.Height()
        End Get
    End Property

    Public Property EventHandler() As Object
        Get
            Return pEventHandler
        End Get
        Set(ByVal value As Object)
            ' Assigning Nothing stops all late-bound calls; the .NET events above are raised
            ' regardless.
            pEventHandler = value
        End Set
    End Property

#End Region

End Class
