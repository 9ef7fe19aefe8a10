/*
 * Caches the rows of one stored procedure, grouped in lists by each record's quantity value, plus
 * a map from order id to customer name. LoadRecords must run before the accessors, which only read
 * these two lists.
 */
using System;
using System.Collections.Generic;
using System.Net.NetworkInformation;
using System.Data;
using System.Data.SqlClient;


public sealed class RecordIndex
{
    /// <summary>
    /// Keyed by TransactionRecord.GetQuantity(); each list keeps rows in reader order.
    /// </summary>
    SortedList<int, List<TransactionRecord>> records = new SortedList<int, List<TransactionRecord>>();
    // -----------------------/
    SortedList<int, string> names = new SortedList<int, string>();


    /// <summary>
    /// Loads the flow messages per location and the server names by message id; returns 0 on
    /// success and 1 on any error, like the other loaders.
    /// </summary>
    public int LoadRecords(SqlConnection connection)
    {
        SqlDataReader reader = null;
        List<TransactionRecord> list = null;
        try
        {
            // Both lists are emptied first, so a failed load leaves them empty or holding only the
            // rows read before the error.
            records.Clear();
            names.Clear();
            SqlCommand cmd = new SqlCommand("sp_ts_flow_collector_get_messages", connection);
            cmd.CommandType = CommandType.StoredProcedure;
            reader = cmd.ExecuteReader();
            while (reader.Read())
            {
                // Columns are read by position 0 to 7. A NULL or differently typed column throws,
                // and the load returns 1.
                TransactionRecord record = new TransactionRecord(reader.GetInt32(0), reader.GetInt32(1), reader.GetInt32(2), reader.GetDateTime(3),
                    reader.GetInt32(4), reader.GetDecimal(5), reader.GetString(6), reader.GetBoolean(7));
                if (!records.TryGetValue(record.GetQuantity(), out list))
                {
                    list = new List<TransactionRecord>();
                    records.Add(record.GetQuantity(), list);
                }
                list.Add(record);
                // A later row with the same order id overwrites the name.
                names[record.GetOrderId()] = record.GetCustomerName();
            }
            reader.Close();
            return 0;
        }
        catch
        {
            if (reader != null)
                reader.Close();
            return 1;
        }
    }
    // -----------------------/
    #region Accessors
    public int FindLatestSlot(int databaseLocation, int proto)
    {
        int result = 0;
        List<TransactionRecord> messages = null;
        SortedList<DateTime, int> msgs = new SortedList<DateTime, int>();
        // Among messages whose status equals proto, the newest creation time wins. With (10:00, id
        // 7) and (11:00, id 9), 9 is returned. Equal times keep the later row; no match gives 0.
        if (records.TryGetValue(databaseLocation, out messages))
        {
            foreach (TransactionRecord m in messages)
                if (m.GetStatus() == proto)
                    msgs[m.GetCreatedAt()] = m.GetOrderId();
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
            // The first message with this order id decides; an unknown location or id yields true.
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

        // Null when the location has no list.
        records.TryGetValue(databaseLocation, out msgs);

        return msgs;
    }
    #endregion
}
