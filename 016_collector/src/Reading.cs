/*
 * Holds an integer, a 64-bit count and a float from its constructor, and only the integer can
 * change afterwards. GetCount returns source, GetStamp returns octets and GetWeight returns
 * percent.
 */
using System;

public sealed class Reading
{
    private Int32 m_source;
    private UInt64 m_octets;
    private float m_percent;
    public Reading(int source, UInt64 octets, float percent)
    {
        m_source = source;
        m_octets = octets;
        m_percent = percent;
    }
    public int GetCount()
    {
        return m_source;
    }
    public void SetCount(int value)
    {
        m_source = value;
    }
    public UInt64 GetStamp()
    {
        return m_octets;
    }
    public float GetWeight()
    {
        return m_percent;
    }
}
