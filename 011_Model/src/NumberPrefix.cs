using System;

/// <summary>
/// A number prefix rule of a compare profile: a number starting with Prefix gets ReplaceTo in its place.
/// </summary>
[Serializable()]
public class NumberPrefix
{
    private string m_Prefix;
    public string Prefix {
        get { return this.m_Prefix; }
        set { this.m_Prefix = value; }
    }

    private string m_ReplaceTo;
    public string ReplaceTo {
        get { return this.m_ReplaceTo; }
        set { this.m_ReplaceTo = value; }
    }
}
