/*
 * Decodes one NetFlow v9 or IPFIX data record from unmanaged memory into a new SessionRecord. Both
 * entry points walk the template's field list in order. For each field they pass its type and
 * length to ReadField at the current pointer, then move the pointer by that declared length, so
 * fields are read back to back. ReadField runs two switches per field and writes only the record
 * members its type maps to. Members whose fields the template lacks keep a fresh record's values.
 */
using System;
using System.Runtime.InteropServices;

internal static class FieldReader
{
    /// <summary>
    /// Reads one v9 data record laid out by the template's fields, in template order
    /// </summary>
    internal static SessionRecord NetFlowPacket9(IntPtr p, FlowTemplate template)
    {
        // A fresh record per call, so nothing carries over between data records.
        SessionRecord record = new SessionRecord();
        foreach (NFStructures.V9TemplateField field in template.GetFields())
        {
            ReadField(p, record, (FieldType)field.Type, field.Length);
            // The pointer moves by the template length, not by what ReadField read. This keeps
            // later fields aligned when a case reads only one byte of a longer field or skips the
            // type.
            p = MarshalExtensions.Offset(p, field.Length);
        }
        return record;
    }

    /// <summary>
    /// Reads one IPFIX data record laid out by the template's entries, in template order
    /// </summary>
    internal static SessionRecord NetFlowPacket10(IntPtr p, Batch template)
    {
        SessionRecord record = new SessionRecord();
        foreach (TaggedSizeBlock entry in template.GetEntries())
        {
            // Tag is passed on as the field type without a cast, and Size drives both the read and
            // the advance below.
            ReadField(p, record, entry.Tag, entry.Size);
            p = MarshalExtensions.Offset(p, entry.Size);
        }
        return record;
    }

    /// <summary>
    /// Cases using ReadInt32 or ReadByte ignore len and take four bytes or the first byte. The
    /// ReadBigEndian and ReadBytes helpers receive len.
    /// </summary>
    static void ReadField(IntPtr p, SessionRecord record, FieldType field, ushort len)
    {
        switch (field)
        {
            case FieldType.IPV4_DST_ADDR:
                // Marshal.ReadInt32 reads in machine byte order. The raw value is kept as the
                // translated address, and its SwapUInt32Bytes form as the plain one.
                record.TranslatedServerAddress = (UInt32)Marshal.ReadInt32(p);
                record.ServerAddress = NetworkByteHelper.SwapUInt32Bytes(record.TranslatedServerAddress);
                break;
            case FieldType.IPV4_SRC_ADDR:
                record.TranslatedClientAddress = (UInt32)Marshal.ReadInt32(p);
                record.ClientAddress = NetworkByteHelper.SwapUInt32Bytes(record.TranslatedClientAddress);
                break;
            case FieldType.SRC_MASK:
                record.InitialWindow = Marshal.ReadByte(p);
                break;
            case FieldType.DST_MASK:
                record.WindowSize = Marshal.ReadByte(p);
                break;
            case FieldType.IPV4_NEXT_HOP:
                record.SessionId = (UInt32)Marshal.ReadInt32(p);
                break;
            case FieldType.OUT_BYTES:
                record.SentBytes = NetworkByteHelper.ReadBigEndian64(p, len);
                break;
            case FieldType.OUT_PKTS:
                record.Reserved = NetworkByteHelper.ReadBigEndian32(p, len);
                break;
            case FieldType.IN_BYTES:
                record.ReceivedBytes = NetworkByteHelper.ReadBigEndian64(p, len);
                break;
            case FieldType.IN_PKTS:
                record.ProtocolNumber = NetworkByteHelper.ReadBigEndian32(p, len);
                break;
            case FieldType.L4_SRC_PORT:
                record.SetLocalPort(NetworkByteHelper.ReadBigEndian16(p, len));
                break;
            case FieldType.L4_DST_PORT:
                record.SetRemotePort(NetworkByteHelper.ReadBigEndian16(p, len));
                break;
            case FieldType.FIRST_SWITCHED:
                record.StartTimeRaw = NetworkByteHelper.ReadBigEndian32(p, len);
                break;
            case FieldType.LAST_SWITCHED:
                record.EndTimeRaw = NetworkByteHelper.ReadBigEndian32(p, len);
                break;
            case FieldType.INPUT_SNMP:
                record.Port = NetworkByteHelper.ReadBigEndian16(p, len);
                break;
            case FieldType.OUTPUT_SNMP:
                record.TranslatedPort = NetworkByteHelper.ReadBigEndian16(p, len);
                break;
            case FieldType.PROTOCOL:
                record.SetDirection(Marshal.ReadByte(p));
                break;
            case FieldType.SRC_TOS:
                // The write happens only while GetState() returns 0. With SRC_TOS and DST_TOS in
                // one template, the second one is stored only if the state still reads 0 after the
                // first.
                if (record.GetState() == 0)//Sampling Id is not yet populated.
                    record.SetState(Marshal.ReadByte(p));
                break;
            // These types are recognised but stored nowhere; the pointer still moves past them.
            case FieldType.FLOWS:
            case FieldType.TCP_FLAGS:
            case FieldType.SRC_AS:
            case FieldType.DST_AS:
            case FieldType.BGP_IPV4_NEXT_HOP:
            case FieldType.MUL_DST_PKTS:
            case FieldType.MUL_DST_BYTES:
                break;

            case FieldType.DST_TOS:
                if (record.GetState() == 0)//Sampling Id is not yet populated.
                    record.SetState(Marshal.ReadByte(p));
                break;
            case FieldType.DIRECTION:
                record.SourceType = Marshal.ReadByte(p);

                break;
            case FieldType.IN_SRC_MAC:
                record.RequestPayload = NetworkByteHelper.ReadBytes(p, len);

                break;
            case FieldType.OUT_DST_MAC:
                record.ResponsePayload = NetworkByteHelper.ReadBytes(p, len);

                break;
            case FieldType.SRC_VLAN:
            case FieldType.DST_VLAN:
            case FieldType.IP_PROTOCOL_VERSION:
            case FieldType.IN_DST_MAC:
            case FieldType.OUT_SRC_MAC:
                break;
            default:
                break;
        }

        // A separate switch, so FLOW_SAMPLER_ID, which the first switch sends to default, is still
        // stored as TargetType.
        switch (field)
        {
            case FieldType.FLOW_SAMPLER_ID:
                record.TargetType = Marshal.ReadByte(p);

                break;
            default:
                break;
        }
    }
}
