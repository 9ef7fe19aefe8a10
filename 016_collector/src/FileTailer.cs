/*
 * Opens a Win32 device path for reading and writing; a background thread then reads it in
 * 4096-byte chunks and hands each chunk, decoded as ASCII, to the registered listeners. Write
 * sends text back through the same stream, and SetPath must come before Start.
 */
using Microsoft.Win32.SafeHandles;
using System;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Text;
using System.Threading;

internal sealed class FileTailer
{
    public delegate void LineHandler(string action);
    private LineHandler lineReceived;
    private string path;
    private FileStream stream;
    private SafeFileHandle handle;
    private Thread readThread;
    private bool running;

    [DllImport("kernel32.dll", EntryPoint = "CreateFile", SetLastError = true)]
    public static extern SafeFileHandle CreateFile(string filename, uint desiredAccess, uint shareMode, IntPtr securityAttributes, uint creationDisposition, uint flagsAndAttributes, IntPtr templateFile);

    public FileTailer()
    { }

    /// <summary>
    /// Lock-free add: it combines the new handler with the current delegate and publishes the
    /// result with CompareExchange, retrying whenever another thread changed the field in between,
    /// so no concurrent registration is lost.
    /// </summary>
    public void AddLineListener(LineHandler value)
    {
        LineHandler current = lineReceived;
        LineHandler original;
        do
        {
            original = current;
            LineHandler combined = (LineHandler)Delegate.Combine(original, value);
            current = Interlocked.CompareExchange(ref this.lineReceived, combined, original);
        }
        while (((object)current != (object)original));
    }

    public void RemoveLineListener(LineHandler value)
    {
        LineHandler current = this.lineReceived;
        LineHandler original;
        do
        {
            original = current;
            LineHandler remaining = (LineHandler)Delegate.Remove(original, value);
            current = Interlocked.CompareExchange(ref this.lineReceived, remaining, original);
        }
        while (((object)current != (object)original));
    }

    public bool IsRunning()
    {
        return this.running;
    }

    public String GetPath()
    {
        return this.path;
    }

    public void SetPath(String file)
    {
        // Prefixes the Win32 device namespace, so "X" becomes "\\.\X".
        this.path = "\\\\.\\" + file;
    }

    public void Start()
    {
        // Asks for generic read and write access with no sharing, opens only an object that
        // already exists and uses overlapped I/O; on failure running stays false and no thread
        // starts.
        handle = CreateFile(this.path, 0xC0000000, 0, IntPtr.Zero, 3, 0x40000000, IntPtr.Zero);
        if (handle.IsInvalid)
        {
            return;
        }
        this.running = true;
        // The isAsync flag matches the overlapped handle.
        stream = new FileStream(handle, FileAccess.ReadWrite, 4096, true);
        readThread = new Thread(new ThreadStart(this.ReadLoop));
        readThread.Start();
    }

    public void ReadLoop()
    {
        byte[] readBuffer = new byte[4096];
        ASCIIEncoding encoding = new ASCIIEncoding();
        while (true)
        {
            Int32 bytesRead = 0;
            try
            {
                bytesRead = stream.Read(readBuffer, 0, 4096);
            }
            catch
            {
                break;
            }
            if (bytesRead == 0)
                break;
            // Each call delivers whatever one read returned, which need not be one whole line.
            if (lineReceived != null)
            {
                lineReceived(encoding.GetString(readBuffer, 0, bytesRead));
            }
        }
        // A zero-byte read or any read exception ends the loop, and both the stream and the handle
        // are closed.
        stream.Close();
        handle.Close();
    }

    public void Write(string message)
    {
        ASCIIEncoding encoding = new ASCIIEncoding();
        byte[] buffer = encoding.GetBytes(message);
        // The stream exists only after a Start that opened the device.
        stream.Write(buffer, 0, buffer.Length);
        stream.Flush();
    }
    
}
