' Orders ListView rows by a list of signed, 1-based column numbers, where the sign gives the
' direction. Each column's text is compared through the IListViewSorter at the same 0-based index
' of the second list. The first column that differs decides, and ListViewBottomItem rows stay
' after all others.
Imports System.Collections

Friend NotInheritable Class ListViewItemComparer
    Implements IComparer

    Private columns() As Integer
    ''' <summary>
    ''' Indexed by 0-based column; every column that is sorted on and has two non-empty cells must
    ''' hold an IListViewSorter here.
    ''' </summary>
    Private _alliedColumns As ArrayList

    Public Sub New(ByVal modifiliedCols As ArrayList, ByVal alliedColumns As ArrayList)
        ' Every entry must be a boxed Integer or ToArray throws; for example {2, -1} sorts by
        ' column 2 ascending, then by column 1 descending.
        columns = DirectCast(modifiliedCols.ToArray(GetType(Integer)), Integer())
        _alliedColumns = alliedColumns
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim itemX As ListViewItem = TryCast(x, ListViewItem)
        Dim itemY As ListViewItem = TryCast(y, ListViewItem)

        ' pokud jsou polozky jine...vyrad je
        If TypeOf x Is ListViewBottomItem Then Return If(TypeOf y Is ListViewBottomItem, 0, 1)
        ' Bottom items always sort last. Two bottom items compare as equal.
        If TypeOf y Is ListViewBottomItem Then Return -1

        ' Objects that are not ListViewItems compare as equal to everything.
        If itemX Is Nothing OrElse itemY Is Nothing Then Return 0

        Dim xItems As ListViewItem.ListViewSubItemCollection = itemX.SubItems
        Dim yItems As ListViewItem.ListViewSubItemCollection = itemY.SubItems

        For Each sortCol As Integer In columns ' vsechny sloupce, podle kterych se ma radit
            ' ziskani sloupce
            Dim curCol As Integer = CInt(Math.Abs(sortCol)) - 1

            ' hodnoty radek
            Dim x1 As String = If(xItems.Count > curCol, xItems(curCol).Text, [String].Empty)
            Dim y1 As String = If(yItems.Count > curCol, yItems(curCol).Text, [String].Empty)

            Dim result As Integer = 0
            ' kontrola sloupce zda neni prazdny
            If x1.Length = 0 OrElse y1.Length = 0 Then
                ' A missing subitem counts as empty text, and an empty cell skips the sorter;
                ' plain string comparison puts it before any non-empty cell when ascending.
                result = x1.CompareTo(y1)
            Else
                ' porovnani
                result = DirectCast(_alliedColumns(curCol), IListViewSorter).Compare(x1, y1)
            End If

            ' For sortCol = -3 the cells at index 2 are compared, and a result of 1 becomes -1.
            If result <> 0 Then Return result * Math.Sign(sortCol)
        Next

        Return 0
    End Function
End Class
