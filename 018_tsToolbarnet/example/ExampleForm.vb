''' <summary>
''' Example host of the tsToolbarnet controls: a form with the Toolbar and the Menubar. It fills both
''' through their public calls, then runs their jobs once and lists every event it gets.
''' </summary>
Public Class ExampleForm
    Inherits Form

    Private WithEvents tb As New tsToolbarnet.Toolbar
    Private WithEvents mb As New tsToolbarnet.Menubar
    Private WithEvents tmrRun As New Timer With {.Interval = 500}
    Private lstEvents As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

    Public Sub New()
        Text = "tsToolbarnet example"
        ClientSize = New Size(560, 380)
        tb.Dock = DockStyle.Top
        mb.Dock = DockStyle.Top
        mb.Height = mb.ToolbarHeight
        Controls.Add(lstEvents)
        Controls.Add(tb)
        Controls.Add(mb)

        ' Toolbar: buttons, a separator and a combo, through its Add calls.
        tb.AddButton("NEW", "New")
        tb.AddButton("SAVE", "Save", Tooltip:="Save the record")
        tb.AddSeparator("SEP1")
        tb.AddButton("BOLD", "Bold")
        tb.AddCombo("ZOOM", "", tsToolbarnet.Toolbar.ComboBoxStyleEnum.DropDownList, "Zoom")
        tb.ComboItemAdd("ZOOM", "100%")
        tb.ComboItemAdd("ZOOM", "200%")
        tb.EventHandler = New ToolbarCallbacks(Me)

        ' Menubar: items go in through its live Items collection.
        Dim mnuFile As ToolStripMenuItem = DirectCast(mb.Items.Add("File"), ToolStripMenuItem)
        mnuFile.Name = "FILE"
        mnuFile.DropDownItems.Add("Open").Name = "OPEN"
        mnuFile.DropDownItems.Add("Exit").Name = "EXIT"
        Dim mnuEdit As ToolStripMenuItem = DirectCast(mb.Items.Add("Edit"), ToolStripMenuItem)
        mnuEdit.Name = "EDIT"
        mnuEdit.DropDownItems.Add("Copy").Name = "COPY"
        mnuEdit.DropDownItems.Add("Paste").Name = "PASTE"
        mb.Items.Add(New ToolStripButton("Lock") With {.Name = "LOCK"})
    End Sub

    Friend Sub Log(ByVal text As String)
        lstEvents.Items.Add(text)
        Console.WriteLine(text)
    End Sub

    Private Sub tb_ButtonClick(ByVal Key As String) Handles tb.ButtonClick
        Log("Toolbar ButtonClick " & Key)
    End Sub

    Private Sub tb_ButtonCheckChanged(ByVal Key As String) Handles tb.ButtonCheckChanged
        Log("Toolbar ButtonCheckChanged " & Key & " = " & tb.ButtonChecked(Key))
    End Sub

    Private Sub tb_SelectedIndexChanged(ByVal Key As String) Handles tb.SelectedIndexChanged
        Log("Toolbar SelectedIndexChanged " & Key & " = " & tb.ComboItem(Key, tb.ComboListIndex(Key)))
    End Sub

    Private Sub mb_ItemClick(ByVal Key As String) Handles mb.ItemClick
        Log("Menubar ItemClick " & Key)
        If Key = "EXIT" Then Close()
    End Sub

    Private Sub mb_ItemCheckChanged(ByVal Key As String) Handles mb.ItemCheckChanged
        Log("Menubar ItemCheckChanged " & Key & " = " & mb.ItemChecked(Key))
    End Sub

    Private Sub ExampleForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        tmrRun.Start()
    End Sub

    ''' <summary>
    ''' Runs the jobs once the form shows, as a user would: clicks, disable, check, combo choice,
    ''' menu queries, a menu click and the Edit menu popped up.
    ''' </summary>
    Private Sub tmrRun_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrRun.Tick
        tmrRun.Stop()
        Dim strip As ToolStrip = DirectCast(tb.Controls(0), ToolStrip)

        strip.Items("SAVE").PerformClick()
        tb.ButtonEnabled("SAVE") = False
        Log("Toolbar SAVE enabled = " & tb.ButtonEnabled("SAVE"))
        strip.Items("NEW").PerformClick()
        tb.ButtonChecked("BOLD") = True
        tb.ComboListIndex("ZOOM") = 1
        Log("Toolbar items: " & tb.ButtonsCount("") & ", first key " & tb.ButtonKey(0))

        Dim keys As New List(Of String)
        For i As Integer = 0 To mb.ItemsCount - 1
            keys.Add(mb.ItemKey(i) & "=" & mb.ItemText(mb.ItemKey(i)))
        Next
        Log("Menubar items: " & String.Join(", ", keys))
        Dim mnuFile As tsToolbarnet.MenuItem = mb.RootItem.ItemByKey("FILE")
        Log("Menubar FILE holds " & mnuFile.ItemsCount & ": " & mnuFile.ItemKey(0) & ", " & mnuFile.ItemKey(1))
        mb.ItemChecked("LOCK") = True
        DirectCast(mnuFile.GetItem, ToolStripMenuItem).DropDownItems("OPEN").PerformClick()
        mb.RootItem.ItemByKey("EDIT").Show()
        Log("Menubar EDIT popped up")
    End Sub

End Class

''' <summary>
''' The late-bound callback object the Toolbar calls by name.
''' </summary>
Public Class ToolbarCallbacks
    Private ReadOnly host As ExampleForm
    Public Sub New(ByVal host As ExampleForm)
        Me.host = host
    End Sub
    Public Sub ButtonClick(ByVal Key As String)
        host.Log("Callback ButtonClick " & Key)
    End Sub
    Public Sub ButtonCheckChanged(ByVal Key As String)
        host.Log("Callback ButtonCheckChanged " & Key)
    End Sub
    Public Sub ComboDropdown(ByVal Key As String)
    End Sub
    Public Sub SelectedIndexChanged(ByVal Key As String)
        host.Log("Callback SelectedIndexChanged " & Key)
    End Sub
    Public Sub MouseHoverItem(ByVal Key As String)
    End Sub
End Class
