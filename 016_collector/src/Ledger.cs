/*
 * Keeps Measurement records read from the udf_GetCurrency function and uses them to scale an
 * amount by the newest matching value. LoadRecords refills the list from the database, AddRecord
 * and ClearRecords edit it directly, and ComputeRate checks it against the stored version number.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;

public sealed class Ledger
{
    private List<Measurement> records = new List<Measurement>();
    private int version = 1;
    private SortedList<DateTime, decimal> matches = new SortedList<DateTime, decimal>();

    public int GetVersion()
    {
        return this.version;
    }

    public void SetVersion(int value)
    {
        this.version = value;
    }

    /// <summary>
    /// Returns an empty string on success, or the exception message and stack trace on failure. The
    /// list is cleared first, so a failed read can leave it partly filled.
    /// </summary>
    public string LoadRecords(SqlConnection connection)
    {
        SqlDataReader reader = null;
        string query = "SELECT TimeCreated,Version,UrgencyLevel,IP, ZmienKursuUrgency FROM udf_GetCurrency() ORDER BY TimeCreated ASC";
        try
        {
            this.records.Clear();
            reader = new SqlCommand(query, connection) { CommandType = CommandType.Text }.ExecuteReader();
            while (reader.Read())
                this.records.Add(new Measurement(reader.GetDateTime(0), reader.GetInt32(1), reader.GetDecimal(2), reader.GetInt32(3)));
            reader.Close();
        }
        catch (Exception ex)
        {
            if (reader != null)
                reader.Close();
            return ex.Message + "/n" + ex.StackTrace;
        }
        return string.Empty;
    }

    public void AddRecord(Measurement record)
    {
        this.records.Add(record);
    }

    public void ClearRecords()
    {
        this.records.Clear();
    }

    /// <summary>
    /// Returns amount unchanged when sequence equals the current version, when amount is zero or
    /// negative, when no record matches, or when an exception occurs.
    /// </summary>
    public decimal ComputeRate(DateTime date, int sequence, decimal amount)
    {
        decimal result = amount;
        try
        {
            int currentVersion = this.version;
            if (currentVersion != sequence && amount > new Decimal(0))
            {
                foreach (Measurement record in this.records)
                {
                    // The sorted list keeps one value per timestamp, so its last entry is the
                    // newest match not later than date. For example, amount 100 with matches of
                    // 4.20 and, two days later, 4.30 gives 430.
                    if (record.GetTimestamp() <= date && record.GetSequence() == sequence && record.GetQuality() == this.version)
                        this.matches[record.GetTimestamp()] = record.GetValue();
                }
                if (this.matches.Count > 0)
                {
                    result *= this.matches.Values[this.matches.Count - 1];
                    // Cleared so the next call starts from an empty shared list.
                    this.matches.Clear();
                }
            }
        }
        catch (Exception ex)
        {
            string message = ex.Message;
        }
        return result;
    }
}
