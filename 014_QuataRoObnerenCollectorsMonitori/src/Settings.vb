''' <summary>
''' The monitor's values that frmSettings edits, read from My.Settings and saved back there with Save.
''' </summary>
Public Class Settings
    Public Property PortNumber As Integer

    Public Sub New()
        PortNumber = My.Settings.PortNumber
    End Sub

    Public Sub Save()
        My.Settings.PortNumber = PortNumber
        My.Settings.Save()
    End Sub
End Class
