Imports QuataRo.ServicesImport

''' <summary>
''' 017's import by script against Obneren on the SQL Server stand-in. The job runs the program itself (under the
''' runner's X display; xdotool picks the PBX in 009's picker), since the program compiles its scripts against its own
''' exe. The program's database is its ConnectionString setting, whose default is the stand-in on 127.0.0.1,1433, so
''' the tests use that instance. The compile-error path runs the processor here. A missing database is made from the
''' schema steps.
''' </summary>
Public Class ImportTests

    Private Const Server As String = "127.0.0.1,1433"
    Private Const ConnectionString As String = "Data Source=" & Server & ";Initial Catalog=Obneren;User ID=sa;Password=StandIn#2026"
    Private Shared ReadOnly BinDir As String = AppDomain.CurrentDomain.BaseDirectory

    Private Shared Function Scalar(ByVal sql As String, ParamArray values() As Object) As Object
        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Private Shared Function Run(ByVal file As String, ByVal args As String, Optional ByVal wait As Integer = 30000) As String
        Using p As Process = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit(wait)
            Return output.Trim()
        End Using
    End Function

    <Fact>
    Public Sub ImportingCallFiles_StoresEveryCallThroughTheChosenPbx()
        EnsureDatabase(Server)
        Dim tag As String = "imp" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim nodeId As Integer = CInt(Scalar("INSERT INTO Nodes (Name) VALUES (@p0)" & vbCrLf & "SELECT CAST(SCOPE_IDENTITY() AS int)", "Node " & tag))
        Dim pbxId As Integer = CInt(Scalar("INSERT INTO PBX (NodeID, Name) VALUES (@p0, @p1)" & vbCrLf & "SELECT CAST(SCOPE_IDENTITY() AS int)", nodeId, "PBX " & tag))

        ' The program in a folder of its own, with its example script.
        Dim appDir As String = Path.Combine(Path.GetTempPath(), tag)
        Directory.CreateDirectory(Path.Combine(appDir, "ImportServices"))
        For Each f As String In Directory.GetFiles(BinDir).Where(Function(n) n.EndsWith(".dll") OrElse n.EndsWith(".exe"))
            File.Copy(f, Path.Combine(appDir, Path.GetFileName(f)))
        Next
        File.Copy(Path.Combine(BinDir, "ImportServices", "Calls.vb"), Path.Combine(appDir, "ImportServices", "Calls.vb"))
        Dim file1 As String = Path.Combine(appDir, "day1.csv"), file2 As String = Path.Combine(appDir, "day2.csv")
        Const Header As String = "Date,Time,Duration,Originator,Terminator,Dialnumber,RecType"
        File.WriteAllLines(file1, {Header, "2026-12-01,09:15:00,125,5550101,101,5550101,2", "2026-12-01,10:00:30,60,5550102,102,5550102,2", "2026-12-01,23:59:59,3600,5550103,103,5550103,2"})

        ' A second start after a normal close imports again; a line of the file that can't be read is skipped.
        File.WriteAllLines(file2, {Header, "2026-12-02,08:00:00,5,5550104,104,5550104,2", "2026-12-02,25:61:00,x,5550199,199,5550199,2", "2026-12-02,12:30:00,90061,5550105,105,5550105,2"})
        Dim app As Process = Nothing
        Try
            For Each start In {New With {.File = file1, .Calls = 3}, New With {.File = file2, .Calls = 5}}
                app = Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" ""{1}""", Path.Combine(appDir, "QuataRoServicesImport.exe"), start.File)) With {.UseShellExecute = False})
                ' The file on the command line starts the import as the form loads; the picker asks for the PBX.
                ' Typing filters the picker's list to this test's PBX and selects it; Enter presses OK.
                Dim picker As String = Run("timeout", "60 xdotool search --sync --onlyvisible --name ""^Select PBX$""", 65000)
                Assert.False(picker = "", "the PBX picker did not open")
                Run("xdotool", "windowfocus --sync " & picker.Split({vbLf}, StringSplitOptions.None)(0))
                Run("xdotool", "type --delay 100 " & tag)
                Threading.Thread.Sleep(1000)
                Run("xdotool", "key Return")

                Dim deadline As Date = Date.Now.AddSeconds(60)
                While CInt(Scalar("SELECT COUNT(*) FROM Calls WHERE PBXID = @p0", pbxId)) < start.Calls AndAlso Date.Now < deadline
                    Threading.Thread.Sleep(500)
                End While
                Assert.Equal(start.Calls, CInt(Scalar("SELECT COUNT(*) FROM Calls WHERE PBXID = @p0", pbxId)))
                ' The window's Close button, as the user closes it (the program then saves its settings).
                Threading.Thread.Sleep(1000)
                Dim main As String = Run("xdotool", "search --onlyvisible --name ""^Services import$""").Split({vbLf}, StringSplitOptions.None)(0)
                Run("xdotool", "mousemove --window " & main & " 403 14 click 1")
                Assert.True(app.WaitForExit(20000), "the program did not close")
            Next
            Assert.Equal(5, CInt(Scalar("SELECT COUNT(*) FROM Calls WHERE PBXID = @p0", pbxId)))
            Assert.Equal(125 + 60 + 3600 + 5 + 90061, CInt(Scalar("SELECT SUM(CallSeconds) FROM Calls WHERE PBXID = @p0", pbxId)))
            Assert.Equal(New Date(2026, 12, 1, 23, 59, 59), CDate(Scalar("SELECT CallDateTime FROM Calls WHERE PBXID = @p0 AND Originator = '5550103'", pbxId)))
            Assert.Equal("105|5550105", CStr(Scalar("SELECT Terminator + '|' + Dialnumber FROM Calls WHERE PBXID = @p0 AND Originator = '5550105'", pbxId)))
        Finally
            If app IsNot Nothing AndAlso Not app.HasExited Then app.Kill()
            If app IsNot Nothing Then app.WaitForExit(10000)
            Directory.Delete(appDir, True)
        End Try
    End Sub

    <Fact>
    Public Sub AScriptThatDoesNotCompile_IsReported_AndWritesNothing()
        EnsureDatabase(Server)
        Dim pbxId As Integer = New Random().Next(100000, 999999)
        Dim script As String = "Broken" & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' The processor reads its scripts from the ImportServices folder beside the program's assembly.
        Dim scriptDir As String = Path.Combine(Path.GetDirectoryName(GetType(ServicesProcessor).Assembly.Location), "ImportServices")
        Directory.CreateDirectory(scriptDir)
        Dim scriptFile As String = Path.Combine(scriptDir, script & ".vb")
        File.WriteAllText(scriptFile, "Public Class Broken" & vbLf & "    Public Sub Run()" & vbLf & "        UndefinedThing()" & vbLf & "    End Sub" & vbLf & "End Class" & vbLf)
        Dim dataFile As String = Path.GetTempFileName()
        File.WriteAllLines(dataFile, {"Date,Time,Duration,Originator,Terminator,Dialnumber,RecType", "2026-12-01,09:15:00,125,5550101,101,5550101,2"})

        Dim errors As New List(Of Exception)
        Dim success As Boolean = True
        Dim done As New Threading.ManualResetEvent(False)
        ' Joined as modMain joins it: errors reported, the end of the run signalled.
        Dim processor As New ServicesProcessor With {.ConnectionString = ConnectionString, .PBXID = pbxId, .ScriptName = script}
        processor.Files.Add(dataFile)
        AddHandler processor.ProcessError, Sub(ex) errors.Add(ex)
        AddHandler processor.ProcessComplete, Sub(ok)
                                                  success = ok
                                                  done.Set()
                                              End Sub
        Try
            processor.Start()
            Assert.True(done.WaitOne(60000), "the run did not end")
        Finally
            File.Delete(scriptFile)
            File.Delete(dataFile)
        End Try

        Assert.False(success)
        Assert.False(processor.IsProcessing)
        Dim compileError As ScriptCompileException = Assert.IsType(Of ScriptCompileException)(Assert.Single(errors))
        Assert.Contains("'UndefinedThing' is not declared", compileError.ToString())
        Assert.Contains("in line: 3", compileError.ToString())
        Assert.Equal(0, CInt(Scalar("SELECT COUNT(*) FROM Calls WHERE PBXID = @p0", pbxId)))
    End Sub
End Class
