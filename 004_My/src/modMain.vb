Imports System.Threading.Thread
Imports System.Data.SqlClient
Imports System.IO
Imports QuataRo.Dialogs
Imports QuataRo.Dialogs.SQLConnect
Imports System.Windows.Forms
Imports Microsoft.Win32

Module modMain

    Sub Main()
        Application.EnableVisualStyles()

        Dim strDirectory As String = "Shared"
        If Environment.GetCommandLineArgs.Length > 2 Then strDirectory = Environment.GetCommandLineArgs(2)
        Try
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey(String.Format("SOFTWARE\QuataRo\{0}\Culture", strDirectory), False)
                Dim strCulture As String = key.GetValue("", "en", RegistryValueOptions.None).ToString()
                My.Application.ChangeUICulture(strCulture)
            End Using
        Catch
        End Try

        Dim strDatabase As String = "Obneren"
        If (Environment.GetCommandLineArgs.Length > 1) Then
            strDatabase = Environment.GetCommandLineArgs(1)
        End If

        Dim dlg As New SQLConnectDialog With {.ConnectionInfo = New Data.SqlClient.SqlConnectionStringBuilder With {.DataSource = Environment.MachineName,
                                                                                                                    .InitialCatalog = "master",
                                                                                                                    .IntegratedSecurity = True},
                                              .LocalOnly = True, .FixedDatabaseName = True,
                                              .TryConnect = True, .NoRememberPassword = True, .DisposeConnection = False}
        Dim dlgResult As DialogResult = DialogResult.None
        While dlgResult <> DialogResult.OK
            If dlg.ShowDialog() = DialogResult.OK Then
                dlg.ConnectionInfo.InitialCatalog = strDatabase
                With New frmRestoreStatus With {.ActiveConnection = dlg.ActiveConnection, .ConnectionSettings = dlg.ConnectionInfo, .DataPartitionName = strDatabase, .LogPartitionName = String.Concat(strDatabase, "_log"), .DirectoryName = My.Application.Info.DirectoryPath}
                    .BackupItems.Add(IO.Path.Combine(My.Application.Info.DirectoryPath, "Database\" & strDatabase.ToLower & "_clear.bak"))
                    dlgResult = .StartProcess()
                    .Dispose()
                    If dlgResult = DialogResult.Retry Then
                        dlg.ConnectionInfo.InitialCatalog = "master"
                    End If
                    Environment.ExitCode = 1
                End With
            Else
                Environment.ExitCode = 0
                Exit While
            End If
        End While
        dlg.Dispose()
        Environment.Exit(Environment.ExitCode)
    End Sub

End Module
