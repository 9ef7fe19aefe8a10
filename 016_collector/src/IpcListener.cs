/*
 * Runs a named thread that keeps reading an IPC server channel's data as text and passes each
 * non-empty string to the registered ChannelMessageHandler delegates. The constructor builds the
 * channel and thread, Start hands the channel to the thread as its state, and Stop aborts the
 * thread. Handlers can be added or removed from any thread through compare-and-swap loops on the
 * shared delegate field.
 */
using System;
using System.Diagnostics;
using System.Runtime.Remoting.Channels.Ipc;
using System.Threading;

internal sealed class IpcListener
{
    private IpcServerChannel channel;
    private Thread readThread;
    private ChannelMessageHandler channelHandler;

    public IpcListener(string name)
    {
        this.channel = new IpcServerChannel(name, "Echo_server");
        this.readThread = new Thread(new ParameterizedThreadStart(this.ReadLoop));
        this.readThread.Name = "Echo";
    }

    /// <summary>
    /// Polls without waiting between reads. The loop ends only through an exception, including the
    /// abort raised by Stop, and that exception's message goes to the debug output.
    /// </summary>
    private void ReadLoop(object state)
    {
        string data = string.Empty;
        try
        {
            while (true)
            {
                data = ((IpcServerChannel)state).ChannelData.ToString();
                if (data != null)
                {
                    // Empty strings are skipped, and handlers always receive a null state
                    // argument.
                    if (data != string.Empty)
                        this.channelHandler?.Invoke(data, null);
                }
            }
        }
        catch (Exception ex)
        {
            Debug.Print("Echo " + ex.Message);
        }
    }

    public void Start()
    {
        this.readThread.Start(this.channel);
    }

    public void Stop()
    {
        if (this.readThread.ThreadState == System.Threading.ThreadState.Aborted)
            return;
        this.readThread.Abort();
    }

    /// <summary>
    /// Stores the combined delegate only if the field still holds the value it was built from;
    /// otherwise it rebuilds from the newer value, so a concurrent add or remove is not lost.
    /// RemoveChannelHandler uses the same loop with Delegate.Remove.
    /// </summary>
    public void AddChannelHandler(ChannelMessageHandler handler)
    {
        ChannelMessageHandler current = this.channelHandler;
        ChannelMessageHandler expected;
        ChannelMessageHandler combined;
        do
        {
            expected = current;
            combined = (ChannelMessageHandler)Delegate.Combine((Delegate)expected, (Delegate)handler);
            current = Interlocked.CompareExchange<ChannelMessageHandler>(ref this.channelHandler, combined, expected);
        } while (current != expected);
    }

    public void RemoveChannelHandler(ChannelMessageHandler handler)
    {
        ChannelMessageHandler current = this.channelHandler;
        ChannelMessageHandler expected;
        ChannelMessageHandler reduced;
        do
        {
            expected = current;
            reduced = (ChannelMessageHandler)Delegate.Remove((Delegate)expected, (Delegate)handler);
            current = Interlocked.CompareExchange<ChannelMessageHandler>(ref this.channelHandler, reduced, expected);
        } while (current != expected);
    }

    public delegate void ChannelMessageHandler(string message, object state);
}
