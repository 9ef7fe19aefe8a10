Imports System.Reflection

' The tests open windows and close the other open ones: one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The calendar page of 010 (DayTypesEdit) as the example host hosts it, against Obneren on the SQL Server
''' stand-in (127.0.0.1,1433, or OBNEREN_SQL_SERVER); a missing database is made from the schema steps.
''' </summary>
Public Class DayTypesTests

    Private Shared ReadOnly Server As String = If(Environment.GetEnvironmentVariable("OBNEREN_SQL_SERVER"), "127.0.0.1,1433")

    ''' <summary>
    ''' The page takes its year from its key (tree_&lt;year&gt;). Its toolbar stops at its hidden captions, so the user adds
    ''' a day type through the list's context menu: the dialog binds the new day type and its name goes to Description.
    ''' (Storing it then stops at the hidden procedure name in DateModifierRepository.Insert, and the page shows that error.)
    ''' </summary>
    <Fact>
    Public Sub Add_BindsTheNewDayTypeOfTheYearShown()
        EnsureDatabase(Server)
        Dim host As AppletHost.HostForm = AppletHost.HostForm.Create()
        host.Settings.Options("ConnectionString") = "Data Source=" & Server & ";Initial Catalog=Obneren;User ID=sa;Password=StandIn#2026"
        host.Show()
        Try
            Dim applet As Object = host.LoadApplet(GetType(tsAdmApplets.DayTypesEdit))
            Assert.Same(applet, Dismissing(host, Function() host.SelectKey("tree_2026")))
            Assert.Equal(2026, applet.GetType().GetField("_CurrentYear", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(applet))

            Dim added As tsAdmApplets.Obneren.DAL.DateModifier = Nothing
            Dim reported As Boolean = False
            Using user As New Timer With {.Interval = 300}
                AddHandler user.Tick, Sub()
                                          ' After OK the store stops at its hidden procedure name: the user closes the error it shows.
                                          If added IsNot Nothing Then
                                              For Each f As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x IsNot host AndAlso Not TypeOf x Is tsAdmApplets.frmDayType).ToList()
                                                  f.Close()
                                                  reported = True
                                              Next
                                              Return
                                          End If
                                          Dim dialog = Application.OpenForms.OfType(Of tsAdmApplets.frmDayType).FirstOrDefault()
                                          If dialog Is Nothing Then Return
                                          dialog.Controls.Find("txtName", True).Single().Text = "Founders day"
                                          dialog.ValidateChildren()
                                          Dim source = DirectCast(dialog.GetType().GetMethod("GetDataItemSource", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, Nothing), BindingSource)
                                          added = DirectCast(source.DataSource, tsAdmApplets.Obneren.DAL.DateModifier)
                                          DirectCast(dialog.Controls.Find("cmdOK", True).Single(), Button).PerformClick()
                                      End Sub
                user.Start()
                DirectCast(applet.GetType().GetProperty("mnuAdd", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(applet), ToolStripItem).PerformClick()
            End Using
            Assert.Equal("Founders day", added.Description)
            Assert.True(reported)
        Finally
            host.Close()
        End Try
    End Sub

End Class
