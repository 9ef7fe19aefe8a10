/*
 * Buffers network flow records in an in-memory DataTable and bulk-copies them to RawNetFlows,
 * caching database ids for IP addresses and application ports. AddRecord registers a flow's
 * addresses and port, then appends a row under a lock on the instance. FlushBuffer swaps in an
 * empty table and copies the filled one on a pool thread. Flushes happen when the batch size is
 * reached and on each flush-timer tick, while a second timer runs database maintenance hourly.
 */
using Ionic.Zlib;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Threading;
using System.Timers;

public sealed partial class SyncManager
{
    private DataTable table;
    private string connectionString;
    private Dictionary<uint, int> ipIds = new Dictionary<uint, int>();
    private Dictionary<IndexedCountBlock, bool> appPorts = new Dictionary<IndexedCountBlock, bool>();
    private System.Threading.Timer maintenanceTimer;
    private System.Timers.Timer flushTimer;
    private int batchSize;
    private int maxCount;
    private int intervalMs;

    /// <summary>
    /// The interval must be set before StartTimers, because the flush timer reads it only once,
    /// when created; later SetIntervalMs calls do not change a running timer. With the default max
    /// count of int.MaxValue, every application port gets registered.
    /// </summary>
    public SyncManager(string connection)
    {
        this.connectionString = connection;
        this.SetBatchSize(200);
        this.SetMaxCount(int.MaxValue);
        this.SetIntervalMs(20000);
        this.InitializeTable();
        this.StartTimers();
    }

    public int GetBatchSize()
    {
        return this.batchSize;
    }

    public void SetBatchSize(int value)
    {
        this.batchSize = value;
    }

    public int GetMaxCount()
    {
        return this.maxCount;
    }

    public void SetMaxCount(int value)
    {
        this.maxCount = value;
    }

    public int GetIntervalMs()
    {
        return this.intervalMs;
    }

    public void SetIntervalMs(int value)
    {
        this.intervalMs = value;
    }

    private void InitializeTable()
    {
        // Column order must match RawNetFlows, because SqlBulkCopy without column mappings pairs
        // columns by position. Each flush calls this again to start a fresh buffer.
        this.table = new DataTable();
        try
        {
            DataColumnCollection columns = this.table.Columns;
            columns.Add(new DataColumn("Id", typeof(System.Data.SqlTypes.SqlGuid)));
            columns.Add(new DataColumn("IP"));
            columns.Add(new DataColumn("Od"));
            columns.Add(new DataColumn("Do"));
            columns.Add(new DataColumn("Delta"));
            columns.Add(new DataColumn("SrcPort", typeof(ushort)));
            columns.Add(new DataColumn("DstPort", typeof(ushort)));
            columns.Add(new DataColumn("SrcIP"));
            columns.Add(new DataColumn("DstIP"));
            columns.Add(new DataColumn("SrcOctet", typeof(System.Data.SqlTypes.SqlInt64)));
            columns.Add(new DataColumn("DstOctet", typeof(System.Data.SqlTypes.SqlInt64)));
            columns.Add(new DataColumn("SrcPkt"));
            columns.Add(new DataColumn("DstPkt"));
            columns.Add(new DataColumn("Application"));
            columns.Add(new DataColumn("IsPrivate", typeof(System.Data.SqlTypes.SqlBoolean)));
            columns.Add(new DataColumn("IsPreCalc", typeof(System.Data.SqlTypes.SqlBoolean)));
            columns.Add(new DataColumn("FlowSize", typeof(System.Data.SqlTypes.SqlInt32)));
            columns.Add(new DataColumn("Proto", typeof(System.Data.SqlTypes.SqlInt32)));
            columns.Add(new DataColumn("ProtoName"));
            columns.Add(new DataColumn("Country"));
            columns.Add(new DataColumn("IPOwner"));
        }
        catch (Exception ex)
        {
            throw new Exception("Inicjalizacja tabeli wirtualnej: " + ex.Message);
        }
    }

    private void StartTimers()
    {
        // Maintenance runs at once and then every 3,600,000 ms (one hour). The flush timer raises
        // Elapsed on a pool thread at each interval.
        this.maintenanceTimer = new System.Threading.Timer(new TimerCallback(this.RunMaintenance), null, 0, 3600000);
        this.flushTimer = new System.Timers.Timer((double)this.GetIntervalMs());
        this.flushTimer.Elapsed += new ElapsedEventHandler(this.OnFlushTimerElapsed);
        this.flushTimer.Start();
    }

