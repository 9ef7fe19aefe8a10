' Serializable data holder for a PBX dialling prefix: code, replacement, provider, number length,
' mask flag and a validity range, shown as its Name.
Namespace Obneren.DAL
<Serializable()> _
Public Class Prefix
    Public Property ID As Integer

    Public Property PBXID As Integer

    Public Property Name As String

    Public Property Code As String

    Public Property ReplaceTo As String

    Public Property ProviderID As Integer

    Public Property NumberLength As Integer

    Public Property IsMask As Boolean

    Public Property FromDate As Date

    ''' <summary>
    ''' Unlike PlaneService, both dates are non-nullable, so an unset one holds Date.MinValue.
    ''' </summary>
    Public Property ToDate As Date
    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
