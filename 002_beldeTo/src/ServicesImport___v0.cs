/*
 * Declares a hidden COM interface that joins the ServicesImportClass methods with read-write
 * properties: a VBA.Collection, a LanguageExtender, an active-script site object and a script name
 * string. Init, ProcessFromFile and Init2 carry the same DispIds here as on ServicesImportClass,
 * so late-bound calls by those ids reach the same members through either type.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace beldeTo
{
  [ComImport]
  [Guid("D8855D7B-C79F-4620-9C37-6EC1B76FECDF")]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public interface ServicesImport___v0
  {
    /// <summary>
    /// Each accessor repeats the property's DispId. The getter returns an interface pointer, and
    /// the setter accepts one marked In only.
    /// </summary>
    [DispId(1073938432)]
    VBA.Collection Payments
    {
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(1073938432)]
      [return: MarshalAs(UnmanagedType.Interface)]
      get;
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(1073938432)]
      [param: In, MarshalAs(UnmanagedType.Interface)]
      set;
    }

    [DispId(1073938435)]
    LanguageExtender ScriptExtender
    {
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(1073938435)]
      [return: MarshalAs(UnmanagedType.Interface)]
      get;
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(1073938435)]
      [param: In, MarshalAs(UnmanagedType.Interface)]
      set;
    }

    [DispId(1073938438)]
    abActiveScript.clsActiveScriptSite ActiveScript
    {
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(1073938438)]
      [return: MarshalAs(UnmanagedType.Interface)]
      get;
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(1073938438)]
      [param: In, MarshalAs(UnmanagedType.Interface)]
      set;
    }

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809345)]
    void Init([In, Out, MarshalAs(UnmanagedType.Interface)] ref ADODB.Connection cn, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string ConnectionString, [In, Out] ref int pPBXID);

    /// <summary>
    /// Unlike the other properties, which are interface pointers, ScriptName crosses the boundary
    /// as a BSTR in both directions.
    /// </summary>
    [DispId(1745027072)]
    string ScriptName
    {
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(1745027072)]
      [return: MarshalAs(UnmanagedType.BStr)]
      get;
      [MethodImpl(MethodImplOptions.InternalCall)]
      [DispId(1745027072)]
      [param: In, MarshalAs(UnmanagedType.BStr)]
      set;
    }

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809346)]
    void ProcessFromFile([In, MarshalAs(UnmanagedType.BStr)] string Filename);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809347)]
    void Init2([In, MarshalAs(UnmanagedType.BStr)] string ConnectionString, [In] int pPBXID);
  }
}
