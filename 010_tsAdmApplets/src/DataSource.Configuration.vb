' Holds serial-port settings with default values and turns them into XML text and back. ToString
' writes the public fields as UTF-8 XML, and FromString reads that text back with the same
' serializer.
Imports System.Xml.Serialization
Imports System.IO
Imports System.Text
Imports System.IO.Ports

<Serializable()> Public Class DataSourceSettings
#Region " Data fields "
    Public PortName As String = StringResolver.DecodeString(1237706475)
    Public BaudRate As Integer = 9600
    Public DataBits As Integer = 8
    Public StopBits As StopBits = StopBits.One
    Public Parity As Parity = Parity.None
    Public Handshaking As Handshake = Handshake.None
#End Region
#Region " Serialization service "
    Overrides Function ToString() As String
        Dim SerializeData As New MemoryStream
        ' Disposing the writer flushes its buffer into the stream, so the bytes are taken only
        ' after the Using block ends. ToArray still works on the closed MemoryStream.
        Using oWriter As New StreamWriter(SerializeData)
            Dim xSerializer As New XmlSerializer(GetType(DataSourceSettings))
            xSerializer.Serialize(oWriter, Me)
        End Using
        Return System.Text.Encoding.UTF8.GetString(SerializeData.ToArray)
    End Function
    Public Shared Function FromString(ByVal ConfigurationText As String) As DataSourceSettings
        Dim ofrmDataSourceSettings As DataSourceSettings
        Dim oSerializer As New XmlSerializer(GetType(DataSourceSettings))
        ' Encodes the text as UTF-8 to match the bytes that ToString produced.
        Using oReader As New MemoryStream(System.Text.Encoding.UTF8.GetBytes(ConfigurationText))
            ofrmDataSourceSettings = DirectCast(oSerializer.Deserialize(oReader), DataSourceSettings)
        End Using
        Return ofrmDataSourceSettings
    End Function
#End Region
End Class
