/*
 * Reads filter rules from the database through a stored procedure and groups them by filter id in
 * a sorted list. LoadRules needs an already open connection and rebuilds the whole list. GetRules
 * only reads it.
 */
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;

public sealed class RuleRepository
{
    SortedList<int, List<PacketOptions>> m_List = new SortedList<int, List<PacketOptions>>();

    public RuleRepository()
    {
    }

    /// <summary>
    /// Загрузка правил из БД
    /// </summary>
    /// <param name="connection">соединение открыто</param>
    public int LoadRules(SqlConnection connection)
    {
        SqlDataReader reader = null;
        string query = "sp_ts_flow_collector_get_filters";
        int filterID = 0;
        List<PacketOptions> list = null;
        PacketOptions options = null;

        try
        {
            // The list is cleared before the query runs, so a failed load leaves it empty or
            // partly filled. The return value 1 is the only sign of that failure, and 0 means
            // success.
            m_List.Clear();
            SqlCommand cmd = new SqlCommand(query, connection);
            cmd.CommandType = CommandType.StoredProcedure;
            reader = cmd.ExecuteReader();

            while (reader.Read())
            {
                // Columns are read by position: the id, three bytes, then a decimal. Rows sharing
                // an id end up in one list; for example, two rows with id 5 give key 5 a list of
                // two entries.
                filterID = reader.GetInt32(0);
                options = new PacketOptions(filterID, reader.GetByte(1), reader.GetByte(2), reader.GetByte(3), reader.GetDecimal(4));

                if (m_List.TryGetValue(filterID, out list))
                {
                    list.Add(options);
                }
                else
                {
                    list = new List<PacketOptions>();
                    list.Add(options);
                    m_List.Add(filterID, list);
                }
            }
            reader.Close();
        }
        catch
        {
            if (reader != null)
            {
                reader.Close();
            }
            return 1;
        }
        return 0;
    }

    public List<PacketOptions> GetRules(int id)
    {
        // Returns null when no rule was loaded for the id.
        List<PacketOptions> rules = null;
        m_List.TryGetValue(id, out rules);
        return rules;
    }
}
