using System;
using System.Collections.Generic;
using System.Net.NetworkInformation;


public sealed class RecordIndex
{
    SortedList<int, List<TransactionRecord>> records = new SortedList<int, List<TransactionRecord>>();
    // -----------------------/
    SortedList<int, string> names = new SortedList<int, string>();


    #region Accessors
    public int FindLatestSlot(int databaseLocation, int proto)
    {
        int result = 0;
        List<TransactionRecord> messages = null;
        SortedList<DateTime, int> msgs = new SortedList<DateTime, int>();
        if (records.TryGetValue(databaseLocation, out messages))
        {
            foreach (TransactionRecord m in messages)
                if (m.GetStatus() == proto)
                    msgs.Add(m.GetCreatedAt(), m.GetOrderId());
            if (msgs.Count > 0)
                result = msgs.Values[msgs.Count - 1];
        }

        return result;
    }
    // -----------------------/
    public string GetName(int server)
    {
        if (names.ContainsKey(server))
            return names[server];
        else
            return string.Empty;
    }
    // -----------------------/
    public bool GetFlag(int databaseLocation, int server)
    {
        if (records.ContainsKey(databaseLocation))
        {
            foreach (TransactionRecord msg in records[databaseLocation])
                if (msg.GetOrderId() == server)
                    return msg.GetIsActive();
        }

        return true;
    }
    // -----------------------/
    public List<TransactionRecord> GetRecords(int databaseLocation)
    {
        List<TransactionRecord> msgs = null;

        records.TryGetValue(databaseLocation, out msgs);

        return msgs;
    }
    #endregion
}
