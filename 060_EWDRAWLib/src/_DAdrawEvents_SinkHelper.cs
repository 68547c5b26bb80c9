/*
 * Receives drawing-control event callbacks through the _DAdrawEvents interface and relays each one
 * to a matching delegate held in a public field. Every interface method checks its own delegate
 * field and calls it with the arguments exactly as received. When that field is null, the event is
 * dropped with no error. The code that creates the helper through its internal constructor is
 * expected to assign the delegate fields before events arrive. The methods share no state beyond
 * these fields.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace EWDRAWLib
{
  /// <summary>
  /// ClassInterfaceType.None stops COM interop from generating a class interface, so COM clients
  /// reach this object only through the interfaces it implements, here _DAdrawEvents. FHidden marks
  /// the type as hidden in the type library.
  /// </summary>
  [ClassInterfaceAttribute(ClassInterfaceType.None)]
  [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
  public sealed class _DAdrawEvents_SinkHelper : _DAdrawEvents
  {
    /// <summary>
    /// There is one delegate field per event method, and each is read only by its same-named
    /// method. Assigning a combined delegate makes every handler in its invocation list run in
    /// order for a single event.
    /// </summary>
    public EWDRAWLib._DAdrawEvents_ClickEventHandler m_ClickDelegate;

    public EWDRAWLib._DAdrawEvents_DblClickEventHandler m_DblClickDelegate;

    public EWDRAWLib._DAdrawEvents_MouseMoveEventHandler m_MouseMoveDelegate;

    public EWDRAWLib._DAdrawEvents_MouseDownEventHandler m_MouseDownDelegate;

    public EWDRAWLib._DAdrawEvents_MouseUpEventHandler m_MouseUpDelegate;

    public EWDRAWLib._DAdrawEvents_KeyDownEventHandler m_KeyDownDelegate;

    public EWDRAWLib._DAdrawEvents_KeyUpEventHandler m_KeyUpDelegate;

    public EWDRAWLib._DAdrawEvents_GetProcInfoEventHandler m_GetProcInfoDelegate;

    public EWDRAWLib._DAdrawEvents_ViewMouseMoveEventHandler m_ViewMouseMoveDelegate;

    public EWDRAWLib._DAdrawEvents_ViewMouseDownEventHandler m_ViewMouseDownDelegate;

    public EWDRAWLib._DAdrawEvents_ViewMouseUpEventHandler m_ViewMouseUpDelegate;

    public EWDRAWLib._DAdrawEvents_AfterInitEventHandler m_AfterInitDelegate;

    public EWDRAWLib._DAdrawEvents_ViewKeyUpEventHandler m_ViewKeyUpDelegate;

    public EWDRAWLib._DAdrawEvents_ViewKeyDownEventHandler m_ViewKeyDownDelegate;

    public EWDRAWLib._DAdrawEvents_MouseDownOverEventHandler m_MouseDownOverDelegate;

    /// <summary>
    /// The constructor sets this to zero and this class never reads it. It only gives other code a
    /// place to keep an integer with the helper.
    /// </summary>
    public int m_dwCookie;

    /// <summary>
    /// NoInlining keeps the JIT from inlining this method, as it does for every member here.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    public void Click()
    {
      // A null field means no handler is attached, so a click with no subscriber is ignored rather
      // than throwing.
      if (m_ClickDelegate != null)
      {
        m_ClickDelegate();
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void DblClick()
    {
      if (m_DblClickDelegate != null)
      {
        m_DblClickDelegate();
        return;
      }
    }

    /// <summary>
    /// The window positions and the three double coordinates pass through unconverted. For example,
    /// xWin 120 and yWin 45 reach the handler as 120 and 45.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    public void MouseMove(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
    {
      if (m_MouseMoveDelegate != null)
      {
        m_MouseMoveDelegate(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void MouseDown(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
    {
      if (m_MouseDownDelegate != null)
      {
        m_MouseDownDelegate(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void MouseUp(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
    {
      if (m_MouseUpDelegate != null)
      {
        m_MouseUpDelegate(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void KeyDown(short keyCode, short nRep, short shift)
    {
      if (m_KeyDownDelegate != null)
      {
        m_KeyDownDelegate(keyCode, nRep, shift);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void KeyUp(short keyCode, short nRep, short shift)
    {
      if (m_KeyUpDelegate != null)
      {
        m_KeyUpDelegate(keyCode, nRep, shift);
        return;
      }
    }

    /// <summary>
    /// The info string and the four flags go to the handler as given, so a null info string is
    /// forwarded as null.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    public void GetProcInfo(string info, bool isGetPoint, bool isGetAngle, bool isGetValue, bool isGetEnt)
    {
      if (m_GetProcInfoDelegate != null)
      {
        m_GetProcInfoDelegate(info, isGetPoint, isGetAngle, isGetValue, isGetEnt);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void ViewMouseMove(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
    {
      if (m_ViewMouseMoveDelegate != null)
      {
        m_ViewMouseMoveDelegate(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void ViewMouseDown(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
    {
      if (m_ViewMouseDownDelegate != null)
      {
        m_ViewMouseDownDelegate(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void ViewMouseUp(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
    {
      if (m_ViewMouseUpDelegate != null)
      {
        m_ViewMouseUpDelegate(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void AfterInit()
    {
      if (m_AfterInitDelegate != null)
      {
        m_AfterInitDelegate();
        return;
      }
    }

    /// <summary>
    /// KeyUp and KeyDown take short values, but the view key events carry uint values, and these
    /// reach their handlers unconverted.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    public void ViewKeyUp(uint keyCode, uint nRep, uint nFlags)
    {
      if (m_ViewKeyUpDelegate != null)
      {
        m_ViewKeyUpDelegate(keyCode, nRep, nFlags);
        return;
      }
    }

    [MethodImpl(MethodImplOptions.NoInlining)]
    public void ViewKeyDown(uint keyCode, uint nRep, uint nFlags)
    {
      if (m_ViewKeyDownDelegate != null)
      {
        m_ViewKeyDownDelegate(keyCode, nRep, nFlags);
        return;
      }
    }

    /// <summary>
    /// This works like MouseDown with an extra leading iType value, which is forwarded first.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    public void MouseDownOver(short iType, short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
    {
      if (m_MouseDownOverDelegate != null)
      {
        m_MouseDownOverDelegate(iType, button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate);
        return;
      }
    }

    /// <summary>
    /// The constructor is internal, so only code in this assembly can create the helper.
    /// </summary>
    [MethodImpl(MethodImplOptions.NoInlining)]
    internal _DAdrawEvents_SinkHelper()
    {
      // Every delegate starts null and the cookie starts at zero, so each event is ignored until a
      // handler is assigned.
      m_dwCookie = 0;
      m_ClickDelegate = null;
      m_DblClickDelegate = null;
      m_MouseMoveDelegate = null;
      m_MouseDownDelegate = null;
      m_MouseUpDelegate = null;
      m_KeyDownDelegate = null;
      m_KeyUpDelegate = null;
      m_GetProcInfoDelegate = null;
      m_ViewMouseMoveDelegate = null;
      m_ViewMouseDownDelegate = null;
      m_ViewMouseUpDelegate = null;
      m_AfterInitDelegate = null;
      m_ViewKeyUpDelegate = null;
      m_ViewKeyDownDelegate = null;
      m_MouseDownOverDelegate = null;
    }
  }
}
