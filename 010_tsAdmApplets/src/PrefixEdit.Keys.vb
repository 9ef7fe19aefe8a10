' The host keys of the prefixes page: its tree items are "Prefixes_<tariff ID>" (cnMain is also the
' option that holds the connection string), and its toolbar buttons.
Partial Public Class PrefixEdit

    Private Const cnMain As String = "Prefixes*"
    Private Const cnDelimeter As String = "_"
    Private Const ucRefresh As String = "PREFIX_REFRESH"
    Private Const ucSeparator As String = "PREFIX_SEPARATOR"
    Private Const ucAdd As String = "PREFIX_ADD"
    Private Const ucEdit As String = "PREFIX_EDIT"
    Private Const ucRemove As String = "PREFIX_REMOVE"
    Private Const onRename As String = "PREFIX_RENAME"

End Class
