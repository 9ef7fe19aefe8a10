''' <summary>
''' Holds two shared values: an ASCII-encoded byte array and a text string.
''' </summary>
Friend NotInheritable Class ConstantValues
    Public Shared AsciiBytes As Byte() = System.Text.Encoding.ASCII.GetBytes("SALT_PLACEHOLDER")
    Public Shared TextValue As String = "KEY_PLACEHOLDER"
End Class
