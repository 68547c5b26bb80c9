/*
 * Exposes the drawing ActiveX control to Windows Forms code. Each public method checks that the
 * control's interface field ocx is set and throws InvalidActiveXStateException naming itself if it
 * is not; otherwise it forwards its arguments to the same-named method on ocx and returns that
 * result. AxHost fills ocx through AttachInterfaces, then CreateSink connects an event sink to the
 * control's _DAdrawEvents connection point, and DetachSink breaks that connection again. The
 * internal Raise methods hand events to subscribed handlers, and the classes at the end carry each
 * event's values as public fields. The wrapper keeps no drawing state of its own, so entities,
 * layers, export lists and surface grids exist only inside the control.
 */
using System;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Runtime.CompilerServices;
using System.Runtime.Versioning;
using AxEWDRAWLib;
using EWDRAWLib;
namespace AxEWDRAWLib
{
    public partial class AxEWdraw : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// The null check throws an exception that carries the method name and MethodInvoke, so the
        /// error says which call came before the control was attached. NoInlining keeps each
        /// wrapper as its own stack frame, so that name also appears in stack traces. cen and vec
        /// go to the control as objects with no check here, and the int it returns is handed back
        /// as is.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int CylinderAngle(object cen, double radius, double height, double angle, object vec)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CylinderAngle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.CylinderAngle(cen, radius, height, angle, vec);
            return result;
        }
        /// <summary>
        /// Uses the same guard and forwarding as CylinderAngle, but with two radii. r1, r2, height
        /// and angle are not range-checked here, so a zero or negative value reaches the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int ConeAngle(object cen, double r1, double r2, double height, double angle, object vec)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ConeAngle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.ConeAngle(cen, r1, r2, height, angle, vec);
            return result;
        }
        /// <summary>
        /// angle1, angle2 and angle are three doubles passed by position. Swapping any two still
        /// compiles because they share one type, so callers must keep this order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int TorusAngle(object cen, double r1, double r2, double angle1, double angle2, double angle, object vec)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("TorusAngle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.TorusAngle(cen, r1, r2, angle1, angle2, angle, vec);
            return result;
        }
        /// <summary>
        /// row and col are 16-bit. An int needs an explicit cast, and an unchecked cast wraps:
        /// (short)40000 becomes -25536, and that value reaches the control. The wrapper stores
        /// nothing, so the grid size is known only to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual void SetSurfaceGrid(short row, short col)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSurfaceGrid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetSurfaceGrid(row, col);
        }
        /// <summary>
        /// row and col are not compared with the values last given to SetSurfaceGrid, so any bounds
        /// check is the control's. The method returns nothing, so the caller gets no status back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual void SetSurfacePoint(short row, short col, object pnt)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSurfacePoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetSurfacePoint(row, col, pnt);
        }
        /// <summary>
        /// Takes no arguments, so any input it works from can only be state already held by the
        /// control. The int result is returned unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int BSPlineSurface()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BSPlineSurface", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.BSPlineSurface();
            return result;
        }
        /// <summary>
        /// filename is forwarded unchanged, including null or an empty string. The wrapper neither
        /// checks the path nor catches errors, so the bool comes straight from the control, and a
        /// failed COM call surfaces as an interop exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool ImpFile(string filename)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ImpFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.ImpFile(filename);
            return result;
        }
        /// <summary>
        /// Which entities are written is not chosen by this method's arguments. Any export list
        /// built through AddEntToExp or ClearExportID lives in the control, not in this wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool ExpFile(string filename)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ExpFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.ExpFile(filename);
            return result;
        }
        /// <summary>
        /// Nothing is cached here, so each call asks the control again and reflects its current
        /// state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int GetImpEntSize()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetImpEntSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.GetImpEntSize();
            return result;
        }
        /// <summary>
        /// index is forwarded without a range check against GetImpEntSize. Whether valid indexes
        /// start at 0 or 1, and what happens outside the range, is decided by the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int GetImpEntID(int index)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetImpEntID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.GetImpEntID(index);
            return result;
        }
        /// <summary>
        /// iD is passed unchanged. Adding the same iD twice is not detected here, so any handling
        /// of duplicates is the control's.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int AddEntToExp(int iD)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddEntToExp", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.AddEntToExp(iD);
            return result;
        }
        /// <summary>
        /// Returns nothing, so the caller gets no confirmation. It can only change state inside the
        /// control, since the wrapper holds none.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual void ClearExportID()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ClearExportID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ClearExportID();
        }
        /// <summary>
        /// transparency is passed as a double without clamping, so range handling is up to the
        /// control. Its bool result is returned unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool SetTransparency(int iD, double transparency)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetTransparency", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.SetTransparency(iD, transparency);
            return result;
        }
        /// <summary>
        /// Takes no arguments and returns nothing. Whatever it does with the current view happens
        /// in the control, and no status comes back to the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual void PrintView()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PrintView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.PrintView();
        }
        /// <summary>
        /// lineType is a short whose values are defined by the control. As with every short
        /// parameter in this file, an int argument needs an explicit cast.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool SetEntLineType(int iD, short lineType)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEntLineType", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.SetEntLineType(iD, lineType);
            return result;
        }
        /// <summary>
        /// width goes through as a double. The same iD can be changed repeatedly, and each call
        /// simply forwards the newest value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool SetEntLineWidth(int iD, double width)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEntLineWidth", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.SetEntLineWidth(iD, width);
            return result;
        }
        /// <summary>
        /// The flag is forwarded directly and no copy is kept, so the current display state can't
        /// be read back through this wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual void DisplayTrihedron(bool isDisplay)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisplayTrihedron", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DisplayTrihedron(isDisplay);
        }
        /// <summary>
        /// The control's value is converted to double with an explicit cast before being returned.
        /// There is no check for an unknown iD, so whatever the control returns for one is passed
        /// on.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual double GetEntLength(int iD)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntLength", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double result = (double)(this.ocx.GetEntLength(iD));
            return result;
        }
        /// <summary>
        /// Follows the same path as GetEntLength: the iD is passed unchecked and the result is cast
        /// to double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual double GetEntArea(int iD)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntArea", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double result = (double)(this.ocx.GetEntArea(iD));
            return result;
        }
        /// <summary>
        /// Follows the same path as GetEntLength and GetEntArea; the result is cast to double and
        /// returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual double GetEntVolume(int iD)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntVolume", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double result = (double)(this.ocx.GetEntVolume(iD));
            return result;
        }
        /// <summary>
        /// Passes the iD, a file name, then six doubles in fixed positional order. Because all six
        /// share one type, a swapped pair compiles and reaches the control unnoticed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool SetEntTexture(int iD, string aTFileName, double toScaleU, double toScaleV, double toRepeatU, double toRepeatV, double originU, double originV)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEntTexture", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.SetEntTexture(iD, aTFileName, toScaleU, toScaleV, toRepeatU, toRepeatV, originU, originV);
            return result;
        }
        /// <summary>
        /// iColor is a short passed through untouched. The wrapper does no conversion from any
        /// managed color type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool SetBackGroundColor(short iColor)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetBackGroundColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.SetBackGroundColor(iColor);
            return result;
        }
        /// <summary>
        /// Returns bool, whereas Offset3DSolid takes the same iD, distance and jointype triple but
        /// returns int. Code that switches one call for the other must also change how it reads the
        /// result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool Fillet3DSolid(int iD, double fillet, short jointype)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Fillet3DSolid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.Fillet3DSolid(iD, fillet, jointype);
            return result;
        }
        /// <summary>
        /// offset is passed with its sign intact. jointype, like the other shorts here, needs a
        /// cast from int, and the int result comes back unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int Offset3DSolid(int iD, double offset, short jointype)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Offset3DSolid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.Offset3DSolid(iD, offset, jointype);
            return result;
        }
        /// <summary>
        /// The six doubles are passed by reference all the way to the control, so it writes the box
        /// straight into the caller's variables. C# requires them to be assigned before the call.
        /// The wrapper does not reset them on a false result, so what they hold then depends on the
        /// control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool GetEntBoundingBox(int iD, ref double minX, ref double minY, ref double minZ, ref double maxX, ref double maxY, ref double maxZ)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntBoundingBox", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.GetEntBoundingBox(iD, ref minX, ref minY, ref minZ, ref maxX, ref maxY, ref maxZ);
            return result;
        }
        /// <summary>
        /// No validation or trimming is done here. The control decides what to do with an unknown,
        /// empty or null name and reports back through the bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool SetCurLayer(string layerName)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetCurLayer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.SetCurLayer(layerName);
            return result;
        }
        /// <summary>
        /// Uses the same pass-through as SetCurLayer. The wrapper holds no layer list, so it cannot
        /// tell beforehand whether the name exists.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool DeleteLayer(string layerName)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteLayer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.DeleteLayer(layerName);
            return result;
        }
        /// <summary>
        /// Both the iD and layerName are forwarded unchecked, in that order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual bool SetEntLayer(int iD, string layerName)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEntLayer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool result = this.ocx.SetEntLayer(iD, layerName);
            return result;
        }
        /// <summary>
        /// Returns nothing, so the only output is what the control writes into x, y and z through
        /// the refs. The caller's variables must be initialized first, and there is no success
        /// flag.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual void GetCoordinate(ref double x, ref double y, ref double z)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCoordinate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetCoordinate(ref x, ref y, ref z);
        }
        /// <summary>
        /// The string is forwarded and is neither stored nor logged by the wrapper. With no return
        /// value, the caller cannot tell from here whether the control accepted it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual void SetRegister(string license)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetRegister", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetRegister(license);
        }
        /// <summary>
        /// loops and div are shorts, and the doubles follow pnt in a fixed order. None is
        /// range-checked, so zero or negative counts go straight to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int Spiral3D(object pnt, short loops, double startRadius, double hg, double vg, short div)
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Spiral3D", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.Spiral3D(pnt, loops, startRadius, hg, vg, div);
            return result;
        }
        /// <summary>
        /// Asks the control each time it is called; nothing is cached here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public virtual int Get3DPtBufSize()
        {
            if (this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Get3DPtBufSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int result = this.ocx.Get3DPtBufSize();
            return result;
        }
        /// <summary>
        /// The multicaster is built first because the cookie needs it as the sink object.
        /// ConnectionPointCookie then asks ocx for its _DAdrawEvents connection point and registers
        /// the sink there. If ocx is null or the connection fails, the exception is swallowed, so
        /// method calls still work but no events arrive through this sink.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        protected override void CreateSink()
        {
            try
            {
                this.eventMulticaster = new AxEWdrawEventMulticaster(this);
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(EWDRAWLib._DAdrawEvents));
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Disconnect undoes the connection CreateSink made. Every exception is caught, including
        /// one from a null cookie left by a failed CreateSink, so this method never throws during
        /// teardown.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        protected override void DetachSink()
        {
            try
            {
                this.cookie.Disconnect();
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// GetOcx returns the control's underlying object, and the cast selects its _DAdraw
        /// interface, which every wrapper above calls through. If the cast throws, the exception is
        /// swallowed and ocx keeps its earlier value, so later calls throw
        /// InvalidActiveXStateException if that value is null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        protected override void AttachInterfaces()
        {
            try
            {
                this.ocx = (EWDRAWLib._DAdraw)this.GetOcx();
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Internal, so only code in this assembly can raise the event. The null check skips the
        /// call when nobody has subscribed. With several subscribers the multicast delegate calls
        /// them in subscription order, and an exception from one handler stops the rest and
        /// propagates to the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnClickEvent(object sender, System.EventArgs e)
        {
            if (this.onClickEvent != null)
            {
                this.onClickEvent(sender, e);
            }
        }
        /// <summary>
        /// Its name lacks the Event suffix, but it follows the same check-then-invoke pattern with
        /// plain EventArgs.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnDblClick(object sender, System.EventArgs e)
        {
            if (this.onDblClick != null)
            {
                this.onDblClick(sender, e);
            }
        }
        /// <summary>
        /// The argument object is a class instance, so a handler that changes its public fields
        /// changes them for every handler after it too.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnMouseMoveEvent(object sender, AxEWDRAWLib._DAdrawEvents_MouseMoveEvent e)
        {
            if (this.onMouseMoveEvent != null)
            {
                this.onMouseMoveEvent(sender, e);
            }
        }
        /// <summary>
        /// With no subscriber, the mouse-down data is silently dropped.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnMouseDownEvent(object sender, AxEWDRAWLib._DAdrawEvents_MouseDownEvent e)
        {
            if (this.onMouseDownEvent != null)
            {
                this.onMouseDownEvent(sender, e);
            }
        }
        /// <summary>
        /// Follows the same pattern as the mouse-down raiser, with its own argument type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnMouseUpEvent(object sender, AxEWDRAWLib._DAdrawEvents_MouseUpEvent e)
        {
            if (this.onMouseUpEvent != null)
            {
                this.onMouseUpEvent(sender, e);
            }
        }
        /// <summary>
        /// The key data is passed through without mapping to Windows Forms key types.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnKeyDownEvent(object sender, AxEWDRAWLib._DAdrawEvents_KeyDownEvent e)
        {
            if (this.onKeyDownEvent != null)
            {
                this.onKeyDownEvent(sender, e);
            }
        }
        /// <summary>
        /// Follows the same pattern as RaiseOnKeyDownEvent, but invokes the key-up handlers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnKeyUpEvent(object sender, AxEWDRAWLib._DAdrawEvents_KeyUpEvent e)
        {
            if (this.onKeyUpEvent != null)
            {
                this.onKeyUpEvent(sender, e);
            }
        }
        /// <summary>
        /// info and the four flags are public and mutable, so any handler can alter them before
        /// later handlers see them. Nothing in this method copies changes back to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnGetProcInfo(object sender, AxEWDRAWLib._DAdrawEvents_GetProcInfoEvent e)
        {
            if (this.onGetProcInfo != null)
            {
                this.onGetProcInfo(sender, e);
            }
        }
        /// <summary>
        /// Forwards view mouse-move data to subscribers, unchanged by this method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnViewMouseMove(object sender, AxEWDRAWLib._DAdrawEvents_ViewMouseMoveEvent e)
        {
            if (this.onViewMouseMove != null)
            {
                this.onViewMouseMove(sender, e);
            }
        }
        /// <summary>
        /// Is invoked only when at least one handler is attached; otherwise the call does nothing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnViewMouseDown(object sender, AxEWDRAWLib._DAdrawEvents_ViewMouseDownEvent e)
        {
            if (this.onViewMouseDown != null)
            {
                this.onViewMouseDown(sender, e);
            }
        }
        /// <summary>
        /// Uses the same check-then-invoke as the other view mouse raisers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnViewMouseUp(object sender, AxEWDRAWLib._DAdrawEvents_ViewMouseUpEvent e)
        {
            if (this.onViewMouseUp != null)
            {
                this.onViewMouseUp(sender, e);
            }
        }
        /// <summary>
        /// Passes plain EventArgs. With no subscriber nothing happens, and nothing records that the
        /// notification was missed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnAfterInit(object sender, System.EventArgs e)
        {
            if (this.onAfterInit != null)
            {
                this.onAfterInit(sender, e);
            }
        }
        /// <summary>
        /// Follows the same pattern as the other key raisers, for view key-up handlers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnViewKeyUp(object sender, AxEWDRAWLib._DAdrawEvents_ViewKeyUpEvent e)
        {
            if (this.onViewKeyUp != null)
            {
                this.onViewKeyUp(sender, e);
            }
        }
        /// <summary>
        /// Forwards view key-down data to subscribers with no filtering here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnViewKeyDown(object sender, AxEWDRAWLib._DAdrawEvents_ViewKeyDownEvent e)
        {
            if (this.onViewKeyDown != null)
            {
                this.onViewKeyDown(sender, e);
            }
        }
        /// <summary>
        /// Uses the same null check and invoke as the other raisers, with its own argument type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        internal void RaiseOnMouseDownOver(object sender, AxEWDRAWLib._DAdrawEvents_MouseDownOverEvent e)
        {
            if (this.onMouseDownOver != null)
            {
                this.onMouseDownOver(sender, e);
            }
        }
    }
    /// <summary>
    /// Carries one mouse-move notification in public fields with no validation: button and shift as
    /// shorts, xWin and yWin as ints, and three double coordinates.
    /// </summary>
    public class _DAdrawEvents_MouseMoveEvent
    {
        public short button;
        
        public short shift;
        
        public int xWin;
        
        public int yWin;
        
        public double xCoordinate;
        
        public double yCoordinate;
        
        public double zCoordinate;
        /// <summary>
        /// Fields are assigned through this. because each parameter shadows the field of the same
        /// name. Without this., each line would assign a parameter to itself and leave the field at
        /// its default of 0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_MouseMoveEvent(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
        {
            this.button = button;
            this.shift = shift;
            this.xWin = xWin;
            this.yWin = yWin;
            this.xCoordinate = xCoordinate;
            this.yCoordinate = yCoordinate;
            this.zCoordinate = zCoordinate;
        }
    }
    /// <summary>
    /// Has the same seven fields as _DAdrawEvents_MouseMoveEvent. As a distinct type, an instance
    /// can't be passed where the mouse-move type is expected.
    /// </summary>
    public class _DAdrawEvents_MouseDownEvent
    {
        public short button;
        
        public short shift;
        
        public int xWin;
        
        public int yWin;
        
        public double xCoordinate;
        
        public double yCoordinate;
        
        public double zCoordinate;
        /// <summary>
        /// Copies each argument into the field of the same name, in parameter order.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_MouseDownEvent(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
        {
            this.button = button;
            this.shift = shift;
            this.xWin = xWin;
            this.yWin = yWin;
            this.xCoordinate = xCoordinate;
            this.yCoordinate = yCoordinate;
            this.zCoordinate = zCoordinate;
        }
    }
    /// <summary>
    /// Has the same layout as the mouse-down type, used for release notifications.
    /// </summary>
    public class _DAdrawEvents_MouseUpEvent
    {
        public short button;
        
        public short shift;
        
        public int xWin;
        
        public int yWin;
        
        public double xCoordinate;
        
        public double yCoordinate;
        
        public double zCoordinate;
        /// <summary>
        /// Stores the arguments exactly as given, with no conversion between the int window values
        /// and the double coordinates.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_MouseUpEvent(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
        {
            this.button = button;
            this.shift = shift;
            this.xWin = xWin;
            this.yWin = yWin;
            this.xCoordinate = xCoordinate;
            this.yCoordinate = yCoordinate;
            this.zCoordinate = zCoordinate;
        }
    }
    /// <summary>
    /// Holds keyCode, nRep and shift as shorts, stored as given. keyCode is not converted to
    /// System.Windows.Forms.Keys.
    /// </summary>
    public class _DAdrawEvents_KeyDownEvent
    {
        public short keyCode;
        
        public short nRep;
        
        public short shift;
        /// <summary>
        /// Assigns the three shorts through this. because the parameters shadow the fields.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_KeyDownEvent(short keyCode, short nRep, short shift)
        {
            this.keyCode = keyCode;
            this.nRep = nRep;
            this.shift = shift;
        }
    }
    /// <summary>
    /// Has the same three fields as the key-down type, but is a separate class.
    /// </summary>
    public class _DAdrawEvents_KeyUpEvent
    {
        public short keyCode;
        
        public short nRep;
        
        public short shift;
        /// <summary>
        /// Copies the arguments unchanged into the public fields.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_KeyUpEvent(short keyCode, short nRep, short shift)
        {
            this.keyCode = keyCode;
            this.nRep = nRep;
            this.shift = shift;
        }
    }
    /// <summary>
    /// info may be null. The four flags are independent bools, and nothing here prevents several
    /// being true at once.
    /// </summary>
    public class _DAdrawEvents_GetProcInfoEvent
    {
        public string info;
        
        public bool isGetPoint;
        
        public bool isGetAngle;
        
        public bool isGetValue;
        
        public bool isGetEnt;
        /// <summary>
        /// Stores the string reference and the four flags as passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_GetProcInfoEvent(string info, bool isGetPoint, bool isGetAngle, bool isGetValue, bool isGetEnt)
        {
            this.info = info;
            this.isGetPoint = isGetPoint;
            this.isGetAngle = isGetAngle;
            this.isGetValue = isGetValue;
            this.isGetEnt = isGetEnt;
        }
    }
    /// <summary>
    /// Has the same seven fields as the mouse-move type and is used by the view mouse-move raiser.
    /// </summary>
    public class _DAdrawEvents_ViewMouseMoveEvent
    {
        public short button;
        
        public short shift;
        
        public int xWin;
        
        public int yWin;
        
        public double xCoordinate;
        
        public double yCoordinate;
        
        public double zCoordinate;
        /// <summary>
        /// Copies each value as given, so the handlers see exactly what was passed to the
        /// constructor.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_ViewMouseMoveEvent(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
        {
            this.button = button;
            this.shift = shift;
            this.xWin = xWin;
            this.yWin = yWin;
            this.xCoordinate = xCoordinate;
            this.yCoordinate = yCoordinate;
            this.zCoordinate = zCoordinate;
        }
    }
    /// <summary>
    /// Has the same layout as the other mouse argument types, used by the view mouse-down raiser.
    /// </summary>
    public class _DAdrawEvents_ViewMouseDownEvent
    {
        public short button;
        
        public short shift;
        
        public int xWin;
        
        public int yWin;
        
        public double xCoordinate;
        
        public double yCoordinate;
        
        public double zCoordinate;
        /// <summary>
        /// Assigns all seven fields from the parameters of the same names.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_ViewMouseDownEvent(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
        {
            this.button = button;
            this.shift = shift;
            this.xWin = xWin;
            this.yWin = yWin;
            this.xCoordinate = xCoordinate;
            this.yCoordinate = yCoordinate;
            this.zCoordinate = zCoordinate;
        }
    }
    /// <summary>
    /// Has the same layout as the other mouse argument types, used by the view mouse-up raiser.
    /// </summary>
    public class _DAdrawEvents_ViewMouseUpEvent
    {
        public short button;
        
        public short shift;
        
        public int xWin;
        
        public int yWin;
        
        public double xCoordinate;
        
        public double yCoordinate;
        
        public double zCoordinate;
        /// <summary>
        /// Copies the seven arguments into the public fields without any checks.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        
        public _DAdrawEvents_ViewMouseUpEvent(short button, short shift, int xWin, int yWin, double xCoordinate, double yCoordinate, double zCoordinate)
        {
            this.button = button;
            this.shift = shift;
            this.xWin = xWin;
            this.yWin = yWin;
            this.xCoordinate = xCoordinate;
            this.yCoordinate = yCoordinate;
            this.zCoordinate = zCoordinate;
        }
    }
}
