' Wraps data-reader rows for provider data in classes derived from IdentityBox. ProviderNameReader
' passes the reader to the base constructor first, then copies the "Name" column into its own
' field, and skips that copy when the reader is Nothing. ProviderRecord reads nothing itself.
' Callers fill each of its fields through the matching setter.
Imports System.Data.SqlClient

Friend Class ProviderNameReader
    Inherits IdentityBox

    Private _name As String

    Public Sub New(ByVal reader As SqlDataReader)
        MyBase.New(reader)
        If reader IsNot Nothing Then
            With reader
                ' Column values go through ToString, so a DBNull name is stored as an empty string
                ' rather than Nothing.
                SetName(.Item("Name").ToString)
            End With
        End If
    End Sub

    Public Function GetName() As String
        Return _name
    End Function

    Public Sub SetName(ByVal value As String)
        _name = value
    End Sub
End Class


Friend Class ProviderRecord
    Inherits IdentityBox

    Private _id2 As Integer
    Private _name As String
    Private _description As String
    Private _code As String
    Private _sortOrder As Integer

    Public Function GetId2() As Integer
        Return _id2
    End Function

    Public Sub SetId2(ByVal value As Integer)
        _id2 = value
    End Sub

    Public Function GetName() As String
        Return _name
    End Function

    Public Sub SetName(ByVal value As String)
        _name = value
    End Sub

    Public Function GetDescription() As String
        Return _description
    End Function

    Public Sub SetDescription(ByVal value As String)
        _description = value
    End Sub

    Public Function GetCode() As String
        Return _code
    End Function

    Public Sub SetCode(ByVal value As String)
        _code = value
    End Sub

    Public Function GetSortOrder() As Integer
        Return _sortOrder
    End Function

    Public Sub SetSortOrder(ByVal value As Integer)
        _sortOrder = value
    End Sub
End Class
