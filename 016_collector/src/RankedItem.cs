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
            // Never returns -1: a smaller count compares as equal, and a null or wrong-typed
            // argument also gives 0.
            return comp1 > comp2.GetCount() ? 1 : 0;
        }
        catch
        {
            return 0;
        }
    }
}
