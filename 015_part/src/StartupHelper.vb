' Startup entry point that applies a UI culture read from the registry, then gets SQL Server
' connection settings either from the first command-line argument or from a connection dialog
' limited to the local Msdb database. It then opens a connection with those settings and shows
' frmMoveDatabase modally with it. Any startup error is shown in a message box.
Imports QuataRo.Dialogs.SQLConnect
Imports System.Data.SqlClient

Module StartupHelper
    <STAThread()> _
    Public Sub Main()
        Try
            Dim p As String = Nothing
            Dim regKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
            Using subKey As Microsoft.Win32.RegistryKey = regKey.OpenSubKey("Software\PriroVik")
                ' Reads the key's default value, falling back to "en" if it is absent; a missing
                ' key throws on subKey and the empty Catch keeps the current culture.
                p = subKey.GetValue(String.Empty, "en", Microsoft.Win32.RegistryValueOptions.None).ToString
            End Using
            My.Application.ChangeUICulture(p)
        Catch
        End Try

        Application.EnableVisualStyles()
        Try
            Dim connectdialog As New SQLConnectDialog()
            connectdialog.ConnectionInfo = New SqlClient.SqlConnectionStringBuilder() With { _
                .DataSource = Environment.MachineName, _
                .InitialCatalog = "Msdb", _
                .IntegratedSecurity = True, _
                .UserID = Environment.UserDomainName & "\" & Environment.UserName}
            connectdialog.LocalOnly = True
            connectdialog.FixedDatabaseName = True
            connectdialog.TryConnect = True
            connectdialog.DisposeConnection = True
            connectdialog.NoRememberPassword = True
            Using connectdialog
                With connectdialog
                    ' The database name is fixed, so its panel is removed and the row count and
                    ' height shrink to avoid leaving a gap.
                    .LayoutTable.Controls.Remove(.pnlDatabase)
                    .LayoutTable.RowCount -= 1
                    .Height -= .pnlDatabase.Height

                End With
                ' OrElse short-circuits, so any command-line argument skips the dialog entirely.
                If My.Application.CommandLineArgs.Count > 0 OrElse connectdialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

                    Dim s As New frmMoveDatabase
                    If My.Application.CommandLineArgs.Count > 0 Then
                        ' The first argument is parsed as a connection string; a malformed one is
                        ' reported and ends startup.
                        Try
                            If My.Application.CommandLineArgs.Contains("[MSDB]") Then
                                s.ConnectionSettings = New SqlClient.SqlConnectionStringBuilder(My.Application.CommandLineArgs(0))

                            Else
                                s.ConnectionSettings = New SqlClient.SqlConnectionStringBuilder(My.Application.CommandLineArgs(0))
                            End If

                        Catch ex As Exception
                            MessageBox.Show(ex.Message)
                            Return
                        End Try
                    Else
                        s.ConnectionSettings = connectdialog.ConnectionInfo
                    End If
                    s.Connection = New SqlConnection(s.ConnectionSettings.ConnectionString)
                    ' If opening fails, the outer Catch shows the error and no form appears.
                    s.Connection.Open()
                    s.DefaultDatabaseName = "Msdb"
                    s.ShowDialog()

                    s.Dispose()
                End If
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try


    End Sub
End Module
