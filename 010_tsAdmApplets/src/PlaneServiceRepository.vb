' Manages links between tariffs and services through stored procedures on a caller-owned
' connection, which must already be open. Both reads call the same list procedure, one filtered by
' tariff and one by ID, and build a PlaneService from each row. Writes run ExecuteNonQuery and
' take their result from the command's first parameter. Save and delete-by-object refuse records
' whose ID is not positive.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class PlaneServiceRepository

    Private m_conn As SqlClient.SqlConnection

    Public Sub New(ByVal oConnection As SqlClient.SqlConnection)
        m_conn = oConnection
    End Sub

    ''' <summary>
    ''' Returns an empty list when the tariff has no rows.
    ''' </summary>
    Public Function GetPlaneServices(ByVal TarifID As Integer) As List(Of PlaneService)
        Const SQL As String = "TarifServices_GetList"

        Dim l As New List(Of PlaneService)
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
        cmd.Parameters(StringResolver.DecodeString(1237701456)).Value = TarifID

        Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            While dr.Read()
                l.Add(New PlaneService(dr))
            End While
        End Using
        Return l
    End Function

    Public Function GetPlaneService(ByVal ID As Integer) As PlaneService
        Const SQL As String = "TarifServices_GetList"

        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
        ' Same procedure as the list read, here filtered by ID; only the first row is used.
        cmd.Parameters("@ID").Value = ID

        Using dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
            If dr.Read() Then
                Return New PlaneService(dr)
            Else
                Return Nothing
            End If
        End Using
    End Function

    Public Function SavePlaneService(ByVal o As PlaneService) As Boolean
        If o.ID > 0 Then

            Const SQL As String = "TarifServices_Save"

            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
            With cmd.Parameters
                .Item("@ID").Value = o.ID
                ' A missing start or end falls back to a fixed far-past or far-future day, so the
                ' range stays open. .Date drops any time of day, so a start at 14:30 is stored as
                ' that day's midnight.
                .Item("@FromDate").Value = If(o.FromDate, New Date(1900, 1, 1)).Date
                .Item("@ToDate").Value = If(o.ToDate, New Date(3000, 1, 1)).Date
                .Item("@Description").Value = o.Description
                .Item("@Amount").Value = o.Amount
            End With
            cmd.ExecuteNonQuery()

            ' A positive first-parameter value means the record was saved.
            Return CType(cmd.Parameters(0).Value, Integer) > 0

        Else
            ' IDs of zero or below are refused before any database call.
            Throw New Exception(StringResolver.DecodeString(1237699014))
        End If
    End Function

    Public Function DeletePlaneServiceById(ByVal ID As Integer) As Boolean

        Const SQL As String = "TarifServices_Delete"

        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
        With cmd
            .Parameters("@ID").Value = ID
            .ExecuteNonQuery()
            Return CType(.Parameters(0).Value, Integer) > 0
        End With

    End Function

    Public Function DeletePlaneService(ByVal o As PlaneService) As Boolean
        With o
            If .ID > 0 Then
                Return DeletePlaneServiceById(o.ID)
            Else
                ' Nothing converts to False, so no delete is attempted.
                Return Nothing
            End If
        End With
    End Function

    Public Function LinkPlaneService(ByVal TarifID As Integer, ByVal ServiceID As Integer) As Integer
        Const SQL As String = "TarifServices_Insert"

        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, SQL, True)
        With cmd
            .Parameters(StringResolver.DecodeString(1237701456)).Value = TarifID
            .Parameters("@ServiceID").Value = ServiceID
            .ExecuteNonQuery()
            ' Returns the raw first-parameter value rather than a success flag.
            Return CType(.Parameters(0).Value, Integer)
        End With

    End Function

End Class
