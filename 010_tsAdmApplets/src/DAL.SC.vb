' Reads and writes two kinds of records over one SqlConnection handed to each repository's
' constructor. Departments go through the scns procedures and table, and DN ranges through the edr
' procedures. Each method builds a command with MSSQL.NewCommand and sets parameters by name
' straight away, so that command must already carry the procedure's parameters. Write methods read
' their outcome, a new ID or a success count, from Parameters(0). Neither class opens or closes
' the connection, so the caller owns its lifetime and must keep it open across calls.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsTypes = tsAdmApplets.Obneren.DAL

Friend NotInheritable Class DepartmentRepository
    ''' <summary>
    ''' Shared by every method of this instance; it is never disposed here.
    ''' </summary>
    Private mDB As SqlConnection
    Public Sub New(ByVal db As SqlConnection)
        mDB = db
    End Sub

    ''' <summary>
    ''' Tries scnsList first; on any exception it retries with scnsListSLT, and if that fails too it
    ''' returns the list silently instead of throwing.
    ''' </summary>
    Public Function GetDepartmentsByNode(ByVal objParent As tsTypes.Node) As List(Of tsTypes.Department)
        Dim aRet As New List(Of tsTypes.Department)
        If Not mDB Is Nothing Then
            Dim cmd As SqlCommand
            Try
                cmd = MSSQL.NewCommand(mDB, "scnsList", True)
                ' With no parent node, @regid is left as NewCommand created it.
                If objParent IsNot Nothing Then
                    cmd.Parameters("@regid").Value = objParent.ID
                End If

                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        aRet.Add(New tsTypes.Department(dr))
                    End While
                End Using
                Return aRet
            Catch
                Try
                    cmd = MSSQL.NewCommand(mDB, "scnsListSLT", True)
                    With cmd
                        If objParent IsNot Nothing Then
                            .Parameters("@regid").Value = objParent.ID
                        End If
                        ' Pairs the node's @regid with @ParentID 0, the reverse of
                        ' GetChildDepartments, which pairs a real parent ID with @regid 0.
                        .Parameters("@ParentID").Value = 0
                    End With
                    Using dr As SqlDataReader = cmd.ExecuteReader()
                        While dr.Read()
                            aRet.Add(New tsTypes.Department(dr))
                        End While
                    End Using
                    Return aRet
                Catch
                    Return aRet
                End Try
            End Try

        Else
            ' Only reached when the repository was constructed with Nothing.
            Throw New Exception(StringResolver.DecodeString(1237697956))
        End If
    End Function

    ''' <summary>
    ''' objParent must not be Nothing, since its ID is read without a check; unlike
    ''' GetDepartmentsByNode there is no fallback, so database errors propagate.
    ''' </summary>
    Public Function GetChildDepartments(ByVal objParent As tsTypes.Department) As List(Of tsTypes.Department)
        Dim aRet As New List(Of tsTypes.Department)
        If Not mDB Is Nothing Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "scnsListSLT", True)
            With cmd
                .Parameters("@ParentID").Value = objParent.ID
                .Parameters("@regid").Value = 0
            End With
            Using dr As SqlDataReader = cmd.ExecuteReader()
                While dr.Read()
                    aRet.Add(New tsTypes.Department(dr))
                End While
            End Using
            Return aRet
        Else
            Throw New Exception(StringResolver.DecodeString(1237697956))
        End If
    End Function

    ''' <summary>
    ''' No check on mDB here. Only the first row is used, and Nothing is returned when the ID
    ''' matches no row; returning inside Using still disposes the reader.
    ''' </summary>
    Public Function GetDepartment(ByVal ID As Integer) As tsTypes.Department
        Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "scnsSelect", True)
        cmd.Parameters("@id").Value = ID
        Using dr As SqlDataReader = cmd.ExecuteReader()
            If dr.Read Then
                Dim ret As New tsTypes.Department(dr)
                Return ret
            End If
        End Using
        Return Nothing
    End Function

    Public Function QueryDepartments(ByVal ID As Integer, ByVal type As Integer) As List(Of tsTypes.Department)
        Dim ret As New List(Of tsTypes.Department)
        If Not mDB Is Nothing Then
            ' Inline parameterised SQL rather than a stored procedure; rows come back sorted by
            ' name.
            Dim cmd As New SqlCommand("SELECT * from scns where ParentID=@ParentID and type=@type order by name", mDB)
            cmd.Parameters.AddWithValue("@ParentID", ID)
            cmd.Parameters.AddWithValue("@type", type)
            Using r As SqlDataReader = cmd.ExecuteReader
                While r.Read
                    ret.Add(New tsTypes.Department(r))
                End While
            End Using
            Return ret
        Else
            Throw New Exception(StringResolver.DecodeString(1237697956))
        End If
    End Function

    ''' <summary>
    ''' Inserts under parentID, then reloads the row by the ID the procedure puts in Parameters(0).
    ''' For example, an output of 42 leads to GetDepartment(42), and a non-matching ID gives
    ''' Nothing.
    ''' </summary>
    Public Function AddDepartment(ByVal parentID As Integer, ByVal name As String) As tsTypes.Department
        Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "scnsInsert", True)
        With cmd
            .Parameters("@ParentID").Value = parentID
            .Parameters("@name").Value = name
            .ExecuteNonQuery()
            Return GetDepartment(CInt(.Parameters(0).Value))
        End With
    End Function

    ''' <summary>
    ''' A positive ID renames the department. Otherwise it is inserted without a parent, and the new
    ''' ID is written back into selDep. Both branches return the department's ID.
    ''' </summary>
    Public Function SaveDepartment(ByVal selDep As tsTypes.Department) As Integer
        If selDep.ID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "scnsUpdate", True)
            With cmd
                .Parameters("@id").Value = selDep.ID
                .Parameters("@name").Value = selDep.Name
                .ExecuteNonQuery()
            End With
            Return selDep.ID
        Else
            Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "scnsInsert", True)
            With cmd
                .Parameters("@name").Value = selDep.Name
                .ExecuteNonQuery()
                ' Writing the ID back means a second SaveDepartment on the same object takes the
                ' rename branch instead of inserting again.
                selDep.ID = CInt(.Parameters(0).Value)
            End With
            Return selDep.ID
        End If
    End Function

    Public Function DeleteDepartment(ByVal SelDep As tsTypes.Department) As Boolean
        ' For an ID of 0 or less the function ends without a Return, so VB yields False and no
        ' command is run.
        If SelDep.ID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "scnsDelete", True)
            With cmd
                .Parameters("@id").Value = SelDep.ID
                .ExecuteNonQuery()
                Return CInt(.Parameters(0).Value) > 0
            End With
        End If
    End Function
