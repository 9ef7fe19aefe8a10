/*
 * Aggregates session records drained from a shared ItemBuffer into per-address-pair byte totals
 * and writes them to SQL Server through stored procedures. Start opens a long-lived connection and
 * loads sender, range and rule tables. It then arms a timer that calls FlushBuffer every flush
 * interval and starts a worker thread that drains the buffer about once a second. When the
 * aggregator type hands records to SyncManager, none of that loading or the timer is set up.
 * _FlowRecords is shared by the worker and the timer under _FlowRecordsLock; FlushBuffer swaps it
 * out and writes the old dictionary on a new thread. IpAddressHelper holds static IPv4 and CIDR
 * conversions.
 */
using System.Threading;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using System.Text;
using System.Xml;
using System.Diagnostics;
using IPCollector;

public sealed class FlowProcessor
{
	#region Declarations

	/// <summary>
	/// The worker reads this flag on each pass; once it is false, the loop drains the buffer one
	/// last time and exits.
	/// </summary>
	private bool _IsRunning = false;
	private Thread _Thread;
	private System.Threading.ManualResetEvent _StopThreadsEvent;
	private ItemBuffer _Flow;
	/// <summary>
	/// Keyed by client/server address pair after any Network-mode rewrite, so many flows fold into
	/// one record per pair.
	/// </summary>
	private Dictionary<WordPair, SessionRecord> _FlowRecords = new Dictionary<WordPair, SessionRecord>();
	/// <summary>
	/// Both the merge loop and the swap in FlushBuffer lock this object. The swap replaces the
	/// dictionary, so the dictionary itself cannot serve as the lock.
	/// </summary>
	private readonly object _FlowRecordsLock = new object();
	/// <summary>
	/// Maps each sender name taken from Sender XML elements to its interface id. Records whose
	/// server name is absent are skipped during aggregation and warned about when flushed.
	/// </summary>
	private Dictionary<string, int> _Senders = new Dictionary<string,int>();
	/// <summary>
	/// Holds names already warned about, so each unknown sender is logged once until the list is
	/// cleared.
	/// </summary>
	private List<string> _UnknownSenders = new List<string>();
	/// <summary>
	/// For each interface id, holds generic rule ranges ordered by
	/// Reading2.ReadingDistanceComparer; FindRange returns the first range in that order that
	/// contains the address.
	/// </summary>
	private SortedList<int, SortedList<Reading2, Reading2>> _NetworksWithGenericRules = new SortedList<int, SortedList<Reading2, Reading2>>();
	/// <summary>
	/// For each interface id, holds the interface's own network ranges, as checked by IsInRange.
	/// </summary>
	private SortedList<int, List<Reading2>> _NetworkRanges = new SortedList<int, List<Reading2>>();
	private SqlConnection _SqlConnection;
	private SqlCommand _SqlInsertLogCmd;
	private SqlCommand _SqlInsertCmd;
	private UsageRecorder _UsageRecorder = new UsageRecorder();
	private System.Threading.Timer _timer = null;
	private SyncManager _SenderLogic;
	private string _Label;
	private FlowCollectorConfig.AggregateModeEnum _AggregateMode;
	private FlowCollectorConfig.AggregatorTypeEnum _AggregatorType;
	private int _MaximumAggregatedRecords;
	private string _DatabaseConnectionString;
	private bool _StoreEnabled;
	private long _FlushInterval;
	#endregion

