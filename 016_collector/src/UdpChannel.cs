/*
 * Base class for a UDP endpoint that binds to a port on every IPv4 address, chains asynchronous
 * receives while open, and passes each datagram to the subclass through OnReceived. A
 * reader-writer lock guards the closed flag: receive and send paths take it as readers and Close
 * takes it as writer, while pendingOperations counts started operations so Close can wait for
 * their callbacks. Open must run before Send, since Send does nothing while closed.
 */
using System;
using System.Diagnostics;
using System.Net;
using System.Net.Sockets;
using System.Threading;

public abstract class UdpChannel
{
	private int port;

	private Socket socket;

	private int pendingOperations;

	private ReaderWriterLock stateLock = new ReaderWriterLock();

	private bool isClosed = true;

	public UdpChannel(int port)
	{
		this.port = port;
	}

	protected void Open()
	{
		if (this.isClosed)
		{
			IPAddress ipaddress = IPAddress.Any;
			IPEndPoint localEP = new IPEndPoint(ipaddress, this.port);
			this.socket = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);
			this.socket.Bind(localEP);
			this.isClosed = false;
			this.BeginReceive();
		}
	}

	protected void Close()
	{
		if (!this.isClosed)
		{
			// Taking the writer lock waits for any reader already past its check, so no receive or
			// send starts on the socket after it is closed.
			this.stateLock.AcquireWriterLock(-1);
			this.isClosed = true;
			this.socket.Close();
			this.stateLock.ReleaseWriterLock();
			// Spin until every started receive or send has decremented the counter.
			while (this.pendingOperations > 0)
			{
				Thread.Sleep(1);
			}
		}
	}

	public bool IsOpen()
	{
		return !this.isClosed;
	}

	private void BeginReceive()
	{
		this.stateLock.AcquireReaderLock(-1);
		if (!this.isClosed)
		{
			Interlocked.Increment(ref this.pendingOperations);
			ReceiveState receive_state = new ReceiveState();
			try
			{
				this.socket.BeginReceiveFrom(receive_state.buffer, 0, 4096, SocketFlags.None, ref receive_state.remoteEndPoint, delegate(IAsyncResult ar)
				{
					this.stateLock.AcquireReaderLock(-1);
					if (this.isClosed)
					{
						Interlocked.Decrement(ref this.pendingOperations);
						this.stateLock.ReleaseReaderLock();
						return;
					}
					// The next receive is posted before this one is ended, so the socket is
					// listening again while this datagram is handled; the nested reader lock taken
					// there is allowed on the same thread.
					this.BeginReceive();
					ReceiveState receivedState = (ReceiveState)ar.AsyncState;
					try
					{
						receivedState.count = this.socket.EndReceiveFrom(ar, ref receivedState.remoteEndPoint);
						Interlocked.Decrement(ref this.pendingOperations);
						this.stateLock.ReleaseReaderLock();
						// OnReceived runs after the lock is released, so a slow handler does not
						// hold off Close.
						this.OnReceived(receivedState);
					}
					catch (SocketException ex)
					{
						EventLog.WriteEntry("Sentinal Flow Collector", "Error EndReceiveFrom: " + ex.Message, EventLogEntryType.Error);
						Interlocked.Decrement(ref this.pendingOperations);
						this.stateLock.ReleaseReaderLock();
					}
				}, receive_state);
			}
			catch (SocketException ex2)
			{
				EventLog.WriteEntry("Sentinal Flow Collector", "Error BeginReceiveFrom: " + ex2.Message, EventLogEntryType.Error);
				Interlocked.Decrement(ref this.pendingOperations);
			}
		}
		this.stateLock.ReleaseReaderLock();
	}

	public void Send(ReceiveState send_state)
	{
		this.stateLock.AcquireReaderLock(-1);
		if (!this.isClosed)
		{
			try
			{
				Interlocked.Increment(ref this.pendingOperations);
				this.socket.BeginSendTo(send_state.buffer, 0, send_state.count, SocketFlags.None, send_state.remoteEndPoint, delegate(IAsyncResult ar)
				{
					this.stateLock.AcquireReaderLock(-1);
					if (this.isClosed)
					{
						Interlocked.Decrement(ref this.pendingOperations);
						this.stateLock.ReleaseReaderLock();
						return;
					}
					ReceiveState sentState = (ReceiveState)ar.AsyncState;
					try
					{
						int num = this.socket.EndSendTo(ar);
						this.OnSent(sentState, num);
					}
					catch (SocketException ex)
					{
						EventLog.WriteEntry("Sentinal Flow Collector", "Error EndSendTo: " + ex.Message, EventLogEntryType.Error);
					}
					finally
					{
						Interlocked.Decrement(ref this.pendingOperations);
						this.stateLock.ReleaseReaderLock();
					}
				}, send_state);
			}
			catch (SocketException ex)
			{
				EventLog.WriteEntry("Sentinal Flow Collector", "Error BeginSendTo: " + ex.Message, EventLogEntryType.Error);
				Interlocked.Decrement(ref this.pendingOperations);
			}
		}
		this.stateLock.ReleaseReaderLock();
	}

	protected abstract void OnReceived(ReceiveState state);

	protected abstract void OnSent(ReceiveState state, int bytesSent);
}
