' Looks up localized strings from the resource set named ResourceStrings in this assembly. A
' single ResourceManager is created lazily on first use and cached in a shared field. Each getter
' reads one fixed key with the culture held in resourceCulture.
Imports System.Diagnostics.CodeAnalysis
Imports System.Globalization
Imports System.Resources

'''<summary>
'''  A strongly-typed resource class, for looking up localized strings.
'''</summary>
<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")> _
Friend NotInheritable Class ResourceStrings

    Private Shared resourceMan As ResourceManager

    ''' <summary>
    ''' When left Nothing, ResourceManager lookups use the thread's current UI culture.
    ''' </summary>
    Private Shared resourceCulture As CultureInfo

    ''' <summary>
    ''' Every other member is Shared, so no instance is needed for lookups.
    ''' </summary>
    <SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
    End Sub

    Friend Shared Function GetResourceManager() As ResourceManager
        ' No lock is taken, so two threads on first use may each build a manager; the later
        ' assignment wins and both managers work.
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As ResourceManager = New ResourceManager("ResourceStrings", GetType(ResourceStrings).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    Friend Shared Function GetResourceCulture() As CultureInfo
        Return resourceCulture
    End Function

    Friend Shared Sub SetResourceCulture(ByVal value As CultureInfo)
        resourceCulture = value
    End Sub

    Friend Shared Function GetLocalizedText1() As String
        ' Returns Nothing when the key is absent from the resolved culture and its fallbacks.
        Return GetResourceManager().GetString("Text1", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText2() As String
        Return GetResourceManager().GetString("Text2", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText3() As String
        Return GetResourceManager().GetString("Text3", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText4() As String
        Return GetResourceManager().GetString("Text4", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText5() As String
        Return GetResourceManager().GetString("Text5", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText6() As String
        Return GetResourceManager().GetString("Text6", resourceCulture)
    End Function

    Friend Shared Function GetLocalizedText7() As String
        Return GetResourceManager().GetString("Text7", resourceCulture)
    End Function
End Class
