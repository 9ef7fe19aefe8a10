' Acts as the host that a compiled import script talks to. It writes call and service records to
' SQL Server through stored procedures, splits CSV lines and builds CSV readers for the script,
' and reports each record back through events. AddCallItem and AddServiceItem each open their own
' connection from the stored connection string and rebind a reused command to it. A failed insert
' raises Error before ItemAdded. Any ItemAdded handler can set Cancel, which turns on IsCancelling
' for the script to read.
Imports System.Data.SqlClient
Imports QuataRo.Framework.IO.CSV

Public Class LanguageExtender
    Implements IScriptHost

    Private ConnectionString As String
    Private PBXID As Integer
    ''' <summary>
    ''' Built in the constructor and kept for the object's lifetime. Its Connection is replaced on
    ''' every AddCallItem call, because the connection it was created on is disposed when the
    ''' constructor returns.
    ''' </summary>
    Private cmdAddCall As SqlCommand
    ''' <summary>
    ''' Stays Nothing until the first AddServiceItem call creates it.
    ''' </summary>
    Private cmdAddService As SqlCommand

    ''' <summary>
    ''' Opens a connection only to prepare cmdAddCall, so a bad connection string or an unreachable
    ''' server throws here, before any script runs.
    ''' </summary>
    Friend Sub New(ConnectionString As String, PBXID As Integer)
        Me.ConnectionString = ConnectionString
        Me.PBXID = PBXID
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            cmdAddCall = NewCommand(cn, "ab_addcall", True)
        End Using
    End Sub

    Public Function AddCallItem(ByVal RecordType As Integer, _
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
                         Optional ByVal Cost As Decimal = 0, Optional ByVal Cost2 As Decimal = 0) As Long Implements IScriptHost.AddCallItem
        ' Stays False unless an ItemAdded handler sets it through the ByRef argument.
        Dim Cancel As Boolean
        Try
            ' Reference day for the time-only columns: call time, duration and ring time are all
            ' sent as this date plus an offset.
            Dim DateBase As Date = CDate("1899-12-30 0:0:0")

            Using cn As New SqlConnection(ConnectionString)
                cn.Open()
                ' Any exception from opening, binding or executing raises Error. ItemAdded is still
                ' raised, so that the cancel an Error listener asks for reaches the script.
                With cmdAddCall
                    .Connection = cn

                    ' These lookups by name need the command to already hold parameters with these
                    ' exact names.
                    .Parameters("@PBXID").Value = PBXID
                    .Parameters("@RecType").Value = RecordType
                    .Parameters("@Originator").Value = Originator
                    .Parameters("@Terminator").Value = Terminator

                    .Parameters("@CallDate").Value = CallDateTime.Date
                    ' Only the time of day is kept, carried on the reference day, so the date part
                    ' of this column is always the same.
                    .Parameters("@CallTime").Value = DateBase.Add(CallDateTime.TimeOfDay)

                    ' Durations of a day or more are split. For example, 90000 seconds lands one
                    ' day and one hour past DateBase; DateDiff reports 1, so @CallDurationDays
                    ' gets 1 and @CallDuration is moved back to one hour past DateBase.
                    Dim oCallDuration As Date = DateAdd("s", CallDuration, DateBase)
                    Dim dbD As Long = 0
                    If DateDiff("d", DateBase, oCallDuration) > 0 Then
                        dbD = DateDiff("d", DateBase, oCallDuration)
                        oCallDuration = DateAdd("d", -dbD, oCallDuration)
                    End If
                    .Parameters("@CallDuration").Value = oCallDuration
                    .Parameters("@CallDurationDays").Value = dbD
                    .Parameters("@Dialnumber").Value = Dialnumber
                    .Parameters("@CLID").Value = CLID
                    .Parameters("@DNIS").Value = DNIS
                    .Parameters("@NoAnswerReasonID").Value = ReasonID
                    .Parameters("@ProjectCode").Value = ProjectCode
                    .Parameters("@AuthCode").Value = AuthCode
                    ' Unlike the call duration, ring time is not split into whole days.
                    .Parameters("@RingTime").Value = DateAdd("s", RingTime, DateBase)

                    .Parameters("@Cost").Value = Cost

                    .Parameters("@tariff").Value = True
                    .Parameters("@updateaccounts").Value = True
                    .Parameters("@returncall").Value = 0


                    .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            RaiseEvent [Error](Err.Number, ex.Message)
        End Try

        RaiseEvent ItemAdded(Cancel)
        ' Nothing in this class sets it back to False, so once a handler cancels, it stays True
        ' for this host.
        If Cancel Then Me.IsCancelling = True
    End Function

    Public Function GetProperty(ByVal Name As String) As Object Implements IScriptHost.GetProperty
        Return String.Empty
    End Function

    Public Function SetProperty(ByVal Name As String, ByVal Value As Object) As Boolean Implements IScriptHost.SetProperty
        Return True
    End Function

    Public Sub AddEvent(Optional ByVal EventDate As Date = Nothing, Optional ByVal EventText As String = "", Optional ByVal EventLevel As Integer = 0) Implements IScriptHost.AddEvent
    End Sub

    Public Event ItemAdded(ByRef Cancel As Boolean) Implements IScriptHost.ItemAdded

    Public Event [Error](ByVal Number As Integer, ByVal Description As String) Implements IScriptHost.Error

    Public Function GetReader(ByVal Content As System.IO.TextReader, _
                              Optional ByVal WithHeaders As Boolean = False, Optional ByVal Delimiter As Char = ","c, Optional ByVal EscapeChar As Char = Chr(34)) As CsvReader
        Dim o As New CsvReader(Content, WithHeaders, Delimiter)
        Return o
    End Function

    ''' <summary>
    ''' Splits one line into fields. A field that starts with the quote character (spaces before the
    ''' quote are dropped) keeps any delimiters inside it, and any text between its closing quote
    ''' and the next delimiter is dropped. Example: a,"b,c", gives a, then b,c, then an empty last
    ''' field. An empty string gives one empty field.
    ''' </summary>
    Public Function SplitCSV(ByVal strSource As String, Optional ByVal strDelimiter As String = ",", Optional ByVal strQuote As String = Chr(34)) As String() Implements IScriptHost.SplitCSV
        Dim intCount As Integer = 0
        ' Starts at 1 only so that the loop runs at least once. After that it holds the 1-based
        ' position of the delimiter that ends the current field, or 0 when the line is used up.
        Dim intFoundAt As Integer = 1
        Dim strRest As String = strSource
        Dim strValue As String

        ' Starts with one slot, so the first field needs no resize; ReDim Preserve below adds one
        ' slot for each later field.
        Dim arrValues(0) As String

        While intFoundAt > 0
            If Len(strRest) > 0 And Left(LTrim(strRest), 1) = strQuote Then
                strRest = LTrim(strRest)
                If Len(strRest) > 1 Then
                    intFoundAt = InStr(2, strRest, strQuote)
                    If intFoundAt = 0 Then
                        ' No closing quote: the field runs to the end of the line.
                        intFoundAt = Len(strRest) + 1
                    End If
                    If intFoundAt = 2 Then
                        strValue = ""
                    Else
                        strValue = Mid(strRest, 2, intFoundAt - 2)
                    End If
                    ' If the closing quote is the last character, the line is finished; otherwise
                    ' the search jumps to the next delimiter after the quote.
                    If intFoundAt < Len(strRest) Then
                        intFoundAt = InStr(intFoundAt + 1, strRest, strDelimiter)
                    Else
                        intFoundAt = 0
                    End If
                Else
                    'quote is last char
                    strValue = ""
                    intFoundAt = 0
                End If

            ElseIf Len(strRest) > 0 Then
                intFoundAt = InStr(1, strRest, strDelimiter)
                If intFoundAt = 0 Then
                    ' No delimiter is left, so the field ends just past the end of the line; the
                    ' check below then turns this into 0 to stop the loop.
                    intFoundAt = Len(strRest) + 1
                End If
                If intFoundAt = 1 Then
                    strValue = ""
                Else
                    strValue = Left(strRest, intFoundAt - 1)
                End If
                If intFoundAt > Len(strRest) Then
                    intFoundAt = 0
                End If
            Else
                'rest is 0 length or nothing
                strValue = ""
                intFoundAt = 0
            End If

            ' When the delimiter is the last character, the rest becomes empty and the next pass
            ' adds one more empty field, as with a trailing comma.
            If intFoundAt = Len(strRest) Or intFoundAt = 0 Then
                strRest = ""
            Else
                strRest = Right(strRest, Len(strRest) - intFoundAt)
            End If
            ' The first field fills the slot that already exists; every later field grows the
            ' array by one.
            If intCount > 0 Then ReDim Preserve arrValues(0 To UBound(arrValues) + 1)
            arrValues(UBound(arrValues)) = strValue
            intCount = intCount + 1
        End While

        Return arrValues
    End Function

#Region " Errors Detect "

    Private p_IsCancelling As Boolean
    ''' <summary>
    ''' Exposed through IScriptHost, so the running script can see that a handler asked to stop.
    ''' </summary>
    Public Property IsCancelling() As Boolean Implements IScriptHost.IsCancelling
        Get
            Return p_IsCancelling
        End Get
        Set(ByVal Value As Boolean)
            p_IsCancelling = Value
        End Set
    End Property


    Public Function AddPaymentItem(Optional ByVal DN As String = Nothing, Optional ByVal AbonentID As Integer? = Nothing, Optional ByVal CheckNumber As String = "", Optional ByVal AbonentName As String = "", Optional ByVal Bank As String = "", Optional ByVal PaymentType As Integer = 0, Optional ByVal Payment As Decimal = 0, Optional ByVal PaymentDescription As String = "", Optional ByVal PaymentDate As Date? = Nothing) As Integer Implements IScriptHost.AddPaymentItem

    End Function

    Public Function AddServiceItem(ByVal ServiceID As Integer, ByVal AbonentID As Integer, Optional ByVal DNID As Integer? = 0, Optional ByVal ServiceDate As Date? = Nothing, Optional ByVal Cost As Decimal = 0, Optional ByVal ServiceDescription As String = "") As Integer Implements IScriptHost.AddServiceItem

        Dim Cancel As Boolean

        Try
            Using cn As New SqlConnection(ConnectionString)
                cn.Open()

                ' Prepared on first use, on this call's connection; later calls rebind it to their
                ' own connection.
                If cmdAddService Is Nothing Then
                    cmdAddService = NewCommand(cn, "ab_accounts_addcustomservice", True)
                End If

                With cmdAddService
                    .Connection = cn

                    .Parameters("@abonentid").Value = AbonentID
                    .Parameters("@recdate").Value = If(ServiceDate, CObj(DBNull.Value))
                    .Parameters("@serviceid").Value = ServiceID
                    .Parameters("@amount").Value = Cost
                    .Parameters("@description").Value = ServiceDescription
                    ' A missing date or DNID is sent as DBNull. DNID defaults to 0, not Nothing,
                    ' so only an explicit Nothing becomes NULL.
                    .Parameters("@dnid").Value = If(DNID, CObj(DBNull.Value))

                    .ExecuteNonQuery()
                End With
            End Using
        Catch ex As Exception
            RaiseEvent [Error](Err.Number, ex.Message)
        End Try

        ' Also raised after a failed insert, so that the cancel an Error listener asks for
        ' reaches the script.
        RaiseEvent ItemAdded(Cancel)
        If Cancel Then Me.IsCancelling = True
    End Function

#End Region

End Class
