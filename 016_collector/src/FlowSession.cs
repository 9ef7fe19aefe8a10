/*
 * Binds one UDP channel to a port and forwards its events to subscribed delegates: each received
 * datagram goes to the record handlers, and each send completion goes to the batch handlers with
 * its byte count. Handlers are added and removed without a lock, by retrying a
 * compare-and-exchange until no other thread has changed the delegate in between. The event
 * methods read the field once before calling it. FlowFileWriter subscribes before Initialize opens
 * the channel and calls Shutdown to close it.
 */
using System;
using System.Threading;

public sealed class FlowSession : UdpChannel
{
    private RecordHandler recordHandler;
    private IndexedRecordHandler batchHandler;
    private int sessionId;

    /// <summary>
    /// The port number also serves as the session id, which GetSessionId returns and FlowFileWriter
    /// writes to its logs.
    /// </summary>
    internal FlowSession(int port) : base(port)
    {
        sessionId = port;
    }

    /// <summary>
    /// Combines the handler into the current delegate and publishes the result only if the field
    /// still holds the value that was read. When another thread changed it first, CompareExchange
    /// returns the newer value and the loop combines again with that. Adding the same handler twice
    /// makes it run twice per datagram.
    /// </summary>
    public void AddRecordHandler(RecordHandler handler)
    {
        RecordHandler current = recordHandler;
        RecordHandler previous;
        do
        {
            previous = current;
            var combined = (RecordHandler)Delegate.Combine(previous, handler);
            current = Interlocked.CompareExchange(ref recordHandler, combined, previous);
        } while (current != previous);
    }

    /// <summary>
    /// Uses the same retry loop as adding. Removing a handler that was never added leaves the
    /// delegate unchanged, and removing the last one sets the field to null, so OnReceived skips
    /// the call.
    /// </summary>
    public void RemoveRecordHandler(RecordHandler handler)
    {
        RecordHandler current = recordHandler;
        RecordHandler previous;
        do
        {
            previous = current;
            var remaining = (RecordHandler)Delegate.Remove(previous, handler);
            current = Interlocked.CompareExchange(ref recordHandler, remaining, previous);
        } while (current != previous);
    }

    /// <summary>
    /// Batch handlers use the same lock-free combine loop as record handlers.
    /// </summary>
    public void AddBatchHandler(IndexedRecordHandler handler)
    {
        IndexedRecordHandler current = batchHandler;
        IndexedRecordHandler previous;
        do
        {
            previous = current;
            var combined = (IndexedRecordHandler)Delegate.Combine(previous, handler);
            current = Interlocked.CompareExchange(ref batchHandler, combined, previous);
        } while (current != previous);
    }

    /// <summary>
    /// Removal retries in the same way; once the last batch handler is removed, OnSent calls
    /// nothing.
    /// </summary>
    public void RemoveBatchHandler(IndexedRecordHandler handler)
    {
        IndexedRecordHandler current = batchHandler;
        IndexedRecordHandler previous;
        do
        {
            previous = current;
            var remaining = (IndexedRecordHandler)Delegate.Remove(previous, handler);
            current = Interlocked.CompareExchange(ref batchHandler, remaining, previous);
        } while (current != previous);
    }

    /// <summary>
    /// The handler is read once into a local, so a concurrent removal between the null check and
    /// the call cannot raise an exception.
    /// </summary>
    protected override void OnReceived(ReceiveState state)
    {
        RecordHandler handler = recordHandler;
        if (handler != null)
        {
            handler(state);
        }
    }

    /// <summary>
    /// Send completions go to batch handlers with the byte count. The handler is likewise read
    /// once into a local here.
    /// </summary>
    protected override void OnSent(ReceiveState state, int count)
    {
        IndexedRecordHandler handler = batchHandler;
        if (handler != null)
        {
            handler(state, count);
        }
    }

    public void Initialize()
    {
        Open();
    }

    public void Shutdown()
    {
        Close();
    }

    public int GetSessionId()
    {
        return sessionId;
    }

    public delegate void RecordHandler(ReceiveState state);

    public delegate void IndexedRecordHandler(ReceiveState state, int count);
}
