' Names the screen edges an app bar can dock to, plus an all-bits-set undocked value.
Namespace SearchTextBox
    Public Enum AppBarEdge As UInteger
        NotDocked = &HFFFFFFFFUI
        ScreenLeft = 0
        ScreenTop = 1
        ScreenRight = 2
        ScreenBottom = 3
    End Enum
End Namespace
