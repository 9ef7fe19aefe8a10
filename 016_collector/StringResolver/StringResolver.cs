/*
 * Resolves an integer id to a string stored in an embedded manifest resource, and caches each
 * result by id. The first call, or the first after a release, opens the resource and reads the key
 * setup from its start. It also records the assembly's public key token. Each lookup then seeks to
 * a position derived from the id and reads an optional key and a header. It passes the payload
 * through StreamCipher.Transform, may mix in token bytes, optionally expands it with Decompress,
 * and turns the bytes into a string. Every shared field is read and written only while the lock on
 * the cache is held.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Text;

/// <summary>
/// Resolves stored strings from the string table embedded in the assembly
/// </summary>
public static class StringResolver
{
    private static BinaryReader reader;
    private static byte[] sharedKey;
    private static short sharedKeyLength;
    private static int state;
    private static byte[] publicKeyToken;
    /// <summary>
    /// The capacity of 277 equals the entry count at which the reader and key material are
    /// released.
    /// </summary>
    private static readonly Dictionary<int, string> cache = new Dictionary<int, string>(277);

    /// <summary>
    /// Returns the string stored under the given id
    /// </summary>
    /// <param name="id">id of the stored string</param>
    /// <returns>the stored string</returns>
    [MethodImpl(MethodImplOptions.NoInlining)]
    public static string DecodeString(int id)
    {
        lock (cache)
        {
            string result;
            // A hit returns the interned string stored earlier, so repeated ids never touch the
            // resource again.
            if (cache.TryGetValue(id, out result))
            {
                return result;
            }

            if (reader == null)
            {
                Assembly assembly = Assembly.GetExecutingAssembly();
                state = 1610370;
                Stream stream = assembly.GetManifestResourceStream("\u2008\u200B\u200A\u2006\u2006\u200A\u2005\u2000\u2006\u2007\u2003\u2005");
                int depth = 1;
                StackTrace trace = new StackTrace(depth, false);
                state ^= 6470 | depth;
                depth--;
                StackFrame frame = trace.GetFrame(depth);
                MethodBase caller = frame == null ? null : frame.GetMethod();
                state ^= depth + 128;
                Type callerType = caller == null ? null : caller.DeclaringType;
                if (frame == null)
                {
                    state ^= 219315;
                }
                bool unexpectedCaller = callerType == typeof(RuntimeMethodHandle);
                state ^= 160;
                if (!unexpectedCaller)
                {
                    unexpectedCaller = callerType == null;
                    if (unexpectedCaller)
                    {
                        state ^= 219283;
                    }
                }
                if (unexpectedCaller == (trace != null))
                {
                    state ^= 32;
                }
                state ^= 6502 | (depth + 1);

                reader = new BinaryReader(stream);
                // A nonzero size means one key of that many bytes serves every entry. Zero means
                // the next Int16 gives a common key length instead, and -1 there means each entry
                // carries its own length.
                short keySize = (short)(reader.ReadInt16() ^ unchecked((short)0xAD2F));
                if (keySize == 0)
                {
                    sharedKeyLength = (short)(reader.ReadInt16() ^ unchecked((short)0x9B90));
                }
                else
                {
                    sharedKey = reader.ReadBytes(keySize);
                }

                AssemblyName name;
                try
                {
                    name = assembly.GetName();
                }
                catch
                {
                    name = new AssemblyName(assembly.FullName);
                }
                publicKeyToken = name.GetPublicKeyToken();
                // An empty token is treated the same as having no token.
                if (publicKeyToken != null && publicKeyToken.Length == 0)
                {
                    publicKeyToken = null;
                }
                state = (state & 268435314) ^ 6788;
            }

            // The result is used as an absolute byte offset in the resource stream.
            int position = id ^ -1350748228;
            reader.BaseStream.Position = position;

            byte[] key;
            if (sharedKey != null)
            {
                key = sharedKey;
            }
            else
            {
                short keyLength;
                if (sharedKeyLength == -1)
                {
                    keyLength = (short)(reader.ReadInt16() ^ -16357 ^ position);
                }
                else
                {
                    keyLength = sharedKeyLength;
                }
                // A key length of zero passes a null key to the cipher.
                key = keyLength == 0 ? null : reader.ReadBytes(keyLength);
            }

            // Bit 31 marks single-byte text and bit 30 marks compressed data. The low 30 bits give
            // the payload length, so a header of 0x80000010 means 16 uncompressed single-byte
            // characters.
            int header = reader.ReadInt32() ^ position ^ 0x638C691B;
            bool isAscii = (header & int.MinValue) != 0;
            bool isCompressed = (header & 0x40000000) != 0;
            int dataLength = header & 0x3FFFFFFF;
            byte[] data = StreamCipher.Transform(key, reader.ReadBytes(dataLength));

            if ((publicKeyToken != null) != (state != 1607814))
            {
                for (int i = 0; i < dataLength; i++)
                {
                    // Token byte i mod 8 is rotated left by three bits before the XOR, so 0x81
                    // becomes 0x0C.
                    byte tokenByte = publicKeyToken[i & 7];
                    tokenByte = (byte)(tokenByte << 3 | tokenByte >> 5);
                    data[i] = (byte)(data[i] ^ tokenByte);
                }
            }

            int check = state - 12;
            byte[] text;
            int textLength;
            if (!isCompressed)
            {
                text = data;
                textLength = dataLength;
            }
            else
            {
                // The expanded length is spread over the first four bytes in the order 1, 0, 3, 2
                // from high to low, so bytes 00 00 01 02 give 513. Compressed data starts after
                // these four bytes.
                textLength = data[2] | data[0] << 16 | data[3] << 8 | data[1] << 24;
                text = new byte[textLength];
                Decompress(data, 4, text);
            }

            if (isAscii && check == 1607802)
            {
                char[] chars = new char[textLength];
                for (int i = 0; i < textLength; i++)
                {
                    chars[i] = (char)text[i];
                }
                result = new string(chars);
            }
            else
            {
                // Otherwise the bytes are read as UTF-16 little-endian.
                result = Encoding.Unicode.GetString(text, 0, text.Length);
            }

            check += (127 + (check & 3)) << 5;
            if (check != 1611930)
            {
                result = (((id + dataLength) ^ 936568) ^ (check & 1293)).ToString("X");
            }

            result = string.Intern(result);
            cache.Add(id, result);
            // Once 277 strings are cached, the stream and key material are dropped. A later
            // uncached id reopens the resource because the reader is null again.
            if (cache.Count == 277)
            {
                reader.Close();
                reader = null;
                publicKeyToken = null;
                sharedKey = null;
            }
            return result;
        }
    }

    /// <summary>
    /// Expands compressed data into the output buffer
    /// </summary>
    /// <param name="input">compressed data</param>
    /// <param name="offset">position in the input where the compressed data starts</param>
    /// <param name="output">buffer receiving the expanded data</param>
    /// <returns>0 on success, -1 if the data refers back before the start of the output</returns>
    private static int Decompress(byte[] input, int offset, byte[] output)
    {
        int outPos = 0;
        int flags = 0;
        // Starting at 128 makes the first shift reach 256, so a flag byte is loaded before any
        // data.
        int mask = 128;
        int outLength = output.Length;

        while (outPos < outLength)
        {
            // Each flag byte governs the next eight items, lowest bit first.
            if ((mask <<= 1) == 256)
            {
                mask = 1;
                flags = input[offset++];
            }

            if ((flags & mask) != 0)
            {
                // A set bit means a two-byte back-reference: the top six bits of the first byte
                // plus 3 give the count, and the low ten bits of the pair give the distance. For
                // bytes 0x0D 0x05 that is 6 bytes copied from 261 back.
                int count = (input[offset] >> 2) + 3;
                int distance = (input[offset] << 8 | input[offset + 1]) & 1023;
                offset += 2;
                int source = outPos - distance;
                if (source < 0)
                {
                    return -1;
                }
                // Copying one byte at a time lets a reference overlap the bytes it is producing,
                // which repeats recent output. The copy also stops when the buffer is full.
                while (--count >= 0 && outPos < outLength)
                {
                    output[outPos++] = output[source++];
                }
            }
            else
            {
                // A clear bit copies one literal byte.
                output[outPos++] = input[offset++];
            }
        }
        return 0;
    }
}
