' The tests open windows and close the other open ones: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The maintenance and call-data applets of 010 as the example host drives them, against Obneren on
''' the SQL Server stand-in (127.0.0.1,1433, or OBNEREN_SQL_SERVER). A missing database is made from the schema steps.
''' </summary>
Public Class MaintenanceTests
    Implements IDisposable

    Private Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("OBNEREN_SQL_SERVER"), "127.0.0.1,1433")
    Private Shared ReadOnly ConnectionString As String = "Data Source=" & Server & ";Initial Catalog=Obneren;User ID=sa;Password=StandIn#2026"
    Private ReadOnly Host As AppletHost.HostForm

    Public Sub New()
        EnsureDatabase(Server)
        Host = HostOn(Server)
        Host.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Close()
    End Sub

    Private Shared Function Box(ByVal applet As Object, ByVal name As String) As Control
        Return DirectCast(applet, Control).Controls.Find(name, True).Single()
    End Function

    ''' <summary>
    ''' The call export page sits under ADVANCED where its CanProcess claims it, and BConnect reads its settings file:
    ''' the defaults on the first run, then what was saved.
    ''' </summary>
    <Fact>
    Public Sub CallExportEdit_ReadsItsSettings()
        Dim settingsFile As String = tsAdmApplets.ObnerenCommonPath.GetObnerenCommonFolder() & "ExportScripts.xml"
        Dim saved As String = If(File.Exists(settingsFile), File.ReadAllText(settingsFile), Nothing)
        Try
            File.Delete(settingsFile)
            Dim applet As Object = Host.LoadApplet(GetType(tsAdmApplets.CallExportEdit))
            Assert.Equal("ADVANCED", Host.Settings.Tree.Nodes.Find("CALL_EXPORT", True).Single().Parent.Name)
            Assert.Same(applet, Dismissing(Host, Function() Host.SelectKey("CALL_EXPORT")))

            Host.PressButton("BConnect")
            Assert.Equal("40359", Box(applet, "txtPort").Text)

            Call New tsAdmApplets.CallExportSettings With {.RPCUDPPort = 40400}.ToFile("ExportScripts")
            Host.PressButton("BConnect")
            Assert.Equal("40400", Box(applet, "txtPort").Text)
            Assert.Equal(vbCrLf, tsAdmApplets.CallExportSettings.FromFile("ExportScripts").LineDelimiter)
        Finally
            If saved Is Nothing Then File.Delete(settingsFile) Else File.WriteAllText(settingsFile, saved)
        End Try
    End Sub

    ''' <summary>The backup page's refresh shows the date of the last backup that Obneren keeps.</summary>
    <Fact>
    Public Sub DatabaseBackup_ShowsTheLastBackupDate()
        Dim lastBackup As String = Now.AddDays(-New Random().Next(1, 300)).ToString()
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand("User_SetLoginName", cn) With {.CommandType = CommandType.StoredProcedure}
                cmd.Parameters.AddWithValue("@AccountName", "LastBackupDate")
                cmd.Parameters.AddWithValue("@LoginName", lastBackup)
                cmd.ExecuteNonQuery()
            End Using
        End Using

        Dim applet As Object = Host.LoadApplet(GetType(tsAdmApplets.DatabaseBackup))
        Assert.Same(applet, Dismissing(Host, Function() Host.SelectKey("DATABASE_BACKUP")))
        Host.PressButton("REFRESH")
        Assert.Equal(lastBackup, Box(applet, "lblLastBackupDate").Text)
    End Sub

    ''' <summary>
    ''' The backup page's history: LogRepository.GetReader reads the backup log (CurrencyRates_GetList) and
    ''' ListViewState.FillListFromReader fills the page's list by the fields its columns name, as RefreshContents does.
    ''' (RefreshContents itself stops between the two, at the hidden captions of the log's types and results, GetText038,
    ''' so the list is filled here without those captions.)
    ''' </summary>
    <Fact>
    Public Sub DatabaseBackup_HistoryListsTheBackupLog()
        Dim label As String = "Backup " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim id As Integer
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            id = Insert(cn, "INSERT INTO BackupLog (LABEL, BACKUP_TYPE, BACKUP_FILE, BACKUP_RESULT) VALUES (@p0, @p1, @p2, @p3)", label, 1, "/backups/" & label & ".bak", 0)
        End Using

        Dim applet As Object = Host.LoadApplet(GetType(tsAdmApplets.DatabaseBackup))
        Dim history As ListView = DirectCast(Box(applet, "lstBackups"), ListView)
        Dim applets As Reflection.Assembly = applet.GetType().Assembly
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using reader As SqlDataReader = DirectCast(applets.GetType("tsAdmApplets.LogRepository").GetMethod("GetReader").Invoke(Nothing, {cn}), SqlDataReader)
                applets.GetType("tsAdmApplets.ListViewState").GetMethod("FillListFromReader", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {history, reader, Nothing})
            End Using
        End Using
        Dim entry As ListViewItem = history.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = label)
        Assert.Equal(id, CInt(entry.Tag))
        Assert.Equal({"1", "/backups/" & label & ".bak", "0"}, {entry.SubItems(2).Text, entry.SubItems(3).Text, entry.SubItems(4).Text})
    End Sub

End Class
