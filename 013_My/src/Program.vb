' Reads the UI culture from the registry, then shows a SQL connection dialog until the database
' check succeeds or the user cancels. If the database version is behind the latest, it requires
' the current user to be dbo and passes the update object to the main form. Any failure shows a
' message and returns to the dialog.
Imports System.Data.SqlClient
Imports QuataRo.Dialogs.SQLConnect
Imports tsDBUpgrade

Friend Module StartupRunner
	<STAThread()>
	Friend Sub Run()
		Try
			' A missing key or value falls into the empty Catch, leaving the default culture.
			Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\\QuataRo\\Obneren\\Culture")
				Dim strCulture As String = key.GetValue("",
				"en", Microsoft.Win32.RegistryValueOptions.None).ToString
				My.Application.ChangeUICulture(strCulture)
			End Using
		Catch
		End Try

		Application.EnableVisualStyles()
Retry:
		Using sqlDlg As New SQLConnectDialog
			With sqlDlg
				.ConnectionInfo = New SqlConnectionStringBuilder() With {
					.DataSource = Environment.MachineName,
					.InitialCatalog = "Obneren",
					.IntegratedSecurity = True
				}
				.LocalOnly = False
				.FixedDatabaseName = False
				.TryConnect = True
				.DisposeConnection = False
			End With
			sqlDlg.Text = Tools.msg008
			' Cancelling the dialog skips everything and ends the program.
			If sqlDlg.ShowDialog() = DialogResult.OK Then
				Using main As New Form1
					Dim sqlCn As SqlConnection = sqlDlg.ActiveConnection
					Try
						Dim up = New ObnerenDbUpdate()
						up.InitCN(sqlCn)
						' An up-to-date database shows no main form.
						If up.GetVersion() < up.GetLastVersion() Then
							Dim cmd = New SqlCommand("SELECT USER_NAME() as un", sqlCn)
							Using rd = cmd.ExecuteReader()
								If rd.Read() AndAlso String.Compare(CStr(rd(0)), "dbo", StringComparison.OrdinalIgnoreCase) <> 0 Then
									Throw New Exception(String.Format(Tools.msg014, rd(0)))
								End If
							End Using
							main.dbu = up
							main.ShowDialog()
						End If
					Catch exc As Exception
						MsgBox(String.Format(Tools.msg013, exc.Message))
						' The Finally closes the connection before control jumps back.
						GoTo Retry
					Finally
						sqlCn.Close()
					End Try
				End Using
			End If
		End Using
		End
	End Sub
End Module

Friend Module Program
	<STAThread()>
	Sub Main()
		StartupRunner.Run()
	End Sub
End Module
