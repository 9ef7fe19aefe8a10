Public Class ObnerenCommonPath

    ''' <summary>
    ''' Возвращает путь для Obneren
    ''' </summary>
    Public Shared Function GetObnerenCommonFolder() As String
        ' The trailing backslash makes the returned path end with a separator. The folder is under
        ' CommonApplicationData, which all users share, and is created on first use.
        Dim path As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Obneren\")
        If Not System.IO.Directory.Exists(path) Then System.IO.Directory.CreateDirectory(path)
        Return path
    End Function

    Public Shared Function GetQuataRoCommonFolder() As String
        ' Same pattern as the Obneren folder. CreateDirectory does not fail if another process
        ' creates the folder between the check and the call.
        Dim path As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "QuataRo\")
        If Not System.IO.Directory.Exists(path) Then
            System.IO.Directory.CreateDirectory(path)
        End If
        Return path
    End Function

    Public Shared Function GetObnerenLocalFolder() As String
        ' Per-user counterpart under LocalApplicationData; each Windows user gets a separate
        ' folder.
        Dim path As String = System.IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "Obneren\")
        If Not System.IO.Directory.Exists(path) Then System.IO.Directory.CreateDirectory(path)
        Return path
    End Function

End Class
