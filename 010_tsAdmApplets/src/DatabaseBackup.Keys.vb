' The host tree key of the backup page and the separator of the server's backup messages.
Partial Public Class DatabaseBackup

    ''' <summary>The opening round bracket: the backup progress messages show only the text after the last one.</summary>
    Private Const APERTA_TONDA As String = "("

End Class

Friend NotInheritable Class SettingsHelper
    ''' <summary>The tree item of the database backup page.</summary>
    Public Const APPLET_KEY As String = "DATABASE_BACKUP"
End Class
