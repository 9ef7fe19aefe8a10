/*
 * Accepts clients on a Windows named pipe through direct kernel32 calls and gives each connected
 * client its own reader thread. A listen thread creates one pipe instance at a time and waits for
 * a client to connect. It then adds the client to a shared list and starts a thread that decodes
 * incoming bytes as ASCII for the PipeMessageHandler delegates. Broadcast writes one message to
 * each listed client that already has a stream. SetPipeName must be called before Start, because
 * the loop reads the stored name.
 */
using Microsoft.Win32.SafeHandles;
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;

internal sealed class PipeServer
{
    private PipeMessageHandler messageHandler = null;
    private string pipeName;
    private Thread listenThread;
    private bool running;
    private List<PipeClient> clients;

    [DllImport("kernel32.dll", SetLastError = true)]
    public static extern SafeFileHandle CreateNamedPipe(string p0, uint p1, uint p2,
        uint p3, uint p4, uint p5, uint p6, IntPtr p7);

    [DllImport("kernel32.dll", SetLastError = true)]
    public static extern int ConnectNamedPipe(SafeFileHandle p0, IntPtr p1);

    public PipeServer()
    {
        this.clients = new List<PipeClient>();
    }

    /// <summary>
    /// Compare-and-swap loop: the combined delegate is stored only if the field still holds the
    /// value it was built from, otherwise it retries. RemoveMessageHandler does the same with
    /// Delegate.Remove.
    /// </summary>
    public void AddMessageHandler(PipeMessageHandler handler)
    {
        PipeMessageHandler current = this.messageHandler;
        PipeMessageHandler expected;
        PipeMessageHandler combined;
        do
        {
            expected = current;
            combined = (PipeMessageHandler)Delegate.Combine((Delegate)expected, (Delegate)handler);
            current = Interlocked.CompareExchange<PipeMessageHandler>(ref this.messageHandler, combined, expected);
        } while (current != expected);
    }

    public void RemoveMessageHandler(PipeMessageHandler handler)
    {
        PipeMessageHandler current = this.messageHandler;
        PipeMessageHandler expected;
        PipeMessageHandler reduced;
        do
        {
            expected = current;
            reduced = (PipeMessageHandler)Delegate.Remove((Delegate)expected, (Delegate)handler);
            current = Interlocked.CompareExchange<PipeMessageHandler>(ref this.messageHandler, reduced, expected);
        } while (current != expected);
    }

    public string GetPipeName()
    {
        return this.pipeName;
    }

    public void SetPipeName(string name)
    {
        // Prefixes the local pipe namespace, so a name of collector becomes \\.\pipe\collector.
        this.pipeName = "\\\\.\\pipe\\" + name;
    }

    public bool IsRunning()
    {
        return this.running;
    }

    public void Start()
    {
        this.listenThread = new Thread(new ThreadStart(this.ListenLoop));
        this.listenThread.Name = "Pipe read";
        // The flag is set before the thread starts, so the loop always sees it as true at first.
        this.running = true;
        this.listenThread.Start();
    }

    /// <summary>
    /// Clears the running flag and marks the listen thread as background so it does not keep the
    /// process alive. The loop re-checks the flag only after the current connection wait returns.
    /// Does nothing if Start was never called.
    /// </summary>
    public void Stop()
    {
        try
        {
            if (this.listenThread == null)
                return;
            this.running = false;
            this.listenThread.IsBackground = true;
        }
        catch
        {
        }
    }

    private void ListenLoop()
    {
        try
        {
            while (this.running)
            {
                // A new instance is created on each pass so several clients can be connected at
                // once. An invalid handle ends the listen loop.
                SafeFileHandle handle = PipeServer.CreateNamedPipe(this.pipeName, 1073741827U, 0U, byte.MaxValue, 4096U, 4096U, 0U, IntPtr.Zero);
                if (handle.IsInvalid)
                    return;
                // A zero return still counts as connected when the last error is 535. Any other
                // failure closes this instance and starts a new one.
                if (PipeServer.ConnectNamedPipe(handle, IntPtr.Zero) == 0 && Marshal.GetLastWin32Error() != 535)
                {
                    handle.Close();
                    continue;
                }
                PipeClient newClient = new PipeClient();
                newClient.Handle = handle;
                Monitor.Enter(this.clients);
                try
                {
                    this.clients.Add(newClient);
                }
                finally
                {
                    Monitor.Exit(this.clients);
                }
                new Thread(new ParameterizedThreadStart(state =>
                {
                    PipeClient client = (PipeClient)state;
                    // The stream is created on the client thread, so Broadcast can find a listed
                    // client whose Stream is still null; it skips that client.
                    client.Stream = new FileStream(client.Handle, FileAccess.ReadWrite, 4096, true);
                    byte[] buffer = new byte[4096];
                    int read;
                    while (true)
                    {
                        read = 0;
                        try
                        {
                            read = client.Stream.Read(buffer, 0, 4096);
                        }
                        catch
                        {
                            break;
                        }
                        if (read != 0)
                        {
                            // The delegate is read into a local once, so a handler removed between
                            // the null check and the call cannot leave a null to invoke.
                            PipeMessageHandler handler = this.messageHandler;
                            if (handler != null)
                                handler(client, new ASCIIEncoding().GetString(buffer, 0, read));
                        }
                        else
                            break;
                    }
                    // A zero-byte read or a read exception ends the client. Its stream and handle
                    // are closed, and it is removed under the same list lock that Broadcast holds.
                    client.Stream.Close();
                    client.Handle.Close();
                    List<PipeClient> list;
                    Monitor.Enter(list = this.clients);
                    try
                    {
                        this.clients.Remove(client);
                    }
                    finally
                    {
                        Monitor.Exit(list);
                    }
                })).Start(newClient);
            }
        }
        catch (ThreadAbortException)
        {
        }
    }

    /// <summary>
    /// The list lock is held for the whole send, so no client is added or removed mid-loop. Write
    /// errors on one client are ignored so the others still get the message.
    /// </summary>
    public void Broadcast(string message)
    {
        lock (this.clients)
        {
            byte[] data = new ASCIIEncoding().GetBytes(message);
            foreach (PipeClient client in this.clients)
            {
                FileStream stream = client.Stream;
                if (stream == null)
                    continue;
                try
                {
                    stream.Write(data, 0, data.Length);
                    stream.Flush();
                }
                catch (IOException)
                {
                }
                catch (ObjectDisposedException)
                {
                }
            }
        }
    }

    public delegate void PipeMessageHandler(PipeClient client, string message);

    public sealed class PipeClient
    {
        public SafeFileHandle Handle;
        public FileStream Stream;
    }

}
