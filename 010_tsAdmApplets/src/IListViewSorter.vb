''' <summary>
''' Both values arrive as text, so each implementation decides how to order them.
''' </summary>
Public Interface IListViewSorter

  ' Compares two values
  Function Compare(lhs As String, rhs As String) As Integer
End Interface
