''' <summary>
''' Asks for the date from which a tariff's settings apply.
''' </summary>
Public Class frmTarifDate
    Inherits Form

    Friend WithEvents dtpDate As New DateTimePicker
    Friend WithEvents cmdOK As New Button
    Friend WithEvents cmdCancel As New Button

    Public Sub New()
        Text = "Date"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(260, 80)
        dtpDate.Format = DateTimePickerFormat.Short
        dtpDate.Value = Date.Today
        dtpDate.SetBounds(12, 12, 236, 20)
        cmdOK.Text = "OK"
        cmdOK.DialogResult = DialogResult.OK
        cmdOK.SetBounds(92, 45, 75, 23)
        cmdCancel.Text = "Cancel"
        cmdCancel.DialogResult = DialogResult.Cancel
        cmdCancel.SetBounds(173, 45, 75, 23)
        Controls.AddRange(New Control() {dtpDate, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

End Class
