' Turns a caption with name|text| markers into LinkLabel text: the markers are removed, each
' marked text becomes a link, and the name is stored as that link's data.
Imports System.Text.RegularExpressions
Module LinkLabelHelper
    Friend Sub SetLinkText(ByVal lbl As LinkLabel, ByVal Caption As String)
        lbl.Links.Clear()
        ' Caption must not be Nothing. For example, "Go home|Home| now" becomes "GoHomenow" with a
        ' link at index 2, length 4, because whitespace around a marker is matched and removed
        ' too.
        If Caption.Contains("|"c) Then
            Dim _LinkRegex As New Regex("\s*(\w+)\|(.+?)\|\s*")
            While True
                Dim _LinkMatch As Match = _LinkRegex.Match(Caption)
                If _LinkMatch.Success Then
                    lbl.Links.Add(_LinkMatch.Index, _LinkMatch.Groups(2).Value.Length, _LinkMatch.Groups(1).Value)
                    Caption = Caption.Replace(_LinkMatch.Value, _LinkMatch.Groups(2).Value)
                Else
                    Exit While
                End If
            End While
        End If
        lbl.Text = Caption
    End Sub
End Module
