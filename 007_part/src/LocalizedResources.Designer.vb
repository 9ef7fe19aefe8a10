'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")> _
Friend NotInheritable Class LocalizedResources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    Friend Sub New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(StringResolver.DecodeString(1374975626), GetType(LocalizedResources).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    Friend Shared Function GetResourceCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    Friend Shared Sub SetResourceCulture(ByVal value As Global.System.Globalization.CultureInfo)
        resourceCulture = value
    End Sub

    Friend Shared Function GetBitmap01() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975736), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetString01() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975723), resourceCulture)
    End Function

    Friend Shared Function GetBitmap02() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975707), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap03() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975543), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap04() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975524), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetString02() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975506), resourceCulture)
    End Function

    Friend Shared Function GetBitmap05() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975489), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap06() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975615), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap07() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975574), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap08() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975565), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap09() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975931), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap10() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975890), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetString03() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975881), resourceCulture)
    End Function

    Friend Shared Function GetString04() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975993), resourceCulture)
    End Function

    Friend Shared Function GetString05() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975957), resourceCulture)
    End Function

    Friend Shared Function GetString06() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975938), resourceCulture)
    End Function

    Friend Shared Function GetString07() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975807), resourceCulture)
    End Function

    Friend Shared Function GetBitmap11() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975790), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetString08() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975772), resourceCulture)
    End Function

    Friend Shared Function GetString09() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975757), resourceCulture)
    End Function

    Friend Shared Function GetString10() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975856), resourceCulture)
    End Function

    Friend Shared Function GetString11() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975854), resourceCulture)
    End Function

    Friend Shared Function GetBitmap12() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975825), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetString12() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975810), resourceCulture)
    End Function

    Friend Shared Function GetBitmap13() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975154), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap14() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975139), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap15() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975135), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap16() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975112), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap17() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975202), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap18() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975196), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap19() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975179), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap20() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975012), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap21() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374974992), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap22() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374974988), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap23() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975075), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap24() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975047), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap25() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975421), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap26() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975378), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetBitmap27() As System.Drawing.Bitmap
        Dim obj As Object = GetResourceManager().GetObject(StringResolver.DecodeString(1374975375), resourceCulture)
        Return CType(obj, System.Drawing.Bitmap)
    End Function

    Friend Shared Function GetString13() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975473), resourceCulture)
    End Function

    Friend Shared Function GetString14() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1374975459), resourceCulture)
    End Function

End Class
