/*
 * Holds two byte counters: a running total and the part added since the last ResetPendingBytes.
 */
using System.Net.NetworkInformation;

public sealed class TransferStats
{
    ulong totalBytes;
    ulong pendingBytes;
    // -----------------------/
    public TransferStats()
    { }
    // -----------------------/
    #region Accessors
    public ulong GetTotalBytes()
    {
        return this.totalBytes;
    }
    // -----------------------/
    public void SetTotalBytes(ulong bytes)
    {
        this.totalBytes = bytes;
    }
    // -----------------------/
    public ulong GetPendingBytes()
    {
        return this.pendingBytes;
    }
    // -----------------------/
    public void AddBytes(ulong x)
    {
        // Each addition grows both counters. SetTotalBytes seeds the total alone, and
        // ResetPendingBytes clears only the pending count.
        this.pendingBytes += x;
        this.totalBytes += x;
    }
    // -----------------------/
    public void ResetPendingBytes()
    {
        this.pendingBytes = 0;
    }
    #endregion
}
