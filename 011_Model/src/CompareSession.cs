/*
 * Matches call records from two sources on a background thread. Each source view is normalized
 * into a common table, the secondary table is bulk-copied into a SQL Server temporary table, and
 * the ab_compare_findrow procedure is called once per primary row to find its counterpart. Callers
 * set the public fields, register handlers, then call StartCompare. Progress text and percentages
 * flow through the status handler, and the final DataSet or an error message flows through the
 * completed handler. Handler lists are updated with compare-and-swap loops, so concurrent add and
 * remove calls do not lose each other's changes.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Threading;

internal sealed partial class CompareSession
{
    /// <summary>
    /// Inputs read by the worker: the two source views, each with the profile that describes its
    /// columns. Both view fields are set to null once their table has been prepared.
    /// </summary>
    public DataView MasterView;
    public CompareProfile MasterProfile;
    public DataView SlaveView;
    public CompareProfile SlaveProfile;
    /// <summary>
    /// Chooses which profile's tolerances configure the matching procedure: the primary profile
    /// when true, otherwise the secondary one.
    /// </summary>
    public bool UseMasterProfile;
    public string ConnectionString;

    /// <summary>
    /// Created by the first StartCompare and never cleared, so a session runs at most one
    /// comparison.
    /// </summary>
    private Thread compareThread;
    private CompareStatusHandler progressHandler;
    private CompareProgressHandler completedHandler;

    /// <summary>
    /// Adds a handler without a lock. The handler is combined into a snapshot of the list, and
    /// CompareExchange publishes the result only if the field still holds that snapshot; otherwise
    /// the loop retries with the newer value another thread stored.
    /// </summary>
    public void AddProgressHandler(CompareStatusHandler handler)
    {
        CompareStatusHandler current = progressHandler;
        CompareStatusHandler original;
        do
        {
            original = current;
            CompareStatusHandler combined = (CompareStatusHandler)Delegate.Combine(original, handler);
            current = Interlocked.CompareExchange(ref progressHandler, combined, original);
        }
        while (current != original);
    }

    /// <summary>
    /// Same retry loop as AddProgressHandler, using Delegate.Remove; removing a handler that is not
    /// registered leaves the list unchanged.
    /// </summary>
    public void RemoveProgressHandler(CompareStatusHandler handler)
    {
        CompareStatusHandler current = progressHandler;
        CompareStatusHandler original;
        do
        {
            original = current;
            CompareStatusHandler reduced = (CompareStatusHandler)Delegate.Remove(original, handler);
            current = Interlocked.CompareExchange(ref progressHandler, reduced, original);
        }
        while (current != original);
    }

    /// <summary>
    /// Lock-free add for completion handlers, following the same snapshot-and-retry pattern as the
    /// progress list.
    /// </summary>
    public void AddCompletedHandler(CompareProgressHandler handler)
    {
        CompareProgressHandler current = completedHandler;
        CompareProgressHandler original;
        do
        {
            original = current;
            CompareProgressHandler combined = (CompareProgressHandler)Delegate.Combine(original, handler);
            current = Interlocked.CompareExchange(ref completedHandler, combined, original);
        }
        while (current != original);
    }

    public void RemoveCompletedHandler(CompareProgressHandler handler)
    {
        CompareProgressHandler current = completedHandler;
        CompareProgressHandler original;
        do
        {
            original = current;
            CompareProgressHandler reduced = (CompareProgressHandler)Delegate.Remove(original, handler);
            current = Interlocked.CompareExchange(ref completedHandler, reduced, original);
        }
        while (current != original);
    }

    /// <summary>
    /// Calls made after a thread exists do nothing. The worker copies the caller's UI culture, so
    /// culture-dependent resources it formats match the starting thread.
    /// </summary>
    public void StartCompare()
    {
        if (compareThread == null)
        {
            compareThread = new Thread(new ParameterizedThreadStart(Compare));
            compareThread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
            compareThread.Start();
        }
    }

    /// <summary>
    /// Worker body. An error while preparing either table ends the run with an Error result before
    /// any database work, and later errors are reported the same way by the outer handler. An abort
    /// from StopCompare is caught without any report, and the finally block closes the connection
    /// in every case.
    /// </summary>
    private void Compare(object state)
    {
        DateTime lastReport = DateTime.Now;
        using (SqlConnection connection = new SqlConnection(ConnectionString))
        {
            try
            {
                DataTable master;
                DataTable slave;
                try
                {
                    progressHandler(this, new CompareStatusArgs(string.Format(StringResources.PreparingMasterTable(), MasterProfile.Name), 0));
                    master = PrepareTable(MasterView, MasterProfile);
                    master.TableName = "master";
                    // Dropping the view reference lets the source data be released once it has
                    // been copied into the normalized table.
                    MasterView = null;

                    progressHandler(this, new CompareStatusArgs(string.Format(StringResources.PreparingSecondaryTable(), SlaveProfile.Name), 0));
                    slave = PrepareTable(SlaveView, SlaveProfile);
                    slave.TableName = "slave";
                    SlaveView = null;
                }
                catch (Exception ex)
                {
                    completedHandler(this, new CompareProgressArgs(CompareProgressArgs.CompareProgressKind.Error, null, MasterProfile, SlaveProfile, ex.ToString()));
                    return;
                }

                progressHandler(this, new CompareStatusArgs(StringResources.UploadingDataToDatabase()));
                connection.Open();
                // Only the secondary table is uploaded; primary rows are sent one at a time as
                // procedure parameters below. The 1000 is the bulk-copy timeout in seconds.
                UploadTable(slave, 1000, "#tmpCompare", connection);

                // The command is built once and reused for every primary row; only the three
                // search parameters change between calls.
                SqlCommand command = CreateFindRowCommand(connection, UseMasterProfile ? MasterProfile : SlaveProfile);
                int matches = 0;
                int processed = 0;

                CompareTable compareTable = new CompareTable();
                compareTable.SetMasterProfile(MasterProfile);
                compareTable.SetSlaveProfile(SlaveProfile);
                compareTable.BuildColumns();

                foreach (DataRow masterRow in master.Rows)
                {
                    command.Parameters["@calldate"].Value = masterRow["_CallDateTime"];
                    command.Parameters["@dialnumber"].Value = masterRow["_Dialnumber"];
                    command.Parameters["@duration"].Value = masterRow["_CallDuration"];
                    // The correction parameters are InputOutput and are never reset in this loop,
                    // so the corrections returned for one row become the starting corrections for
                    // the next.
                    command.ExecuteNonQuery();

                    // The return value, the two corrections and the miss count are read only
                    // after the call above has succeeded.
                    int result = (int)command.Parameters["@retValue"].Value;
                    int dateCorrection = (int)command.Parameters["@datecorrection"].Value;
                    int durationCorrection = (int)command.Parameters["@durationcorrection"].Value;
                    int missCount = (int)command.Parameters["@misscount"].Value;
                    int rowNumber;
                    DataRow slaveRow;

                    // A return value of 0 means no counterpart was found: a new empty row with the
                    // secondary table's columns, never added to that table, is paired with the
                    // primary row. Any other value counts as a match, and @rownumber is read as a
                    // 1-based position in the secondary table; for example, 3 selects
                    // slave.Rows[2].
                    switch (result)
                    {
                        case 0:
                            slaveRow = slave.NewRow();
                            compareTable.AddComparisonRow(masterRow, slaveRow, result, missCount);
                            break;
                        default:
                            rowNumber = (int)command.Parameters["@rownumber"].Value;
                            matches++;
                            slaveRow = slave.Rows[rowNumber - 1];
                            compareTable.AddComparisonRow(masterRow, slaveRow, result, missCount);
                            break;
                    }

                    processed++;
                    // Reports at most about once per second. The percentage is processed rows over
                    // all primary rows, so 250 of 1000 gives 25; the message also shows the latest
                    // date and duration corrections.
                    if (DateTime.Now > lastReport.AddSeconds(1))
                    {
                        lastReport = DateTime.Now;
                        progressHandler(this, new CompareStatusArgs(
                            string.Format(StringResources.CompareInProgress(), processed, matches, dateCorrection, durationCorrection),
                            (int)((double)processed / (double)master.Rows.Count * 100d)));
                    }
                }

                // The DataSet holds four tables: results from the comparison table, the primary
                // and secondary normalized tables, and options with the row and match counts. It
                // is built only when a completion handler is registered.
                if (completedHandler != null)
                {
                    DataSet results = new DataSet("CompareResults");
                    DataTable table = compareTable.GetTable();
                    table.TableName = "results";
                    results.Tables.Add(table);
                    results.Tables.Add(master);
                    results.Tables.Add(slave);

                    table = new DataTable("options");
                    table.Columns.Add("name", typeof(string));
                    table.Columns.Add("value", typeof(object));

                    DataRow option = table.NewRow();
                    option["name"] = "Rows";
                    option["value"] = processed;
                    table.Rows.Add(option);

                    option = table.NewRow();
                    option["name"] = "Matches";
                    option["value"] = matches;
                    table.Rows.Add(option);

                    results.Tables.Add(table);
                    completedHandler(this, new CompareProgressArgs(CompareProgressArgs.CompareProgressKind.Success, results, MasterProfile, SlaveProfile));
                }

                // Ready is reported after the loop finishes, whether or not a completion handler
                // was attached.
                progressHandler(this, new CompareStatusArgs(StringResources.Ready()));
            }
            catch (ThreadAbortException)
            {
            }
            catch (Exception ex)
            {
                completedHandler(this, new CompareProgressArgs(CompareProgressArgs.CompareProgressKind.Error, null, MasterProfile, SlaveProfile, ex.ToString()));
                return;
            }
            finally
            {
                // Closes the connection on success, error or abort alike, before the using block
                // disposes it.
                if (connection.State != ConnectionState.Closed)
                {
                    connection.Close();
                }
            }
        }
    }

    /// <summary>
    /// Builds the common nine-column layout used by both sides. Rows whose date is not after
    /// DateTime.MinValue are skipped, but rowIndex still counts them, so _ID holds each kept row's
    /// 1-based position in the source view. For example, if the second source row is skipped, the
    /// third is stored with _ID 3.
    /// </summary>
    private DataTable PrepareTable(DataView view, CompareProfile profile)
    {
        DataTable table = new DataTable();
        DateTime nextReport = DateTime.Now;
        int rowIndex = 0;

        table.Columns.Add(new DataColumn("_CallDateTime", typeof(DateTime)));
        table.Columns.Add(new DataColumn("_CallDuration", typeof(int)));
        table.Columns.Add(new DataColumn("_Originator", typeof(string)));
        table.Columns.Add(new DataColumn("_Dialnumber", typeof(string)));
        table.Columns.Add(new DataColumn("_OriginalDialnumber", typeof(string)));
        table.Columns.Add(new DataColumn("_ID", typeof(int)));
        table.Columns.Add(new DataColumn("_FoundStatus", typeof(int)));
        table.Columns.Add(new DataColumn("_Cost", typeof(decimal)));
        table.Columns.Add(new DataColumn("_FromAbonent", typeof(string)));

        foreach (DataRowView rowView in view)
        {
            DataRow row = rowView.Row;
            rowIndex++;

            DateTime callDate = ValueConverter.GetDate(row, profile);
            if (callDate > DateTime.MinValue)
            {
                DateTime callTime = ValueConverter.GetTime(row, profile);
                int duration = ValueConverter.ParseDurationSeconds(row[profile.DurationColumn], enumDurationFormat.Auto);
                string dialNumber = ValueConverter.GetNormalizedNumber(row, profile.NumberColumn, profile);
                string originator = ValueConverter.GetOriginatorNumber(row, profile);

                DataRow newRow = table.NewRow();
                newRow["_CallDateTime"] = ValueConverter.CombineDateAndTime(callDate, callTime);
                newRow["_CallDuration"] = duration;
                newRow["_Originator"] = originator;
                newRow["_Dialnumber"] = dialNumber;
                newRow["_OriginalDialnumber"] = ValueConverter.GetFieldValue(row, profile.NumberColumn).ToString().Trim();
                newRow["_ID"] = rowIndex;
                // _FoundStatus starts at 0 for every row and is uploaded as IsFound.
                newRow["_FoundStatus"] = 0;
                newRow["_Cost"] = ValueConverter.GetCost(row, profile);
                table.Rows.Add(newRow);
            }

            // Progress here carries an empty message and only the percentage of source rows
            // examined, limited to about one update per second.
            if (DateTime.Now > nextReport)
            {
                nextReport = DateTime.Now.AddSeconds(1);
                progressHandler(this, new CompareStatusArgs(string.Empty, (int)((double)rowIndex / (double)view.Count * 100d)));
            }
        }
        return table;
    }

    /// <summary>
    /// Creates the temporary table with a unique clustered index on ID and a lookup index on date,
    /// duration and number, then bulk-copies five of the normalized columns into it. An exception
    /// from the create step is swallowed, and the copy then runs against whatever table of that
    /// name exists. The method returns true unless the copy throws.
    /// </summary>
    private static bool UploadTable(DataTable table, int timeout, string tableName, SqlConnection connection)
    {
        if (connection.State != ConnectionState.Open)
        {
            connection.Open();
        }

        // Doubling closing brackets keeps the name valid inside the [ ] delimiters of the CREATE
        // statements; the bulk-copy target uses the unescaped name.
        string escapedName = tableName.Replace("]", "]]");
        string sql = string.Format(@"
                    CREATE TABLE [{0}] (
                            CallDate datetime NULL,
                            Dialnumber varchar(200) NULL,
                            Duration int NULL,
                            ID int NULL,
                            IsFound bit NULL)

                   CREATE UNIQUE CLUSTERED INDEX [comparer_ID]
                            ON [{0}] (ID ASC)
                   CREATE INDEX [comparer_key]
                            ON [{0}] (
                                CallDate ASC,
                                Duration ASC,
                                Dialnumber ASC)
                 ", escapedName);

        try
        {
            SqlCommand createCommand = new SqlCommand(sql, connection);
            createCommand.ExecuteNonQuery();
        }
        catch
        {
        }

        using (SqlBulkCopy bulkCopy = new SqlBulkCopy(connection))
        {
            bulkCopy.NotifyAfter = 100;
            bulkCopy.DestinationTableName = tableName;
            bulkCopy.BulkCopyTimeout = timeout;

            // Only these five columns reach the server; _Originator, _OriginalDialnumber, _Cost
            // and _FromAbonent stay local.
            bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("_CallDateTime", "CallDate"));
            bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("_CallDuration", "Duration"));
            bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("_Dialnumber", "Dialnumber"));
            bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("_ID", "ID"));
            bulkCopy.ColumnMappings.Add(new SqlBulkCopyColumnMapping("_FoundStatus", "IsFound"));
            bulkCopy.WriteToServer(table);
        }
        return true;
    }

    /// <summary>
    /// Binds the profile's tolerance settings as fixed inputs and leaves the three search inputs
    /// for the caller to fill on each row. It also declares the outputs: matching row number, miss
    /// count and the procedure's return value.
    /// </summary>
    private static SqlCommand CreateFindRowCommand(SqlConnection connection, CompareProfile profile)
    {
        SqlCommand command = new SqlCommand();
        command.Connection = connection;
        command.CommandType = CommandType.StoredProcedure;
        command.CommandText = "ab_compare_findrow";

        command.Parameters.Add("@maxmisscount", SqlDbType.Int).Value = profile.StepsCount;
        command.Parameters.Add("@datedeviationstep", SqlDbType.Int).Value = profile.StartTimeDeviationStep;
        command.Parameters.Add("@datecorrection", SqlDbType.Int).Value = profile.StartTimeCorrection;
        command.Parameters["@datecorrection"].Direction = ParameterDirection.InputOutput;
        command.Parameters.Add("@durationcorrection", SqlDbType.Int).Value = profile.DurationCorrection;
        command.Parameters["@durationcorrection"].Direction = ParameterDirection.InputOutput;
        command.Parameters.Add("@mindatedeviation", SqlDbType.Int).Value = profile.StartTimeDeviationMin;
        command.Parameters.Add("@mindurationdeviation", SqlDbType.Int).Value = profile.DurationTimeDeviationMin;
        command.Parameters.Add("@durationdeviationstep", SqlDbType.Int).Value = profile.DurationTimeDeviationStep;
        // @ignorefound is always sent as 1.
        command.Parameters.Add("@ignorefound", SqlDbType.Bit).Value = 1;
        command.Parameters.Add("@calldate", SqlDbType.DateTime);
        command.Parameters.Add("@dialnumber", SqlDbType.VarChar);
        command.Parameters.Add("@duration", SqlDbType.Int);
        command.Parameters.Add("@rownumber", SqlDbType.Int).Direction = ParameterDirection.Output;
        command.Parameters.Add("@misscount", SqlDbType.Int).Direction = ParameterDirection.Output;
        command.Parameters.Add("@retValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue;
        return command;
    }

    /// <summary>
    /// Aborts the worker if one was started. The worker catches the abort and skips every callback,
    /// so listeners get no completion for a stopped run.
    /// </summary>
    internal void StopCompare()
    {
        if (compareThread != null)
        {
            compareThread.Abort();
        }
    }

    public sealed partial class CompareProgressArgs
    {
        public CompareProgressKind Result;
        public DataSet Data;
        public CompareProfile MasterProfile;
        public CompareProfile SlaveProfile;
        public string ErrorMessage;

        /// <summary>
        /// Chains to the four-argument constructor for the common fields, then stores the error
        /// text used by Error results.
        /// </summary>
        public CompareProgressArgs(CompareProgressKind result, DataSet data, CompareProfile masterProfile, CompareProfile slaveProfile, string errorMessage)
            : this(result, data, masterProfile, slaveProfile)
        {
            ErrorMessage = errorMessage;
        }
    }

    public sealed partial class CompareStatusArgs
    {
        /// <summary>
        /// Set only through the private setters, so outside code can read a status but not change
        /// it once created.
        /// </summary>
        private string message;
        private int percent;

        public string GetMessage()
        {
            return message;
        }

        private void SetMessage(string value)
        {
            message = value;
        }

        public int GetPercent()
        {
            return percent;
        }

        private void SetPercent(int value)
        {
            percent = value;
        }
    }

    public delegate void CompareProgressHandler(object sender, CompareProgressArgs e);

    public delegate void CompareStatusHandler(object sender, CompareStatusArgs e);
}
