' Loads and saves tariff settings, each linking a phone system, a tariff and a date, through
' stored procedures on a connection passed in at construction. Reads map every reader row to a
' TarifSetting. Writes fill named parameters and read the first parameter back after execution as
' an ID or affected-row count. Saving a new setting takes two calls in order: tarifs_insert
' creates the row and yields its ID, then tarif_update_individual fills in the pricing fields
' under that ID. The read methods throw ERR_NO_CONNECTION when the connection field is Nothing.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class TarifSettingRepository
    Private rconn As SqlClient.SqlConnection

    Public Sub New(ByVal _conn As SqlClient.SqlConnection)
        Me.rconn = _conn
    End Sub

    Public Function ListTarifSettings(ByVal _nr As Nullable(Of Integer)) As List(Of TarifSetting)
        Dim ret As New List(Of TarifSetting)
        If rconn Is Nothing Then Throw New Exception(ERR_NO_CONNECTION)

        ' The command is built by hand rather than through MSSQL.NewCommand, so only the single
        ' parameter added below exists on it.
        Dim Cmd As New SqlClient.SqlCommand(String.Empty, rconn)
        Cmd.CommandType = CommandType.StoredProcedure
        ' A value selects tarif_select_ByTarifName filtered by @ID; Nothing selects
        ' tarif_select_all. For example, 5 runs the filtered procedure with @ID = 5.
        If _nr.HasValue Then
            Cmd.CommandText = "tarif_select_ByTarifName"
            Cmd.Parameters.AddWithValue("@ID", _nr)
        Else
            Cmd.CommandText = "tarif_select_all"
        End If
        Using rdr As SqlClient.SqlDataReader = Cmd.ExecuteReader()
            While rdr.Read()
                Dim tv As New TarifSetting(rdr)
                ret.Add(tv)
            End While
        End Using

        Return ret
    End Function
    ''' <summary>
    ''' Each filter is set only when it has a value. A Nothing filter leaves its parameter as
    ''' MSSQL.NewCommand created it.
    ''' </summary>
    Public Function SearchTarifSettings(ByVal _PhoneSystemID As Nullable(Of Integer), ByVal _currencyID As Nullable(Of Integer),
                      ByVal _id As Nullable(Of Integer)) As List(Of TarifSetting)
        Dim ret As New List(Of TarifSetting)
        If rconn Is Nothing Then Throw New Exception(ERR_NO_CONNECTION)

        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "tarif_select_individual", True)

        If _PhoneSystemID.HasValue Then cmd.Parameters("@PhoneSysID").Value = _PhoneSystemID
        ' The currency argument is written to @TarifID.
        If _currencyID.HasValue Then cmd.Parameters("@TarifID").Value = _currencyID
        If _id.HasValue Then cmd.Parameters("@ID").Value = _id
        Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            While rdr.Read()
                Dim tv As New TarifSetting(rdr)
                ret.Add(tv)
            End While
        End Using

        Return ret
    End Function
    Public Function GetTarifSetting(ByVal ID As Integer) As TarifSetting
        Dim ret As New List(Of TarifSetting)
        If rconn Is Nothing Then Throw New Exception(ERR_NO_CONNECTION)

        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "tarif_select_individual", True)
        cmd.Parameters("@ID").Value = ID
        Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            If rdr.Read() Then
                Dim tv As New TarifSetting(rdr)
                Return tv
            End If
        End Using

        Return Nothing
    End Function

    ''' <summary>
    ''' Creates only the link of phone system, tariff and date; no pricing field is set here. The
    ''' first parameter, read after execution, is returned as the new ID.
    ''' </summary>
    Public Function CreateTarifSetting(ByVal phonesysid As Integer, ByVal curid As Integer, ByVal recdate As Date) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "tarifs_insert", True)
        Dim ret As Integer
        With cmd
            .Parameters("@PhoneSysID").Value = phonesysid
            .Parameters("@TarifID").Value = curid
            .Parameters("@RecDate").Value = recdate
            .ExecuteNonQuery()
            ret = CInt(.Parameters(0).Value)

        End With
        Return ret
    End Function

    ''' <summary>
    ''' The insert must run first because the update is keyed by the ID it returns. That ID is also
    ''' written into Tarif.ID, so the caller's object changes. The insert's ID is returned, not the
    ''' update's result. If the update throws, the inserted row already exists.
    ''' </summary>
    Public Function SaveTarifSetting(ByVal Tarif As TarifSetting) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "tarifs_insert", True)
        Dim ret As Integer
        With cmd
            ' PlaneID is the value sent as @PhoneSysID.
            .Parameters("@PhoneSysID").Value = Tarif.PlaneID
            .Parameters("@TarifID").Value = Tarif.TarifID
            .Parameters("@RecDate").Value = Tarif.RecDate
            .ExecuteNonQuery()
            ret = CInt(.Parameters(0).Value)
            Tarif.ID = ret
        End With

        cmd = MSSQL.NewCommand(rconn, "tarif_update_individual", True)
        With cmd
            .Parameters("@ID").Value = Tarif.ID

            ' RecDate is sent even when it has no value, unlike in UpdateTarifSetting.
            .Parameters("@RecDate").Value = Tarif.RecDate
            .Parameters("@CurrencyID").Value = Tarif.CurrencyID
            .Parameters("@Tarif").Value = Tarif.Tarif
            .Parameters("@RoundTo").Value = Tarif.RoundTo
            .Parameters("@FreeSeconds").Value = Tarif.FreeSeconds
            .Parameters("@SubstractSeconds").Value = Tarif.SubstractSeconds
            .Parameters("@RoundCostTo").Value = Tarif.RoundCostTo
            .Parameters("@ConnectionCostBound").Value = Tarif.ConnectionCostBound
            .Parameters("@ConnectionCostBefore").Value = Tarif.ConnectionCostBefore
            .Parameters("@ConnectionCostAfter").Value = Tarif.ConnectionCostAfter
            .Parameters("@RoundDurationDown").Value = Tarif.RoundDurationDown
            .Parameters("@RoundCostDown").Value = Tarif.RoundCostDown
            .Parameters("@RoundFirstMinute").Value = Tarif.RoundFirstMinute
            .Parameters("@NoAccounts").Value = Tarif.NoAccounts
            .Parameters("@AccountsDescription").Value = Tarif.AccountsDescription
            .Parameters("@AccountsDNs").Value = Tarif.AccountsDNs
            .ExecuteNonQuery()
        End With
        Return ret
    End Function

    ''' <summary>
    ''' Delegates with the object's ID. A Nothing argument raises NullReferenceException before any
    ''' database call.
    ''' </summary>
    Public Function DeleteTarifSetting(ByVal Tarif As TarifSetting) As Boolean
        Return DeleteTarifSettingById(Tarif.ID)
    End Function
    Public Function DeleteTarifSettingById(ByVal id As Integer) As Boolean
        ' IDs of zero or below return False without a database call. Otherwise the result is True
        ' only if the first parameter reports at least one affected row.
        If id > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "tarif_delete", True)
            With cmd
                .Parameters("@ID").Value = id
                .ExecuteNonQuery()
            End With
            Dim affectedrows As Integer = CInt(cmd.Parameters(0).Value)
            Return affectedrows > 0
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes every pricing field for an existing row. An ID of zero or below throws ERR_NODBID
    ''' instead of returning False as the delete methods do.
    ''' </summary>
    Public Function UpdateTarifSetting(ByVal Tarif As TarifSetting) As Boolean
        If Tarif.ID > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "tarif_update_individual", True)
            With cmd
                .Parameters("@ID").Value = Tarif.ID

                ' A missing RecDate leaves @RecDate as MSSQL.NewCommand created it rather than
                ' sending a value.
                If Tarif.RecDate.HasValue Then .Parameters("@RecDate").Value = Tarif.RecDate
                .Parameters("@CurrencyID").Value = Tarif.CurrencyID
                .Parameters("@Tarif").Value = Tarif.Tarif
                .Parameters("@RoundTo").Value = Tarif.RoundTo
                .Parameters("@FreeSeconds").Value = Tarif.FreeSeconds
                .Parameters("@SubstractSeconds").Value = Tarif.SubstractSeconds
                .Parameters("@RoundCostTo").Value = Tarif.RoundCostTo
                .Parameters("@ConnectionCostBound").Value = Tarif.ConnectionCostBound
                .Parameters("@ConnectionCostBefore").Value = Tarif.ConnectionCostBefore
                .Parameters("@ConnectionCostAfter").Value = Tarif.ConnectionCostAfter
                .Parameters("@RoundDurationDown").Value = Tarif.RoundDurationDown
                .Parameters("@RoundCostDown").Value = Tarif.RoundCostDown
                .Parameters("@RoundFirstMinute").Value = Tarif.RoundFirstMinute
                .Parameters("@NoAccounts").Value = Tarif.NoAccounts
                .Parameters("@AccountsDescription").Value = Tarif.AccountsDescription
                .Parameters("@AccountsDNs").Value = Tarif.AccountsDNs
                .ExecuteNonQuery()
            End With
            ' The first parameter, read after execution, is taken as the affected-row count; zero
            ' gives False.
            Dim affectedrows As Integer = CInt(cmd.Parameters(0).Value)
            Return affectedrows > 0
        Else
            Throw New Exception(ERR_NODBID)
        End If
    End Function
    Public Function UpdateTarifSettingDate(ByVal Tarif As TarifSetting) As Boolean
        If Tarif.ID > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "tarif_update_individual", True)
            With cmd
                .Parameters("@ID").Value = Tarif.ID

                If Tarif.RecDate.HasValue Then .Parameters("@RecDate").Value = Tarif.RecDate
                .ExecuteNonQuery()
            End With
            Dim affectedrows As Integer = CInt(cmd.Parameters(0).Value)
            Return affectedrows > 0
        Else
            Throw New Exception(ERR_NODBID)
        End If
    End Function


End Class
