Imports Obneren.CurrencyDownloader

''' <summary>
''' Edits a configuration file through frmConfig and frmCurrencyItem as the /settings run shows
''' them: each dialog the form opens is answered by a timer on the form's thread.
''' </summary>
Public Class SettingsTests

    Private Shared Function Member(ByVal owner As Object, ByVal name As String) As Object
        Return owner.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(owner)
    End Function

    Private Shared Sub CallHandler(ByVal owner As Object, ByVal name As String)
        owner.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(owner, {owner, EventArgs.Empty})
    End Sub

    ''' <summary>Runs action with answer applied to the first dialog that opens meanwhile.</summary>
    Private Shared Sub WithDialog(ByVal answer As Action(Of Form), ByVal action As Action)
        Dim openBefore = Application.OpenForms.Cast(Of Form)().ToList()
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                       If Not openBefore.Contains(f) AndAlso f.Visible Then
                                           timer.Stop()
                                           answer(f)
                                           Return
                                       End If
                                   Next
                               End Sub
        timer.Start()
        action()
        timer.Dispose()
    End Sub

    Private Shared Sub FillItem(ByVal dlg As Form, ByVal code As String, ByVal url As String)
        CType(Member(dlg, "CurrencyCodeTextBox"), TextBox).Text = code
        CType(Member(dlg, "UrlTextBox"), TextBox).Text = url
        CType(Member(dlg, "RegExMatchTextBox"), TextBox).Text = "[0-9.]+"
        CType(Member(dlg, "OK_Button"), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub AddsChangesAndRemovesItemsSetsTheProxyAndSaves()
        Dim file As String = Path.GetTempFileName()
        Try
            IO.File.WriteAllText(file, "<?xml version=""1.0""?><Settings><UseProxy>false</UseProxy><Elements>" &
                                 "<CurrencyItem><Url>http://127.0.0.1/old</Url><CurrencyCode>OLD</CurrencyCode></CurrencyItem>" &
                                 "<CurrencyItem><Url>http://127.0.0.1/chf</Url><CurrencyCode>CHF</CurrencyCode></CurrencyItem>" &
                                 "</Elements></Settings>")
            modMain.Settings = CurrencySettings.FromFile(file)
            modMain.ConfigFileName = file

            Using frm As New frmConfig()
                frm.Show()
                Application.DoEvents()
                Dim lst = CType(Member(frm, "lstItems"), ListView)
                Assert.Equal(2, lst.Items.Count)

                WithDialog(Sub(dlg) FillItem(dlg, "USD", "http://127.0.0.1/usd"), Sub() CallHandler(frm, "mnuAdd_Click"))

                lst.Items(0).Selected = True
                WithDialog(Sub(dlg) FillItem(dlg, "EUR", "http://127.0.0.1/eur"), Sub() CallHandler(frm, "lstItems_DoubleClick"))

                lst.SelectedItems.Clear()
                lst.Items(1).Selected = True
                WithDialog(Sub(dlg) dlg.DialogResult = DialogResult.Yes, Sub() CallHandler(frm, "mnuDelete_Click"))

                CType(Member(frm, "chkUseProxy"), CheckBox).Checked = True
                CType(Member(frm, "txtProxyName"), TextBox).Text = "http://127.0.0.1:3128"
                CallHandler(frm, "btnSave_Click")
            End Using

            Dim saved = CurrencySettings.FromFile(file)
            Assert.Equal({"EUR", "USD"}, saved.Elements.Cast(Of CurrencyItem)().Select(Function(i) i.CurrencyCode).ToArray())
            Assert.Equal("http://127.0.0.1/eur", saved.Elements(0).Url)
            Assert.Equal("[0-9.]+", saved.Elements(1).RegExMatch)
            Assert.True(saved.UseProxy)
            Assert.Equal("http://127.0.0.1:3128", saved.ProxyURL)
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

End Class
