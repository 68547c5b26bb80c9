/*
 * Exposes a set of members of a hosted ActiveX control to managed code, one public virtual method
 * per control member. Each method first checks the control interface reference `ocx`. If it is
 * null, the method throws `AxHost.InvalidActiveXStateException` tagged with its own name and
 * `MethodInvoke`. Otherwise it forwards its arguments, unchanged and in declared order, to the
 * same-named method on `ocx` and returns the result as given. `ref` parameters go by reference, so
 * the control writes its outputs straight into the caller's variables. These methods share no
 * state other than `ocx`, so any data kept between calls, and any call order a feature relies on,
 * live inside the control.
 */
using System.Windows.Forms;

namespace AxEWDRAWLib{
    public partial class AxEWdraw : AxHost {
        
        /// <summary>
        /// The NoInlining attribute keeps the JIT from folding this wrapper into its callers, so it
        /// stays a separate frame. `dir1` and `dir2` are typed object, which COM interop marshals
        /// as VARIANTs, so the control decides which shapes of value it accepts. Its result is cast
        /// to double before being returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual double VectorAngle(object dir1, object dir2) {
            // The guard runs before any use of `ocx`, so a call made while it is null fails with
            // an exception naming this method instead of a NullReferenceException from the
            // dereference below.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VectorAngle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Nothing here catches exceptions, so anything the interop call throws reaches the
            // caller unchanged.
            double ret = ((double)(this.ocx.VectorAngle(dir1, dir2)));
            return ret;
        }
        
