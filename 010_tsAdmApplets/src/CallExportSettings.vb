' Holds the settings for exporting calls, along with a list of call records, and converts them to
' and from XML with XmlSerializer. ToString and FromString exchange that XML as a UTF-8 string.
' ToFile and FromFile save and load it as Name.xml in the common folder. FromFile never fails on
' bad input: a missing or unreadable file gives default settings with an empty Items list.
' FromString throws on malformed text and can return Items as Nothing.
Imports System.IO
Imports System.Xml.Serialization

<Serializable()> Public Class CallExportSettings
    Public DataSourceSettings As String = String.Empty
    Public DataSource As String = String.Empty
    Public RPCUDPPort As Integer = 40359
    Public AutoOpenDataSource As Boolean = True
    Public LineDelimiter As String = vbCrLf
    Public ConnectionString As String = String.Empty
    Public ScriptName As String = String.Empty

    ''' <summary>
    ''' This field has no initializer, so a new instance has Items as Nothing until FromFile or a
    ''' caller sets it.
    ''' </summary>
    Public Items As List(Of CallItem)

    Public Overrides Function ToString() As String
        Dim L_SERIALIZER As XmlSerializer
        L_SERIALIZER = New XmlSerializer(GetType(CallExportSettings))
        Using L_STREAM = New MemoryStream()
            Using L_WRITER = New StreamWriter(L_STREAM)
                L_SERIALIZER.Serialize(L_WRITER, Me)
                ' Closing the writer flushes its buffered text into the memory stream before
                ' ToArray reads it, which still works after the stream is closed.
                L_WRITER.Close()
            End Using
            Return System.Text.Encoding.UTF8.GetString(L_STREAM.ToArray)
        End Using
    End Function
    Public Shared Function FromString(ByVal ConfigurationText As String) As CallExportSettings
        Dim L_SERIALIZER As XmlSerializer
        Dim L_STREAM As MemoryStream

        L_SERIALIZER = New XmlSerializer(GetType(CallExportSettings))
        L_STREAM = New MemoryStream(System.Text.Encoding.UTF8.GetBytes(ConfigurationText))

        ' Malformed text throws here instead of falling back to defaults as FromFile does. The
        ' XmlTextReader keeps whitespace-only text, such as the default LineDelimiter.
        Dim L_ACN As CallExportSettings = L_SERIALIZER.Deserialize(New System.Xml.XmlTextReader(L_STREAM))
        L_STREAM.Dispose()
        Return L_ACN
    End Function
    Public Sub ToFile(ByVal Name As String)
        ' Name is given without an extension, so "Export" becomes Export.xml inside the common
        ' folder.
        Dim L_FILEPATH As String = Path.Combine(ObnerenCommonPath.GetObnerenCommonFolder, Name & ".xml")

        Dim L_WRITE_SERIALIZER As XmlSerializer
        L_WRITE_SERIALIZER = New XmlSerializer(GetType(CallExportSettings))
        ' This StreamWriter constructor overwrites any existing file at that path.
        Using L_WRITER As StreamWriter = New StreamWriter(L_FILEPATH)
            L_WRITE_SERIALIZER.Serialize(L_WRITER, Me)
            L_WRITER.Close()
        End Using
    End Sub
    Public Shared Function FromFile(ByVal Name As String) As CallExportSettings
        Dim L_FILEPATH As String = Path.Combine(ObnerenCommonPath.GetObnerenCommonFolder, Name & ".xml")

        Dim L_READ_SERIALIZER As XmlSerializer

        ' A missing file (the first run) gives the default settings.
        If Not File.Exists(L_FILEPATH) Then Return New CallExportSettings With {.Items = New List(Of CallItem)}
        Using L_STREAM As FileStream = New FileStream(L_FILEPATH, FileMode.Open, FileAccess.Read)
            Dim L_ACN As CallExportSettings
            Try

                Dim L_ACN_SERIALIZER As XmlSerializer
                L_ACN_SERIALIZER = New XmlSerializer(GetType(CallExportSettings))
                L_READ_SERIALIZER = L_ACN_SERIALIZER
                L_ACN = L_READ_SERIALIZER.Deserialize(New System.Xml.XmlTextReader(L_STREAM))
            Catch
                ' Any failure, such as a corrupt or wrongly shaped file, gives defaults, but Items
                ' is still Nothing at this point.
                L_ACN = New CallExportSettings
            End Try
            ' This covers both a file with no Items element and the fallback from the Catch.
            If L_ACN.Items Is Nothing Then
                L_ACN.Items = New List(Of CallItem)
            End If

            Return L_ACN
        End Using

    End Function
End Class
