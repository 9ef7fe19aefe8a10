/*
 * Answers location and adapter queries with one stored procedure and caches each answer in memory.
 * The constructor prepares a single command with three inputs, two outputs and a return value, and
 * SetConnection must then supply the connection. FetchCount and FetchAmount fill one shared cache.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Collections;
using System.Collections.Generic;

public sealed class StatisticsStore
{
    SqlConnection sqlConnection;
    // Create the command object and setup the parameters. 
    SqlCommand sqlCommand = new SqlCommand();
    /// <summary>
    /// The cache is shared by both fetch methods and emptied by ClearCache.
    /// </summary>
    SortedList<string, StatsRecord> map = new SortedList<string, StatsRecord>();

    public StatisticsStore()
    {
        getSQLCommand();
    }

    public SqlConnection GetConnection()
    {
        return sqlConnection;
    }

    public void SetConnection(SqlConnection value)
    {
        // The command was prepared before any connection existed, so it needs the connection as
        // well.
        sqlCommand.Connection = value;
        sqlConnection = value;
    }

    /// <summary>
    /// Clears the cached results.
    /// </summary>
    public void ClearCache()
    {
        lock (map)
        {
            map.Clear();
        }
    }

    /// <summary>
    /// The cache key joins loc, adapter and iFrom, formatted twice with the same pattern; iTo is
    /// not part of it, so calls that differ only in iTo get the record cached first.
    /// </summary>
    public UInt64 FetchCount(int loc, int adapter, DateTime iFrom, DateTime iTo)
    {
        // Check the hash table first
        string key = loc + "-" + adapter + "-" + iFrom.ToString(StringResolver.DecodeString(-1350749134)) + "-" + iFrom.ToString(StringResolver.DecodeString(-1350749134));

        try
        {
            if (map.ContainsKey(key) == true)
            {
                return map[key].GetByteCount();
            }
            else
            {
                Int32 iTraffic = 0;
                UInt64 iOctets = 0;
                decimal mSummaryPrice = 0;

                sqlCommand.Parameters[StringResolver.DecodeString(-1350749552)].Value = loc;
                sqlCommand.Parameters[StringResolver.DecodeString(-1350749567)].Value = adapter;
                // Only the calendar day of iFrom is sent, set to one second past midnight.
                sqlCommand.Parameters[StringResolver.DecodeString(-1350749496)].Value = new SqlDateTime(iFrom.Year, iFrom.Month, iFrom.Day, 0, 0, 1);

                // Opens the connection on demand and leaves it open for later calls.
                if (sqlConnection.State != ConnectionState.Open)
                {
                    sqlConnection.Open();
                }
                sqlCommand.ExecuteNonQuery();

                object returnValue = sqlCommand.Parameters[StringResolver.DecodeString(-1350746712)].Value;
                // A missing return value ends the call with 0 and caches nothing, so the next
                // identical call queries the database again.
                if (returnValue != DBNull.Value && returnValue != null)
                    iTraffic = (Int32)returnValue;
                else
                    return 0;

                object octetsValue = sqlCommand.Parameters[StringResolver.DecodeString(-1350746728)].Value;
                // The BigInt output arrives as a signed long and is reinterpreted as unsigned; a
                // null output counts as zero and is still cached.
                if (octetsValue != DBNull.Value && octetsValue != null)
                    iOctets = (UInt64)(Int64)octetsValue;
                else
                    iOctets = 0;

                object priceValue = sqlCommand.Parameters[StringResolver.DecodeString(-1350746742)].Value;
                if (priceValue != DBNull.Value && priceValue != null)
                    mSummaryPrice = (decimal)priceValue;
                else
                    mSummaryPrice = 0;

                // The record keeps all three outputs, so a later FetchAmount with the same key is
                // served from the cache.
                map.Add(key, new StatsRecord(iTraffic, loc, adapter, mSummaryPrice, iFrom, iTo, iOctets));
                return iOctets;
            }

        }
        catch (Exception ex)
        {
            Logger.LogException(StringResolver.DecodeString(-1350746629), ex);
            throw (ex); // pass the data back on an error
        }
    }

    /// <summary>
    /// Uses the same cache and procedure as FetchCount, but sends the date as given, does not open
    /// the connection and casts the outputs without null checks. Any failure, a null output
    /// included, is swallowed and yields 0 without caching.
    /// </summary>
    public decimal FetchAmount(int loc, int adapter, DateTime iFrom, DateTime iTo)
    {
        try
        {
            // Check the hash table first
            string key = loc + "-" + adapter + "-" + iFrom.ToString(StringResolver.DecodeString(-1350749134)) + "-" + iFrom.ToString(StringResolver.DecodeString(-1350749134));

            if (map.ContainsKey(key) == true)
            {
                return map[key].GetCharge();
            }
            else
            {
                Int32 iTraffic = 0;
                UInt64 iOctets = 0;
                decimal mSummaryPrice = 0;

                sqlCommand.Parameters[StringResolver.DecodeString(-1350749552)].Value = loc;
                sqlCommand.Parameters[StringResolver.DecodeString(-1350749567)].Value = adapter;
                sqlCommand.Parameters[StringResolver.DecodeString(-1350749496)].Value = iFrom;

                sqlCommand.ExecuteNonQuery();
                iTraffic = (Int32)sqlCommand.Parameters[StringResolver.DecodeString(-1350746712)].Value;
                mSummaryPrice = (decimal)sqlCommand.Parameters[StringResolver.DecodeString(-1350746742)].Value;
                iOctets = (UInt64)(Int64)sqlCommand.Parameters[StringResolver.DecodeString(-1350746728)].Value;
                map.Add(key, new StatsRecord(iTraffic, loc, adapter, mSummaryPrice, iFrom, iTo, iOctets));
                return mSummaryPrice;
            }

        }
        catch
        {
        }

        return 0;
    }

    /// <summary>
    /// Exceptions while building are swallowed, so a failure leaves the command partly configured
    /// and gives the caller no sign of it.
    /// </summary>
    private SqlCommand getSQLCommand()
    {
        // Create the command object and setup the parameters. 
        try
        {
            sqlCommand.CommandText = StringResolver.DecodeString(-1350746659);
            sqlCommand.CommandType = System.Data.CommandType.StoredProcedure;
            sqlCommand.Connection = sqlConnection;
            sqlCommand.Parameters.Add(new SqlParameter(StringResolver.DecodeString(-1350749552), SqlDbType.Int));  // loccode
            sqlCommand.Parameters.Add(new SqlParameter(StringResolver.DecodeString(-1350749567), SqlDbType.Int)); // interface id
            sqlCommand.Parameters.Add(new SqlParameter(StringResolver.DecodeString(-1350749496), SqlDbType.DateTime));
            sqlCommand.Parameters.Add(new SqlParameter(StringResolver.DecodeString(-1350746728), SqlDbType.BigInt));
            sqlCommand.Parameters[StringResolver.DecodeString(-1350746728)].Direction = ParameterDirection.Output;
            sqlCommand.Parameters.Add(new SqlParameter(StringResolver.DecodeString(-1350746742), SqlDbType.Money));
            sqlCommand.Parameters[StringResolver.DecodeString(-1350746742)].Direction = ParameterDirection.Output;
            sqlCommand.Parameters.Add(new SqlParameter(StringResolver.DecodeString(-1350746712), SqlDbType.Int));
            sqlCommand.Parameters[StringResolver.DecodeString(-1350746712)].Direction = ParameterDirection.ReturnValue;
        }
        catch
        { }

        return sqlCommand;
    }
}
