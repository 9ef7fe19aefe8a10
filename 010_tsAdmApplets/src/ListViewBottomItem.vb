''' <summary>
''' A list item that ListViewItemComparer always sorts after the others, such as a totals row.
''' </summary>
Friend Class ListViewBottomItem
    Inherits ListViewItem

    Public Sub New()
    End Sub

    Public Sub New(ByVal text As String)
        MyBase.New(text)
    End Sub

    Public Sub New(ByVal items() As String)
        MyBase.New(items)
    End Sub

End Class
