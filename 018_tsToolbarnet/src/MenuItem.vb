' Wraps a ToolStripItem, or a whole Menubar when no item is held, so COM callers can read and
' change menu and toolbar entries by key or index. When itm is Nothing, the wrapper works on the
' Menubar's Items. When it holds a ToolStripMenuItem, it works on that item's DropDownItems. Child
' lookups go through GetSubItemByKey, and ItemByKey wraps a found child in a new MenuItem so
' callers can step down the menu tree. MakeContext and Show add a menu item's drop-down items to
' the Menubar's MenuContext strip.
Option Explicit On
Imports System.Windows.Forms

<Microsoft.VisualBasic.ComClass(MenuItem.ClassId, MenuItem.InterfaceId, MenuItem.EventsId)> _
Public Class MenuItem

   Public Const ClassId As String = "bd2b89df-91a0-41b9-9fb7-ba5996b5fcd3"
   Public Const InterfaceId As String = "eefd2352-5fe9-47b6-aecc-7e2f747f1587"
   Public Const EventsId As String = "938895de-3749-48bc-b29e-fd40baa252b5"

   ''' <summary>
   ''' The wrapped item. It stays Nothing after the parameterless and Menubar constructors, which
   ''' makes the wrapper stand for the Menubar's top level.
   ''' </summary>
   Private itm As ToolStripItem
   ''' <summary>
   ''' The Menubar that supplies the top-level Items and the MenuContext strip used by MakeContext
   ''' and Show.
   ''' </summary>
   Private StripOwner As [Menubar]

   Public Sub New()

   End Sub

   Public Sub New(ByVal itm As ToolStripItem)
      Me.itm = itm
      ' The item's Owner is the ToolStrip that holds it, and that strip's Parent is taken as the
      ' Menubar. The item and its Owner must both be non-Nothing, so ItemByKey needs a key that
      ' exists.
      Me.StripOwner = CType(CObj(itm.Owner.Parent), Menubar)
   End Sub

   Public Sub New(ByVal itm As Menubar)
      Me.StripOwner = itm
   End Sub


   Public ReadOnly Property GetItem() As ToolStripItem
      Get
         Return Me.itm
      End Get
   End Property


   ''' <summary>
   ''' Picks the level to search from itm. Any other item kind, such as a ToolStripButton, shows a
   ''' message box and returns Nothing. A key that is not found yields Nothing from the collection.
   ''' </summary>
   Private Function GetSubItemByKey(ByVal Key As String) As ToolStripItem
      If Me.itm Is Nothing Then
         Return Me.StripOwner.Items.Item(Key)
      ElseIf TypeOf Me.itm Is ToolStripMenuItem Then
         Return DirectCast(Me.itm, ToolStripMenuItem).DropDownItems.Item(Key)
      Else
         MsgBox("Not implemented")
         Return Nothing
      End If
   End Function


   ''' <summary>
   ''' Same lookup by zero-based position. An index outside 0 to Count - 1 throws instead of
   ''' returning Nothing.
   ''' </summary>
   Private Function GetSubItemByKey(ByVal Key As Integer) As ToolStripItem
      If Me.itm Is Nothing Then
         Return Me.StripOwner.Items.Item(Key)
      ElseIf TypeOf Me.itm Is ToolStripMenuItem Then
         Return DirectCast(Me.itm, ToolStripMenuItem).DropDownItems.Item(Key)
      Else
         MsgBox("Not implemented")
         Return Nothing
      End If
   End Function

   Public Enum ComboBoxStyleEnum As Integer
      Simple = 0        ' ComboBoxStyle.Simple
      DropDown = 1      ' ComboBoxStyle.DropDown
      DropDownList = 2  ' ComboBoxStyle.DropDownList
   End Enum

   ''' <summary>
   ''' Returns False only when an exception is raised, for example when itm is not a
   ''' ToolStripMenuItem. A key that is not present removes nothing but still returns True.
   ''' </summary>
   Public Function RemoveItem(ByVal Key As String) As Boolean
      Try
         If Me.itm Is Nothing Then
            Me.StripOwner.Items.RemoveByKey(Key)
         Else
            DirectCast(Me.itm, ToolStripMenuItem).DropDownItems.RemoveByKey(Key)
         End If
      Catch ex As Exception
         Return False
      End Try
      Return True
   End Function

   ''' <summary>
   ''' The new wrapper finds its Menubar through the child's Owner.Parent.
   ''' </summary>
   Public Function ItemByKey(ByVal Key As String) As MenuItem
      Return New MenuItem(GetSubItemByKey(Key))
   End Function

   ''' <summary>
   ''' Counts the same level that GetSubItemByKey searches. Here a non-menu itm throws an
   ''' InvalidCastException instead of showing a message box.
   ''' </summary>
   Public ReadOnly Property ItemsCount() As Integer
      Get
         If Me.itm Is Nothing Then
            Return CType(Me.StripOwner.Items.Count, Integer)
         Else
            Return CType(DirectCast(Me.itm, ToolStripMenuItem).DropDownItems.Count, Integer)
         End If
      End Get
   End Property

   ''' <summary>
   ''' ItemKey(0) through ItemKey(ItemsCount - 1) lists every child's Name in order.
   ''' </summary>
   Public ReadOnly Property ItemKey(ByVal Index As Integer) As String
      Get
         Return CStr(GetSubItemByKey(Index).Name)
      End Get
   End Property

   ''' <summary>
   ''' The keyed child must be a ToolStripComboBox, or the DirectCast throws.
   ''' </summary>
   Public Sub ComboItemAdd(ByVal Key As String, ByVal Item As String)
      DirectCast(GetSubItemByKey(Key), ToolStripComboBox).Items.Add(Item)
   End Sub

   Public Sub ComboItemClear(ByVal Key As String)
      DirectCast(GetSubItemByKey(Key), ToolStripComboBox).Items.Clear()
   End Sub

   ''' <summary>
   ''' SelectedIndex is -1 when nothing is selected.
   ''' </summary>
   Public Property ComboListIndex(ByVal Key As String) As Integer
      Get
         Return CType(DirectCast(GetSubItemByKey(Key), ToolStripComboBox).SelectedIndex, Integer)
      End Get
      Set(ByVal Value As Integer)
         DirectCast(GetSubItemByKey(Key), ToolStripComboBox).SelectedIndex = Value
      End Set
   End Property

   Public Property ItemEnabled(ByVal Key As String) As Boolean
      Get
         Return CBool(GetSubItemByKey(Key).Enabled)
      End Get
      Set(ByVal Value As Boolean)
         GetSubItemByKey(Key).Enabled = Value
      End Set
   End Property

   ''' <summary>
   ''' Only ToolStripButton children are handled. For any other item, the getter returns the default
   ''' False and the setter does nothing.
   ''' </summary>
   Public Property ItemChecked(ByVal Key As String) As Boolean
      Get
         Dim tbt As ToolStripItem = GetSubItemByKey(Key)
         If TypeOf tbt Is ToolStripButton Then
            Return CType(DirectCast(tbt, ToolStripButton).Checked, Boolean)
         End If
      End Get
      Set(ByVal Value As Boolean)
         Dim tbt As ToolStripItem = GetSubItemByKey(Key)
         If TypeOf tbt Is ToolStripButton Then
            DirectCast(tbt, ToolStripButton).Checked = Value
         End If
      End Set
   End Property

   Public Property ItemVisible(ByVal Key As String) As Boolean
      Get
         Return CBool(GetSubItemByKey(Key).Visible)
      End Get
      Set(ByVal Value As Boolean)
         GetSubItemByKey(Key).Visible = Value
      End Set
   End Property

   Public Property ItemText(ByVal Key As String) As String
      Get
         Return (GetSubItemByKey(Key).Text)
      End Get
      Set(ByVal Value As String)
         GetSubItemByKey(Key).Text = Value
      End Set
   End Property

   Public Property ItemTooltip(ByVal Key As String) As String
      Get
         Return (GetSubItemByKey(Key).ToolTipText)
      End Get
      Set(ByVal Value As String)
         GetSubItemByKey(Key).ToolTipText = Value
      End Set
   End Property

   ''' <summary>
   ''' From here on, properties act on itm itself, so they need a wrapper built from an item rather
   ''' than from a Menubar.
   ''' </summary>
   Public Property Key() As String
      Get
         Return (Me.itm.Name)
      End Get
      Set(ByVal Value As String)
         Me.itm.Name = Value
      End Set
   End Property

   Public Property Text() As String
      Get
         Return (Me.itm.Text)
      End Get
      Set(ByVal Value As String)
         Me.itm.Text = Value
      End Set
   End Property

   Public Property TooltipText() As String
      Get
         Return (Me.itm.ToolTipText)
      End Get
      Set(ByVal Value As String)
         Me.itm.ToolTipText = Value
      End Set
   End Property

   Public Property Enabled() As Boolean
      Get
         Return (Me.itm.Enabled)
      End Get
      Set(ByVal Value As Boolean)
         Me.itm.Enabled = Value
      End Set
   End Property

   Public Property Visible() As Boolean
      Get
         Return (Me.itm.Visible)
      End Get
      Set(ByVal Value As Boolean)
         Me.itm.Visible = Value
      End Set
   End Property

   ''' <summary>
   ''' Unlike ItemChecked, this casts directly, so a wrapped item that is not a ToolStripButton
   ''' throws.
   ''' </summary>
   Public Property Checked() As Boolean
      Get
         Return (CType(Me.itm, ToolStripButton).Checked)
      End Get
      Set(ByVal Value As Boolean)
         CType(Me.itm, ToolStripButton).Checked = Value
      End Set
   End Property

   ''' <summary>
   ''' Fills the Menubar's MenuContext with this menu item's drop-down items without displaying it.
   ''' </summary>
   Public Sub MakeContext()
      Dim ct As ContextMenuStrip = Me.StripOwner.MenuContext
      ct.Items.AddRange(CType(Me.itm, ToolStripMenuItem).DropDownItems)
      ct = Nothing
   End Sub

   ''' <summary>
   ''' Adds the drop-down items the same way, then opens the strip at the mouse pointer's screen
   ''' position.
   ''' </summary>
   Public Sub Show()
      Dim ct As ContextMenuStrip = Me.StripOwner.MenuContext
      ct.Items.AddRange(CType(Me.itm, ToolStripMenuItem).DropDownItems)
      ct.Show(Cursor.Position)

      ct = Nothing
   End Sub

End Class