        /// <summary>
        /// `ent` is an int handle passed straight through and `pt` an object handed over as-is. No
        /// check here confirms that `ent` names an existing entity, and the bool comes back with no
        /// post-processing.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsPtIn3DSolid(int ent, object pt) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsPtIn3DSolid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.IsPtIn3DSolid(ent, pt);
            return ret;
        }
        
        /// <summary>
        /// Void pass-through: the flag goes to the control and nothing is returned. Repeated calls
        /// with the same value are each forwarded, because nothing is remembered on this side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void LockPerspectiveMouseWheel(bool isLock) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LockPerspectiveMouseWheel", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LockPerspectiveMouseWheel(isLock);
        }
        
        /// <summary>
        /// Takes one int and relays the control's bool. An unknown `ent` is not filtered here, so
        /// its outcome is whatever the control returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsMesh(int ent) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsMesh", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.IsMesh(ent);
            return ret;
        }
        
        /// <summary>
        /// `r`, `g` and `b` reach the control as raw ints. No clamping or range check is done here,
        /// so a value such as 300 or -1 arrives exactly as passed, and the bool result is returned
        /// untouched.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetRGBColor(int ent, int r, int g, int b) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetRGBColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.SetRGBColor(ent, r, g, b);
            return ret;
        }
        
        /// <summary>
        /// Takes no arguments and simply relays the control's bool. It still needs `ocx`, so
        /// querying it before the control is available throws rather than returning false.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsSupportRayTrace() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsSupportRayTrace", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.IsSupportRayTrace();
            return ret;
        }
        
        /// <summary>
        /// Three object arguments go in as-is. `dist`, `ox`, `oy` and `oz` are `ref`, so the
        /// control sees the caller's current values and writes results back into the same
        /// variables. C# requires them to be assigned before the call, and any output the control
        /// leaves untouched keeps the caller's old value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetDistPtAndLineSeg(object pt, object sp, object ep, ref double dist, ref double ox, ref double oy, ref double oz) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDistPtAndLineSeg", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.GetDistPtAndLineSeg(pt, sp, ep, ref dist, ref ox, ref oy, ref oz);
            return ret;
        }
        
        /// <summary>
        /// Forwards the bool switch directly. The value sent is not recorded in this class, so only
        /// the control knows the current setting.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableOrthoHVMode(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableOrthoHVMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableOrthoHVMode(isOn);
        }
        
        /// <summary>
        /// `inX` and the three coordinates are forwarded unchanged. This class holds no buffer of
        /// its own and does not compare `inX` with the result of `GetDrawPolyLineSize`, so any
        /// bounds handling belongs to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDrawPolyLinePt(int inX, double x, double y, double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDrawPolyLinePt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetDrawPolyLinePt(inX, x, y, z);
        }
        
        /// <summary>
        /// Plain forward of one bool with no return value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableCommandOnLBDown(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableCommandOnLBDown", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableCommandOnLBDown(isOn);
        }
        
        /// <summary>
        /// Six `ref` doubles, grouped by name into sp and ep x/y/z triples, are filled by the
        /// control for `ent`. The bool result is returned unchanged, and outputs the control does
        /// not write still hold the caller's prior values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetLengthDimPts(int ent, ref double spX, ref double spY, ref double spZ, ref double epX, ref double epY, ref double epZ) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLengthDimPts", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.GetLengthDimPts(ent, ref spX, ref spY, ref spZ, ref epX, ref epY, ref epZ);
            return ret;
        }
        
        /// <summary>
        /// Returns the control's int as is. It is read fresh on every call, with no cached copy
        /// here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetDrawPolyLineSize() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDrawPolyLineSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int ret = this.ocx.GetDrawPolyLineSize();
            return ret;
        }
        
        /// <summary>
        /// Only two coordinates are passed; this signature carries no z value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetGridOrgPt(double orgX, double orgY) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGridOrgPt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetGridOrgPt(orgX, orgY);
        }
        
        /// <summary>
        /// Two triples of channels go over as doubles, unlike the int channels of `SetRGBColor`. No
        /// scaling between the two conventions happens here, so callers must supply whatever scale
        /// the control expects for this method.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetGridColor(double r1, double g1, double b1, double r2, double g2, double b2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGridColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetGridColor(r1, g1, b1, r2, g2, b2);
        }
        
        /// <summary>
        /// Input point by value, output point by reference. If x is 1.3 before the call it is still
        /// 1.3 afterwards, because only `ox`, `oy` and `oz` can receive the control's values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ConvertToGrid(double x, double y, double z, ref double ox, ref double oy, ref double oz) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ConvertToGrid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ConvertToGrid(x, y, z, ref ox, ref oy, ref oz);
        }
        
        /// <summary>
        /// Forwards the four bounds and `z` unchanged and returns the control's int. Nothing
        /// reorders them, so a call with `minX` greater than `maxX` reaches the control exactly as
        /// given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Rectangle(double minX, double minY, double maxX, double maxY, double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Rectangle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int ret = this.ocx.Rectangle(minX, minY, maxX, maxY, z);
            return ret;
        }
        
        /// <summary>
        /// `cen` is passed as an object and the angles as doubles. No unit conversion happens here,
        /// so the angles must already be in the unit the control uses.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Sector(object cen, double radius, double startAngle, double endAngle) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Sector", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int ret = this.ocx.Sector(cen, radius, startAngle, endAngle);
            return ret;
        }
        
        /// <summary>
        /// Nine `ref` doubles in three x/y/z triples (org, dir, xDir) are written by the control
        /// for `grpid`. Every one must be assigned before the call, and the bool result is passed
        /// back as is.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetGroupAxis(int grpid, ref double orgX, ref double orgY, ref double orgZ, ref double dirX, ref double dirY, ref double dirZ, ref double xDirX, ref double xDirY, ref double xDirZ) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetGroupAxis", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.GetGroupAxis(grpid, ref orgX, ref orgY, ref orgZ, ref dirX, ref dirY, ref dirZ, ref xDirX, ref xDirY, ref xDirZ);
            return ret;
        }
        
        /// <summary>
        /// Six object arguments travel in declared order. Swapping the 1 and 2 sets changes what
        /// the control receives, since nothing here reorders or validates them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Ax3TrasfWithZAsYAxis(int ent, object origin1, object dir1, object xdir1, object origin2, object dir2, object xdir2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Ax3TrasfWithZAsYAxis", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.Ax3TrasfWithZAsYAxis(ent, origin1, dir1, xdir1, origin2, dir2, xdir2);
            return ret;
        }
        
        /// <summary>
        /// Three independent scale factors are forwarded. A zero or negative factor is not rejected
        /// here, and its handling is entirely the control's.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool MeshScaleByXYZAxis3(int ent, double xscale, double yscale, double zscale) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MeshScaleByXYZAxis3", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.MeshScaleByXYZAxis3(ent, xscale, yscale, zscale);
            return ret;
        }
        
        /// <summary>
        /// Entity query that relays the control's bool for `ent` with no caching.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsDisplayed(int ent) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsDisplayed", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.IsDisplayed(ent);
            return ret;
        }
        
        /// <summary>
        /// Same pattern as `IsDisplayed`: one int in, the control's bool out, no validation of
        /// `ent`.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsHaveTexture(int ent) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsHaveTexture", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.IsHaveTexture(ent);
            return ret;
        }
        
        /// <summary>
        /// The id arrives as `iD`. Like the other entity queries, this only relays the control's
        /// bool, because this class has no entity table to consult.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsExistEnt(int iD) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsExistEnt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.IsExistEnt(iD);
            return ret;
        }
        
        /// <summary>
        /// True means disable, the opposite sense from the Enable* methods such as
        /// `EnableOrthoHVMode`. The value is not inverted on the way through.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void DisableRectSelect(bool isDisable) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisableRectSelect", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DisableRectSelect(isDisable);
        }
        
        /// <summary>
        /// Same disable-when-true sense as `DisableRectSelect`, forwarded without change.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void DisableDelKeyArea(bool isDisable) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisableDelKeyArea", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DisableDelKeyArea(isDisable);
        }
        
        /// <summary>
        /// A void method whose results come only through `mx` and `my`. It returns no status, so
        /// from this wrapper a caller cannot tell whether the control wrote the outputs; preset
        /// them to a recognisable value if that matters.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void Get2DArcPtByTwoPtAndRad(double x1, double y1, double x2, double y2, double rad, bool isclockwise, ref double mx, ref double my) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Get2DArcPtByTwoPtAndRad", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Get2DArcPtByTwoPtAndRad(x1, y1, x2, y2, rad, isclockwise, ref mx, ref my);
        }
        
        /// <summary>
        /// Eight plain doubles forming four x/y pairs, passed in order. The bool comes from the
        /// control with no tolerance or ordering applied here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsLineSegOver(double x1, double y1, double x2, double y2, double x3, double y3, double x4, double y4) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsLineSegOver", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.IsLineSegOver(x1, y1, x2, y2, x3, y3, x4, y4);
            return ret;
        }
        
        /// <summary>
        /// One int handle and six object arguments, all forwarded in the declared org-then-to
        /// order. The bool result is returned unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AxisAlign(int ent, object orgSp, object orgEp, object orgDir, object toSp, object toEp, object toDir) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AxisAlign", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.AxisAlign(ent, orgSp, orgEp, orgDir, toSp, toEp, toDir);
            return ret;
        }
        
        /// <summary>
        /// `posType` is an int code passed raw. No enum or range check exists here, so any int
        /// reaches the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetTriedronPosition(int posType) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetTriedronPosition", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetTriedronPosition(posType);
        }
        
        /// <summary>
        /// The bool and both colour triples are always sent together. Even when `isOn` is false the
        /// six doubles are still forwarded rather than dropped.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetGridOrgColor(bool isOn, double r1, double g1, double b1, double r2, double g2, double b2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetGridOrgColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetGridOrgColor(isOn, r1, g1, b1, r2, g2, b2);
        }
        
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual double GetViewScale() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetViewScale", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double ret = ((double)(this.ocx.GetViewScale()));
            return ret;
        }
        
        /// <summary>
        /// Forwards the scale directly. No lower bound is enforced here, so zero or a negative
        /// value reaches the control as given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetViewScale(double scale) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetViewScale", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetViewScale(scale);
        }
        
        /// <summary>
        /// One int and one object in, the control's int out, with no interpretation of that int
        /// here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetOutLineOfFaceByDir(int ent, object dir) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetOutLineOfFaceByDir", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int ret = this.ocx.GetOutLineOfFaceByDir(ent, dir);
            return ret;
        }
        
        /// <summary>
        /// Ten `ref` outputs, including the bool `isArc`, are written by the control for `index`.
        /// All must be assigned beforehand. `index` is not range-checked here, so out-of-range
        /// handling and the meaning of the bool result are the control's.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetOutLineSegmentOfFace(int index, ref double spX, ref double spY, ref double spZ, ref double epX, ref double epY, ref double epZ, ref double vx, ref double vy, ref double vz, ref bool isArc) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetOutLineSegmentOfFace", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.GetOutLineSegmentOfFace(index, ref spX, ref spY, ref spZ, ref epX, ref epY, ref epZ, ref vx, ref vy, ref vz, ref isArc);
            return ret;
        }
        
        /// <summary>
        /// Nine input doubles by value and three outputs by reference. Because the inputs are
        /// copies, the caller's x, y and z never change, and the result appears only in `ox`, `oy`
        /// and `oz`.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void MovePoint(double x, double y, double z, double sX, double sY, double sz, double ex, double ey, double ez, ref double ox, ref double oy, ref double oz) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MovePoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MovePoint(x, y, z, sX, sY, sz, ex, ey, ez, ref ox, ref oy, ref oz);
        }
        
        /// <summary>
        /// One int handle plus four object arguments, forwarded in order, with the bool result
        /// relayed unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Ax1Align(int ent, object p1, object dir1, object p2, object dir2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Ax1Align", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.Ax1Align(ent, p1, dir1, p2, dir2);
            return ret;
        }
        
        /// <summary>
        /// `from` is only a contextual keyword in C# query expressions, so it is legal as a
        /// parameter name here. Both objects and the id pass through untouched, and the control's
        /// int is returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int SingleEntCopy(int iD, object from, object to) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SingleEntCopy", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int ret = this.ocx.SingleEntCopy(iD, from, to);
            return ret;
        }
        
        /// <summary>
        /// Same eight-double shape as `IsLineSegOver`, yet it forwards to a different control
        /// method; the two are not interchangeable at this level.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Is2DLineOver(double sx1, double sy1, double ex1, double ey1, double sx2, double sy2, double ex2, double ey2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Is2DLineOver", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.Is2DLineOver(sx1, sy1, ex1, ey1, sx2, sy2, ex2, ey2);
            return ret;
        }
        
        /// <summary>
        /// Plain bool forward with no return value.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void RightButtonOrbit(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RightButtonOrbit", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.RightButtonOrbit(isOn);
        }
        
        /// <summary>
        /// The parameter is named `isOn` although the method disables. It is forwarded exactly as
        /// given, with no inversion.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void DisableRightButton(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisableRightButton", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DisableRightButton(isOn);
        }
        
        /// <summary>
        /// Same pattern as `DisableRightButton`: the bool passes through untouched.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void DisableDelKey(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DisableDelKey", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DisableDelKey(isOn);
        }
        
        /// <summary>
        /// `x` and `y` are ints while the box bounds are doubles, so callers pass integer values
        /// for the first two. The three ins outputs are by reference and must be assigned before
        /// the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool EyeLineInsAABBs(int x, int y, double minX, double minY, double minZ, double maxX, double maxY, double maxZ, ref double insX, ref double insY, ref double insZ) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EyeLineInsAABBs", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool ret = this.ocx.EyeLineInsAABBs(x, y, minX, minY, minZ, maxX, maxY, maxZ, ref insX, ref insY, ref insZ);
            return ret;
        }
        
        /// <summary>
        /// Plain bool forward, nothing returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableSingleSelWhenMDown(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableSingleSelWhenMDown", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableSingleSelWhenMDown(isOn);
        }
        
        /// <summary>
        /// `x`, `y` and `z` are sent even when `isOn` is false; this method does not drop them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableLockOrbitCenter(bool isOn, double x, double y, double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableLockOrbitCenter", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableLockOrbitCenter(isOn, x, y, z);
        }
        
        /// <summary>
        /// The int sample count is forwarded without validation, so zero or negative values reach
        /// the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetNbMsaaSample(int nSample) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetNbMsaaSample", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetNbMsaaSample(nSample);
        }
        
        /// <summary>
        /// Each call is forwarded at once; this class keeps no point list of its own, so anything
        /// collected between calls is held by the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void AddPtToCloud(double x, double y, double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddPtToCloud", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddPtToCloud(x, y, z);
        }
        
        /// <summary>
        /// Four ints in, including the colour channels and `size`, and the control's int out. No
        /// range checks are done on any of them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int MakePtsCloud(int r, int g, int b, int size) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MakePtsCloud", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int ret = this.ocx.MakePtsCloud(r, g, b, size);
            return ret;
        }
        
        /// <summary>
        /// Like `AddPtToCloud`, each segment goes straight to the control with no buffering here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void AddLineToCloud(double sX, double sY, double sz, double ex, double ey, double ez) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddLineToCloud", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddLineToCloud(sX, sY, sz, ex, ey, ez);
        }
        
        /// <summary>
        /// Unlike `MakePtsCloud`, the last argument is a double `width` rather than an int `size`.
        /// The values are forwarded unchanged and the control's int is returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int MakeLinesCloud(int r, int g, int b, double width) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MakeLinesCloud", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int ret = this.ocx.MakeLinesCloud(r, g, b, width);
            return ret;
        }
        
        /// <summary>
        /// Takes an int rather than a bool, unlike the other on/off methods. No bool-to-int
        /// conversion happens here, so callers pass the int value directly.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void Enable3DDrag(int isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Enable3DDrag", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Enable3DDrag(isOn);
        }
    }
}