End Class

''' <summary>
''' Same pattern as DepartmentRepository, over DN ranges grouped by PBX.
''' </summary>
Friend NotInheritable Class DnRangeRepository
    Private mDB As SqlConnection
    Public Sub New(ByVal db As SqlConnection)
        mDB = db
    End Sub
    ' список EDR по пользователю
    Public Function GetDnRangesAcrossPbxes(ByVal UserId As Integer) As List(Of tsTypes.DNRange)
        ' Collects ranges for every PBX returned by PbxRepository.GetPbxs for the user, on the
        ' same connection. One command is reused and only @pbxid changes per PBX, so two PBXs with
        ' 3 and 5 ranges give one list of 8, in PBX order.
        Dim aRet As New List(Of tsTypes.DNRange)
        If Not mDB Is Nothing Then
            Dim PBXList As List(Of tsTypes.PBX) = (New PbxRepository(mDB)).GetPbxs(UserId)
            Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "edrList", True)
            For Each DevPBX As tsTypes.PBX In PBXList
                cmd.Parameters("@pbxid").Value = DevPBX.GetId()
                ' Each reader is closed by Using before the next ExecuteReader, which the shared
                ' connection requires when multiple active result sets are not enabled.
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        aRet.Add(New tsTypes.DNRange(dr))
                    End While
                End Using
            Next
            Return aRet
        Else
            Throw New Exception(StringResolver.DecodeString(1237697956))
        End If
    End Function
    ' список EDR по РАТС
    Public Function GetDnRangesByPbx(ByVal PbxId As Integer) As List(Of tsTypes.DNRange)
        Dim aRet As New List(Of tsTypes.DNRange)
        If Not mDB Is Nothing Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "edrList", True)
            cmd.Parameters("@pbxid").Value = PbxId
            Using dr As SqlDataReader = cmd.ExecuteReader()
                While dr.Read()
                    aRet.Add(New tsTypes.DNRange(dr))
                End While
            End Using
            Return aRet
        Else
            Throw New Exception(StringResolver.DecodeString(1237697956))
        End If
    End Function

    Public Function InsertDnRange(ByVal PbxId As Integer, ByVal Name As String, ByVal Type As Integer, ByVal FromStr As String, ByVal ToStr As String) As Integer
        ' Returns the new range's ID taken from Parameters(0), not a success flag.
        Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "edrInsert", True)
        With cmd
            .Parameters("@pbxid").Value = PbxId
            .Parameters("@name").Value = Name
            .Parameters("@type").Value = Type
            .Parameters("@fstr").Value = FromStr
            .Parameters("@tstr").Value = ToStr
            .ExecuteNonQuery()
            Return CInt(.Parameters(0).Value)
        End With
    End Function

    Public Function SaveDnRange(ByVal selRange As tsTypes.DNRange) As Boolean
        ' Only updates existing ranges; unlike SaveDepartment, an ID of 0 or less throws instead
        ' of inserting.
        If selRange.ID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "edrUpdate", True)
            With cmd
                .Parameters("@id").Value = selRange.ID
                .Parameters("@name").Value = selRange.Name
                .Parameters("@type").Value = selRange.Type
                .Parameters("@fstr").Value = selRange.FromStr
                .Parameters("@tstr").Value = selRange.ToStr
            End With

            cmd.ExecuteNonQuery()
            Return (CInt(cmd.Parameters(0).Value)) > 0
        Else
            Throw New Exception("There is no valid DNRange selected")
        End If
    End Function
    ' получает только строку
    Public Function GetDnRange(ByVal Eid As Integer) As tsTypes.DNRange
        ' Reuses edrList but filters by @id, leaving @pbxid unassigned; only the first row is
        ' returned, or Nothing if none.
        Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "edrList", True)
        cmd.Parameters("@id").Value = Eid
        Using dr As SqlDataReader = cmd.ExecuteReader()
            If dr.Read Then
                Dim ret As New tsTypes.DNRange(dr)
                Return ret
            End If
        End Using
        Return Nothing
    End Function

    Public Function DeleteDnRange(ByVal selRange As tsTypes.DNRange) As Boolean
        ' selRange must not be Nothing, since its ID is read directly.
        Return Me.DeleteDnRangeById(selRange.ID)
    End Function

    Public Function DeleteDnRangeById(ByVal DnrID As Integer) As Boolean
        ' An ID of 0 or less returns False without touching the database; otherwise a positive
        ' count in Parameters(0) means a row was removed.
        If DnrID > 0 Then
            Dim cmd As SqlCommand = MSSQL.NewCommand(mDB, "edrDelete", True)
            With cmd
                .Parameters("@id").Value = DnrID
                .ExecuteNonQuery()
                Return (CInt(.Parameters(0).Value)) > 0
            End With
        End If
    End Function
End Class
