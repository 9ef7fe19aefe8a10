' Reads and changes categories through stored procedures whose names come from StringResolver.
' Every command runs on the connection given to the constructor, which must already be open.
' GetCategoryTree loads every row and then builds the hierarchy in memory with the shared
' GetChildCategories. GetCategoryReader instead hands back a live reader over the same procedure.
Imports System.Data.SqlClient
Imports tsAdmApplets.Obneren
Imports tsAdmApplets.Obneren.DAL

Friend NotInheritable Class CategoryAccess
    Private _connection As SqlConnection

    Public Sub New(ByVal connection As SqlConnection)
        _connection = connection
    End Sub

    ''' <summary>
    ''' Returns only root rows, those with no ParentID. Rows A(1, no parent), B(2, parent 1) and
    ''' C(3, parent 2) yield [A], with B appended to A.Categories and C to B.Categories. A row whose
    ''' ParentID points at no loaded row appears nowhere.
    ''' </summary>
    Public Function GetCategoryTree() As List(Of Category)
        Dim allCategories As New List(Of Category)
        Dim roots As List(Of Category)
        Dim cmd As SqlCommand = New SqlCommand(StringResolver.DecodeString(1237699165), _connection) With {.CommandType = CommandType.StoredProcedure}
        Using reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                allCategories.Add(New Category(reader))
            End While
        End Using
        roots = New List(Of Category)
        For Each category As Category In allCategories
            If Not category.ParentID.HasValue Then
                roots.Add(category)
                For Each child As Category In GetChildCategories(allCategories, category.ID)
                    category.Categories.Add(child)
                Next
            End If
        Next
        Return roots
    End Function

    ''' <summary>
    ''' Runs the same procedure as GetCategoryTree but returns the open reader. The caller owns it
    ''' and must close it before the connection runs another command.
    ''' </summary>
    Public Function GetCategoryReader(ByVal parentId As Integer?) As SqlDataReader
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237699165), True)
        If parentId.HasValue Then
            cmd.Parameters(StringResolver.DecodeString(1237666021)).Value = parentId.Value
        End If
        Return cmd.ExecuteReader()
    End Function

    Public Function GetAllCategories() As List(Of Category)
        Dim categories As New List(Of Category)
        Dim cmd As SqlCommand = New SqlCommand(StringResolver.DecodeString(1237655329), _connection) With {.CommandType = CommandType.StoredProcedure}
        Using reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                categories.Add(New Category(reader))
            End While
        End Using
        Return categories
    End Function

    ''' <summary>
    ''' Recurses once per tree level. A row parented to itself, or a loop of parents, recurses until
    ''' the stack overflows. A Nothing ParentID never equals parentId, so roots are never returned
    ''' as children.
    ''' </summary>
    Public Shared Function GetChildCategories(ByVal allCategories As List(Of Category), ByVal parentId As Integer) As List(Of Category)
        Dim children As New List(Of Category)
        For Each category As Category In allCategories
            If category.ParentID = parentId Then
                children.Add(category)
                If category.ParentID.HasValue Then
                    category.Categories = GetChildCategories(allCategories, category.ID)
                End If
            End If
        Next
        Return children
    End Function

    Public Function RenameCategory(ByVal name As String, ByVal description As String) As Integer
        Dim cmd As SqlCommand = MSSQL.NewCommand(_connection, StringResolver.DecodeString(1237699129), True)
        With cmd
            .Parameters(StringResolver.DecodeString(1237655694)).Value = name
            .Parameters(StringResolver.DecodeString(1237655674)).Value = description
            .ExecuteNonQuery()
            ' The result is the command's first parameter, read back after execution.
            Return CInt(.Parameters(0).Value)
        End With
    End Function
End Class
