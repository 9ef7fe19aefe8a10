' Installs, removes, queries and controls Windows services on the local machine. Installing and
' deleting go straight to the Service Control Manager through advapi32 P/Invoke calls: they open a
' manager handle, then a service handle, and close both in Finally. The service description and
' the ObjectName value are written or read directly under the service's registry key. Status
' checks and the start, stop, wait and custom-command methods each create and dispose their own
' ServiceController. Failures are mostly reported as False, an empty string or an out-of-range
' status rather than exceptions, and GetStatusDescription turns a status into localized text.
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports Microsoft.Win32

Friend Module ServiceManager
    ''' <summary>
    ''' DllImport with no CharSet marshals strings as ANSI and, since ExactSpelling is off, binds to
    ''' the A-suffixed exports of these functions.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="OpenSCManager")> _
    Public Function OpenSCManager(ByVal lpMachineName As String, _
        ByVal lpDatabaseName As String, ByVal dwdesiredAccess As Integer) As IntPtr
    End Function

    <DllImport("Advapi32.dll", EntryPoint:="CreateService")> _
    Public Function CreateService(ByVal SC_MANAGER_HANDLE As IntPtr, _
        ByVal lpSvcName As String, _
        ByVal lpDisplayName As String, _
        ByVal dwDesiredAccess As Integer, _
        ByVal dwServiceType As Integer, _
        ByVal dwStartType As Integer, _
        ByVal dwErrorControl As Integer, _
        ByVal lpPathName As String, _
        ByVal lpLoadOrderGroup As String, _
        ByVal lpdwTagID As Integer, _
        ByVal lpDependencies As String, _
        ByVal lp As String, _
        ByVal lpPassword As String) As IntPtr
    End Function

    <DllImport("advapi32.dll", EntryPoint:="CloseServiceHandle")> _
    Public Sub CloseServiceHandle(ByVal SCM_HANDLE As IntPtr)

    End Sub

    <DllImport("advapi32.dll", EntryPoint:="StartService")> _
    Public Function StartService(ByVal SVC_HANDLE As IntPtr, _
         ByVal dwNumServiceArgs As Integer, _
         ByVal lpServiceArgVectors As String) As Integer

    End Function

    ''' <summary>
    ''' The third argument is the access requested on the service; DeleteServiceIfExists passes
    ''' DELETE_ACCESS in it. Only this declaration sets SetLastError.
    ''' </summary>
    <DllImport("advapi32.dll", EntryPoint:="OpenService", SetLastError:=True)> _
    Public Function OpenService(ByVal SC_HANDLE As IntPtr, _
        ByVal lpSvcName As String, ByVal dwNumServiceArgs As Integer) As IntPtr

    End Function

    <DllImport("advapi32.dll", EntryPoint:="DeleteService")> _
    Public Function DeleteService(ByVal lngSVC_HANDLE As IntPtr) As Integer

    End Function

    <DllImport("kernel32.dll", EntryPoint:="GetLastError")> _
    Public Function GetLastError() As Integer

    End Function

    Public Function InstallService(ByVal FileName As String, _
        ByVal ServiceName As String, ByVal DisplayName As String, _
        ByVal AccountName As String, ByVal Password As String, _
        ByVal Description As String) As Boolean
        ' This method will attempt to install a new NT service. The appropriate
        ' NT API will be called along with the Key parameters passed as arguments.

        Dim SC_MANAGER_CREATE_SERVICE As Integer = 2

        'These constants are specific to the API function. When setting the particular
        'service error control flag see the API documetation for valid values.
        Dim SERVICE_WIN32_OWN_PROCESS As Integer = 16
        Dim ERROR_CONTROL_NORMAL As Integer = 1
        Dim STANDARD_RIGHTS_REQUIRED As Integer = 983040
        Dim SERVICE_QUERY_CONFIG As Integer = 1
        Dim SERVICE_CHANGE_CONFIG As Integer = 2
        Dim SERVICE_QUERY_STATUS As Integer = 4
        Dim SERVICE_ENUMERATE_DEPENDENTS As Integer = 8
        Dim SERVICE_START As Integer = 16
        Dim SERVICE_STOP As Integer = 32
        Dim SERVICE_PAUSE_CONTINUE As Integer = 64
        Dim SERVICE_INTERROGATE As Integer = 128
        Dim SERVICE_USER_DEFINED_CONTROL As Integer = 256

        ' Every listed right ORed together: 983040 plus the bits 1 through 256 gives 983551 as the
        ' access requested on the new service.
        Dim dwDesiredAccess As Integer = STANDARD_RIGHTS_REQUIRED Or SERVICE_QUERY_CONFIG Or _
          SERVICE_CHANGE_CONFIG Or SERVICE_QUERY_STATUS Or SERVICE_ENUMERATE_DEPENDENTS Or _
          SERVICE_START Or SERVICE_STOP Or SERVICE_PAUSE_CONTINUE Or _
          SERVICE_INTERROGATE Or SERVICE_USER_DEFINED_CONTROL

        Dim dwStartType As Integer = 2 'SERVICE_AUTO_START

        Dim SCM_HANDLE As IntPtr
        Dim lngSVC_HANDLE As IntPtr

        Try
            'Get a handle to the Services Control Manager
            SCM_HANDLE = OpenSCManager(Nothing, Nothing, SC_MANAGER_CREATE_SERVICE)
            ' A zero handle means the manager could not be opened; the method returns False, and
            ' Finally has nothing to close.
            If SCM_HANDLE.ToInt32 = 0 Then
                Return False
            Else
                ' Now call CreateService(), the return is the handle if successful
                lngSVC_HANDLE = CreateService(SCM_HANDLE, ServiceName, _
                DisplayName, dwDesiredAccess, _
                SERVICE_WIN32_OWN_PROCESS, dwStartType, ERROR_CONTROL_NORMAL, _
                FileName, Nothing, 0, Nothing, _
                  AccountName, Password)

                ' Was the CreateService () a Success?

                If lngSVC_HANDLE.ToInt32 = 0 Then
                    ' On failure the user sees LocalizedText.kr in a message box before False is
                    ' returned; Finally still closes the manager handle.
                    MsgBox(LocalizedText.kr)
                    Return (False)
                End If

                If Not Description Is Nothing Then
                    ' The Description value lives under the service's own registry key, which
                    ' CreateService has just created, so the key is opened writable; a Nothing
                    ' description skips the write.
                    Using objRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(String.Format("SYSTEM\CurrentControlSet\Services\{0}", ServiceName), True)
                        objRegKey.SetValue("Description", Description)
                    End Using
                End If

                'Success? Then return True
                Return True
            End If
        Catch ex As Exception
            ' Exceptions, e.g. from the registry write, reach the caller after Finally has closed
            ' the handles.
            Throw ex
        Finally
            ' reverse all open handles on ANY outcome
            If SCM_HANDLE.ToInt32 <> 0 Then
                ' Finally also runs on each Return, so handles opened before an early exit are
                ' still released.
                CloseServiceHandle(SCM_HANDLE)
            End If
            If lngSVC_HANDLE.ToInt32 <> 0 Then
                CloseServiceHandle(lngSVC_HANDLE)
            End If
        End Try
    End Function

    Public Function DeleteServiceIfExists(ByVal ServiceName As String) As Boolean
        Dim GENERIC_WRITE As Integer = 1073741824

        ' Requires DELETE access
        Dim DELETE_ACCESS As Integer = 65536

        Dim SC_HANDLE As IntPtr
        Dim lngSVC_HANDLE As IntPtr
        Dim lngResult As Integer
        ' A missing service makes OpenService return zero, so it gives False like any other
        ' failure; an exception is swallowed by the empty Catch and ends at the final Return
        ' False.
        Try
            ' Get a handle to the SCM database.
            SC_HANDLE = OpenSCManager(Nothing, Nothing, GENERIC_WRITE)

            'Exit Function now it there is an error:
            If SC_HANDLE.ToInt32 = 0 Then Return (False)

            ' Get a handle to the service.
            lngSVC_HANDLE = OpenService(SC_HANDLE, ServiceName, _
            DELETE_ACCESS)

            'Exit now If there is an error:
            If lngSVC_HANDLE.ToInt32 = 0 Then Return (False)

            ' Delete the service.
            lngResult = DeleteService(lngSVC_HANDLE)

            'Exit now If there is an error:
            If lngResult = 0 Then Return False

            ' DeleteService only marks the service for deletion; Windows removes it once it is
            ' stopped and all handles to it, including the ones closed in Finally, are closed.
            Return True
        Catch
        Finally
            ' The service handle is released before the manager handle it was opened from.
            If lngSVC_HANDLE.ToInt32 <> 0 Then CloseServiceHandle(lngSVC_HANDLE)
            If SC_HANDLE.ToInt32 <> 0 Then CloseServiceHandle(SC_HANDLE)
        End Try
        Return False
    End Function

    Public Function ServiceExists(ByVal ServiceName As String) As Boolean
        Try
            ' Reading Status forces the controller to look the service up; a missing service
            ' throws, which becomes False.
            Dim ctrl As New ServiceController(ServiceName)
            Using ctrl
                Dim ctrlStatus = ctrl.Status
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function GetServiceStatus(ByVal ServiceName As String) As ServiceControllerStatus
        Try
            Dim ctrl As New ServiceController(ServiceName)
            Using ctrl
                Return ctrl.Status
            End Using
        Catch
            ' -1 is not a defined ServiceControllerStatus value; it marks failure, and
            ' GetStatusDescription maps it to its Case Else text.
            Return CType(-1, ServiceControllerStatus)
        End Try
    End Function

    Public Function IsServiceRunning(ByVal ServiceName As String) As Boolean
        Try
            Dim ctrl As New ServiceController(ServiceName)
            Using ctrl
                ' Only Running counts; pending, paused and stopped states, as well as errors, give
                ' False.
                Return (ctrl.Status = ServiceControllerStatus.Running)
            End Using
        Catch
            Return False
        End Try
    End Function

    Public Function GetServiceImagePath(ByVal ServiceName As String) As String
        Try
            ' Returns the key's ObjectName value, the account the service runs as, which the caller
            ' shows and compares with LocalSystem. A missing key throws on GetValue and yields
            ' String.Empty.
            Using objRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey(String.Format("SYSTEM\CurrentControlSet\Services\{0}", ServiceName), False)
                ' If the key exists but has no ObjectName value, GetValue returns Nothing, so the
                ' result is Nothing rather than String.Empty.
                Return objRegKey.GetValue("ObjectName")
            End Using
        Catch
            Return String.Empty
        End Try
    End Function

    Public Function SendServiceCommand(ByVal ServName As String, ByVal Command As Integer) As Boolean
        Try
            Using ctrl As New ServiceController(ServName)
                ' Any exception, such as one for a missing service or a command the service
                ' rejects, is turned into False.
                ctrl.ExecuteCommand(Command)
                Return True
            End Using
        Catch
            Return False
        End Try

    End Function

    Public Function StartServiceByName(ByVal ServName As String) As Boolean
        ' Start only sends the request and returns, so callers that need the service running must
        ' then call WaitForServiceStatus. The controller is created outside the Try, so only
        ' exceptions from Start become False.
        Using ctrl = New ServiceController(ServName)
        Try
            ctrl.Start()
            Return True
        Catch ex As Exception
            Return False
        End Try
        End Using
    End Function

    Public Function StopServiceByName(ByVal ServName As String) As Boolean
        Using ctrl = New ServiceController(ServName)
        Try
            ' As in StartServiceByName, the stop request is sent without waiting, and a failing
            ' request yields False.
            ctrl.Stop()
            Return True
        Catch ex As Exception
            Return False
        End Try
        End Using
    End Function

    Public Function WaitForServiceStatus(ByVal serviceName As String, ByVal status As ServiceControllerStatus) As Boolean
        Using ctrl As New ServiceController(serviceName)

        Try
            ' Waits at most 10 seconds (a TimeSpan of 0 h, 0 min, 10 s). Running out of time
            ' throws a timeout exception that becomes False, so a slow start reports False even if
            ' it succeeds later.
            ctrl.WaitForStatus(status, New TimeSpan(0, 0, 10))
            Return True
        Catch ex As Exception
            Return False
        End Try
        End Using
    End Function

    Public Function GetStatusDescription(ByVal Status As System.ServiceProcess.ServiceControllerStatus) As String
        Dim result As String = String.Empty
        ' Each defined status maps to its own localized text; any other value, including the -1
        ' failure value from GetServiceStatus, gets the Case Else text.
        Select Case Status
            Case ServiceControllerStatus.Stopped
                result = LocalizedText.GetLocalizedText12()
            Case ServiceControllerStatus.StopPending
                result = LocalizedText.GetLocalizedText13()
            Case ServiceControllerStatus.Running
                result = LocalizedText.GetLocalizedText10()
            Case ServiceControllerStatus.StartPending
                result = LocalizedText.GetLocalizedText11()
            Case ServiceControllerStatus.Paused
                result = LocalizedText.GetLocalizedText08()
            Case ServiceControllerStatus.PausePending
                result = LocalizedText.GetLocalizedText09()
            Case ServiceControllerStatus.ContinuePending
                result = LocalizedText.GetLocalizedText06()
            Case Else
                result = LocalizedText.GetLocalizedText07()
        End Select
        Return result
    End Function
End Module
