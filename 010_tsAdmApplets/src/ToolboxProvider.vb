''' <summary>
''' Supplies one shared InteropToolbox instance, created with the module and returned by GetToolbox.
''' </summary>
<HideModuleName()>
Friend Module ToolboxProvider
    Private _toolbox As New Microsoft.InteropFormTools.InteropToolbox()

    Public Function GetToolbox() As Microsoft.InteropFormTools.InteropToolbox
        Return _toolbox
    End Function
End Module
