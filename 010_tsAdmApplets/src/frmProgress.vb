Imports QuataRo.Shared.Components.UI

''' <summary>
''' The designer part sets everything: a marquee progress bar and no close box.
''' </summary>
Public Class frmProgress

End Class
