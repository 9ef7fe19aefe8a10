' Stores the stages of a tariff, each holding a maximum amount and a scale factor, through the
' stg_ stored procedures on a caller-supplied connection. Stages are inserted, read singly or by
' tariff, updated and deleted. The first command parameter is read back after execution as the new
' ID or affected-row count. InsertStage writes the new ID into the stage object, and UpdateStage
' and DeleteStage act only on positive IDs, so a stage must be inserted before it can be changed
' or removed.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class TarifStageRepository
    Private rconn As SqlClient.SqlConnection

    Public Sub New(ByVal _conn As SqlClient.SqlConnection)
        Me.rconn = _conn
    End Sub

    ''' <summary>
    ''' ScaleFactor is sent unrounded here, while UpdateStage rounds it.
    ''' </summary>
    Public Function InsertStage(ByVal plane As TarifStage) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "stg_insert", True)
        Dim ret As Integer
        With cmd
            .Parameters("@TarifID").Value = plane.TarifID
            .Parameters("@maxAmount").Value = plane.MaxAmount
            .Parameters("@scaleFactor").Value = plane.ScaleFactor
            .ExecuteNonQuery()
            ret = CInt(.Parameters(0).Value)
            plane.ID = ret
        End With
        Return ret
    End Function

    Public Function GetStage(ByVal ID As Integer) As TarifStage
        Dim ret As TarifStage
        If rconn Is Nothing Then Throw New Exception(ERR_NO_CONNECTION)

        ' GetStage and ListStagesByTarif share stg_select and differ only in filling @ID or
        ' @TarifID. Here only the first row is mapped, and no row gives Nothing.
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "stg_select", True)
        cmd.Parameters("@ID").Value = ID
        Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            If rdr.Read() Then
                Dim tv As New TarifStage(rdr)
                ret = tv
            Else
                Return Nothing
            End If
        End Using
        Return ret
    End Function

    Public Function ListStagesByTarif(ByVal tarifID As Integer) As List(Of TarifStage)
        Dim ret As New List(Of TarifStage)
        If rconn Is Nothing Then Throw New Exception(ERR_NO_CONNECTION)

        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "stg_select", True)
        ' Every row for the tariff is mapped; no rows give an empty list.
        cmd.Parameters("@TarifID").Value = tarifID

        Using rdr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            While rdr.Read()
                Dim valor As New TarifStage(rdr)
                ret.Add(valor)
            End While
        End Using
        Return ret
    End Function

    Public Function UpdateStage(ByVal stage As TarifStage) As Boolean
        If stage.ID > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "stg_update", True)
            With cmd
                .Parameters("@ID").Value = stage.ID
                .Parameters("@maxAmount").Value = stage.MaxAmount
                ' Rounded to six decimals with Math.Round's default to-even rule, so 0.12345678 is
                ' sent as 0.123457.
                .Parameters("@scaleFactor").Value = Math.Round(stage.ScaleFactor, 6)
                .ExecuteNonQuery()

            End With
            Dim affectedrows As Integer = CInt(cmd.Parameters(0).Value)
            Return affectedrows > 0
        Else
            ' Positive IDs only. An unsaved stage throws ERR_NODBID instead of returning False.
            Throw New Exception(ERR_NODBID)
        End If
    End Function

    Public Function DeleteStage(ByVal stage As TarifStage) As Boolean
        Return DeleteStageById(stage.ID)
    End Function
    ''' <summary>
    ''' IDs of zero or below return False with no database call. Otherwise the result is True only
    ''' when at least one row is reported affected.
    ''' </summary>
    Public Function DeleteStageById(ByVal id As Integer) As Boolean
        If id > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(rconn, "stg_delete", True)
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

End Class
