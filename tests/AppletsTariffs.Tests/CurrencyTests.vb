Imports System.Reflection

''' <summary>
''' The currency page of 010 as the example host hosts it, against Obneren on the SQL Server stand-in
''' (127.0.0.1,1433, or OBNEREN_SQL_SERVER); a missing database is made from the schema steps. The page's toolbar stops
''' at its hidden captions, so the user works through the list's context menu.
''' </summary>
Public Class CurrencyTests
    Implements IDisposable

    Private Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("OBNEREN_SQL_SERVER"), "127.0.0.1,1433")
    Private Shared ReadOnly ConnectionString As String = "Data Source=" & Server & ";Initial Catalog=Obneren;User ID=sa;Password=StandIn#2026"
    Private ReadOnly Host As AppletHost.HostForm = AppletHost.HostForm.Create()
    Private ReadOnly Applet As Object
    Private ReadOnly Tag As String = Guid.NewGuid().ToString("N").Substring(0, 6)

    Public Sub New()
        EnsureDatabase(Server)
        Host.Settings.Options("ConnectionString") = ConnectionString
        Host.Show()
        Applet = Host.LoadApplet(GetType(tsAdmApplets.CurrencyEdit))
        ' Show stops at its hidden captions and says so in a message box, which the user closes.
        Assert.Same(Applet, Dismissing(Host, Function() Host.SelectKey("CurrencyEdit")))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
    End Sub

    Private Shared Function Scalar(ByVal sql As String, ByVal value As Object) As Object
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                cmd.Parameters.AddWithValue("@p0", value)
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Function Member(ByVal name As String) As Object
        Return Applet.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Applet)
    End Function

    Private ReadOnly Property List As BrightIdeasSoftware.ObjectListView
        Get
            Return DirectCast(Member("lstCurrencyNames"), BrightIdeasSoftware.ObjectListView)
        End Get
    End Property

    Private Function Listed(ByVal name As String) As Object
        Return List.Objects.Cast(Of Object).FirstOrDefault(Function(o) CStr(CallByName(o, "Name", CallType.Get)) = name)
    End Function

    <Fact>
    Public Sub Refresh_ListsTheCurrencies()
        Scalar("INSERT INTO CurrencyNames (Name, Description) VALUES (@p0, 'listed')", Tag)
        DirectCast(Member("mnuRefresh"), ToolStripItem).PerformClick()
        Assert.NotNull(Listed(Tag))
    End Sub

    <Fact>
    Public Sub Add_StoresANewCurrencyRenamedInPlace()
        DirectCast(Member("mnuAdd"), ToolStripItem).PerformClick()
        Assert.True(List.IsCellEditing)
        List.Controls.OfType(Of TextBox).Single().Text = Tag
        List.FinishCellEdit(False)
        Assert.NotNull(Listed(Tag))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM CurrencyNames WHERE Name = @p0", Tag)))
        ' A second one, its typed name cancelled with Escape, keeps its empty name.
        DirectCast(Member("mnuAdd"), ToolStripItem).PerformClick()
        List.Controls.OfType(Of TextBox).Single().Text = Tag & "x"
        List.FinishCellEdit(True)
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM CurrencyNames WHERE Name = @p0", Tag & "x")))
    End Sub

    <Fact>
    Public Sub SetMain_MarksTheSelectedCurrencyAsMain()
        Scalar("INSERT INTO CurrencyNames (Name, Description) VALUES (@p0, 'main')", Tag)
        DirectCast(Member("mnuRefresh"), ToolStripItem).PerformClick()
        List.SelectObject(Listed(Tag))
        DirectCast(Member("tsbSetMainCurrency"), ToolStripItem).PerformClick()
        Assert.Equal(Tag, CStr(Scalar("SELECT Name FROM CurrencyNames WHERE IsMain = 1 AND Name = @p0", Tag)))
        Assert.Equal(1, CInt(Scalar("SELECT COUNT(*) FROM CurrencyNames WHERE IsMain = @p0", 1)))
    End Sub

    ''' <summary>
    ''' The online import asks the rate service the code names, over HTTP; the service's stand-in (stubs/RateService),
    ''' started with the rate of this currency against the main one, answers it as the proxy, in the form the page reads.
    ''' </summary>
    <Fact>
    Public Sub ImportOnline_StoresTheRateTheServiceGives()
        Dim rateService As Process = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RateService.exe") & """ 0 " & Tag.Substring(0, 3) & ":EUR=0.9125") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim savedProxy = Net.WebRequest.DefaultWebProxy
        Try
            ' Its first line: "Listening on 127.0.0.1:PORT".
            Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", CInt(rateService.StandardOutput.ReadLine().Split(":"c).Last()))
            Scalar("UPDATE CurrencyNames SET IsMain = 0 INSERT INTO CurrencyNames (Name, IsMain) VALUES ('EUR', 1) INSERT INTO CurrencyNames (Name) VALUES (@p0)", Tag)
            DirectCast(Member("mnuRefresh"), ToolStripItem).PerformClick()
            List.SelectObject(Listed(Tag))
            DirectCast(Member("ImportOnlineToolStripMenuItem"), ToolStripItem).PerformClick()
        Finally
            Net.WebRequest.DefaultWebProxy = savedProxy
            rateService.Kill()
            rateService.Dispose()
        End Try
        Assert.Equal(0.9125D, CDec(Scalar("SELECT r.Rate FROM CurrencyRates r JOIN CurrencyNames c ON c.ID = r.CurrencyID WHERE c.Name = @p0", Tag)))
    End Sub

End Class
