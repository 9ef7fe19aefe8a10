''' <summary>
''' Bundles five string properties, each a plain get and set over its own private field, into one
''' object whose text form is its ProfileName alone.
''' </summary>
Friend Class ObserverItem
    Public Sub New()
        ' Every property starts as an empty string rather than Nothing, so a caller can read or
        ' concatenate any of them before assigning it.
        ProfileName = String.Empty
        State = String.Empty
        LogonAs = String.Empty
        PBXName = String.Empty
        PBXType = String.Empty
    End Sub

    Public Property ProfileName() As String
        Get
            Return _ProfileName
        End Get
        Set(ByVal value As String)
            _ProfileName = value
        End Set
    End Property
    Private _ProfileName As String
    Public Property State() As String
        Get
            Return _State
        End Get
        Set(ByVal value As String)
            _State = value
        End Set
    End Property
    Private _State As String

    Public Property LogonAs() As String
        Get
            Return _LogonAs
        End Get
        Set(ByVal value As String)
            _LogonAs = value
        End Set
    End Property
    Private _LogonAs As String
    Public Property PBXName() As String
        Get
            Return _PBXName
        End Get
        Set(ByVal value As String)
            _PBXName = value
        End Set
    End Property
    Private _PBXName As String
    Public Property PBXType() As String
        Get
            Return _PBXType
        End Get
        Set(ByVal value As String)
            _PBXType = value
        End Set
    End Property
    Private _PBXType As String

    ''' <summary>
    ''' Any code that shows this object through ToString sees only ProfileName, which is an empty
    ''' string until it is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return ProfileName
    End Function
End Class
