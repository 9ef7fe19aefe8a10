' The host option and tree keys of the call export page, and the file its settings are kept in.
Partial Public Class CallExportEdit

    Private Const COMPATIBLE_CONNECTION_STRING As String = "ConnectionString"
    Private Const COMPATIBLE_DATASOURCE As String = "ServerName"
    Private Const COMPATIBLE_DATABASE As String = "DatabaseName"
    Private Const SECTION_KEY_ADVANCED As String = "ADVANCED"
    Private Const SECTION_KEY_CALL_EXPORT As String = "CALL_EXPORT"
    Private Const SECTION_KEY_SERVER As String = "SERVER"
    Private Const CALL_EXPORT_DESCRIPTION As String = "Call export"
    Private Const CALL_EXPORT_SETTINGS_FILENAME As String = "ExportScripts"

End Class
