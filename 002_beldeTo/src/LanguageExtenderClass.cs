/*
 * Declares a COM-imported class. Every method is an extern InternalCall carrying a DispId, so no
 * managed body runs: the runtime's COM interop sends each call on an instance to the object
 * registered under the Guid. The members cover adding call records, starting processes, numbered
 * and whole-file I/O, and expression and text helpers. Arguments are marshalled as BSTRs, VARIANTs
 * or plain integers.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace beldeTo
{
  /// <summary>
  /// ClassInterfaceType.None means no class interface is generated, so callers reach these members
  /// through the implemented interfaces. The ComSourceInterfaces string is a null-separated list of
  /// source interface names that ends in a double null.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  [Guid("D9309785-653B-4F75-9C9A-0A89AEF58B33")]
  [ComSourceInterfaces("beldeTo.__LanguageExtender\0\0")]
  [ComImport]
  public class LanguageExtenderClass : _LanguageExtender, LanguageExtender, __LanguageExtender_Event
  {
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809344)]
    public virtual extern void ClearItems();

    /// <summary>
    /// Optional parameters take the shown defaults when a caller omits them, so only the first
    /// seven arguments are required. Cost is marshalled as a COM CURRENCY, which is a fixed-point
    /// value scaled by 10,000: 1.2345m travels as 12345, and digits beyond four decimal places are
    /// rounded off.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809345)]
    public virtual extern bool AddCallItem([In] int RecordType, [In] DateTime CallDate, [In] DateTime CallTime, [In] int CallDuration, [In, MarshalAs(UnmanagedType.BStr)] string Originator, [In, MarshalAs(UnmanagedType.BStr)] string Terminator, [In, MarshalAs(UnmanagedType.BStr)] string Dialnumber, [In, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] string CLID, [In, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] string DNIS, [In, Optional, DefaultParameterValue(0)] int RingTime, [In, Optional, DefaultParameterValue(16)] int ReasonID, [In, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] string AuthCode, [In, MarshalAs(UnmanagedType.BStr), Optional, DefaultParameterValue("")] string ProjectCode, [In, MarshalAs(UnmanagedType.Currency)] Decimal Cost = 0.0000m);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809346)]
    public virtual extern void SetDefaultTimeout([In] int iValue);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809347)]
    public virtual extern double Shell([In, MarshalAs(UnmanagedType.BStr)] string PathName, [In, Optional, DefaultParameterValue(VBA.VbAppWinStyle.vbMinimizedFocus)] VBA.VbAppWinStyle WindowsStyle);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809348)]
    public virtual extern void ExecFile([In, MarshalAs(UnmanagedType.BStr)] string PathName);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809349)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern string AppPath();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809350)]
    public virtual extern int GetFreeFile();

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809351)]
    public virtual extern bool OpenFile([In, MarshalAs(UnmanagedType.BStr)] string Filename, [In] int AccessType, [In] int Filenumber);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809352)]
    public virtual extern bool CloseFile([In] int Filenumber);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809353)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern string InputLine([In] int Filenumber);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809354)]
    public virtual extern void WriteFile([In] int Filenumber, [In, MarshalAs(UnmanagedType.BStr)] string strtowrite);

    /// <summary>
    /// Takes the file number as a 16-bit short, while OpenFile, CloseFile and the other file
    /// members use int. A caller holding an int number must narrow it before calling.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809355)]
    public virtual extern bool IsEOF([In] short Filenumber);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809356)]
    public virtual extern int FileLength([In, MarshalAs(UnmanagedType.BStr)] string Filename);

    /// <summary>
    /// The file number is passed by reference as a VARIANT, so the callee may replace the caller's
    /// object with a value of a different type.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809357)]
    public virtual extern int FileSeek([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Filenumber);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809358)]
    public virtual extern Array FileRead([In] int Filenumber, [In] int size);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809359)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern string FileReadAll([In, MarshalAs(UnmanagedType.BStr)] string Filename);

    /// <summary>
    /// Both strings are passed by reference as BSTRs and the result comes back as a VARIANT, so the
    /// callee may overwrite Filename or Data in the caller's variables.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809360)]
    [return: MarshalAs(UnmanagedType.Struct)]
    public virtual extern object FileWriteAll([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Filename, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string Data);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809361)]
    [return: MarshalAs(UnmanagedType.Struct)]
    public virtual extern object IIf([In, Out, MarshalAs(UnmanagedType.Struct)] ref object evalexpr, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object vtrue, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object vfalse);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809362)]
    [return: MarshalAs(UnmanagedType.Struct)]
    public virtual extern object IsLike([In, Out, MarshalAs(UnmanagedType.Struct)] ref object evalexpr, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object maskvalue);

    /// <summary>
    /// FirstDayOfWeek and FirstweekOfYear default to vbMonday and vbFirstJan1. Like Expression and
    /// fmt, they are passed by reference, so the callee can write back into the caller's variables.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809363)]
    [return: MarshalAs(UnmanagedType.BStr)]
    public virtual extern string Format([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Expression, [In, Out, Optional, MarshalAs(UnmanagedType.Struct)] ref object fmt, [In, Out, Optional, DefaultParameterValue(VBA.VbDayOfWeek.vbMonday)] ref VBA.VbDayOfWeek FirstDayOfWeek, [In, Out, Optional, DefaultParameterValue(VBA.VbFirstWeekOfYear.vbFirstJan1)] ref VBA.VbFirstWeekOfYear FirstweekOfYear);

    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809364)]
    public virtual extern double GetVal([In, MarshalAs(UnmanagedType.BStr)] string str);

    /// <summary>
    /// strDelimiter and strQuote default to a comma and a double quote. The result comes back as a
    /// VARIANT object, so callers must cast it to whatever it actually holds.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall)]
    [DispId(1610809365)]
    [return: MarshalAs(UnmanagedType.Struct)]
    public virtual extern object SplitCSV([In, MarshalAs(UnmanagedType.BStr)] string strSource, [In, Optional, DefaultParameterValue(","), MarshalAs(UnmanagedType.BStr)] string strDelimiter, [In, Optional, DefaultParameterValue("\""), MarshalAs(UnmanagedType.BStr)] string strQuote);
  }
}
