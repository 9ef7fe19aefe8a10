/*
 * Holds a subscription's identifiers, its limit and a date window. IsActiveOn counts both ends of
 * the window as active, and kind is readable only through GetKind.
 */
using System;

public sealed class Subscription
{
    public int Id;
    public int Level;
    public DateTime StartDate;
    public DateTime EndDate;
    public long Limit;
    public int Rank;
    private int kind;

    public Subscription(int id, int rank, int level, int kind, DateTime startDate, DateTime endDate, long limit)
    {
        Id = id;
        Rank = rank;
        Level = level;
        StartDate = startDate;
        EndDate = endDate;
        Limit = limit;
        this.kind = kind;
    }

    public int GetKind()
    {
        return kind;
    }

    public bool IsActiveOn(DateTime date)
    {
        if (!(date >= StartDate))
        {
            return false;
        }
        return date <= EndDate;
    }
}
