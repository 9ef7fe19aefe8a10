Imports QuataRo.Obneren.CollectorsMonitoring
Imports DS = QuataRo.Obneren.CollectorsMonitoring.CollectorInstance.EnumDataSourceConnectionState
Imports SQL = QuataRo.Obneren.CollectorsMonitoring.CollectorInstance.EnumSQLConnectionState

' Runs the monitor's own window (modMain.frm) on a UI thread of its own, listening on a free port, as Sub Main does.
Public Class MonitorFixture
    Implements IDisposable
    Private ReadOnly SavedPort As Integer = QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default.PortNumber
    Private ReadOnly UiThread As Thread

    Public Sub New()
        QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default.PortNumber = MonitorTests.FreePort()
        Dim Ready As New ManualResetEvent(False)
        UiThread = New Thread(Sub()
                                  modMain.frm = New frmMain
                                  AddHandler modMain.frm.Shown, Sub() Ready.Set()
                                  Application.Run(modMain.frm)
                              End Sub)
        UiThread.SetApartmentState(ApartmentState.STA)
        UiThread.Start()
        Assert.True(Ready.WaitOne(20000))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        modMain.frm.Invoke(Sub() Application.ExitThread())
        UiThread.Join(10000)
        QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default.PortNumber = SavedPort
        QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default.Save()
    End Sub
End Class

