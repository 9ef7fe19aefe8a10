' Program entry that sets the UI culture from a registry value and gets SQL Server connection
' settings. The settings come from the first command-line argument or from a connection dialog.
' The backup-file form is then shown modally with them.
Imports Microsoft
Imports Microsoft.Win32
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Module Startup

    ''' <summary>
    ''' Windows Forms dialogs need a single-threaded apartment on the main thread.
    ''' </summary>
    <STAThread()> _
    Sub Main()
        Try
            ' A missing subkey gives Nothing, so GetValue throws and the empty Catch keeps the
            ' current UI culture; an unset default value falls back to "en".
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(REG_IS4_SUBKEY)
                Dim changeCultureTo As String = key.GetValue(String.Empty, "en", RegistryValueOptions.None).ToString
                My.Application.ChangeUICulture(changeCultureTo)
            End Using
        Catch
        End Try

        'Create dialog
        Dim dbConnectWizzard As New QuataRo.Dialogs.SQLConnect.SQLConnectDialog
        ' Starting values: this machine, the master database and Windows authentication.
        Dim connectInfo As New SqlConnectionStringBuilder
        connectInfo.DataSource = Environment.MachineName
        connectInfo.InitialCatalog = "master"
        connectInfo.IntegratedSecurity = True

        dbConnectWizzard.ConnectionInfo = connectInfo
        dbConnectWizzard.LocalOnly = True
        dbConnectWizzard.FixedDatabaseName = True
        dbConnectWizzard.TryConnect = True
        dbConnectWizzard.DisposeConnection = True

        Using dbConnectWizzard
            'If user got Connection information then create form with Connection Info and show it
            If My.Application.CommandLineArgs.Count > 0 OrElse CType(dbConnectWizzard, Form).ShowDialog() = DialogResult.OK Then
                Dim chooseBackupFiles As New frmChooseBackupFiles()
                If My.Application.CommandLineArgs.Count > 0 Then
                    Try
                        If My.Application.CommandLineArgs.Contains("list") Then
                            ' The first argument must parse as a connection string; a bad one
                            ' shows the error and ends the program.
                            chooseBackupFiles.ConnectionSettings = New SqlConnectionStringBuilder(My.Application.CommandLineArgs(0))
                        Else
                            chooseBackupFiles.ConnectionSettings = New SqlConnectionStringBuilder(My.Application.CommandLineArgs(0))
                        End If
                    Catch ex As Exception
                        MessageBox.Show(ex.Message)
                        Return
                    End Try
                Else
                    chooseBackupFiles.ConnectionSettings = dbConnectWizzard.ConnectionInfo
                End If
                chooseBackupFiles.DefaultDatabaseName = "master"
                chooseBackupFiles.DataPartitionName = "master"
                chooseBackupFiles.LogPartitionName = "master"
                chooseBackupFiles.ShowDialog()

                ' A form shown with ShowDialog is not disposed when it closes, so it is released
                ' here.
                chooseBackupFiles.Dispose()
            End If

        End Using


    End Sub

End Module
