using System;

/// <summary>
/// Contains the method for reading a flow record from unmanaged memory.
/// </summary>
internal static class NativeRecordReader
{
    /// <summary>
    /// Function to create a new record and fill it with the components of the flow found at the given pointer.
    /// </summary>
    /// <param name="dataPtr">Data consisting of the flow packet</param>
    /// <returns>record containing the components of the flow</returns>
    internal static SessionRecord ReadRecord(IntPtr dataPtr)
    {
        SessionRecord record = new SessionRecord();
        try
        {
            // The struct is read from the pointer as is. Most fields are swapped from network byte
            // order below.
            LongRecordBlock block = MarshalExtensions.ReadStruct<LongRecordBlock>(dataPtr);

            record.ServerAddress = NetworkByteHelper.SwapUInt32Bytes(block.Field02);
            record.ClientAddress = NetworkByteHelper.SwapUInt32Bytes(block.Field01);
            // The translated addresses keep the raw byte order, unlike the swapped addresses
            // above.
            record.TranslatedServerAddress = block.Field02;
            record.TranslatedClientAddress = block.Field01;
            record.SetLocalPort(NetworkByteHelper.SwapUInt16Bytes(block.Field10));
            record.SetRemotePort(NetworkByteHelper.SwapUInt16Bytes(block.Field11));
            record.SentBytes = NetworkByteHelper.SwapUInt32Bytes(block.Field07);
            // Received bytes are always zero here, because the swap is applied to a literal zero.
            record.ReceivedBytes = (uint)NetworkByteHelper.SwapUInt16Bytes(0);
            record.StartTimeRaw = block.Field08;
            record.EndTimeRaw = block.Field09;
            record.Port = NetworkByteHelper.SwapUInt16Bytes(block.Field04);
            record.TranslatedPort = NetworkByteHelper.SwapUInt16Bytes(block.Field05);
            record.SessionId = block.Field03;
            record.SetState(block.Flag4);
            record.SetDirection(block.Flag3);
            record.Reserved = NetworkByteHelper.SwapUInt32Bytes(block.Field06);
        }
        catch (AccessViolationException)
        {

        }
        // If the memory read faults, the record is returned with its default values and the fault
        // is not reported.
        return record;
    }
}
