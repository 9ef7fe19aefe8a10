/// <summary>How the date column of a compare profile is stored.</summary>
public enum enumDateFormat
{
    DateTime,
    Date,
    Auto
}

/// <summary>How the time of a call is stored: with the date, as text without delimiters, or in hour/minute/second columns.</summary>
public enum enumTimeFormat
{
    Auto,
    NoDelimiters,
    SeparateColumns
}

/// <summary>How the duration column is stored: detected, a count of seconds, or a time value.</summary>
public enum enumDurationFormat
{
    Auto,
    SecondsCount,
    Standard
}

/// <summary>The reader CallsImporter uses for a file.</summary>
internal enum FileKind
{
    Excel,
    Delimited,
    DBase,
    FixedWidth
}

internal sealed partial class CallsExporter
{
    public enum ExportMode
    {
        Html
    }

    private enum RowStatus
    {
        Matched,
        Different,
        NotFound
    }
}

public partial class LocalizedEnumConverter
{
    /// <summary>Enum values by their localized text, for one culture.</summary>
    private sealed class NameLookup : System.Collections.Generic.Dictionary<string, object>
    {
    }
}
