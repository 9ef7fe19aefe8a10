''' <summary>
''' Two classes read a two-level tree through one SqlConnection that the caller owns and has already
''' opened. PrimaryConnection returns every row of Nodes, sorted by name. SecondaryConnection
''' returns the PBX rows of one node, sorted by name. Each row from the reader goes straight to a
''' summary or detail constructor.
''' </summary>
Friend NotInheritable Class PrimaryConnection
    Private cnConnHandler As SqlClient.SqlConnection
    Public Sub New(ByVal cnConnHandler As SqlClient.SqlConnection)
        Me.cnConnHandler = cnConnHandler
    End Sub
    ''' <summary>
    ''' The nodes (folders) of the PBX tree, by name.
    ''' </summary>
    Public Function GetRootNodeList() As List(Of PbxNodeSummary)
        Dim list As New List(Of PbxNodeSummary)
        Using cmd As New SqlClient.SqlCommand("SELECT ID, Name FROM Nodes ORDER BY Name", cnConnHandler)
            Using reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    list.Add(New PbxNodeSummary(reader))
                End While
            End Using
        End Using
        Return list
    End Function
End Class
Friend NotInheritable Class SecondaryConnection
    Private cnConnHandler As SqlClient.SqlConnection
    Public Sub New(ByVal cnConnHandler As SqlClient.SqlConnection)
        Me.cnConnHandler = cnConnHandler
    End Sub
    ''' <summary>
    ''' The PBXs of one node, by name.
    ''' </summary>
    Public Function GetChildNodeList(ByVal node As PbxNodeSummary) As List(Of PbxNodeDetail)
        Dim list As New List(Of PbxNodeDetail)
        ' Three PBX columns are renamed here (Address, PBXType and Telephone), and Reference is a
        ' constant column rather than one read from the PBX table.
        Using cmd As New SqlClient.SqlCommand("SELECT ID, Name, Address AS Location, PBXType AS Type, Contact, '' AS Reference, Email, Telephone AS Phone FROM PBX WHERE NodeID = @NodeID ORDER BY Name", cnConnHandler)
            ' A node with no PBXs gives an empty list, not Nothing.
            cmd.Parameters.AddWithValue("@NodeID", node.GetId())
            Using reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                While reader.Read()
                    list.Add(New PbxNodeDetail(reader))
                End While
            End Using
        End Using
        Return list
    End Function
End Class
