/*
 * Accepts TCP clients on a background thread and pushes text to every connected client. The
 * listener binds to all interfaces and starts in the constructor, so the port is taken before
 * Start, which only launches the accept loop. The accept thread and Broadcast share the client
 * list under its lock, and Broadcast drops any client it cannot write to.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Threading;
using System.Net;
using System.Net.Sockets;
using System.IO;

public sealed class TcpServer
{
    /// <summary>
    /// Port used by the parameterless constructor.
    /// </summary>
    int port = 10888;

    TcpListener listener;
    List<TcpClient> clients;
    Thread acceptThread;
    private object syncRoot = new Object();

    // ---------------/
    #region Constructors
    public TcpServer()
    {
        InitializeListener();
    }
    // ---------------/
    public TcpServer(int port)
    {
        this.port = port;
        InitializeListener();
    }
    // ---------------/
    #endregion
    // ---------------/
    #region Methods
    private void InitializeListener()
    {
        IPAddress ipAddr = IPAddress.Any;
        listener = new TcpListener(ipAddr, port);
        listener.Start();
        clients = new List<TcpClient>();
    }
    // ---------------/
    public void Start()
    {
        acceptThread = new Thread(new ThreadStart(AcceptClients));
        acceptThread.IsBackground = true;
        acceptThread.Start();
    }
    // -----------------------/
    public void Stop()
    {
        // Aborts the accept loop unless it already ended that way, then empties the list.
        if (acceptThread != null)
            if (acceptThread.ThreadState != ThreadState.Aborted)
                acceptThread.Abort();
        clients.Clear();
    }
    // ---------------/
    private void AcceptClients()
    {
        try
        {
            // Runs until the thread is aborted. Other accept errors are swallowed, so one failed
            // accept does not end the loop.
            while (true)
            {
                try
                {
                    TcpClient tcpCli = listener.AcceptTcpClient();
                    // A write to a stalled client times out after one second and throws, and
                    // Broadcast then drops that client.
                    tcpCli.SendTimeout = 1000;
                    lock (clients)
                        clients.Add(tcpCli);
                }
                catch (ThreadAbortException)
                {
                    return;
                }
                catch (System.Exception)
                { }
            }
        }
        catch (ThreadAbortException)
        { }
    }
    // ---------------/
    /// <summary>
    /// Send text (messages, etc.) to corresponding clients.
    /// </summary>
    public void Broadcast(string data)
    {
        Encoding encoder = Encoding.ASCII;
        // The ASCII suffix marks the end of each message; characters outside ASCII become '?'.
        byte[] buffer = encoder.GetBytes(data + "|IP|END");

        // Accepting adds to the list and a broadcast may remove from it, so both hold its lock.
        lock (clients)
        {
            for (int i = 0; i < clients.Count; ++i)
            {
                try
                {
                    if ((clients[i].Connected))
                    {
                        clients[i].GetStream().Write(buffer, 0, buffer.Length);
                        continue;
                    }
                }
                catch (System.IO.IOException)
                { }
                catch (System.Net.Sockets.SocketException)
                { }
                catch (System.Exception)
                { }
                // Reached when the client is not connected or the write threw.
                clients[i].Close();
                // The index steps back so the client that shifts into slot i is not skipped. With
                // A, B, C and B failing, C is sent to next at index 1.
                clients.RemoveAt(i--);
            }
        }
    }
    // ---------------/ 
    #endregion
}
