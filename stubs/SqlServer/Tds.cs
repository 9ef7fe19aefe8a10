// A stand-in for SQL Server for this project's tests and runs: the TDS 7.4 side (packets, PRELOGIN, LOGIN7, tokens, types).
using System.Net.Sockets;
using System.Numerics;
using System.Text;

namespace SqlServerStandIn;

/// <summary>A column or parameter type as TDS describes it (TYPE_INFO).</summary>
class TypeInfo
{
    public byte Type; public int Len; public byte Prec, Scale; public bool Plp;
    public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
    public static TypeInfo Int(int len) => new() { Type = 0x26, Len = len };
    public static TypeInfo NVarChar(bool max) => new() { Type = 0xE7, Len = max ? 0xFFFF : 8000, Plp = max };
    public static TypeInfo VarBin(bool max) => new() { Type = 0xA5, Len = max ? 0xFFFF : 8000, Plp = max };

    public static TypeInfo Read(BinaryReader r)
    {
        var t = new TypeInfo { Type = r.ReadByte() };
        switch (t.Type)
        {
            case 0x30: case 0x32: t.Len = 1; break;
            case 0x34: t.Len = 2; break;
            case 0x38: case 0x3A: case 0x3B: case 0x7A: t.Len = 4; break;
            case 0x3C: case 0x3D: case 0x3E: case 0x7F: t.Len = 8; break;
            case 0x1F: break;
            case 0x24: case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: t.Len = r.ReadByte(); break;
            case 0x6A: case 0x6C: case 0x37: case 0x3F: t.Len = r.ReadByte(); t.Prec = r.ReadByte(); t.Scale = r.ReadByte(); break;
            case 0x28: break;
            case 0x29: case 0x2A: case 0x2B: t.Scale = r.ReadByte(); break;
            case 0xA7: case 0xAF: case 0xE7: case 0xEF: t.Len = r.ReadUInt16(); r.ReadBytes(5); t.Plp = t.Len == 0xFFFF; break;
            case 0xA5: case 0xAD: t.Len = r.ReadUInt16(); t.Plp = t.Len == 0xFFFF; break;
            case 0x23: case 0x63: t.Len = r.ReadInt32(); r.ReadBytes(5); break;
            case 0x22: case 0x62: t.Len = r.ReadInt32(); break;
            case 0xF1: if (r.ReadByte() != 0) { r.ReadBytes(r.ReadByte() * 2); r.ReadBytes(r.ReadByte() * 2); r.ReadBytes(r.ReadUInt16() * 2); } t.Plp = true; break;
            case 0x27: case 0x2F: t.Len = r.ReadByte(); r.ReadBytes(5); break;
            case 0x25: case 0x2D: t.Len = r.ReadByte(); break;
            default: throw new SqlError(8000 + t.Type, $"The stand-in does not support TDS type 0x{t.Type:X2}.");
        }
        return t;
    }

    /// <summary>Reads a value of this type; inRow: text/ntext/image carry a text pointer (ROW token of a bulk load).</summary>
    public object ReadValue(BinaryReader r, bool inRow = false)
    {
        byte[] b;
        switch (Type)
        {
            case 0x1F: return null;
            case 0x30: case 0x32: case 0x34: case 0x38: case 0x3A: case 0x3B: case 0x7A: case 0x3C: case 0x3D: case 0x3E: case 0x7F:
                return Decode(r.ReadBytes(Len));
            case 0x24: case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x6A: case 0x6C: case 0x37: case 0x3F:
            case 0x28: case 0x29: case 0x2A: case 0x2B: case 0x27: case 0x2F: case 0x25: case 0x2D:
                { int n = r.ReadByte(); return n == 0 && Type != 0x27 && Type != 0x25 ? null : Decode(r.ReadBytes(n)); }
            case 0x23: case 0x63: case 0x22:
                if (inRow) { int p = r.ReadByte(); if (p == 0) return null; r.ReadBytes(p + 8); }
                { int n = r.ReadInt32(); return n == -1 ? null : Decode(r.ReadBytes(n)); }
            case 0x62: { int n = r.ReadInt32(); if (n == 0) return null; b = r.ReadBytes(n); var vt = new TypeInfo { Type = b[0] }; return vt.DecodeVariant(b); }
            default:
                if (Plp)
                {
                    ulong total = r.ReadUInt64(); if (total == ulong.MaxValue) return null;
                    var ms = new MemoryStream();
                    for (int n = r.ReadInt32(); n != 0; n = r.ReadInt32()) ms.Write(r.ReadBytes(n));
                    return Decode(ms.ToArray());
                }
                { int n = r.ReadUInt16(); return n == 0xFFFF ? null : Decode(r.ReadBytes(n)); }
        }
    }

