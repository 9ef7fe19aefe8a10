Partial Public Class TelephonesEdit

    ''' <summary>The host options by the context they serve.</summary>
    Private NotInheritable Class Common
        Public Const CODE_CONTEXT_TELEPHONE_ETC As String = "ConnectionString"

        Public Shared Function GetConnectionStringByContext(ByVal settings As tsSettingsModule.SetupSettings, ByVal context As String) As String
            Return CStr(settings.GetOption(context))
        End Function
    End Class

End Class
