' Sends one email per run and logs the outcome. It loads settings from mailer.xml in the data
' folder, and if loading fails it writes a default file. The /mailto, /subject, /message and
' /attach switches override the recipient, override the subject, fill the body template and add an
' attachment. For authenticated servers, the stored password is Base64 AES ciphertext, and its key
' and IV come from PBKDF2 over the shared passphrase and salt. The process exits with 0 after a
' successful send and 1 on failure.
Imports System
Imports System.Linq
Imports System.Text
Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System.IO

Module Program
    Sub Main()
        Dim Configuration As MailerConfiguration
        Try
            ' FromFile throws when mailer.xml is missing or unreadable. The catch then uses the
            ' built-in defaults and saves them, so later runs have a file to edit.
            Configuration = MailerConfiguration.FromFile("mailer")
        Catch
            Configuration = New MailerConfiguration
            Configuration.ToFile("mailer")
        End Try
        Dim message As New MailMessage
        Dim client As New SmtpClient(Configuration.SmtpServer, Configuration.SmtpPort)
        message.From = New MailAddress(Configuration.SenderAddress, Configuration.SenderName, System.Text.Encoding.UTF8)
        message.To.Add(Configuration.ToAddress)
        message.Subject = Configuration.Subject
        ' Line feeds become CRLF, so a template holding "a" LF "b" yields "a" CRLF "b".
        message.Body = Configuration.MessageTemplate.Replace(vbLf, vbCrLf)
        Dim Param As String = GetParamValue("mailto", "")
        If Param.Length > 0 Then
            ' A /mailto value replaces all configured recipients. An address the collection cannot
            ' parse ends the run with exit code 1.
            message.To.Clear()
            Try
                message.To.Add(Param)
            Catch ex As Exception
                WriteLog(String.Format("Invalid email format: {0}", Param))
                Environment.Exit(1)
            End Try
        End If
        Param = GetParamValue("subject", "")
        If Param.Length > 0 Then
            message.Subject = Param.Trim
        End If
        Param = GetParamValue("message", "")
        If Param.Length > 0 Then
            ' The /message text fills the template's {0}, and each literal "<CR>" becomes a line
            ' break, so "Disk full<CR>Check" gives two lines.
            message.Body = String.Format(message.Body, Param).Replace("<CR>", vbCrLf)
        End If
        Param = GetParamValue("attach", "")
        Try
            ' A failed attachment is only logged, and the mail is still sent without it.
            If Param.Length > 0 Then
                message.Attachments.Add(New Attachment(Param.Trim))
            End If
        Catch ex As Exception
            WriteLog(String.Format("Cannot attach file {0}: {1}", Param, ex.ToString))
        End Try
        ' None sends no credentials and keeps SSL off. Basic sends credentials without SSL, and
        ' SSL sends them with SSL.
        If Configuration.SmtpAuthenticationType = enumSMTPAuthentication.None Then
            client.EnableSsl = False
        Else
            Dim Password As String = ""
            Try
                Dim Algorithm As Aes = Aes.Create()
                Dim crypto() As Byte = Convert.FromBase64String(Configuration.Password)
                Dim ms As New MemoryStream(crypto)
                ' GetBytes continues one derived stream, so the key takes the first KeySize/8
                ' bytes and the IV the next BlockSize/8. With a 256-bit key and 128-bit block,
                ' that is 32 bytes, then 16.
                Dim Cipher As Rfc2898DeriveBytes = New Rfc2898DeriveBytes(EncryptionKeys.Passphrase, EncryptionKeys.Salt)
                Dim Decryptor As CryptoStream = New CryptoStream(ms, Algorithm.CreateDecryptor(Cipher.GetBytes(CInt(Algorithm.KeySize / 8)), Cipher.GetBytes(CInt(Algorithm.BlockSize / 8))), CryptoStreamMode.Read)
                ' Padded ciphertext is longer than its plaintext, so this buffer fits the output,
                ' and ReadCount marks how much of it is real.
                Dim plaintext(crypto.Length) As Byte
                Dim ReadCount As Integer = Decryptor.Read(plaintext, 0, crypto.Length)
                Decryptor.Close()
                ms.Close()
                Password = Encoding.UTF8.GetString(plaintext, 0, ReadCount)
            Catch ex As Exception
                WriteLog(String.Format("Failed to get password from configuration: {0}", ex.ToString))
            End Try
            client.Credentials = New System.Net.NetworkCredential(Configuration.UserName, Password)
            client.EnableSsl = (Configuration.SmtpAuthenticationType = enumSMTPAuthentication.SSL)
        End If
        Try
            client.Send(message)
            ' Only the first recipient's address is logged.
            WriteLog(String.Format("Email was sent to {0}", message.To(0).Address))
            Environment.Exit(0)
        Catch ex As Exception
            WriteLog(String.Format("Error sending email to {0}: {1}", message.To(0).Address, ex.ToString))
            Environment.Exit(1)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the argument after the switch, so "/subject Hello" gives "Hello". A missing switch,
    ''' or one given last, yields DefaultValue through the caught index error.
    ''' </summary>
    Private Function GetParamValue(ByVal Name As String, ByVal DefaultValue As String) As String
        Try
            Dim Index As Integer = GetParamIndex(Name)
            If Index >= 0 Then
                Return My.Application.CommandLineArgs(Index + 1)
            Else
                Return DefaultValue
            End If
        Catch ex As Exception
            Return DefaultValue
        End Try
    End Function
    Private Function GetParamIndex(ByVal Name As String) As Integer
        For Each Arg As String In My.Application.CommandLineArgs
            ' Switches need a leading slash and match regardless of case, so "/MailTo" equals
            ' "/mailto".
            If String.Compare(Arg, "/" + Name, StringComparison.InvariantCultureIgnoreCase) = 0 Then
                Return My.Application.CommandLineArgs.IndexOf(Arg)
            End If
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Stamps the message with local time, appends it to mailer.log and echoes it to the console. A
    ''' failed file write is ignored so it does not stop the run.
    ''' </summary>
    Public Sub WriteLog(ByVal Message As String)
        Dim LogFile As String = Path.Combine(AppPaths.GetDataFolder(), "mailer.log")
        Dim line As String = String.Format("{0}: {1}", Date.Now, Message)
        Try
            File.AppendAllText(LogFile, line & Environment.NewLine)
        Catch
        End Try
        Console.WriteLine(line)
    End Sub
End Module
