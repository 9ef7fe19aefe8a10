''' <summary>
''' The equipment and provider applets of 010 as the example host drives them, against Obneren on
''' the SQL Server stand-in (127.0.0.1,1433, or OBNEREN_SQL_SERVER). A missing database is made from the schema steps.
''' </summary>
Public Class EquipmentTests

    Private Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("OBNEREN_SQL_SERVER"), "127.0.0.1,1433")
    Private Shared ReadOnly ConnectionString As String = "Data Source=" & Server & ";Initial Catalog=Obneren;User ID=sa;Password=StandIn#2026"

    ''' <summary>
    ''' Runs the dialog on its own UI thread; user() plays the user's part on the first window that opens.
    ''' </summary>
    Private Shared Function RunDialog(Of T)(ByVal show As Func(Of T), ByVal user As Action(Of Form)) As T
        Dim result As T = Nothing
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(
            Sub()
                Try
                    Dim timer As New Timer With {.Interval = 200}
                    AddHandler timer.Tick,
                        Sub()
                            If Application.OpenForms.Count = 0 Then Return
                            timer.Stop()
                            user(Application.OpenForms(0))
                        End Sub
                    timer.Start()
                    result = show()
                    timer.Dispose()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        Assert.True(ui.Join(60000), "the dialog did not close")
        If failure IsNot Nothing Then Throw New Exception("dialog failed", failure)
        Return result
    End Function

    <Fact>
    Public Sub ChoosePBXDialog_ReturnsThePbxsPicked()
        EnsureDatabase(Server)
        Dim tag As String = Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim pbxId As Integer
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Dim nodeId As Integer = Insert(cn, "INSERT INTO Nodes (Name) VALUES (@p0)", "Node " & tag)
            Insert(cn, "INSERT INTO PBX (NodeID, Name) VALUES (@p0, @p1)", nodeId, "Alpha " & tag)
            pbxId = Insert(cn, "INSERT INTO PBX (NodeID, Name) VALUES (@p0, @p1)", nodeId, "Beta " & tag)
        End Using

        Dim dialog As New tsAdmApplets.ChoosePBXDialog
        dialog.InitObnerenLanguage()
        Dim picked As Boolean = RunDialog(
            Function() dialog.ShowDialog(ConnectionString),
            Sub(form)
                Dim picker = DirectCast(form, QuataRo.Dialogs.Obneren.frmSelectActivePBX)
                For Each item As BrightIdeasSoftware.OLVListItem In picker.lstEquipment.Items
                    If item.Text.Contains("Beta " & tag) Then picker.lstEquipment.SelectObject(item.RowObject)
                Next
                picker.cmdOK.PerformClick()
            End Sub)

        Assert.True(picked)
        Assert.Equal({pbxId}, dialog.GetItems())
        Assert.NotEqual(String.Empty, dialog.PBXListConfiguration)
    End Sub

    ''' <summary>
    ''' The prefixes page reads its connection string from the host's option "Prefixes*" (its own key pattern). Its
    ''' refresh (toolbar key PREFIX_REFRESH; Show stops at its hidden captions before its own) reads the providers over
    ''' that connection, then stops at the hidden "no provider" text.
    ''' </summary>
    <Fact>
    Public Sub PrefixEdit_RefreshReadsTheProviders()
        EnsureDatabase(Server)
        Dim name As String = "Provider " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim providerId As Integer
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            providerId = Insert(cn, "INSERT INTO Providers (Name) VALUES (@p0)", name)
        End Using
        Dim host As AppletHost.HostForm = HostOn(Server)
        host.Show()
        Try
            Dim applet As Object = host.LoadApplet(GetType(tsAdmApplets.PrefixEdit))
            Assert.Same(applet, Dismissing(host, Function() host.SelectKey("Prefixes_1")))
            host.PressButton("PREFIX_REFRESH")
            Dim providers = DirectCast(applet.GetType().GetField("CountryCodes", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(applet), Dictionary(Of Integer, String))
            Assert.Equal(name, providers(providerId))
        Finally
            host.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The nodes pages' store: a node is added, read back by its ID, renamed and deleted through the procedures'
    ''' own parameter names.
    ''' </summary>
    <Fact>
    Public Sub NodeRepository_AddsReadsRenamesAndDeletesANode()
        EnsureDatabase(Server)
        Dim name As String = "Node " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim repository As Type = GetType(tsAdmApplets.PrefixEdit).Assembly.GetType("tsAdmApplets.NodeRepository")
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Dim nodes As Object = Activator.CreateInstance(repository, cn)
            Dim Run As Func(Of String, Object(), Object) = Function(method, args) repository.GetMethod(method).Invoke(nodes, args)
            Dim NodeName As Func(Of Integer, Object) = Function(id)
                                                           Dim node As Object = Run("GetNodeById", {id})
                                                           Return node.GetType().GetProperty("Name").GetValue(node)
                                                       End Function
            Dim nodeId As Integer = CInt(Run("CreateNode", {name, "Rack 1"}))
            Assert.Equal(name, NodeName(nodeId))
            Assert.Equal(1, CInt(Run("UpdateNodeFields", {nodeId, name & " renamed", Nothing})))
            Assert.Equal(name & " renamed", NodeName(nodeId))
            Assert.True(CBool(Run("DeleteNodeById", {nodeId})))
            Assert.Null(Run("GetNodeById", {nodeId}))
        End Using
    End Sub

    ''' <summary>A letter of the user's code page typed into the provider page's name box stays that letter.</summary>
    <Fact>
    Public Sub ProviderEdit_NameBoxKeepsALetterOfTheUsersCodePage()
        Dim culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ru-RU")
        Try
            Using page As New tsAdmApplets.ProviderEdit
                Dim typed As New KeyPressEventArgs(ChrW(&H416))
                GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(page.Controls.Find("txtName", True).Single(), {typed})
                Assert.Equal(ChrW(&H416), typed.KeyChar)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

End Class