	#region Class constructor
	public FlowProcessor(ItemBuffer flow, System.Threading.ManualResetEvent stopEvent)
	{
		// The defaults are 10000 pending records and a 10000 ms flush interval. The thread is only
		// built here; Start launches it.
		SetMaxPending(10000);
		SetFlushInterval(10000);

		// Create Threads.
		Thread thread = new Thread((object obj) =>
		{
			try
			{
				bool running = true;
				while (running)
				{
					// The flag is sampled before the sleep, so after Stop one more DequeueAll runs
					// and picks up records queued during the last second.
					running = _IsRunning;
					if (running)
						System.Threading.Thread.Sleep(1000);

					List<SessionRecord> aggregatedList = _Flow.DequeueAll();

					if (aggregatedList == null || aggregatedList.Count <= 0)
						continue;

					Logger.LogDebugFormat(StringResolver.DecodeString(-1350753996), aggregatedList.Count);

					lock (_FlowRecordsLock)
					{
						int octets = 0;
						int packets = 0;
						uint out_if = 0;
						uint network_if = 0;

						foreach (SessionRecord record in aggregatedList)
						{
							// In this mode every record goes to SyncManager, and none of the
							// mapping below runs.
							if (GetAggregatorType() == FlowCollectorConfig.AggregatorTypeEnum.FlansysDatabase)
							{
								_SenderLogic.AddRecord(record);
								continue;
							}

							int if_id = 0;
							// Records from senders missing in _Senders are dropped here without a
							// log entry.
							if (_Senders.TryGetValue(record.GetServerName(), out if_id))
							{
								// Interface mapping.
								bool isInputIgnored = IsRuleInList(record.ClientAddress, ref octets, ref packets, ref out_if, if_id);
								// A true result means the address lies in one of the interface's
								// own ranges. On false, octets, packets and the interface id come
								// from the first matching generic rule, or are zeros when no rule
								// matches. Both calls write the same octets and packets variables.
								bool isOutputIgnored = IsRuleInList(record.ServerAddress, ref octets, ref packets, ref network_if, if_id);

								// If only the client is inside, usage is recorded for the client
								// with the server side's rule values, and in Network mode the
								// server address becomes that rule's interface id. The mirror case
								// does the same the other way round. If neither side is inside,
								// Network mode replaces both addresses. If both are inside,
								// nothing changes.
								if (!isInputIgnored || !isOutputIgnored)
								{
									if (isInputIgnored && !isOutputIgnored)
									{
										_UsageRecorder.RecordUsage(record.ClientAddress, if_id, octets, packets, record.GetTimestamp(), record.SentBytes + record.ReceivedBytes);

										if (GetAggregateMode() == FlowCollectorConfig.AggregateModeEnum.Network)
											record.ServerAddress = network_if;
									}
									else if (!isInputIgnored && isOutputIgnored)
									{
										_UsageRecorder.RecordUsage(record.ServerAddress, if_id, octets, packets, record.GetTimestamp(), record.SentBytes + record.ReceivedBytes);

										if (GetAggregateMode() == FlowCollectorConfig.AggregateModeEnum.Network)
											record.ClientAddress = out_if;
									}
									else if (GetAggregateMode() == FlowCollectorConfig.AggregateModeEnum.Network)
									{
										record.ServerAddress = network_if;
										record.ClientAddress = out_if;
									}
								}

								// Calculate key from interfaces.
								WordPair key = new WordPair();

								// The key is built after any rewrite, so in Network mode flows
								// that match the same rule interfaces merge.
								key.First = record.ClientAddress;
								key.Second = record.ServerAddress;

								// Update aggregate records.
								SessionRecord existingRecord = null;

								// Only the byte counts are summed; the first record's other
								// fields, such as its timestamp, are kept.
								if (_FlowRecords.TryGetValue(key, out existingRecord))
								{
									// Simply sum values.
									existingRecord.SentBytes += record.SentBytes;
									existingRecord.ReceivedBytes += record.ReceivedBytes;
								}
								else
								{
									// Create new record.
									_FlowRecords.Add(key, record);

									// The incoming record object itself is stored and later added
									// to. Going past GetMaxPending forces an early flush while
									// this thread holds the lock. Monitor locks are reentrant, so
									// FlushBuffer's own lock on the same object succeeds.
									if (_FlowRecords.Count > GetMaxPending())
										FlushBuffer();
								}
							}
						}
					}
				}
			}
			catch (ThreadAbortException)
			{
				Logger.LogStatus(StringResolver.DecodeString(-1350754009));
			}
			catch (Exception ex)
			{
				Logger.LogException(StringResolver.DecodeString(-1350754038), ex);
			}
			finally
			{
				// The long-lived connection is closed however the loop ends, and a failing Close
				// is ignored.
				try
				{
					_SqlConnection.Close();
				}
				catch
				{
				}
			}
		});

		thread.Name = "FlowAggregator";
		_Thread = thread;
		_StopThreadsEvent = stopEvent;
		_Flow = flow;
	}
	#endregion

	#region Properties

	public string GetLabel()
	{
		return _Label;
	}

	public void SetLabel(string label)
	{
		_Label = label;
	}

	public FlowCollectorConfig.AggregateModeEnum GetAggregateMode()
	{
		return _AggregateMode;
	}

	public void SetAggregateMode(FlowCollectorConfig.AggregateModeEnum aggregateMode)
	{
		_AggregateMode = aggregateMode;
	}

