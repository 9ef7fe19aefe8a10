''' <summary>
''' Exception type that can be created empty or with a message and an inner exception.
''' </summary>
<Serializable()> _
Public Class ComRegistrationException
    Inherits System.Exception

    Public Sub New()
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As System.Exception)
        MyBase.New(message, inner)
    End Sub

End Class
