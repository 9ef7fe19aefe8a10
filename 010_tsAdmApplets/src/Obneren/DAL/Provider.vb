' Plain holder for a provider's ID, name and description.
Namespace Obneren.DAL
Friend Class Provider
    Public Property ID As Integer

    Public Property Description As String

    Public Property Name As String
End Class
End Namespace