	public FlowCollectorConfig.AggregatorTypeEnum GetAggregatorType()
	{
		return _AggregatorType;
	}

	public void SetAggregatorType(FlowCollectorConfig.AggregatorTypeEnum aggregatorType)
	{
		_AggregatorType = aggregatorType;
	}

	/// <summary>
	/// Gets the number of records in memory to aggregate.
	/// </summary>
	public int GetMaxPending()
	{
		return _MaximumAggregatedRecords;
	}

	/// <summary>
	/// Sets the number of records in memory to aggregate.
	/// </summary>
	public void SetMaxPending(int maximumAggregatedRecords)
	{
		_MaximumAggregatedRecords = maximumAggregatedRecords;
	}

	public string GetConnectionString()
	{
		return _DatabaseConnectionString;
	}

	public void SetConnectionString(string connectionString)
	{
		_DatabaseConnectionString = connectionString;
	}

	public bool IsStoreEnabled()
	{
		return _StoreEnabled;
	}

	public void SetStoreEnabled(bool storeEnabled)
	{
		_StoreEnabled = storeEnabled;
	}

	/// <summary>
	/// Gets the database save interval in milliseconds.
	/// </summary>
	public long GetFlushInterval()
	{
		return _FlushInterval;
	}

	/// <summary>
	/// Sets the database save interval in milliseconds.
	/// </summary>
	public void SetFlushInterval(long flushInterval)
	{
		_FlushInterval = flushInterval;
	}

	#endregion

	public int Stop()
	{
		_IsRunning = false;

		// Stop timer.
		if (_timer != null)
		{
			_timer.Dispose();
			_timer = null;
		}

		// Wait aggregator thread to stop.
		if (_Thread != null)
		{
			_StopThreadsEvent.Set();
			// Join returns after the loop's current sleep and final drain, so the flush below sees
			// every record aggregated before Stop.
			_Thread.Join();
		}

		// FlushBuffer hands the remaining records to a new writer thread, so Stop returns without
		// waiting for that write.
		FlushBuffer();
		_UsageRecorder.FlushNow();

		if (this._SqlConnection != null && this._SqlConnection.State != System.Data.ConnectionState.Closed)
			this._SqlConnection.Close();

		return 0;
	}

	/// <summary>
	/// Starts the flow aggregation.
	/// </summary>
	public void Start()
	{
		// A second Start while running only logs an error.
		if (_IsRunning)
		{
			Logger.LogError(StringResolver.DecodeString(-1350753934));
			return;
		}

		// The connection string is rewritten once with an application name, so every later
		// connection, including the per-flush ones, carries it.
		SqlConnectionStringBuilder sb = new SqlConnectionStringBuilder(GetConnectionString());
		sb.ApplicationName = MessageResources.GetMessageText08();

		SetConnectionString(sb.ConnectionString);

		if (GetAggregatorType() == FlowCollectorConfig.AggregatorTypeEnum.FlansysDatabase)
		{
			_SenderLogic = new SyncManager(GetConnectionString());
			_SenderLogic.SetBatchSize(GetMaxPending());
		}
		else
		{
			// InitializeDatabase must run first, because it opens _SqlConnection, which the
			// loaders use. Its failure is only logged, and Start carries on.
			InitializeDatabase();

			// Load Rules.
			LoadRules();

			// Start timer.
			_timer = new System.Threading.Timer((object obj) =>
			{
				// The first tick fires after one flush interval and then repeats at that interval;
				// each tick may start a writer thread.
				FlushBuffer();
			}, null, GetFlushInterval(), GetFlushInterval());
		}

		// The flag is set before the thread starts, so its first pass sees true and sleeps instead
		// of exiting after one drain.
		_IsRunning = true;

		// Thread started.
		_Thread.Start();
	}

	private void LoadRules()
	{
		// The steps run in order and stop at the first exception. Everything is caught and logged
		// here, so Start never sees a load failure.
		try
		{
			Logger.LogDebug(StringResolver.DecodeString(-1350753970));

			LoadSendersRules();

			LoadRangesWithFilters();

			LoadNetworkRanges();

			// When storing is enabled, UsageRecorder gets the same connection string, and a
			// non-empty message from its Start becomes an exception that the catch below logs.
			if (IsStoreEnabled())
			{
				_UsageRecorder.SetConnectionString(GetConnectionString());
				string error = _UsageRecorder.Start();

				if (!string.IsNullOrEmpty(error))
					throw new Exception(error);
			}

			Logger.LogDebug(StringResolver.DecodeString(-1350754170));
		}
		catch (Exception ex)
		{
			Logger.LogException(StringResolver.DecodeString(-1350754091), ex);
		}
	}

