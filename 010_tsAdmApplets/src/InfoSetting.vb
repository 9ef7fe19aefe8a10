''' <summary>
''' Carries one record of sixteen text properties describing a process, from its ID and user to its
''' host and network details, each a direct read and write of its private field. Every value,
''' including counters and times such as CPU, IO, WaitTime and LoginTime, is kept as text, so no
''' parsing, rounding or culture conversion happens here and any sorting or arithmetic has to
''' convert first. Friend access keeps the type inside its own assembly.
''' </summary>
Friend Class InfoSetting
    ''' <summary>
    ''' Fields start as Nothing, so reading any property before it is set returns Nothing rather
    ''' than an empty string.
    ''' </summary>
    Private _ProcessID As String
    Private _User As String
    Private _Database As String
    Private _Status As String
    Private _Transactions As String
    Private _Command As String
    Private _Application As String
    Private _WaitTime As String
    Private _CPU As String
    Private _IO As String
    Private _MemoryUsage As String
    ''' <summary>
    ''' LoginTime and LastBatch hold whatever text was assigned; comparing them as strings only
    ''' orders correctly if the format sorts chronologically, such as year-first.
    ''' </summary>
    Private _LoginTime As String
    Private _LastBatch As String
    Private _Host As String
    Private _NetLib As String
    Private _NetAddress As String

    ''' <summary>
    ''' ProcessID is text, so ordering by it compares strings: "10" sorts before "9".
    ''' </summary>
    Public Property ProcessID() As String
        Get
            Return _ProcessID
        End Get
        Set(ByVal value As String)
            _ProcessID = value
        End Set
    End Property
    Public Property User() As String
        Get
            Return _User
        End Get
        Set(ByVal value As String)
            _User = value
        End Set
    End Property
    Public Property Database() As String
        Get
            Return _Database
        End Get
        Set(ByVal value As String)
            _Database = value
        End Set
    End Property
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Set(ByVal value As String)
            _Status = value
        End Set
    End Property
    Public Property Transactions() As String
        Get
            Return _Transactions
        End Get
        Set(ByVal value As String)
            _Transactions = value
        End Set
    End Property
    Public Property Command() As String
        Get
            Return _Command
        End Get
        Set(ByVal value As String)
            _Command = value
        End Set
    End Property
    ''' <summary>
    ''' Inside this class an unqualified Application means this property, not
    ''' System.Windows.Forms.Application.
    ''' </summary>
    Public Property Application() As String
        Get
            Return _Application
        End Get
        Set(ByVal value As String)
            _Application = value
        End Set
    End Property
    Public Property WaitTime() As String
        Get
            Return _WaitTime
        End Get
        Set(ByVal value As String)
            _WaitTime = value
        End Set
    End Property
    ''' <summary>
    ''' CPU and IO are stored as text, so totals or averages need converting each value first, and
    ''' Nothing or empty entries must be handled then.
    ''' </summary>
    Public Property CPU() As String
        Get
            Return _CPU
        End Get
        Set(ByVal value As String)
            _CPU = value
        End Set
    End Property

    Public Property IO() As String
        Get
            Return _IO
        End Get
        Set(ByVal value As String)
            _IO = value
        End Set
    End Property
    Public Property MemoryUsage() As String
        Get
            Return _MemoryUsage
        End Get
        Set(ByVal value As String)
            _MemoryUsage = value
        End Set
    End Property
    Public Property LoginTime() As String
        Get
            Return _LoginTime
        End Get
        Set(ByVal value As String)
            _LoginTime = value
        End Set
    End Property
    Public Property LastBatch() As String
        Get
            Return _LastBatch
        End Get
        Set(ByVal value As String)
            _LastBatch = value
        End Set
    End Property
    Public Property Host() As String
        Get
            Return _Host
        End Get
        Set(ByVal value As String)
            _Host = value
        End Set
    End Property

    Public Property NetLib() As String
        Get
            Return _NetLib
        End Get
        Set(ByVal value As String)
            _NetLib = value
        End Set
    End Property

    Public Property NetAddress() As String
        Get
            Return _NetAddress
        End Get
        Set(ByVal value As String)
            _NetAddress = value
        End Set
    End Property
End Class
