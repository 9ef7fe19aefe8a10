/*
 * Holds one captured network session: addresses and ports before and after translation, byte
 * counts, payloads and raw start and end times. Callers write the public fields directly, while
 * timestamp, ports, direction, state and sequence sit behind get and set pairs. The other methods
 * derive display values from these: a DateTime from a capture time, the port to report, a
 * duration, address text and a fixed-width row.
 */
using System;
using System.Net;
using System.Data.SqlClient;


using System.Net.Sockets;

public sealed class SessionRecord
    {
    public HostEndpoint Server;

    private DateTime timestamp;

    /// <summary>
    /// ClientAddress and ServerAddress keep the first octet in the most significant byte, which is
    /// why the text getters swap them before building an IPAddress.
    /// </summary>
    public uint ClientAddress;
    public uint ServerAddress;

    public uint TranslatedClientAddress;
    public uint TranslatedServerAddress;

    public ulong SentBytes;
    public ulong ReceivedBytes;

    public uint   SessionId;
    public uint   ProtocolNumber;

    public uint   Reserved;
    public byte[] RequestPayload;
    public byte[] ResponsePayload;
    public ushort   Port;
    public ushort   TranslatedPort;

    public byte     SourceType;
    public byte     TargetType;
    
    public byte[] RawData;

    private ushort localPort;
    private ushort remotePort;

    byte direction;

    byte state;

    uint sequence;

    public byte InitialWindow = 32;
    public byte WindowSize = 32;

    /// <summary>
    /// Both raw times default to 1, so CalculateDuration on a fresh record subtracts equal values,
    /// gets 0 and returns 1.
    /// </summary>
    public uint StartTimeRaw = 1;
    public uint EndTimeRaw = 1;

    public SessionRecord ()
        {
        }


    // convert to local time and DateTime type
    public void SetTimestamp (uint pcaptime, bool toLocal)
        {
        // The capture time counts seconds from the Unix epoch, so 86400 gives 1970-01-02 00:00.
        // The epoch value has Unspecified kind, which ToLocalTime treats as UTC.
        DateTime PCapDateTime = new DateTime (1970, 1, 1, 0, 0, 0);

        this.timestamp = PCapDateTime.AddSeconds (pcaptime);

        if (toLocal)
            this.timestamp = this.timestamp.ToLocalTime ();            
        }


    public DateTime GetTimestamp ()  { return this.timestamp; }


    public ushort GetLocalPort () { return this.localPort; }


    public void SetLocalPort (ushort value) { this.localPort = value; }


    public ushort GetRemotePort ()
        {
        return this.remotePort;
        }


    public void SetRemotePort (ushort value)
        { 
        this.remotePort = value; 
        }


    public byte GetDirection () { return this.direction; }

    public void SetDirection (byte value) { this.direction = value; }


    public byte GetState () { return this.state; }

    public void SetState (byte value) { this.state = value; }


    // port if set, else the translated port
    public ushort GetEffectivePort ()
        {
        // A zero Port counts as not set, so the translated port is reported instead.
        if (this.Port != 0)
            return this.Port;
        
        return this.TranslatedPort;
        }


    public uint GetSequence () { return this.sequence; }

    public void SetSequence (uint value) { this.sequence = value; }


    public uint CalculateDuration () {

        try
            {
            // The raw times are kept in the opposite byte order and are swapped back before the
            // subtraction.
            uint start  = NetworkByteHelper.SwapUInt32Bytes (this.StartTimeRaw);
            uint end    = NetworkByteHelper.SwapUInt32Bytes (this.EndTimeRaw);

            // Unsigned subtraction: when end is earlier than start the result wraps to a huge value,
            // which the 10000 limit below turns into 1.
            uint passed   = (end - start) /1000;
            
            // The result is clamped so that anything outside 1..10000 becomes 1; for example start
            // 2000 and end 5000 give 3.
            if (passed < 1)        passed = 1;
            if (passed > 10000)    passed = 1;

            return passed;
            }
        catch
            {
            return 1;
            }
        }


    // tostring for records routines
    public string GetServerName ()
        {
        // Server must be assigned first; a null Server throws here.
        return this.Server.Address.ToString ();
        }


    public string GetClientAddressText ()
        {
        return NetworkByteHelper.UInt32ToIpString (this.ClientAddress);
        }


    public string GetServerAddressText ()
        {
        return NetworkByteHelper.UInt32ToIpString (this.ServerAddress);
        }


    public override string ToString ()
        {
        // Fixed-width columns; the format names 12 slots, one for each argument passed.
        string row = "{0,23}{1,17}{2,17}{3,11}{4,4}{5,7}{6,7}{7,7}{8,5}{9,5}{10,7}{11,7}";

        // The translated addresses go straight to IPAddress, whose constructor takes the first
        // octet from the lowest byte, without the swap the text getters apply.
        return string.Format (row, this.GetTimestamp().ToString(), new IPAddress (this.TranslatedClientAddress), new IPAddress (this.TranslatedServerAddress),
                               this.SentBytes, 130, this.TranslatedPort, this.Port, this.ReceivedBytes, this.SentBytes, this.ProtocolNumber,
                               this.SourceType, this.TargetType);
        }


    public SessionRecord CloneSession ()
        {
        // MemberwiseClone is shallow: the payload arrays, RawData and Server are shared with the
        // copy, so changing their contents affects both records.
        return (SessionRecord)this.MemberwiseClone();
        }
    }
