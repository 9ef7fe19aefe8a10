''' <summary>
''' Succeeded stays False and FileCount stays 0 until the worker sets them.
''' </summary>
Friend NotInheritable Class ArchiveWorkArgs
   Public SourcePath As String
   Public TargetPath As String
   Public DeleteSource As Boolean
   Public FileCount As Integer
   Public Succeeded As Boolean
End Class
