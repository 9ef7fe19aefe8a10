'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend NotInheritable Class LocalizedText

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("tsAdmApplets.Resources", GetType(LocalizedText).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    '''<summary>
    '''  Returns the culture used for resource lookups using this strongly typed resource class.
    '''</summary>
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
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661938), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText02() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661921), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText03() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661908), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText04() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661881), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText05() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661871), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText06() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661840), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText07() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661821), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText08() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661797), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText09() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661771), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText10() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661747), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText11() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661728), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText12() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237661704), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText13() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237662205), resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText14() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237662182), resourceCulture)
    End Function

    '''<summary>
    '''  Message shown when a Windows service could not be created.
    '''</summary>
    Friend Shared ReadOnly Property kr() As String
        Get
            Return GetResourceManager().GetString("kr", resourceCulture)
        End Get
    End Property
End Class
