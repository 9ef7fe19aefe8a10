Imports System.Windows.Forms
Imports System.Windows

Public Class CommonHandlers
    Public Shared Sub NumericOnlyKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Codes 48 to 57 are the digits 0 to 9. Backspace (8) is allowed again below, so that
        ' check must come after this one.
        If Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57 Then
            e.Handled = True
        End If
        If Asc(e.KeyChar) = 8 Then
            e.Handled = False
        End If
    End Sub
    Public Shared Sub DecimalOnlyKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        If Asc(e.KeyChar) < 48 OrElse Asc(e.KeyChar) > 57 Then
            e.Handled = True
        End If

        Dim DecimalSeparator As String = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' This key is replaced by the first character of the current culture's decimal separator.
        If e.KeyChar = StringResolver.DecodeString(1237696543) Then
            e.KeyChar = DecimalSeparator
            e.Handled = False
        ElseIf e.KeyChar = DecimalSeparator Then
            e.Handled = False
        ElseIf Asc(e.KeyChar) = 8 Then
            e.Handled = False
        End If
    End Sub

    Public Shared Sub FixEncodingKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        Dim UnicodeBytes(0) As Char
        UnicodeBytes(0) = e.KeyChar
        ' The culture's ANSI code page is the one Chr reads the byte back with, so a character of
        ' that page, such as U+0416 under a Russian culture, passes through unchanged. Any other
        ' character becomes "?".
        Dim AsciiChar As Char = Chr(System.Text.Encoding.GetEncoding(Globalization.CultureInfo.CurrentCulture.TextInfo.ANSICodePage).GetBytes(UnicodeBytes)(0))
        If e.KeyChar <> AsciiChar Then
            e.KeyChar = AsciiChar
        End If
    End Sub
End Class
