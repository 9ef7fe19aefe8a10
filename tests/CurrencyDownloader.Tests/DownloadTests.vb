
''' <summary>
''' Runs the downloader (ObnerenCurrencyDownloader.exe) as a user does, against the SQL Server
''' stand-in on 127.0.0.1,1433 and pages served by this test on 127.0.0.1.
''' </summary>
Public Class DownloadTests
    Implements IDisposable

    Private Const Server As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=StandIn#2026"
    ' Each test has a database of its own, so a session of the one before can't hold it.
    Private ReadOnly Database As String = "CurrencyDownloaderTest" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly ConnStr As String = Server & ";Initial Catalog=" & Database
    Private ReadOnly BinDir As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly WorkDir As String = Path.Combine(Path.GetTempPath(), "currency-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Listener As New HttpListener()
    Private ReadOnly Port As Integer = 18000 + New Random().Next(1000)

    Private ReadOnly Pages As New Dictionary(Of String, String) From {
        {"/usd.html", "<html><table><tr><td>EUR</td><td class=""rate"">30,10</td></tr>" &
                      "<tr><td>USD</td><td class=""rate"">27,4512</td></tr></table></html>"},
        {"/eur.txt", "rates: GBP=3500.00 EUR=2950.75"}}

    Public Sub New()
        Directory.CreateDirectory(WorkDir)
        Listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", Port))
        Listener.Start()
        Dim t As New Threading.Thread(AddressOf Serve) With {.IsBackground = True}
        t.Start()

        ' A fresh database with the schema step of the currencies and three currencies.
        Using cn As New SqlConnection(Server & ";Initial Catalog=master")
            cn.Open()
            Exec(cn, "CREATE DATABASE " & Database)
        End Using
        Dim step003 As String = Path.Combine(BinDir, "..", "..", "..", "..", "Database", "Obneren", "003_currency.sql")
        Using cn As New SqlConnection(ConnStr)
            cn.Open()
            For Each batch In Text.RegularExpressions.Regex.Split(File.ReadAllText(step003), "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline)
                If batch.Trim().Length > 0 Then Exec(cn, batch)
            Next
            For Each code In {"USD", "EUR", "GBP"}
                Using cmd As New SqlCommand("INSERT INTO CurrencyNames (Name, Description) VALUES (@name, @name)", cn)
                    cmd.Parameters.AddWithValue("@name", code)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Private Shared Sub Exec(ByVal cn As SqlConnection, ByVal sql As String)
        Using cmd As New SqlCommand(sql, cn)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub Serve()
        While Listener.IsListening
            Dim ctx As HttpListenerContext
            Try
                ctx = Listener.GetContext()
            Catch
                Return
            End Try
            Dim page As String = Nothing
            If Pages.TryGetValue(ctx.Request.Url.AbsolutePath, page) Then
                Dim body = Text.Encoding.UTF8.GetBytes(page)
                ctx.Response.ContentType = "text/html; charset=utf-8"
                ctx.Response.OutputStream.Write(body, 0, body.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
            ctx.Response.Close()
        End While
    End Sub

    Private Function Item(ByVal code As String, ByVal page As String, ByVal keys As String, ByVal regex As String,
                          ByVal decimalChar As String, ByVal factor As String) As String
        Dim k = keys.Split("|"c)
        Return String.Format("<CurrencyItem><Url>http://127.0.0.1:{0}{1}</Url><CurrencyCode>{2}</CurrencyCode>" &
                             "<Startkey1>{3}</Startkey1><Startkey2>{4}</Startkey2><RegExMatch>{5}</RegExMatch>" &
                             "<EndKey>{6}</EndKey><FloatingPointChar>{7}</FloatingPointChar><Factor>{8}</Factor></CurrencyItem>",
                             Port, page, code, System.Security.SecurityElement.Escape(k(0)), System.Security.SecurityElement.Escape(k(1)),
                             System.Security.SecurityElement.Escape(regex), System.Security.SecurityElement.Escape(k(2)), decimalChar, factor)
    End Function

    Private Function WriteConfig(ByVal ParamArray items() As String) As String
        Dim file As String = Path.Combine(WorkDir, "currency.xml")
        IO.File.WriteAllText(file, "<?xml version=""1.0"" encoding=""utf-8""?><Settings><UseProxy>false</UseProxy><Elements>" &
                             String.Join("", items) & "</Elements></Settings>")
        Return file
    End Function

    ''' <summary>Runs the program with the arguments and returns what it logged.</summary>
    Private Function Run(ByVal ParamArray args() As String) As String
        Dim log As String = Path.Combine(BinDir, "CurrencyDownloader.log")
        If File.Exists(log) Then File.Delete(log)
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(BinDir, "ObnerenCurrencyDownloader.exe") & """ " &
                                        String.Join(" ", args.Select(Function(a) """" & a & """"))) With {.UseShellExecute = False}
        Using p = Process.Start(psi)
            Assert.True(p.WaitForExit(60000), "the downloader did not end")
        End Using
        Return If(File.Exists(log), File.ReadAllText(log), "")
    End Function

    Private Function StoredRates() As Dictionary(Of String, Decimal)
        Dim rates As New Dictionary(Of String, Decimal)
        Using cn As New SqlConnection(ConnStr)
            cn.Open()
            Using cmd As New SqlCommand("SELECT n.Name, r.Rate, r.RateDate FROM CurrencyRates r INNER JOIN CurrencyNames n ON n.ID = r.CurrencyID", cn)
                Using rd = cmd.ExecuteReader()
                    While rd.Read()
                        Assert.Equal(Date.Today, rd.GetDateTime(2))
                        rates.Add(rd.GetString(0), rd.GetDecimal(1))
                    End While
                End Using
            End Using
        End Using
        Return rates
    End Function

    <Fact>
    Public Sub DownloadsRatesByKeysAndByRegexAndStoresThemForToday()
        Dim config = WriteConfig(Item("USD", "/usd.html", "USD|<td class=""rate"">|</td>", "", ",", "1"),
                                 Item("EUR", "/eur.txt", "rates||", "(?<=EUR=)[0-9]+\.[0-9]+", ".", "0.01"))
        Dim log = Run(config, "/sqlnet", ConnStr)

        Dim rates = StoredRates()
        Assert.Equal(2, rates.Count)
        Assert.Equal(27.4512D, rates("USD"))
        Assert.Equal(29.5075D, rates("EUR"))
        Assert.Contains("Updating the rates of 2 currencies.", log)
    End Sub

    <Fact>
    Public Sub PageThatCannotBeLoadedIsLoggedAndTheOthersAreStored()
        Dim config = WriteConfig(Item("GBP", "/missing.html", "GBP||<", "", ".", "1"),
                                 Item("EUR", "/eur.txt", "rates||", "(?<=EUR=)[0-9]+\.[0-9]+", ".", "0.01"))
        Dim log = Run(config, "/sqlnet", ConnStr)

        Assert.Contains(String.Format("Cannot load the page http://127.0.0.1:{0}/missing.html", Port), log)
        Dim rates = StoredRates()
        Assert.Equal(29.5075D, rates("EUR"))
        Assert.False(rates.ContainsKey("GBP"))
    End Sub

    <Fact>
    Public Sub MissingConfigurationFileIsLoggedAndNothingIsStored()
        Dim missing = Path.Combine(WorkDir, "none.xml")
        Dim log = Run(missing, "/sqlnet", ConnStr)

        Assert.Contains("Configuration file not found: " & missing, log)
        Assert.Empty(StoredRates())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
        Directory.Delete(WorkDir, True)
    End Sub

End Class
