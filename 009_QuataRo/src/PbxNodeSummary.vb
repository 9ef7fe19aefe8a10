Partial Friend NotInheritable Class PbxNodeSummary
    Private _IsChecked As Boolean
    Private _Id As Integer
    Private _Name As String
    Private _Description As String
    Public Sub New(ByVal NodeItem As SqlClient.SqlDataReader)
        ' Val parses the leading numeric text of the ID before CInt, unlike PbxNodeDetail, which
        ' casts the value directly.
        SetId(CInt(Val(NodeItem("ID"))))
        SetName(NodeItem("Name").ToString)
    End Sub

#Region " Constructors "
    ''' <summary>
    ''' Only the ID is set here; the name stays Nothing and the instance is unchecked.
    ''' </summary>
    Public Sub New(ByVal pID As Integer)
        SetId(pID)
    End Sub
#End Region

End Class