    object DecodeVariant(byte[] b)
    {
        int props = b[1]; var body = b.AsSpan(2 + props).ToArray();
        if (Type is 0x6A or 0x6C) { Prec = b[2]; Scale = b[3]; }
        if (Type is 0x29 or 0x2A or 0x2B) Scale = b[2];
        Len = body.Length; return Decode(body);
    }

    object Decode(byte[] b)
    {
        switch (Type)
        {
            case 0x30: case 0x32: case 0x34: case 0x38: case 0x7F: case 0x26: case 0x68:
                return b.Length switch { 1 => (long)b[0], 2 => (long)BitConverter.ToInt16(b), 4 => (long)BitConverter.ToInt32(b), _ => BitConverter.ToInt64(b) };
            case 0x3B: case 0x3E: case 0x6D: return b.Length == 4 ? BitConverter.ToSingle(b) : BitConverter.ToDouble(b);
            case 0x3C: case 0x7A: case 0x6E:
                return b.Length == 4 ? BitConverter.ToInt32(b) / 10000.0 : (double)(((long)BitConverter.ToInt32(b, 0) << 32 | BitConverter.ToUInt32(b, 4)) / 10000m);
            case 0x3A: case 0x3D: case 0x6F:
                if (b.Length == 4) return Val.Date(new DateTime(1900, 1, 1).AddDays(BitConverter.ToUInt16(b)).AddMinutes(BitConverter.ToUInt16(b, 2)));
                return Val.Date(new DateTime(1900, 1, 1).AddDays(BitConverter.ToInt32(b)).AddMilliseconds(Math.Round(BitConverter.ToUInt32(b, 4) * 10 / 3.0)));
            case 0x6A: case 0x6C: case 0x37: case 0x3F:
                {
                    var mag = new BigInteger(b.AsSpan(1), isUnsigned: true);
                    decimal d = (decimal)mag / (decimal)BigInteger.Pow(10, Scale);
                    return (double)(b[0] == 1 ? d : -d);
                }
            case 0x24: return new Guid(b).ToString().ToUpperInvariant();
            case 0x28: return Val.Date(DateOnlyDays(b, 0));
            case 0x29: case 0x2A: case 0x2B:
                {
                    int tl = b.Length - (Type == 0x29 ? 0 : 3) - (Type == 0x2B ? 2 : 0);
                    var tb = new byte[8]; Array.Copy(b, tb, tl);
                    long ticks = BitConverter.ToInt64(tb) * (long)Math.Pow(10, 7 - Scale);
                    if (Type == 0x29) return new TimeSpan(ticks).ToString();
                    return Val.Date(DateOnlyDays(b, tl).AddTicks(ticks));
                }
            case 0xE7: case 0xEF: case 0x63: return Encoding.Unicode.GetString(b);
            case 0xA7: case 0xAF: case 0x23: case 0x27: case 0x2F: return Encoding.Latin1.GetString(b);
            case 0xF1: return Encoding.Unicode.GetString(b);
            default: return b;
        }
    }

    static DateTime DateOnlyDays(byte[] b, int o) => new DateTime(1, 1, 1).AddDays(b[o] | b[o + 1] << 8 | b[o + 2] << 16);

