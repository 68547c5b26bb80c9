/*
 * Exposes a set of drawing-control operations to managed code as members of a partial AxHost
 * subclass. Each one forwards its arguments to the ocx interface reference and returns that call's
 * result unchanged. Every method follows the same two steps: when ocx is null it throws
 * AxHost.InvalidActiveXStateException, carrying its own name and the MethodInvoke kind; otherwise
 * it makes exactly one call on ocx. No method keeps state of its own, so identifiers returned by
 * the Create methods and values written into ref arguments are handed back without being stored or
 * checked. Because every member reads ocx before use, none of them can be called until that
 * reference is set.
 */
namespace AxEWDRAWLib
{
    public partial class AxEWdraw : global::System.Windows.Forms.AxHost
    {
        /// <summary>
        /// With NoInlining the JIT never inlines this wrapper into its caller, so it stays a frame
        /// of its own in stack traces. Every member here carries the same attribute and is virtual,
        /// so a subclass can override any one of them to intercept the forwarded call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void CancelCommand()
        {
            // The null test runs before any argument is touched. Without an ocx reference nothing
            // reaches the control, and the caller gets InvalidActiveXStateException instead of a
            // NullReferenceException from the line below.
            if ((this.ocx == null))
            {
                // The string given to the exception is this member's own name written as a
                // literal. A new member copied from this pattern needs its literal changed too,
                // because nothing derives it.
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("CancelCommand", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // No try/catch surrounds the call, so any exception raised by the control call
            // propagates to the caller unchanged.
            this.ocx.CancelCommand();
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetExpCoefficient(double coe)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetExpCoefficient", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // coe is forwarded with no range check, so zero, negative or NaN values reach the
            // control as given.
            this.ocx.SetExpCoefficient(coe);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetEntAmbient(int ent, double ambient)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEntAmbient", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The bool the control reports is the only sign of the outcome. A false return raises
            // nothing here, so a caller that ignores it will not notice.
            bool retVal =  this.ocx.SetEntAmbient(ent, ambient);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetEntDiffuse(int ent, double diffuse)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEntDiffuse", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Same shape as SetEntAmbient: the entity handle and the value pass straight through,
            // and the control's bool comes back untouched.
            bool retVal =  this.ocx.SetEntDiffuse(ent, diffuse);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetSingleFuncRegister(string license)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSingleFuncRegister", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // license is passed on without a null or empty check. The method returns nothing, so
            // it gives the caller no sign of whether the control accepted the value.
            this.ocx.SetSingleFuncRegister(license);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetPolyLinePt(int ent, object oldpt, object newpt, double tol)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetPolyLinePt", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // oldpt and newpt are typed object and are neither inspected nor converted here, so
            // their layout must be whatever the control accepts. tol is forwarded unchanged.
            bool retVal =  this.ocx.SetPolyLinePt(ent, oldpt, newpt, tol);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetArc3P(int ent, object pnt1, object pnt2, object pnt3)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetArc3P", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The three points are forwarded in the order pnt1, pnt2, pnt3. Nothing reorders them,
            // so swapping arguments at the call site changes what the control receives.
            bool retVal =  this.ocx.SetArc3P(ent, pnt1, pnt2, pnt3);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsUCSSameDirAx()
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("IsUCSSameDirAx", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Takes no arguments and only reads a bool from the control, yet even this pure query
            // throws when ocx is null.
            bool retVal =  this.ocx.IsUCSSameDirAx();
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsEndCommand()
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("IsEndCommand", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Same query pattern as IsUCSSameDirAx: there is no caching, and each call asks the
            // control again.
            bool retVal =  this.ocx.IsEndCommand();
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int CreateFlatText(string str, string font, int wx, int wy, int fontsize, int tR, int tG, int tB)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateFlatText", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The returned int is passed back exactly as the control produced it and is not
            // recorded here. A caller that later uses the tID-taking FlatText members must keep
            // any such value itself. The colour components are not clamped, so tR = 300 arrives as
            // 300.
            int retVal =  this.ocx.CreateFlatText(str, font, wx, wy, fontsize, tR, tG, tB);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatTextPos(int tID, int wx, int wy)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatTextPos", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // wx and wy are ints passed as they are; negative or off-window values are not
            // rejected by the wrapper.
            bool retVal =  this.ocx.SetFlatTextPos(tID, wx, wy);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatTextWH(int tID, int width, int height)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatTextWH", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // width and height go through with no check for zero or negative sizes.
            bool retVal =  this.ocx.SetFlatTextWH(tID, width, height);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatTextFont(int tID, string font, int fontsize)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatTextFont", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // A null font string or a zero fontsize is not rejected here; the control alone
            // decides the bool that comes back.
            bool retVal =  this.ocx.SetFlatTextFont(tID, font, fontsize);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatTextColor(int tID, int tR, int tG, int tB)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatTextColor", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The components reach the control exactly as given: (255, 0, 300) arrives as those
            // three ints, with nothing clamped to 0–255.
            bool retVal =  this.ocx.SetFlatTextColor(tID, tR, tG, tB);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatTextBndSpace(int tID, int topspace, int leftspace, int bottomspace, int rightspace)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatTextBndSpace", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The margins are forwarded in the order top, left, bottom, right. A caller passing
            // them positionally must follow that order, because the wrapper does not swap them.
            bool retVal =  this.ocx.SetFlatTextBndSpace(tID, topspace, leftspace, bottomspace, rightspace);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatTextBndThickness(int tID, int thickness)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatTextBndThickness", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // thickness is an int forwarded without bounds; zero or negative values reach the
            // control.
            bool retVal =  this.ocx.SetFlatTextBndThickness(tID, thickness);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool DeleteFlatText(int tID)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteFlatText", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The wrapper has nothing to release, since it never stored tID. Whether deleting the
            // same tID twice fails is up to the control and shows only in the returned bool.
            bool retVal =  this.ocx.DeleteFlatText(tID);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int CreateFlatLine(int wsx, int wsy, int wex, int wey, double width, int cR, int cG, int cB)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateFlatLine", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Start point (wsx, wsy) comes before end point (wex, wey). width is a double here.
            // The colour ints are not clamped, and the returned int is passed back untouched for
            // later tID-based calls.
            int retVal =  this.ocx.CreateFlatLine(wsx, wsy, wex, wey, width, cR, cG, cB);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatLinePos(int tID, int wsx, int wsy, int wex, int wey)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatLinePos", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The new endpoints follow the same start-then-end order as CreateFlatLine. No check
            // is made that tID exists or that the endpoints differ.
            bool retVal =  this.ocx.SetFlatLinePos(tID, wsx, wsy, wex, wey);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatLineColor(int tID, int cR, int cG, int cB)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatLineColor", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Same unclamped RGB forwarding as SetFlatTextColor, applied to the tID given.
            bool retVal =  this.ocx.SetFlatLineColor(tID, cR, cG, cB);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatLineWidth(int tID, int width)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatLineWidth", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // width here is an int. Passing a double will not compile without an explicit cast,
            // and that cast truncates: 1.9 becomes 1 before it reaches the control.
            bool retVal =  this.ocx.SetFlatLineWidth(tID, width);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool DeleteFlatLine(int tID)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteFlatLine", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Mirrors DeleteFlatText: nothing is cleared locally, and only the returned bool shows
            // what the control did.
            bool retVal =  this.ocx.DeleteFlatLine(tID);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetUpdateFlatImmediate(bool isImmediate)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetUpdateFlatImmediate", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Sets a flag on the control and returns nothing. Any effect on later FlatText and
            // FlatLine calls is handled inside the control, not by this class.
            this.ocx.SetUpdateFlatImmediate(isImmediate);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetFlatTextWH(int tID, ref int width, ref int height)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("GetFlatTextWH", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // width and height are ref, so C# requires the caller to initialise them, and the
            // caller then sees whatever the control writes. If the control writes nothing, the
            // earlier values remain, so check the bool before using them.
            bool retVal =  this.ocx.GetFlatTextWH(tID, ref width, ref height);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int RadiusDimension(int ent, bool isAuto, string str, object pos)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("RadiusDimension", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // ent, isAuto, str and pos are forwarded in order. str may be null or empty and pos is
            // an untyped object; neither is checked here. The int result is returned as the
            // control produced it.
            int retVal =  this.ocx.RadiusDimension(ent, isAuto, str, pos);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimPost(string prefix, string suffix)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDimPost", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // prefix goes first and suffix second. Both pass through unchecked, including null.
            this.ocx.SetDimPost(prefix, suffix);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimTAD(double tad)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDimTAD", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // tad is a double forwarded as it is, with no range applied by the wrapper.
            this.ocx.SetDimTAD(tad);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimClr(int cR, int cG, int cB)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDimClr", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Three separate ints with no clamping, in the same R, G, B order as the FlatText and
            // FlatLine colour members.
            this.ocx.SetDimClr(cR, cG, cB);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimLwd(double lwd)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDimLwd", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // lwd is forwarded unchanged; zero or negative values are not filtered.
            this.ocx.SetDimLwd(lwd);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int DiameterDimension(int ent, bool isAuto, string str, object pos)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("DiameterDimension", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Has the same parameter list and order as RadiusDimension, so calls written for one
            // line up positionally with the other.
            int retVal =  this.ocx.DiameterDimension(ent, isAuto, str, pos);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int LengthDimension(object p1, object p2, int dimtype, object vec, bool isAuto, string str, object pos)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("LengthDimension", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // dimtype is a plain int, not an enum, so any integer reaches the control. vec comes
            // before isAuto here, which a positional caller must respect.
            int retVal =  this.ocx.LengthDimension(p1, p2, dimtype, vec, isAuto, str, pos);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int AngleDimension(int ent1, int ent2, object pnt1, object pnt2, bool isAuto, string str, object pos)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("AngleDimension", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Two entity handles, then two points, then the flag, text and position, all forwarded
            // in that order.
            int retVal =  this.ocx.AngleDimension(ent1, ent2, pnt1, pnt2, isAuto, str, pos);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int PointDimension(int ent, bool isAuto, string str, object pos, object vec)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("PointDimension", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Here pos comes before vec, the reverse of LengthDimension, where vec comes before
            // isAuto and pos is last.
            int retVal =  this.ocx.PointDimension(ent, isAuto, str, pos, vec);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatLineType(int tID, int ltype)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetFlatLineType", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // ltype is an unchecked int passed straight to the control for the given tID.
            bool retVal =  this.ocx.SetFlatLineType(tID, ltype);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual double GetViewZSize()
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("GetViewZSize", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The explicit cast turns the interface call's return value into double; when that
            // value is already a double, the cast changes nothing.
            double retVal =  ((double)(this.ocx.GetViewZSize()));
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void GetAllBoundingBox(ref double minX, ref double minY, ref double minZ, ref double maxX, ref double maxY, ref double maxZ)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("GetAllBoundingBox", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The six ref arguments are written by the control in min X, Y, Z then max X, Y, Z
            // order. The wrapper does not verify that each min is at most its max, for example on
            // an empty drawing.
            this.ocx.GetAllBoundingBox(ref minX, ref minY, ref minZ, ref maxX, ref maxY, ref maxZ);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool LockLayer(string layerName, bool isLock)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("LockLayer", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // layerName is not checked for null or existence; only the returned bool shows whether
            // the lock state was applied.
            bool retVal =  this.ocx.LockLayer(layerName, isLock);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsLockLayer(string layerName)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("IsLockLayer", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Reads the lock state for one layer by name, the query paired with LockLayer above.
            bool retVal =  this.ocx.IsLockLayer(layerName);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool PlotLayer(string layerName, bool isPlot)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("PlotLayer", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Same pattern as LockLayer, with isPlot forwarded as given.
            bool retVal =  this.ocx.PlotLayer(layerName, isPlot);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsPlotLayer(string layerName)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("IsPlotLayer", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Query paired with PlotLayer; each call asks the control again, with no local cache.
            bool retVal =  this.ocx.IsPlotLayer(layerName);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool FreezeLayer(string layerName, bool isFreeze)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("FreezeLayer", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Same pattern as LockLayer, with isFreeze forwarded as given.
            bool retVal =  this.ocx.FreezeLayer(layerName, isFreeze);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsFreezeLayer(string layerName)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("IsFreezeLayer", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Query paired with FreezeLayer; the name goes through unchanged, including case and
            // spacing.
            bool retVal =  this.ocx.IsFreezeLayer(layerName);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual double GetResultValue(int vIndex)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("GetResultValue", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // vIndex is not range-checked, so negative or large indices reach the control. The
            // result is cast to double just as in GetViewZSize.
            double retVal =  ((double)(this.ocx.GetResultValue(vIndex)));
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool MBlock(string name, object basept)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("MBlock", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // name and basept are forwarded without checks; basept is an untyped object like the
            // other point arguments in this class.
            bool retVal =  this.ocx.MBlock(name, basept);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetPipeAlign(bool isCenter)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetPipeAlign", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Sets a mode flag on the control and returns nothing, so this wrapper does not report
            // success.
            this.ocx.SetPipeAlign(isCenter);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnablePolyline2DToUCS(bool isEnable)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("EnablePolyline2DToUCS", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // isEnable passes straight through; the wrapper keeps no copy of the current setting.
            this.ocx.EnablePolyline2DToUCS(isEnable);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool LockFlatTextToPt(int tID, bool isLock, object lockpt)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("LockFlatTextToPt", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // lockpt is forwarded even when isLock is false, so a caller still has to supply some
            // object for it.
            bool retVal =  this.ocx.LockFlatTextToPt(tID, isLock, lockpt);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool LockFlatLineToPt(int tID, bool isLock, object locksp, object lockep)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("LockFlatLineToPt", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Like LockFlatTextToPt, but with a start point and an end point, locksp then lockep,
            // passed in that order.
            bool retVal =  this.ocx.LockFlatLineToPt(tID, isLock, locksp, lockep);
            return retVal;
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetAfterMakeBlock(short mode)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetAfterMakeBlock", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // mode is a short, so an int argument needs a cast. An unchecked cast of 70000 wraps
            // to 4464 before it reaches the control.
            this.ocx.SetAfterMakeBlock(mode);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void Screen2Coordinate(int sX, int sY, ref double cx, ref double cy, ref double cz)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("Screen2Coordinate", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The int screen position goes in and three ref doubles come out. The caller must
            // initialise cx, cy and cz, and the control overwrites whatever it sets.
            this.ocx.Screen2Coordinate(sX, sY, ref cx, ref cy, ref cz);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetAutoBndBox(bool isAuto)
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("SetAutoBndBox", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // isAuto is forwarded and nothing is returned; the wrapper holds no record of the
            // current setting.
            this.ocx.SetAutoBndBox(isAuto);
        }
    
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawPushPull()
        {
            if ((this.ocx == null))
            {
                throw new global::System.Windows.Forms.AxHost.InvalidActiveXStateException("ToDrawPushPull", global::System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Takes no arguments and returns the control's int result unchanged; like every member
            // here, it throws first when ocx is null.
            int retVal =  this.ocx.ToDrawPushPull();
            return retVal;
        }
    }
}
