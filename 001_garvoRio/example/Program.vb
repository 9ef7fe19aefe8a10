''' <summary>
''' Does the call collector's part for the Dnepr module, and no more: creates DneprTransfer, hands it
''' the settings and call databases as ADODB connections, picks the exchange, takes its events and
''' feeds it a call file as the exchange's serial line would (in two pieces, the cut inside a
''' record). With /setup it then opens the module's setup dialog.
''' Arguments: [ADO connection string] [call file] [/setup]
''' </summary>
Module Program

    Private Class HostEvents
        Implements abIPBXModule4.iPBXModuleEvents

        Public Sub AfterNewCall(ByVal CallID As Long) Implements abIPBXModule4.iPBXModuleEvents.AfterNewCall
            Console.WriteLine("AfterNewCall " & CallID)
        End Sub

        Public Sub AfterBillingComplete() Implements abIPBXModule4.iPBXModuleEvents.AfterBillingComplete
            Console.WriteLine("AfterBillingComplete")
        End Sub

        Public Sub AfterTransferComplete(ByVal BytesReceived As Integer, ByVal CallsStored As Integer) Implements abIPBXModule4.iPBXModuleEvents.AfterTransferComplete
            Console.WriteLine("AfterTransferComplete " & BytesReceived & " " & CallsStored)
        End Sub
    End Class

    <STAThread()> _
    Sub Main(ByVal args() As String)
        Dim files As String() = args.Where(Function(a) a <> "/setup").ToArray()
        Dim cs As String = If(files.Length > 0, files(0), _
            "Provider=SQLOLEDB;Data Source=127.0.0.1,1433;Initial Catalog=Obneren;User ID=sa;Password=StandIn#2026")
        Dim path As String = If(files.Length > 1, files(1), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.dnp"))

        Dim cn As New ADODB.Connection
        cn.Open(cs)

        Dim pbx As New garvoRio.DneprTransfer
        Dim events As abIPBXModule4.iPBXModuleEvents = New HostEvents
        pbx.Init(cn, AppDomain.CurrentDomain.BaseDirectory)
        pbx.SetActiveDatabase(cn)
        pbx.SetActivePBX(1)
        pbx.SetEventsModule(events)

        Dim text As String = IO.File.ReadAllText(path)
        Dim secondLine As Integer = text.IndexOf(vbLf) + 1
        Dim part1 As String = text.Substring(0, Math.Min(secondLine + 40, text.Length))
        Dim part2 As String = text.Substring(part1.Length)
        pbx.ParseData(part1)
        pbx.ParseData(part2)

        If args.Contains("/setup") Then pbx.ShowSetup()
        pbx.Destroy()
        cn.Close()
    End Sub

End Module
