''' <summary>
''' The rate dialog that frmTarifEdit opens for a rate of a tariff: OK is on only while the rate is a number and both
''' hours are numbers below 24.
''' </summary>
Public Class TarifSettingEditTests

    <Fact>
    Public Sub OkGoesOffWhenAnHourIsNoLongerANumber()
        Using dialog As New tsAdmApplets.frmTarifSettingEdit
            dialog.Show()
            Dim box = Function(name As String) dialog.Controls.Find(name, True).Single()
            box("txtRate").Text = "1"
            box("txtFrom").Text = "8"
            box("txtTo").Text = "18"
            Assert.True(box("cmdOK").Enabled)
            box("txtTo").Text = "1x"
            Assert.False(box("cmdOK").Enabled)
        End Using
    End Sub

End Class
