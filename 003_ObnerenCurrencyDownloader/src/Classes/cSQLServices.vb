' Handles service records in the same way as the other lookup classes. Add returns the new id,
' Delete and Save report True for a non-zero first parameter, and Details and List return open
' readers. Only the writes resume past errors.
Namespace Classes
Class cSQLServices
	Public Function Add(ByVal Name As String) As Integer
		On Error Resume Next
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_serviceadd", True)
		cmd.Parameters("@name").Value = Name
		cmd.ExecuteNonQuery()
		' A failed add returns 0, since the skipped Return leaves the Integer default.
		Return cmd.Parameters(0).Value
		cmd = Nothing
	End Function
	
	Public Function Delete(ByVal id As Integer) As Boolean
		On Error Resume Next
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_servicedelete", True)
		cmd.Parameters("@id").Value = id
		cmd.ExecuteNonQuery()
		Return (CInt(cmd.Parameters(0).Value) <> 0)
		cmd = Nothing
	End Function
	
	Public Function Details(Optional ByVal id As Integer = Nothing) As SqlClient.SqlDataReader
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_servicedetails", True)
		' Omitting id leaves it at 0, so @id is not set.
		If id > 0 Then cmd.Parameters("@id").Value = id
		Return cmd.ExecuteReader
	End Function
	
	Public Function List() As SqlClient.SqlDataReader
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_servicelist", True)
		Return cmd.ExecuteReader
	End Function
	
	Public Function Save(ByVal id As Integer, ByVal Name As String, ByVal Description As String) As Boolean
		On Error Resume Next
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_servicesave", True)
		cmd.Parameters("@id").Value = id
		cmd.Parameters("@name").Value = Name
		cmd.Parameters("@description").Value = Description
		
		cmd.ExecuteNonQuery()
		Return (CInt(cmd.Parameters(0).Value) <> 0)
		cmd = Nothing
		
	End Function
End Class
End Namespace
