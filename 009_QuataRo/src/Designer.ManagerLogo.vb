Imports System.Runtime.InteropServices

''' <summary>
''' Gathers the Win32 entry points as shared declarations, so callers use them without an instance.
''' </summary>
Friend NotInheritable Class NativeMethods
    ''' <summary>
    ''' The AppBarData structure is passed ByRef so the shell can read it and write results back
    ''' into it in place.
    ''' </summary>
    <DllImport("shell32.dll", CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function SHAppBarMessage(ByVal message As AppBarMessage, ByRef data As AppBarData) As UInteger
    End Function
    <DllImport("user32.dll", ExactSpelling:=True)> _
    Public Shared Function MoveWindow(ByVal hwnd As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
    End Function
    ''' <summary>
    ''' The same string yields the same message number in every process, so separate windows can
    ''' agree on one custom message.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function RegisterWindowMessage(<MarshalAs(UnmanagedType.LPTStr)> ByVal lpString As String) As UInteger
    End Function
    <DllImport("user32.dll")> _
    Public Shared Function ReleaseCapture() As Boolean
    End Function
    <DllImport("user32.dll")> _
    Public Shared Function SetCapture(ByVal handle As IntPtr) As IntPtr
    End Function
    <DllImport("user32.dll")> _
    Public Shared Function GetCapture() As IntPtr
    End Function
    ''' <summary>
    ''' The point is passed by value as a NativePoint, whose two Integer fields match the Win32
    ''' POINT layout.
    ''' </summary>
    <DllImport("user32.dll")> _
    Public Shared Function DragDetect(ByVal handle As IntPtr, ByVal pt As NativePoint) As Boolean
    End Function
    <DllImport("user32.dll")> _
    Public Shared Sub SendMessage(ByVal handle As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer)
    End Sub
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated, since every member is
    ''' shared.
    ''' </summary>
    Private Sub New()
    End Sub
End Class
