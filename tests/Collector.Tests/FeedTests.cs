using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Xunit;

// The live record feed: every connected client gets each line, framed with "|IP|END".
public class FeedTests
{
    [Fact]
    public void BroadcastReachesConnectedClientWithTerminator()
    {
        var probe = new TcpListener(IPAddress.Loopback, 0);
        probe.Start();
        int port = ((IPEndPoint)probe.LocalEndpoint).Port;
        probe.Stop();

        var server = new TcpServer(port);
        server.Start();
        using (var client = new TcpClient("127.0.0.1", port))
        {
            client.ReceiveTimeout = 5000;
            string line = "10.0.0.1 -> 10.0.0.2";
            string expected = line + "|IP|END";
            var received = new StringBuilder();
            var buffer = new byte[256];
            // The server adds the client on its accept thread; lines sent before that reach nobody.
            for (int i = 0; i < 50 && client.Available == 0; i++)
            {
                server.Broadcast(line);
                Thread.Sleep(100);
            }
            while (received.Length < expected.Length)
                received.Append(Encoding.ASCII.GetString(buffer, 0, client.GetStream().Read(buffer, 0, expected.Length - received.Length)));
            Assert.Equal(expected, received.ToString());
        }
        server.Stop();
    }
}
