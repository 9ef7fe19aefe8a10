Imports System.Reflection

''' <summary>
''' Common interface for all scripts
''' </summary>
Public Interface IScript 'Standard  interface supported by all scripts.  
    ''' <summary>
    ''' Script initializer method
    ''' </summary>
    ''' <param name="host">Script host (the loading module - parser/exporter/sync module) that implements the IScriptHost interface</param>
    Sub Init(ByVal host As IScriptHost)

    ''' <summary>
    ''' Script main method
    ''' </summary>
    ''' <param name="Parameters">General param that is module-dependant</param>
    Sub Main(ByVal Parameters As Object)
End Interface


''' <summary>
''' Defines the properties and events avaliable from the module loading/executing the script
''' </summary>
<Obfuscation(Exclude:=True)> _
Public Interface IScriptHost
    ''' <summary>
    ''' Get specific module property
    ''' </summary>
    ''' <param name="Name">Property code-name</param>
    Function GetProperty(ByVal Name As String) As Object

    ''' <summary>
    ''' Set specific module property
    ''' </summary>
    ''' <param name="Name">Property code-name</param>
    ''' <param name="Value">Value of the property to be set</param>
    ''' <returns>True if the operation was successful or False if the property is nonexistent or read-only or if the value is invalid</returns>
    Function SetProperty(ByVal Name As String, ByVal Value As Object) As Boolean

    ''' <summary>
    ''' Add script event to the error log file
    ''' </summary>
    Sub AddEvent(Optional ByVal EventDate As Date = Nothing, Optional ByVal EventText As String = "", Optional ByVal EventLevel As Integer = 0)

    ''' <summary>
    ''' The event is raised when a error occures
    ''' </summary>
    ''' <param name="Number">Error code</param>
    ''' <param name="Description">Error description</param>
    Event [Error](ByVal Number As Integer, ByVal Description As String)

    ''' <summary>
    ''' The event is raised when a new call/service/etc is parsed by the script
    ''' </summary>
    ''' <param name="Cancel">Set value to cancel the parsing operation</param>
    Event ItemAdded(ByRef Cancel As Boolean)

    ''' <summary>
    ''' Splits one delimited line. A quoted field runs to the next quote, with no doubled-quote
    ''' escape. Always returns at least one element.
    ''' </summary>
    Function SplitCSV(ByVal strSource As String, Optional ByVal strDelimiter As String = ",", Optional ByVal strQuote As String = Chr(34)) As String()

    ''' <summary>
    ''' CallDuration and RingTime are in seconds. CallDateTime is stored as separate date and time
    ''' values. Returns 0.
    ''' </summary>
    Function AddCallItem(ByVal RecordType As Integer, _
                         ByVal CallDateTime As Date, _
                         ByVal CallDuration As Integer, _
                         ByVal Originator As String, _
                         ByVal Terminator As String, _
                         ByVal Dialnumber As String, _
                         Optional ByVal CLID As String = "", _
                         Optional ByVal DNIS As String = "", _
                         Optional ByVal RingTime As Integer = 0, _
                         Optional ByVal ReasonID As Integer = 16, _
                         Optional ByVal AuthCode As String = "", _
                         Optional ByVal ProjectCode As String = "", _
                         Optional ByVal Cost As Decimal = 0, Optional ByVal Cost2 As Decimal = 0) As Long

    ''' <summary>
    ''' A missing ServiceDate is stored as NULL. DNID defaults to 0, so pass Nothing explicitly to
    ''' store NULL.
    ''' </summary>
    Function AddServiceItem(ByVal ServiceID As Integer, ByVal AbonentID As Integer, Optional ByVal DNID As Integer? = 0, Optional ByVal ServiceDate As Date? = Nothing, Optional ByVal Cost As Decimal = 0, Optional ByVal ServiceDescription As String = "") As Integer

    Function AddPaymentItem(Optional ByVal DN As String = Nothing, Optional ByVal AbonentID As Integer? = Nothing, Optional ByVal CheckNumber As String = "", Optional ByVal AbonentName As String = "", Optional ByVal Bank As String = "", Optional ByVal PaymentType As Integer = 0, Optional ByVal Payment As Decimal = 0, Optional ByVal PaymentDescription As String = "", Optional ByVal PaymentDate As Date? = Nothing) As Integer

#Region "  Обработка на грешки в скриптовете  "
    ''' <summary>
    ''' Becomes True when an ItemAdded listener sets Cancel. The host only ever sets it True, so a
    ''' script that loops over records should check it after each Add call and stop.
    ''' </summary>
    Property IsCancelling() As Boolean
#End Region
End Interface
