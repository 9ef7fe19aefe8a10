' Holds one dated rate from one currency to another, with both currency names.
Namespace Obneren.DAL
	Friend Class CurrencyRate
		Public Property ID As Integer
		Public Property CurrencyID As Integer
		Public Property ToCurrencyID As Integer
		Public Property RateDate As Date
		Public Property RateValue As Decimal
		Public Property ToCurrencyName As String
		Public Property CurrencyName As String
	End Class
End Namespace
