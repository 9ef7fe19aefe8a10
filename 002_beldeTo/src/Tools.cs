/*
 * Connects managed event handlers to COM connection points. Each event provider takes an
 * IConnectionPointContainer in its constructor and looks up the connection point lazily on the
 * first add. Every add creates a fresh sink helper, advises it and keeps it in a list along with
 * its cookie. When the COM object raises an event, it calls the sink's method, which forwards to
 * the delegate stored on that sink if one is set. Removing the last handler unadvises it, releases
 * the connection point and resets the provider, so a later add starts over.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace beldeTo
{
  /// <summary>
  /// The provider creates one instance per subscription and sets only one of its delegates. When
  /// the COM object calls this sink for the other event, nothing happens.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public sealed class __LanguageExtender_SinkHelper : __LanguageExtender
  {
    public __LanguageExtender_ErrorEventHandler m_ErrorDelegate;
    public __LanguageExtender_CallItemAddedEventHandler m_CallItemAddedDelegate;
    /// <summary>
    /// Cookie returned by Advise. The provider passes it back to Unadvise to disconnect exactly
    /// this sink.
    /// </summary>
    public int m_dwCookie;

    public void Error(int ErrorNumber, string ErrorDescription)
    {
      if (this.m_ErrorDelegate == null)
        return;
      this.m_ErrorDelegate(ErrorNumber, ErrorDescription);
    }

    /// <summary>
    /// Cancel is passed by reference through to the handler, so a handler that sets it changes the
    /// value the COM caller sees when this returns.
    /// </summary>
    public void CallItemAdded(ref bool Cancel)
    {
      if (this.m_CallItemAddedDelegate == null)
        return;
      this.m_CallItemAddedDelegate(ref Cancel);
    }

    internal __LanguageExtender_SinkHelper()
    {
      this.m_dwCookie = 0;
      this.m_ErrorDelegate = (__LanguageExtender_ErrorEventHandler) null;
      this.m_CallItemAddedDelegate = (__LanguageExtender_CallItemAddedEventHandler) null;
    }
  }

  internal sealed partial class __LanguageExtender_EventProvider : __LanguageExtender_Event, System.IDisposable
  {
    /// <summary>
    /// State shared by both events of this provider. One list holds the sink helpers for Error and
    /// CallItemAdded alike, and one connection point serves them, which is why removal checks the
    /// total count.
    /// </summary>
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    private System.Collections.ArrayList m_aEventSinkHelpers;
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    /// <summary>
    /// Called under the lock by add whenever m_ConnectionPoint is null. This covers the first
    /// subscription and also the first one after the last removal released everything.
    /// </summary>
    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) null;
      // Interface id of the event source, built from a 16-byte array with Guid's byte-array
      // constructor.
      System.Guid IID_LanguageExtender = new System.Guid(new byte[16]
      {
        (byte) 120,
        (byte) 188,
        (byte) 202,
        (byte) 29,
        (byte) 228,
        (byte) 122,
        (byte) 91,
        (byte) 73,
        (byte) 190,
        (byte) 38,
        (byte) 90,
        (byte) 183,
        (byte) 101,
        (byte) 212,
        (byte) 110,
        (byte) 77
      });
      // In ComTypes, FindConnectionPoint declares no return value, so a failing HRESULT surfaces
      // here as an exception. m_ConnectionPoint then stays null, and the next add calls Init
      // again.
      this.m_ConnectionPointContainer.FindConnectionPoint(ref IID_LanguageExtender, out connectionPoint);
      this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) connectionPoint;
      this.m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    public event __LanguageExtender_ErrorEventHandler Error
    {
      add
      {
        // Locks on the provider itself, so adds, removes and the lazy Init for both events run one
        // at a time.
        System.Threading.Monitor.Enter((object) this);
        try
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          // Creating a new helper per handler makes each subscription a separate COM connection
          // with its own cookie, even when the same delegate is added twice.
          __LanguageExtender_SinkHelper eventSinkHelper = new __LanguageExtender_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise((object) eventSinkHelper, out pdwCookie);
          eventSinkHelper.m_dwCookie = pdwCookie;
          eventSinkHelper.m_ErrorDelegate = value;
          // The helper is stored only after Advise succeeds. A throwing Advise therefore leaves no
          // entry that remove would later try to unadvise.
          this.m_aEventSinkHelpers.Add((object) eventSinkHelper);
        }
        finally
        {
          System.Threading.Monitor.Exit((object) this);
        }
      }
      remove
      {
        System.Threading.Monitor.Enter((object) this);
        try
        {
          // A null list means nothing is subscribed, either because nothing ever was or because
          // the last removal released the connection point.
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            __LanguageExtender_SinkHelper eventSinkHelper = (__LanguageExtender_SinkHelper) this.m_aEventSinkHelpers[index];
            // Matches with Delegate.Equals and removes only the first match, so a handler added
            // twice needs two removes. A helper for the other event has a null field here and is
            // skipped.
            if (eventSinkHelper.m_ErrorDelegate != null && eventSinkHelper.m_ErrorDelegate.Equals((object) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
              // count was taken before RemoveAt, so count <= 1 means the list has just become
              // empty. For example, with one Error helper and one CallItemAdded helper, count is
              // 2, and removing either one keeps the connection point.
              if (count <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject((object) this.m_ConnectionPoint);
                this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) null;
                this.m_aEventSinkHelpers = (System.Collections.ArrayList) null;
              }
              break;
            }
          }
        }
        finally
        {
          System.Threading.Monitor.Exit((object) this);
        }
      }
    }

    public event __LanguageExtender_CallItemAddedEventHandler CallItemAdded
    {
      add
      {
        System.Threading.Monitor.Enter((object) this);
        try
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          __LanguageExtender_SinkHelper eventSinkHelper = new __LanguageExtender_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise((object) eventSinkHelper, out pdwCookie);
          eventSinkHelper.m_dwCookie = pdwCookie;
          eventSinkHelper.m_CallItemAddedDelegate = value;
          this.m_aEventSinkHelpers.Add((object) eventSinkHelper);
        }
        finally
        {
          System.Threading.Monitor.Exit((object) this);
        }
      }
      remove
      {
        System.Threading.Monitor.Enter((object) this);
        try
        {
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            __LanguageExtender_SinkHelper eventSinkHelper = (__LanguageExtender_SinkHelper) this.m_aEventSinkHelpers[index];
            if (eventSinkHelper.m_CallItemAddedDelegate != null && eventSinkHelper.m_CallItemAddedDelegate.Equals((object) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject((object) this.m_ConnectionPoint);
                this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) null;
                this.m_aEventSinkHelpers = (System.Collections.ArrayList) null;
              }
              break;
            }
          }
        }
        finally
        {
          System.Threading.Monitor.Exit((object) this);
        }
      }
    }

    /// <summary>
    /// Only stores the container; no COM call happens until the first handler is added. The cast
    /// throws if RCWObject does not implement IConnectionPointContainer.
    /// </summary>
    public __LanguageExtender_EventProvider(object RCWObject)
    {
      this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) RCWObject;
    }

    /// <summary>
    /// Runs the finalization work directly, then tells the GC not to run it again for this object.
    /// </summary>
    public void Dispose()
    {
      this.Finalize();
      System.GC.SuppressFinalize((object) this);
    }
  }

  /// <summary>
  /// Follows the same one-sink-per-subscription pattern as __LanguageExtender_SinkHelper, but for
  /// the single ScriptError event.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public sealed class __ServicesImport_SinkHelper : __ServicesImport
  {
    public __ServicesImport_ScriptErrorEventHandler m_ScriptErrorDelegate;
    public int m_dwCookie;

    /// <summary>
    /// ErrorString is passed by reference through to the handler, so a handler may replace the text
    /// the COM caller sees.
    /// </summary>
    public void ScriptError(int ErrorNumber, ref string ErrorString)
    {
      if (this.m_ScriptErrorDelegate == null)
        return;
      this.m_ScriptErrorDelegate(ErrorNumber, ref ErrorString);
    }

    internal __ServicesImport_SinkHelper()
    {
      this.m_dwCookie = 0;
      this.m_ScriptErrorDelegate = (__ServicesImport_ScriptErrorEventHandler) null;
    }
  }

  internal sealed partial class __ServicesImport_EventProvider : __ServicesImport_Event, System.IDisposable
  {
    private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
    private System.Collections.ArrayList m_aEventSinkHelpers;
    private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;

    private void Init()
    {
      System.Runtime.InteropServices.ComTypes.IConnectionPoint connectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) null;
      System.Guid IID_ServicesImport = new System.Guid(new byte[16]
      {
        (byte) 92,
        (byte) 240,
        (byte) 253,
        (byte) 79,
        (byte) 129,
        (byte) 23,
        (byte) 100,
        (byte) 72,
        (byte) 166,
        (byte) 225,
        (byte) 102,
        (byte) 158,
        (byte) 146,
        (byte) 81,
        (byte) 122,
        (byte) 67
      });
      this.m_ConnectionPointContainer.FindConnectionPoint(ref IID_ServicesImport, out connectionPoint);
      this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) connectionPoint;
      this.m_aEventSinkHelpers = new System.Collections.ArrayList();
    }

    public event __ServicesImport_ScriptErrorEventHandler ScriptError
    {
      add
      {
        System.Threading.Monitor.Enter((object) this);
        try
        {
          if (this.m_ConnectionPoint == null)
            this.Init();
          __ServicesImport_SinkHelper eventSinkHelper = new __ServicesImport_SinkHelper();
          int pdwCookie = 0;
          this.m_ConnectionPoint.Advise((object) eventSinkHelper, out pdwCookie);
          eventSinkHelper.m_dwCookie = pdwCookie;
          eventSinkHelper.m_ScriptErrorDelegate = value;
          this.m_aEventSinkHelpers.Add((object) eventSinkHelper);
        }
        finally
        {
          System.Threading.Monitor.Exit((object) this);
        }
      }
      remove
      {
        System.Threading.Monitor.Enter((object) this);
        try
        {
          // Follows the same removal rules as __LanguageExtender_EventProvider. With only one
          // event here, count <= 1 means the last ScriptError handler was removed.
          if (this.m_aEventSinkHelpers == null)
            return;
          int count = this.m_aEventSinkHelpers.Count;
          for (int index = 0; index < count; ++index)
          {
            __ServicesImport_SinkHelper eventSinkHelper = (__ServicesImport_SinkHelper) this.m_aEventSinkHelpers[index];
            if (eventSinkHelper.m_ScriptErrorDelegate != null && eventSinkHelper.m_ScriptErrorDelegate.Equals((object) value))
            {
              this.m_aEventSinkHelpers.RemoveAt(index);
              this.m_ConnectionPoint.Unadvise(eventSinkHelper.m_dwCookie);
              if (count <= 1)
              {
                System.Runtime.InteropServices.Marshal.ReleaseComObject((object) this.m_ConnectionPoint);
                this.m_ConnectionPoint = (System.Runtime.InteropServices.ComTypes.IConnectionPoint) null;
                this.m_aEventSinkHelpers = (System.Collections.ArrayList) null;
              }
              break;
            }
          }
        }
        finally
        {
          System.Threading.Monitor.Exit((object) this);
        }
      }
    }

    public __ServicesImport_EventProvider(object RCWObject)
    {
      this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer) RCWObject;
    }

    public void Dispose()
    {
      this.Finalize();
      System.GC.SuppressFinalize((object) this);
    }
  }
}
