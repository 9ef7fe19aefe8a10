using System.Net;
using System.Net.Sockets;
using System.ServiceProcess;
using System.Data.SqlClient;

/// Internal state object used for transfering data asynchronously.
public sealed class ReceiveState
{
    /// Internal directional data store.
    public byte[] buffer;
    /// Size of data in buffer.
    public int count;
    /// Reference to the remote end point.
    public EndPoint remoteEndPoint;
    public ReceiveState()
    {
        buffer = new byte[4096];
        remoteEndPoint = new IPEndPoint(IPAddress.Any, 0);
    }
}
