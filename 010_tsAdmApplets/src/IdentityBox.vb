Imports System.Data.SqlClient

''' <summary>
''' Base of the entities that carry a database ID: it reads the ID column of the reader's current row;
''' a Nothing reader leaves the ID at 0.
''' </summary>
Friend Class IdentityBox

    Private _id As Integer

    Public Sub New()
    End Sub

    Public Sub New(ByVal reader As SqlDataReader)
        If reader IsNot Nothing Then
            SetId(CInt(reader.Item("ID")))
        End If
    End Sub

    Public Function GetId() As Integer
        Return _id
    End Function

    Public Sub SetId(ByVal value As Integer)
        _id = value
    End Sub

    Public Property ID() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property

End Class
