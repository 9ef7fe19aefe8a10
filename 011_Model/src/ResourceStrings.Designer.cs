using System.CodeDom.Compiler;
using System.Diagnostics;
using System.Globalization;
using System.Resources;

[DebuggerNonUserCode]
[GeneratedCode("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0")]
internal sealed class ResourceStrings
{
    private static ResourceManager resourceMan;
    private static CultureInfo resourceCulture;

    internal static ResourceManager Manager()
    {
        if (object.ReferenceEquals(resourceMan, null))
        {
            ResourceManager temp = new ResourceManager("TsCompare.Properties.Main", typeof(ResourceStrings).Assembly);
            resourceMan = temp;
        }
        return resourceMan;
    }

    internal static CultureInfo Culture()
    {
        return resourceCulture;
    }

    internal static void SetCulture(CultureInfo value)
    {
        resourceCulture = value;
    }

    internal static string DurationDefaultFormat()
    {
        return Manager().GetString("enumDurationFormat_Default", resourceCulture);
    }

    internal static string DurationMinutesCountFormat()
    {
        return Manager().GetString("enumDurationFormat_MinutesCount", resourceCulture);
    }

    internal static string DurationSecondsCountFormat()
    {
        return Manager().GetString("enumDurationFormat_SecondsCount", resourceCulture);
    }

    internal static string DurationStandardFormat()
    {
        return Manager().GetString("enumDurationFormat_Standard", resourceCulture);
    }

    internal static string TimeDefaultFormat()
    {
        return Manager().GetString("enumTimeFormat_Default", resourceCulture);
    }

    internal static string TimeNoDelimitersFormat()
    {
        return Manager().GetString("enumTimeFormat_NoDelimiters", resourceCulture);
    }

    internal static string TimeSeparateColumnsFormat()
    {
        return Manager().GetString("enumTimeFormat_SeparateColumns", resourceCulture);
    }

    internal static string TimeStandardFormat()
    {
        return Manager().GetString("enumTimeFormat_Standard", resourceCulture);
    }

    internal static string HeaderCallDateTime()
    {
        return Manager().GetString("HeaderObneren_CallDateTime", resourceCulture);
    }

    internal static string HeaderCallDuration()
    {
        return Manager().GetString("HeaderObneren_CallDuration", resourceCulture);
    }

    internal static string HeaderCost()
    {
        return Manager().GetString("HeaderObneren_Cost", resourceCulture);
    }

    internal static string HeaderDialNumber()
    {
        return Manager().GetString("HeaderObneren_Dialnumber", resourceCulture);
    }

    internal static string HeaderFromAbonent()
    {
        return Manager().GetString("HeaderObneren_FromAbonent", resourceCulture);
    }

    internal static string HeaderNumberA()
    {
        return Manager().GetString("HeaderObneren_NumberA", resourceCulture);
    }

    internal static string HeaderNumberB()
    {
        return Manager().GetString("HeaderObneren_NumberB", resourceCulture);
    }

    internal static string HeaderOriginator()
    {
        return Manager().GetString("HeaderObneren_Originator", resourceCulture);
    }

    internal static string HeaderTariff()
    {
        return Manager().GetString("HeaderObneren_Tarif", resourceCulture);
    }

    internal static string HeaderTerminator()
    {
        return Manager().GetString("HeaderObneren_Terminator", resourceCulture);
    }
}
