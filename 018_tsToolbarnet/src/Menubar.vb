' Wraps a WinForms ToolStrip, tsMenu, in a COM-visible user control so a VB6-style host can drive
' a menu or toolbar by string keys that match each item's Name. Colors, focus, Enter/Leave and
' validation are rebuilt for the host from window messages and from focus hooks on child controls.
' Items added to the strip, or to a menu item's drop-down, are wired by JoinItem to the Item_*
' handlers. Each handler raises a .NET event and then, late-bound, calls a method of the same
' purpose on the optional EventHandler object. Option Strict Off is what permits those late-bound
' calls on a plain Object.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
<ComClass(Menubar.ClassId, Menubar.InterfaceId, Menubar.EventsId)> _
Public Class Menubar

    ''' <summary>
    ''' These three GUIDs are the identities COM clients bind to for the class, its interface and
    ''' its events interface, so changing any of them breaks hosts built against the registered
    ''' control.
    ''' </summary>
    Public Const ClassId As String = "f7f6c6a4-ba89-427f-90cc-2261e83c2477"
    Public Const InterfaceId As String = "8b6cb116-05b7-4485-b5f6-a8da7b0bc5d0"
    Public Const EventsId As String = "1339ee90-3a36-44ad-9e10-f7644911cbf8"

#Region "COM Registration"
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    <System.Runtime.InteropServices.ComRegisterFunction()> _
    Private Shared Sub Register(ByVal t As Type)
        ' Runs when the assembly is registered for COM and hands the actual registry work to
        ' ComRegistration.RegisterControl.
        ComRegistration.RegisterControl(t)
    End Sub

    <System.Runtime.InteropServices.ComUnregisterFunction()> _
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
    Private Shared Sub Unregister(ByVal t As Type)
        ComRegistration.UnregisterControl(t)
    End Sub
#End Region

#Region "ActiveX Control Interface"

    ''' <summary>
    ''' Shadows the base Click so COM clients see a parameterless event, raised from the base Click
    ''' handler below.
    ''' </summary>
    Public Shadows Event Click()
    Public Event DblClick()

    Private Sub InteropUserControl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Click
        RaiseEvent Click()
    End Sub

    Private Sub InteropUserControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.DoubleClick
        RaiseEvent DblClick()
    End Sub

    Public Overloads Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
        End Set
    End Property
    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Enabled = Value
        End Set
    End Property
    Public Property ForegroundColor() As Integer
        Get
            ' The host works with OLE color integers, so both color properties convert through
            ' AxFocusHost in each direction rather than exposing System.Drawing.Color.
            Return AxFocusHost.OleColorFromColor(MyBase.ForeColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.ForeColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property
    'Defining BackColor to give VB Users design/runtime access to it
    Public Property BackgroundColor() As Integer
        Get
            Return AxFocusHost.OleColorFromColor(MyBase.BackColor)
        End Get
        Set(ByVal Value As Integer)
            MyBase.BackColor = AxFocusHost.ColorFromOleColor(Value)
        End Set
    End Property

    'Defining Backgroundimage to give VB Users design/runtime access to it
    Public Overrides Property BackgroundImage() As System.Drawing.Image
        Get
            ' The getter always reports no image, and the setter always clears the base image,
            ' showing the message only when a non-Nothing image was passed.
            Return Nothing
        End Get
        Set(ByVal Value As System.Drawing.Image)
            If Value IsNot Nothing Then
                MsgBox("Setting the background image of an Interop UserControl is not supported, please use a PictureBox instead.", MsgBoxStyle.Information)
            End If
            MyBase.BackgroundImage = Nothing
        End Set
    End Property

    'Forcing refresh to the control container
    Public Overrides Sub Refresh()
        MyBase.Refresh()
    End Sub

    Private Sub UserControl_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LostFocus

        'This code will mark the control as clean  if needed
        AxFocusHost.FocusFirstControl(Me)

    End Sub

    Public Sub New()
        MyBase.New()
        ' This call is required by the Windows Form Designer.
        ' This method is defined in the .Designer file.
        InitializeComponent()

        ' Raise Load event
        OnCreateControl()

    End Sub

    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.LinkDemand, Flags:=System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode)> _
    Protected Overloads Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Standard Win32 message numbers; for WM_PARENTNOTIFY the low word of WParam carries the
        ' child's message, compared here with the whole WParam.
        Const WM_SETFOCUS As Int32 = &H7
        Const WM_PARENTNOTIFY As Int32 = &H210
        Const WM_DESTROY As Int32 = &H2
        Const WM_LBUTTONDOWN As Int32 = &H201
        Const WM_RBUTTONDOWN As Int32 = &H204

        ' Enter is raised from raw messages: on receiving focus, or on a left or right button
        ' press in a child while focus is elsewhere in the control.
        If m.Msg = WM_SETFOCUS Then

            ' Raise Enter event
            Me.OnEnter(New System.EventArgs())

        ElseIf m.Msg = WM_PARENTNOTIFY AndAlso _
          (((m.WParam.ToInt32 = WM_LBUTTONDOWN) OrElse (m.WParam.ToInt32 = WM_RBUTTONDOWN))) Then

            ' A mouse click inside the control raises Enter if the control doesn't have the focus yet
            If Me.ContainsFocus = False Then
                Me.OnEnter(New System.EventArgs())
            End If

        ElseIf m.Msg = WM_DESTROY Then
            ' This code assures that VB6 runtime will release the control
            If (Me.IsDisposed = False AndAlso Me.Disposing = False) Then
                ' The guard keeps Dispose from running again when it is already in progress or
                ' finished, since WM_DESTROY can arrive during disposal itself.
                Me.Dispose()
            End If
        End If

        ' The base procedure runs for every message, including those handled above, so normal
        ' WinForms processing still happens after Enter or Dispose.
        MyBase.WndProc(m)

    End Sub

    Private Sub InteropUserControl_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
        ' Every child control added to this control gets its focus events routed to
        ' ValidationHandler through AxFocusHost.
        AxFocusHost.HookFocusEvents(e.Control, AddressOf ValidationHandler)
    End Sub

    ''' <summary>
    ''' Called when a hooked child loses focus; it acts only if focus has left the whole control,
    ''' raising Leave, then Validating when CausesValidation is set. A cancelled Validating with an
    ''' active child sends focus back to that child and skips Validated; otherwise Validated is
    ''' raised with the original args.
    ''' </summary>
    Friend Sub ValidationHandler(ByVal sender As Object, ByVal e As System.EventArgs)
        'When the focus has gone to another control inside this UserControl then don't mark the UserControl dirty
        If Me.ContainsFocus Then
            Return
        End If
        Me.OnLeave(e)
        If (Me.CausesValidation) Then
            Dim args As New System.ComponentModel.CancelEventArgs()
            Me.OnValidating(args)


            If (args.Cancel = True AndAlso Not Me.ActiveControl Is Nothing) Then
                Me.ActiveControl.Focus()

            Else
                Me.OnValidated(e)
            End If
        End If
    End Sub

#End Region
    ''' <summary>
    ''' Every item event passes the item's Name as its key.
    ''' </summary>
    Event ItemClick(ByVal Key As String)
    Event ItemHighlight(ByVal Key As String)
    Event ItemDropdown(ByVal Key As String)
    Event SelectedIndexChanged(ByVal Key As String)
    Event ItemCheckChanged(ByVal Key As String)
    Event MouseHoverItem(ByVal Key As String)

    ''' <summary>
    ''' Optional late-bound sink; the Item_* handlers call ButtonClick, ButtonCheckChanged,
    ''' ComboDropdown and SelectedIndexChanged on it with the item key, so an object lacking one of
    ''' these fails at runtime when that event fires.
    ''' </summary>
    Private pEventHandler As Object
    Public ReadOnly Property ToolbarHeight As Integer
        Get
            Return tsMenu.Height
        End Get
    End Property

    Property EventHandler() As Object
        Get
            Return pEventHandler
        End Get
        Set(ByVal Value As Object)
            pEventHandler = Value
        End Set
    End Property
    ''' <summary>
    ''' Reports False only when RemoveByKey throws; in every other case it returns True.
    ''' </summary>
    Public Function RemoveItem(ByVal Key As String) As Boolean
        Try
            tsMenu.Items.RemoveByKey(Key)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
    Public Property ItemEnabled(ByVal Key As String) As Boolean
        Get
            Return tsMenu.Items.Item(Key).Enabled
        End Get
        Set(ByVal value As Boolean)
            tsMenu.Items.Item(Key).Enabled = value
        End Set
    End Property
    ''' <summary>
    ''' Only ToolStripButton items are handled: for any other item type the getter falls through and
    ''' returns False, and the setter does nothing.
    ''' </summary>
    Public Property ItemChecked(ByVal Key As String) As Boolean
        Get
            Dim obj As ToolStripItem
            obj = tsMenu.Items.Item(Key)

            If TypeOf obj Is ToolStripButton Then
                Return DirectCast(obj, ToolStripButton).Checked
            End If

        End Get
        Set(ByVal BValue As Boolean)
            Dim obj As ToolStripItem
            obj = tsMenu.Items.Item(Key)

            If TypeOf obj Is ToolStripButton Then
                DirectCast(obj, ToolStripButton).Checked = BValue
            End If
        End Set
    End Property
    Public Property ItemVisible(ByVal Key As String) As Boolean
        Get
            Return tsMenu.Items.Item(Key).Visible
        End Get
        Set(ByVal value As Boolean)
            tsMenu.Items.Item(Key).Visible = value
        End Set
    End Property
    Public Property ItemText(ByVal Key As String) As String
        Get
            Return tsMenu.Items.Item(Key).Text
        End Get
        Set(ByVal value As String)
            tsMenu.Items.Item(Key).Text = value
        End Set
    End Property

    Public Property ItemTooltip(ByVal Key As String) As String
        Get
            Return tsMenu.Items.Item(Key).ToolTipText
        End Get
        Set(ByVal value As String)
            tsMenu.Items.Item(Key).ToolTipText = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the strip's live collection, so items added through it fire tsMenu.ItemAdded and are
    ''' wired like any other.
    ''' </summary>
    Public ReadOnly Property Items As ToolStripItemCollection
        Get
            Return tsMenu.Items
        End Get
    End Property

    Public ReadOnly Property RootItem As MenuItem
        Get
            ' Builds a new MenuItem wrapper around this control on each read rather than caching
            ' one.
            Return New MenuItem(Me)
        End Get
    End Property

    Public ReadOnly Property ItemsCount As Integer
        Get
            Return tsMenu.Items.Count
        End Get
    End Property

    ''' <summary>
    ''' Paired with ItemsCount, indexes 0 to ItemsCount - 1 enumerate the top-level keys; drop-down
    ''' children are not included.
    ''' </summary>
    Public ReadOnly Property ItemKey(ByVal Index As Integer) As String
        Get
            Return tsMenu.Items(Index).Name
        End Get
    End Property
    ''' <summary>
    ''' The combo members DirectCast the keyed item, so a key naming a non-combo item throws
    ''' InvalidCastException.
    ''' </summary>
    Public Sub ComboItemAdd(ByVal Key As String, ByVal Item As String)
        DirectCast(tsMenu.Items.Item(Key), ToolStripComboBox).Items.Add(Item)
    End Sub
    Public Sub ComboItemClear(ByVal Key As String)
        DirectCast(tsMenu.Items.Item(Key), ToolStripComboBox).Items.Clear()
    End Sub
    Public Property ComboListIndex(ByVal Key As String) As Integer
        Get
            Return DirectCast(tsMenu.Items.Item(Key), ToolStripComboBox).SelectedIndex
        End Get
        Set(ByVal value As Integer)
            DirectCast(tsMenu.Items.Item(Key), ToolStripComboBox).SelectedIndex = value
        End Set
    End Property
    ''' <summary>
    ''' The .NET event is raised before the sink is called, so both listeners see every click in
    ''' that order.
    ''' </summary>
    Protected Friend Sub Item_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ToolStripItem = DirectCast(sender, ToolStripItem)
        RaiseEvent ItemClick(Item.Name)
        If (Not pEventHandler Is Nothing) Then
            pEventHandler.ButtonClick(Item.Name)
        End If
    End Sub
    Protected Friend Sub Item_CheckChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ToolStripItem = DirectCast(sender, ToolStripItem)
        RaiseEvent ItemCheckChanged(Item.Name)
        If (Not pEventHandler Is Nothing) Then
            pEventHandler.ButtonCheckChanged(Item.Name)
        End If
    End Sub
    ''' <summary>
    ''' Shared by a menu item's DropDownOpened and a combo's DropDown, so the sink's ComboDropdown
    ''' is called for both kinds of item.
    ''' </summary>
    Protected Friend Sub Item_DropDown(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ToolStripItem = DirectCast(sender, ToolStripItem)
        RaiseEvent ItemDropdown(Item.Name)
        If (Not pEventHandler Is Nothing) Then
            pEventHandler.ComboDropdown(Item.Name)
        End If
    End Sub
    Protected Friend Sub Item_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As ToolStripItem = DirectCast(sender, ToolStripItem)
        RaiseEvent SelectedIndexChanged(Item.Name)
        If (Not pEventHandler Is Nothing) Then
            pEventHandler.SelectedIndexChanged(Item.Name)
        End If
    End Sub
    ''' <summary>
    ''' Items reach the bar through Items (and a menu item's DropDownItems); each one is joined to
    ''' the Item_* handlers above as it is added.
    ''' </summary>
    Private Sub tsMenu_ItemAdded(ByVal sender As Object, ByVal e As ToolStripItemEventArgs) Handles tsMenu.ItemAdded
        JoinItem(e.Item)
    End Sub
    ''' <summary>
    ''' Hooks the item's drop-down ItemAdded back to tsMenu_ItemAdded so children added later are
    ''' wired too, then walks the existing children. Example: a menu holding two children is added,
    ''' then JoinItem(menu) wires the menu and calls JoinItem on each child, so three items end up
    ''' wired.
    ''' </summary>
    Private Sub JoinItem(ByVal Item As ToolStripItem)
        AddHandler Item.Click, AddressOf Item_Click
        If TypeOf Item Is ToolStripMenuItem Then
            Dim mi As ToolStripMenuItem = DirectCast(Item, ToolStripMenuItem)
            AddHandler mi.CheckedChanged, AddressOf Item_CheckChanged
            AddHandler mi.DropDownOpened, AddressOf Item_DropDown
            AddHandler mi.DropDown.ItemAdded, AddressOf tsMenu_ItemAdded
            For Each child As ToolStripItem In mi.DropDownItems
                JoinItem(child)
            Next
        ElseIf TypeOf Item Is ToolStripButton Then
            AddHandler DirectCast(Item, ToolStripButton).CheckedChanged, AddressOf Item_CheckChanged
        ElseIf TypeOf Item Is ToolStripComboBox Then
            AddHandler DirectCast(Item, ToolStripComboBox).DropDown, AddressOf Item_DropDown
            AddHandler DirectCast(Item, ToolStripComboBox).SelectedIndexChanged, AddressOf Item_SelectedIndexChanged
        End If
    End Sub
    ''' <summary>
    ''' Focuses the strip and selects its first item; with an empty Items collection the Items(0)
    ''' lookup throws.
    ''' </summary>
    Public Sub ActivateMenu()
        tsMenu.Focus()
        tsMenu.Select()
        tsMenu.Items(0).Select()
    End Sub

    Public Function IsMenuSelected() As Boolean
        Return tsMenu.ContainsFocus
    End Function

    ''' <summary>
    ''' Returning True for F10 marks the key as handled, so the base command-key processing never
    ''' sees it.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If (keyData = System.Windows.Forms.Keys.F10) Then
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
