' Parses text of the form key|value|key|value into a dictionary and keeps the original text
' alongside it.
Imports System.Collections.Generic
Friend NotInheritable Class DelimitedPairs
    Public RawText As String
    Public Pairs As Dictionary(Of String, String)
    Public Sub New(ByVal dd As String)
        RawText = dd
        Pairs = New Dictionary(Of String, String)
        Dim aa() As String = dd.Split("|"c)
        ' An odd part count, such as "a|1|b" giving three parts, leaves Pairs empty; a repeated
        ' key makes Add throw.
        If (aa.Length Mod 2) = 0 Then
            For n As Integer = 0 To aa.Length - 1 Step 2
                Pairs.Add(aa(n), aa(n + 1))
            Next
        End If
    End Sub
End Class
