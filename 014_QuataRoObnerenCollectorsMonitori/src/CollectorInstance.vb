Imports System.Net
Imports System.Globalization

''' <summary>
''' One collector's state, as its last heartbeat datagram tells it. The datagram is one line of text with
''' the fields separated by ";":
'''   ConfigName;PortState;SQLServerState;LastCallDate
''' The states are given by name (Open or Closed); LastCallDate is yyyy-MM-dd HH:mm:ss, or empty when the
''' collector has had no call yet. LastPing is the time the datagram came in; a collector is told apart by
''' its address and configuration name.
''' </summary>
Public Class CollectorInstance
    Public Enum EnumDataSourceConnectionState
        Open
        Closed
    End Enum
    Public Enum EnumSQLConnectionState
        Open
        Closed
    End Enum
    Public Const FieldSeparator As Char = ";"c
    Public Const DateFormat As String = "yyyy-MM-dd HH:mm:ss"

    Public ItemKey As String
    Public IPAddress As String
    Public ConfigName As String
    Public LastPing As Date
    Public LastCallDate As Date
    Public PortState As EnumDataSourceConnectionState
    Public SQLServerState As EnumSQLConnectionState
    Public IsAliveNotifyState As Boolean
    Public IsDatasourceOfflineNotifyState As Boolean
    Public IsNoCallsNotifyState As Boolean
    Public IsSQLOfflineNotifyState As Boolean

    Public Sub New(ByVal szData As String, ByVal RemoteIP As IPEndPoint)
        Dim Fields() As String = szData.Trim.Split(FieldSeparator)
        ConfigName = Fields(0)
        PortState = CType([Enum].Parse(GetType(EnumDataSourceConnectionState), Fields(1), True), EnumDataSourceConnectionState)
        SQLServerState = CType([Enum].Parse(GetType(EnumSQLConnectionState), Fields(2), True), EnumSQLConnectionState)
        If Fields(3).Length > 0 Then LastCallDate = Date.ParseExact(Fields(3), DateFormat, CultureInfo.InvariantCulture)
        IPAddress = RemoteIP.Address.ToString
        ItemKey = IPAddress & "/" & ConfigName
        LastPing = Date.Now
    End Sub

    ''' <summary>The datagram a collector sends for these values (LastCallDate Nothing: no call yet).</summary>
    Public Shared Function ToDatagram(ByVal ConfigName As String, ByVal PortState As EnumDataSourceConnectionState,
                                      ByVal SQLServerState As EnumSQLConnectionState, ByVal LastCallDate As Date) As String
        Return String.Join(FieldSeparator, ConfigName, PortState.ToString, SQLServerState.ToString,
                           If(LastCallDate = Nothing, "", LastCallDate.ToString(DateFormat, CultureInfo.InvariantCulture)))
    End Function
End Class