    /// <summary>The nullable form used to send values of this type back (RETURNVALUE).</summary>
    public TypeInfo Nullable()
    {
        switch (Type)
        {
            case 0x30: return Int(1); case 0x34: return Int(2); case 0x38: return Int(4); case 0x7F: return Int(8);
            case 0x32: return new() { Type = 0x68, Len = 1 };
            case 0x3B: return new() { Type = 0x6D, Len = 4 }; case 0x3E: return new() { Type = 0x6D, Len = 8 };
            case 0x3C: return new() { Type = 0x6E, Len = 8 }; case 0x7A: return new() { Type = 0x6E, Len = 4 };
            case 0x3D: return new() { Type = 0x6F, Len = 8 }; case 0x3A: return new() { Type = 0x6F, Len = 4 };
            case 0x6A: case 0x6C: case 0x37: case 0x3F: return new() { Type = Type is 0x37 ? (byte)0x6A : Type is 0x3F ? (byte)0x6C : Type, Len = 17, Prec = Prec == 0 ? (byte)18 : Prec, Scale = Scale };
            case 0x24: case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: case 0x28: case 0x2A: case 0xE7: case 0xA7: case 0xA5: return this;
            case 0xEF: return new() { Type = 0xE7, Len = Len };
            case 0xAF: return new() { Type = 0xA7, Len = Len };
            case 0xAD: return new() { Type = 0xA5, Len = Len };
            case 0x22: return VarBin(true);
            default: return NVarChar(true);
        }
    }

    public void WriteInfo(TdsWriter w)
    {
        w.Byte(Type);
        switch (Type)
        {
            case 0x24: case 0x26: case 0x68: case 0x6D: case 0x6E: case 0x6F: w.Byte((byte)Len); break;
            case 0x6A: case 0x6C: w.Byte(17); w.Byte(Prec); w.Byte(Scale); break;
            case 0x28: break;
            case 0x2A: w.Byte(Scale); break;
            case 0xE7: case 0xA7: w.UShort(Len); w.Bytes(Collation); break;
            case 0xA5: w.UShort(Len); break;
        }
    }

    public void WriteValue(TdsWriter w, object v)
    {
        if (v is DBNull) v = null;
        switch (Type)
        {
            case 0x26: case 0x68:
                if (v == null) { w.Byte(0); break; }
                { long l = Val.ToLong(v); w.Byte((byte)Len); for (int i = 0; i < Len; i++) w.Byte((byte)(l >> (8 * i))); }
                break;
            case 0x6D:
                if (v == null) { w.Byte(0); break; }
                w.Byte((byte)Len); if (Len == 4) w.Bytes(BitConverter.GetBytes((float)Val.ToDouble(v))); else w.Bytes(BitConverter.GetBytes(Val.ToDouble(v)));
                break;
            case 0x6E:
                if (v == null) { w.Byte(0); break; }
                {
                    long m = (long)Math.Round((decimal)Val.ToDouble(v) * 10000m);
                    w.Byte((byte)Len); if (Len == 4) w.Int((int)m); else { w.Int((int)(m >> 32)); w.Int((int)m); }
                }
                break;
            case 0x6F:
                if (v == null) { w.Byte(0); break; }
                {
                    var d = Val.ToDate(v); var day0 = new DateTime(1900, 1, 1);
                    w.Byte((byte)Len);
                    if (Len == 4) { w.UShort((int)(d - day0).TotalDays); w.UShort(d.Hour * 60 + d.Minute); }
                    else { w.Int((d.Date - day0).Days); w.Int((int)Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3)); }
                }
                break;
            case 0x28: case 0x2A:
                if (v == null) { w.Byte(0); break; }
                {
                    var d = Val.ToDate(v); int days = (d.Date - DateTime.MinValue).Days;
                    if (Type == 0x2A)
                    {
                        int tl = Scale <= 2 ? 3 : Scale <= 4 ? 4 : 5; long t = d.TimeOfDay.Ticks / (long)Math.Pow(10, 7 - Scale);
                        w.Byte((byte)(tl + 3)); for (int i = 0; i < tl; i++) w.Byte((byte)(t >> (8 * i)));
                    }
                    else w.Byte(3);
                    w.Byte((byte)days); w.Byte((byte)(days >> 8)); w.Byte((byte)(days >> 16));
                }
                break;
            case 0x6A: case 0x6C:
                if (v == null) { w.Byte(0); break; }
                {
                    decimal d = Math.Round((decimal)Val.ToDouble(v), Scale);
                    var mag = new BigInteger(Math.Abs(d) * (decimal)BigInteger.Pow(10, Scale));
                    var bytes = new byte[16]; mag.TryWriteBytes(bytes, out _, isUnsigned: true);
                    w.Byte(17); w.Byte((byte)(d >= 0 ? 1 : 0)); w.Bytes(bytes);
                }
                break;
            case 0x24:
                if (v == null) { w.Byte(0); break; }
                w.Byte(16); w.Bytes((v is byte[] gb && gb.Length == 16 ? new Guid(gb) : Guid.Parse(Val.ToStr(v))).ToByteArray());
                break;
            case 0xE7: case 0xA7: case 0xA5:
                {
                    byte[] b = v == null ? null : Type == 0xA5 ? (v is byte[] bb ? bb : Encoding.Unicode.GetBytes(Val.ToStr(v)))
                        : Type == 0xE7 ? Encoding.Unicode.GetBytes(Val.ToStr(v)) : Encoding.Latin1.GetBytes(Val.ToStr(v));
                    if (Plp)
                    {
                        if (b == null) { w.Long(-1); break; }
                        w.Long(b.Length); if (b.Length > 0) { w.Int(b.Length); w.Bytes(b); } w.Int(0);
                    }
                    else if (b == null) w.UShort(0xFFFF);
                    else { if (b.Length > Len) b = b.AsSpan(0, Len).ToArray(); w.UShort(b.Length); w.Bytes(b); }
                }
                break;
        }
    }
}

