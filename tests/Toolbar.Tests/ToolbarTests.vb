''' <summary>
''' The jobs of the tsToolbarnet controls, each on a shown form as a host sites them.
''' </summary>
Public Class ToolbarTests

    Private Shared Function Host(ByVal ctl As Control) As Form
        Dim f As New Form
        ctl.Dock = DockStyle.Top
        f.Controls.Add(ctl)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Private Shared Function Strip(ByVal tb As tsToolbarnet.Toolbar) As ToolStrip
        Return DirectCast(tb.Controls(0), ToolStrip)
    End Function

    <Fact>
    Public Sub Toolbar_AddedItemsRaiseClickCheckAndSelectionEvents()
        Dim tb As New tsToolbarnet.Toolbar
        Dim got As New List(Of String)
        AddHandler tb.ButtonClick, Sub(k) got.Add("click " & k)
        AddHandler tb.ButtonCheckChanged, Sub(k) got.Add("check " & k)
        AddHandler tb.SelectedIndexChanged, Sub(k) got.Add("index " & k)
        Using f As Form = Host(tb)
            Assert.Equal(0, tb.AddButton("NEW", "New"))
            tb.AddSeparator("SEP")
            tb.AddButton("BOLD", "Bold")
            Assert.Equal(3, tb.AddCombo("ZOOM", "", tsToolbarnet.Toolbar.ComboBoxStyleEnum.DropDownList))
            tb.ComboItemAdd("ZOOM", "100%")
            tb.ComboItemAdd("ZOOM", "200%")

            Strip(tb).Items("NEW").PerformClick()
            tb.ButtonChecked("BOLD") = True
            tb.ComboListIndex("ZOOM") = 1
            tb.ButtonEnabled("NEW") = False

            Assert.Equal({"click NEW", "check BOLD", "index ZOOM"}, got)
            Assert.True(tb.ButtonChecked("BOLD"))
            Assert.False(tb.ButtonEnabled("NEW"))
            Assert.Equal("200%", tb.ComboItem("ZOOM", tb.ComboListIndex("ZOOM")))
            Assert.Equal(4, tb.ButtonsCount(""))
            Assert.Equal("BOLD", tb.ButtonKey(2))
            Assert.Equal("New", tb.ButtonTooltip("NEW"))
            ' The colour properties hand OLE colours back as Integers; a system colour has the high bit set. (Mono has
            ' no OLE colours, so the conversion is called on its own.)
            Dim toSigned = GetType(tsToolbarnet.Toolbar).Assembly.GetType("tsToolbarnet.AxFocusHost").GetMethod("ToSignedInt", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
            Assert.Equal(&H8000000F, toSigned.Invoke(Nothing, {&H8000000FUI}))
        End Using
    End Sub

    Public Class Callbacks
        Public Clicked As String
        Public Sub ButtonClick(ByVal Key As String)
            Clicked = Key
        End Sub
    End Class

    <Fact>
    Public Sub Toolbar_CallbackObjectGetsTheClickAfterTheHandlerReturns()
        Dim tb As New tsToolbarnet.Toolbar
        Dim cb As New Callbacks
        Using f As Form = Host(tb)
            tb.AddButton("SAVE", "Save")
            tb.EventHandler = cb
            Strip(tb).Items("SAVE").PerformClick()
            Assert.Null(cb.Clicked)
            Dim until As Date = Now.AddSeconds(5)
            Do While cb.Clicked Is Nothing AndAlso Now < until
                Application.DoEvents()
                Threading.Thread.Sleep(10)
            Loop
            Assert.Equal("SAVE", cb.Clicked)
        End Using
    End Sub

    Private Shared Function FillMenu(ByVal mb As tsToolbarnet.Menubar) As ToolStripMenuItem
        Dim mnuFile As ToolStripMenuItem = DirectCast(mb.Items.Add("File"), ToolStripMenuItem)
        mnuFile.Name = "FILE"
        mnuFile.DropDownItems.Add("Open").Name = "OPEN"
        mnuFile.DropDownItems.Add("Exit").Name = "EXIT"
        mb.Items.Add(New ToolStripButton("Lock") With {.Name = "LOCK"})
        Return mnuFile
    End Function

    <Fact>
    Public Sub Menubar_AnswersQueriesAndRaisesItemClickAndCheck()
        Dim mb As New tsToolbarnet.Menubar
        Dim got As New List(Of String)
        AddHandler mb.ItemClick, Sub(k) got.Add("click " & k)
        AddHandler mb.ItemCheckChanged, Sub(k) got.Add("check " & k)
        Using f As Form = Host(mb)
            Dim mnuFile As ToolStripMenuItem = FillMenu(mb)

            Assert.Equal(2, mb.ItemsCount)
            Assert.Equal("LOCK", mb.ItemKey(1))
            Assert.Equal("File", mb.ItemText("FILE"))
            Dim fileItem As tsToolbarnet.MenuItem = mb.RootItem.ItemByKey("FILE")
            Assert.Equal(2, fileItem.ItemsCount)
            Assert.Equal("EXIT", fileItem.ItemKey(1))

            mnuFile.DropDownItems("OPEN").PerformClick()
            mb.ItemChecked("LOCK") = True
            Assert.Equal({"click OPEN", "check LOCK"}, got)
        End Using
    End Sub

    <Fact>
    Public Sub MenuItem_ShowPopsUpTheSubItemsAndTheirClicksStillArrive()
        Dim mb As New tsToolbarnet.Menubar
        Dim got As New List(Of String)
        AddHandler mb.ItemClick, Sub(k) got.Add(k)
        Using f As Form = Host(mb)
            Dim openItem As ToolStripItem = FillMenu(mb).DropDownItems("OPEN")

            mb.RootItem.ItemByKey("FILE").Show()
            Application.DoEvents()

            Assert.IsType(Of ContextMenuStrip)(openItem.Owner)
            Assert.True(openItem.Owner.Visible)
            openItem.PerformClick()
            Assert.Equal({"OPEN"}, got)
            openItem.Owner.Hide()
        End Using
    End Sub

End Class
