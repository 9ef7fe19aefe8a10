''' <summary>
''' The message numbers NativeMethods.SHAppBarMessage takes (Win32 ABM_ values).
''' </summary>
Friend Enum AppBarMessage As UInteger
    [New] = 0
    Remove = 1
    QueryPos = 2
    SetPos = 3
    GetState = 4
    GetTaskbarPos = 5
    Activate = 6
    GetAutoHideBar = 7
    SetAutoHideBar = 8
    WindowPosChanged = 9
    SetState = 10
End Enum
