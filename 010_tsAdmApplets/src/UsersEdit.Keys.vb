' The host toolbar keys of the users page (upper case: ToolbarPressed upper-cases the key).
Partial Public Class UsersEdit

    Private Const ConfPageAdd As String = "USERS_ADD"
    Private Const ConfPageEdit As String = "USERS_EDIT"
    Private Const ConfPageRemove As String = "USERS_REMOVE"
    Private Const ConfPageRefresh As String = "USERS_REFRESH"
    Private Const ConfPageGeneralMenu As String = "USERS_SEPARATOR"

End Class
