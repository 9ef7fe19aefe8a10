''' <summary>
''' Field order and types follow the Win32 APPBARDATA layout, which interop depends on.
''' </summary>
Friend Structure AppBarData
    Public Size As UInteger
    Public WindowHandle As IntPtr
    Public CallbackMessage As UInteger
    Public Edge As SearchTextBox.AppBarEdge
    Public Bounds As ScreenRect
    Public LParam As Integer
End Structure
