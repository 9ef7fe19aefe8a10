' Reads and writes node records through stored procedures on a caller-supplied SqlConnection,
' which must already be open because every method executes a command on it directly. Reads turn
' each result row into a Node through its data-reader constructor. Writes fill named parameters on
' commands from MSSQL.NewCommand and take the procedure's result from Parameters(0), which
' SaveNode also writes back into the node's ID. IDs of zero or less mark unsaved nodes: SaveNode
' inserts them and the delete methods skip them.
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class NodeRepository
    Private _connection As SqlClient.SqlConnection

    Public Sub New(ByVal sqlConnection As SqlClient.SqlConnection)
        _connection = sqlConnection
    End Sub

    Public Function GetAllNodes() As List(Of Node)
        Dim nodes As New List(Of Node)
        ' Built as a plain text command, not through MSSQL.NewCommand; SQL Server runs a batch
        ' holding only a procedure name as a call to that procedure.
        Dim cmd As New SqlClient.SqlCommand("tsp_NodeGetAll", _connection)

        Using reader As SqlClient.SqlDataReader = cmd.ExecuteReader
            While reader.Read
                nodes.Add(New Node(reader))
            End While
        End Using

        Return nodes
    End Function

    Public Function GetNodeById(ByVal id As Integer) As Node
        Try
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(_connection, "tsp_NodeGetAll", True)

            With cmd
                .Parameters("@id").Value = id
                Using reader As SqlClient.SqlDataReader = .ExecuteReader
                    If reader.Read Then
                        Dim res As New Node(reader)
                        Return res
                    End If
                End Using
            End With
        Catch
            Return Nothing
        End Try
    End Function

    Public Function SaveNode(ByVal node As Node) As Integer
        ' An ID above zero means an existing row, so it is updated; otherwise a new one is added,
        ' e.g. a node with ID 0 goes to tsp_NodeAdd.
        If node.ID > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(_connection, "tsp_NodeUpdate", True)

            With cmd.Parameters
                .Item("@id").Value = node.ID
                .Item("@name").Value = node.Name
                .Item("@description").Value = node.Description
            End With
            cmd.ExecuteNonQuery()

            Return cmd.Parameters(0).Value
        Else
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(_connection, "tsp_NodeAdd", True)
            With cmd
                .Parameters("@name").Value = node.Name
                .Parameters("@description").Value = node.Description
                .ExecuteNonQuery()
                ' The new ID from the first parameter is stored on the caller's Node, so a later
                ' SaveNode with the same object updates instead of adding again.
                node.ID = .Parameters(0).Value
            End With
            Return node.ID
        End If
    End Function

    Public Function UpdateNodeFields(ByVal id As Integer, ByVal name As String, ByVal description As String) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(_connection, "tsp_NodeUpdate", True)

        With cmd.Parameters
            .Item("@id").Value = id
            ' A Nothing argument leaves that parameter's value as MSSQL.NewCommand created it.
            If name IsNot Nothing Then
                .Item("@name").Value = name
            End If
            If description IsNot Nothing Then
                .Item("@description").Value = description
            End If
        End With
        cmd.ExecuteNonQuery()

        Return cmd.Parameters(0).Value
    End Function

    Public Function DeleteNodeById(ByVal id As Integer) As Boolean
        ' IDs of zero or less reach End If and return False without a database call; otherwise the
        ' result is True only when the first parameter comes back above zero.
        If id > 0 Then
            Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(_connection, "tsp_NodeDelete", True)
            With cmd
                .Parameters("@id").Value = id
                .ExecuteNonQuery()

                Return .Parameters(0).Value > 0
            End With
        End If
    End Function

    Public Function DeleteNode(ByVal item As Node) As Boolean
        With item
            ' Same guard as DeleteNodeById: an unsaved Node with ID 0 or less gives False.
            If .ID > 0 Then
                Return DeleteNodeById(item.ID)
            End If
        End With
    End Function

    ''' <summary>
    ''' Same insert as SaveNode does for a new node, but from loose values, returning the new ID
    ''' with no Node to update.
    ''' </summary>
    Public Function CreateNode(ByVal name As String, ByVal description As String) As Integer
        Dim cmd As SqlClient.SqlCommand = MSSQL.NewCommand(_connection, "tsp_NodeAdd", True)
        With cmd
            .Parameters("@name").Value = name
            .Parameters("@description").Value = description
            .ExecuteNonQuery()

            Return .Parameters(0).Value
        End With
    End Function

End Class
