using System;
using System.Runtime.InteropServices;
using Xunit;

// The v9 / IPFIX record readers, fed with records laid out by a template built here. Fields that
// need NetworkByteHelper (addresses, ports, counters) stop at its hidden string (see README), so
// these records use the fields read straight from the buffer: each must come from its own offset.
public class DecodeTests
{
    static SessionRecord Read(byte[] data, Func<IntPtr, SessionRecord> reader)
    {
        var handle = GCHandle.Alloc(data, GCHandleType.Pinned);
        try { return reader(handle.AddrOfPinnedObject()); }
        finally { handle.Free(); }
    }

    [Fact]
    public void V9RecordIsReadFieldByFieldInTemplateOrder()
    {
        var template = new FlowTemplate(256);
        template.AddField((ushort)FieldType.PROTOCOL, 1);
        template.AddField((ushort)FieldType.SRC_MASK, 1);
        template.AddField((ushort)FieldType.IPV4_NEXT_HOP, 4);
        template.AddField((ushort)FieldType.DST_MASK, 1);
        template.AddField((ushort)FieldType.DIRECTION, 1);
        byte[] rec = { 17, 24, 10, 0, 0, 254, 16, 1 };

        SessionRecord r = Read(rec, p => FieldReader.NetFlowPacket9(p, template));

        Assert.Equal(17, r.GetDirection());
        Assert.Equal(24, r.InitialWindow);
        Assert.Equal(BitConverter.ToUInt32(rec, 2), r.SessionId);
        Assert.Equal(16, r.WindowSize);
        Assert.Equal(1, r.SourceType);
    }

    [Fact]
    public void IpfixRecordStepsOverFieldsItDoesNotKeep()
    {
        var template = new Batch(300);
        template.AddEntry(FieldType.TCP_FLAGS, 1);
        template.AddEntry(FieldType.SRC_AS, 4);
        template.AddEntry(FieldType.PROTOCOL, 1);
        template.AddEntry(FieldType.FLOW_SAMPLER_ID, 1);
        template.AddEntry(FieldType.SRC_TOS, 1);
        byte[] rec = { 0x18, 0, 0, 0xFD, 0xE8, 6, 3, 0x20 };

        SessionRecord r = Read(rec, p => FieldReader.NetFlowPacket10(p, template));

        Assert.Equal(6, r.GetDirection());
        Assert.Equal(3, r.TargetType);
        Assert.Equal(0x20, r.GetState());
    }
}
