Imports System.Drawing

Namespace Obneren.DAL
    Partial Friend Class PBXNodePresenter

        ''' <summary>
        ''' Starts with zero ID and empty strings rather than Nothing; NodeType = Nothing gives the
        ''' enum's zero value.
        ''' </summary>
        Public Sub New()
            NodeType = Nothing
            _id = 0
            _name = String.Empty
            _type = String.Empty
            _address = String.Empty
        End Sub

        Public Property NodeType() As NodeKind

        Public ReadOnly Property Image() As Image
            Get
                Select Case NodeType
                    Case NodeKind.Shelf
                        Return Nothing
                    Case NodeKind.PBX
                        Return Nothing
                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        Public Property IsChecked As Boolean

        Public Property ID As Integer

        Public Property Name As String

        Public Property Type As String

        Public Property Address As String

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

        ''' <summary>
        ''' The entry is shown by its Name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class
End Namespace
