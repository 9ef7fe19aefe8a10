Partial Public Class CurrencyEdit

    ''' <summary>The host option that holds the connection string.</summary>
    Private Const OPTION_CONNECTIONSTRING As String = "ConnectionString"

End Class
