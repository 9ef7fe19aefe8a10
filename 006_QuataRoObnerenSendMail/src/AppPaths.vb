' Builds the path of the Obneren folder under the common application-data folder and creates the
' folder when it is missing, so callers can write files there straight away.
Imports System
Imports System.IO

Public NotInheritable Class AppPaths
    Public Shared Function GetDataFolder() As String
        Dim RetVal As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Obneren")
        If Not Directory.Exists(RetVal) Then
            Dim DirInfo As DirectoryInfo = Directory.CreateDirectory(RetVal)
        End If
        Return RetVal
    End Function
End Class
