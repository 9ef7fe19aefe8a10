' The host toolbar keys of the day types page (upper case: ToolbarPressed upper-cases the key).
Partial Public Class DayTypesEdit

    Private NotInheritable Class AdminConstants
        Public Const RefreshNode As String = "DAYTYPES_REFRESH"
        Public Const CreateNode As String = "DAYTYPES_ADD"
        Public Const DetailNode As String = "DAYTYPES_EDIT"
        Public Const RemoveNode As String = "DAYTYPES_REMOVE"
        Public Const RenameNode As String = "DAYTYPES_RENAME"
        Public Const Separator As String = "DAYTYPES_SEPARATOR"
    End Class

End Class
