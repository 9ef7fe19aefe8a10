' Holds only the identifier of one call item.
Namespace Obneren.DAL
	Friend Class CallItem
		Public Property ID As Long
	End Class
End Namespace
