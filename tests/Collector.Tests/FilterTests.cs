using System.Xml;
using collector.Filters;
using Xunit;

// The filter rules, set from their XML settings through the input parsers.
public class FilterTests
{
    static FlowFilter Filter(string xml)
    {
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        var filter = new FlowFilter();
        filter.ParseSettings(doc.DocumentElement);
        return filter;
    }

    static SessionRecord Flow(byte protocol, ushort srcPort, ushort dstPort)
    {
        var r = new SessionRecord();
        r.SetDirection(protocol);
        r.SetLocalPort(srcPort);
        r.SetRemotePort(dstPort);
        return r;
    }

    [Fact]
    public void PortAndProtocolRulesPassOnlyMatchingFlows()
    {
        FlowFilter filter = Filter("<Filter><Ports><Dst>80</Dst></Ports><Protocols>6</Protocols></Filter>");

        Assert.True(filter.TestPacket(Flow(6, 40000, 80)));
        Assert.False(filter.TestPacket(Flow(6, 40000, 443)));
        Assert.False(filter.TestPacket(Flow(17, 40000, 80)));

        // Comma lists and ranges: a side or a protocol rule with ranges alone passes only what they hold.
        filter = Filter("<Filter><Ports><Src>30000-50000</Src><Dst>80,1000-2000</Dst></Ports><Protocols>6-17</Protocols></Filter>");
        Assert.True(filter.TestPacket(Flow(17, 40000, 1500)));
        Assert.False(filter.TestPacket(Flow(6, 40000, 443)));
        Assert.False(filter.TestPacket(Flow(6, 1, 80)));
        Assert.False(filter.TestPacket(Flow(1, 40000, 80)));
    }
}
