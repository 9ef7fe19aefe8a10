using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

/// <summary>
/// Strongly typed access to the service's error texts
/// </summary>
[DebuggerNonUserCode]
[GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
internal sealed class ErrorResources
{
    private static ResourceManager resourceManager;
    private static CultureInfo resourceCulture;

    internal ErrorResources()
    {
    }

    internal static ResourceManager GetResourceManager()
    {
        if (object.ReferenceEquals(resourceManager, null))
        {
            ResourceManager manager = new ResourceManager(StringResolver.DecodeString(-1350751170), typeof(ErrorResources).Assembly);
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

    internal static string GetErrorText01()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751208), resourceCulture);
    }

    internal static string GetErrorText02()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751232), resourceCulture);
    }

    internal static string GetErrorText03()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751131), resourceCulture);
    }

    internal static string GetErrorText04()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751165), resourceCulture);
    }

    internal static string GetErrorText05()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751318), resourceCulture);
    }

    internal static string GetErrorText06()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751341), resourceCulture);
    }

    internal static string GetErrorText07()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751238), resourceCulture);
    }

    internal static string GetErrorText08()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751268), resourceCulture);
    }

    internal static string GetErrorText09()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751277), resourceCulture);
    }

    internal static string GetErrorText10()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751295), resourceCulture);
    }

    internal static string GetErrorText11()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751438), resourceCulture);
    }

    internal static string GetErrorText12()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751465), resourceCulture);
    }

    internal static string GetErrorText13()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751486), resourceCulture);
    }

    internal static string GetErrorText14()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751388), resourceCulture);
    }

    internal static string GetErrorText15()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751409), resourceCulture);
    }

    internal static string GetErrorText16()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751563), resourceCulture);
    }

    internal static string GetErrorText17()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751577), resourceCulture);
    }

    internal static string GetErrorText18()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751597), resourceCulture);
    }

    internal static string GetErrorText19()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751496), resourceCulture);
    }

    internal static string GetErrorText20()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751521), resourceCulture);
    }

    internal static string GetErrorText21()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751548), resourceCulture);
    }

    internal static string GetErrorText22()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751694), resourceCulture);
    }

    internal static string GetErrorText23()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751725), resourceCulture);
    }

    internal static string GetErrorText24()
    {
        return GetResourceManager().GetString(StringResolver.DecodeString(-1350751628), resourceCulture);
    }
}
