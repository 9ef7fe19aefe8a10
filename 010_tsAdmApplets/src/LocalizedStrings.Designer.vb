'''<summary>
'''  Класс ресурса со строгой типизацией для поиска локализованных строк и т.д.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend NotInheritable Class LocalizedStrings

    Private Shared resourceMan As Global.System.Resources.ResourceManager

    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    '''<summary>
    '''  Возвращает кэшированный экземпляр ResourceManager, использованный этим классом.
    '''</summary>
    Friend Shared Function GetResourceManager() As Global.System.Resources.ResourceManager
        If Object.ReferenceEquals(resourceMan, Nothing) Then
            Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("tsAdmApplets.Resources", GetType(LocalizedStrings).Assembly)
            resourceMan = temp
        End If
        Return resourceMan
    End Function

    '''<summary>
    '''  Возвращает культуру, используемую при обращениях к ресурсам.
    '''</summary>
    Friend Shared Function GetCulture() As Global.System.Globalization.CultureInfo
        Return resourceCulture
    End Function

    '''<summary>
    '''  Задает культуру, используемую при обращениях к ресурсам.
    '''</summary>
    Friend Shared Sub SetCulture(ByVal value As Global.System.Globalization.CultureInfo)
        resourceCulture = value
    End Sub

    Friend Shared Function GetText01() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679204), resourceCulture)
    End Function

    Friend Shared Function GetText02() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679174), resourceCulture)
    End Function

    Friend Shared Function GetText03() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679136), resourceCulture)
    End Function

    Friend Shared Function GetText04() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679615), resourceCulture)
    End Function

    Friend Shared Function GetText05() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679575), resourceCulture)
    End Function

    Friend Shared Function GetText06() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679538), resourceCulture)
    End Function

    Friend Shared Function GetText07() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679517), resourceCulture)
    End Function

    Friend Shared Function GetText08() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679475), resourceCulture)
    End Function

    Friend Shared Function GetText09() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679449), resourceCulture)
    End Function

    Friend Shared Function GetText10() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679430), resourceCulture)
    End Function

    Friend Shared Function GetText11() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679393), resourceCulture)
    End Function

    Friend Shared Function GetText12() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237679373), resourceCulture)
    End Function

    Friend Shared Function GetText13() As String
        Return GetResourceManager().GetString(StringResolver.DecodeString(1237648105), resourceCulture)
    End Function
End Class
