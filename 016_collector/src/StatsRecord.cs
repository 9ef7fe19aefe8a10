/*
 * Holds one accounting row: source, target and protocol ids, a decimal charge, start and end times
 * and a byte count.
 */
using System;
using System.Net.Sockets;
using System.Xml.Serialization;
using System.Data.SqlClient;
using System.ServiceProcess;
using System.Security.Cryptography.X509Certificates;



public sealed class StatsRecord
    {
    /// <summary>
    /// Every field is private and set only by the constructor, and no member changes it afterwards,
    /// so the getters always return the values the record was built with.
    /// </summary>
    private int sourceId; private int targetId;
    private int protocolId; private decimal charge;
    private DateTime startTime; private DateTime endTime;
    private ulong byteCount;

    /// <summary>
    /// Arguments are stored as given, with no checks, so an end time earlier than the start time or
    /// a zero byte count is kept as it is.
    /// </summary>
    public StatsRecord (int sourceId, int targetId, int protocolId, decimal charge, DateTime startTime, DateTime endTime, ulong byteCount)
        {
        this.sourceId   = sourceId;
        this.targetId   = targetId;
        this.protocolId = protocolId;
        this.charge     = charge;
        this.startTime  = startTime;
        this.endTime    = endTime;
        this.byteCount  = byteCount;
        }

    public int GetSourceId  () { return this.sourceId; }
    public int GetTargetId   () { return this.targetId; }
    public int GetProtocolId    () { return this.protocolId; }
    public decimal GetCharge () { return this.charge; }
    public DateTime GetStartTime  () { return this.startTime; }
    public DateTime GetEndTime  () { return this.endTime; }
    public ulong GetByteCount    () { return this.byteCount; }
    }
