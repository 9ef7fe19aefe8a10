''' <summary>
''' Moves a database of the SQL Server stand-in (127.0.0.1,1433) with tsMoveDatabase's own form
''' and worker.
''' </summary>
Public Class MoveTests
    Implements IDisposable

    Private Const Server As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=StandIn#2026"
    ' Each test moves a database of its own, so a session of the one before can't hold it.
    Private ReadOnly Database As String = "MoveDatabaseTest" & Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly NewFolder As String = Path.Combine(Path.GetTempPath(), "move-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly Connection As New SqlConnection(Server & ";Initial Catalog=master")

    Public Sub New()
        Directory.CreateDirectory(NewFolder)
        SqlConnection.ClearAllPools()
        Connection.Open()
        Exec(Connection, "CREATE DATABASE " & Database)
        Using cn As New SqlConnection(Server & ";Initial Catalog=" & Database)
            cn.Open()
            Exec(cn, "CREATE TABLE Probe (Value int)")
            Exec(cn, "INSERT INTO Probe (Value) VALUES (42)")
        End Using
    End Sub

    Private Shared Function Exec(ByVal cn As SqlConnection, ByVal sql As String) As Object
        Using cmd As New SqlCommand(sql, cn)
            Return cmd.ExecuteScalar()
        End Using
    End Function

    Private Function DatabaseFiles() As List(Of String)
        Dim files As New List(Of String)
        Using cmd As New SqlCommand("SELECT physical_name FROM sys.master_files WHERE database_id = DB_ID(@name)", Connection)
            cmd.Parameters.AddWithValue("@name", Database)
            Using rd = cmd.ExecuteReader()
                While rd.Read()
                    files.Add(rd.GetString(0))
                End While
            End Using
        End Using
        Return files
    End Function

    Private Function NewForm() As frmMoveDatabase
        Dim frm As New frmMoveDatabase With {.Connection = Connection, .DefaultDatabaseName = Database}
        frm.CreateControl()
        Return frm
    End Function

    <Fact>
    Public Sub MovesTheFilesAndTheDatabaseIsServedFromTheNewFolder()
        Dim oldFiles = DatabaseFiles()
        Assert.NotEmpty(oldFiles)

        Using frm = NewForm()
            Dim worker As New frmMoveDatabase.MoveDatabaseWorker(New SqlCommand(String.Empty, Connection), frm)
            worker.SetDatabaseName(Database)
            worker._destinationPath = NewFolder
            ' Move is what BeginPerform runs on its thread; run here, on the form's thread. A failure
            ' shows a message box: the timer closes it so that the test fails instead of waiting.
            Dim failed As Boolean = False
            Using timer As New Timer With {.Interval = 500}
                AddHandler timer.Tick, Sub()
                                           For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x IsNot frm AndAlso x.Visible).ToList()
                                               failed = True
                                               f.Close()
                                           Next
                                       End Sub
                timer.Start()
                GetType(frmMoveDatabase.MoveDatabaseWorker).GetMethod("Move", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(worker, Nothing)
            End Using
            Assert.False(failed, "the move showed an error")
        End Using

        For Each f In oldFiles
            Assert.False(File.Exists(f), f)
            Assert.True(File.Exists(Path.Combine(NewFolder, Path.GetFileName(f))), f)
        Next
        Dim newFiles = DatabaseFiles()
        Assert.Equal(oldFiles.Select(Function(f) Path.Combine(NewFolder, Path.GetFileName(f))), newFiles)
        Using cn As New SqlConnection(Server & ";Initial Catalog=" & Database)
            cn.Open()
            Assert.Equal(42, CInt(Exec(cn, "SELECT Value FROM Probe")))
        End Using
    End Sub

    <Fact>
    Public Sub FolderThatDoesNotExistIsRefused()
        Using frm = NewForm()
            Dim txtNewPath = CType(GetType(frmMoveDatabase).GetProperty("txtNewPath", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), TextBox)
            Dim errors = CType(GetType(frmMoveDatabase).GetProperty("ErrorProvider1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm), ErrorProvider)
            GetType(frmMoveDatabase).GetMethod("frmMoveDatabase_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm, EventArgs.Empty})
            txtNewPath.Text = Path.Combine(NewFolder, "missing")

            GetType(frmMoveDatabase).GetMethod("cmdOK_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm, EventArgs.Empty})

            Assert.Equal("Enter an existing folder.", errors.GetError(txtNewPath))
        End Using
        ' Nothing was started: the database is still online where it was.
        Using cn As New SqlConnection(Server & ";Initial Catalog=" & Database)
            cn.Open()
            Assert.Equal(42, CInt(Exec(cn, "SELECT Value FROM Probe")))
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Try
            Exec(Connection, "DROP DATABASE " & Database)
        Catch
        End Try
        Connection.Close()
        Directory.Delete(NewFolder, True)
    End Sub

End Class
