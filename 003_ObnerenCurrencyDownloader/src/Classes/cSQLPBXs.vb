' Manages PBX records through stored procedures. Add returns the new id from the first parameter,
' Delete and Save report success as a non-zero first parameter, and Details and List hand back
' open readers. Add, Delete and Save resume past errors, so failures yield 0 or False, while
' Details and List let errors reach the caller.
Namespace Classes
Class cSQLPBXs


	''' <summary>
	''' PBXType is ByRef but never written; it is "unknown" when omitted.
	''' </summary>
	Public Function Add(ByVal Name As String, Optional ByRef PBXType As String = "unknown") As Integer
		On Error Resume Next
		
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_pbxadd", True)
		cmd.Parameters("@name").Value = Name
		cmd.Parameters("@type").Value = PBXType
		cmd.ExecuteNonQuery()
		' The value is converted to Integer implicitly; if that fails, the skipped Return leaves
		' the result 0.
		Return cmd.Parameters(0).Value
		cmd = Nothing
		
	End Function
	
	
	Public Function Delete(ByVal id As Integer) As Boolean
		On Error Resume Next
		
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_pbxdelete", True)
		cmd.Parameters("@id").Value = id
		cmd.ExecuteNonQuery()
		Return (CInt(cmd.Parameters(0).Value) <> 0)
		cmd = Nothing
		
	End Function
	
	
	Public Function Details(Optional ByVal id As Integer = 0) As SqlClient.SqlDataReader
		
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_pbxdetails", True)
		' An id of zero or less leaves @id unset, so Details() sends no id at all.
		If id > 0 Then cmd.Parameters("@id").Value = id
		Return cmd.ExecuteReader
		
	End Function
	
	
	Public Function Save(ByVal id As Integer, ByVal Name As String, ByVal PBXType As String, ByVal LongDistanceCode As String, ByVal InternationalCode As String, ByVal RegionalCode As String, ByVal InternalTarifID As Integer) As Boolean
		On Error Resume Next
		
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_mc_pbxsave", True)
		cmd.Parameters("@ID").Value = id
		cmd.Parameters("@name").Value = Name
		cmd.Parameters("@type").Value = PBXType
		cmd.Parameters("@longdistancecode").Value = LongDistanceCode
		cmd.Parameters("@internationalcode").Value = InternationalCode
		cmd.Parameters("@regionalcode").Value = RegionalCode
		cmd.Parameters("@internaltarifid").Value = InternalTarifID
		
		cmd.ExecuteNonQuery()
		Return (CInt(cmd.Parameters(0).Value) <> 0)
		cmd = Nothing
		
	End Function
	
	
	Public Function List() As SqlClient.SqlDataReader
		
		Dim cmd As SqlClient.SqlCommand = NewCommand("ab_pbxlist", True)
		Return cmd.ExecuteReader
	End Function
End Class
End Namespace
