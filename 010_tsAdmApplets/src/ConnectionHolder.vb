' Keeps the SqlConnection given to its constructor in a private field.
Imports System.Data.SqlClient

Friend NotInheritable Class ConnectionHolder
    Private _connection As SqlConnection

    Public Sub New(ByVal sqlConnection As SqlConnection)
        _connection = sqlConnection
    End Sub
End Class
