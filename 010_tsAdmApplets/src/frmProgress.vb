Imports QuataRo.Shared.Components.UI

''' <summary>
''' The designer part sets everything: a marquee progress bar and no close box.
''' </summary>
Public Class frmProgress

    ' Accessors the applets use to reach this form's data and controls.
    Friend Function GetMessageLabel() As Label
        Return Message
    End Function

End Class
