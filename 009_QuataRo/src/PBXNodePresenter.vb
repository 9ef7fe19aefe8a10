''' <summary>
''' Carries the display data for one tree entry, which is either a node that groups PBXs or a single
''' PBX. The two FromObject overloads are the only place here that fill it from data objects. A
''' PbxNodeSummary becomes a GROUP with an empty Type, and a PbxNodeDetail becomes a PBX carrying
''' its type name. Both copy the ID, the name and the checked state, but neither sets Address, so
''' Address stays empty unless a caller assigns it. Image picks an icon from NodeType and returns
''' Nothing for any value other than the two distinct kinds. Because Shelf and Node equal GROUP and
''' Child equals PBX, those aliases get the same icons. ToString returns Name, so controls that
''' display objects through ToString show the entry's name.
''' </summary>
Public Class PBXNodePresenter
    Enum NodeKind
        PBX = &H1
        GROUP = &H2
        ' The same kinds under the names 010's archive wizard and data access use (a node holds
        ' its PBXs): added for 010, which builds its presenter on this one.
        Shelf = GROUP
        Node = GROUP
        Child = PBX
    End Enum
    Private _NodeType As NodeKind
    Property NodeType() As NodeKind
        Get
            Return _NodeType
        End Get
        Set(ByVal value As NodeKind)
            _NodeType = value
        End Set
    End Property
    ReadOnly Property Image() As Image
        Get
            Select Case Me.NodeType
                Case NodeKind.GROUP : Return ImageResources.GetGroupImage()
                Case NodeKind.PBX : Return ImageResources.GetPbxImage()
                Case Else : Return Nothing
            End Select
        End Get
    End Property
    Private _IsChecked As Boolean
    Property IsChecked() As Boolean
        Get
            Return _IsChecked
        End Get
        Set(ByVal value As Boolean)
            _IsChecked = value
        End Set
    End Property
#Region "My.Header"
    Private _id As Integer = 0
    Property ID() As Integer
        Get
            Return _id
        End Get
        Set(ByVal value As Integer)
            _id = value
        End Set
    End Property
    Private _name As String = String.Empty
    Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property
    Private _type As String = String.Empty
    Property Type() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
        End Set
    End Property
    Private _address As String = String.Empty
    Property Address() As String
        Get
            Return _address
        End Get
        Set(ByVal value As String)
            _address = value
        End Set
    End Property
#End Region
    Friend Shared Function FromObject(ByVal NodeItem As PbxNodeSummary) As PBXNodePresenter
        Dim tmp As New PBXNodePresenter
        tmp.ID = NodeItem.GetId()
        tmp.Name = NodeItem.GetName()
        tmp.Type = String.Empty
        tmp.NodeType = NodeKind.GROUP
        tmp.IsChecked = NodeItem.GetIsChecked()
        Return tmp
    End Function
    Friend Shared Function FromObject(ByVal NodeItem As PbxNodeDetail) As PBXNodePresenter
        Dim tmp As New PBXNodePresenter
        tmp.ID = NodeItem.GetId()
        tmp.Name = NodeItem.GetName()
        tmp.Type = NodeItem.GetTypeName()
        tmp.NodeType = NodeKind.PBX
        tmp.IsChecked = NodeItem.GetIsChecked()
        Return tmp
    End Function
    Overrides Function ToString() As String
        Return Me.Name
    End Function
End Class