/// <summary>Builds a TDS response and sends it in packets.</summary>
class TdsWriter
{
    readonly MemoryStream ms = new();
    readonly Stream net;
    public int PacketSize = 4096;
    byte packetId = 1;
    public TdsWriter(Stream net) { this.net = net; }
    public void Byte(byte b) => ms.WriteByte(b);
    public void Bytes(byte[] b) => ms.Write(b);
    public void UShort(int v) { ms.WriteByte((byte)v); ms.WriteByte((byte)(v >> 8)); }
    public void Int(int v) => ms.Write(BitConverter.GetBytes(v));
    public void Long(long v) => ms.Write(BitConverter.GetBytes(v));
    public void BVarChar(string s) { s ??= ""; Byte((byte)s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }
    public void UsVarChar(string s) { s ??= ""; UShort(s.Length); Bytes(Encoding.Unicode.GetBytes(s)); }

    /// <summary>Sends what is buffered; when final, the last packet is marked end of message.</summary>
    public void Flush(bool final, byte type = 0x04)
    {
        var data = ms.ToArray(); int max = PacketSize - 8, pos = 0;
        lock (net)
        {
            while (pos < data.Length || (final && data.Length == 0 && pos == 0))
            {
                int n = Math.Min(max, data.Length - pos); bool last = final && pos + n == data.Length;
                var h = new byte[8] { type, (byte)(last ? 1 : 0), (byte)((n + 8) >> 8), (byte)(n + 8), 0, 55, packetId++, 0 };
                net.Write(h); net.Write(data, pos, n); pos += n;
                if (last) break;
            }
            net.Flush();
        }
        ms.SetLength(0); ms.Write(data, pos, data.Length - pos);
    }

    public void Done(byte token, int status, long count) { Byte(token); UShort(status); UShort(0xC1); Long(count); }

    public void Message(bool error, int number, int state, int cls, string text, string proc = "", int line = 1)
    {
        var body = new TdsWriter(Stream.Null);
        body.Int(number); body.Byte((byte)state); body.Byte((byte)cls); body.UsVarChar(text); body.BVarChar(Server.Name); body.BVarChar(proc); body.Int(line);
        var b = body.ms.ToArray(); Byte(error ? (byte)0xAA : (byte)0xAB); UShort(b.Length); Bytes(b);
    }

    public void EnvChange(int type, string newV, string oldV)
    {
        var body = new TdsWriter(Stream.Null); body.Byte((byte)type); body.BVarChar(newV); body.BVarChar(oldV);
        var b = body.ms.ToArray(); Byte(0xE3); UShort(b.Length); Bytes(b);
    }

    public void ColMetadata(IList<(string name, TypeInfo type)> cols)
    {
        Byte(0x81); UShort(cols.Count);
        foreach (var c in cols) { Int(0); UShort(0x0009); c.type.WriteInfo(this); BVarChar(c.name); }
    }

    public void Row(IList<(string name, TypeInfo type)> cols, object[] row)
    {
        Byte(0xD1); for (int i = 0; i < cols.Count; i++) cols[i].type.WriteValue(this, row[i]);
    }
}

/// <summary>One client connection: reads TDS messages and hands their SQL to the engine.</summary>
class TdsSession
{
    readonly TcpClient client; readonly Stream net; readonly TdsWriter w;
    Engine engine;
    public TdsSession(TcpClient c) { client = c; net = c.GetStream(); w = new TdsWriter(net); }

