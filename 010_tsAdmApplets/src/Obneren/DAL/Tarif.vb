' Tarif is a named tariff with an optional provider. TarifModifier holds one rate row of a tariff,
' keyed by day type and a time range, and is filled from the current row of an open SqlDataReader.
Imports System.Data.SqlClient
Namespace Obneren.DAL
Friend Class Tarif
    Public Property ID As Integer

    ''' <summary>
    ''' Nullable, so a tariff may have no provider.
    ''' </summary>
    Public Property ProviderID As Integer?

    Public Property Name As String

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class

Friend Class TarifModifier
    ''' <summary>
    ''' The reader must already sit on a row. Each column is read by a decoded name and converted
    ''' with CInt or CDec, so a DBNull value or a missing column throws instead of giving a default.
    ''' </summary>
    Public Sub New(ByVal rs As SqlDataReader)
        With rs
            Me.ID = CInt(.Item(StringResolver.DecodeString(1237664641)))
            Me.TarifID = CInt(.Item(StringResolver.DecodeString(1237675151)))
            Me.DayType = CInt(.Item(StringResolver.DecodeString(1237652367)))
            Me.TimeFrom = CInt(.Item(StringResolver.DecodeString(1237653057)))
            Me.TimeTo = CInt(.Item(StringResolver.DecodeString(1237653024)))
            Me.Tarif = CDec(.Item(StringResolver.DecodeString(1237653122)))
        End With
    End Sub

    Public Property ID As Integer

    Public Property TarifID As Integer

    Public Property DayType As Integer

    Public Property TimeFrom As Integer

    Public Property TimeTo As Integer

    Public Property Tarif As Decimal


End Class

End Namespace
