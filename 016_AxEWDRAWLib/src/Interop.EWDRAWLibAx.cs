/*
 * Gives .NET code a set of drawing, geometry, mesh, NURBS and dimensioning calls on the EWdraw
 * ActiveX control, as virtual methods on a Windows Forms AxHost. Every method follows the same
 * pattern. It checks that the ocx interface field is set, and if it is not, throws
 * AxHost.InvalidActiveXStateException with a message from ProtectedText.StringTable. Otherwise it
 * passes its arguments unchanged to the ocx member of the same name and returns that member's
 * result. The wrappers keep no state of their own, so any order the control needs between calls is
 * neither enforced nor checked here. Results come back as return values or through ref double
 * parameters that the control writes into.
 */
namespace AxEWDRAWLib
{
#pragma warning disable CS3008

    public partial class AxEWdraw : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// NoInlining stops the JIT from folding this wrapper into its callers, so it stays a
        /// separate frame in stack traces. Every method in this class carries the same attribute,
        /// and each is virtual so a subclass can intercept the call before it reaches the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void RotatePoint(double x, double y, double z, double bax, double bay, double baz, double vx, double vy, double vz, double angle, ref double ox, ref double oy, ref double oz)
        {
            // Without this guard, calling through a null ocx would raise a bare
            // NullReferenceException. The guard replaces that with the AxHost exception meant for
            // an ActiveX control that is not in a usable state.
            if ((object)this.ocx == null)
            {
                // ActiveXInvokeKind.MethodInvoke marks the failed access as a method call rather
                // than a property get or set. The message is looked up by numeric key, and each
                // wrapper uses its own key.
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(10942), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // ox, oy and oz are ref parameters, so the control writes its result straight into the
            // caller's variables. C# requires those variables to be definitely assigned before the
            // call. The bax/bay/baz and vx/vy/vz triples and angle are forwarded unvalidated, so a
            // zero vector or any angle value reaches the control exactly as given.
            this.ocx.RotatePoint(x, y, z, bax, bay, baz, vx, vy, vz, angle, ref ox, ref oy, ref oz);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void RotateVector(double x, double y, double z, double bax, double bay, double baz, double vx, double vy, double vz, double angle, ref double ox, ref double oy, ref double oz)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(10968), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This has the same signature as RotatePoint and is handled identically here. Any
            // difference in how the two treat their input lies entirely in the ocx member.
            this.ocx.RotateVector(x, y, z, bax, bay, baz, vx, vy, vz, angle, ref ox, ref oy, ref oz);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetAnimationImmediate(bool isOn)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(10996), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // There is no return value, so the caller cannot tell from this call whether the
            // control accepted the setting.
            this.ocx.SetAnimationImmediate(isOn);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ScalePoint(double x, double y, double z, double bax, double bay, double baz, double sca, ref double ox, ref double oy, ref double oz)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11042), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // A single sca value is passed for all three coordinates, so this wrapper offers no
            // per-axis factor. A sca of 0 or a negative value is forwarded unchecked, and the
            // scaled coordinates come back through ox, oy and oz.
            this.ocx.ScalePoint(x, y, z, bax, bay, baz, sca, ref ox, ref oy, ref oz);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool DeleteFlatPolygon(int tID)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11066), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The bool is returned exactly as the control reports it. The wrapper keeps no record
            // of which tID values exist, so the control alone decides what happens on an unknown
            // or already-deleted ID.
            bool b = this.ocx.DeleteFlatPolygon(tID);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int CreateFlatPolygon(int cR, int cG, int cB)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11104), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // cR, cG and cB are plain ints with no clamping or range check here; for example, 300
            // or -1 reaches the control unchanged. The int the control returns is handed back as
            // is, and DeleteFlatPolygon takes an int ID of the same type.
            int b = this.ocx.CreateFlatPolygon(cR, cG, cB);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool DeleteFlatPolyLine(int tID)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11142), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This behaves like DeleteFlatPolygon. The bool comes straight from the control, and
            // the wrapper does no bookkeeping of IDs.
            bool b = this.ocx.DeleteFlatPolyLine(tID);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int CreateFlatPolyLine(double width, int cR, int cG, int cB)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11182), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // width is a double forwarded without a sign or zero check, alongside the same
            // unclamped colour ints as CreateFlatPolygon.
            int b = this.ocx.CreateFlatPolyLine(width, cR, cG, cB);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool ChangeTextureFile(int ent, string filename)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11222), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // filename is passed as given, with no existence check, path normalisation or null
            // test in this wrapper. Whether the file can be read is reported only through the
            // returned bool.
            bool b = this.ocx.ChangeTextureFile(ent, filename);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void UpdateView()
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11260), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // None of the other wrappers here call UpdateView. If the control needs this call
            // after a batch of changes, the caller must make it explicitly.
            this.ocx.UpdateView();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ImpressSmooth(int ent, int face, double offset)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11284), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // ent, face and offset are forwarded unchanged, and the control's int result is
            // returned without interpretation.
            int b = this.ocx.ImpressSmooth(ent, face, offset);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool LoadUserCursor(string filename)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11314), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This mirrors ChangeTextureFile: the string goes through untouched, and the bool from
            // the control is the only sign of success.
            bool b = this.ocx.LoadUserCursor(filename);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetBSPlinePeriodic(bool isOn)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11346), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is a switch with no return value. The wrapper does not remember the last value
            // set, so there is no matching getter here.
            this.ocx.SetBSPlinePeriodic(isOn);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableRightButtonSel(bool isOn)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11386), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // true or false is forwarded directly. Compare DisableRightMenu, whose flag has the
            // opposite sense in its name.
            this.ocx.EnableRightButtonSel(isOn);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Remove3DPtBuf(short index)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11430), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // index is a short, so callers holding an int must narrow it. An unchecked cast wraps
            // silently, for example (short)40000 becomes -25536, and that wrapped value is what
            // the control receives.
            bool b = this.ocx.Remove3DPtBuf(index);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetNURBSWeight(short index, double weight)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11460), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The NURBS setters and removers below all take a short index and return the control's
            // bool. None of them check that index against anything, so out-of-range handling is
            // left to the control.
            bool b = this.ocx.SetNURBSWeight(index, weight);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool RemoveNURBSWeight(short index)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11492), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is the remove counterpart of SetNURBSWeight, taking the same short index and
            // passing the bool through.
            bool b = this.ocx.RemoveNURBSWeight(index);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetNURBSKnot(short index, double knot)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11530), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // knot is forwarded without any ordering check against other knots. Any rule about
            // knot sequence is enforced, if at all, by the control.
            bool b = this.ocx.SetNURBSKnot(index, knot);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool RemoveNURBSKnot(short index)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11558), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is the remove counterpart of SetNURBSKnot, with the same short-index narrowing
            // rule as Remove3DPtBuf.
            bool b = this.ocx.RemoveNURBSKnot(index);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetNURBSMultiplicity(short index, short multiplicity)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11592), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Both index and multiplicity are shorts, so each is limited to -32768..32767 before
            // the call.
            bool b = this.ocx.SetNURBSMultiplicity(index, multiplicity);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool RemoveNURBSMultiplicity(short index)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11636), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is the remove counterpart of SetNURBSMultiplicity, with the bool from the
            // control returned unchanged.
            bool b = this.ocx.RemoveNURBSMultiplicity(index);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool ResetNURBS(int ent, short degree, bool isPeriodic)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11686), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // degree is a short and isPeriodic a bool, both forwarded with ent unchanged. The
            // wrapper does not relate these values to any NURBS data set by the calls above.
            bool b = this.ocx.ResetNURBS(ent, degree, isPeriodic);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Cylinder2P(double radius, object pnt1, object pnt2)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11710), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // pnt1 and pnt2 are typed object, so COM interop marshals them as VARIANTs. Their
            // shape is not checked here, so a wrong type surfaces only as an error from the ocx
            // call.
            int b = this.ocx.Cylinder2P(radius, pnt1, pnt2);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void AddUVNodes(double uvalue, double vvalue)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11734), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The wrapper holds no mesh state, so AddUVNodes is forwarded whether or not BeginMesh
            // has been called. Sequencing among BeginMesh, AddUVNodes, AddIndexTriangles,
            // SetMeshTexture, MakeMesh and EndMesh is left entirely to the control.
            this.ocx.AddUVNodes(uvalue, vvalue);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void AddIndexTriangles(int n1, int n2, int n3)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11758), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // n1, n2 and n3 are forwarded as given. No check is made here that they refer to nodes
            // already added through AddUVNodes.
            this.ocx.AddIndexTriangles(n1, n2, n3);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void BeginMesh()
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11796), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // BeginMesh has no result, so the caller cannot tell from this call whether a new mesh
            // was started.
            this.ocx.BeginMesh();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EndMesh()
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11818), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // EndMesh, like BeginMesh, returns nothing. It is forwarded even if no matching
            // BeginMesh was made.
            this.ocx.EndMesh();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetMeshTexture(string texturefile, short mode, double urepeat, double vrepeat, double uorigin, double vorigin, double uscale, double vscale)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11836), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // All eight arguments go through unchanged. mode is a short, and the repeat, origin
            // and scale doubles have no range checks in this wrapper.
            this.ocx.SetMeshTexture(texturefile, mode, urepeat, vrepeat, uorigin, vorigin, uscale, vscale);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int MakeMesh()
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11868), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The int that MakeMesh returns is the only result of the mesh-building calls. None of
            // the other mesh wrappers return anything.
            int b = this.ocx.MakeMesh();
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Imp3DSFile(string filename)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11888), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // filename is passed untouched, and the int result is returned without interpretation.
            int b = this.ocx.Imp3DSFile(filename);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Project3DTo2D(int ent, object projectvec)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11912), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // projectvec is an object marshalled as a VARIANT, like the point arguments of
            // Cylinder2P. Its contents are not validated before the call.
            int b = this.ocx.Project3DTo2D(ent, projectvec);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void DisableRightMenu(bool isDisable)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11942), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The flag is named isDisable, so true is the disabling value here, the reverse of the
            // isOn flags elsewhere in this class.
            this.ocx.DisableRightMenu(isDisable);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetSelectMode(short mode)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(11978), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // mode is a short forwarded without any check against a set of allowed values.
            this.ocx.SetSelectMode(mode);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Put2DToBuffer(int ent)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12008), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Put2DToBuffer returns an int. The wrapper does not store it, so a caller reading
            // results with Get2DSegment must track the count and indices itself.
            int b = this.ocx.Put2DToBuffer(ent);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Get2DSegment(int index, ref double spX, ref double spY, ref double spZ, ref double epX, ref double epY, ref double epZ)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12038), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The start and end coordinates come back through six ref doubles, which must be
            // assigned before the call. The returned bool is the only indication of whether index
            // was accepted and the outputs filled.
            bool b = this.ocx.Get2DSegment(index, ref spX, ref spY, ref spZ, ref epX, ref epY, ref epZ);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetPrintOptimize(bool isEnable)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12066), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is a pass-through switch with no return value.
            this.ocx.SetPrintOptimize(isEnable);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetEntityInvisible(int ent, bool isInvisible)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12102), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // isInvisible is forwarded as given, and the bool from the control is returned
            // unchanged.
            bool b = this.ocx.SetEntityInvisible(ent, isInvisible);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetEntityNormalize(int ent, ref double vx, ref double vy, ref double vz)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12142), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // vx, vy and vz are written by the control through ref. The caller should check the
            // returned bool before relying on them, since the wrapper does not reset them on
            // failure.
            bool b = this.ocx.GetEntityNormalize(ent, ref vx, ref vy, ref vz);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AddWiresToFace(int ent)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12182), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The wrapper keeps no list of wires. Whatever AddWiresToFace collects is held by the
            // control until MakeFaceFromWires is called.
            bool b = this.ocx.AddWiresToFace(ent);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int MakeFaceFromWires()
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12214), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // MakeFaceFromWires takes no arguments and returns the control's int. It depends on
            // earlier AddWiresToFace calls only through state inside the control.
            int b = this.ocx.MakeFaceFromWires();
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetORTHOAngle(double angle)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12252), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // angle is forwarded without unit conversion or range reduction in this wrapper.
            this.ocx.SetORTHOAngle(angle);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int DimAligned(string dimStr, object pnt1, object pnt2, object anypnt)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12282), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // dimStr is passed as given, and the three points are objects marshalled as VARIANTs.
            // The int result comes back unchanged.
            int b = this.ocx.DimAligned(dimStr, pnt1, pnt2, anypnt);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimExe(double value)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12306), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The SetDim* setters below each forward one value and return nothing. There are no
            // matching getters here, so the caller must track the current values if it needs them.
            this.ocx.SetDimExe(value);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimExo(double value)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12328), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is a pass-through setter like SetDimExe, with no validation of value.
            this.ocx.SetDimExo(value);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimAsz(double value)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12350), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is a pass-through setter like SetDimExe, with no validation of value.
            this.ocx.SetDimAsz(value);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimTxsty(string value)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12372), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This setter takes a string. It is forwarded untouched, including a null or empty
            // value.
            this.ocx.SetDimTxsty(value);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimTxt(double value)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12398), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is a pass-through double setter with no range check.
            this.ocx.SetDimTxt(value);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimGap(double value)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12420), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This is a pass-through double setter with no range check.
            this.ocx.SetDimGap(value);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimDec(short value)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12442), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // value is a short, so an int must be narrowed before the call, with the same wrapping
            // behaviour as the short indices above.
            this.ocx.SetDimDec(value);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void CompudToShape(int ent)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12464), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Nothing is returned, so the caller gets no indication from this call of whether ent
            // was converted.
            this.ocx.CompudToShape(ent);
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int CopyFacesFrom3DSolid()
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12494), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The wrapper does not store the int this returns. Reading the copied IDs afterwards
            // goes through GetCopyFaceIDBuffer, which depends only on state inside the control.
            int b = this.ocx.CopyFacesFrom3DSolid();
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetCopyFaceIDBuffer(int index)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12538), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // index is an int forwarded without bounds checking, and the control's int is returned
            // unchanged.
            int b = this.ocx.GetCopyFaceIDBuffer(index);
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool DeleteFacesFrom3DSolid()
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12580), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This takes no arguments, so which faces it acts on is decided by state inside the
            // control. The bool result is returned unchanged.
            bool b = this.ocx.DeleteFacesFrom3DSolid();
            return b;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool DraftFacesFrom3DSolid(int ent, object vec, double angle)
        {
            if ((object)this.ocx == null)
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException(ProtectedText.StringTable.Get(12628), System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // vec is an object marshalled as a VARIANT, and angle is a double forwarded with ent.
            // The bool from the control is the only report of the outcome.
            bool b = this.ocx.DraftFacesFrom3DSolid(ent, vec, angle);
            return b;
        }
    }

#pragma warning restore CS3008
}
