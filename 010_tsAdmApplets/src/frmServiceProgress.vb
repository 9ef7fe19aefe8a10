''' <summary>
''' Declares the service progress form, with no members of its own.
''' </summary>
Public Class frmServiceProgress

End Class
