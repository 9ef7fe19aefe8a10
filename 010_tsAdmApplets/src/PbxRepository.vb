Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

''' <summary>
''' Reads and writes PBX records through stored procedures on a connection the caller owns and
''' opens.
''' </summary>
Friend NotInheritable Class PbxRepository
    Private _connection As SqlConnection

    Public Sub New(ByVal sqlConnection As SqlConnection)
        _connection = sqlConnection
    End Sub

    Private Function ReadList(ByVal cmd As SqlCommand) As List(Of PBX)
        Dim pbxs As New List(Of PBX)
        Using reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                pbxs.Add(New PBX(reader))
            End While
        End Using
        Return pbxs
    End Function

    Private Function NewCommand(ByVal procName As String) As SqlCommand
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, procName, False)
        cmd.Parameters.Add("@RETURN_VALUE", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        Return cmd
    End Function

    Public Function GetPbxs(ByVal nodeId As Integer) As List(Of PBX)
        Dim cmd As SqlCommand = NewCommand("tsp_PbxGetByNode")
        cmd.Parameters.AddWithValue("@NodeID", nodeId)
        Return ReadList(cmd)
    End Function

    Public Function GetPbxsByNode(ByVal node As Node) As List(Of PBX)
        Return GetPbxs(node.ID)
    End Function

    ''' <summary>
    ''' Nothing when no PBX has this ID.
    ''' </summary>
    Public Function GetPbx(ByVal id As Integer) As PBX
        Dim cmd As SqlCommand = NewCommand("tsp_PbxGet")
        cmd.Parameters.AddWithValue("@ID", id)
        Dim pbxs As List(Of PBX) = ReadList(cmd)
        Return If(pbxs.Count > 0, pbxs(0), Nothing)
    End Function

    ''' <summary>
    ''' Writes every property of the PBX with this ID; returns the number of rows changed.
    ''' </summary>
    Public Function InsertPbx(ByVal id As Integer, ByVal name As String, ByVal pbxType As String,
                              ByVal longDistanceCode As String, ByVal internationalCode As String, ByVal regionalCode As String,
                              ByVal internalTarifId As Integer, ByVal contact As String, ByVal address As String,
                              ByVal telephone As String, ByVal email As String, ByVal countryCode As String,
                              ByVal description As String, ByVal completeToE164 As Boolean, ByVal autoCreateAbonents As Boolean,
                              ByVal autoPlaneId As Integer) As Integer
        Dim cmd As SqlCommand = NewCommand("tsp_PbxUpdate")
        With cmd.Parameters
            .AddWithValue("@ID", id)
            .AddWithValue("@Name", name)
            .AddWithValue("@PBXType", pbxType)
            .AddWithValue("@LongDistanceCode", longDistanceCode)
            .AddWithValue("@InternationalCode", internationalCode)
            .AddWithValue("@RegionalCode", regionalCode)
            .AddWithValue("@InternalTarifID", internalTarifId)
            .AddWithValue("@Contact", contact)
            .AddWithValue("@Address", address)
            .AddWithValue("@Telephone", telephone)
            .AddWithValue("@Email", email)
            .AddWithValue("@CountryCode", countryCode)
            .AddWithValue("@Description", description)
            .AddWithValue("@CompleteToE164", completeToE164)
            .AddWithValue("@AutoCreateAbonents", autoCreateAbonents)
            .AddWithValue("@AutoPlaneID", If(autoPlaneId > 0, CObj(autoPlaneId), DBNull.Value))
        End With
        cmd.ExecuteNonQuery()
        Return CInt(cmd.Parameters(0).Value)
    End Function

    ''' <summary>
    ''' A PBX with an ID is written whole; one without is added to its node under its name and gets
    ''' the new ID.
    ''' </summary>
    Public Function SavePbx(ByVal pbx As PBX) As Integer
        If pbx.GetId() > 0 Then
            Return InsertPbx(pbx.GetId(), pbx.Name, pbx.PBXType, pbx.LongDistanceCode, pbx.InternationalCode, pbx.RegionalCode,
                             pbx.InternalTarifID, pbx.Contact, pbx.Address, pbx.Telephone, pbx.Email, pbx.CountryCode,
                             String.Empty, pbx.CompleteToE164, pbx.AutoCreateAbonents, pbx.AutoPlaneID)
        End If
        Dim cmd As SqlCommand = NewCommand("tsp_PbxAdd")
        cmd.Parameters.AddWithValue("@NodeID", pbx.NodeID)
        cmd.Parameters.AddWithValue("@Name", pbx.Name)
        cmd.ExecuteNonQuery()
        pbx.SetId(CInt(cmd.Parameters(0).Value))
        Return pbx.GetId()
    End Function

    Public Function UpdatePbxName(ByVal id As Integer, ByVal name As String) As Integer
        Dim cmd As SqlCommand = NewCommand("tsp_PbxUpdateName")
        cmd.Parameters.AddWithValue("@ID", id)
        cmd.Parameters.AddWithValue("@Name", name)
        cmd.ExecuteNonQuery()
        Return CInt(cmd.Parameters(0).Value)
    End Function

    ''' <summary>
    ''' Deletes the PBX and tells whether it was there (the callers remove its tree item when True),
    ''' the same convention as ProviderRepository.DeleteProviderById.
    ''' </summary>
    Public Function DeletePbx(ByVal id As Integer) As Boolean
        Dim cmd As SqlCommand = NewCommand("tsp_PbxDelete")
        cmd.Parameters.AddWithValue("@ID", id)
        cmd.ExecuteNonQuery()
        Return CInt(cmd.Parameters(0).Value) > 0
    End Function

End Class