    /// <summary>
    /// Calls FlushBuffer once per tick, so rows reach the database even when fewer than batchSize
    /// have arrived.
    /// </summary>
    private void OnFlushTimerElapsed(object sender, ElapsedEventArgs e)
    {
        for (; ; )
        {
            this.FlushBuffer();
            break;
        }
    }

    /// <summary>
    /// Runs the partition cleanup procedure with the current time. Only if its scalar result parses
    /// as true does it run the maintenance procedure, with a 1200-second timeout. A result other
    /// than True or False makes bool.Parse throw, and that is logged like any database error.
    /// </summary>
    private void RunMaintenance(object state)
    {
        using (SqlConnection connection = new SqlConnection(this.connectionString))
        {
            try
            {
                Logger.LogDebug("Otwierania bazy danych");
                connection.Open();
                SqlCommand command = StoredProcedureFactory.CreateStoredProcedureCommand(connection, "usp_DeleteOldPartitions_SC", true);
                command.Parameters["@oldestPartitionDT"].Value = new SqlDateTime(DateTime.Now);
                object result = command.ExecuteScalar();
                if (result != null && bool.Parse(result.ToString()))
                {
                    Logger.LogDebug("Wykonywanie procedury składowanej [usp_MaintenanceDBSC_V2]");
                    command = new SqlCommand("usp_MaintenanceDBSC_V2", connection);
                    command.CommandType = CommandType.StoredProcedure;
                    command.CommandTimeout = 1200;
                    command.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                Logger.LogCaught(ex);
            }
            Logger.LogDebug("Zamykanie bazy danych");
        }
    }

    /// <summary>
    /// Runs on a pool thread. Null or empty tables, such as one from a timer tick with no new rows,
    /// are skipped. On failure the exception is logged and the batch is not written again.
    /// </summary>
    private void BulkCopyTable(object state)
    {
        DataTable data = (DataTable)state;
        if (data != null &&
            data.Rows.Count > 0)
        {
            try
            {
                using (SqlConnection connection = new SqlConnection(this.connectionString))
                {
                    connection.Open();
                    SqlBulkCopy bulkCopy;
                    using (bulkCopy = new SqlBulkCopy(connection)
                    { DestinationTableName = "RawNetFlows" })
                    {
                        bulkCopy.WriteToServer(data);
                        bulkCopy.Close();
                    }
                    Logger.LogDebugFormat<int>("Skopiowano paczkę z pamięci do router, rozmiar paczki: {0}", data.Rows.Count);
                }
            }
            catch (Exception ex)
            {
                Logger.LogCaught(ex);
            }
        }
    }

    /// <summary>
    /// Returns true if the address already has a cached id or is registered now; the id is read
    /// from the command's first parameter after the procedure runs. On error it logs and returns
    /// false and caches nothing, so a later call tries again.
    /// </summary>
    private bool EnsureIpRegistered(uint address)
    {
        try
        {
            if (!this.ipIds.ContainsKey(address))
            {
                using (SqlConnection connection = new SqlConnection(this.connectionString))
                {
                    connection.Open();
                    SqlCommand command = StoredProcedureFactory.CreateStoredProcedureCommand(connection, "usp_IPNMSB2_SET_IPv4_SC", true);
                    command.Parameters["@starts"].Value = address;
                    command.Parameters["@startsStr"].Value = NetworkByteHelper.UInt32ToIpString(address);
                    command.Parameters["@ipidentifier"].Value = 1;
                    command.ExecuteNonQuery();
                    this.ipIds.Add(address, (int)command.Parameters[0].Value);
                }
            }
            return true;
        }
        catch (Exception ex)
        {
            Logger.LogCaught(ex);
            return false;
        }
    }

    private void EnsureAppPort(int portType, uint port)
    {
        // Ports are keyed by port number and port type together, so the same number under two
        // types is registered twice.
        IndexedCountBlock key = new IndexedCountBlock();
        key.Index = port;
        key.Count = portType;
        try
        {
            if (!this.appPorts.ContainsKey(key))
            {
                using (SqlConnection connection = new SqlConnection(this.connectionString))
                {
                    connection.Open();
                    SqlCommand command = StoredProcedureFactory.CreateStoredProcedureCommand(connection, "usp_AppPorts_INSERT_SC", true);
                    command.Parameters["@porttype"].Value = portType;
                    SqlParameter nameParameter = command.Parameters["@portnazwa"];
                    nameParameter.Value = "App_Port_" + portType + "_" + NetworkByteHelper.UInt32ToIpString(port) + "_";
                    command.Parameters["@starts"].Value = port;
                    command.ExecuteNonQuery();
                    // Cached only after the insert succeeds; a failed insert is logged and retried
                    // on the next record with this key.
                    this.appPorts.Add(key, true);
                }
            }
        }
        catch (Exception ex)
        {
            Logger.LogCaught(ex);
        }
    }

    /// <summary>
    /// Adds one flow as a RawNetFlows row; both addresses are registered first, and a record whose
    /// address cannot be registered is dropped. A full batch is handed to the bulk copy at once.
    /// </summary>
    public void AddRecord(SessionRecord record)
    {
        // Registration runs before the lock, so its database calls do not block other writers to
        // the table. The id lookups below rely on both addresses being cached by now.
        if (!this.EnsureIpRegistered(record.ClientAddress) || !this.EnsureIpRegistered(record.ServerAddress))
            return;

        int proto = record.GetDirection();
        uint appPort = record.GetRemotePort();
        // knownApp is false only for a port not yet cached once the cache holds more than maxCount
        // entries. Such rows keep a null Application.
        bool knownApp = !this.IsAppPortLimitReached(proto, appPort);
        if (knownApp)
            this.EnsureAppPort(proto, appPort);

        uint duration = record.CalculateDuration();
        lock (this)
        {
            DataRow row = this.table.NewRow();
            row["Id"] = new SqlGuid(Guid.NewGuid());
            row["IP"] = record.GetServerName();
            row["Od"] = record.GetTimestamp();
            // Do is Od plus the duration in seconds; for example, 12:00:00 plus 90 gives 12:01:30.
            row["Do"] = record.GetTimestamp().AddSeconds(duration);
            row["Delta"] = duration;
            row["SrcPort"] = record.GetLocalPort();
            row["DstPort"] = record.GetRemotePort();
            row["SrcIP"] = this.ipIds[record.ClientAddress];
            row["DstIP"] = this.ipIds[record.ServerAddress];
            row["SrcOctet"] = new SqlInt64((long)record.SentBytes);
            row["DstOctet"] = new SqlInt64((long)record.ReceivedBytes);
            row["SrcPkt"] = record.Reserved;
            row["DstPkt"] = record.ProtocolNumber;
            if (knownApp)
                row["Application"] = appPort;
            row["IsPreCalc"] = SqlBoolean.False;
            row["FlowSize"] = new SqlInt32((int)(record.SentBytes + record.ReceivedBytes));
            row["Proto"] = new SqlInt32(proto);
            this.table.Rows.Add(row);

            // FlushBuffer takes lock(this) again, and Monitor locks are re-entrant, so this call
            // inside the lock does not deadlock. With the default batch size of 200, the 200th row
            // triggers the flush.
            if (this.table.Rows.Count >= this.GetBatchSize())
                this.FlushBuffer();
        }
    }

    /// <summary>
    /// Swaps in an empty table and bulk-copies the filled one on a pool thread.
    /// </summary>
    public void FlushBuffer()
    {
        DataTable filled;
        lock (this)
        {
            // The swap happens under the same lock as AddRecord, so rows are never added to a
            // table that is being copied.
            filled = this.table;
            this.InitializeTable();
        }
        ThreadPool.QueueUserWorkItem(new WaitCallback(this.BulkCopyTable), filled);
    }

    private bool IsAppPortLimitReached(int portType, uint port)
    {
        IndexedCountBlock key = new IndexedCountBlock();
        key.Index = port;
        key.Count = portType;
        // Cached ports are never limited. For example, with maxCount 2 and three cached keys, a
        // new key returns true while a cached one returns false.
        return !this.appPorts.ContainsKey(key) && this.appPorts.Count > this.GetMaxCount();
    }
}
