/*
 * Holds a count and a ratio, where GetCount returns the octets field and GetRatio the price field.
 * Items compare by count alone, so the ratio plays no part in sorting.
 */
using System;

public sealed class RankedItem : IComparable
{
    private UInt64 octets;
    private double price;

    public RankedItem()
    {
    }

    public UInt64 GetCount()
    {
        return octets;
    }

    public void SetCount(UInt64 value)
    {
        octets = value;
    }

    public double GetRatio()
    {
        return price;
    }

    public void SetRatio(double value)
    {
        price = value;
    }

    public int CompareTo(object value)
    {
        try
        {
            UInt64 comp1 = this.GetCount();
            RankedItem comp2 = (RankedItem)value;
            // A null or wrong-typed argument gives 0.
            return comp1.CompareTo(comp2.GetCount());
        }
        catch
        {
            return 0;
        }
    }
}
