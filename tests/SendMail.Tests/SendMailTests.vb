Imports System.IO
Imports System.Net
Imports System.Web.Script.Serialization
Imports QuataRo.Obneren.SendMail

' Runs the built mailer as the user would, with a mailer file pointing at the SMTP test server
' (maildev, started by .ci/services/smtp.sh), and reads what the server received through its REST API.
Public Class SendMailTests
    Implements IDisposable

    Private ReadOnly SmtpPort As Integer = CInt(If(Environment.GetEnvironmentVariable("SMTP_TEST_PORT"), "2525"))
    Private ReadOnly WebPort As Integer = CInt(If(Environment.GetEnvironmentVariable("SMTP_TEST_WEB_PORT"), "2580"))
    Private ReadOnly ConfigFile As String = Path.Combine(AppPaths.GetDataFolder(), "mailer.xml")
    Private ReadOnly SavedConfig As String

    Public Sub New()
        ' The mailer file sits in a fixed folder: keep the user's and restore it afterwards.
        If File.Exists(ConfigFile) Then SavedConfig = File.ReadAllText(ConfigFile)
        Dim Config As New MailerConfiguration With {.SmtpServer = "127.0.0.1", .SmtpPort = SmtpPort,
            .ToAddress = "admin-" & Guid.NewGuid.ToString("N") & "@example.com",
            .MessageTemplate = "Report:" & vbLf & "{0}" & vbLf & "End"}
        Config.ToFile("mailer")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If SavedConfig Is Nothing Then File.Delete(ConfigFile) Else File.WriteAllText(ConfigFile, SavedConfig)
    End Sub

    Private Function RunMailer(ParamArray Args() As String) As Tuple(Of Integer, String)
        Dim Exe As String = GetType(MailerConfiguration).Assembly.Location
        Dim Quoted As String = String.Join(" ", Args.Select(Function(a) """" & a & """"))
        Dim Info As New ProcessStartInfo("mono", """" & Exe & """ " & Quoted) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        If Type.GetType("Mono.Runtime") Is Nothing Then Info = New ProcessStartInfo(Exe, Quoted) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(Info)
            Dim Output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return Tuple.Create(p.ExitCode, Output.Trim())
        End Using
    End Function

    Private Function Received(Subject As String) As Dictionary(Of String, Object)
        Using Client As New WebClient
            Dim Json As String = Client.DownloadString(String.Format("http://127.0.0.1:{0}/email", WebPort))
            Dim Mails = New JavaScriptSerializer().Deserialize(Of List(Of Dictionary(Of String, Object)))(Json)
            Return Mails.SingleOrDefault(Function(m) CStr(m("subject")) = Subject)
        End Using
    End Function

    Private Shared Function Recipient(Mail As Dictionary(Of String, Object)) As String
        Return CStr(DirectCast(DirectCast(Mail("to"), ArrayList)(0), Dictionary(Of String, Object))("address"))
    End Function

    Private Sub AssertLogged(ConsoleLine As String, Expected As String)
        Assert.Contains(Expected, ConsoleLine)
        Assert.Contains(ConsoleLine, File.ReadAllText(Path.Combine(AppPaths.GetDataFolder(), "mailer.log")))
    End Sub

    <Fact>
    Public Sub SendsMailWithFilledTemplateAndAttachment()
        Dim Subject As String = "Job " & Guid.NewGuid.ToString("N")
        Dim Attachment As String = Path.Combine(Path.GetTempPath(), "sendmail-report.txt")
        File.WriteAllText(Attachment, "attached text")
        Dim Result = RunMailer("/mailto", "bob@example.com", "/subject", Subject, "/message", "line1<CR>line2", "/attach", Attachment)
        Assert.Equal(0, Result.Item1)
        AssertLogged(Result.Item2, "Email was sent to bob@example.com")
        Dim Mail = Received(Subject)
        Assert.NotNull(Mail)
        Assert.Equal("bob@example.com", Recipient(Mail))
        Assert.Equal("Report:" & vbLf & "line1" & vbLf & "line2" & vbLf & "End", CStr(Mail("text")).TrimEnd())
        Dim Attached = DirectCast(DirectCast(Mail("attachments"), ArrayList)(0), Dictionary(Of String, Object))
        Assert.Equal("sendmail-report.txt", CStr(Attached("fileName")))
        Assert.Equal(13, CInt(Attached("length")))
    End Sub

    <Fact>
    Public Sub SwitchesIgnoreCaseAndMissingValuesKeepTheFileDefaults()
        ' No /mailto: the file's recipient; /MESSAGE last with no value: the template stays unfilled.
        Dim Subject As String = "Lookup " & Guid.NewGuid.ToString("N")
        Dim Result = RunMailer("/SUBJECT", Subject, "/Message")
        Assert.Equal(0, Result.Item1)
        Dim Mail = Received(Subject)
        Assert.NotNull(Mail)
        Assert.StartsWith("admin-", Recipient(Mail))
        Assert.Equal("Report:" & vbLf & "{0}" & vbLf & "End", CStr(Mail("text")).TrimEnd())
    End Sub

    <Fact>
    Public Sub InvalidAddressIsLoggedAndExitsOneAndMissingFileGetsDefaults()
        File.Delete(ConfigFile)
        Dim Result = RunMailer("/mailto", "not-an-address")
        Assert.Equal(1, Result.Item1)
        AssertLogged(Result.Item2, "Invalid email format: not-an-address")
        Assert.Equal("localhost", MailerConfiguration.FromFile("mailer").SmtpServer)
    End Sub

    <Fact>
    Public Sub UnreachableServerIsLoggedAndExitsOne()
        Dim Config = MailerConfiguration.FromFile("mailer")
        Config.SmtpPort = 1
        Config.ToFile("mailer")
        Dim Result = RunMailer("/mailto", "bob@example.com")
        Assert.Equal(1, Result.Item1)
        AssertLogged(Result.Item2.Split(ChrW(10))(0), "Error sending email to bob@example.com")
    End Sub
End Class
