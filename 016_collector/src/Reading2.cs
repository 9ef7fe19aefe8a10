/*
 * Holds a kind, an inclusive range of unsigned 32-bit values printed as IP strings, a level and a
 * code, plus a comparer that orders ranges by width.
 */
using System;
using System.Collections.Generic;

internal sealed class Reading2
{
    public int Kind;
    public uint StartTime;
    public uint EndTime;
    public int Level;
    public int Code;

    public Reading2(int kind, uint startTime, uint endTime, int level, int code)
    {
        this.Kind = kind;
        this.StartTime = startTime;
        this.EndTime = endTime;
        this.Level = level;
        this.Code = code;
    }

    /// <summary>
    /// Both ends are included: with StartTime 10 and EndTime 20, both 10 and 20 are in range.
    /// </summary>
    public bool IsInRange(uint value)
    {
        return value >= this.StartTime && value <= this.EndTime;
    }

    public SignedPairBlock ToSummary()
    {
        return new SignedPairBlock(this.StartTime, this.Level, this.Code);
    }

    public override string ToString()
    {
        return string.Format("{0} {1} - {2}", this.Kind, NetworkByteHelper.UInt32ToIpString(this.StartTime), NetworkByteHelper.UInt32ToIpString(this.EndTime));
    }

    public sealed class ReadingDistanceComparer : IComparer<Reading2>
    {
        /// <summary>
        /// Narrower spans sort first, and equal spans fall back to StartTime. For example, 10–20
        /// (span 10) comes before 0–100 (span 100).
        /// </summary>
        int IComparer<Reading2>.Compare(Reading2 x, Reading2 y)
        {
            long xSpan = Math.Abs((long)(x.EndTime - x.StartTime));
            long ySpan = Math.Abs((long)(y.EndTime - y.StartTime));
            if (xSpan > ySpan)
                return 1;
            if (xSpan < ySpan)
                return -1;
            return x.StartTime.CompareTo(y.StartTime);
        }
    }
}
