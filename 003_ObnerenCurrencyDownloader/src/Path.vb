''' <summary>
''' Builds paths inside an "Obneren" folder under the machine-wide common application data folder,
''' joining a file name onto it for config files.
''' </summary>
Public Class ObnerenCommonPath
    Public Shared Function GetObnerenCommonFolder() As String
        Return System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Obneren")
    End Function

    Public Shared Function GetConfigFullPath(ByVal FileName As String) As String
        Return System.IO.Path.Combine(GetObnerenCommonFolder, FileName)
    End Function
End Class
