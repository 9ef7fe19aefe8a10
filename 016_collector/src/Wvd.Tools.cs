/*
 * Byte-order and memory-read helpers for parsing captured packets. They swap 16- and 32-bit
 * values, read big-endian integers and raw bytes at a pointer, format bytes as hex, and convert
 * IPv4 addresses between text, IPAddress and uint. The swaps rely on explicit-layout unions, so
 * their results depend on the host being little-endian.
 */
using System;
using System.Net;
using System.Linq;
using System.Text;
using System.Data.SqlClient;

using System.Runtime.InteropServices;

using System.Net.Sockets;

internal sealed class NetworkByteHelper              // used for deserializing .pcap files
{
    /// <summary>
    /// The string is decoded once, when the type is first used. ToHexString indexes it by nibble
    /// value, so it needs at least 16 characters.
    /// </summary>
    private static readonly string hexDigits = StringResolver.DecodeString (-1350747990);

    public NetworkByteHelper()
    {
    }

    [StructLayout(LayoutKind.Explicit)]
    private struct UInt16Union          // swap bytes in 16bit integer
    {
        [FieldOffset(0)]
        public ushort Value;
        [FieldOffset(0)]
        public byte Byte0;
        [FieldOffset(1)]
        public byte Byte1;
    }

    public static ushort SwapUInt16Bytes(ushort bytes)
    {
        UInt16Union fromTo = new UInt16Union();

        fromTo.Byte1 = 0;
        fromTo.Byte0 = 0;

        fromTo.Value = bytes;

        // On a little-endian host Byte0 is the low byte, so 0x1234 becomes 0x3412.
        return (ushort) ((fromTo.Byte0 << 8) + fromTo.Byte1);
    }

    [StructLayout(LayoutKind.Explicit)]
    private struct UInt32Union          // swap bytes in 32bit integer
    {
        [FieldOffset(0)]
        public uint Value;

        [FieldOffset(0)]
        public byte Byte0;
        [FieldOffset(1)]
        public byte Byte1;
        [FieldOffset(2)]
        public byte Byte2;
        [FieldOffset(3)]
        public byte Byte3;
    }

    public static uint SwapUInt32Bytes(uint bytes)
    {
        UInt32Union fromTo = new UInt32Union();

        fromTo.Byte0 = 0;
        fromTo.Byte1 = 0;
        fromTo.Byte2 = 0;
        fromTo.Byte3 = 0;

        fromTo.Value = bytes;

        // The bytes are put back together in reverse order, so on a little-endian host 0x11223344
        // becomes 0x44332211.
        return (uint)(fromTo.Byte0 << 24) + (uint)(fromTo.Byte1 << 16) + (uint)(fromTo.Byte2 << 8) + fromTo.Byte3;
    }

    public static ulong ReadUInt64(IntPtr Ptr)
        {
        // Reads 8 bytes in host order and turns the signed value into an unsigned one without an
        // overflow check.
        return unchecked ((ulong) Marshal.ReadInt64 (Ptr) );
        }

    internal static ulong ReadBigEndian64 (IntPtr Ptr, ushort bytes) {  // reads up to 8 bytes, most significant first
        // Lengths over 8 are capped. The first byte is always read, so a length of 0 still returns
        // one byte.
        bytes = Math.Min (bytes, (ushort) 8);                   // first byte
        ulong ret = (ulong) Marshal.ReadByte (Ptr);

        // Each step shifts what was read so far up by one byte, so bytes 01 02 03 with length 3
        // give 0x010203.
        for (ushort i = 1; i < bytes; i++)
            {
            ret <<= 8;
            ret |= Marshal.ReadByte (Ptr, i);
            }

        return ret;
    }

    internal static uint ReadBigEndian32 (IntPtr Ptr, ushort bytes)  {   // reads up to 4 bytes, most significant first
        bytes = Math.Min (bytes, (ushort) 4);                   // first byte
        uint ret = (uint) Marshal.ReadByte (Ptr);

        for (ushort i = 1; i < bytes; i++)
            {
            ret <<= 8;
            ret |= Marshal.ReadByte (Ptr, i);
            }
        
        return ret;
        }

    internal static ushort ReadBigEndian16 (IntPtr Ptr, ushort bytes) {  
        bytes = Math.Min(bytes, (ushort) 2);                    // first byte
        ushort ret = (ushort) Marshal.ReadByte (Ptr);

        for (ushort i = 1; i < bytes; i++)
            {
            // The cast after the shift drops any bits above 16.
            ret = (ushort) (ret << 8);
            ret |= Marshal.ReadByte (Ptr, i);
            }

        return ret;
        }

    internal static byte[] ReadBytes (IntPtr Ptr, ushort bytes)	{
        byte[] ret = new byte[bytes];
        // Copies exactly the requested count, so the pointer must have that many readable bytes.
        Marshal.Copy (Ptr, ret, 0, bytes);

        return ret;
        }

    internal static string ToHexString (byte[] bytes) {
        StringBuilder result = new StringBuilder();

	    for (int i = 0; i < bytes.Length; i++) {
		    byte b = bytes[i];
		    // The high nibble comes first, then the low one, so each byte gives two characters;
		    // 0x3C gives the characters at positions 3 and 12.
		    result.Append(hexDigits[b >> 4]);
		    result.Append(hexDigits[b & 0xF]);
	        }

	    return result.ToString ();
	    }

    internal static string UInt32ToIpString (uint address)      {
        // The value is swapped because IPAddress takes the first octet from the lowest byte, so
        // 0xC0A80001 becomes 192.168.0.1.
        return new IPAddress (NetworkByteHelper.SwapUInt32Bytes (address) ).ToString();
        }

    internal static uint IpStringToUInt32 (string address)      { return SwapUInt32Bytes (BytesToUInt32 (IPAddress.Parse (address).GetAddressBytes(), 0)); }

    /// <summary>
    /// There is no swap here, so the result has the first octet in the lowest byte, the order
    /// IPAddress's constructor expects.
    /// </summary>
    internal static uint IpAddressToUInt32 (IPAddress address)        { return BytesToUInt32 (address.GetAddressBytes(), 0); }

    public static uint BytesToUInt32 (byte[] address, int index)  {
        uint ret = 0;

        for (int i = 3; i >= 0; i--) {
            // address[index] becomes the lowest byte; four bytes must exist from index onward or
            // the indexer throws.
            ret += (uint) address[i + index] << 8*i;
        }

        return ret;
        }
}
