''' <summary>
''' Holds X and Y as sequential Integer fields matching the Win32 POINT layout, and converts
''' implicitly to and from Point by copying both coordinates.
''' </summary>
Friend Structure NativePoint
    Public X As Integer
    Public Y As Integer
    Sub New(ByVal pi_x As Integer, ByVal pi_y As Integer)
        Me.X = pi_x
        Me.Y = pi_y
    End Sub
    Public Overloads Shared Widening Operator CType(ByVal apiPOINT As NativePoint) As Point
        Return New Point(apiPOINT.X, apiPOINT.Y)
    End Operator
    Public Overloads Shared Widening Operator CType(ByVal p As Point) As NativePoint
        Return New NativePoint(p.X, p.Y)
    End Operator
End Structure
