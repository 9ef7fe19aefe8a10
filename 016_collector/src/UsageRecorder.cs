/*
 * Turns usage reports into monthly byte totals and money charges and writes them to an hourly log.
 * Start loads the lookup caches over the shared connection, then starts two timers. RecordUsage
 * resolves each report to a key and seeds its month total from the statistics store. It prices the
 * new bytes through ComputeRate and the bucket builder, then adds to the key's charge and pending
 * bytes. The flush timer writes charges above 0.01 on a background thread; the check timer writes
 * leftover pending bytes with a zero charge.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Threading;
using System.Timers;


public sealed partial class UsageRecorder
{
    /// <summary>
    /// One connection shared by the loaders, RecordUsage and the hour log; IsConnectionOpen reopens
    /// it on demand.
    /// </summary>
    SqlConnection dbConnection;
    string dbConnectionString = string.Empty;
    SqlCommand command = new SqlCommand("");
    /// <summary>
    /// Built by PrepareHourLogCommand and reused for every write with new parameter values, which
    /// is why WriteHourLog holds syncRoot around it.
    /// </summary>
    SqlCommand hourLogCommand;
    /// <summary>
    /// Per usage key: the month's byte total, seeded from the statistics store, and the bytes not
    /// yet written to the hour log.
    /// </summary>
    SortedList<string, TransferStats> transferStats = new SortedList<string, TransferStats>();
    /// <summary>
    /// Per usage key: the charge accumulated since the last flush. Every access here locks the list
    /// itself.
    /// </summary>
    SortedList<string, decimal> pendingCharges = new SortedList<string, decimal>();
    private static object staticLock = new Object();
    object syncRoot = new Object();
    List<LineItem> lineItems = new List<LineItem>();

    RecordCache recordCache = new RecordCache();
    RecordIndex recordIndex = new RecordIndex();
    ServiceCatalog serviceCatalog = new ServiceCatalog();
    RateCache rateCache = new RateCache();
    StatisticsStore statisticsStore = new StatisticsStore();
    ProtocolMap protocolMap = new ProtocolMap();
    BucketBuilder bucketBuilder = new BucketBuilder();
    DayTypeCalendar dayTypeCalendar = new DayTypeCalendar();
    RuleRepository ruleRepository = new RuleRepository();
    Ledger ledger = new Ledger();

    #region Timers
    /// <summary>
    /// Both timers default to 5000 ms until the setters change them. System.Timers.Timer raises
    /// Elapsed on a thread-pool thread, concurrently with RecordUsage.
    /// </summary>
    System.Timers.Timer flushTimer = new System.Timers.Timer(5000); // Database updates.
    System.Timers.Timer checkTimer = new System.Timers.Timer(5000);
    #endregion

    #region Accessors
    public SqlConnection GetConnection()
    {
        return dbConnection;
    }
    // -----------------------/
    public void SetConnection(SqlConnection connection)
    {
        this.dbConnection = connection;
        // The command is rebuilt so it points at the new connection.
        PrepareHourLogCommand(dbConnection);
    }
    // -----------------------/
    public string GetConnectionString()
    {
        return this.dbConnectionString;
    }
    // -----------------------/
    public void SetConnectionString(string connectionString)
    {
        this.dbConnectionString = connectionString;
        // Creates a new unopened connection. The hour-log command is bound to it when Start calls
        // PrepareHourLogCommand.
        dbConnection = new SqlConnection();
        dbConnection.ConnectionString = dbConnectionString;
    }
    // -----------------------/
    public void SetFlushInterval(double databaseUpdateInterval)
    {
        flushTimer.Interval = databaseUpdateInterval;
    }
    // -----------------------/
    public void SetCheckInterval(double checkInterval)
    {
        checkTimer.Interval = checkInterval;
    }
    #endregion
    // -----------------------/
    #region Methods
    public string Start()
    {
        try
        {
            // The result is ignored here; a failure is logged inside.
            IsConnectionOpen();

            #region Clear Server List
            // Each loader signals failure with a non-zero return. The first failure throws, skips
            // the remaining loads and the timers, and becomes Start's return value.
            if (recordCache.LoadRecords(dbConnection) > 0)
                throw new Exception("Clearing object server list (xb) in database failed.");
            #endregion
            #region Clear Flow Messages
            if (recordIndex.LoadRecords(dbConnection) > 0)
                throw new Exception("Clearing object flow count list (xa) in database failed.");
            #endregion
            #region Clear NEs
            if (serviceCatalog.LoadServices(dbConnection) > 0)
                throw new Exception("Clearing object NE count list (y) in database failed.");
            #endregion
            #region Clear Instances
            if (rateCache.LoadEntries(dbConnection) > 0)
                throw new Exception("Clearing object instance count list (o) in database failed.");
            #endregion
            #region Clear Billing and Extra Types
            if (protocolMap.LoadMappings(dbConnection) > 0)
                throw new Exception("Clearing object extra data list (ad) in database failed.");
            #endregion
            #region Clear Streams
            if (bucketBuilder.LoadSamples(dbConnection) > 0)
                throw new Exception("Clearing object stream count list (au) in database failed.");
            #endregion
            #region Clear Licenses
            if (dayTypeCalendar.LoadFromDatabase(dbConnection) > 0)
                throw new Exception("Clearing object license count list (ab) in database failed.");
            #endregion
            #region Clear Markups
            if (ruleRepository.LoadRules(dbConnection) > 0)
                throw new Exception("Clearing object markup list (db) in database failed.");
            #endregion
            #region Clear Site Storage and UCSpace Database
            string tmp_loadError = ledger.LoadRecords(dbConnection);
            if (tmp_loadError != string.Empty)
                throw new Exception(@"Trying to connect to site storage and ucspace databases failed: " + tmp_loadError);
            #endregion

            statisticsStore.SetConnection(dbConnection);


            #region Start Timers 
            // Binds the shared command to the current connection before any timer can call
            // WriteHourLog.
            PrepareHourLogCommand(dbConnection);

            flushTimer.Elapsed += new System.Timers.ElapsedEventHandler(OnFlushTimerElapsed);
            flushTimer.Start();

            // Each check tick writes pending bytes with a zero charge, but only when the
            // connection can be opened.
            checkTimer.Elapsed += new System.Timers.ElapsedEventHandler(
                delegate(object sender, System.Timers.ElapsedEventArgs e)
                {
                    if (IsConnectionOpen())
                        WriteStatistics(null);
                });
            checkTimer.Start();
            #endregion
        }
        catch (System.Exception ex)
        {
            // An empty string means success; any other value is the failure message.
            return ex.Message;
        }

        return string.Empty;
    }
    // -----------------------/
    private void OnFlushTimerElapsed(object sourceOfEvent, System.Timers.ElapsedEventArgs e)
    {
        SortedList<string, decimal> tmp_y = new SortedList<string, decimal>();

        if (IsConnectionOpen())
        {
            // Charges above 0.01 are copied and zeroed under the lock, while smaller ones keep
            // accumulating. For example, 0.008 stays, and after another 0.005 the 0.013 is
            // flushed. Setting an existing key's value leaves Count and order unchanged, so the
            // indexed loop stays valid.
            lock (pendingCharges)
            {
                for (int i = 0; i < pendingCharges.Count; ++i)
                {
                    if (pendingCharges.Values[i] > 0.01M)
                    {
                        tmp_y.Add(this.pendingCharges.Keys[i], pendingCharges.Values[i]);
                        pendingCharges[this.pendingCharges.Keys[i]] = 0;
                    }
                }
            }

            // The database writes run on a separate background thread, so the timer callback
            // returns at once.
            Thread tmp_thrtTrans = new Thread(new ParameterizedThreadStart(WriteCharges));
            tmp_thrtTrans.Name = "DbUpdate"; tmp_thrtTrans.IsBackground = true;
            tmp_thrtTrans.Start(tmp_y);
        }
    }
    // -----------------------/
    public void CheckFees()
    {
        // Reloads only the ledger and logs a failure instead of throwing.
        string tmp_loadError = ledger.LoadRecords(dbConnection);
        if (tmp_loadError != string.Empty)
            Logger.LogErrorFormat("Trying to connect to site storage and ucspace databases failed: {0}", tmp_loadError);
    }
    // -----------------------/
    #region Accessors
    public int RecordUsage(uint ipAddr, int network, int type, int subtype, DateTime timestamp, ulong messageCount)
    {
        int databaseLocation = 0;
        int server = 0;
        int proto = 0;
        int serverId = -1;
        int neId = 0;
        int instanceId = 0;
        int cmp_nfVersion = 0;

        string key = string.Empty;
        ulong currMessages = 0;
        decimal fRate = -1;
        List<RankedItem> items = null;
        decimal growStorage = 0;

        try
        {
            // No matching subscription returns 0 with nothing recorded.
            Subscription subscription = recordCache.FindRecord(ipAddr, network, timestamp);
            if (subscription != null)
            {
                databaseLocation = subscription.Id;
                server = subscription.Level;
                proto = protocolMap.GetFirstValue(type);
                cmp_nfVersion = protocolMap.GetSecondValue(type);

                try
                {
                    // The record index is searched with proto as the location argument and server
                    // as the status. Its newest order id then gives the server name, which is
                    // empty when none matches.
                    String serverIP = recordIndex.GetName(recordIndex.FindLatestSlot(proto, server));

                    if (serverIP == String.Empty)
                        serverIP = string.Empty;

                    neId = serviceCatalog.GetOrCreateServiceId(serverIP, dbConnection);
                    // Also true when no message matches, so the subscription kind is used unless
                    // the matching message is inactive. The kind, or 0, feeds both the instance
                    // lookup and the key.
                    bool instExists = recordIndex.GetFlag(proto, recordIndex.FindLatestSlot(proto, server));
                    instanceId = rateCache.GetOrCreateEntryId(databaseLocation, neId, instExists ? subscription.GetKind() : 0, dbConnection);

                    if (instanceId == 0)
                        return 1;

                    #region Date
                    DateTime firstOfMonth = new DateTime(timestamp.Year, timestamp.Month, 1, 0, 0, 0);
                    DateTime lastOfMonth = new DateTime(timestamp.Year, timestamp.Month, DateTime.DaysInMonth(timestamp.Year, timestamp.Month), 23, 59, 59);
                    #endregion

                    // Example shape: 12|34|start|end|5| for an active entry of kind 5, or
                    // 12|34|start|end|0|name otherwise, with the dates in yyyy-MM-dd HH:mm:ss
                    // form. WriteHourLog splits on '|' and reads parts 0, 1, 4 and 5. The dates
                    // hold spaces and colons but no '|', so these positions hold.
                    key = databaseLocation + "|" + instanceId + "|" + firstOfMonth.ToString("yyyy-MM-dd HH:mm:ss") + "|" + lastOfMonth.ToString("yyyy-MM-dd HH:mm:ss") + "|" + (instExists ? subscription.GetKind().ToString() : "0") + "|" + (instExists ? string.Empty : serverIP);
                    if (!transferStats.ContainsKey(key))
                    {
                        TransferStats stats = new TransferStats();
                        // A new key starts from the count the statistics store returns for this
                        // location, instance and month. BuildBuckets therefore sees usage already
                        // stored this month.
                        stats.SetTotalBytes(statisticsStore.FetchCount(databaseLocation, instanceId, firstOfMonth, lastOfMonth));
                        transferStats.Add(key, stats);
                        lock (pendingCharges)
                        {
                            if (!pendingCharges.ContainsKey(key))
                                pendingCharges.Add(key, 0);
                            else
                                Logger.LogDebug("Key already exists in charge list: " + key);
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    // A failure here is only logged; the key check below decides the return.
                    Logger.LogException("Resolving usage key failed.", ex);
                }

                // Reached when the lookup above threw before the key was added.
                if (!transferStats.ContainsKey(key))
                {
                    System.Diagnostics.Debug.WriteLine(String.Format("No key for databaseLocation = {0} & instanceId = {1}", databaseLocation, instanceId));
                    return 1;
                }

                #region Database update
                // Bytes counted so far this month for the key; BuildBuckets receives this together
                // with the new count.
                currMessages = transferStats[key].GetTotalBytes();

                // proto and server are passed as ComputeRate's location and proto parameters.
                // serverId stays -1 when no message matched, and then no buckets are built.
                fRate = ComputeRate(proto, server, timestamp, cmp_nfVersion, out serverId);

                if (serverId != -1)
                    items = GetPendingCharges(serverId, currMessages, messageCount);

                // A rate of -1 is charged as 0.
                if (fRate == -1)
                    fRate = 0;

                if (items != null)
                {
                    foreach (RankedItem m in items)
                    {
                        // The count is divided by 1024 × 1024: a count of 2,097,152 at rate 0.5
                        // and ratio 1 adds 1.0.
                        growStorage = (decimal)m.GetCount() / (1024M * 1024M) * (fRate * (decimal)(double)m.GetRatio());

                        lock (pendingCharges)
                        {
                            pendingCharges[key] = pendingCharges[key] + growStorage;
                        }

                        lock (transferStats)
                        {
                            if (transferStats.ContainsKey(key))
                                transferStats[key].AddBytes(m.GetCount());
                            else
                                System.Diagnostics.Debug.WriteLine("yl does not contain " + key);
                        }
                    }
                }
                #endregion
            }
        }
        catch (System.Exception ex)
        {
            Logger.LogException("@675: ", ex);
            return 1;
        }

        return 0;
    }
    // -----------------------/
    public decimal ComputeRate(int databaseLocation, int proto, DateTime timestamp, int nfVersion, out int server)
    {
        decimal rate = 0;
        decimal tempRate = 0;
        int serverId = -1;
        int hour = timestamp.Hour;
        // Day type from the calendar for this timestamp and version; together with the hour, it
        // selects the markup.
        short measurementDay = dayTypeCalendar.GetDayType(timestamp, nfVersion);
        int ipProto = 0;

        List<TransactionRecord> msgs = null;
        List<PacketOptions> markups = null;
        SortedList<DateTime, int> latest = new SortedList<DateTime, int>();

        // The newest message with status equal to proto names the server. The first message with
        // that order id then supplies the base rate (GetTotal) and ipProto (GetPriority).
        if ((msgs = recordIndex.GetRecords(databaseLocation)) != null)
        {
            foreach (TransactionRecord m in msgs) // Message parsing.
                if (m.GetStatus() == proto)
                    latest[m.GetCreatedAt()] = m.GetOrderId();
            if (latest.Count > 0)
            {
                serverId = latest.Values[latest.Count - 1];
                foreach (TransactionRecord m in msgs) // Message parsing.
                    if (m.GetOrderId() == serverId)
                    {
                        tempRate = m.GetTotal(); ipProto = m.GetPriority();
                        break;
                    }
            }
        }

        if (serverId != -1)
        {
            // Get markup (if any).
            if ((markups = ruleRepository.GetRules(serverId)) != null)
                foreach (PacketOptions markup in markups)
                    if (markup.Weight() == serverId && markup.Priority() == measurementDay && markup.Mode() <= hour && hour <= markup.Level())
                    {
                        rate = Convert.ToDecimal(markup.Scale());
                        break;
                    }

            // Apply markup to tempRate if present
            if (rate != 0)
                tempRate = rate;

            // A non-zero scale has already replaced the base rate, and a scale of 0 keeps it. The
            // ledger turns that rate, the timestamp and ipProto into the final rate.
            rate = ledger.ComputeRate(timestamp, ipProto, tempRate);
        }

        // Without a server the rate is 0 and server is -1.
        server = serverId; // Return server ID.
        return rate;
    }
    // -----------------------/
    public List<RankedItem> GetPendingCharges(int serverId, ulong currentMessages, ulong newMessages)
    {
        return bucketBuilder.BuildBuckets(serverId, currentMessages, newMessages);
    }
    // -----------------------/
    private void PrepareHourLogCommand(SqlConnection currConnection)
    {
        hourLogCommand = new SqlCommand();
        hourLogCommand.Connection = currConnection;
        hourLogCommand.CommandType = CommandType.StoredProcedure;
        hourLogCommand.CommandText = "fc_createAuHourLog";
        // Parameters use positional names @1–@8. WriteHourLog fills @1 to @7 on each call, @6 is
        // sent and can come back, and @8 receives the procedure's return value.
        hourLogCommand.Parameters.Add(new SqlParameter("@1", SqlDbType.Int));
        hourLogCommand.Parameters.Add(new SqlParameter("@2", SqlDbType.Int));
        hourLogCommand.Parameters.Add(new SqlParameter("@3", SqlDbType.Int));
        hourLogCommand.Parameters.Add(new SqlParameter("@4", SqlDbType.VarChar, 250));
        hourLogCommand.Parameters.Add(new SqlParameter("@5", SqlDbType.DateTime));
        hourLogCommand.Parameters.Add(new SqlParameter("@6", SqlDbType.BigInt));
        hourLogCommand.Parameters["@6"].Direction = ParameterDirection.InputOutput;
        hourLogCommand.Parameters.Add(new SqlParameter("@7", SqlDbType.Money));
        hourLogCommand.Parameters.Add(new SqlParameter("@8", SqlDbType.Int));
        hourLogCommand.Parameters["@8"].Direction = ParameterDirection.ReturnValue;
    }
    // -----------------------/
    public void FlushNow()
    {
        try
        {
            // Runs on the caller's thread and passes the live charge list; WriteCharges copies it
            // under its lock before writing.
            WriteCharges(pendingCharges);
            WriteStatistics(null);
        }
        catch (System.Exception ex)
        {
            Logger.LogException("Shutting down database object failed.", ex);
        }
    }
    // -----------------------/
    /// <summary>
    /// Opens the shared connection when it is not open; false when the database cannot be reached.
    /// </summary>
    private bool IsConnectionOpen()
    {
        try
        {
            // A connection in any state other than Open is closed first, since Open may only be
            // called on a closed connection.
            if (dbConnection.State != ConnectionState.Open)
            {
                dbConnection.Close();
                dbConnection.Open();
            }
            return true;
        }
        catch (System.Exception ex)
        {
            Logger.LogException("Opening database connection failed.", ex);
            return false;
        }
    }
    // -----------------------/
    /// <summary>
    /// Writes every non-zero charge of the list (keys "loc|inst|from|to|kind|ip") to the hour log.
    /// </summary>
    private void WriteCharges(object charges)
    {
        // Takes object to fit ParameterizedThreadStart. The copy is made under the list's lock, so
        // the slow database calls run without blocking RecordUsage.
        SortedList<string, decimal> list = (SortedList<string, decimal>)charges;
        List<KeyValuePair<string, decimal>> items;
        lock (list)
        {
            items = new List<KeyValuePair<string, decimal>>(list);
        }
        // Zero charges are skipped. Each write also sends and clears the key's pending bytes.
        foreach (KeyValuePair<string, decimal> item in items)
            if (item.Value != 0)
                WriteHourLog(item.Key, item.Value);
    }
    // -----------------------/
    /// <summary>
    /// Writes the bytes counted since the last write that no charge carried, with a zero charge.
    /// </summary>
    private void WriteStatistics(object state)
    {
        List<string> keys;
        // Only the keys collected here under the lock are written, and the writes run after the
        // lock is released.
        lock (transferStats)
        {
            keys = new List<string>();
            foreach (KeyValuePair<string, TransferStats> item in transferStats)
                if (item.Value.GetPendingBytes() > 0)
                    keys.Add(item.Key);
        }
        foreach (string key in keys)
            WriteHourLog(key, 0);
    }
    // -----------------------/
    /// <summary>
    /// One fc_createAuHourLog call for the current hour: location, instance, kind, address, hour,
    /// the key's pending bytes and the charge. The pending bytes are cleared once written.
    /// </summary>
    private void WriteHourLog(string key, decimal charge)
    {
        // Parts 2 and 3, the month bounds, are not sent. A key that does not split into six parts,
        // or has non-numeric ids, throws and is logged.
        string[] parts = key.Split('|');
        // The log hour comes from the local clock at write time, truncated to the hour, not from
        // the usage timestamp.
        DateTime now = DateTime.Now;
        try
        {
            // There is one shared command, so writes from the timer threads and FlushNow are
            // serialized here.
            lock (syncRoot)
            {
                TransferStats stats = null;
                lock (transferStats)
                {
                    transferStats.TryGetValue(key, out stats);
                }
                hourLogCommand.Parameters["@1"].Value = int.Parse(parts[0]);
                hourLogCommand.Parameters["@2"].Value = int.Parse(parts[1]);
                hourLogCommand.Parameters["@3"].Value = int.Parse(parts[4]);
                hourLogCommand.Parameters["@4"].Value = parts[5];
                hourLogCommand.Parameters["@5"].Value = new DateTime(now.Year, now.Month, now.Day, now.Hour, 0, 0);
                hourLogCommand.Parameters["@6"].Value = stats == null ? 0L : (long)stats.GetPendingBytes();
                hourLogCommand.Parameters["@7"].Value = charge;
                hourLogCommand.ExecuteNonQuery();
                // Pending bytes are cleared only after the call succeeds. If ExecuteNonQuery
                // throws, they stay and go out with the next write.
                if (stats != null)
                {
                    lock (transferStats)
                    {
                        stats.ResetPendingBytes();
                    }
                }
            }
        }
        catch (System.Exception ex)
        {
            Logger.LogException("Writing hour log failed: " + key, ex);
        }
    }
    // -----------------------/
    private void ReloadCaches(SqlConnection rootConnection2)
    {
        System.Diagnostics.Debug.WriteLine("Init database | " + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"));
        // Reloads on a fresh connection built from the connection string and disposed at the end,
        // not on the shared one.
        using (SqlConnection currConnection = new SqlConnection(dbConnectionString))
        {
            try
            {
                #region Connect to database
                currConnection.Open();
                #endregion
                #region Clear Server List
                // Same order as Start for the first four caches. A failure skips the rest and is
                // logged, not rethrown.
                if (recordCache.LoadRecords(currConnection) > 0)
                {
                    // LastException, when set, adds its message and the module and method where it
                    // was raised.
                    if (recordCache.LastException != null)
                        throw new Exception(string.Format("Clearing object server list (xb) in database failed: {0} in {1}.{2}", recordCache.LastException.Message, recordCache.LastException.TargetSite.Module.Name, recordCache.LastException.TargetSite.Name));
                    else
                        throw new Exception("Clearing object server list (xb) in database failed.");
                }
                #endregion
                #region Clear Flow Messages
                if (recordIndex.LoadRecords(currConnection) > 0)
                    throw new Exception("Clearing object flow count list (xa) in database failed.");
                #endregion
                #region Clear NEs
                if (serviceCatalog.LoadServices(currConnection) > 0)
                    throw new Exception("Clearing object NE count list (y) in database failed.");
                #endregion
                #region Clear Instances
                if (rateCache.LoadEntries(currConnection) > 0)
                    throw new Exception("Clearing object instance count list (o) in database failed.");
                #endregion
                // The statistics store cache is cleared only after all four reloads succeeded.
                lock (statisticsStore)
                {
                    statisticsStore.ClearCache();
                }
            }
            catch (System.Exception ex)
            {
                Logger.LogException("Initializing database failed.", ex);
            }
        }

        System.Diagnostics.Debug.WriteLine("Done database | " + System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"));

    }
    #endregion
    #endregion
}
