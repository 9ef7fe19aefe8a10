' Handles the service catalogue through stored procedures on a caller-owned connection that must
' be open. GetServices builds its command directly with no parameters. The other methods use
' MSSQL.NewCommand and address parameters by name. Deletes skip, and saves refuse, IDs that are
' not positive.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class ServiceRepository

    Private m_conn As SqlClient.SqlConnection

    Friend Sub New(ByVal oConnection As SqlClient.SqlConnection)
        m_conn = oConnection
    End Sub

    Public Function GetServices() As List(Of Service)
        Dim oList As New List(Of Service)

        Dim oCmd As New SqlClient.SqlCommand("Services_GetList", m_conn) With {.CommandType = CommandType.StoredProcedure}
        Using dr As SqlClient.SqlDataReader = oCmd.ExecuteReader()
            While dr.Read()
                oList.Add(New Service(dr))
            End While
        End Using

        ' Empty when the procedure returns no rows.
        Return oList
    End Function

    Public Function GetServiceById(ByVal ID As Integer) As Service
        Dim oCmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Services_Get", True)
        oCmd.Parameters("@ID").Value = ID
        ' Only the first row is read, and the reader is disposed on both returns.
        Using dr As SqlClient.SqlDataReader = oCmd.ExecuteReader()
            If dr.Read() Then
                Dim r As Service = New Service(dr)
                Return r
            Else
                Return Nothing
            End If
        End Using
    End Function

    Public Function CreateService(ByVal Name As String) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, StringResolver.DecodeString(1237702515), True)
        With cmd
            .Parameters("@Name").Value = Name
            .ExecuteNonQuery()
            ' The first parameter's value is returned through an implicit conversion to Integer,
            ' with no check.
            Return .Parameters(0).Value
        End With
    End Function

    Public Function DeleteService(ByVal o As Service) As Boolean
        ' A Nothing service throws when ID is read; the ID check is left to DeleteServiceById.
        Return DeleteServiceById(o.ID)
    End Function

    Public Function DeleteServiceById(ByVal ID As Integer) As Boolean
        If ID > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Services_Delete", True)
            With cmd
                .Parameters("@ID").Value = ID
                .ExecuteNonQuery()
                Return CType(.Parameters(0).Value, Integer) > 0
            End With
        Else
            ' Nothing converts to False, so non-positive IDs report no deletion without a database
            ' call.
            Return Nothing
        End If
    End Function

    Public Function SaveService(ByVal o As Service) As Integer
        If o.ID > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(m_conn, "Services_Save", True)
            With cmd.Parameters
                .Item("@ID").Value = o.ID
                .Item("@Name").Value = o.Name
                .Item("@Description").Value = o.Description
            End With
            cmd.ExecuteNonQuery()
            ' Returns the raw first-parameter value as Integer, unlike the Boolean results of the
            ' other save methods.
            Return cmd.Parameters(0).Value
        Else
            Throw New Exception(StringResolver.DecodeString(1237699014))
        End If
    End Function

End Class
