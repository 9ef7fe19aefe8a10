''' <summary>
''' Succeeded stays False and FileCount stays 0 until the worker sets them.
''' </summary>
Friend NotInheritable Class ArchiveWorkArgs
   Public SourcePath As String
   Public TargetPath As String
   Public DeleteSource As Boolean
   Public FileCount As Integer
   Public Succeeded As Boolean
   ' What the archive wizard's workers take: the calls' filter, the archive file, whether exported
   ' calls are then deleted, whether restored calls keep their IDs, and the PBX restored calls go to.
   Public Filter As String
   Public FileName As String
   Public Archive As Boolean
   Public NoRestoreID As Boolean
   Public EquipmentID As Integer
End Class
