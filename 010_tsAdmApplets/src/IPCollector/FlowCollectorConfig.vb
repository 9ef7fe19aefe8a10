' Holds the settings for a flow collector as a serializable property bag. Each public property
' reads and writes one private field with no validation or side effects, so whatever a caller
' stores comes back unchanged. Nested enums give the fixed choices for log period, compression,
' aggregation mode and aggregator type, each with explicit integer values starting at None = 0. A
' fresh instance starts with every nested enum at None, both Boolean flags False, numeric limits
' at 0 and strings at Nothing, and code reading it sees those defaults until a caller sets them.
Namespace IPCollector
    ''' <summary>
    ''' Serializable lets formatters such as BinaryFormatter persist the private m_ fields by name,
    ''' so renaming, removing or retyping a field can stop previously saved instances from loading.
    ''' </summary>
    <Serializable()> _
    Public Class FlowCollectorConfig
        Private m_ServiceID As String
        ''' <summary>
        ''' Ports is kept as free text; nothing here parses or checks it, so any list format is up
        ''' to the code that reads it.
        ''' </summary>
        Private m_Ports As String
        Private m_BinLogPath As String
        Private m_TextLogPath As String
        Private m_MaxBinFileSize As Long
        Private m_NewLogPeriod As NewLogPeriodEnum
        Private m_CompressionMode As CompressionModeEnum
        Private m_RespectTimeZone As Boolean
        Private m_AggregateMode As AggregateModeEnum
        Private m_AggregateType As AggregatorTypeEnum
        Private m_ConnectionString As String
        Private m_LogLevel As LogLevels
        ''' <summary>
        ''' The flush interval is a Long and the buffer size an Integer; both default to 0 and are
        ''' stored as given, including negative values.
        ''' </summary>
        Private m_DatabaseFlushInterval As Long
        Private m_MaxRecordsInBuffer As Integer
        Private m_OnlineCharging As Boolean

        Public Property ServiceID() As String
            Get
                Return m_ServiceID
            End Get
            Set(ByVal value As String)
                m_ServiceID = value
            End Set
        End Property
        Public Property Ports() As String
            Get
                Return m_Ports
            End Get
            Set(ByVal value As String)
                m_Ports = value
            End Set
        End Property
        Public Property BinLogPath() As String
            Get
                Return m_BinLogPath
            End Get
            Set(ByVal value As String)
                m_BinLogPath = value
            End Set
        End Property
        Public Property TextLogPath() As String
            Get
                Return m_TextLogPath
            End Get
            Set(ByVal value As String)
                m_TextLogPath = value
            End Set
        End Property
        ''' <summary>
        ''' Stored as Long, so sizes beyond Integer range fit; no lower bound is enforced.
        ''' </summary>
        Public Property MaxBinFileSize() As Long
            Get
                Return m_MaxBinFileSize
            End Get
            Set(ByVal value As Long)
                m_MaxBinFileSize = value
            End Set
        End Property
        Public Property NewLogPeriod() As NewLogPeriodEnum
            Get
                Return m_NewLogPeriod
            End Get
            Set(ByVal value As NewLogPeriodEnum)
                m_NewLogPeriod = value
            End Set
        End Property
        Public Property CompressionMode() As CompressionModeEnum
            Get
                Return m_CompressionMode
            End Get
            Set(ByVal value As CompressionModeEnum)
                m_CompressionMode = value
            End Set
        End Property
        Public Property RespectTimeZone() As Boolean
            Get
                Return m_RespectTimeZone
            End Get
            Set(ByVal value As Boolean)
                m_RespectTimeZone = value
            End Set
        End Property
        Public Property AggregateMode() As AggregateModeEnum
            Get
                Return m_AggregateMode
            End Get
            Set(ByVal value As AggregateModeEnum)
                m_AggregateMode = value
            End Set
        End Property
        Public Property AggregateType() As AggregatorTypeEnum
            Get
                Return m_AggregateType
            End Get
            Set(ByVal value As AggregatorTypeEnum)
                m_AggregateType = value
            End Set
        End Property
        Public Property ConnectionString() As String
            Get
                Return m_ConnectionString
            End Get
            Set(ByVal value As String)
                m_ConnectionString = value
            End Set
        End Property
        Public Property LogLevel() As LogLevels
            Get
                Return m_LogLevel
            End Get
            Set(ByVal value As LogLevels)
                m_LogLevel = value
            End Set
        End Property
        Public Property DatabaseFlushInterval() As Long
            Get
                Return m_DatabaseFlushInterval
            End Get
            Set(ByVal value As Long)
                m_DatabaseFlushInterval = value
            End Set
        End Property
        Public Property MaxRecordsInBuffer() As Integer
            Get
                Return m_MaxRecordsInBuffer
            End Get
            Set(ByVal value As Integer)
                m_MaxRecordsInBuffer = value
            End Set
        End Property
        ''' <summary>
        ''' Plain flag with no link to the other settings; nothing here ties it to AggregateType or
        ''' ConnectionString.
        ''' </summary>
        Public Property OnlineCharging() As Boolean
            Get
                Return m_OnlineCharging
            End Get
            Set(ByVal value As Boolean)
                m_OnlineCharging = value
            End Set
        End Property

        ''' <summary>
        ''' Enum values are explicit because a serialized instance stores the underlying integer;
        ''' inserting or renumbering members would change what saved configurations mean.
        ''' </summary>
        Enum NewLogPeriodEnum
            None = 0
            EveryHour = 1
            EveryDay = 2
            EveryMonth = 3
        End Enum

        Enum CompressionModeEnum
            None = 0
            Zip = 1
            Bzip = 2
            Zlib = 3
        End Enum

        ''' <summary>
        ''' Being nested, these enums are referenced from outside as
        ''' FlowCollectorConfig.AggregateModeEnum and so on, and are Public by default as class
        ''' members.
        ''' </summary>
        Enum AggregateModeEnum
            None = 0
            Address = 1
            Network = 2
        End Enum

        Enum AggregatorTypeEnum
            None = 0
            ObnerenDatabase = 1
            FlansysDatabase = 2
            CustomDatabase = 3
        End Enum

    End Class
End Namespace
