/*
 * Receives flow-export datagrams on one UDP session per configured port and appends each raw
 * datagram to a rotating log file. It also decodes NetFlow v5, v9 and IPFIX records into a shared
 * queue and, when enabled, broadcasts newly queued records as text to TCP clients. Setters are
 * called before Start, which opens the TCP server and the first file, then opens every session;
 * Stop closes the sessions and then the file. Each datagram passes through NFC_HandlePackets,
 * which logs it under fileLock, parses it under a lock on this instance, then sends the queue
 * entries added since the last broadcast. Template sets are stored per template id, exporter
 * address and source id, so that later data sets can be decoded.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Net;
using System.Runtime.InteropServices;
using System.Threading;
using IPCollector;
using Ionic.Zlib;
using Ionic.Zip;

public sealed class FlowFileWriter
{
    /// <summary>
    /// Sessions created by Start, one for each port entry that converted to an integer; Stop shuts
    /// them down and empties the list.
    /// </summary>
    private List<FlowSession> netflowCollectors = new List<FlowSession>();
    private TcpServer tcpServer;
    private string fileName;
    /// <summary>
    /// Time after which the next logged datagram opens a new file; set by SetNextNewFile at Start
    /// and at each rotation.
    /// </summary>
    private DateTime nextNewFileDate;
    /// <summary>
    /// The output stream and the BinaryWriter wrapping it are replaced together on rotation, always
    /// under fileLock.
    /// </summary>
    private Stream file;
    private BinaryWriter filewriter;
    private readonly object fileLock = new object();
    /// <summary>
    /// Counts payload bytes written since the current file was opened; NFC_CreateOrAppendFile
    /// resets it to zero, even when it appends to an existing file.
    /// </summary>
    private long currentFileSize;
    private ManualResetEvent messageEvent;
    private ItemBuffer queue;
    /// <summary>
    /// Last record sent to TCP clients; while it is null, LastIndexOf returns -1, so the whole
    /// snapshot is sent.
    /// </summary>
    private SessionRecord lastBroadcast;
    private bool started;

    /// <summary>
    /// NetFlow v9 templates keyed by template id, exporter IPv4 address as a number and the source
    /// id from the packet header, so equal template ids from different exporters do not overwrite
    /// each other.
    /// </summary>
    private Dictionary<TemplateEntry, FlowTemplate> templates = new Dictionary<TemplateEntry, FlowTemplate>();
    /// <summary>
    /// IPFIX templates under the same kind of key, kept in their own table because they are stored
    /// as Batch rather than FlowTemplate.
    /// </summary>
    private Dictionary<TemplateEntry, Batch> ipfix_templates = new Dictionary<TemplateEntry, Batch>();

    /// <summary>
    /// Comma-separated UDP ports, read through GetSessionIds only when Start runs.
    /// </summary>
    private string listenPorts;
    private String logdir;
    private String filePrefix;
    private long maxLogFileSize;
    private FlowCollectorConfig.CompressionModeEnum compression;
    private FlowCollectorConfig.NewLogPeriodEnum newLogPer;
    private bool useExtensions;
    private bool enabled;
    private collector.Filters.FlowFilter filter;


    /// <summary>
    /// Sets the defaults: disabled, so there is no TCP server or broadcast; a limit of 10 × 1024 ×
    /// 1024 = 10485760 bytes; extensions on; and a new filter. The queue is shared with the caller,
    /// which reads the decoded records from it.
    /// </summary>
    public FlowFileWriter(ItemBuffer par_queue, ManualResetEvent par_mes)
    {
        SetEnabled(false);
        SetMaxFileSize(10485760L);
        SetUseExtensions(true);

        messageEvent = par_mes;
        queue = par_queue;
        SetFilePrefix(StringResolver.DecodeString(-1350747150));

        SetFlowFilter(new collector.Filters.FlowFilter());
    }

    public string GetFilePrefix()
    {
        return this.filePrefix;
    }

    public void SetFilePrefix(string value)
    {
        this.filePrefix = value;
    }

    public string GetOutputDirectory()
    {
        return this.logdir;
    }

    /// <summary>
    /// Used as given by Path.Combine in NFC_GenerateFileName; it is not created here, so the
    /// directory must exist before Start opens the first file.
    /// </summary>
    public void SetOutputDirectory(string value)
    {
        this.logdir = value;
    }

    public long GetMaxFileSize()
    {
        return this.maxLogFileSize;
    }

    /// <summary>
    /// Compared with the payload byte count after each write; zero or a negative value makes every
    /// datagram with a non-empty payload rotate the file.
    /// </summary>
    public void SetMaxFileSize(long value)
    {
        this.maxLogFileSize = value;
    }

    public FlowCollectorConfig.CompressionModeEnum GetCompressionMode()
    {
        return this.compression;
    }

    /// <summary>
    /// Read each time a file name is generated and a file is opened, so a change applies from the
    /// next rotation and the current file keeps its format.
    /// </summary>
    public void SetCompressionMode(FlowCollectorConfig.CompressionModeEnum value)
    {
        this.compression = value;
    }

    public FlowCollectorConfig.NewLogPeriodEnum GetNewLogPeriod()
    {
        return this.newLogPer;
    }

    /// <summary>
    /// Read by SetNextNewFile at Start and at each rotation, so a change applies from the next
    /// computed deadline.
    /// </summary>
    public void SetNewLogPeriod(FlowCollectorConfig.NewLogPeriodEnum value)
    {
        this.newLogPer = value;
    }

    public bool GetUseExtensions()
    {
        return this.useExtensions;
    }

    /// <summary>
    /// Passed to SetTimestamp on every decoded record.
    /// </summary>
    public void SetUseExtensions(bool value)
    {
        this.useExtensions = value;
    }

    public string GetSessionIds()
    {
        return this.listenPorts;
    }

    /// <summary>
    /// Takes effect only at the next Start, which splits the value on commas.
    /// </summary>
    public void SetSessionIds(string value)
    {
        this.listenPorts = value;
    }

    public bool IsEnabled()
    {
        return this.enabled;
    }

    /// <summary>
    /// Checked by NewTcpServer during Start and before every broadcast.
    /// </summary>
    public void SetEnabled(bool value)
    {
        this.enabled = value;
    }

    public collector.Filters.FlowFilter GetFlowFilter()
    {
        return this.filter;
    }

    /// <summary>
    /// Every decoded record is tested with this filter before it is queued.
    /// </summary>
    public void SetFlowFilter(collector.Filters.FlowFilter value)
    {
        this.filter = value;
    }

    /// <summary>
    /// Returns null when disabled, or when starting the server throws; in that case the exception
    /// is logged and the writer still starts without a TCP server.
    /// </summary>
    private TcpServer NewTcpServer()
    {
        if (IsEnabled() == false)
            return null;

        try
        {
            var server = new TcpServer();
            server.Start();
            Logger.LogStatus(ErrorResources.GetErrorText02());

            return server;
        }
        catch (Exception ex)
        {
            Logger.LogException(StringResolver.DecodeString(-1350747168), ex);
            return null;
        }
    }

    /// <summary>
    /// Adds one period to the given time instead of aligning to a boundary: EveryDay at 14:30 gives
    /// 14:30 the next day, not midnight. Any other period gives a deadline 50 years away, so only
    /// the size limit rotates files.
    /// </summary>
    private DateTime SetNextNewFile(DateTime currentTime)
    {
        switch (GetNewLogPeriod())
        {
            case FlowCollectorConfig.NewLogPeriodEnum.EveryHour:
                return currentTime.AddHours(1.0);
            case FlowCollectorConfig.NewLogPeriodEnum.EveryDay:
                return currentTime.AddDays(1.0);
            case FlowCollectorConfig.NewLogPeriodEnum.EveryMonth:
                return currentTime.AddMonths(1);
            default:
                return currentTime.AddYears(50);
        }
    }

    /// <summary>
    /// Must run before any datagram arrives, because handlers write through filewriter, and before
    /// Stop, which closes it; GetSessionIds must not return null, or Split throws.
    /// </summary>
    public void Start()
    {
        tcpServer = NewTcpServer();

        nextNewFileDate = SetNextNewFile(DateTime.Now);

        // The first file opens before any session listens, so the first datagram already has a
        // writer.
        file = NFC_CreateOrAppendFile(null, ref fileName);
        filewriter = new BinaryWriter(file);
        netflowCollectors = new List<FlowSession>();

        var v_ListenPorts = GetSessionIds();

        // Each piece is converted with Convert.ToInt32; a piece that fails, such as the empty one
        // in "2055,,9996", is dropped by the empty catch without a log entry, as is a failing
        // session constructor.
        foreach (var port in v_ListenPorts.Split(','))
        {
            try
            {
                var nfCollector = new FlowSession(Convert.ToInt32(port));
                nfCollector.AddRecordHandler(NFC_HandlePackets);
                netflowCollectors.Add(nfCollector);
            }
            catch { }
        }

        var listeningNFCs = new List<string>();

        // Opening is separate from creation, so a port that fails to open is logged and left out
        // of the listening list while the others still run.
        foreach (var nfc in netflowCollectors)
        {
            try
            {
                nfc.Initialize();
                listeningNFCs.Add(nfc.GetSessionId().ToString());
            }
            catch (Exception ex)
            {
                Logger.LogErrorPair(
                    StringResolver.DecodeString(-1350747185), nfc.GetSessionId().ToString(), ex.Message);
            }
        }

        started = true;

        Logger.LogStatusFormat(StringResolver.DecodeString(-1350747354), string.Join(StringResolver.DecodeString(-1350747297), listeningNFCs.ToArray()));
    }

    /// <summary>
    /// Sessions are shut down first so no new datagrams arrive, and the one-second pause comes
    /// before the writer closes, which gives a handler already inside NFC_UpdateIPLogFile time to
    /// finish its entry. Calling Stop before Start throws, since filewriter is still null.
    /// </summary>
    public void Stop()
    {
        started = false;

        if (netflowCollectors.Count > 0)
        {
            netflowCollectors.ForEach(nc => nc.Shutdown());
            netflowCollectors.Clear();
        }

        System.Threading.Thread.Sleep(1000);

        // Closing the BinaryWriter flushes it and closes the stream it wraps; for the compressed
        // modes, this is what completes the file.
        filewriter.Close();
        file.Close();
        file.Dispose();

        Logger.LogStatus(StringResolver.DecodeString(-1350747305));
    }

    public bool IsStarted()
    {
        return started;
    }

    /// <summary>
    /// Runs on the receiving session's thread for each datagram, and sessions on different ports
    /// may run it at the same time. The remote end point is cast to IPEndPoint; its address goes
    /// into the log entry and into each decoded record's server.
    /// </summary>
    private void NFC_HandlePackets(ReceiveState par_value)
    {
        var rawData = par_value.buffer;
        var addRecivedData = par_value.count;
        var receivedIPEndpoint = (IPEndPoint)par_value.remoteEndPoint;
        var iPAddress = receivedIPEndpoint.Address;

        NFC_UpdateIPLogFile(rawData, addRecivedData, iPAddress);

        NFC_UpdateFlowFilter(rawData, addRecivedData, iPAddress, queue);

        // Broadcasts the records of the queue snapshot that follow the last one broadcast. When that
        // one has left the queue (the aggregator takes all records at once), every record held is new.
        if (IsEnabled())
        {
            // The snapshot is taken after this datagram's records were queued, so they are
            // included. Example: with five records and lastBroadcast at index 2, indexes 3 and 4
            // are sent.
            List<SessionRecord> records = queue.Snapshot();
            if (records != null && records.Count > 0)
            {
                try
                {
                    for (int i = records.LastIndexOf(lastBroadcast) + 1; i < records.Count; i++)
                    {
                        var line = string.Format(StringResolver.DecodeString(-1350747464),
                            records[i].Server,
                            records[i].Port,
                            records[i].TranslatedPort,
                            records[i].GetClientAddressText(),
                            records[i].GetServerAddressText(),
                            records[i].GetLocalPort(),
                            records[i].GetRemotePort(),
                            records[i].ReceivedBytes,
                            records[i].SentBytes,
                            records[i].ProtocolNumber,
                            records[i].Reserved,
                            records[i].GetDirection(),
                            records[i].GetSequence(),
                            records[i].GetTimestamp().ToString(StringResolver.DecodeString(-1350747398)));
                        tcpServer.Broadcast(line);
                        // lastBroadcast moves only after Broadcast returns, so when Broadcast
                        // throws, the record that failed and those after it are sent again with
                        // the next datagram.
                        lastBroadcast = records[i];
                    }
                }
                catch (Exception ex)
                {
                    Logger.LogException(StringResolver.DecodeString(-1350747422), ex);
                }
            }
        }
    }

    /// <summary>
    /// Checks that count bytes starting at pointer lie within the received data. Example: pointer
    /// 1000, end 1024 and count 24 give true, while count 25 gives false; a negative count is
    /// rejected.
    /// </summary>
    private static bool HasBytes(IntPtr pointer, IntPtr end, long count)
    {
        return count >= 0 && pointer.ToInt64() + count <= end.ToInt64();
    }

    /// <summary>
    /// Parsing runs under a lock on this instance, so datagrams from all ports are decoded one at a
    /// time and the template tables and queue writes happen in sequence. Each read is preceded by a
    /// HasBytes check against the end of the received bytes; a failed check ends the current loop
    /// rather than the whole method.
    /// </summary>
    private void NFC_UpdateFlowFilter(
      byte[] rawData, int addRecivedData,
      IPAddress iPAddress, ItemBuffer queue)
    {
        lock (this)
        {
            IntPtr pointer = IntPtr.Zero;
            IntPtr dataPointerEnd = IntPtr.Zero;

            try
            {
                // The buffer is pinned so the raw pointers taken from it stay valid while structs
                // are read; the handle is freed on the early return and again after the version
                // switch.
                var rawDataHandle = GCHandle.Alloc(rawData, GCHandleType.Pinned);
                pointer = rawDataHandle.AddrOfPinnedObject();
                // The end is the start plus the received count, not the buffer length, so bytes
                // past the datagram in a reused buffer are never read.
                dataPointerEnd = MarshalExtensions.Offset(pointer, addRecivedData);

                if (!HasBytes(pointer, dataPointerEnd, Marshal.SizeOf(typeof(PortPair))))
                {
                    rawDataHandle.Free();
                    return;
                }

                // The field named SourcePort holds the version, and for version 5 the field named
                // DestinationPort holds the record count; both arrive in network byte order and
                // are swapped before use.
                var nfPackHeader = MarshalExtensions.ReadStruct<PortPair>(pointer);
                nfPackHeader.SourcePort = NetworkByteHelper.SwapUInt16Bytes(nfPackHeader.SourcePort);
                nfPackHeader.DestinationPort = NetworkByteHelper.SwapUInt16Bytes(nfPackHeader.DestinationPort);
                pointer = MarshalExtensions.OffsetBySize<PortPair>(pointer);

                // Versions other than 5, 9 and 10 match no case, so such a datagram is only
                // written to the log file.
                switch (nfPackHeader.SourcePort)
                {
                    case 5:
                    {
                        if (!HasBytes(pointer, dataPointerEnd, Marshal.SizeOf(typeof(SmallRecordBlock))))
                            break;

                        // Field2 is swapped and used as the timestamp of every record in the
                        // packet, and Flag2 together with the sender address forms the exporter
                        // endpoint.
                        var v5Header = MarshalExtensions.ReadStruct<SmallRecordBlock>(pointer);
                        v5Header.Field2 = NetworkByteHelper.SwapUInt32Bytes(v5Header.Field2);
                        v5Header.Field4 = NetworkByteHelper.SwapUInt32Bytes(v5Header.Field4);
                        pointer = MarshalExtensions.OffsetBySize<SmallRecordBlock>(pointer);

                        // Reads up to the header's count of fixed-size records and stops early
                        // when the datagram is shorter than the count claims. Example: a count of
                        // 30 with room for 12 records yields 12.
                        for (int i = 0; i < nfPackHeader.DestinationPort; i++)
                        {
                            if (!HasBytes(pointer, dataPointerEnd, Marshal.SizeOf(typeof(LongRecordBlock))))
                                break;

                            try
                            {
                                var message = NativeRecordReader.ReadRecord(pointer);
                                message.SetTimestamp(v5Header.Field2, GetUseExtensions());
                                message.Server = new HostEndpoint(v5Header.Flag2, iPAddress);
                                // Only records the filter accepts are queued, but the pointer
                                // advances in either case.
                                if (GetFlowFilter().TestPacket(message))
                                {
                                    queue.Enqueue(message);
                                }

                                pointer = MarshalExtensions.OffsetBySize<LongRecordBlock>(pointer);
                            }
                            catch (OutOfMemoryException)
                            {
                                // An OutOfMemoryException empties the shared queue, and the loop
                                // goes on with the next iteration.
                                queue.DequeueAll();
                            }
                            catch (Exception ex)
                            {
                                Logger.LogException(StringResolver.DecodeString(-1350747600), ex);
                            }
                        }
                        break;
                    }

                    case 9:
                    {
                        if (!HasBytes(pointer, dataPointerEnd, Marshal.SizeOf(typeof(FourWordBlock))))
                            break;

                        // Word2 is swapped and used as the timestamp. Word4 is used unswapped,
                        // both in the exporter endpoint and as the source id in template keys, so
                        // stores and lookups agree on its byte order.
                        var nfPackHeader1 = MarshalExtensions.ReadStruct<FourWordBlock>(pointer);
                        var exporter = new HostEndpoint(nfPackHeader1.Word4, iPAddress);
                        nfPackHeader1.Word2 = NetworkByteHelper.SwapUInt32Bytes(nfPackHeader1.Word2);
                        pointer = MarshalExtensions.OffsetBySize<FourWordBlock>(pointer);

                        // Walks the sets one after another until the pointer reaches the end of
                        // the received bytes; a continue inside this do-while jumps to that end
                        // test.
                        do
                        {
                            int setHeaderSize = Marshal.SizeOf(typeof(NFStructures.V9TemplateSetHeader));
                            if (!HasBytes(pointer, dataPointerEnd, setHeaderSize))
                                break;

                            var setHeader = MarshalExtensions.ReadStruct<NFStructures.V9TemplateSetHeader>(pointer);
                            pointer = MarshalExtensions.OffsetBySize<NFStructures.V9TemplateSetHeader>(pointer);
                            // The set length includes the set header, which is why setHeaderSize
                            // is subtracted from it below.
                            setHeader.flowsetID = NetworkByteHelper.SwapUInt16Bytes(setHeader.flowsetID);
                            setHeader.flowsetLength = NetworkByteHelper.SwapUInt16Bytes(setHeader.flowsetLength);

                            // A length shorter than the header or longer than the remaining bytes
                            // ends the walk, which also prevents an endless loop when the length
                            // is zero.
                            if (setHeader.flowsetLength < setHeaderSize ||
                                !HasBytes(pointer, dataPointerEnd, setHeader.flowsetLength - setHeaderSize))
                                break;

                            // Set ids above 255 mark data sets, and the id names the template that
                            // describes them.
                            if (setHeader.flowsetID > 255)
                            {
                                try
                                {
                                    FlowTemplate tempCreate = null;
                                    var templKey = new TemplateEntry();
                                    templKey.TemplateId = setHeader.flowsetID;
                                    templKey.ExporterAddress = NetworkByteHelper.IpAddressToUInt32(iPAddress);
                                    templKey.SourceId = nfPackHeader1.Word4;

                                    // Data for a template that has not been received yet is
                                    // skipped without decoding; it is not held for later.
                                    if (templates.TryGetValue(templKey, out tempCreate))
                                    {
                                        // The record count is the set's data length divided by
                                        // template data length. For example, a 100-byte set with
                                        // 24-byte records gives 4; padding after the last record
                                        // gives no further slot.
                                        var packets = tempCreate.GetDataLength() == 0 ? 0 : (setHeader.flowsetLength - setHeaderSize) / tempCreate.GetDataLength();
                                        for (var y = 0; y < packets; y++)
                                        {
                                            // Each record starts y times the template's data
                                            // length after the start of the set's data.
                                            var recordPointer = MarshalExtensions.Offset(pointer, y * tempCreate.GetDataLength());
                                            if (!HasBytes(recordPointer, dataPointerEnd, tempCreate.GetDataLength()))
                                                break;

                                            var packet = FieldReader.NetFlowPacket9(recordPointer, tempCreate);
                                            packet.SetTimestamp(nfPackHeader1.Word2, GetUseExtensions());
                                            packet.Server = exporter;
                                            if (GetFlowFilter().TestPacket(packet))
                                            {
                                                queue.Enqueue(packet);
                                            }
                                        }
                                    }

                                    // The pointer moves to the end of the set, which is the set
                                    // length less the header that was already passed.
                                    // This happens even when no template is known, so unknown data
                                    // sets are skipped.
                                    pointer = MarshalExtensions.Offset(pointer, setHeader.flowsetLength - setHeaderSize);
                                }
                                catch (Exception ex)
                                {
                                    Logger.LogException(StringResolver.DecodeString(-1350747616), ex);
                                }
                                continue;
                            }

                            // Set id 0 is a template set, holding one or more template definitions
                            // in a row.
                            if (setHeader.flowsetID == 0)
                            {
                                try
                                {
                                    // parsedLength starts at the set header size and grows with
                                    // each template until it reaches the set length, which ends
                                    // the inner loop.
                                    int parsedLength = Marshal.SizeOf(typeof(NFStructures.V9TemplateSetHeader));
                                    do
                                    {
                                        if (!HasBytes(pointer, dataPointerEnd, Marshal.SizeOf(typeof(NFStructures.V9TemplateHeader))))
                                            break;

                                        var templateHeader = MarshalExtensions.ReadStruct<NFStructures.V9TemplateHeader>(pointer);
                                        templateHeader.templateId = NetworkByteHelper.SwapUInt16Bytes(templateHeader.templateId);
                                        templateHeader.fieldCount = NetworkByteHelper.SwapUInt16Bytes(templateHeader.fieldCount);
                                        pointer = MarshalExtensions.OffsetBySize<NFStructures.V9TemplateHeader>(pointer);
                                        parsedLength += Marshal.SizeOf(typeof(NFStructures.V9TemplateField));

                                        if (templateHeader.templateId > 255)
                                        {
                                            // The whole field list must fit in the received bytes
                                            // before any field is read; the count is widened to
                                            // long, so the product cannot overflow.
                                            if (!HasBytes(pointer, dataPointerEnd, (long)templateHeader.fieldCount * Marshal.SizeOf(typeof(NFStructures.V9TemplateField))))
                                                break;

                                            var template = new FlowTemplate(templateHeader.templateId);
                                            for (int f = 0; f < templateHeader.fieldCount; f++)
                                            {
                                                var field = MarshalExtensions.ReadStruct<NFStructures.V9TemplateField>(pointer);
                                                // Type and length are swapped before AddFieldEntry,
                                                // so the template holds them in host order.
                                                field.Type = NetworkByteHelper.SwapUInt16Bytes(field.Type);
                                                field.Length = NetworkByteHelper.SwapUInt16Bytes(field.Length);
                                                template.AddFieldEntry(field);
                                                pointer = MarshalExtensions.OffsetBySize<NFStructures.V9TemplateField>(pointer);
                                            }

                                            parsedLength += templateHeader.fieldCount * Marshal.SizeOf(typeof(NFStructures.V9TemplateField));

                                            var templKey = new TemplateEntry();
                                            templKey.TemplateId = templateHeader.templateId;
                                            templKey.ExporterAddress = NetworkByteHelper.IpAddressToUInt32(iPAddress);
                                            templKey.SourceId = nfPackHeader1.Word4;

                                            // A template received again for the same key replaces
                                            // the earlier one, so later data sets are decoded with
                                            // the newest definition.
                                            lock (templates)
                                            {
                                                if (templates.ContainsKey(templKey))
                                                {
                                                    templates.Remove(templKey);
                                                    templates.Add(templKey, template);
                                                }
                                                else
                                                {
                                                    templates.Add(templKey, template);
                                                }
                                            }
                                        }
                                    } while (parsedLength < setHeader.flowsetLength);
                                }
                                catch (Exception ex)
                                {
                                    Logger.LogException(StringResolver.DecodeString(-1350747632), ex);
                                }
                                continue;
                            }

                            // Set id 1, an options template set, is skipped whole; any other id
                            // from 2 to 255 ends the walk for this datagram.
                            if (setHeader.flowsetID != 1)
                                break;

                            try
                            {
                                pointer = MarshalExtensions.Offset(pointer, setHeader.flowsetLength - setHeaderSize);
                            }
                            catch (Exception ex)
                            {
                                Logger.LogException(StringResolver.DecodeString(-1350747528), ex);
                            }
                        } while (pointer.ToInt64() < dataPointerEnd.ToInt64());
                        break;
                    }

                    case 10:
                    {
                        if (!HasBytes(pointer, dataPointerEnd, Marshal.SizeOf(typeof(ThreeWordBlock))))
                            break;

                        // Word1 is swapped and used as the timestamp; Word3, left unswapped, forms
                        // the exporter endpoint and the source id part of each template key.
                        var ipfixHeader = MarshalExtensions.ReadStruct<ThreeWordBlock>(pointer);
                        pointer = MarshalExtensions.OffsetBySize<ThreeWordBlock>(pointer);
                        ipfixHeader.Word1 = NetworkByteHelper.SwapUInt32Bytes(ipfixHeader.Word1);
                        var exporter = new HostEndpoint(ipfixHeader.Word3, iPAddress);

                        do
                        {
                            int setHeaderSize = Marshal.SizeOf(typeof(NFStructures.V9TemplateSetHeader));
                            // The bound uses the larger of the two header sizes, so reading the
                            // IPFIX header cannot pass the end whichever type is larger.
                            if (!HasBytes(pointer, dataPointerEnd, Math.Max(setHeaderSize, Marshal.SizeOf(typeof(NFStructures.IpfixFlowsetHeader)))))
                                break;

                            var setHeader = MarshalExtensions.ReadStruct<NFStructures.IpfixFlowsetHeader>(pointer);
                            pointer = MarshalExtensions.OffsetBySize<NFStructures.V9TemplateSetHeader>(pointer);
                            setHeader.setId = NetworkByteHelper.SwapUInt16Bytes(setHeader.setId);
                            setHeader.setLength = NetworkByteHelper.SwapUInt16Bytes(setHeader.setLength);

                            if (setHeader.setLength < setHeaderSize ||
                                !HasBytes(pointer, dataPointerEnd, setHeader.setLength - setHeaderSize))
                                break;

                            if (setHeader.setId > 255)
                            {
                                try
                                {
                                    var templKey = new TemplateEntry();
                                    templKey.TemplateId = setHeader.setId;
                                    templKey.ExporterAddress = NetworkByteHelper.IpAddressToUInt32(iPAddress);
                                    templKey.SourceId = ipfixHeader.Word3;

                                    Batch tempCreate = null;
                                    if (ipfix_templates.TryGetValue(templKey, out tempCreate))
                                    {
                                        // Record size comes from GetTotalSize of the stored
                                        // template. Example: if 72 bytes remain after the header
                                        // and records are 18 bytes, 72 / 18 gives 4 records.
                                        var packets = tempCreate.GetTotalSize() == 0 ? 0 : (setHeader.setLength - setHeaderSize) / tempCreate.GetTotalSize();
                                        for (var y = 0; y < packets; y++)
                                        {
                                            var recordPointer = MarshalExtensions.Offset(pointer, y * tempCreate.GetTotalSize());
                                            if (!HasBytes(recordPointer, dataPointerEnd, tempCreate.GetTotalSize()))
                                                break;

                                            var packet = FieldReader.NetFlowPacket10(recordPointer, tempCreate);
                                            packet.SetTimestamp(ipfixHeader.Word1, GetUseExtensions());
                                            packet.Server = exporter;
                                            if (GetFlowFilter().TestPacket(packet))
                                            {
                                                queue.Enqueue(packet);
                                            }
                                        }
                                    }

                                    pointer = MarshalExtensions.Offset(pointer, setHeader.setLength - setHeaderSize);
                                }
                                catch (OutOfMemoryException)
                                {
                                    queue.DequeueAll();
                                }
                                catch (Exception ex)
                                {
                                    Logger.LogException(StringResolver.DecodeString(-1350747554), ex);
                                }
                                continue;
                            }

                            // Set id 2 is the IPFIX template set. Unlike the v9 branch it has no
                            // local try, so an exception here leaves through the outer handler,
                            // and the rest of the datagram is not parsed.
                            if (setHeader.setId == 2)
                            {
                                int parsedLength = Marshal.SizeOf(typeof(NFStructures.IpfixFlowsetHeader));
                                do
                                {
                                    if (!HasBytes(pointer, dataPointerEnd, Marshal.SizeOf(typeof(NFStructures.V9TemplateHeader))))
                                        break;

                                    var templateHeader = MarshalExtensions.ReadStruct<NFStructures.V9TemplateHeader>(pointer);
                                    templateHeader.templateId = NetworkByteHelper.SwapUInt16Bytes(templateHeader.templateId);
                                    templateHeader.fieldCount = NetworkByteHelper.SwapUInt16Bytes(templateHeader.fieldCount);
                                    pointer = MarshalExtensions.OffsetBySize<NFStructures.V9TemplateHeader>(pointer);
                                    parsedLength += Marshal.SizeOf(typeof(NFStructures.V9TemplateHeader));

                                    if (templateHeader.templateId > 255)
                                    {
                                        if (!HasBytes(pointer, dataPointerEnd, (long)templateHeader.fieldCount * Marshal.SizeOf(typeof(NFStructures.V9TemplateField))))
                                            break;

                                        var batch = new Batch(templateHeader.templateId);
                                        for (int f = 0; f < templateHeader.fieldCount; f++)
                                        {
                                            var field = MarshalExtensions.ReadStruct<NFStructures.V9TemplateField>(pointer);
                                            // The type is cast to FieldType and the length swapped
                                            // before the entry is added.
                                            var fieldType = (FieldType)NetworkByteHelper.SwapUInt16Bytes(field.Type);
                                            batch.AddEntry(fieldType, NetworkByteHelper.SwapUInt16Bytes(field.Length));
                                            pointer = MarshalExtensions.OffsetBySize<NFStructures.V9TemplateField>(pointer);
                                        }

                                        parsedLength += batch.GetSecondaryCount() * 4;

                                        var templKey = new TemplateEntry();
                                        templKey.TemplateId = templateHeader.templateId;
                                        templKey.ExporterAddress = NetworkByteHelper.IpAddressToUInt32(iPAddress);
                                        templKey.SourceId = ipfixHeader.Word3;

                                        // As in the v9 branch, a repeated key replaces the stored
                                        // template with the newer one.
                                        lock (ipfix_templates)
                                        {
                                            if (ipfix_templates.ContainsKey(templKey))
                                            {
                                                ipfix_templates.Remove(templKey);
                                                ipfix_templates.Add(templKey, batch);
                                            }
                                            else
                                            {
                                                ipfix_templates.Add(templKey, batch);
                                            }
                                        }
                                    }
                                } while (parsedLength < setHeader.setLength);
                            }
                            else
                            {
                                // Set id 3, an options template set, is skipped whole; any other
                                // id up to 255 ends the walk.
                                if (setHeader.setId != 3)
                                    break;

                                try
                                {
                                    pointer = MarshalExtensions.Offset(pointer, setHeader.setLength - setHeaderSize);
                                }
                                catch (Exception ex)
                                {
                                    Logger.LogException(StringResolver.DecodeString(-1350747576), ex);
                                }
                            }
                        } while (pointer.ToInt64() < dataPointerEnd.ToInt64());
                        break;
                    }
                }

                try
                {
                    // The empty catch keeps a failure while unpinning from reaching the outer
                    // handlers.
                    rawDataHandle.Free();
                }
                catch (Exception)
                {
                }
            }
            catch (OutOfMemoryException)
            {
                // Out of memory anywhere in parsing empties the shared queue; other exceptions are
                // logged and decoding of this datagram stops, although its raw bytes are already
                // in the log file.
                queue.DequeueAll();
            }
            catch (Exception ex)
            {
                Logger.LogException(StringResolver.DecodeString(-1350747725), ex);
            }
        }
    }

    /// <summary>
    /// Appends one entry per datagram: the address byte count as a 4-byte little-endian integer (4
    /// for IPv4, 16 for IPv6), the address bytes, the payload length as another 4-byte integer,
    /// then the payload.
    /// </summary>
    private void NFC_UpdateIPLogFile(byte[] rawData, int addRecivedData, IPAddress iPAddress)
    {
        // Sessions on different ports call this method at the same time. The lock keeps each entry
        // together in one piece. The lock uses a separate object because the writer is
        // replaced below.
        lock (fileLock)
        {
            filewriter.Write(iPAddress.GetAddressBytes().Length);
            filewriter.Write(iPAddress.GetAddressBytes());
            filewriter.Write(addRecivedData);
            filewriter.Write(rawData, 0, addRecivedData);

            try
            {
                // Only payload bytes are counted: an IPv4 datagram of 1000 bytes writes a
                // 1012-byte entry but adds only 1000.
                currentFileSize += addRecivedData;
            }
            catch { ;}

            // Rotation is checked after the write, so the entry that crosses the limit stays in
            // the old file. Example: at the default limit of 10485760, a size of 10485000 plus a
            // 1500-byte datagram gives 10486500, so the next entry goes to a new file.
            if (currentFileSize > GetMaxFileSize() || DateTime.Now > nextNewFileDate)
            {
                // Closing the writer also closes the stream it wraps, which completes a compressed
                // file before the next one is opened.
                filewriter.Close();
                // The next deadline is moved one period forward from the current time, so a long
                // idle gap causes only one rotation.
                nextNewFileDate = SetNextNewFile(DateTime.Now);
                file = NFC_CreateOrAppendFile(file, ref fileName);
                filewriter = new BinaryWriter(file);
            }
        }
    }

    /// <summary>
    /// Builds the path from the output directory and a format string chosen by compression mode,
    /// passing the prefix and the formatted current time as its two arguments. Because the name
    /// depends on the time, two rotations whose times format to the same text get the same name.
    /// </summary>
    private string NFC_GenerateFileName()
    {
        string ext = string.Empty;

        switch (GetCompressionMode())
        {
            case FlowCollectorConfig.CompressionModeEnum.None:
                ext = MessageResources.GetMessageText01();
                break;
            case FlowCollectorConfig.CompressionModeEnum.Zip:
                ext = MessageResources.GetMessageText09();
                break;
            case FlowCollectorConfig.CompressionModeEnum.Bzip:
                ext = MessageResources.GetMessageText03();
                break;
            default:
                ext = MessageResources.GetMessageText01();
                break;
        }

        return Path.Combine(GetOutputDirectory(), string.Format(ext, GetFilePrefix(), DateTime.Now.ToString(StringResolver.DecodeString(-1350747860))));
    }

    /// <summary>
    /// Closes the previous stream when one is given, writes the new name through the ref parameter
    /// so the caller's fileName field is updated, and resets the size counter. The counter starts
    /// at zero even when the file already exists, so the size limit covers only bytes written since
    /// this open.
    /// </summary>
    private Stream NFC_CreateOrAppendFile(Stream orig, ref string fn)
    {
        if (orig != null)
        {
            orig.Close();
            orig.Dispose();
        }

        fn = NFC_GenerateFileName();
        currentFileSize = 0;

        switch (GetCompressionMode())
        {
            case FlowCollectorConfig.CompressionModeEnum.None:
                // Append keeps an existing file with the same name and adds new entries after
                // its old bytes.
                return new FileStream(fn, FileMode.Append, FileAccess.Write, FileShare.Read);
            case FlowCollectorConfig.CompressionModeEnum.Zip:
                // Every entry goes into a single archive entry opened here, compressed at the
                // fastest level.
                var zipfile = new ZipOutputStream(fn);
                zipfile.CompressionLevel = Ionic.Zlib.CompressionLevel.BestSpeed;
                zipfile.PutNextEntry(MessageResources.GetMessageText02());
                return zipfile;
            case FlowCollectorConfig.CompressionModeEnum.Bzip:
                // The mode named Bzip writes GZip data through Ionic.Zlib over an appended file;
                // because leaveOpen is false, closing the GZip stream closes the file too.
                var fs = new FileStream(fn, FileMode.Append, FileAccess.Write, FileShare.Read);
                var bzipfile = new Ionic.Zlib.GZipStream(fs, Ionic.Zlib.CompressionMode.Compress, false);
                return bzipfile;
            default:
                return new FileStream(fn, FileMode.Append, FileAccess.Write, FileShare.Read);
        }

    }
}
