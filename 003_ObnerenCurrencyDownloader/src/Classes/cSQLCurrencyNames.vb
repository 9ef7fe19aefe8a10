' Fetches currency rows as an open reader and reads the main currency id from the first output
' parameter.
Namespace Classes
Class cSQLCurrencyNames


	Public Function Details(Optional ByVal id As Integer = Nothing) As SqlClient.SqlDataReader
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_currencydetails", True)
		' With the default id of 0, @id stays unset.
		If id > 0 Then cmd.Parameters("@id").Value = id
		Return cmd.ExecuteReader
	End Function
	
	
	Public Function GetMainCurrency() As Integer
		On Error Resume Next
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_maincurrencyid", True)
		cmd.ExecuteNonQuery()
		Return cmd.Parameters(0).Value
		cmd = Nothing
	End Function
End Class
End Namespace
