Namespace Obneren.DAL
	''' <summary>
	''' Holds one currency's identifier, name, code, description and optional current rate, and
	''' builds the text shown for it.
	''' </summary>
	Friend Class CurrencyName
		Public Property ID As Integer
		Public Property Name As String
		Public Property Code As String
		Public Property Description As String
		Public Property CurrentRate As Decimal?

		''' <summary>
		''' Description must not be Nothing. Example: "USD (Dollar)".
		''' </summary>
		Public ReadOnly Property DisplayText() As String
			Get
				' An empty Description adds no suffix, so the result is just Name, for example
				' "USD".
				Return Name & If(Description.Length > 0, String.Format(" ({0})", Description), String.Empty)
			End Get
		End Property

		''' <summary>
		''' Returns the bare Name, without the description suffix that DisplayText adds.
		''' </summary>
		Public Overrides Function ToString() As String
			Return Name
		End Function
	End Class
End Namespace
