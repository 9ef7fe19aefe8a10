using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

/// <summary>
/// Strongly typed access to the service's message texts
/// </summary>
[DebuggerNonUserCode]
[GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
internal sealed class MessageResources
{
    private static ResourceManager resourceManager;
    private static CultureInfo resourceCulture;

    internal MessageResources()
    {
    }

    internal static ResourceManager GetResourceManager()
    {
        if (object.ReferenceEquals(resourceManager, null))
        {
            ResourceManager manager = new ResourceManager(StringResolver.DecodeString(-1350753559), typeof(MessageResources).Assembly);
            resourceManager = manager;
        }
        return resourceManager;
    }

    internal static CultureInfo GetResourceCulture()
    {
        return resourceCulture;
    }

    internal static void SetResourceCulture(CultureInfo value)
    {
        resourceCulture = value;
    }

    internal static string GetMessageText01()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753594), resourceCulture);
    }

    internal static string GetMessageText02()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753744), resourceCulture);
    }

    internal static string GetMessageText03()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753759), resourceCulture);
    }

    internal static string GetMessageText04()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753780), resourceCulture);
    }

    internal static string GetMessageText05()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753671), resourceCulture);
    }

    internal static string GetMessageText06()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753692), resourceCulture);
    }

    internal static string GetMessageText07()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753711), resourceCulture);
    }

    internal static string GetMessageText08()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753861), resourceCulture);
    }

    internal static string GetMessageText09()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753895), resourceCulture);
    }

    internal static string GetMessageText10()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350753909), resourceCulture);
    }
}