Public Class MonitorTests
    Implements IClassFixture(Of MonitorFixture)

    Private Shared ReadOnly LogFile As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "QuataRo", "Obneren", "Logs", "CollectorsMonitor.log")

    Public Shared Function FreePort() As Integer
        Using probe As New UdpClient(0)
            Return CType(probe.Client.LocalEndPoint, IPEndPoint).Port
        End Using
    End Function

    Private Shared Function Unique(Name As String) As String
        Return Name & "-" & Guid.NewGuid.ToString("N").Substring(0, 8)
    End Function

    Private Shared Sub Send(Name As String, Port As DS, Sql As SQL, LastCall As Date)
        Dim Bytes() As Byte = Encoding.Default.GetBytes(CollectorInstance.ToDatagram(Name, Port, Sql, LastCall))
        Using client As New UdpClient()
            client.Send(Bytes, Bytes.Length, "127.0.0.1", QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default.PortNumber)
        End Using
    End Sub

    Private Shared Function WaitFor(Condition As Func(Of Boolean), Optional Seconds As Integer = 8) As Boolean
        Dim Until As Date = Date.Now.AddSeconds(Seconds)
        Do
            If Condition() Then Return True
            Thread.Sleep(100)
        Loop While Date.Now < Until
        Return False
    End Function

    Private Shared Function Row(Name As String) As ListViewItem
        Return CType(modMain.frm.Invoke(Function() modMain.frm.lvMonitoring.Items("127.0.0.1/" & Name)), ListViewItem)
    End Function

    Private Shared Function Cell(Name As String, Column As String) As String
        Return CStr(modMain.frm.Invoke(Function() modMain.frm.lvMonitoring.Items("127.0.0.1/" & Name).SubItems(Column).Text))
    End Function

    Private Shared Function LogCount(Text As String) As Integer
        If Not File.Exists(LogFile) Then Return 0
        Return File.ReadAllLines(LogFile).Count(Function(l) l.EndsWith(Text))
    End Function

    Private Shared Function Logged(Text As String) As Boolean
        Return WaitFor(Function() LogCount(Text) > 0 AndAlso
                           CStr(modMain.frm.Invoke(Function() modMain.frm.txtLog.Text)).Contains(Text))
    End Function

    <Fact>
    Public Sub HeartbeatsShowCollectorsAndRaiseSilenceAndSqlAlarms()
        Dim Silent As String = Unique("North"), NoSql As String = Unique("South")
        Send(Silent, DS.Open, SQL.Open, Date.Now)
        Send(NoSql, DS.Open, SQL.Closed, Date.Now)
        Assert.True(WaitFor(Function() Row(Silent) IsNot Nothing AndAlso Row(NoSql) IsNot Nothing))
        Assert.Equal(Silent, Cell(Silent, "ConfigName"))
        Assert.Equal("127.0.0.1", Cell(NoSql, "Host"))
        Assert.Equal("Closed", Cell(NoSql, "DBState"))
        Assert.True(Logged("ALARM: collector 127.0.0.1/" & NoSql & " cannot reach the SQL server"))
        ' The first collector goes silent: its last heartbeat falls over 3 minutes back.
        modMain.CollectorInstances("127.0.0.1/" & Silent).LastPing = Date.Now.AddMinutes(-3.1)
        Assert.True(Logged("ALARM: collector 127.0.0.1/" & Silent & " has been silent for over 3 minutes"))
        Assert.True(WaitFor(Function() Row(Silent).ForeColor = Color.Red AndAlso Row(NoSql).ForeColor = Color.Red))
        Assert.Equal(0, LogCount("collector 127.0.0.1/" & Silent & " cannot reach the SQL server"))
    End Sub

    <Fact>
    Public Sub NoCallsAlarmOnlyAfterThirtyMinutes()
        Dim Idle As String = Unique("Idle"), Busy As String = Unique("Busy"), Fresh As String = Unique("Fresh")
        Send(Idle, DS.Open, SQL.Open, Date.Now.AddMinutes(-31))
        Send(Busy, DS.Open, SQL.Open, Date.Now.AddMinutes(-29))
        Send(Fresh, DS.Open, SQL.Open, Nothing)
        Assert.True(Logged("ALARM: collector 127.0.0.1/" & Idle & " has received no calls for over 30 minutes"))
        Assert.True(Logged("ALARM: collector 127.0.0.1/" & Fresh & " has received no calls for over 30 minutes"))
        Assert.Equal("Never", Cell(Fresh, "LastCallDate"))
        Assert.Equal(0, LogCount("collector 127.0.0.1/" & Busy & " has received no calls for over 30 minutes"))
        Assert.Equal(Color.Black, Row(Busy).ForeColor)
    End Sub

    <Fact>
    Public Sub DataSourceAlarmIsRaisedOnceAndClearedWhenItComesBack()
        Dim Name As String = Unique("Gate")
        Send(Name, DS.Closed, SQL.Open, Date.Now)
        Assert.True(Logged("ALARM: collector 127.0.0.1/" & Name & " has lost its data source"))
        Send(Name, DS.Closed, SQL.Open, Date.Now)
        Thread.Sleep(2500)
        Assert.Equal(1, LogCount("ALARM: collector 127.0.0.1/" & Name & " has lost its data source"))
        Assert.Equal(Color.Red, Row(Name).ForeColor)
        Send(Name, DS.Open, SQL.Open, Date.Now)
        Assert.True(Logged("Collector 127.0.0.1/" & Name & ": the data source is connected again"))
        Assert.True(WaitFor(Function() Row(Name).ForeColor = Color.Black))
    End Sub

    <Fact>
    Public Sub PortChangedInSettingsIsTheOneListenedToAfterwards()
        Dim OldPort As Integer = QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default.PortNumber, NewPort As Integer = FreePort()
        modMain.frm.BeginInvoke(Sub() modMain.frm.tsbSettings.PerformClick())
        Dim Dialog As frmSettings = Nothing
        Assert.True(WaitFor(Function()
                                Dialog = CType(modMain.frm.Invoke(Function() Application.OpenForms.OfType(Of frmSettings).FirstOrDefault()), frmSettings)
                                Return Dialog IsNot Nothing AndAlso Dialog.Visible
                            End Function))
        Assert.Equal(OldPort, CInt(Dialog.Invoke(Function() Dialog.nudPort.Value)))
        Dialog.Invoke(Sub()
                          Dialog.nudPort.Value = NewPort
                          Dialog.cmdOK.PerformClick()
                      End Sub)
        Assert.True(WaitFor(Function() Not Dialog.Visible))
        Assert.Equal(NewPort, QuataRo.Obneren.CollectorsMonitoring.My.MySettings.Default.PortNumber)
        Dim Name As String = Unique("Moved")
        Send(Name, DS.Open, SQL.Open, Date.Now)
        Assert.True(WaitFor(Function() Row(Name) IsNot Nothing))
    End Sub
End Class
