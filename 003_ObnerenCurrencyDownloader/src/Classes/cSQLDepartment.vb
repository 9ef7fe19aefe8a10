' Wraps the stored procedures for departments keyed by a parent id. Methods find, add, delete,
' rename, list, describe and save departments through commands from NewCommand, reading ids and
' flags from the first parameter. ListFast keeps one command in cmdList and refills it on each
' call, while List builds a new command each time. Both list methods return an open reader that
' the caller must close.
Option Explicit On

Namespace Classes
Friend Class cSQLDepartment
    Private cmdList As System.Data.SqlClient.SqlCommand

    Sub a()
    End Sub

    ''' <summary>
    ''' Finds the id of a child department by name under ParentID. Errors are skipped, so a failure
    ''' returns the first parameter's value or 0.
    ''' </summary>
    Function IDForName(ByVal ParentID As Integer, ByRef Name As String) As Integer
        On Error Resume Next

        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_departmentidforname", True)
        cmd.Parameters("@parentid").Value = ParentID
        cmd.Parameters("@name").Value = Name
        cmd.ExecuteNonQuery()
        IDForName = cmd.Parameters(0).Value
    End Function

    ''' <summary>
    ''' Creates a department under ParentID and returns the new id from the first parameter. If a
    ''' failure is skipped, the result can be 0.
    ''' </summary>
    Function Add(ByVal ParentID As Integer, ByRef Name As String) As Integer
        On Error Resume Next

        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_departmentadd", True)
        cmd.Parameters("@parentid").Value = ParentID
        cmd.Parameters("@name").Value = Name
        cmd.ExecuteNonQuery()
        Add = cmd.Parameters(0).Value
    End Function

    Function Delete(ByVal id As Integer) As Boolean
        On Error Resume Next

        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_departmentdelete", True)
        cmd.Parameters("@id").Value = id
        cmd.ExecuteNonQuery()
        ' Returns True when the first parameter is nonzero. Skipped errors leave the result to
        ' that parameter.
        Delete = cmd.Parameters(0).Value <> 0
    End Function

    Function Rename(ByVal id As Integer, ByRef NewName As String) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand

        cmd = NewCommand("ab_mc_departmentrename", True)
        cmd.Parameters("@id").Value = id
        cmd.Parameters("@newname").Value = NewName
        cmd.ExecuteNonQuery()
        ' There is no error handler, so database exceptions propagate. Otherwise a nonzero first
        ' parameter means True.
        Rename = cmd.Parameters(0).Value <> 0
    End Function

    Function ListFast(ByVal nodeid As Integer, ByVal ParentID As Integer) As System.Data.SqlClient.SqlDataReader
        Dim cmd As System.Data.SqlClient.SqlCommand


        If cmdList Is Nothing Then
            cmdList = NewCommand("ab_mc_departmentlist", True)
        End If
        ' The shared command is reused, so the values set below replace those from the previous
        ' call.
        cmd = cmdList
        cmd.Parameters("@nodeid").Value = nodeid
        cmd.Parameters("@parentid").Value = ParentID
        ListFast = cmd.ExecuteReader
    End Function

    Function List(ByVal nodeid As Integer, ByVal ParentID As Integer) As System.Data.SqlClient.SqlDataReader
        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_departmentlist", True)
        cmd.Parameters("@nodeid").Value = nodeid
        cmd.Parameters("@parentid").Value = ParentID
        List = cmd.ExecuteReader
    End Function

    Function Details(ByVal id As Integer) As System.Data.SqlClient.SqlDataReader
        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_departmentdetails", True)
        cmd.Parameters("@id").Value = id
        Details = cmd.ExecuteReader
    End Function

    Function Save(ByVal id As Integer, ByVal Name As String, ByVal Address As String, ByVal Credit As Decimal, ByVal RestrictStatus As Integer) As Boolean
        Dim cmd As System.Data.SqlClient.SqlCommand


        cmd = NewCommand("ab_mc_departmentsave", True)
        cmd.Parameters("@id").Value = id
        cmd.Parameters("@name").Value = Name
        cmd.Parameters("@address").Value = Address
        cmd.Parameters("@credit").Value = Credit
        cmd.Parameters("@restrictstatus").Value = RestrictStatus
        cmd.ExecuteNonQuery()
        ' Credit and RestrictStatus are sent as given. A nonzero first parameter gives True, and
        ' database errors propagate.
        Save = cmd.Parameters(0).Value <> 0
    End Function

End Class
End Namespace
