' Stand-in for the currency rate web service that 010's CurrencyEdit asks for Import online (not to be had here).
' frmCurrencyEdit.FetchOnlineRate asks GET http://rate-exchange.appspot.com/currency?from=XXX&to=YYY and reads the
' answer as <to_currency><double>RATE</double></to_currency>. This program is an HTTP proxy on 127.0.0.1:PORT that
' answers that query from the rates it is given; any other pair or address gets 404.
'   RateService PORT FROM:TO=RATE ...     (PORT 0: a free port)
'   RateService PORT FILE                 (FILE: one FROM:TO=RATE a line)
' It prints "Listening on 127.0.0.1:PORT", then each request and its answer, and runs until Ctrl+C.
' Point a program at it with the proxy http://127.0.0.1:PORT (under Mono: the http_proxy environment variable).
Imports System.Globalization
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module Program
    Sub Main(ByVal args() As String)
        If args.Length < 2 Then
            Console.WriteLine("RateService PORT FROM:TO=RATE ... | RateService PORT FILE")
            Environment.Exit(1)
        End If
        Dim Rates As New Dictionary(Of String, Decimal)(StringComparer.OrdinalIgnoreCase)
        For Each arg As String In args.Skip(1)
            For Each line As String In If(arg.Contains("="), {arg}, File.ReadAllLines(arg))
                If line.Trim().Length = 0 Then Continue For
                Dim pair() As String = line.Split("="c)
                Rates(pair(0).Trim()) = Decimal.Parse(pair(1).Trim(), CultureInfo.InvariantCulture)
            Next
        Next
        Dim Listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        Listener.Start()
        Console.WriteLine("Listening on 127.0.0.1:{0}", CType(Listener.LocalEndpoint, IPEndPoint).Port)
        Do
            Using Client As TcpClient = Listener.AcceptTcpClient(), Stream As NetworkStream = Client.GetStream(), Reader As New StreamReader(Stream, Encoding.ASCII)
                ' The request line; a proxy gets the whole address: GET http://host/path?query HTTP/1.1
                Dim RequestLine As String = Reader.ReadLine()
                Do While Not String.IsNullOrEmpty(Reader.ReadLine())
                Loop
                Dim Status As String = "404 Not Found"
                Dim Body As String = "no rate"
                Dim Address As Uri = Nothing
                Dim Parts() As String = If(RequestLine, "").Split(" "c)
                If Parts.Length > 1 AndAlso Parts(0) = "GET" AndAlso Uri.TryCreate(Parts(1), UriKind.Absolute, Address) AndAlso
                   Address.Host = "rate-exchange.appspot.com" AndAlso Address.AbsolutePath = "/currency" Then
                    Dim Query = Address.Query.TrimStart("?"c).Split("&"c).Select(Function(p) p.Split("="c)).
                        Where(Function(p) p.Length = 2).ToDictionary(Function(p) p(0), Function(p) Uri.UnescapeDataString(p(1)))
                    Dim Rate As Decimal
                    If Query.ContainsKey("from") AndAlso Query.ContainsKey("to") AndAlso Rates.TryGetValue(Query("from") & ":" & Query("to"), Rate) Then
                        Status = "200 OK"
                        Body = "<to_currency><double>" & Rate.ToString(CultureInfo.InvariantCulture) & "</double></to_currency>"
                    End If
                End If
                Dim Reply() As Byte = Encoding.ASCII.GetBytes("HTTP/1.1 " & Status & vbCrLf & "Content-Type: text/xml" & vbCrLf &
                                                              "Content-Length: " & Body.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf & Body)
                Stream.Write(Reply, 0, Reply.Length)
                Console.WriteLine("{0} -> {1} {2}", RequestLine, Status, Body)
            End Using
        Loop
    End Sub
End Module
