Imports System.Reflection
Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Holds one configuration profile: SQL Server connection details, proxy settings and the list of
''' currency sources. FromFile reads it from XML with XmlSerializer and remembers the path, so a
''' later parameterless ToFile writes back to the same file. ToFile(Filename) writes to any path.
''' XmlSerializer works through the public read/write properties, so each of them appears in the
''' file.
''' </summary>
<System.Reflection.Obfuscation(exclude:=True)> _
<Serializable(), System.Xml.Serialization.XmlRoot("Settings")> _
Public Class CurrencySettings

    ''' <summary>
    ''' NonSerialized affects only the binary and SOAP formatters. XmlSerializer ignores it and
    ''' still writes these values through their properties.
    ''' </summary>
    <NonSerialized()> Private pConfigurationName As String
    <NonSerialized()> Private pSQLServerName As String
    <NonSerialized()> Private pSQLServerLogin As String
    <NonSerialized()> Private pSQLServerPassword As String
    <NonSerialized()> Private pSQLServerDatabase As String
    <NonSerialized()> Private pUseProxy As Boolean
    <NonSerialized()> Private pProxyURL As String
    <NonSerialized()> Private pProxyUser As String
    <NonSerialized()> Private pProxyPassword As String
    ''' <summary>
    ''' Path remembered by FromFile; because it is private, it is never written to the XML.
    ''' </summary>
    <NonSerialized()> Private FileName As String
    <NonSerialized()> Private pElements As New CurrencyElements


    Public Property ConfigurationName() As String
        Get
            Return Me.pConfigurationName
        End Get
        Set(ByVal Value As String)
            Me.pConfigurationName = Value
        End Set
    End Property
    Public Property SQLServerName() As String
        Get
            Return Me.pSQLServerName

        End Get
        Set(ByVal Value As String)
            Me.pSQLServerName = Value
        End Set
    End Property
    Public Property SQLServerLogin() As String
        Get
            Return Me.pSQLServerLogin

        End Get
        Set(ByVal Value As String)
            Me.pSQLServerLogin = Value
        End Set
    End Property
    Public Property SQLServerPassword() As String
        Get
            Return Me.pSQLServerPassword

        End Get
        Set(ByVal Value As String)
            Me.pSQLServerPassword = Value
        End Set
    End Property
    Public Property SQLServerDatabaseName() As String
        Get
            Return Me.pSQLServerDatabase

        End Get
        Set(ByVal Value As String)
            Me.pSQLServerDatabase = Value
        End Set
    End Property

    Public Property UseProxy() As Boolean
        Get
            Return Me.pUseProxy

        End Get
        Set(ByVal Value As Boolean)
            Me.pUseProxy = Value
        End Set
    End Property

    Public Property ProxyURL() As String
        Get
            Return Me.pProxyURL

        End Get
        Set(ByVal Value As String)
            Me.pProxyURL = Value
        End Set
    End Property
    Public Property ProxyUser() As String
        Get
            Return Me.pProxyUser

        End Get
        Set(ByVal Value As String)
            Me.pProxyUser = Value
        End Set
    End Property
    Public Property ProxyPassword() As String
        Get
            Return Me.pProxyPassword

        End Get
        Set(ByVal Value As String)
            Me.pProxyPassword = Value
        End Set
    End Property

    ''' <summary>
    ''' XmlSerializer handles this ICollection through CurrencyElements' Add method and integer
    ''' indexer. It writes each CurrencyItem in order and adds them back on load.
    ''' </summary>
    Public Property Elements() As CurrencyElements
        Get
            Return pElements

        End Get
        Set(ByVal Value As CurrencyElements)
            pElements = Value

        End Set
    End Property


    Public Sub ToFile(ByVal Filename As String)
        Dim xs As New XmlSerializer(GetType(CurrencySettings))
        ' StreamWriter replaces any existing file at this path.
        Dim sw As New StreamWriter(Filename)
        xs.Serialize(sw, Me)
        sw.Close()

    End Sub
    Public Sub ToFile()

        ' On an instance not loaded with FromFile, FileName is Nothing, and the StreamWriter
        ' throws ArgumentNullException.
        Me.ToFile(Me.FileName)
    End Sub

    Public Shared Function FromFile(ByVal Filename As String) As CurrencySettings
        Dim xs As New XmlSerializer(GetType(CurrencySettings))
        Dim Value As CurrencySettings
        Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read)
            Value = xs.Deserialize(fs)
        End Using
        ' Set after deserialization, since FileName is not part of the XML.
        Value.FileName = Filename
        Return Value
    End Function

    ''' <summary>
    ''' XmlSerializer runs this constructor before applying the file's values, so any of these
    ''' properties missing from the file keep these defaults.
    ''' </summary>
    Public Sub New()
        Me.SQLServerName = "localhost"
        Me.SQLServerLogin = ""
        Me.SQLServerPassword = ""
        Me.SQLServerDatabaseName = "Obneren"
    End Sub

End Class
''' <summary>
''' ConnectionString is Shared, so the whole application has one value, while ActiveProfileName
''' belongs to each instance.
''' </summary>
Public Class ApplicationConfiguration
    Public ActiveProfileName As String
    Public Shared ConnectionString As String

End Class
