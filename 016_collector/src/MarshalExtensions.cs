/*
 * Pointer arithmetic and struct reads over unmanaged memory. Offset moves an IntPtr by a byte
 * count using a 64-bit address, and the read helpers copy a marshalled struct from the address
 * they work out.
 */
using System;
using System.Net.Sockets;
using System.Xml.Serialization;
using System.Data.SqlClient;
using System.ServiceProcess;
using System.Security.Cryptography.X509Certificates;


using System.Runtime.InteropServices;

// extensions to IntPtr for memory operations
public static class MarshalExtensions
    {
    public static IntPtr Offset (this IntPtr ptr, int add)
        {
        unchecked
            { return (IntPtr)(ptr.ToInt64 () + add); }
        }


    public static IntPtr OffsetBySize<T> (this IntPtr ptr)
        {
        return ptr.Offset (Marshal.SizeOf (typeof (T)));
        }


    public static T ReadStructAt<T> (this IntPtr ptr, int index)
        {
        int size = Marshal.SizeOf (typeof(T));
        // The element index times the marshalled size of T gives the byte offset; for a 12-byte T,
        // index 3 reads at ptr + 36.
        int add = size * index;

        IntPtr pointer = ptr.Offset (add);

        return (T)Marshal.PtrToStructure (pointer, typeof (T));
        }


    public static T ReadStruct<T> (this IntPtr ptr)
        {
        return (T)Marshal.PtrToStructure (ptr, typeof (T));
        }
    }
