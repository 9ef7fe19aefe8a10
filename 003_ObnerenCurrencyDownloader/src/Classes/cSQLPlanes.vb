' Handles plane records with one stored-procedure pattern. Add gives the new id, Delete and Save
' give True on a non-zero first parameter, and Details and List return open readers. Only the
' writing methods resume past errors.
Namespace Classes
Class cSQLPlanes
	Public Function Add(ByVal Name As String) As Integer
		On Error Resume Next
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_planeadd", True)
		cmd.Parameters("@name").Value = Name
		cmd.ExecuteNonQuery()
		' A failed execute or conversion leaves the default 0 as the returned id.
		Return cmd.Parameters(0).Value
		cmd = Nothing
	End Function
	
	Public Function Delete(ByVal id As Integer) As Boolean
		On Error Resume Next
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_planedelete", True)
		cmd.Parameters("@id").Value = id
		cmd.ExecuteNonQuery()
		Return (CInt(cmd.Parameters(0).Value) <> 0)
		cmd = Nothing
	End Function
	
	''' <summary>
	''' id defaults to Nothing, which for Integer is 0, so the id filter is skipped.
	''' </summary>
	Public Function Details(Optional ByVal id As Integer = Nothing) As SqlClient.SqlDataReader
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_planedetails", True)
		If id > 0 Then cmd.Parameters("@id").Value = id
		Return cmd.ExecuteReader
	End Function
	
	Public Function List() As SqlClient.SqlDataReader
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_planelist", True)
		Return cmd.ExecuteReader
	End Function
	
	Public Function Save(ByVal id As Integer, ByVal Name As String, ByVal Description As String) As Boolean
		On Error Resume Next
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_planesave", True)
		cmd.Parameters("@id").Value = id
		cmd.Parameters("@name").Value = Name
		cmd.Parameters("@description").Value = Description
		
		cmd.ExecuteNonQuery()
		Return (CInt(cmd.Parameters(0).Value) <> 0)
		cmd = Nothing
		
	End Function
End Class
End Namespace
