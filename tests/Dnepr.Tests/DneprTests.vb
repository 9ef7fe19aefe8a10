''' <summary>
''' 001's job: DneprTransfer hosted as the example (and the call collector) hosts it, storing the
''' Dnepr exchange's records through ab_addcall in Obneren on the SQL Server stand-in
''' (127.0.0.1,1433, or OBNEREN_SQL_SERVER). A missing database is made from the schema steps.
''' </summary>
Public Class DneprTests

    Private Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("OBNEREN_SQL_SERVER"), "127.0.0.1,1433")
    Private Const Login As String = ";User ID=sa;Password=StandIn#2026"
    Private Shared ReadOnly RepoRoot As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."))

    Private Class Recorder
        Implements abIPBXModule4.iPBXModuleEvents
        Public ReadOnly NewCalls As New List(Of Long)
        Public ReadOnly CallsReported As New List(Of Integer)
        Public Sub AfterNewCall(ByVal CallID As Long) Implements abIPBXModule4.iPBXModuleEvents.AfterNewCall
            NewCalls.Add(CallID)
        End Sub
        Public Sub AfterBillingComplete() Implements abIPBXModule4.iPBXModuleEvents.AfterBillingComplete
        End Sub
        Public Sub AfterTransferComplete(ByVal BytesReceived As Integer, ByVal CallsStored As Integer) Implements abIPBXModule4.iPBXModuleEvents.AfterTransferComplete
            CallsReported.Add(CallsStored)
        End Sub
    End Class

    ''' <summary>
    ''' The host's part: Init, SetActiveDatabase with an ADODB connection, SetActivePBX (an exchange
    ''' of this test's own), SetEventsModule.
    ''' </summary>
    Private Shared Function Host(ByVal events As Recorder, ByRef pbxId As Integer) As garvoRio.DneprTransfer
        EnsureDatabase(Server)
        Dim cn As New ADODB.Connection
        cn.Open("Provider=SQLOLEDB;Data Source=" & Server & ";Initial Catalog=Obneren" & Login)
        pbxId = New Random().Next(100000, 999999)
        Dim pbx As New garvoRio.DneprTransfer
        pbx.Init(cn, AppDomain.CurrentDomain.BaseDirectory)
        pbx.SetActiveDatabase(cn)
        pbx.SetActivePBX(pbxId)
        pbx.SetEventsModule(events)
        Return pbx
    End Function

    Private Shared Function StoredCalls(ByVal pbxId As Integer) As List(Of Object())
        Dim rows As New List(Of Object())
        Using cn As New SqlConnection("Data Source=" & Server & ";Initial Catalog=Obneren" & Login)
            cn.Open()
            Using cmd As New SqlCommand("SELECT CallID, RecType, CLID, Originator, Terminator, Dialnumber, CallDate, CallTime, CallDuration, RingTime, NoAnswerReasonID, Cost FROM Calls WHERE PBXID = @PBXID ORDER BY CallID", cn)
                cmd.Parameters.AddWithValue("@PBXID", pbxId)
                Using r = cmd.ExecuteReader()
                    Do While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        rows.Add(row)
                    Loop
                End Using
            End Using
        End Using
        Return rows
    End Function

    Private Shared Function Tm(ByVal seconds As Integer) As Date
        Return New Date(1899, 12, 30).AddSeconds(seconds)
    End Function

    <Fact>
    Public Sub StoresTheCallFileThroughAbAddcallAndReportsEachCall()
        Dim events As New Recorder, pbxId As Integer
        Dim pbx = Host(events, pbxId)
        Dim text As String = File.ReadAllText(Path.Combine(RepoRoot, "001_garvoRio", "example", "sample.dnp"))
        Dim cut As Integer = text.IndexOf(vbLf) + 41
        pbx.ParseData(text.Substring(0, cut))
        pbx.ParseData(text.Substring(cut))

        Dim rows = StoredCalls(pbxId)
        Assert.Equal(rows.Select(Function(r) CLng(r(0))), events.NewCalls)
        Dim day As New Date(2026, 12, 14)
        ' RecType, CLID, Originator, Terminator, Dialnumber, CallDate, CallTime, CallDuration, RingTime, NoAnswerReasonID,
        ' Cost (not sent: ab_addcall's default 0)
        Assert.Equal(New Object() {2, "2401517", "L023005", "L014001", "0442223344", day, Tm(33330), Tm(125), Tm(15), 0, 0D}, rows(0).Skip(1))
        Assert.Equal(New Object() {2, "", "2401518", "L035003", "0675551212", day, Tm(33605), Tm(60), Tm(5), 0, 0D}, rows(1).Skip(1))
        Assert.Equal(New Object() {3, "0501234567", "L004004", "2401519", "", day, Tm(36131), Tm(0), Tm(30), 3, 0D}, rows(2).Skip(1))
        Assert.Equal(New Object() {2, "", "2401520", "2401521", "", day, Tm(38700), Tm(180), Tm(20), 0, 0D}, rows(3).Skip(1))
        Assert.Equal(4, rows.Count)
    End Sub

    ''' <summary>
    ''' A line whose talk time is not a number is skipped, the lines around it are stored once, and the host is told
    ''' how many calls each block stored. A record on route 0 after one on route 4 keeps none of its numbers.
    ''' </summary>
    <Fact>
    Public Sub ALineThatCannotBeReadIsSkippedAndEachCallIsStoredOnce()
        Dim events As New Recorder, pbxId As Integer
        Dim pbx = Host(events, pbxId)
        Dim lines() As String = File.ReadAllLines(Path.Combine(RepoRoot, "001_garvoRio", "example", "sample.dnp"))
        Dim unreadable As String = lines(2).Replace(" 65 60 0 3 ", " 65 6x 0 3 ")
        Dim route0 As String = lines(2).Replace(" 65 60 0 3 ", " 65 60 0 0 ")
        pbx.ParseData(lines(1) & vbLf & unreadable & vbLf & route0 & vbLf)
        pbx.ParseData(lines(3) & vbLf)

        Dim rows = StoredCalls(pbxId)
        Assert.Equal(3, rows.Count)
        Assert.Equal(New Object() {"", "", "", ""}, rows(1).Skip(2).Take(4))
        Assert.Equal({2, 1}, events.CallsReported)
    End Sub

    ''' <summary>A call the database does not take (its connection is gone) is not counted, and its error is kept.</summary>
    <Fact>
    Public Sub ACallTheDatabaseRefusesIsNotCountedAndItsErrorIsKept()
        Dim events As New Recorder, pbxId As Integer
        Dim pbx = Host(events, pbxId)
        Dim cn As New ADODB.Connection
        cn.Open("Provider=SQLOLEDB;Data Source=" & Server & ";Initial Catalog=Obneren" & Login)
        pbx.SetActiveDatabase(cn)
        cn.Close()
        pbx.ParseData(File.ReadAllLines(Path.Combine(RepoRoot, "001_garvoRio", "example", "sample.dnp"))(1) & vbLf)

        Assert.Equal({0}, events.CallsReported)
        Assert.False(String.IsNullOrEmpty(pbx.LastErrorDescription))
    End Sub

    <Fact>
    Public Sub ShowSetupOpensTheSetupDialog()
        Dim shown As String = Nothing
        Dim closer As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler closer.Tick, Sub()
                                    For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).ToList()
                                        shown = f.GetType().Name
                                        f.Close()
                                    Next
                                End Sub
        closer.Start()
        Call New garvoRio.DneprTransfer().ShowSetup()
        closer.Stop()
        Assert.Equal("frmDneprSetup", shown)
    End Sub

End Class
