' Shares one InteropToolbox instance, created with the module, through My without needing the
' module name.
Option Strict On
Imports Microsoft.InteropFormTools

Namespace My

<HideModuleName()> _
Friend Module MyInteropToolbox

    Private _toolbox As New InteropToolbox()

    Public ReadOnly Property InteropToolbox() As InteropToolbox
        Get
            Return _toolbox
        End Get
    End Property
End Module

End Namespace