    bool reset;

    (byte type, byte[] data) ReadMessage()
    {
        var ms = new MemoryStream(); byte type = 0; var h = new byte[8]; reset = false;
        while (true)
        {
            if (!ReadFull(h)) return (0, null);
            type = h[0]; int len = h[2] << 8 | h[3];
            if ((h[1] & 0x18) != 0) reset = true;
            var body = new byte[len - 8]; if (!ReadFull(body)) return (0, null);
            ms.Write(body);
            if ((h[1] & 1) != 0) return (type, ms.ToArray());
        }
    }

    bool ReadFull(byte[] b)
    {
        int pos = 0;
        while (pos < b.Length) { int n = net.Read(b, pos, b.Length - pos); if (n <= 0) return false; pos += n; }
        return true;
    }

    public void Run()
    {
        try
        {
            while (true)
            {
                var (type, data) = ReadMessage();
                if (data == null) break;
                if (reset && engine != null) { engine.Reset(); w.Byte(0xE3); w.UShort(3); w.Byte(18); w.Byte(0); w.Byte(0); }
                switch (type)
                {
                    case 0x12: PreLogin(); break;
                    case 0x10: if (!Login(data)) return; break;
                    case 0x01: Batch(data); break;
                    case 0x03: Rpc(data); break;
                    case 0x07: engine.BulkLoad(data); w.Flush(true); break;
                    case 0x0E: engine.TransactionRequest(data, SkipHeaders(data)); w.Flush(true); break;
                    case 0x06: w.Done(0xFD, 0x20, 0); w.Flush(true); break;
                }
            }
        }
        catch (IOException) { }
        catch (Exception e) { Console.Error.WriteLine("session: " + e); }
        finally { engine?.Unregister(); client.Close(); }
    }

    /// <summary>True (and the packet consumed) when the client has sent an attention (cancel) while a request runs.</summary>
    bool AttentionPending()
    {
        var sock = client.Client;
        if (sock.Available < 8) return false;
        var b = new byte[1]; sock.Receive(b, SocketFlags.Peek);
        if (b[0] != 0x06) return false;
        ReadFull(new byte[8]); return true;
    }

    void PreLogin()
    {
        // VERSION, ENCRYPTION (NOT_SUP), INSTOPT, MARS
        var opts = new (byte tok, byte[] val)[] { (0, new byte[] { 15, 0, 0x07, 0xD0, 0, 0 }), (1, new byte[] { 2 }), (2, new byte[] { 0 }), (4, new byte[] { 0 }) };
        int off = opts.Length * 5 + 1;
        foreach (var o in opts) { w.Byte(o.tok); w.Byte((byte)(off >> 8)); w.Byte((byte)off); w.Byte(0); w.Byte((byte)o.val.Length); off += o.val.Length; }
        w.Byte(0xFF); foreach (var o in opts) w.Bytes(o.val);
        w.Flush(true);
    }

