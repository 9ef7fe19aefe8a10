''' <summary>
''' One call record, kept in the settings' Items list and serialized with it as XML.
''' </summary>
<Serializable()> Public Class CallItem
    Public ID As Long = 0
    Public Datetime As DateTime
    Public DN As String = String.Empty
    Public DurationSeconds As Integer = 0
    Public Cost As Decimal = 0D
    Public Dialnumber As String = String.Empty
    Public CallType As Integer = 0

End Class
