''' <summary>
''' NodeRecordBase stores a node ID that is given directly, read from a row's ID column, or left at
''' 0. PbxNodeRecord adds a label read from the row's Name column. Because of On Error Resume Next,
''' a missing or unconvertible ID leaves the ID at 0 rather than throwing, though the Name read in
''' the derived constructor still can throw.
''' </summary>
Friend Class NodeRecordBase
    Private _NodeId As Integer
    Public Sub New()
    End Sub
    Public Sub New(ByVal id As Integer)
        SetNodeId(id)
    End Sub
    Public Sub New(ByVal objDR As SqlClient.SqlDataReader)
        On Error Resume Next
        SetNodeId(CInt(objDR("ID")))
    End Sub
    Public Function GetNodeId() As Integer
        Return Me._NodeId
    End Function
    Public Sub SetNodeId(ByVal newID As Integer)
        Me._NodeId = newID
    End Sub
End Class
Friend NotInheritable Class PbxNodeRecord
    Inherits NodeRecordBase
    Private _Label As String
    Public Sub New(ByVal objDR As SqlClient.SqlDataReader)
        MyBase.New(objDR)
        SetLabel(objDR("Name").ToString)
    End Sub
    Public Function GetLabel() As String
        Return Me._Label
    End Function
    Public Sub SetLabel(ByVal newName As String)
        Me._Label = newName
    End Sub
End Class