	private void LoadSendersRules()
	{
		SqlCommand cmd = StoredProcedureFactory.CreateStoredProcedureCommand(_SqlConnection, "tsFlansys_GetSenders", true);
		// A new dictionary replaces the old one instead of clearing it.
		_Senders = new Dictionary<string, int>();

		using (SqlDataReader dr = cmd.ExecuteReader())
		{
			while (dr.Read())
			{
				// Column 0 is an XML document whose Sender elements each name a sender for the
				// interface id in column 1.
				int id = dr.GetInt32(1);
				string rawData = dr.GetString(0);

				try
				{
					if (!string.IsNullOrEmpty(rawData))
					{
						XmlDocument document = new XmlDocument();
						document.LoadXml(dr.GetString(0));

						XmlNodeList nodeList = document.GetElementsByTagName("Sender");

						foreach (XmlNode node in nodeList)
						{
							// A sender name that is already present makes Add throw. The empty
							// catch then skips the rest of that row, and names added earlier stay.
							_Senders.Add(node.InnerText, id);
						}
					}
				}
				catch
				{
				}
			}
		}
	}

	#region IflowAggregator Members

	private void FlushBuffer()
	{
		try
		{
			int count = _FlowRecords.Values.Count;

			if (count > 0)
			{
				Logger.LogDebug(StringResolver.DecodeString(-1350754252));

				Dictionary<WordPair, SessionRecord> sent;

				lock (_FlowRecordsLock)
				{
					// Swapping in a new dictionary under the lock lets the writer thread own the
					// old one without further locking, while aggregation fills the new one.
					sent = _FlowRecords;
					_FlowRecords = new Dictionary<WordPair, SessionRecord>();
				}

				if (sent.Count > 0)
				{
					// Flushing data in a separated thread.
					Thread thread = new Thread(new System.Threading.ParameterizedThreadStart(FlushBufferThread));
					thread.Name = "FlowAggregationWorker" + sent.Count;

					thread.Start(sent);
				}
			}
		}
		catch (Exception ex)
		{
			Logger.LogCaught(ex);
		}
	}

	private void FlushBufferThread(object param)
	{
		Dictionary<WordPair, SessionRecord> sent = (Dictionary<WordPair, SessionRecord>)param;

		// Each flush opens its own connection, separate from _SqlConnection. If it cannot open,
		// the batch is logged and dropped.
		using (SqlConnection conn = new SqlConnection(GetConnectionString()))
		{
			try
			{
				conn.Open();
			}
			catch (Exception ex)
			{
				Logger.LogCaught(ex);
				return;
			}

			SqlCommand cmdInsert = StoredProcedureFactory.CreateStoredProcedureCommand(conn, "tsFlansys_InsertLogData", true);
			// Two flags are fixed for the whole batch: whether storing is enabled and whether the
			// mode is Network, each sent as 0 or 1.
			cmdInsert.Parameters["@MonitorID"].Value = Convert.ToSByte(IsStoreEnabled());
			cmdInsert.Parameters["@Input"].Value = Convert.ToSByte(GetAggregateMode() == FlowCollectorConfig.AggregateModeEnum.Network);
			cmdInsert.Connection = conn;

			Logger.LogDebugFormat("FlowAggregator - Sending {0} records", sent.Count);

			foreach (SessionRecord record in sent.Values)
			{
				Logger.LogDebugFormat(StringResolver.DecodeString(-1350750299), record);

				int if_id = 0;

				// The sender is looked up again in the current _Senders. A failing insert is
				// logged, and the loop moves on to the next record.
				if (_Senders.TryGetValue(record.GetServerName(), out if_id))
				{
					try
					{
						FlushRecord(record, cmdInsert, if_id);
					}
					catch (Exception ex)
					{
						Logger.LogCaught(ex);
					}
				}
				else
				{
					if (!_UnknownSenders.Contains(record.GetServerName()))
					{
						_UnknownSenders.Add(record.GetServerName());

						Logger.LogWarning(string.Format("No sender id defined for '{0}'", record.GetServerName()));

						// Clearing the list once it passes 100 names caps its size; cleared names
						// may then be warned about again.
						if (_UnknownSenders.Count > 100)
							_UnknownSenders.Clear();
					}
				}
			}

			Logger.LogDebugFormat("FlowAggregator - Sent {0} records", sent.Count);
		}
	}

