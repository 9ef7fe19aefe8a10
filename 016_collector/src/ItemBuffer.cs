using System;
using System.Collections.Generic;

/// <summary>
/// Thread safe buffer of session records waiting to be processed
/// </summary>
public sealed class ItemBuffer
{
    /// <summary>
    /// Records currently held by the buffer
    /// </summary>
    private List<SessionRecord> items;

    /// <summary>
    /// Tells whether the buffer is in use
    /// </summary>
    public bool IsEnabled;

    /// <summary>
    /// Number of records after which the buffer is emptied
    /// </summary>
    private int maxSize;

    public ItemBuffer()
    {
        items = new List<SessionRecord>(100);
        SetMaxSize(10000000);
    }

    public int GetMaxSize()
    {
        return maxSize;
    }

    public void SetMaxSize(int value)
    {
        maxSize = value;
    }

    /// <summary>
    /// Adds a record; the held records are dropped once the maximum size is exceeded
    /// </summary>
    /// <param name="item">record to add</param>
    public void Enqueue(SessionRecord item)
    {
        lock (this)
        {
            items.Add(item);
            // Once the count passes the maximum, everything held is thrown away and not processed.
            // For example, with a maximum of 3, adding a fourth record empties the buffer.
            if (items.Count > GetMaxSize())
            {
                items = new List<SessionRecord>(100);
            }
        }
    }

    /// <summary>
    /// Takes all held records out of the buffer
    /// </summary>
    /// <returns>the held records, or null when the buffer is empty</returns>
    public List<SessionRecord> DequeueAll()
    {
        lock (this)
        {
            if (items.Count <= 0)
            {
                return null;
            }
            List<SessionRecord> current = items;
            // The held list is handed over whole and replaced, so the caller owns the returned
            // list without further locking.
            items = new List<SessionRecord>(100);
            return current;
        }
    }

    /// <summary>
    /// Copies the held records without removing them
    /// </summary>
    /// <returns>a copy of the held records, or null when the buffer is empty</returns>
    public List<SessionRecord> Snapshot()
    {
        List<SessionRecord> copy = null;
        // The count is read outside the lock, so a record added at the same moment may not be
        // seen.
        if (items.Count > 0)
        {
            lock (this)
            {
                copy = new List<SessionRecord>(items);
            }
        }
        return copy;
    }

    public int GetCount()
    {
        // The count is read without the lock and may already be stale when used.
        return items.Count;
    }
}
