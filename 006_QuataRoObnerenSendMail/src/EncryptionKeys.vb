' Holds the shared salt and passphrase used to derive the key that decrypts the SMTP password.
Imports System.Text

Public NotInheritable Class EncryptionKeys
    Public Shared Salt As Byte() = Encoding.ASCII.GetBytes("SALT_PLACEHOLDER")
    Public Shared Passphrase As String = "PASSPHRASE_PLACEHOLDER"
End Class