	private void FlushRecord(SessionRecord record, SqlCommand cmd, int sender_id)
	{
		// One command is reused across records. Each call overwrites the values set here and
		// executes once, sending sent bytes as @Rate and received bytes as @Load.
		SqlParameter p = cmd.Parameters["@LinkID"];

		p.Value = sender_id;
		cmd.Parameters["@LogTime"].Value = record.GetTimestamp();
		cmd.Parameters["@Source"].Value = record.GetClientAddressText();
		cmd.Parameters["@Destination"].Value = record.GetServerAddressText();
		cmd.Parameters["@Rate"].Value = record.SentBytes;
		cmd.Parameters["@Load"].Value = record.ReceivedBytes;

		cmd.ExecuteNonQuery();
	}

	private void InitializeDatabase()
	{
		try
		{
			// Failures are logged as critical and swallowed, so _SqlConnection may be assigned but
			// not open.
			_SqlConnection = new SqlConnection(GetConnectionString());

			// Open database connection.
			_SqlConnection.Open();

			ConfigureLastRecordSentStoredProcedure();
			Logger.LogStatusFormat(StringResolver.DecodeString(-1350750533), string.Format(StringResolver.DecodeString(-1350750581),
				_SqlConnection.DataSource, _SqlConnection.ServerVersion, _SqlConnection.Database));
		}
		catch (Exception ex)
		{
			Logger.LogCriticalFormat(StringResolver.DecodeString(-1350750473), ex.Message);
		}
	}

	void ConfigureLastRecordSentStoredProcedure()
	{
		try
		{
			_SqlInsertCmd = StoredProcedureFactory.CreateStoredProcedureCommand(_SqlConnection, StringResolver.DecodeString(-1350750696), true);
			_SqlInsertLogCmd = StoredProcedureFactory.CreateStoredProcedureCommand(_SqlConnection, StringResolver.DecodeString(-1350750718), true);
		}
		catch
		{
		}
	}

	/// <summary>
	/// Scans the interface's own ranges in order; an unknown interface id yields false.
	/// </summary>
	public bool IsInRange(uint addr, int interface_id)
	{
		List<Reading2> ranges = null;

		if (_NetworkRanges.TryGetValue(interface_id, out ranges))
		{
			foreach (Reading2 range in ranges)
			{
				if (range.IsInRange(addr))
					return true;
			}
		}

		return false;
	}

	/// <summary>
	/// Returns the summary of the first rule range, in comparer order, that holds the address. With
	/// no match, it returns a block built from zeros.
	/// </summary>
	public SignedPairBlock FindRange(uint addr, int interface_id)
	{
		System.Diagnostics.Debug.Print(StringResolver.DecodeString(-1350750795) + NetworkByteHelper.UInt32ToIpString(addr));

		SortedList<Reading2, Reading2> rules = null;

		if (_NetworksWithGenericRules.TryGetValue(interface_id, out rules))
		{
			foreach (Reading2 range in rules.Keys)
			{
				if (range.IsInRange(addr))
					return range.ToSummary();
			}
		}

		return new SignedPairBlock(0u, 0, 0);
	}

	/// <summary>
	/// Checks if the address belongs to the networks of the interface. Otherwise, gets the generic rule values.
	/// </summary>
	private bool IsRuleInList(uint addr, ref int in_octets, ref int in_packets, ref uint out_if, int interface_id)
	{
		if (IsInRange(addr, interface_id))
			return true;

		// Get generic interface rules.
		SignedPairBlock info = FindRange(addr, interface_id);

		out_if = info.Id;
		in_octets = info.First;
		in_packets = info.Second;

		return false;
	}

