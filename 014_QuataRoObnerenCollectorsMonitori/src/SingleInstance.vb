Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' Keeps one monitor running per session: a second start posts WM_SHOWFIRSTINSTANCE, on which the first
''' one shows its window, and ends.
''' </summary>
Friend NotInheritable Class SingleInstance
    Private Const InstanceName As String = "QuataRo.Obneren.CollectorsMonitoring"
    Private Shared ReadOnly HWND_BROADCAST As New IntPtr(&HFFFF)
    Public Shared ReadOnly WM_SHOWFIRSTINSTANCE As Integer = RegisterShowMessage()
    Private Shared InstanceMutex As Mutex

    <DllImport("user32", CharSet:=CharSet.Unicode)>
    Private Shared Function RegisterWindowMessage(ByVal message As String) As Integer
    End Function
    <DllImport("user32")>
    Private Shared Function PostMessage(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wparam As IntPtr, ByVal lparam As IntPtr) As Boolean
    End Function

    Private Shared Function RegisterShowMessage() As Integer
        Try
            Return RegisterWindowMessage("WM_SHOWFIRSTINSTANCE|" & InstanceName)
        Catch
            ' No user32 (Mono on Linux): a fixed application message (WM_APP + 1).
            Return &H8001
        End Try
    End Function

    Public Shared Function Start() As Boolean
        Dim createdNew As Boolean
        InstanceMutex = New Mutex(True, "Local\" & InstanceName, createdNew)
        Return createdNew
    End Function

    Public Shared Sub ShowFirstInstance()
        Try
            PostMessage(HWND_BROADCAST, WM_SHOWFIRSTINSTANCE, IntPtr.Zero, IntPtr.Zero)
        Catch
        End Try
    End Sub

    Public Shared Sub [Stop]()
        InstanceMutex.ReleaseMutex()
    End Sub
End Class
