' Accessors of the picker's row records, as PbxNodeSummary, PbxNodeDetail and PBXNodePresenter call them.
Partial Friend NotInheritable Class PbxNodeSummary
    Public Function GetId() As Integer
        Return _Id
    End Function
    Public Sub SetId(ByVal value As Integer)
        _Id = value
    End Sub
    Public Function GetName() As String
        Return _Name
    End Function
    Public Sub SetName(ByVal value As String)
        _Name = value
    End Sub
    Public Function GetIsChecked() As Boolean
        Return _IsChecked
    End Function
End Class

Partial Friend NotInheritable Class PbxNodeDetail
    Public Function GetId() As Integer
        Return _Id
    End Function
    Public Sub SetId(ByVal value As Integer)
        _Id = value
    End Sub
    Public Function GetName() As String
        Return _Name
    End Function
    Public Sub SetName(ByVal value As String)
        _Name = value
    End Sub
    Public Sub SetLocation(ByVal value As String)
        _Location = value
    End Sub
    Public Function GetTypeName() As String
        Return _Type
    End Function
    Public Sub SetType(ByVal value As String)
        _Type = value
    End Sub
    Public Sub SetContact(ByVal value As String)
        _Contact = value
    End Sub
    Public Sub SetReference(ByVal value As String)
        _Reference = value
    End Sub
    Public Sub SetEmail(ByVal value As String)
        _Email = value
    End Sub
    Public Sub SetPhone(ByVal value As String)
        _Phone = value
    End Sub
    Public Function GetIsChecked() As Boolean
        Return _IsChecked
    End Function
End Class
