Imports tsDBUpgrade

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class NotDboTests

    ''' <summary>
    ''' Through the program's StartupRunner.Run: a login that is not dbo is refused with msg014
    ''' and the connect dialog comes again. The test then aborts the thread in that dialog,
    ''' because leaving Run ends the process (End).
    ''' </summary>
    <Fact>
    Public Sub LoginThatIsNotDboIsRefusedAndTheDialogComesAgain()
        UpgradeTests.CreateEmptyDatabase("ObnerenReader")
        Dim run = GetType(Form1).Assembly.GetType("StartupRunner").GetMethod("Run", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public)
        Dim first As Form = Nothing, message As String = Nothing, again As Boolean
        Dim done As New Threading.ManualResetEvent(False)
        Dim t As New Threading.Thread(
            Sub()
                Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
                AddHandler timer.Tick,
                    Sub()
                        Dim dlg = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) TypeOf f Is QuataRo.Dialogs.SQLConnect.SQLConnectDialog AndAlso f.Visible)
                        Dim box = UiDriver.MessageBoxForm()
                        If first Is Nothing AndAlso dlg IsNot Nothing Then
                            first = dlg
                            UiDriver.FindControl(dlg, "cmbSQLServer").Text = UiDriver.ServerName
                            DirectCast(UiDriver.FindControl(dlg, "cmbAuthentication"), ComboBox).SelectedIndex = 1
                            UiDriver.FindControl(dlg, "txtLogin").Text = "reader"
                            UiDriver.FindControl(dlg, "txtPassword").Text = "Reader#2026"
                            UiDriver.FindControl(dlg, "cmbDatabaseName").Text = "ObnerenReader"
                            DirectCast(UiDriver.FindControl(dlg, "cmdConnect"), Button).PerformClick()
                        ElseIf box IsNot Nothing Then
                            message = UiDriver.MessageBoxText(box)
                            box.Close()
                        ElseIf message IsNot Nothing AndAlso dlg IsNot Nothing AndAlso dlg IsNot first Then
                            again = True
                            timer.Stop()
                            done.Set()
                        End If
                    End Sub
                timer.Start()
                run.Invoke(Nothing, Nothing)
            End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.IsBackground = True
        t.Start()
        done.WaitOne(60000)
        t.Abort()
        t.Join(10000)

        Assert.Contains(String.Format(Tools.msg014, "reader"), message)
        Assert.True(again)
    End Sub
End Class
