Imports System
Imports System.Xml.Serialization
Imports System.IO
Imports System.Net.Mail
''' <summary>
''' Basic and SSL both send the stored user name and password; only SSL also encrypts the
''' connection.
''' </summary>
Public Enum enumSMTPAuthentication
    None
    Basic
    SSL
End Enum
<Serializable()> _
Public Class MailerConfiguration
    Public SmtpServer As String = "localhost"
    ' SMTP server
    Public SmtpPort As Integer = 25
    ' SMTP server port
    Public SmtpAuthenticationType As enumSMTPAuthentication = enumSMTPAuthentication.None
    Public UserName As String = ""
    ''' <summary>
    ''' Holds Base64 text of the AES-encrypted password, decoded with the keys in
    ''' EncryptionKeys.
    ''' </summary>
    Public Password As String = ""
    Public SenderAddress As String = "obneren@yourcompany.com"
    ' From email address
    Public SenderName As String = "Obneren"
    ' From email address string (Name)
    Public ToAddress As String = "admin@yourcompany.com"
    ' Recipient email address (can be multiple separated by commas)
    Public Subject As String = "Obneren"
    ' Email subject line
    Public MessageTemplate As String = "{0}"
    ' Template for the message. {0} will be replaced with the message text
    Public Sub ToFile(ByVal Name As String)
        ' ToFile and FromFile both map Name to Name.xml in the shared data folder.
        Dim FileName As String = Path.Combine(AppPaths.GetDataFolder(), Name + ".xml")
        Dim x As New XmlSerializer(GetType(MailerConfiguration))
        Dim writer As New StreamWriter(FileName)
        x.Serialize(writer, Me)
        writer.Close()
        writer.Dispose()
    End Sub
    ''' <summary>
    ''' Throws when the file is missing or unreadable; Main relies on that to write defaults.
    ''' </summary>
    Public Shared Function FromFile(ByVal Name As String) As MailerConfiguration
        Dim FileName As String = Path.Combine(AppPaths.GetDataFolder(), Name + ".xml")
        Dim x As New XmlSerializer(GetType(MailerConfiguration))
        Using filestream As New FileStream(FileName, FileMode.Open, FileAccess.Read)
            Return CType(x.Deserialize(filestream), MailerConfiguration)
        End Using
    End Function
End Class
