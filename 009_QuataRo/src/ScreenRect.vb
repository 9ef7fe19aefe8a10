''' <summary>
''' Stores a rectangle as four edges in Win32 RECT order. Conversion from Rectangle is implicit and
''' keeps every value, while conversion back is explicit and derives the size from the edges. For
''' example, edges (10, 20, 110, 70) become a Rectangle at (10, 20) that is 100 by 50.
''' </summary>
Friend Structure ScreenRect
    Public Left As Integer
    Public Top As Integer
    Public Right As Integer
    Public Bottom As Integer
    Sub New(ByVal pl As Integer, ByVal ptop As Integer, ByVal pr As Integer, ByVal pb As Integer)
        Me.Left = pl
        Me.Top = ptop
        Me.Right = pr
        Me.Bottom = pb
    End Sub
    Public Overloads Shared Widening Operator CType(ByVal rect As Rectangle) As ScreenRect
        Return New ScreenRect(rect.Left, rect.Top, rect.Right, rect.Bottom)
    End Operator
    Public Overloads Shared Narrowing Operator CType(ByVal rect As ScreenRect) As Rectangle
        Return New Rectangle(rect.Left, rect.Top, (rect.Right - rect.Left), (rect.Bottom - rect.Top))
    End Operator
End Structure
