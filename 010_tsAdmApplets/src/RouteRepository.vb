' Reads and writes routes and route tree items through stored procedures on a caller-supplied,
' open SqlConnection. Query methods add their own parameters by name to commands made by
' MSSQL.NewCommand with False, and build a Route from each row they read. Update and delete
' methods use commands made with True and index parameters by name, expecting them on the command.
' Write methods return the procedure's result from Parameters(0); GetTranIDWildCard and GetTranID
' add a return-value parameter first so that position holds the procedure's return code, and
' AddRoute and AddFeatureRoute only forward to those two.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class RouteRepository
    Private _connection As SqlConnection

    Public Sub New(ByVal sqlConnection As SqlConnection)
        _connection = sqlConnection
    End Sub

    Public Function GetRoutesForPbx(ByVal pbx As PBX) As List(Of Route)
        Return GetRoutesByPbxId(pbx.ID)
    End Function

    Public Function GetRoutesByPbxId(ByVal pbxId As Integer) As List(Of Route)
        Dim Routes As New List(Of Route)
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, "tsp_RouteTreeGetItems", False)
        cmd.Parameters.AddWithValue("pbxid", pbxId)
        Using reader As SqlDataReader = cmd.ExecuteReader
            While reader.Read
                Routes.Add(New Route(reader))
            End While
        End Using
        Return Routes
    End Function

    Public Function SaveRoute(ByVal route As Route) As Integer
        Dim cmd As SqlCommand = _
            MSSQL.NewCommand(_connection, "tsp_RouteAdd", True)

        With cmd
            .Parameters("@id").Value = route.ID
            .Parameters("@name").Value = route.Name
            .Parameters("@code").Value = route.AccessCode
            .Parameters("@providerid").Value = route.ProviderID
            .Parameters("@abonentid").Value = route.AbonentID
            .Parameters("@hardwareID").Value = route.HardwareID
            .Parameters("@creditType").Value = route.CreditType
            .Parameters("@credit").Value = route.Credit
            .Parameters("@isRemoteCabinet").Value = route.IsRemoteCabinet
            .Parameters("@remoteCode").Value = route.RemoteCode
            .Parameters("@providerId2").Value = route.ProviderID2

            .ExecuteNonQuery()
            Return .Parameters(0).Value
        End With
    End Function

    Public Function UpdateRouteValue(ByVal route As Route, ByVal value As String) As Boolean
        If route.ID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, "tsp_RouteUpdateField", True)
            With cmd
                .Parameters("@id").Value = route.ID

                ' The item kind picks which value is updated. PBX, Pool and Group items cannot be
                ' edited and give False with no database call. Line and InnLine parse value with
                ' CInt, so non-numeric text throws, while "12" for a Line sets @line to 12. A kind
                ' not listed here runs the procedure with only @id set.
                Select Case route.ItemType
                    Case DAL.Route.RouteItemKind.PBX,
                            DAL.Route.RouteItemKind.Pool,
                            DAL.Route.RouteItemKind.Group
                        Return False

                    Case DAL.Route.RouteItemKind.Route
                        .Parameters("@name").Value = value

                    Case DAL.Route.RouteItemKind.Line
                        .Parameters("@line").Value = CInt(value)

                    Case DAL.Route.RouteItemKind.InnLine
                        .Parameters("@innLine").Value = CInt(value)
                End Select

                .ExecuteNonQuery()

                Return CInt(.Parameters(0).Value) > 0
            End With
        End If

        ' Reached only when route.ID is zero or less; Nothing converts to False for a Boolean.
        Return Nothing
    End Function

    Public Function DeleteRoute(ByVal route As Route) As Boolean
        Return DeleteRouteById(route.ID)
    End Function

    Public Function DeleteRouteById(ByVal routeId As Integer) As Boolean

        ' Same guard as UpdateRouteValue: IDs of zero or less return Nothing, which is False,
        ' without a database call.
        If routeId > 0 Then
            Dim cmd As SqlCommand = _
                MSSQL.NewCommand(_connection, "tsp_RouteDelete", True)

            With cmd
                .Parameters("@id").Value = routeId

                .ExecuteNonQuery()

                Return CInt(.Parameters(0).Value) > 0
            End With
        End If

        Return Nothing
    End Function

    Public Function GetRouteById(ByVal routeId As Integer) As Route
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, "tsp_RouteTreeGetItems", False)

        ' The parameter is added with DBNull and then given the ID; only the first row returned
        ' becomes a Route, and no row gives Nothing.
        cmd.Parameters.AddWithValue("id", DBNull.Value)
        cmd.Parameters("id").Value = routeId

        Using reader As SqlDataReader = cmd.ExecuteReader
            If reader.Read Then
                Dim route As New Route(reader)
                Return route
            End If
        End Using

        Return Nothing
    End Function

    Public Function SearchRoutes(ByVal routeId As Integer, ByVal abonentId As Integer, _
                              ByVal noGroups As Boolean) As List(Of Route)
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, "tsp_RouteGetActive", False)
        ' Zero or negative IDs leave their parameter out entirely, abonentId is sent as pbxid, and
        ' noGroups is always sent. Example: SearchRoutes(0, 5, True) sends only pbxid = 5 and
        ' noGroups = True.
        If routeId > 0 Then
            cmd.Parameters.AddWithValue("id", routeId)
        End If

        If abonentId > 0 Then
            cmd.Parameters.AddWithValue("pbxid", abonentId)
        End If

        cmd.Parameters.AddWithValue("noGroups", noGroups)

        Dim routes As New List(Of DAL.Route)

        Using reader As SqlDataReader = cmd.ExecuteReader
            While reader.Read
                routes.Add(New DAL.Route(reader))
            End While
        End Using

        Return routes
    End Function

    ''' <summary>
    ''' The ID of the PBX's route with this number on this trunk (-1: any trunk), added first when
    ''' there is none.
    ''' </summary>
    Public Function GetTranIDWildCard(ByVal pbxId As Integer, ByVal routeNumber As Integer, ByVal trunk As Integer) As Integer
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, "tsp_RouteAddNumber", False)
        With cmd
            ' Added before the other parameters so that Parameters(0) is the procedure's return
            ' value, which the method returns as the route ID.
            .Parameters.Add("@RETURN_VALUE", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            .Parameters.AddWithValue("@PBXID", pbxId)
            .Parameters.AddWithValue("@RouteNumber", routeNumber)
            .Parameters.AddWithValue("@Trunk", trunk)
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    ''' <summary>
    ''' The ID of the PBX's terminal route to this gateway, added first when there is none.
    ''' </summary>
    Public Function GetTranID(ByVal pbxId As Integer, ByVal gateway As String) As Integer
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, "tsp_RouteAddGateway", False)
        With cmd
            ' As in GetTranIDWildCard, the return-value parameter must stay first for
            ' Parameters(0) to read it.
            .Parameters.Add("@RETURN_VALUE", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            .Parameters.AddWithValue("@PBXID", pbxId)
            .Parameters.AddWithValue("@Gateway", gateway)
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    ''' <summary>
    ''' Same call as GetTranIDWildCard under another name.
    ''' </summary>
    Public Function AddRoute(ByVal pbxId As Integer, ByVal routeNumber As Integer, ByVal trunk As Integer) As Integer
        Return GetTranIDWildCard(pbxId, routeNumber, trunk)
    End Function

    Public Function AddFeatureRoute(ByVal pbxId As Integer, ByVal gateway As String) As Integer
        Return GetTranID(pbxId, gateway)
    End Function

End Class
