/*
 * Receives the drawing control's COM source-interface callbacks and turns each one into a .NET
 * event on the owning AxEWdraw. Each callback packs its arguments into an event object, or into a
 * new EventArgs when it has none. It then passes that object, with the owner as sender, to the
 * owner's matching Raise method. The three argument classes declared here carry the data for the
 * view-key and MouseDownOver callbacks.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using EWDRAWLib;
using System.Windows.Forms;

namespace AxEWDRAWLib
{
    /// <summary>
    /// Holds the arguments of a ViewKeyUp callback as public fields. All three are uint, while the
    /// KeyUp callback's arguments are short values.
    /// </summary>
    public class _DAdrawEvents_ViewKeyUpEvent {
        public uint keyCode;
        public uint nRep;
        public uint nFlags;
        [MethodImpl(MethodImplOptions.NoInlining)]
        public _DAdrawEvents_ViewKeyUpEvent(uint keyCode, uint nRep, uint nFlags) { this.keyCode = keyCode; this.nRep = nRep; this.nFlags = nFlags; }
    }

    /// <summary>
    /// Same layout as the key-up arguments. ViewKeyDown fills it in the order keyCode, nRep,
    /// nFlags.
    /// </summary>
    public class _DAdrawEvents_ViewKeyDownEvent {
        public uint keyCode;
        public uint nRep;
        public uint nFlags;
        [MethodImpl(MethodImplOptions.NoInlining)]
        public _DAdrawEvents_ViewKeyDownEvent(uint keyCode, uint nRep, uint nFlags) { this.keyCode = keyCode; this.nRep = nRep; this.nFlags = nFlags; }
    }

    /// <summary>
    /// Holds the mouse-down values with a leading iType. It carries both the window pixel position
    /// (xWin, yWin) and the drawing coordinates (x, y, z) as doubles.
    /// </summary>
    public class _DAdrawEvents_MouseDownOverEvent {
        public short iType;
        public short button;
        public short shift;
        public int xWin;
        public int yWin;
        public double xCoordinate;
        public double yCoordinate;
        public double zCoordinate;
        [MethodImpl(MethodImplOptions.NoInlining)]
        public _DAdrawEvents_MouseDownOverEvent(short iType, short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate) { this.iType = iType; this.button = button; this.shift = shift; this.xWin = xWin; this.yWin = yWin; this.xCoordinate = xCoordinate; this.yCoordinate = yCoordinate; this.zCoordinate = zCoordinate; }
    }

    /// <summary>
    /// ClassInterfaceType.None stops COM from generating a class interface, so COM callers reach
    /// this object only through the _DAdrawEvents interface it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxEWdrawEventMulticaster : _DAdrawEvents
    {
        /// <summary>
        /// Owner whose Raise methods receive every event. If the owner is null, each callback
        /// throws NullReferenceException when it first dereferences it.
        /// </summary>
        private AxEWdraw parent;
        [MethodImpl(MethodImplOptions.NoInlining)]
        public AxEWdrawEventMulticaster(AxEWdraw parent) { this.parent = parent; }
        /// <summary>
        /// Click, DblClick and AfterInit carry no data, so each call builds a new EventArgs.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void Click() { EventArgs e = new EventArgs(); parent.RaiseOnClickEvent(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void DblClick() { EventArgs e = new EventArgs(); parent.RaiseOnDblClick(parent, e); }
        /// <summary>
        /// The seven values go to the event constructor positionally, in the order they arrive.
        /// Reordering parameters here changes which field each handler sees.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void MouseMove(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate) { _DAdrawEvents_MouseMoveEvent e = new _DAdrawEvents_MouseMoveEvent(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate); parent.RaiseOnMouseMoveEvent(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void MouseDown(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate) { _DAdrawEvents_MouseDownEvent e = new _DAdrawEvents_MouseDownEvent(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate); parent.RaiseOnMouseDownEvent(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void MouseUp(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate) { _DAdrawEvents_MouseUpEvent e = new _DAdrawEvents_MouseUpEvent(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate); parent.RaiseOnMouseUpEvent(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void KeyDown(short keyCode, short nRep, short shift) { _DAdrawEvents_KeyDownEvent e = new _DAdrawEvents_KeyDownEvent(keyCode, nRep, shift); parent.RaiseOnKeyDownEvent(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void KeyUp(short keyCode, short nRep, short shift) { _DAdrawEvents_KeyUpEvent e = new _DAdrawEvents_KeyUpEvent(keyCode, nRep, shift); parent.RaiseOnKeyUpEvent(parent, e); }
        /// <summary>
        /// Forwards the info string and the four bool flags unchanged to the owner's GetProcInfo
        /// handlers.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void GetProcInfo(string info, bool isGetPoint, bool isGetAngle, bool isGetValue, bool isGetEnt) { _DAdrawEvents_GetProcInfoEvent e = new _DAdrawEvents_GetProcInfoEvent(info, isGetPoint, isGetAngle, isGetValue, isGetEnt); parent.RaiseOnGetProcInfo(parent, e); }
        /// <summary>
        /// The View mouse callbacks take the same seven arguments as MouseMove, MouseDown and
        /// MouseUp, but raise the owner's separate View events.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ViewMouseMove(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate) { _DAdrawEvents_ViewMouseMoveEvent e = new _DAdrawEvents_ViewMouseMoveEvent(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate); parent.RaiseOnViewMouseMove(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ViewMouseDown(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate) { _DAdrawEvents_ViewMouseDownEvent e = new _DAdrawEvents_ViewMouseDownEvent(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate); parent.RaiseOnViewMouseDown(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ViewMouseUp(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate) { _DAdrawEvents_ViewMouseUpEvent e = new _DAdrawEvents_ViewMouseUpEvent(button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate); parent.RaiseOnViewMouseUp(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void AfterInit() { EventArgs e = new EventArgs(); parent.RaiseOnAfterInit(parent, e); }
        /// <summary>
        /// View key callbacks take uint arguments, so they use the uint argument classes above
        /// rather than the short-based KeyUp and KeyDown types.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ViewKeyUp(uint keyCode, uint nRep, uint nFlags) { _DAdrawEvents_ViewKeyUpEvent e = new _DAdrawEvents_ViewKeyUpEvent(keyCode, nRep, nFlags); parent.RaiseOnViewKeyUp(parent, e); }
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ViewKeyDown(uint keyCode, uint nRep, uint nFlags) { _DAdrawEvents_ViewKeyDownEvent e = new _DAdrawEvents_ViewKeyDownEvent(keyCode, nRep, nFlags); parent.RaiseOnViewKeyDown(parent, e); }
        /// <summary>
        /// iType is passed first, ahead of the mouse values, matching the field order of the
        /// MouseDownOver class above.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void MouseDownOver(short iType, short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate) { _DAdrawEvents_MouseDownOverEvent e = new _DAdrawEvents_MouseDownOverEvent(iType, button, shift, xWin, yWin, xCoordinate, yCoordinate, zCoordinate); parent.RaiseOnMouseDownOver(parent, e); }
    }
}
