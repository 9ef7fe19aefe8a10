' Data holder for a billable service with fee, currency, code and an EnumServicePeriod period,
' shown as its Name.
Namespace Obneren.DAL
Friend Class Service
    Public Property ID As Integer

    Public Property FeeAmount As Decimal

    Public Property Name As String

    Public Property CurrencyID As Integer

    Public Property Code As String

    Public Property Description As String

    Public Property Period As EnumServicePeriod


    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
