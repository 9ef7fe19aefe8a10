' Call-record import plugin implementing iPBXModule for the host application. The host passes a
' settings connection to Init and a call database to SetActiveDatabase, which builds the single
' ab_addcall command. SetActivePBX then sets the PBX id and clears the buffer. After that,
' ParseData is fed raw text chunks. ParseData keeps any incomplete trailing line in InputBuffer
' until more text arrives, and hands each complete line to ProcessLine. ProcessLine maps the
' space-separated fields onto the command's parameters and sends the record. The FastAdd
' properties read and write those same command parameters, so SetActiveDatabase has to run before
' any of them are used.
Option Strict On
Imports System.Text
Imports System.Windows.Forms
Imports abIPBXModule4
Imports abIPBXModule4.ePBXOverrideProcess
Imports abIPBXModule4.ePBXRecordType
Imports abIPBXModule4.ePBXSupports
Imports ADODB

<ComClass(DneprTransfer.ClassId, DneprTransfer.InterfaceId, DneprTransfer.EventsId)> _
Public Class DneprTransfer
    Implements iPBXModule

    Public Const ClassId As String = "0ff61fdb-6a95-4997-9fcc-736b69b11af8"
    Public Const InterfaceId As String = "86b0f56c-bbad-4014-9ef7-ee7997f2a0ad"
    Public Const EventsId As String = "14c78cf4-f2ea-4212-b92d-5ddd8281513c"

    ''' <summary>
    ''' Starts as a default events instance, so ParseData can raise events even when SetEventsModule
    ''' is never called; SetEventsModule replaces it and Destroy clears it.
    ''' </summary>
    Private ModuleEvents As abIPBXModule4.iPBXModuleEvents = New abIPBXModule4.iPBXModuleEventsClass

    Private ActiveDatabase As Connection
    Private ActiveSettings As Connection

    Private pLastRecordset As Recordset

    ''' <summary>
    ''' Created by SetActiveDatabase and reused for every record; ProcessLine and the FastAdd
    ''' properties dereference it without a check.
    ''' </summary>
    Private cmdAddCall As Command

    Private pLastErrorCode As Integer
    Private pLastErrorDescription As String

    Private ActivePBXID As Integer
    ''' <summary>
    ''' Holds text after the last line break between ParseData calls, so a record split across two
    ''' chunks is joined before parsing.
    ''' </summary>
    Private InputBuffer As New StringBuilder

    Public Function ActualizeCall(ByVal id As Object) As Boolean Implements iPBXModule.ActualizeCall
    End Function

    Public Function CalculateCost(ByVal id As Object) As Boolean Implements iPBXModule.CalculateCost
    End Function

    Public Function CustomCommand(ByRef Parameters As System.Array) As Object Implements iPBXModule.CustomCommand
        Return ""
    End Function

    Public Function Destroy() As Boolean Implements iPBXModule.Destroy
        ActiveDatabase = Nothing
        ActiveSettings = Nothing
        ModuleEvents = Nothing
    End Function

    Public Property FastAdd() As Boolean Implements iPBXModule.FastAdd
        Get
            Return CBool(CType(cmdAddCall.Parameters("@tariff"), ADODB.Parameter).Value)
        End Get
        Set(ByVal Value As Boolean)
            CType(cmdAddCall.Parameters("@tariff"), ADODB.Parameter).Value = Value
        End Set
    End Property

    Public Property FastAddReturnCall() As Boolean Implements iPBXModule.FastAddReturnCall
        Get
            Return CBool(CType(cmdAddCall.Parameters("@returncall"), ADODB.Parameter).Value)
        End Get
        Set(ByVal Value As Boolean)
            CType(cmdAddCall.Parameters("@returncall"), ADODB.Parameter).Value = Value
        End Set
    End Property

    Public Property FastAddUseAccounts() As Boolean Implements iPBXModule.FastAddUseAccounts
        Get
            Return CBool(CType(cmdAddCall.Parameters("@updateaccounts"), ADODB.Parameter).Value)
        End Get
        Set(ByVal Value As Boolean)
            CType(cmdAddCall.Parameters("@updateaccounts"), ADODB.Parameter).Value = Value
        End Set
    End Property

    Public Function Init(ByVal cnSettings As Object, ByVal HostApplicationPath As String) As Boolean Implements iPBXModule.Init
        ActiveSettings = CType(cnSettings, Connection)
    End Function

    Public Function IsOverrided(ByRef ProcessType As abIPBXModule4.ePBXOverrideProcess) As Boolean Implements iPBXModule.IsOverrided
        Return False
    End Function

    Public Function IsSupported(ByRef FeatureType As abIPBXModule4.ePBXSupports) As Boolean Implements iPBXModule.IsSupported
        Select Case FeatureType

        End Select
        Return False
    End Function

    Public ReadOnly Property LastErrorCode() As Integer Implements iPBXModule.LastErrorCode
        Get
            Return Me.pLastErrorCode
        End Get
    End Property

    Public ReadOnly Property LastErrorDescription() As String Implements iPBXModule.LastErrorDescription
        Get
            Return Me.pLastErrorDescription
        End Get
    End Property

    Public ReadOnly Property LastRecordset() As ADODB.Recordset Implements iPBXModule.LastRecordset
        Get
            Return Me.pLastRecordset
        End Get
    End Property

    Public Function ParseData(ByRef RawData As String) As Boolean Implements iPBXModule.ParseData
        Dim LastEndOfLine As Integer = -1
        Dim SearchStart As Integer = 0
        Dim CallCounter As Integer = 0
        Dim k As Integer, CurBuffer As String

        ' LF becomes CR, so a CRLF pair yields an empty line between two CRs; that empty line
        ' splits into one field and ProcessLine rejects it, returning 0.
        InputBuffer.Append(Replace(RawData, Chr(10), Chr(13)))
        CurBuffer = InputBuffer.ToString
        k = CurBuffer.IndexOf(vbCr, 0)

        Try

            Do While k >= 0
                ' Takes the text between the previous CR and this one, without either CR. For "ab"
                ' CR "cd" CR: k=2 gives Substring(0,2)="ab", then k=5 gives Substring(3,2)="cd".
                ' ProcessLine returns 1 for a stored line, so CallCounter counts calls. A line that
                ' fails is recorded in the last error and skipped.
                Try
                    CallCounter += ProcessLine(CurBuffer.Substring(LastEndOfLine + 1, k - 1 - LastEndOfLine))
                Catch ex As Exception
                    ' Each failing line overwrites the previous error, so only the latest failure
                    ' remains visible.
                    pLastErrorCode = Err.Number
                    pLastErrorDescription = ex.Message
                End Try

                LastEndOfLine = k
                SearchStart = k + 1
                k = CurBuffer.IndexOf(vbCr, SearchStart)
            Loop

            ' Drops everything up to and including the last CR. For "ab" CR "cd" the three chars
            ' "ab" CR go and "cd" waits for the next chunk; with no CR, LastEndOfLine is -1 and
            ' nothing is removed.
            InputBuffer.Remove(0, LastEndOfLine + 1)

        Catch ex As Exception
        End Try


        ' Fires even when no complete line arrived, reporting the chunk length (unchanged by the
        ' 1:1 replacement) and the count of stored calls.
        If Not Me.ModuleEvents Is Nothing Then
            Me.ModuleEvents.AfterTransferComplete(RawData.Length, CallCounter)
        End If
    End Function

    Public ReadOnly Property PBXName() As String Implements iPBXModule.PBXName
        Get
            Return "ДМЗ ЭАТС Днепр"
        End Get
    End Property

    Public Function SetActiveDatabase(ByVal cnCDR As Object) As Boolean Implements iPBXModule.SetActiveDatabase
        ActiveDatabase = CType(cnCDR, Connection)

        ' Parameters set on this command persist from one record to the next unless ProcessLine
        ' overwrites them.
        cmdAddCall = NewCommand(ActiveDatabase, "ab_addcall", True)
        Return True
    End Function

    Public Function SetActivePBX(ByVal ActivePBXID As Integer) As Boolean Implements iPBXModule.SetActivePBX
        Me.ActivePBXID = ActivePBXID

        ' Discards any partial line buffered from the previously selected PBX.
        Me.InputBuffer = New StringBuilder
        Return True
    End Function

    Public Function SetEventsModule(ByRef NewEventsModule As abIPBXModule4.iPBXModuleEvents) As Boolean Implements iPBXModule.SetEventsModule
        Me.ModuleEvents = NewEventsModule
        Return True
    End Function

    Public Function ShowCallDetails(ByVal id As Object) As Boolean Implements iPBXModule.ShowCallDetails
    End Function

    Public Function ShowSetup() As Boolean Implements iPBXModule.ShowSetup
        ' Using disposes the form after the modal dialog closes; errors are shown in a message box
        ' instead of reaching the host.
        Using f As New frmDneprSetup
            Try
                f.ShowDialog()
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End Using
    End Function

    Private Function ProcessLine(ByVal CurrentLine As String) As Integer

        ' Splitting on a single space means two adjacent spaces produce an empty field, which
        ' shifts every later index.
        Dim s() As String = CurrentLine.Split(CChar(" "))

        Dim RouteID As Integer = 0
        Dim TrunkID As Integer = 0

        ' A record must split into exactly 33 fields (indices 0 to 32), and field 21 must look
        ' like dd.mm.yyyy, since # matches one digit in Like; anything else is ignored without
        ' error.
        If s.GetUpperBound(0) <> 32 OrElse s(21) Like "##.##.####" = False Then
            Return 0
        End If

        With cmdAddCall.Parameters
            CType(.Item("@PBXID"), ADODB.Parameter).Value = Me.ActivePBXID

            ' Defaults to incoming; a zero duration below turns it into a no-answer record.
            CType(.Item("@RecType"), ADODB.Parameter).Value = ePBXRecordType.ptIncoming


            CType(.Item("@NoAnswerReasonID"), ADODB.Parameter).Value = s(30)

            CType(.Item("@CallTime"), ADODB.Parameter).Value = TimeValue(s(20))

            ' Reads field 21 as dd.mm.yyyy: year from chars 6-9, month from chars 3-4, day from
            ' chars 0-1.
            CType(.Item("@CallDate"), ADODB.Parameter).Value = DateSerial(CInt(s(21).Substring(6, 4)), CInt(s(21).Substring(3, 2)), CInt(s(21).Substring(0, 2)))

            ' Adds the seconds in field 26 to the base date, so the time part carries the length;
            ' 75 gives 00:01:15.
            CType(.Item("@CallDuration"), ADODB.Parameter).Value = DateAdd("s", CInt(s(26)), #12/30/1899#)

            If CInt(s(26)) = 0 Then
                CType(.Item("@RecType"), ADODB.Parameter).Value = ePBXRecordType.ptNoAnswer
            End If

            ' Field 25 less field 26: with 100 and 75 the ring time is 25 seconds, 00:00:25.
            CType(.Item("@RingTime"), ADODB.Parameter).Value = DateAdd("s", CInt(s(25)) - CInt(s(26)), #12/30/1899#)

            ' A non-numeric field makes CInt throw out of ProcessLine, leaving earlier parameters
            ' set; ParseData records the error and skips the line.
            RouteID = CInt(s(28))
            TrunkID = CInt(s(27))

            ' Parameters persist on the command, so a route outside 1-4 with a trunk other than 16
            ' clears these four fields.
            If RouteID = 4 Or TrunkID = 16 Then
                CType(.Item("@CLID"), ADODB.Parameter).Value = s(9)
                CType(.Item("@Originator"), ADODB.Parameter).Value = GetLineString(s(16), s(17))
                CType(.Item("@Terminator"), ADODB.Parameter).Value = GetLineString(s(18), s(19))
                CType(.Item("@Dialnumber"), ADODB.Parameter).Value = s(11)
            ElseIf RouteID = 3 Then
                CType(.Item("@CLID"), ADODB.Parameter).Value = ""
                CType(.Item("@Originator"), ADODB.Parameter).Value = s(9)
                CType(.Item("@Terminator"), ADODB.Parameter).Value = GetLineString(s(18), s(19))
                CType(.Item("@Dialnumber"), ADODB.Parameter).Value = s(11)
            ElseIf RouteID = 2 Then
                CType(.Item("@CLID"), ADODB.Parameter).Value = s(9)
                CType(.Item("@Originator"), ADODB.Parameter).Value = GetLineString(s(16), s(17))
                CType(.Item("@Terminator"), ADODB.Parameter).Value = s(11)
                CType(.Item("@Dialnumber"), ADODB.Parameter).Value = ""
            ElseIf RouteID = 1 Then
                CType(.Item("@CLID"), ADODB.Parameter).Value = ""
                CType(.Item("@Originator"), ADODB.Parameter).Value = s(9)
                CType(.Item("@Terminator"), ADODB.Parameter).Value = s(11)
                CType(.Item("@Dialnumber"), ADODB.Parameter).Value = ""
            Else
                CType(.Item("@CLID"), ADODB.Parameter).Value = ""
                CType(.Item("@Originator"), ADODB.Parameter).Value = ""
                CType(.Item("@Terminator"), ADODB.Parameter).Value = ""
                CType(.Item("@Dialnumber"), ADODB.Parameter).Value = ""
            End If

            ' Cleared on every record so a value left on the shared command never carries over.
            CType(.Item("@ParentCallID"), ADODB.Parameter).Value = DBNull.Value
        End With

        ' Each accepted line is sent as soon as its parameters are filled, so records reach the
        ' server in the order they appear in the buffer.
        SendCallToServer(cmdAddCall, Me.ModuleEvents, Me.pLastRecordset)

        Return 1

    End Function

    ''' <summary>
    ''' Builds "L0" + route digit + port digit + three-digit trunk. Route "ab3c7" gives route 3 and
    ''' port 7 (char 4). Route "ab-cd9" gives route 0 and port 9 (char 5). Trunk "xyz5" gives 005,
    ''' so the results are "L037005" and "L009005". Strings too short throw, and the line is
    ''' skipped.
    ''' </summary>
    Private Shared Function GetLineString(ByVal Route As String, ByVal Trunk As String) As String

        Dim RouteStr As String = Route.Substring(2, 1)
        Dim PortStr As String
        Dim TrunkStr As String

        If RouteStr = "-" Then
            RouteStr = "0"
            PortStr = Route.Substring(5, 1)
        Else
            PortStr = Route.Substring(4, 1)
        End If

        TrunkStr = Trunk.Substring(3, 1)

        ' Only one trunk character is read, so the padded number ranges 000-009; the invariant
        ' culture keeps the digits independent of system settings.
        Return String.Format("L0{0}{1}{2}", RouteStr, PortStr, CInt(TrunkStr).ToString("000", Globalization.CultureInfo.InvariantCulture))

    End Function

End Class
