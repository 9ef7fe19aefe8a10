/// <summary>
/// Transforms the byte array in place and returns it. A linear congruential state is seeded from
/// key bytes 0 and 2, key byte 1 and the data length, and it advances once per pair of bytes to
/// give one mask byte per position. Each output byte also mixes in the previous input byte.
/// </summary>
internal static class StreamCipher
{
    public static byte[] Transform(byte[] key, byte[] data)
    {
        byte keyByte = key[1];
        int length = data.Length;
        byte previous = (byte)((length + 11) ^ (keyByte + 7));
        uint state = (key[0] | ((uint)key[2] << 8)) + ((uint)previous << 3);
        ushort bits = 0;
        for (int i = 0; i < length; i++)
        {
            if ((i & 1) == 0)
            {
                state = state * 214013u + 2531011u;
                bits = (ushort)(state >> 16);
            }
            byte mask = (byte)bits;
            bits >>= 8;
            byte current = data[i];
            data[i] = (byte)(current ^ keyByte ^ (previous + 3) ^ mask);
            previous = current;
        }
        return data;
    }
}
