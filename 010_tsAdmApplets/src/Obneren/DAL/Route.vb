' A PBX route record with provider, abonent, hardware and credit fields. Its kind is worked out
' from RouteNumber, Trunk and Gateway rather than stored. ItemType, ItemName and
' ItemTypeDescription share one branching: RouteNumber -1 and -2 are special values, and any other
' number is split by whether Trunk is -1. ItemTypeDescription and the start of ItemName give the
' same resource text for each kind, so all three must be changed together.
Imports tsAdmApplets.Obneren
Namespace Obneren.DAL
Friend Class Route
    Public Property ID As Integer

    Public Property PBXID As Integer

    Public Property Name As String

    Public Property RouteNumber As Integer

    Public Property Trunk As Integer

    Public Property Gateway As String

    Public Property AccessCode As String

    Public Property ProviderID As Integer

    Public Property ProviderID2 As Integer

    Public Property AbonentID As Integer

    Public Property HardwareID As String

    Public Property CreditType As Integer

    Public Property Credit As Decimal

    Public Property Debit As Decimal

    Public Property LastRestrictDate As DateTime?

    Public Property RestrictStatus As Integer

    Public Property IsRemoteCabinet As Boolean

    Public Property RemoteCode As String

    Public ChildsCount As Integer

    ''' <summary>
    ''' The two kinds with no detail get the kind's text alone. The others get that text, a decoded
    ''' string and a detail. For example, RouteNumber 12 with Trunk -1 gives GetText219's text, the
    ''' decoded string and "12".
    ''' </summary>
    Public ReadOnly Property ItemName As String
        Get
            If Me.RouteNumber = -1 Then
                Return ResourceStrings.GetText008()
            ElseIf Me.RouteNumber = -2 Then
                ' A null Gateway counts as empty, matching ItemType.
                If String.IsNullOrEmpty(Gateway) Then
                    Return ResourceStrings.GetText005()
                Else
                    Return ResourceStrings.GetText127() & StringResolver.DecodeString(1237676253) & Gateway
                End If
            Else
                If Me.Trunk = -1 Then
                    Return ResourceStrings.GetText219() & StringResolver.DecodeString(1237676253) & CStr(Me.RouteNumber)
                Else
                    ' The trunk is shown here, not the route number, so RouteNumber 12 with Trunk
                    ' 3 ends in "3".
                    Return ResourceStrings.GetText247() & StringResolver.DecodeString(1237676253) & CStr(Me.Trunk)
                End If
            End If
        End Get

    End Property

    ''' <summary>
    ''' Several names share a value, so a kind of 1 is equal to NPSLocal, Trunk, route_add and PBX
    ''' alike. Group (6) is never returned by ItemType.
    ''' </summary>
    Public Enum RouteItemKind
        NPSLocal = 1
        SIPReg = 2
        ODT = 3
        ODTDNo = 4
        Terminal = 5
        ' The same kinds under the names the route editor, the routes list and the repository use
        ' (other versions of this enum): parent kinds 1 to 3 take children, a wildcard is a route by
        ' number (ODT), a universal wildcard a route on a given trunk (ODTDNo), a single route a
        ' terminal by gateway.
        Trunk = 1
        GatewayGroup = 2
        WildCard = 3
        UniversalWildCard = 4
        SingleRoute = 5
        route_add = 1
        route_cat = 2
        contract_add = 3
        PBX = 1
        Pool = 2
        Group = 6
        Route = 3
        Line = 4
        InnLine = 5
    End Enum

    Public ReadOnly Property ItemTypeDescription() As String
        Get
            ' Cases match by value, so any duplicate name would match the same way. Case Else is
            ' reached only for values ItemType never returns.
            Select Case ItemType
                Case RouteItemKind.NPSLocal
                    Return ResourceStrings.GetText008()
                Case RouteItemKind.SIPReg
                    Return ResourceStrings.GetText005()
                Case RouteItemKind.ODT
                    Return ResourceStrings.GetText219()
                Case RouteItemKind.ODTDNo
                    Return ResourceStrings.GetText247()
                Case RouteItemKind.Terminal
                    Return ResourceStrings.GetText127()
                Case Else
                    Return String.Empty
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The checks run in order. RouteNumber -1 wins whatever Trunk holds, and so does -2, where
    ''' Gateway then decides between SIPReg and Terminal.
    ''' </summary>
    Public ReadOnly Property ItemType() As RouteItemKind
        Get
            If Me.RouteNumber = -1 Then
                Return RouteItemKind.NPSLocal
            ElseIf Me.RouteNumber = -2 Then
                If String.IsNullOrEmpty(Gateway) Then
                    Return RouteItemKind.SIPReg
                Else
                    Return RouteItemKind.Terminal
                End If
            Else
                If Me.Trunk = -1 Then
                    Return RouteItemKind.ODT
                Else
                    Return RouteItemKind.ODTDNo
                End If
            End If
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return Name
    End Function
End Class
End Namespace
