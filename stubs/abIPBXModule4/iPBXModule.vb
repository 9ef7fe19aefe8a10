' Plain stand-in for the call collector's PBX-module type library (abIPBXModule4): the interfaces a
' PBX module implements and is handed, with the members garvoRio's DneprTransfer uses. The
' collector itself (the host) is not part of this repository; a host creates the module, hands it
' ADODB connections and feeds it the exchange's raw output.

''' <summary>
''' A PBX module as the collector drives it.
''' </summary>
Public Interface iPBXModule
    Function Init(ByVal cnSettings As Object, ByVal HostApplicationPath As String) As Boolean
    Function SetEventsModule(ByRef NewEventsModule As iPBXModuleEvents) As Boolean
    Function SetActiveDatabase(ByVal cnCDR As Object) As Boolean
    Function SetActivePBX(ByVal ActivePBXID As Integer) As Boolean
    Function ParseData(ByRef RawData As String) As Boolean
    Function ShowSetup() As Boolean
    Function ShowCallDetails(ByVal id As Object) As Boolean
    Function ActualizeCall(ByVal id As Object) As Boolean
    Function CalculateCost(ByVal id As Object) As Boolean
    Function CustomCommand(ByRef Parameters As System.Array) As Object
    Function Destroy() As Boolean
    Function IsOverrided(ByRef ProcessType As ePBXOverrideProcess) As Boolean
    Function IsSupported(ByRef FeatureType As ePBXSupports) As Boolean
    Property FastAdd() As Boolean
    Property FastAddReturnCall() As Boolean
    Property FastAddUseAccounts() As Boolean
    ReadOnly Property LastErrorCode() As Integer
    ReadOnly Property LastErrorDescription() As String
    ReadOnly Property LastRecordset() As ADODB.Recordset
    ReadOnly Property PBXName() As String
End Interface

''' <summary>
''' What a module reports back to the collector.
''' </summary>
Public Interface iPBXModuleEvents
    Sub AfterNewCall(ByVal CallID As Long)
    Sub AfterBillingComplete()
    Sub AfterTransferComplete(ByVal BytesReceived As Integer, ByVal CallsStored As Integer)
End Interface

''' <summary>
''' The library's own events object: it takes the reports and passes them on to nobody.
''' </summary>
Public Class iPBXModuleEventsClass
    Implements iPBXModuleEvents

    Public Sub AfterNewCall(ByVal CallID As Long) Implements iPBXModuleEvents.AfterNewCall
    End Sub

    Public Sub AfterBillingComplete() Implements iPBXModuleEvents.AfterBillingComplete
    End Sub

    Public Sub AfterTransferComplete(ByVal BytesReceived As Integer, ByVal CallsStored As Integer) Implements iPBXModuleEvents.AfterTransferComplete
    End Sub
End Class

''' <summary>
''' Record types a module stores in @RecType. Incoming is 2 as the call reports read incoming
''' records (RecType=2); the library's other values are not known here.
''' </summary>
Public Enum ePBXRecordType
    ptIncoming = 2
    ptNoAnswer = 3
End Enum

''' <summary>
''' Processes a module may take over from the collector. The library's values are not known here;
''' the one member only keeps the type declarable (DneprTransfer overrides none).
''' </summary>
Public Enum ePBXOverrideProcess
    poNone = 0
End Enum

''' <summary>
''' Features a module may support. The library's values are not known here; the one member only keeps
''' the type declarable (DneprTransfer supports none).
''' </summary>
Public Enum ePBXSupports
    psNone = 0
End Enum
