Namespace Obneren.DAL
    Partial Friend Class PBXNodePresenter

        ' The presenter itself (kind, image, check state, ID, name, type, address, text) is 009's, the
        ' one the PBX picker shows; this adds the factories from 010's data-access entities.
        Inherits Global.PBXNodePresenter

#Region "factories"

        ''' <summary>
        ''' Wraps a node as a shelf entry; shelves always have an empty type.
        ''' </summary>
        Public Shared Function FromObject(ByVal NodeItem As DAL.Node) As PBXNodePresenter
            Dim RVal As New PBXNodePresenter()

            With RVal
                .ID = NodeItem.ID
                .Name = NodeItem.Name
                .Type = String.Empty
                .NodeType = NodeKind.Shelf

                Return RVal
            End With
        End Function

        ''' <summary>
        ''' Wraps a PBX, taking its ID from GetId and its type from PBXType. Neither factory sets
        ''' Address, so it stays empty.
        ''' </summary>
        Public Shared Function FromObject(ByVal NodeItem As DAL.PBX) As PBXNodePresenter
            Dim RVal As New PBXNodePresenter()

            With RVal
                .ID = NodeItem.GetId()
                .Name = NodeItem.Name
                .Type = NodeItem.PBXType
                .NodeType = NodeKind.PBX

                Return RVal
            End With
        End Function

#End Region

    End Class
End Namespace