	/// <summary>
	/// Loads network with generic rules.
	/// </summary>
	public void LoadRangesWithFilters()
	{
		try
		{
			this._NetworksWithGenericRules = new SortedList<int, SortedList<Reading2, Reading2>>();

			SqlCommand cmd = StoredProcedureFactory.CreateStoredProcedureCommand(this._SqlConnection, "tsFlansys_GetInterfaceRules", true);

			using (SqlDataReader dr = cmd.ExecuteReader())
			{
				while (dr.Read())
				{
					int Interface_id = dr.GetInt32(0);
					// The columns are interface id, range start and range end, with both ends read
					// as 64-bit and cast to uint, followed by two integers stored with the range.
					Reading2 range = new Reading2(Interface_id, (uint)dr.GetInt64(1), (uint)dr.GetInt64(2), dr.GetInt32(3), dr.GetInt32(4));
					SortedList<Reading2, Reading2> ssubList = null;

					if (this._NetworksWithGenericRules.TryGetValue(Interface_id, out ssubList))
					{
						// Two ranges that the comparer treats as equal make Add throw, which ends
						// the load; rules read before that stay in place.
						ssubList.Add(range, range);
					}
					else
					{
						this._NetworksWithGenericRules.Add(Interface_id, new SortedList<Reading2, Reading2>(
							new Reading2.ReadingDistanceComparer())
							{
								{ range , range }
							});
					}
				}
			}
		}
		catch (Exception ex)
		{
			Logger.LogCaught(ex);
		}
	}

	/// <summary>
	/// Ranges are appended to the existing lists, and the dictionary is not recreated first; the
	/// last two range values are zero.
	/// </summary>
	public void LoadNetworkRanges()
	{
		try
		{
			SqlCommand cmd = StoredProcedureFactory.CreateStoredProcedureCommand(this._SqlConnection, StringResolver.DecodeString(-1350750746), true);

			using (SqlDataReader reader = cmd.ExecuteReader())
			{
				while (reader.Read())
				{
					int sint = reader.GetInt32(0);
					Reading2 range = new Reading2(sint, (uint)reader.GetInt64(1), (uint)reader.GetInt64(2), 0, 0);

					List<Reading2> subreferencesList = null;

					if (this._NetworkRanges.TryGetValue(sint, out subreferencesList))
					{
						subreferencesList.Add(range);
					}
					else
					{
						this._NetworkRanges.Add(sint, new List<Reading2>() { range });
					}
				}
			}
		}
		catch (Exception ex)
		{
			Logger.LogCaught(ex);
		}
	}

	#endregion
}

public sealed class IpAddressHelper
{
	public IpAddressHelper()
	{
	}

	public static void ParseCidr(string cidr, out uint Start, out uint End)
	{
		// Separate map string.
		string[] Values = cidr.Split(new char[] { '/' });

		uint IPAddr = ParseIpv4(Values[0]);
		int CidrRange = Convert.ToInt32(Values[1]);

		uint mask = ~(uint.MaxValue >> CidrRange);
		uint subnet = IPAddr & mask;
		uint max = subnet + ~mask;

		uint range = CidrRange > 30 ? 0 : (max - subnet - 1);
		if (range > 0)
		{
			Start = (subnet + 1);
			End = max - 1;
		}
		else
		{
			Start = 0;
			End = 0;
		}
	}

	public static uint ParseIpv4(string IPv4)
	{
		uint result = 0;
		List<string> vectorList;

		string[] Bytes = IPv4.Split(new char[] { '.' });
		// Fewer than four parts are padded with zeros on the right, so "10.1" becomes 10.1.0.0.
		// More than four parts return 0.
		if (Bytes.Length > 0 && Bytes.Length < 4)
		{
			vectorList = new List<string>(Bytes);
			// When adding 0.0.0 -> 0.0.0.0
			for (int i = 0; i < 4 - Bytes.Length; ++i)
				vectorList.Add("0");

			Bytes = vectorList.ToArray();
		}

		if (Bytes.Length == 4)
		{
			result = Convert.ToUInt32(Bytes[0]) << 24;
			result += Convert.ToUInt32(Bytes[1]) << 16;
			result += Convert.ToUInt32(Bytes[2]) << 8;
			result += Convert.ToUInt32(Bytes[3]);
		}

		return result;
	}

	public static string FormatIpv4(long IPv4)
    {
        string str = "0.0.0.0";

        try
        {
            // The string is built right to left with a leading dot before each octet, which
            // Substring(1) removes. For 0xC0A8010A, the result is 192.168.1.10.
            int A = (int)(IPv4 >> 24);
		    int B = (int)(IPv4 >> 16) & 0x00000000000FF;
		    int C = (int)(IPv4 >> 8) & 0x0000000000000FF;
		    int D = (int) IPv4 & 0x000000000000000FF;

		    str = "." + D;
		    str = "." + C + str;
		    str = "." + B + str;
		    str = "." + A + str;
		    str = str.Substring(1);
       }
       catch
       {
       }
       return str;
    }
}
