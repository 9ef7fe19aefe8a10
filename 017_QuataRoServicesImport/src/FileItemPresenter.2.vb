''' <summary>
''' Presents a file by name and full path, reading its size, last-write time and extension from disk
''' through a new FileInfo on each access; FromObject fills both fields from an existing FileInfo.
''' </summary>
Public Class FileItemPresenter
    Public Property FileName As String
    Public Property FilePath As String
    Public ReadOnly Property FileSize As Int64
        Get
            ' Values reflect the file's current state; Length throws FileNotFoundException if the
            ' file is gone.
            Dim file As New System.IO.FileInfo( Me.FilePath )
            Return file.Length
        End Get
    End Property
    Public ReadOnly Property FileDateTime As String
        Get
            Dim file As New System.IO.FileInfo( Me.FilePath )
            Return file.LastWriteTime.ToString
        End Get
    End Property
    Public ReadOnly Property FileType As String
        Get
            Dim file As New System.IO.FileInfo( Me.FilePath )
            Return file.Extension
        End Get
    End Property

    Public Shared Function FromObject( ByVal NodeItem As System.IO.FileInfo ) As FileItemPresenter
        Dim ret As New FileItemPresenter( )
        ret.FileName = NodeItem.Name
        ' The computed properties all depend on this full path.
        ret.FilePath = NodeItem.FullName
        Return ret
    End Function
    Public Overrides Function ToString( ) As String
        ' Lets list controls display just the file name.
        Return Me.FileName
    End Function
End Class
