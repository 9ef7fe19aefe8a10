' Stand-in for the call collectors that report to the collectors monitor (014): each collector named on the
' command line sends its heartbeat datagram (layout: CollectorInstance.ToDatagram) to 127.0.0.1:PORT every
' INTERVAL seconds, with "now" as its last call.
'   CollectorSender PORT INTERVAL NAME:DATASOURCE:SQL[:SILENTAFTER] ...
'   DATASOURCE, SQL: Open or Closed; SILENTAFTER: seconds after which that collector stops sending.
' It ends when every collector has gone silent (or with Ctrl+C).
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports QuataRo.Obneren.CollectorsMonitoring

Module Program
    Sub Main(ByVal args() As String)
        If args.Length < 3 Then
            Console.WriteLine("CollectorSender PORT INTERVAL NAME:DATASOURCE:SQL[:SILENTAFTER] ...")
            Environment.Exit(1)
        End If
        Dim Port As Integer = CInt(args(0))
        Dim Interval As Integer = CInt(args(1))
        Dim Started As Date = Date.Now
        Dim Collectors = args.Skip(2).Select(Function(a) a.Split(":"c)).ToList()
        Dim Clients = Collectors.Select(Function(c) New UdpClient()).ToList()
        Do
            Dim Sending As Integer = 0
            For i As Integer = 0 To Collectors.Count - 1
                Dim c() As String = Collectors(i)
                If c.Length > 3 AndAlso (Date.Now - Started).TotalSeconds >= CInt(c(3)) Then Continue For
                Dim Datagram As String = CollectorInstance.ToDatagram(c(0),
                    CType([Enum].Parse(GetType(CollectorInstance.EnumDataSourceConnectionState), c(1), True), CollectorInstance.EnumDataSourceConnectionState),
                    CType([Enum].Parse(GetType(CollectorInstance.EnumSQLConnectionState), c(2), True), CollectorInstance.EnumSQLConnectionState),
                    Date.Now)
                Dim Bytes() As Byte = Encoding.Default.GetBytes(Datagram)
                Clients(i).Send(Bytes, Bytes.Length, "127.0.0.1", Port)
                Console.WriteLine("{0:HH:mm:ss} sent {1}", Date.Now, Datagram)
                Sending += 1
            Next
            If Sending = 0 Then Exit Do
            Thread.Sleep(Interval * 1000)
        Loop
    End Sub
End Module
