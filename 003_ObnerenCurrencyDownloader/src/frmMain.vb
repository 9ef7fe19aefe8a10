' Runs as an unattended batch job. Load reads the currency configuration, may show a settings
' dialog and exit, takes a SQL connection string from the command line, and starts a
' BackgroundWorker. For each configured currency the worker fetches a rate, finds the currency's
' database ID and stores the rate for today, showing progress on a status label. The process exits
' when the worker completes.
Imports System, System.Threading, System.Data, System.Data.SqlClient, System.Collections
Imports System.IO
Imports Obneren.CurrencyDownloader.Classes
Imports Microsoft.Win32

Public Class frmMain
    Delegate Sub SetStatusCallback(ByVal text As String)

#Region "Form-Initialization"
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim args As System.Collections.ObjectModel.ReadOnlyCollection(Of String) = My.Application.CommandLineArgs
            If (args.Count > 0) Then
                ' The first argument, if present, is always treated as the config path; otherwise
                ' currency.xml beside the executable is used.
                ConfigFileName = Path.GetFullPath(args(0))
            Else
                ConfigFileName = Path.Combine(Application.StartupPath, "currency.xml")
            End If

            ' End stops the process at once, so a missing file leaves only a log entry.
            If Not File.Exists(ConfigFileName) Then
                AddLog(String.Format(My.Resources.Downloader.ConfigNotFound, ConfigFileName), enumEventType.etError)
                End
            End If

            Settings = CurrencySettings.FromFile(ConfigFileName)

            ' With /settings the configuration dialog is shown and the program ends without
            ' downloading.
            If (args.Contains("/settings") = True) Then
                Call frmConfig.ShowDialog()
                frmConfig.Dispose()
                End
            End If

            ApplicationConfiguration.ConnectionString = ""

            ' The connection string is the argument after the switch. If both /sql and /sqlnet
            ' appear, /sqlnet wins because it is applied last.
            If (args.Contains("/sql")) Then
                Dim connStr As String = args(args.IndexOf("/sql") + 1)
                ApplicationConfiguration.ConnectionString = connStr
            End If
            If (args.Contains("/sqlnet")) Then
                Dim connStr As String = args(args.IndexOf("/sqlnet") + 1)
                ApplicationConfiguration.ConnectionString = connStr
            End If

            WorkThread.RunWorkerAsync()

        Catch ex As Exception
            AddLog(My.Resources.Downloader.LogError & ":" & ex.ToString, enumEventType.etError)
            End
        End Try
    End Sub
#End Region

#Region "WorkThread (gets and storing the values"

    Private Sub SetStatus(ByVal [text] As String)
        lblStatus.Text = [text]
    End Sub


    Private Sub WorkThread_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles WorkThread.DoWork
        Dim currItem As CurrencyItem
        Dim rate As Decimal
        Dim iso As cSQLCurrencyNames
        Dim RateObj As cSQLRates
        Dim curr As Integer

        Try
            Connection = New SqlClient.SqlConnection(connectionString:=ApplicationConfiguration.ConnectionString)
            Connection.Open()
        Catch ex As Exception
            ' After a failed open the worker waits 100 seconds and tries once more, logging and
            ' giving up if that also fails.
            Thread.Sleep(100000)
            Try
                Connection.Open()
            Catch
                AddLog(String.Format(My.Resources.Downloader.ErrorConnectingDB, Settings.SQLServerName), enumEventType.etError)
                Exit Sub
            End Try
        End Try

        AddLog(String.Format(My.Resources.Downloader.LogUpdateCurrency, Settings.Elements.Count), enumEventType.etInfo)
        For Each currItem In Settings.Elements
            RateObj = New cSQLRates()
            iso = New cSQLCurrencyNames
            ' Controls may only be touched on the UI thread, so the worker marshals the label
            ' update through Invoke.
            If Me.lblStatus.InvokeRequired Then
                Dim d As New SetStatusCallback(AddressOf Me.SetStatus)
                Me.Invoke(d, New Object() {currItem.CurrencyCode})
            Else
                Me.SetStatus(currItem.CurrencyCode)
            End If
            Try
                ' Val reads only the leading numeric part, with '.' as decimal separator, and
                ' gives 0 for non-numeric text: "1.2345 EUR" gives 1.2345. A failed download skips
                ' to the next currency.
                rate = Val(currItem.LoadValue())
            Catch ex As Exception
                Continue For
            End Try

            Try
                curr = iso.GetMainCurrency()
                Dim dtr2 As SqlDataReader
                Dim id As Integer = 0
                dtr2 = iso.Details(0)
                ' Scans for the row whose Name equals the currency code. id stays 0 when no row
                ' matches.
                While dtr2.Read()
                    If dtr2("Name").ToString = currItem.CurrencyCode Then
                        id = dtr2("ID")
                        Exit While
                    End If
                End While
                dtr2.Close()
                dtr2 = Nothing

                ' A rate is stored only when both the parsed value and the ID are positive, dated
                ' today with no time part.
                If (rate > 0) And (id > 0) Then
                    RateObj.Add(id, Now.Date, rate)
                End If
            Catch ex As Exception
                AddLog(String.Format(My.Resources.Downloader.ErrorSavingRate, ex.Message), enumEventType.etError)
            End Try

        Next
        AddLog(My.Resources.Downloader.LogUpdateRatesComplete, enumEventType.etInfo)
    End Sub

    Private Sub WorkThread_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles WorkThread.RunWorkerCompleted
        ' The process ends when the worker finishes, with exit code 1 whatever the outcome.
        Environment.Exit(1)
        End
    End Sub

#End Region

#Region "Main-Exception handler"
    Private Sub MainExceptionHandler(ByVal sender As Object, ByVal e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs)
        AddLog(e.Exception.ToString(), enumEventType.etError)
        e.ExitApplication = True
    End Sub
#End Region

#Region "Construction"
    Public Sub New()

        MyBase.New()

        ' Unbehandelte Ausnahmebehandlungsroutine festlegen
        AddHandler My.Application.UnhandledException, AddressOf MainExceptionHandler

        Try
            ' A missing key makes OpenSubKey return Nothing, and the resulting exception is
            ' swallowed, so the default culture is kept. The culture is changed before
            ' InitializeComponent so the form loads its localized resources.
            Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\QuataRo\\Obneren\\Culture")
                My.Application.ChangeUICulture(key.GetValue("", "en").ToString())
            End Using
        Catch
            'NICHTS..        
        End Try
        ' Das Formular initialisieren
        InitializeComponent()

    End Sub
#End Region

End Class
