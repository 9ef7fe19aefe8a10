''' <summary>
''' Keeps CurrencyItem objects in a 1-based Visual Basic Collection but gives callers 0-based
''' positions. Add appends an item and returns the new count. The default Item property adds one to
''' each index, Remove finds an item by reference, and enumeration is handed to the inner
''' Collection.
''' </summary>
<System.Reflection.Obfuscation(exclude:=True)> _
Public Class CurrencyElements
    Implements System.Collections.ICollection

    Private pCol As New Collection
    ''' <summary>
    ''' Walks positions 1 to Count and compares by reference. It removes only the first match; an
    ''' item that is not in the list leaves the list unchanged.
    ''' </summary>
    Public Sub Remove(ByVal itm As CurrencyItem)
        Dim c As Integer
        For c = 1 To Me.Count
            If Me(c - 1) Is itm Then
                pCol.Remove(c)
                Return
            End If
        Next c

    End Sub
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
        MsgBox("not ready")

    End Sub

    Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
        Get
            Return pCol.Count
        End Get
    End Property

    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get

        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Me

        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.ICollection.GetEnumerator
        Return pCol.GetEnumerator
    End Function
    Public Function Add(ByVal newitem As CurrencyItem) As Integer
        pCol.Add(newitem)
        Return pCol.Count
    End Function
    Default Public ReadOnly Property Item(ByVal index As Integer) As CurrencyItem
        Get
            ' Index 0 maps to Collection position 1, which holds the first item added.
            Return pCol.Item(index + 1)
        End Get
    End Property
End Class
