Friend NotInheritable Class PrimaryConnection
    Private cnConnHandler As SqlClient.SqlConnection
    Public Sub New(ByVal cnConnHandler As SqlClient.SqlConnection)
        Me.cnConnHandler = cnConnHandler
    End Sub
End Class
Friend NotInheritable Class SecondaryConnection
    Private cnConnHandler As SqlClient.SqlConnection
    Public Sub New(ByVal cnConnHandler As SqlClient.SqlConnection)
        Me.cnConnHandler = cnConnHandler
    End Sub
End Class
