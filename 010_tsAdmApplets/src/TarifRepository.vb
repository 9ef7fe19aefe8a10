' Wraps the tariff stored procedures on a connection supplied by the caller. It must be open
' before any call, since the class never opens it, and only the two list reads check it for
' Nothing. Reads build a Tarif or TarifView from each reader row and dispose the reader before
' returning. Most writes use named parameters from MSSQL.NewCommand and read their outcome from
' the first parameter after ExecuteNonQuery. The last three methods add their own parameters
' instead, with the return value placed first.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class TarifRepository
    Private m_conn As SqlClient.SqlConnection

    Public Sub New(ByVal oConnection As SqlClient.SqlConnection)
        m_conn = oConnection
    End Sub

    ''' <summary>
    ''' Throws when no connection was given instead of failing inside the command. Unlike GetTarifs,
    ''' it sets no parameter.
    ''' </summary>
    Public Function GetAllTarifs() As List(Of Tarif)
        Dim l As New List(Of Tarif)
        If m_conn IsNot Nothing Then
            Const SQL As String = "Tarifs_GetList"
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, False)
            Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                While dr.Read()
                    l.Add(New Tarif(dr))
                End While
            End Using
            Return l
        Else
            Throw New Exception("Подключение к БД не установлено!")
        End If
    End Function

    Public Function GetTarifs(ByVal Planned As Integer?) As List(Of Tarif)
        Dim l As New List(Of Tarif)
        If m_conn IsNot Nothing Then
            Const SQL As String = "Tarifs_GetList"
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
            cmd.Parameters("@Planned").Value = Planned
            Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                While dr.Read()
                    l.Add(New Tarif(dr))
                End While
            End Using
            Return l
        Else
            Throw New Exception("Подключение к БД не установлено!")
        End If
    End Function

    Public Function AddTarif(ByVal Name As String, ByVal OnDate As Integer?) As Integer
        ' The OnDate argument is sent as @Planned, and the first parameter's value is returned
        ' unchanged.
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, StringResolver.DecodeString(1237701697), True)
        With cmd
            .Parameters("@Name").Value = Name
            .Parameters("@Planned").Value = OnDate
            .ExecuteNonQuery()
            Return CType(.Parameters(0).Value, Integer)
        End With
    End Function

    Public Function GetTarifViews(ByVal Planned As Integer?, ByVal OnDate As Integer?) As List(Of TarifView)
        Dim l As New List(Of TarifView)
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_GetListAt", True)

        ' A lifted comparison: when OnDate is Nothing the result is Nothing, which If treats as
        ' False. Missing, zero or negative values leave this parameter unset.
        If OnDate > 0 Then
            cmd.Parameters(StringResolver.DecodeString(1237701456)).Value = OnDate
        End If

        ' @Planned is set only when given; Planned 1 with OnDate Nothing sets only @Planned.
        If Planned.HasValue Then
            cmd.Parameters("@Planned").Value = Planned
        End If

        Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            While dr.Read()
                l.Add(New TarifView(dr))
            End While
        End Using
        Return l
    End Function

    Public Function GetTarifView(ByVal ID As Integer, ByVal Period As Integer) As TarifView
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_GetListAt", True)
        ' Both filters are set, and only the first row is turned into a TarifView.
        cmd.Parameters("@ID").Value = ID
        cmd.Parameters(StringResolver.DecodeString(1237701456)).Value = Period
        Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            If dr.Read Then
                Dim o As New TarifView(dr)
                Return o
            Else
                Return Nothing
            End If
        End Using
    End Function

    Public Function GetTarif(ByVal id As Integer) As Tarif
        ' Uses the same procedure as the views, but builds a plain Tarif from the first row and
        ' sets only @ID.
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_GetListAt", True)
        cmd.Parameters("@ID").Value = id

        Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            If dr.Read Then
                Dim o As Tarif = New Tarif(dr)
                Return o
            Else
                Return Nothing
            End If
        End Using
    End Function

    Public Function DeleteTarif(ByVal o As Tarif) As Boolean
        ' A Nothing tariff throws when ID is read; the ID check is done in DeleteTarifById.
        Return DeleteTarifById(o.ID)
    End Function
    Public Function DeleteTarifById(ByVal id As Integer) As Boolean
        If id > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_Delete", True)
            With cmd
                .Parameters("@ID").Value = id
                .ExecuteNonQuery()
                Return CType(.Parameters(0).Value, Integer) > 0
            End With
        Else
            ' Nothing converts to False, so IDs of zero or below skip the database.
            Return Nothing
        End If
    End Function

    Public Function SaveTarif(ByVal o As Tarif) As Boolean
        If o.ID > 0 Then
            ' Only ID and Name are sent; other properties of the tariff are not saved here.
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_Save", True)
            With cmd
                .Parameters("@ID").Value = o.ID
                .Parameters("@Name").Value = o.Name
            End With
            cmd.ExecuteNonQuery()
            Return CType(cmd.Parameters(0).Value, Integer) > 0
        Else
            Throw New Exception(StringResolver.DecodeString(1237699014))
        End If
    End Function

    Public Function SaveTarifView(ByVal o As TarifView) As Boolean
        If o.ID > 0 Then
            ' Sends the same two values as SaveTarif, so a TarifView saves only its name.
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_Save", True)
            With cmd
                .Parameters("@ID").Value = o.ID
                .Parameters("@Name").Value = o.Name
            End With
            cmd.ExecuteNonQuery()
            Return CType(cmd.Parameters(0).Value, Integer) > 0
        Else
            Throw New Exception(StringResolver.DecodeString(1237699014))
        End If
    End Function

    ''' <summary>
    ''' Copies a tariff with its settings under a new name; returns the new tariff's ID.
    ''' </summary>
    Public Function CopyTarif(ByVal id As Integer, ByVal newName As String) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_Copy", False)
        With cmd
            ' The return-value parameter is added first so that index 0 reads it after the call.
            ' Moving it would make the method return the ID argument instead.
            .Parameters.Add("@RETURN_VALUE", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            .Parameters.AddWithValue("@ID", id)
            .Parameters.AddWithValue("@Name", newName)
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    ''' <summary>
    ''' Copies the tariff's settings of one plan to another plan; returns the number of settings
    ''' copied.
    ''' </summary>
    Public Function CopyTarifToPlane(ByVal tarifId As Integer, ByVal planeId As Integer, ByVal fromPlaneId As Integer) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_CopyToPlane", False)
        With cmd
            .Parameters.Add("@RETURN_VALUE", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            ' AddWithValue infers each parameter's SQL type from the Integer argument.
            .Parameters.AddWithValue("@TarifID", tarifId)
            .Parameters.AddWithValue("@PlaneID", planeId)
            .Parameters.AddWithValue("@FromPlaneID", fromPlaneId)
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    ''' <summary>
    ''' Assigns the tariff to a provider (0: to none); True when the tariff was changed.
    ''' </summary>
    Public Function SetTarifProvider(ByVal tarifId As Integer, ByVal providerId As Integer) As Boolean
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Tarifs_SetProvider", False)
        With cmd
            .Parameters.Add("@RETURN_VALUE", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            .Parameters.AddWithValue("@ID", tarifId)
            ' A providerId of 0 becomes DBNull, so the provider is cleared. CObj gives both
            ' branches the type Object, and 7 is sent as 7.
            .Parameters.AddWithValue("@ProviderID", If(providerId = 0, DBNull.Value, CObj(providerId)))
            .ExecuteNonQuery()
            ' Any positive return value counts as a change; zero or negative gives False.
            Return CInt(.Parameters(0).Value) > 0
        End With
    End Function

End Class
