Imports System.IO
Imports System.Runtime.Serialization.Formatters.Soap

''' <summary>
''' Describes one exchange-rate source and reads its current value from a web page. LoadValue
''' downloads the page at Url, going through the Settings proxy when that is enabled. It takes the
''' number either as the first RegExMatch match or as the text between Startkey1/Startkey2 and
''' EndKey, then multiplies it by Factor. SaveSoap and LoadSoap turn an item into SOAP text and back
''' through an in-memory stream.
''' </summary>
<System.Reflection.Obfuscation(exclude:=True)> _
<Serializable(), System.Xml.Serialization.XmlRoot("CurrencyItem")> _
Public Class CurrencyItem

    Private pUrl As String = ""
    Private pCurrencyCode As String = ""
    Private pStartkey1 As String = ""
    Private pStartkey2 As String = ""
    Private pRegExMatch As String = ""
    Private pEndKey As String = ""
    Private pFloatingPointChar As String = "."
    Private pFactor As Double = 1


    Public Property Url() As String
        Get
            Return Me.pUrl
        End Get
        Set(ByVal Value As String)
            Me.pUrl = Value
        End Set
    End Property
    Public Property CurrencyCode() As String
        Get
            Return Me.pCurrencyCode

        End Get
        Set(ByVal Value As String)
            Me.pCurrencyCode = Value
        End Set
    End Property
    Public Property Startkey1() As String
        Get
            Return Me.pStartkey1

        End Get
        Set(ByVal Value As String)
            Me.pStartkey1 = Value
        End Set
    End Property
    Public Property Startkey2() As String
        Get
            Return Me.pStartkey2

        End Get
        Set(ByVal Value As String)
            Me.pStartkey2 = Value
        End Set
    End Property
    Public Property RegExMatch() As String
        Get
            Return Me.pRegExMatch

        End Get
        Set(ByVal Value As String)
            Me.pRegExMatch = Value
        End Set
    End Property

    Public Property EndKey() As String
        Get
            Return Me.pEndKey

        End Get
        Set(ByVal Value As String)
            Me.pEndKey = Value
        End Set
    End Property
    Public Property FloatingPointChar() As String
        Get
            Return Me.pFloatingPointChar

        End Get
        Set(ByVal Value As String)
            Me.pFloatingPointChar = Value
        End Set
    End Property
    Public Property Factor() As Double
        Get
            Return Me.pFactor

        End Get
        Set(ByVal Value As Double)
            Me.pFactor = Value
        End Set
    End Property
    Public Function SaveSoap() As String
        Dim mm As New MemoryStream
        Dim sf As New SoapFormatter
        sf.Serialize(mm, Me)
        mm.Flush()
        ' Rewinds so the reader starts at the beginning; at the end of the stream it would return
        ' an empty string.
        mm.Seek(0, SeekOrigin.Begin)
        Dim rd As New StreamReader(mm)
        SaveSoap = rd.ReadToEnd
        mm.Close()
    End Function
    Public Shared Function LoadSoap(ByVal dump As String) As CurrencyItem
        Dim mm As New MemoryStream
        Dim wr As New StreamWriter(mm)
        wr.Write(dump)
        ' Flushing the writer pushes the text into the stream before it is rewound for the
        ' formatter.
        wr.Flush()
        mm.Flush()
        mm.Seek(0, SeekOrigin.Begin)
        Dim sf As New SoapFormatter
        LoadSoap = sf.Deserialize(mm)
    End Function
    Public Function LoadValue() As Decimal

        Dim uri As New Uri(Url)
        Dim proxy As Net.WebProxy
        Dim buf As String = ""
        Dim idx2 As Integer


        With New System.Net.WebClient

            If Settings.UseProxy Then
                proxy = New Net.WebProxy(Settings.ProxyURL, True)
                proxy.Credentials = New Net.NetworkCredential(Settings.ProxyUser, Settings.ProxyPassword, "")
                .Proxy = proxy
            End If
            .Encoding = System.Text.Encoding.UTF8
            Try
                buf = .DownloadString(uri)
            Catch ex As Exception
                AddLog(String.Format(My.Resources.Downloader.CANNOTLOADPAGE, Url, ex.Message), enumEventType.etError)
                ' The original exception is only logged; callers get the INVALIDURL resource
                ' message.
                Throw New Exception(My.Resources.Downloader.INVALIDURL)
            End Try
        End With
        ' InStr is 1-based, so position + length - 1 is the 0-based index just past the key. In
        ' "abcRate:1.5;" with Startkey1 "Rate:", 4 + 5 - 1 = 8, which is the index of "1".
        idx2 = InStr(1, buf, Me.Startkey1, CompareMethod.Text) + Len(Me.Startkey1) - 1
        ' Math.Max keeps the start position at 1 or more, which InStr requires.
        idx2 = InStr(Math.Max(idx2, 1), buf, Me.Startkey2, CompareMethod.Text) + Len(Me.Startkey2) - 1

        If Me.RegExMatch <> Nothing AndAlso Me.RegExMatch.Length > 0 Then
            ' The regex scans the whole page, not the keyed region. CDec parses by the current
            ' culture, so the page's decimal character is swapped for the culture's separator,
            ' e.g. "1,25" with FloatingPointChar "," becomes "1.25" in an English culture.
            Return CDec(Replace(System.Text.RegularExpressions.Regex.Match(buf, Me.RegExMatch).Value, Me.FloatingPointChar, System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencyDecimalSeparator)) * CDec(Me.Factor)
        End If
        Dim idx3 As Integer = InStr(idx2, buf, Me.EndKey, CompareMethod.Text)
        ' idx3 is EndKey's 1-based position, so idx3 - idx2 - 1 is the length of the value.
        ' Continuing the example with idx2 = 8, ";" is at 12, which gives Substring(8, 3) = "1.5".
        Dim valueText As String = buf.Substring(idx2, idx3 - idx2 - 1)
        ' Val reads "." as the decimal point in any culture and stops at the first character it
        ' cannot parse.
        Dim temp As Decimal = Val(Replace(valueText, Me.FloatingPointChar, "."))

        LoadValue = temp * CDec(Me.Factor)
    End Function

    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to rebuild items when settings are
    ''' loaded.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal Url As String, ByVal CurrencyCode As String, ByVal Startkey1 As String, ByVal Startkey2 As String, ByVal EndKey As String, ByVal FloatingPointChar As String)
        Me.Url = Url
        Me.CurrencyCode = CurrencyCode
        Me.Startkey1 = Startkey1
        Me.Startkey2 = Startkey2
        Me.EndKey = EndKey
        Me.FloatingPointChar = FloatingPointChar

    End Sub

End Class
