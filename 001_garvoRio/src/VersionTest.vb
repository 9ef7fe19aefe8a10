Imports System.Runtime.InteropServices
<ComClass(VersionTest.ClassId, VersionTest.InterfaceId, VersionTest.EventsId)> _
Public Class VersionTest
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "df37df1f-5c4f-4875-8fb7-fa7c62cd12c9"
    Public Const InterfaceId As String = "14a11898-b35c-4290-a145-0741b42cda9d"
    Public Const EventsId As String = "32c7429c-ccd6-4100-a463-c82658ae7fed"

    ''' <summary>
    ''' With no declared return type, COM callers receive an Object. The value is always the string
    ''' "1.0".
    ''' </summary>
    Public Function GetVersion()
        Return "1.0"
    End Function

End Class
