/*
 * Declares a creatable COM-imported class whose three extern methods are dispatched through COM
 * interop. Init takes an ADODB connection, a connection string and pPBXID by reference, so the
 * callee may write back to them. Init2 takes only the string and the id, by value.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace beldeTo
{
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FCanCreate)]
  [Guid("90B1ED80-9160-4BDB-BF7D-E49412C9D255")]
  [ComSourceInterfaces("beldeTo.__ServicesImport\0\0")]
  [ComImport]
  public class ServicesImportClass : _ServicesImport, ServicesImport, __ServicesImport_Event
  {
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809345)]
    public virtual extern void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref ADODB.Connection cn, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ConnectionString, [In, Out] ref int pPBXID);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809346)]
    public virtual extern void ProcessFromFile([In, MarshalAs(UnmanagedType.BStr)] string Filename);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809347)]
    public virtual extern void Init2([In, MarshalAs(UnmanagedType.BStr)] string ConnectionString, [In] int pPBXID);
  }
}
