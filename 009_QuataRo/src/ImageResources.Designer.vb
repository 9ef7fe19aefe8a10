Option Strict On
Option Explicit On

'''<summary>
'''  A strongly-typed resource module, for looking up localized images.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
Friend Module ImageResources

    Private resourceMan As Global.System.Resources.ResourceManager

    Private resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this module.
    '''</summary>
    Friend Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("QuataRo.Dialogs.Obneren.Resources_UI", GetType(ImageResources).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    Friend Function GetCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource module.
    '''</summary>
    Friend Sub SetCulture(ByVal value As Global.System.Globalization.CultureInfo)
        resourceCulture = value
    End Sub

    Friend Function GetPbxImage() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject("Node_Network", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetBlankImage() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject("Node_Team", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Function GetGroupImage() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject("Node_User", resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function
End Module
