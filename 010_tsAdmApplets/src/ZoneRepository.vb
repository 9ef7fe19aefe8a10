' Reads and creates zones for a plane through stored procedures, using a connection passed in at
' construction and kept for the repository's lifetime. GetZones maps each returned row to a Zone.
' InsertZone fills the zone's fields and returns the procedure's first parameter. Exceptions from
' either command reach the caller.
Imports tsAdmApplets.Obneren.DAL
Friend NotInheritable Class ZoneRepository
    Private m_Connection As SqlClient.SqlConnection
    Public Sub New(ByVal cn As SqlClient.SqlConnection)
        m_Connection = cn
    End Sub
    Public Function GetZones(ByVal planeID As Integer) As List(Of tsAdmApplets.Obneren.DAL.Zone)
        Dim zoneList As New List(Of tsAdmApplets.Obneren.DAL.Zone)
        ' Only GetZones checks for a missing connection; InsertZone passes m_Connection to
        ' NewCommand as it is.
        If m_Connection Is Nothing Then Throw New Exception(ErrMessages.ERR_CONN_UNKNOWN)
        Dim cmd As SqlClient.SqlCommand
        cmd = tsAdmApplets.Obneren.MSSQL.NewCommand(m_Connection, sa.Zones_GetPlaneZones, True)
        cmd.Parameters(slsprdm_common.PlaneIDParam).Value = planeID
        With cmd
            Using reader As SqlClient.SqlDataReader = .ExecuteReader()
                Do While reader.Read()
                    zoneList.Add(New tsAdmApplets.Obneren.DAL.Zone(reader))
                Loop
            End Using
        End With
        Return zoneList
    End Function
    Public Function InsertZone(ByVal planeID As Integer, ByVal zoneName As String, ByVal zoneType As Integer, ByVal [class] As tsAdmApplets.Obneren.DAL.ZoneType) As Integer
        Dim cmd As SqlClient.SqlCommand = tsAdmApplets.Obneren.MSSQL.NewCommand(m_Connection, sa.Zones_New, True)
        With cmd
            .Parameters(slsprdm_common.ZoneNameParam).Value = zoneName
            .Parameters(slsprdm_common.PlaneIDParam).Value = planeID
            .Parameters(sa.PramName_ZoneType).Value = zoneType
            .Parameters(sa.PramName_ZoneClass).Value = [class]
            .ExecuteNonQuery()
            ' Parameters(0) is read after execution as the method's integer result; CInt fails if
            ' it comes back as DBNull.
            Return CInt(.Parameters(0).Value)
        End With
    End Function

End Class
