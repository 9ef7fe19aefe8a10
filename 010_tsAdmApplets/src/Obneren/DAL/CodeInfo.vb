' Pairs a code with its name and displays them as "Code:Name".
Namespace Obneren.DAL
	Public Class CodeInfo
		Public Name As String
		Public Code As String

		Public Overrides Function ToString() As String
			Return Code & ":" & Name
		End Function
	End Class
End Namespace
