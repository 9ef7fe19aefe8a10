' Grants a Windows account the SeServiceLogonRight user right through the LSA API.
' GrantLogonAsServiceRight opens the policy, resolves the login name to a SID with a two-pass
' LookupAccountName call, wraps the right's name in an LSA UnicodeString and passes both to
' LsaAddAccountRights. The policy handle is closed on the success path and on the lookup-failure
' paths. Each failure is written to Trace and reported as False rather than thrown.
Imports System.Runtime.InteropServices
Imports System.Text

Friend NotInheritable Class LsaAccountRights
    'Pinvoke foreign structures
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure ObjectAttributes
        ''' <summary>
        ''' Must hold the structure's own byte size; GrantLogonAsServiceRight sets it from
        ''' Marshal.SizeOf and leaves every other field zero.
        ''' </summary>
        Dim Length As UInteger
        Dim RootDirectory As IntPtr
        Dim ObjectName As UnicodeString
        Dim Attributes As UInteger
        Dim SecurityDescriptor As IntPtr
        Dim SecurityQualityOfService As IntPtr
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure UnicodeString
        ''' <summary>
        ''' Length and MaximumLength count bytes, not characters, and Buffer points to UTF-16 text
        ''' that need not be null-terminated.
        ''' </summary>
        Dim Length As UInt16
        Dim MaximumLength As UInt16
        Dim Buffer As IntPtr
    End Structure

    Private Enum SidNameUse
        SidTypeUser = 1
    End Enum

    'Pinvoke external functions
    Private Declare Function LsaOpenPolicy Lib "advapi32.dll" (ByRef SystemName As UnicodeString, _
        ByRef ObjectAttribs As ObjectAttributes, _
        ByVal DesiredAccess As Int32, _
        ByRef PolicyHandle As IntPtr) As Int32

    ''' <summary>
    ''' Declared Unicode with the SID as a byte array, so the SID bytes are passed as a pointer to
    ''' the array's first byte; a zero return is success, anything else an NTSTATUS.
    ''' </summary>
    Private Declare Unicode Function LsaAddAccountRights Lib "advapi32.dll" (ByVal PolicyHandle As IntPtr, _
        <MarshalAs(UnmanagedType.LPArray, SizeConst:=0)> ByVal AccountSid As Byte(), _
        ByRef UserRights As UnicodeString, _
        ByVal CountOfRights As Int32) As Int32

    ''' <summary>
    ''' A VB Declare sets SetLastError, so Marshal.GetLastWin32Error right after this call reads the
    ''' lookup's own error code.
    ''' </summary>
    Private Declare Auto Function LookupAccountName Lib "advapi32.dll" _
        (ByVal systemName As String, ByVal accountName As String, _
        <MarshalAs(UnmanagedType.LPArray, SizeConst:=0)> ByVal SID As Byte(), _
        ByRef SIDLen As Integer, ByVal domainName As StringBuilder, _
        ByRef domainLen As Integer, ByRef nameUse As SidNameUse) As Boolean

    Private Declare Function LsaClose Lib "advapi32.dll" (ByVal PolicyHandle As IntPtr) As Int32

    ''' <summary>
    ''' Turns an NTSTATUS from LsaAddAccountRights into a Win32 error code, used only for the trace
    ''' message.
    ''' </summary>
    Private Declare Function LsaNtStatusToWinError Lib "advapi32.dll" (ByVal Status As Int32) As Int32

    Public Shared Function GrantLogonAsServiceRight(ByVal LoginName As String) As Boolean
        Dim objectAttribs As New ObjectAttributes()
        Dim PolicyHandle As IntPtr
        Dim ReferencedDomain As StringBuilder
        Dim ReferencedDomainLen As UInteger
        Dim SidLen As Integer, nameUse As Integer
        Dim SID() As Byte = Nothing
        Dim UserRights As UnicodeString

        Dim SystemName As New UnicodeString()
        Dim Win32Ret As Int32

        ReferencedDomain = New StringBuilder
        ' Starts the domain buffer at the StringBuilder's default capacity; the first lookup
        ' overwrites the length with the size it needs.
        ReferencedDomainLen = CUInt(ReferencedDomain.Capacity)
        PolicyHandle = IntPtr.Zero
        Try
            Dim ObjectAttributesSize As Integer = Marshal.SizeOf(objectAttribs)
            ' LsaOpenPolicy expects Length to equal the marshalled size of the structure.
            objectAttribs.Length = CType(ObjectAttributesSize, UInteger)

            Win32Ret = LsaOpenPolicy(SystemName, objectAttribs, 987135, PolicyHandle) 'POLICY_ALL_ACCESS
            ' A nonzero return ends the method with False before a SID is looked up or a handle
            ' needs closing.
            If (Win32Ret <> 0) Then
                Win32Ret = Marshal.GetLastWin32Error()
                Trace.WriteLine("Error - LsaOpenPolicy: " & Win32Ret)
                Return False
            End If

            ' First pass with SID still Nothing: the call fails and fills SidLen and
            ' ReferencedDomainLen with the sizes needed. Only error 122 leads to the second, sized
            ' call; any other code is treated as an unknown account.
            LookupAccountName(Nothing, LoginName, SID, SidLen, ReferencedDomain, ReferencedDomainLen, nameUse)
            Win32Ret = Marshal.GetLastWin32Error()
            If (Win32Ret = 122) Then
                ' ReDim with upper bound SidLen gives SidLen + 1 bytes, e.g. 29 bytes when 28 are
                ' reported, so the buffer is at least the reported size.
                ReDim SID(SidLen)
                ReferencedDomain.EnsureCapacity(ReferencedDomainLen)
                If Not LookupAccountName(Nothing, LoginName, SID, SidLen, ReferencedDomain, ReferencedDomainLen, nameUse) Then
                    Trace.WriteLine("Error - LookupAccountName: couldn't find account SID for" & LoginName & ", return code " & Marshal.GetLastWin32Error())
                    LsaClose(PolicyHandle)
                    Return False
                End If
            Else
                Trace.WriteLine("Error - LookupAccountName: couldn't find account SID for" & LoginName & ", return code " & Win32Ret)
                LsaClose(PolicyHandle)
                Return False
            End If

            '//Prepare LSA_UNICODE_STRING structure containing the UserRight
            UserRights.Length = ("SeServiceLogonRight".Length * 2)
            ' Length excludes the terminator and MaximumLength includes it: the 19 characters give
            ' 38 and 40 bytes.
            UserRights.MaximumLength = CType((("SeServiceLogonRight".Length + 1) * 2), UInt16)
            ' Unmanaged copy of the right's name; it must stay allocated until LsaAddAccountRights
            ' returns and is freed right after.
            UserRights.Buffer = Marshal.StringToHGlobalUni("SeServiceLogonRight")

            ' The count is 1 because UserRights is a single UnicodeString, not an array of them.
            Win32Ret = LsaAddAccountRights(PolicyHandle, SID, UserRights, 1)

            '//Clean up
            Marshal.FreeHGlobal(UserRights.Buffer)
            LsaClose(PolicyHandle)

            ' Status 0 is success; any other status is converted to a Win32 code only for the
            ' trace.
            If (Win32Ret <> 0) Then
                Win32Ret = LsaNtStatusToWinError(Win32Ret)
                Trace.WriteLine("LsaAddAccountRights error")
                Trace.WriteLine("Error code " & Win32Ret)
                Return False
            End If

            Return True
        Catch ex As Exception
            ' An exception from any step above lands here, and the method falls through to return
            ' False.
            Trace.WriteLine("Error - LsaAddAccountRights: cannot add privilage to " & LoginName)
            Trace.WriteLine("Exception:" & ex.Message)
        End Try
        Return False
    End Function

End Class
