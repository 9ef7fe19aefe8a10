' Runs the provider stored procedures on a SqlConnection that the caller supplies. Commands from
' MSSQL.NewCommand come with their parameters in place, so each method only assigns values by
' name, executes, and reads its result back from the first parameter. Read methods turn each row
' into a DAL.Provider.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren

Friend Class ProviderRepository


#Region "   Private"
    ''' <summary>
    ''' The repository never opens or closes this connection, so the caller must open it before any
    ''' call. ProviderPickerForm does so inside a Using block.
    ''' </summary>
    Private Conn As SqlConnection
#End Region


    Public Sub New(ByVal connection As SqlConnection)
        Me.Conn = connection
    End Sub

#Region "   Providers"
    Public Function GetAllProviders() As List(Of DAL.Provider)
        Dim l As New List(Of DAL.Provider)
        Dim SqlCmd = New SqlCommand("ProvidersListSmall", Conn)

        Using dr As SqlDataReader = SqlCmd.ExecuteReader
            While dr.Read
                ' Rows are built one at a time while the reader is open, so the list is complete
                ' before the reader is disposed.
                l.Add(New DAL.Provider(dr))
            End While
        End Using
        Return l
    End Function


    Public Function GetAllProvidersByProcedure() As List(Of DAL.Provider)
        Dim l As New List(Of DAL.Provider)
        Dim SqlCmd = MSSQL.NewCommand(Conn, "ProvidersList", True)

        Using dr As SqlDataReader = SqlCmd.ExecuteReader
            While dr.Read
                l.Add(New DAL.Provider(dr))
            End While
        End Using
        Return l
    End Function

    Public Function GetProviderById(ByVal argID As Integer) As DAL.Provider
        Try
            Dim SqlCmd = MSSQL.NewCommand(Conn, "ProvidersListSmall", True)
            SqlCmd.Parameters("@ID").Value = argID

            Using dr As SqlDataReader = SqlCmd.ExecuteReader
                ' Returns at the first row, so only one provider comes back even if several rows
                ' match.
                While dr.Read()
                    Return New DAL.Provider(dr)
                End While
            End Using
        Catch
        End Try

        Return Nothing
    End Function

    Public Function SaveProvider(ByVal o As DAL.Provider) As Integer
        ' ID decides the action: for example, ID 5 runs ProvidersUpdate, while ID 0 or a negative
        ' ID runs ProvidersAdd.
        If o.ID > 0 Then
            Dim SqlCmd = MSSQL.NewCommand(Conn, "ProvidersUpdate", True)
            With SqlCmd.Parameters
                .Item("@ID").Value = o.ID
                .Item("@Name").Value = o.Name
                .Item("@Description").Value = o.Description
            End With
            SqlCmd.ExecuteNonQuery()

            ' The result is the first parameter's value after execution, converted with CInt.
            Return CInt(SqlCmd.Parameters(0).Value)

        Else
            ' new
            Dim SqlCmd = MSSQL.NewCommand(Conn, "ProvidersAdd", True)
            With SqlCmd
                .Parameters("@Name").Value = o.Name
                .Parameters("@Description").Value = o.Description
                SqlCmd.ExecuteNonQuery()

                ' The object is changed in place, so after an insert the caller's instance carries
                ' the new ID.
                o.ID = CInt(SqlCmd.Parameters(0).Value)
            End With
            Return o.ID
        End If
    End Function
    Public Function UpdateProvider(ByVal ID As Integer, ByVal Name As String, ByVal Description As String) As Integer
        Dim SqlCmd = MSSQL.NewCommand(Conn, "ProvidersUpdate", True)

        With SqlCmd.Parameters
            .Item("@ID").Value = ID
            ' A Nothing argument leaves that parameter as NewCommand created it, so only the given
            ' fields are assigned here.
            If Name IsNot Nothing Then .Item("@Name").Value = Name
            If Description IsNot Nothing Then .Item("@Description").Value = Description
        End With

        SqlCmd.ExecuteNonQuery()
        Return CInt(SqlCmd.Parameters(0).Value)
    End Function
    Public Function DeleteProviderById(ByVal ID As Integer) As Boolean
        Dim SqlCmd = MSSQL.NewCommand(Conn, "ProvidersDelete", True)

        With SqlCmd
            .Parameters("@ID").Value = ID
            .ExecuteNonQuery()

            Return .Parameters(0).Value > 0
        End With
    End Function
    Public Function DeleteProvider(ByVal o As DAL.Provider) As Boolean
        If o.ID > 0 Then
            Return DeleteProviderById(o.ID)
        Else
            ' Nothing in a Boolean function becomes False, so an unsaved provider reports "not
            ' deleted" without reaching the database.
            Return Nothing
        End If
    End Function

    Public Function AddProvider(ByVal Name As String) As Integer
        Dim SqlCmd = MSSQL.NewCommand(Conn, "ProvidersAdd", True)

        With SqlCmd
            ' Only the name is assigned; @Description is left as NewCommand created it.
            .Parameters("@Name").Value = Name

            .ExecuteNonQuery()

            Return CInt(.Parameters(0).Value)
        End With
    End Function


    Public Function UpdateProviderName(ByVal ID As Integer, ByVal NewOtherName As String) As Integer
        Dim SqlCmd = MSSQL.NewCommand(Conn, "ProvidersCopy", True)

        With SqlCmd
            ' A timeout of 0 lets ProvidersCopy run with no time limit.
            .CommandTimeout = 0
            .Parameters("@ID").Value = ID
            .Parameters("@Name").Value = NewOtherName

            .ExecuteNonQuery()

            Return CInt(.Parameters(0).Value)
        End With
    End Function
#End Region

End Class
