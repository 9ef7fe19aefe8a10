' Wraps a file for display: FromObject copies a FileInfo's name and full path, and ToString shows
' the name. Size, write time and extension are read again from disk through FilePath on each
' property access.
Imports System.Reflection

<Obfuscation(Exclude:=True)> _
Public Class FileItemPresenter
    Public Property FileName As String
    Public Property FilePath As String

    ''' <summary>
    ''' Throws if FilePath names no existing file, because FileInfo.Length needs the file to be
    ''' there.
    ''' </summary>
    Public ReadOnly Property FileSize As Long
        Get
            Dim f As New IO.FileInfo(FilePath)
            Return f.Length
        End Get
    End Property

    Public ReadOnly Property FileDateTime As String
        Get
            Dim f As New IO.FileInfo(FilePath)
            Return f.LastWriteTime.ToString()
        End Get
    End Property

    Public ReadOnly Property FileType As String
        Get
            Dim f As New IO.FileInfo(FilePath)
            Return f.Extension
        End Get
    End Property

    Public Shared Function FromObject(NodeItem As IO.FileInfo) As FileItemPresenter
        Dim i As New FileItemPresenter
        i.FileName = NodeItem.Name
        i.FilePath = NodeItem.FullName
        Return i
    End Function

    Public Overrides Function ToString() As String
        Return FileName
    End Function
End Class
