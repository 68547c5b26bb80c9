/*
 * Exposes the drawing, solid-modelling, layer, selection, grid and file operations of a hosted
 * ActiveX control as ordinary .NET methods on a Windows Forms AxHost. Every method follows the
 * same two steps. It throws InvalidActiveXStateException when the shared ocx interface field is
 * null. Otherwise it forwards its arguments, in declared order, to the same-named member of ocx
 * and returns that member's result as it came back. The only state these methods share is ocx
 * itself; nothing is cached here, so any dependence of one call on an earlier one lives inside the
 * control.
 */
namespace AxEWDRAWLib {
    /// <summary>
    ///A host for the EWDRAW Control based on ActiveX
    ///</summary>
    public partial class AxEWdraw : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// NoInlining stops the JIT from folding this wrapper into its caller, so each forwarded
        /// call stays a distinct method frame. Every method in the class carries the same
        /// attribute. The int returned here is the control's value, not interpreted or checked by
        /// the wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawRectang() {
            // A null ocx means there is no control interface to call. Failing here gives a
            // descriptive exception instead of a NullReferenceException on the forwarding line.
            // The same guard opens every method below and must stay ahead of the ocx access.
            if ((this.ocx == null)) {
                // MethodInvoke marks the failure as a method call rather than a property get or
                // set. The message is fetched from the string table by numeric key. Each method in
                // this class uses its own distinct key, so the key alone tells which wrapper
                // raised the error.
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19068), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.ToDrawRectang();
            return retVal;
        }
        
        /// <summary>
        /// Returns nothing, so the caller gets no success indicator from this wrapper. layerName
        /// reaches the control exactly as given; no lookup against existing layers happens here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetLayerOn(string layerName, bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19098), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetLayerOn(layerName, isOn);
        }
        
        /// <summary>
        /// lineColor and lineType are 16-bit shorts to match the control's signature. An int such
        /// as 40000 must be cast by the caller and wraps to 40000 - 65536 = -25536 under unchecked
        /// arithmetic, which the control then receives as is. The bool result is the control's own
        /// answer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AddLayer(string layerName, short lineColor, double lineWidth, short lineType, bool isCurrent) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19122), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.AddLayer(layerName, lineColor, lineWidth, lineType, isCurrent);
            return retVal;
        }
        
        /// <summary>
        /// cen and vec are typed object, so COM interop marshals them as VARIANTs and accepts
        /// whatever the caller builds. Nothing here checks their contents. startAngle and endAngle
        /// pass through unmodified, so their unit and direction are whatever the control uses.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Arc(object cen, double radius, double startAngle, double endAngle, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19142), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Arc(cen, radius, startAngle, endAngle, vec);
            return retVal;
        }
        
        /// <summary>
        /// The three object arguments keep their positions. Passing pnt3 where pnt1 belongs reaches
        /// the control in that swapped order, with no reordering or validation on this side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Arc3P(object pnt1, object pnt2, object pnt3) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19152), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Arc3P(pnt1, pnt2, pnt3);
            return retVal;
        }
        
        /// <summary>
        /// Has the same layout as Arc without the two angles. A zero or negative radius is not
        /// rejected here; what it yields is decided by the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Circle(object cen, double radius, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19166), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Circle(cen, radius, vec);
            return retVal;
        }
        
        /// <summary>
        /// Three-object counterpart of Circle, forwarded in the order given, like Arc3P.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Circle3P(object pnt1, object pnt2, object pnt3) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19182), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Circle3P(pnt1, pnt2, pnt3);
            return retVal;
        }
        
        /// <summary>
        /// majorradius and minorradius go across in that order with no check that the first is the
        /// larger. A call with 2.0 and 5.0 delivers exactly 2.0 then 5.0.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Ellipse(object cen, double majorradius, double minorradius, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19202), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Ellipse(cen, majorradius, minorradius, vec);
            return retVal;
        }
        
        /// <summary>
        /// num and type are shorts, so the largest count the signature admits is 32767. Neither
        /// value is range-checked before the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Polygon(short num, object cen, double radius, object vec, short type) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19220), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Polygon(num, cen, radius, vec, type);
            return retVal;
        }
        
        /// <summary>
        /// Two object points, forwarded in order; the wrapper keeps no reference to them after the
        /// call returns.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Line(object pnt1, object pnt2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19238), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Line(pnt1, pnt2);
            return retVal;
        }
        
        /// <summary>
        /// Single-object creation call. As with every method here, the argument is handed on and
        /// not retained.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Point(object pnt) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19250), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Point(pnt);
            return retVal;
        }
        
        /// <summary>
        /// Void and stateless on this side: the three doubles go straight to the control and
        /// nothing is recorded. Any collecting of vertices across calls, and whatever bulge does,
        /// exists only in the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void AddOne2DVertex(double x, double y, double bulge) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19264), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddOne2DVertex(x, y, bulge);
        }
        
        /// <summary>
        /// Counterpart of AddOne2DVertex that takes z in place of bulge, again keeping no local
        /// state.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void AddOne3DVertex(double x, double y, double z) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19296), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddOne3DVertex(x, y, z);
        }
        
        /// <summary>
        /// Takes only isClose and no point arguments, so any points the result is built from cannot
        /// arrive through this call. The wrapper does not check that anything was supplied
        /// beforehand.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int PolyLine2D(bool isClose) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19328), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.PolyLine2D(isClose);
            return retVal;
        }
        
        /// <summary>
        /// Same single-flag signature as PolyLine2D, forwarded the same way.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int PolyLine3D(bool isClose) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19352), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.PolyLine3D(isClose);
            return retVal;
        }
        
        /// <summary>
        /// An anchor object plus three extents. Zero or negative dx, dy or dz values are forwarded
        /// as given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Box(object pnt, double dx, double dy, double dz) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19376), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Box(pnt, dx, dy, dz);
            return retVal;
        }
        
        /// <summary>
        /// Two-object form of Box; the extents are not computed here from the points, which go
        /// across untouched.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Box2P(object pnt1, object pnt2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19386), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Box2P(pnt1, pnt2);
            return retVal;
        }
        
        /// <summary>
        /// Matches Box with a vec object appended after the extents. Argument order must match
        /// exactly, because dx, dy and dz are all doubles and a misplaced one still compiles.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int BoxDirect(object pnt, double dx, double dy, double dz, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19400), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.BoxDirect(pnt, dx, dy, dz, vec);
            return retVal;
        }
        
        /// <summary>
        /// r1 and r2 are separate doubles forwarded in order. Equal values such as 3.0 and 3.0
        /// reach the control unchanged, with no special case here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Cone(object cen, double r1, double r2, double height, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19422), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Cone(cen, r1, r2, height, vec);
            return retVal;
        }
        
        /// <summary>
        /// Centre, radius, height and a vec object, passed in that order with no checks.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Cylinder(object cen, double radius, double height, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19434), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Cylinder(cen, radius, height, vec);
            return retVal;
        }
        
        /// <summary>
        /// Simplest solid call here: one centre object and a radius.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Sphere(object cen, double radius) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19454), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Sphere(cen, radius);
            return retVal;
        }
        
        /// <summary>
        /// r1 and r2 are both doubles, so swapping them compiles and is delivered swapped. Nothing
        /// here enforces a relationship between them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Torus(object cen, double r1, double r2, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19470), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Torus(cen, r1, r2, vec);
            return retVal;
        }
        
        /// <summary>
        /// color is a short, as in AddLayer and SetEntColor. The bool result comes from the control
        /// without being inspected.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetPointType(short color, short marker, double scale) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19484), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetPointType(color, marker, scale);
            return retVal;
        }
        
        /// <summary>
        /// Opens the group MoveTo, Copy, scale, Rotate and Mirror. Each takes an int iD first, the
        /// same type the shape methods return, and the wrapper does not check that the value refers
        /// to anything.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int MoveTo(int iD, object from, object to) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19512), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.MoveTo(iD, from, to);
            return retVal;
        }
        
        /// <summary>
        /// Same signature as MoveTo, with from and to objects after iD; the two calls differ only
        /// in which control member receives them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Copy(int iD, object from, object to) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19528), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Copy(iD, from, to);
            return retVal;
        }
        
        /// <summary>
        /// The parameter named scale does not clash with the call this.ocx.scale, because that is
        /// member access on ocx, not on this method. The lower-case method name is kept as it
        /// stands.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int scale(int iD, object cen, double scale) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19540), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.scale(iD, cen, scale);
            return retVal;
        }
        
        /// <summary>
        /// Arguments go across in the declared order iD, cen, vec, angle. angle is the only double,
        /// so a misplaced object argument is caught at compile time but the two objects can still
        /// be swapped unnoticed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Rotate(int iD, object cen, object vec, double angle) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19554), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Rotate(iD, cen, vec, angle);
            return retVal;
        }
        
        /// <summary>
        /// Same int-then-objects layout as the other transform calls, minus any numeric argument.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Mirror(int iD, object cen, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19570), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Mirror(iD, cen, vec);
            return retVal;
        }
        
        /// <summary>
        /// str and font are marshalled by interop as strings. high and rotate are doubles passed
        /// without range checks.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Text(string str, string font, object bpt, double high, double rotate) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19586), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Text(str, font, bpt, high, rotate);
            return retVal;
        }
        
        /// <summary>
        /// filename goes to the control untouched, with no existence check, path normalisation or
        /// exception handling here. A bad path surfaces only through the control's bool or through
        /// whatever the call itself throws.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IMPDXF(string filename) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19598), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.IMPDXF(filename);
            return retVal;
        }
        
        /// <summary>
        /// The file name and two object corner arguments are forwarded in order. The control's int
        /// result is returned unchecked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int InsertImage(string filename, object lbp, object rtp) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19614), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.InsertImage(filename, lbp, rtp);
            return retVal;
        }
        
        /// <summary>
        /// The save path is handled like IMPDXF: nothing here touches the file system, so success
        /// is known only from the returned bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SaveEwd(string filename) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19640), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SaveEwd(filename);
            return retVal;
        }
        
        /// <summary>
        /// Mirror of SaveEwd for reading; the wrapper neither clears nor refreshes anything around
        /// the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool OpenEwd(string filename) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19658), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.OpenEwd(filename);
            return retVal;
        }
        
        /// <summary>
        /// Both arguments are ints of the type the creation methods return; the wrapper does not
        /// confirm either refers to a live item.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Revol(int ent, int axis) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19676), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Revol(ent, axis);
            return retVal;
        }
        
        /// <summary>
        /// Void with no arguments. The wrapper owns no buffer to clear, so the whole effect is
        /// inside the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void Clear2DPtBuf() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19690), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Clear2DPtBuf();
        }
        
        /// <summary>
        /// 3D counterpart of Clear2DPtBuf, likewise acting only on the control's side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void Clear3DPtBuf() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19718), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Clear3DPtBuf();
        }
        
        /// <summary>
        /// The int ent comes first, then a double and a vec object, all forwarded as given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Prism(int ent, double high, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19746), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Prism(ent, high, vec);
            return retVal;
        }
        
        /// <summary>
        /// Union, Subtract and Intersect share one signature of two ints. ent1 and ent2 are
        /// delivered in the order given, so swapped operands reach the control swapped.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Union(int ent1, int ent2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19760), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Union(ent1, ent2);
            return retVal;
        }
        
        /// <summary>
        /// Has the same two-int layout as Union. Operand order is preserved exactly, with no
        /// normalisation here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Subtract(int ent1, int ent2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19774), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Subtract(ent1, ent2);
            return retVal;
        }
        
        /// <summary>
        /// Third of the two-int group, forwarded the same way as Union and Subtract.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Intersect(int ent1, int ent2) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19794), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Intersect(ent1, ent2);
            return retVal;
        }
        
        /// <summary>
        /// Void with no arguments; the wrapper drops nothing of its own because it holds no cache
        /// of created items.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void DeleteAll() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19816), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DeleteAll();
        }
        
        /// <summary>
        /// Sets only a flag on the control and returns nothing. Unlike PolyLine2D, it produces no
        /// int result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetPolyLineClose(bool isClose) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19838), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetPolyLineClose(isClose);
        }
        
        /// <summary>
        /// The double comes first here, unlike the transform calls where the int leads. An int
        /// converts implicitly to double but not the reverse, so swapping a double offset variable
        /// with ent fails to compile, while two ints would compile swapped.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Offset(double offset, int ent, object pnt) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19874), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Offset(offset, ent, pnt);
            return retVal;
        }
        
        /// <summary>
        /// Void, argument-free call; the wrapper tracks no selection of its own.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ClearSelected() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19890), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ClearSelected();
        }
        
        /// <summary>
        /// Forwards a single flag with no return value, so the caller cannot confirm the change
        /// from this call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetSingleSelect(bool isSingle) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19920), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetSingleSelect(isSingle);
        }
        
        /// <summary>
        /// Single flag forwarded, with nothing returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetGridOn(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19954), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetGridOn(isOn);
        }
        
        /// <summary>
        /// The four doubles go across as xvalue, yvalue, xlength, ylength, then the short
        /// iGridType. Since all four are doubles, a misordered call compiles and is delivered
        /// misordered.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetGridValue(double xvalue, double yvalue, double xlength, double ylength, short iGridType) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(19976), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetGridValue(xvalue, yvalue, xlength, ylength, iGridType);
        }
        
        /// <summary>
        /// This nine-argument call is the longest signature here. Positions are fixed, and xmin,
        /// zmin, xmax, zmax are all doubles, so passing them in another order compiles and reaches
        /// the control swapped.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Wedge(object pnt, object vec, double dx, double dy, double dz, double xmin, double zmin, double xmax, double zmax) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(20004), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Wedge(pnt, vec, dx, dy, dz, xmin, zmin, xmax, zmax);
            return retVal;
        }
        
        /// <summary>
        /// spine then profile, both ints, forwarded in that order without checks.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Pipe(int spine, int profile) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(20018), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.Pipe(spine, profile);
            return retVal;
        }
        
        /// <summary>
        /// Two bools and no geometry arguments, like PolyLine2D and BSPline, so any input shapes
        /// cannot come through this call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ThruSections(bool isSolid, bool ruled) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(20030), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.ThruSections(isSolid, ruled);
            return retVal;
        }
        
        /// <summary>
        /// Takes an int ent and a short color, as in AddLayer. The control's bool is passed back as
        /// is.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetEntColor(int ent, short color) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(20058), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool retVal = this.ocx.SetEntColor(ent, color);
            return retVal;
        }
        
        /// <summary>
        /// Combines Ellipse's two radii with Arc's two angles, for six arguments forwarded in
        /// order. Four of them are adjacent doubles that the compiler cannot tell apart.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ArcOfEllipse(object cen, double majorradius, double minorradius, double startAngle, double endAngle, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(20084), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.ArcOfEllipse(cen, majorradius, minorradius, startAngle, endAngle, vec);
            return retVal;
        }
        
        /// <summary>
        /// Single-flag creation call, shaped like PolyLine2D and forwarded the same way.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int BSPline(bool isClose) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(20112), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.BSPline(isClose);
            return retVal;
        }
        
        /// <summary>
        /// Three angle doubles follow the radius with no check on their range. The control's int
        /// result is returned as given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int SphereAngle(object cen, double radius, double angle1, double angle2, double angle3) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedStrings.StringTable.Get(20130), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int retVal = this.ocx.SphereAngle(cen, radius, angle1, angle2, angle3);
            return retVal;
        }
    }
}
