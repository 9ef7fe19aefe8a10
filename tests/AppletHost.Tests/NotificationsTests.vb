Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Web.Script.Serialization
Imports QuataRo.Obneren.SendMail

' The tests open windows and close the other open ones: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The notifications page as the example host hosts it: the host routes its tree key and toolbar key to it, the page
' saves the mail settings, and 006's mailer sends with them to the SMTP test server that takes mail only with the
' right login (.ci/services/smtp-auth.sh).
Public Class NotificationsTests
    Implements IDisposable

    Private ReadOnly SmtpPort As Integer = CInt(If(Environment.GetEnvironmentVariable("SMTP_AUTH_TEST_PORT"), "2526"))
    Private ReadOnly WebPort As Integer = CInt(If(Environment.GetEnvironmentVariable("SMTP_AUTH_TEST_WEB_PORT"), "2581"))
    Private ReadOnly User As String = If(Environment.GetEnvironmentVariable("SMTP_AUTH_TEST_USER"), "notify")
    Private ReadOnly Password As String = If(Environment.GetEnvironmentVariable("SMTP_AUTH_TEST_PASS"), "Notify#2026")
    Private ReadOnly ConfigFile As String = Path.Combine(AppPaths.GetDataFolder(), "mailer.xml")
    Private ReadOnly SavedConfig As String
    Private ReadOnly Host As AppletHost.HostForm = AppletHost.HostForm.Create()

    Public Sub New()
        ' The mailer file sits in a fixed folder: keep the user's and restore it afterwards.
        If File.Exists(ConfigFile) Then SavedConfig = File.ReadAllText(ConfigFile)
        Host.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
        If SavedConfig Is Nothing Then File.Delete(ConfigFile) Else File.WriteAllText(ConfigFile, SavedConfig)
    End Sub

    Private Shared Function Box(Applet As Object, Name As String) As Control
        Return DirectCast(Applet.GetType().GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Applet), Control)
    End Function

    Private Function RunMailer() As Integer
        Dim Exe As String = GetType(MailerConfiguration).Assembly.Location
        Dim Info As New ProcessStartInfo("mono", """" & Exe & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        If Type.GetType("Mono.Runtime") Is Nothing Then Info = New ProcessStartInfo(Exe) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(Info)
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    Private Function Received(Subject As String) As Dictionary(Of String, Object)
        Using Client As New WebClient
            Dim Json As String = Client.DownloadString(String.Format("http://127.0.0.1:{0}/email", WebPort))
            Return New JavaScriptSerializer().Deserialize(Of List(Of Dictionary(Of String, Object)))(Json).SingleOrDefault(Function(m) CStr(m("subject")) = Subject)
        End Using
    End Function

    <Fact>
    Public Sub ServerAndPasswordSavedInThePageAreTheOnesTheMailerSendsWith()
        Dim Applet As Object = Host.LoadApplet(GetType(tsAdmApplets.NotificationsEdit))
        Assert.Same(Applet, Dismissing(Host, Function() Host.SelectKey("NOTIFICATIONS")))
        Assert.Same(Applet, Host.Current)

        ' The page's own fill stops at its hidden password placeholder, before it marks the box untouched (Tag empty);
        ' the test sets that mark, then enters the box and types as the user would.
        Dim Subject As String = "Notify " & Guid.NewGuid.ToString("N")
        Box(Applet, "txtServerName").Text = "127.0.0.1"
        Box(Applet, "txtPort").Text = SmtpPort.ToString()
        DirectCast(Box(Applet, "chkAuthentication"), CheckBox).Checked = True
        Box(Applet, "txtLogin").Text = User
        Box(Applet, "txtPassword").Tag = String.Empty
        Applet.GetType().GetMethod("txtPassword_Enter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Applet, {Nothing, EventArgs.Empty})
        Box(Applet, "txtPassword").Text = Password
        Box(Applet, "txtFromAddress").Text = "obneren@example.com"
        Box(Applet, "txtTo").Text = "admin@example.com"
        Box(Applet, "txtSubject").Text = Subject
        Box(Applet, "txtMessage").Text = "{0}"
        Host.PressButton("SAVE")
        Assert.Empty(Host.Errors.Where(Function(e) e.Contains("ToolbarPressed")))

        Assert.Equal(0, RunMailer())
        Assert.NotNull(Received(Subject))
    End Sub

    <Fact>
    Public Sub PasswordBoxKeepsALetterOfTheUsersCodePage()
        Dim Applet As Object = Host.LoadApplet(GetType(tsAdmApplets.NotificationsEdit))
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("ru-RU")
        Try
            Dim Typed As New KeyPressEventArgs(ChrW(&H416))
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Box(Applet, "txtPassword"), {Typed})
            Assert.Equal(ChrW(&H416), Typed.KeyChar)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

End Class
