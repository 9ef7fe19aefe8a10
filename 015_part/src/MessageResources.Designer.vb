Option Strict On
Option Explicit On

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend NotInheritable Class MessageResources

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("tsMoveDatabase.Resources", GetType(MessageResources).Assembly)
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

    Friend Shared Function GetLocalizedText01() As String
        Return GetResourceManager().GetString("LocalizedText01", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText02() As String
        Return GetResourceManager().GetString("LocalizedText02", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText03() As String
        Return GetResourceManager().GetString("LocalizedText03", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText04() As String
        Return GetResourceManager().GetString("LocalizedText04", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText05() As String
        Return GetResourceManager().GetString("LocalizedText05", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText06() As String
        Return GetResourceManager().GetString("LocalizedText06", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText07() As String
        Return GetResourceManager().GetString("LocalizedText07", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText08() As String
        Return GetResourceManager().GetString("LocalizedText08", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText09() As String
        Return GetResourceManager().GetString("LocalizedText09", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText10() As String
        Return GetResourceManager().GetString("LocalizedText10", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText11() As String
        Return GetResourceManager().GetString("LocalizedText11", resourceCulture)
    End Function
End Class