    bool Login(byte[] d)
    {
        string Str(int at) { int off = BitConverter.ToUInt16(d, at), n = BitConverter.ToUInt16(d, at + 2); return Encoding.Unicode.GetString(d, off, n * 2); }
        int packetSize = BitConverter.ToInt32(d, 8);
        string user = Str(40), app = Str(48), db = Str(68);
        int poff = BitConverter.ToUInt16(d, 44), plen = BitConverter.ToUInt16(d, 46);
        var pw = new byte[plen * 2];
        for (int i = 0; i < pw.Length; i++) { int b = d[poff + i] ^ 0xA5; pw[i] = (byte)((b << 4 | b >> 4) & 0xFF); }
        string password = Encoding.Unicode.GetString(pw);
        var login = Server.FindLogin(user, password);
        if (login == null)
        {
            w.Message(true, 18456, 1, 14, $"Login failed for user '{user}'.");
            w.Done(0xFD, 0x02, 0); w.Flush(true); return false;
        }
        if (packetSize >= 512 && packetSize <= 32767) w.PacketSize = packetSize; else if (packetSize == 0) w.PacketSize = 4096;
        engine = new Engine(w, login, app) { AttentionPending = AttentionPending };
        if (string.IsNullOrEmpty(db)) db = login.DefaultDatabase ?? "master";
        try { engine.Use(db, true); engine.Register(); }
        catch (SqlError)
        {
            w.Message(true, 4060, 1, 11, $"Cannot open database \"{db}\" requested by the login. The login failed.");
            w.Message(true, 18456, 1, 14, $"Login failed for user '{user}'.");
            w.Done(0xFD, 0x02, 0); w.Flush(true); return false;
        }
        w.Byte(0xE3); w.UShort(8); w.Byte(7); w.Byte(5); w.Bytes(TypeInfo.Collation); w.Byte(0);
        w.EnvChange(2, "us_english", "");
        w.Message(false, 5703, 1, 0, "Changed language setting to us_english.");
        w.EnvChange(4, w.PacketSize.ToString(), "4096");
        // LOGINACK
        var prog = "Microsoft SQL Server";
        w.Byte(0xAD); w.UShort(1 + 4 + 1 + prog.Length * 2 + 4); w.Byte(1); w.Bytes(new byte[] { 0x74, 0, 0, 4 }); w.BVarChar(prog); w.Bytes(new byte[] { 15, 0, 0x07, 0xD0 });
        w.Done(0xFD, 0, 0); w.Flush(true);
        return true;
    }

    public static int SkipHeaders(byte[] d) => d.Length >= 4 && BitConverter.ToInt32(d, 0) is int n && n >= 4 && n <= d.Length && n < 1024 ? n : 0;

    void Batch(byte[] d)
    {
        int h = SkipHeaders(d);
        string sql = Encoding.Unicode.GetString(d, h, d.Length - h);
        engine.ExecuteBatch(sql);
        w.Flush(true);
    }

    void Rpc(byte[] d)
    {
        var r = new BinaryReader(new MemoryStream(d)); r.ReadBytes(SkipHeaders(d));
        while (r.BaseStream.Position < r.BaseStream.Length)
        {
            int nlen = r.ReadUInt16(); string name;
            if (nlen == 0xFFFF) { int id = r.ReadUInt16(); name = id switch { 10 => "sp_executesql", 11 => "sp_prepare", 12 => "sp_execute", 13 => "sp_prepexec", 15 => "sp_unprepare", _ => "proc#" + id }; }
            else name = Encoding.Unicode.GetString(r.ReadBytes(nlen * 2));
            r.ReadUInt16();
            var ps = new List<RpcParam>();
            while (r.BaseStream.Position < r.BaseStream.Length)
            {
                if (d[r.BaseStream.Position] is 0xFF or 0x80 or 0xFE) { r.ReadByte(); break; }
                var p = new RpcParam { Name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2)), Status = r.ReadByte() };
                p.Type = TypeInfo.Read(r); p.Value = p.Type.ReadValue(r);
                ps.Add(p);
            }
            engine.ExecuteRpc(name, ps);
        }
        w.Flush(true);
    }
}

class RpcParam { public string Name; public byte Status; public TypeInfo Type; public object Value; public bool Output => (Status & 1) != 0; }

/// <summary>An error to send to the client as SQL Server's ERROR token.</summary>
class SqlError : Exception
{
    public int Number, State = 1, Class = 16;
    public bool AbortBatch = true;
    public SqlError(int number, string message, int cls = 16, int state = 1) : base(message) { Number = number; Class = cls; State = state; }
}
