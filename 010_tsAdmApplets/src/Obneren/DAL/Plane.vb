' Data holders for a plane and for a service attached to it. A PlaneService points back to its
' plane through PlaneID and carries the service's ID and name, an amount and an optional date
' range.
Namespace Obneren.DAL
<Serializable()> _
Friend Class Plane
    Public Property ID As Integer

    Public Property Description As String

    Public Property Name As String

    Public Property ServicesCount As Integer

    Public Property DNsCount As Integer

    Public Property IsActive As Boolean


    ''' <summary>
    ''' New planes start active, and IsActive is the only property given a value here.
    ''' </summary>
    Public Sub New()
        IsActive = True
    End Sub

    ''' <summary>
    ''' A plane shows as its Name wherever it is turned into text. A null Name gives Nothing.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class


Friend Class PlaneService
    Public Property ID As Integer

    Public Property PlaneID As Integer

    Public Property FromDate As DateTime?

    Public Property ToDate As DateTime?

    Public Property Description As String

    Public Property Amount As Decimal

    Public Property ServiceID As Integer

    Public Property ServiceName As String
End Class
End Namespace
