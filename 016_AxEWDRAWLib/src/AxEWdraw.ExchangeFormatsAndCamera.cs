/*
 * Forwards calls from managed code to an ActiveX control, one public virtual method per control
 * operation. Every method follows the same two steps: when the ocx field is null it throws
 * AxHost.InvalidActiveXStateException with ActiveXInvokeKind.MethodInvoke, and otherwise it passes
 * its arguments unchanged, in the same order, to the same-named member of ocx and returns that
 * member's result. No method keeps state of its own or validates its arguments, so entity ids,
 * indices, file names, flags, and object-typed points and vectors reach the control exactly as
 * given. Doubles passed by ref go through by reference, so whatever the control leaves in them is
 * visible to the caller after return. The wrapper enforces no order between calls; pairs such as
 * AddEntToUnite and MakeUniteEnity, or GetSectionIDBufferSize and GetSectionIDBuffer, share only
 * whatever state the control holds.
 */
using System.Windows.Forms;

namespace AxEWDRAWLib
{
    public partial class AxEWdraw : AxHost
    {
        /// <summary>
        /// NoInlining keeps this wrapper as its own call frame rather than letting the JIT fold it
        /// into the caller, and every method here carries the same attribute. height and angle are
        /// forwarded unchecked, so a zero, negative or NaN value gets whatever handling the control
        /// gives it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool ExtrudeFacesFrom3DSolid(int ent, double height, double angle)
        {
            // A null ocx is the only precondition checked here. Without this guard the call below
            // would raise NullReferenceException instead of the AxHost state exception, which
            // callers can catch by its type.
            if (ocx == null)
            {
                // The message argument is looked up in StringResources.Decoder by an integer key.
                // Each wrapper in this file uses its own distinct key, so keys and methods stay
                // paired when a method is moved or copied.
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12674), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The bool comes straight from the control. There is no try/catch, so anything the
            // interop call throws propagates to the caller unchanged.
            bool __result = ocx.ExtrudeFacesFrom3DSolid(ent, height, angle);
            return __result;
        }

        /// <summary>
        /// Takes two entity ids, ent and spine. Neither is checked for existence or compared with
        /// the other before forwarding, so passing the same id twice still reaches the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool ExtrudeFacesByPathFrom3DSolid(int ent, int spine)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12724), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.ExtrudeFacesByPathFrom3DSolid(ent, spine);
            return __result;
        }

        /// <summary>
        /// ent1 and ent2 keep the positions the caller gave them; the wrapper never swaps or sorts
        /// them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Is3DSolidIntersect(int ent1, int ent2)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12786), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.Is3DSolidIntersect(ent1, ent2);
            return __result;
        }

        /// <summary>
        /// filename is forwarded untouched, with no null, empty or existence check and no path
        /// normalisation. A relative path is therefore resolved however the control resolves it,
        /// not against anything chosen here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int IMPOBJ(string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12826), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The int is returned without interpretation. Which values mean success or failure is
            // defined by the control, not by this wrapper.
            int __result = ocx.IMPOBJ(filename);
            return __result;
        }

        /// <summary>
        /// origin and vec are typed object, so the compiler accepts any value for them. Their
        /// required shape is enforced, if at all, by the control once the interop layer hands them
        /// over.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int SetMeshSectionPlan(int ent, object origin, object vec)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12842), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.SetMeshSectionPlan(ent, origin, vec);
            return __result;
        }

        /// <summary>
        /// vx, vy and vz are passed by reference to the control. Their incoming values reach the
        /// control, and the caller's variables hold whatever the control left in them after return.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void CalculateNormalize(object pnt1, object pnt2, object pnt3, ref double vx, ref double vy, ref double vz)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12882), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Being void, this wrapper reports nothing beyond what lands in the ref arguments or
            // an exception.
            ocx.CalculateNormalize(pnt1, pnt2, pnt3, ref vx, ref vy, ref vz);
        }

        /// <summary>
        /// Uses the same ref pattern as CalculateNormalize but with no input values, so the three
        /// doubles are the whole exchange with the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void GetViewProj(ref double vx, ref double vy, ref double vz)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12922), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.GetViewProj(ref vx, ref vy, ref vz);
        }

        /// <summary>
        /// Nothing is cached on the managed side, so each call asks the control afresh, and nothing
        /// here keeps an earlier read in step with later calls such as ClearSectionIDBuffer.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetSectionIDBufferSize()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12948), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.GetSectionIDBufferSize();
            return __result;
        }

        /// <summary>
        /// index is not bounds-checked against GetSectionIDBufferSize. For example, with a reported
        /// size of 3, an index of 3 or -1 still reaches the control, and what comes back is up to
        /// the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetSectionIDBuffer(int index)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(12996), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.GetSectionIDBuffer(index);
            return __result;
        }

        /// <summary>
        /// As with IMPOBJ, the int result and the file name are passed through without checks or
        /// translation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int IMPSTL(string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13036), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.IMPSTL(filename);
            return __result;
        }

        /// <summary>
        /// isBin is forwarded as given. The wrapper never picks a format from the file name's
        /// extension, so a mismatch between the flag and the name is not caught here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int EXPSTL(int ent, string filename, bool isBin)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13052), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.EXPSTL(ent, filename, isBin);
            return __result;
        }

        /// <summary>
        /// The file name goes to the control as is; an empty string or null is not rejected before
        /// the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int IMPDXFMesh(string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13068), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.IMPDXFMesh(filename);
            return __result;
        }

        /// <summary>
        /// Like EXPSTL and EXPOBJ, this takes ent first and filename second. ExpStep214 and
        /// ExpIges214 below take only a filename.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int EXPDXFMesh(int ent, string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13092), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.EXPDXFMesh(ent, filename);
            return __result;
        }

        /// <summary>
        /// Argument order ent, filename matches EXPDXFMesh, so call sites can switch between the
        /// two without reordering.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int EXPOBJ(int ent, string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13116), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.EXPOBJ(ent, filename);
            return __result;
        }

        /// <summary>
        /// The four object points and the isWidth flag are forwarded positionally. Swapping midpt1
        /// and midpt2 at a call site still compiles and changes what the control receives. The
        /// double result is returned without rounding or a NaN check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual double ProjectPointDistance(object pnt1, object pnt2, object midpt1, object midpt2, bool isWidth)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13132), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double __result = ocx.ProjectPointDistance(pnt1, pnt2, midpt1, midpt2, isWidth);
            return __result;
        }

        /// <summary>
        /// Takes only a flag and returns nothing. The wrapper keeps no copy of isForce, so there is
        /// no managed way here to read the setting back.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ForcePointToPlan(bool isForce)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13176), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.ForcePointToPlan(isForce);
        }

        /// <summary>
        /// Four object inputs are followed by six ref doubles, start point spX, spY, spZ and then
        /// end point epX, epY, epZ. They are mapped to the control purely by position, so
        /// reordering them here would silently swap the start and end coordinates.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ProjectLineToPlan(object pnt1, object pnt2, object orgpt, object vec, ref double spX, ref double spY, ref double spZ, ref double epX, ref double epY, ref double epZ)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13212), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.ProjectLineToPlan(pnt1, pnt2, orgpt, vec, ref spX, ref spY, ref spZ, ref epX, ref epY, ref epZ);
        }

        /// <summary>
        /// Forwards filename the same way as the import wrappers and returns the control's int
        /// unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int TestFuntion(string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13250), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.TestFuntion(filename);
            return __result;
        }

        /// <summary>
        /// pnt1 and pnt2 are object-typed and forwarded in order; the wrapper does not check that
        /// they differ.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetLine(int ent, object pnt1, object pnt2)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13276), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.SetLine(ent, pnt1, pnt2);
            return __result;
        }

        /// <summary>
        /// Returns a string and also passes nine doubles by ref, so a caller needs both the return
        /// value and the ref variables after the call. No null or empty check is made on the
        /// returned string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual string GetTexOfFaceByPt(int ent, object pt, ref double uorigin, ref double vorigin, ref double urepeat, ref double vrepeat, ref double scaleU, ref double scaleV, ref double transparency, ref double uSize, ref double vSize)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13294), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string __result = ocx.GetTexOfFaceByPt(ent, pt, ref uorigin, ref vorigin, ref urepeat, ref vrepeat, ref scaleU, ref scaleV, ref transparency, ref uSize, ref vSize);
            return __result;
        }

        /// <summary>
        /// p1, dir1, p2 and dir2 are forwarded in pairs at fixed positions. Because all four are
        /// object, a point passed where a direction belongs is not caught at compile time.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Ax1AlignWithZAsYAxis(int ent, object p1, object dir1, object p2, object dir2)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13330), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.Ax1AlignWithZAsYAxis(ent, p1, dir1, p2, dir2);
            return __result;
        }

        /// <summary>
        /// depth is forwarded without a sign or range check, and the bool result is passed back as
        /// is.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetGroupDepth(int ent, double depth)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13374), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.SetGroupDepth(ent, depth);
            return __result;
        }

        /// <summary>
        /// Returns nothing, and the wrapper holds no list of the ids it is given. The only record
        /// of them is whatever the control keeps.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void AddEntToUnite(int ent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13404), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.AddEntToUnite(ent);
        }

        /// <summary>
        /// Takes no arguments, so any input it works from can only be state inside the control.
        /// Calling it does not read or clear any managed-side collection.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int MakeUniteEnity()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13434), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.MakeUniteEnity();
            return __result;
        }

        /// <summary>
        /// ent is forwarded with no existence check, and the bool result is returned without
        /// interpretation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool RedisplayEntity(int ent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13466), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.RedisplayEntity(ent);
            return __result;
        }

        /// <summary>
        /// The int result is returned unchanged, and height is not validated before forwarding.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int MakeMeshBottom(int ent, double height)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13500), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.MakeMeshBottom(ent, height);
            return __result;
        }

        /// <summary>
        /// mode is a short, so callers holding an int need an explicit cast. Valid mode values are
        /// neither listed nor range-checked here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetEntDisplayMode(int ent, short mode)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13532), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.SetEntDisplayMode(ent, mode);
            return __result;
        }

        /// <summary>
        /// fromColor and toColor are shorts forwarded in this order. The wrapper does not require
        /// fromColor to be below toColor, nor does it swap them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetMeshHeightColor(int ent, short fromColor, short toColor)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13570), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.SetMeshHeightColor(ent, fromColor, toColor);
            return __result;
        }

        /// <summary>
        /// Returns nothing, and no managed copy of the buffer exists to clear alongside it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ClearSectionIDBuffer()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13610), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.ClearSectionIDBuffer();
        }

        /// <summary>
        /// The id parameter is named iD rather than ent, but it is forwarded the same way, first in
        /// the argument list, followed by the object-typed cen and vec.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int MirrorByPlane(int iD, object cen, object vec)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13654), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.MirrorByPlane(iD, cen, vec);
            return __result;
        }

        /// <summary>
        /// The three extents pass as doubles between two object arguments. A zero or negative dx,
        /// dy or dz is not rejected here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int BoxDirectSense(object pnt, double dx, double dy, double dz, object vec)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13684), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.BoxDirectSense(pnt, dx, dy, dz, vec);
            return __result;
        }

        /// <summary>
        /// The layer name comes back from the control as is, with no null or empty check on the
        /// string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual string GetEntLayer(int ent)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13716), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string __result = ocx.GetEntLayer(ent);
            return __result;
        }

        /// <summary>
        /// Combines a bool result with three ref outputs. The wrapper never resets ptX, ptY and
        /// ptZ, so after a false result they hold whatever the control left in them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetPointCoordinate(int ent, ref double ptX, ref double ptY, ref double ptZ)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13742), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.GetPointCoordinate(ent, ref ptX, ref ptY, ref ptZ);
            return __result;
        }

        /// <summary>
        /// Shape id first and wire id second, forwarded in that order with no check that either
        /// exists.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int IntersectShapeWire(int entShape, int entWire)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13782), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.IntersectShapeWire(entShape, entWire);
            return __result;
        }

        /// <summary>
        /// This export returns bool while ExpIges214 returns int, so code handling both formats
        /// must deal with different result types.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool ExpStep214(string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13822), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.ExpStep214(filename);
            return __result;
        }

        /// <summary>
        /// Returns the control's int unchanged, as the other IMP wrappers do.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int IMPStep214(string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13846), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.IMPStep214(filename);
            return __result;
        }

        /// <summary>
        /// filename is forwarded untouched, and the int result is not interpreted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int IMPIges214(string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13870), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.IMPIges214(filename);
            return __result;
        }

        /// <summary>
        /// Takes only a filename, like ExpStep214, but returns int rather than bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ExpIges214(string filename)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13894), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ExpIges214(filename);
            return __result;
        }

        /// <summary>
        /// isInvisible is an int rather than a bool, so any int value reaches the control; the
        /// wrapper does not narrow it to 0 or 1.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetProcInvisible(int isInvisible)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13918), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.SetProcInvisible(isInvisible);
        }

        /// <summary>
        /// Has the same argument shape as SetMeshSectionPlan: an entity id followed by object-typed
        /// origin and vec, forwarded unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Get3DSolidSection(int ent, object origin, object vec)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13954), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.Get3DSolidSection(ent, origin, vec);
            return __result;
        }

        /// <summary>
        /// Void, so unlike SetPerspectiveMode below there is no result to tell the caller whether
        /// the change took effect.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetAnimationMode(bool isOn)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(13992), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.SetAnimationMode(isOn);
        }

        /// <summary>
        /// Returns the control's bool; the wrapper keeps no record of isOn.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetPerspectiveMode(bool isOn)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14028), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool __result = ocx.SetPerspectiveMode(isOn);
            return __result;
        }

        /// <summary>
        /// at is passed before eye. Since both are object, swapping them at a call site compiles
        /// and reaches the control reversed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetCamera(object at, object eye)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14068), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.SetCamera(at, eye);
        }

        /// <summary>
        /// angle is forwarded as given, with no clamping and no unit conversion.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetCameraAngle(double angle)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14090), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.SetCameraAngle(angle);
        }

        /// <summary>
        /// The parameter named angle is forwarded unchanged, with no range check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDeviationCoefficient(double angle)
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14122), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            ocx.SetDeviationCoefficient(angle);
        }

        /// <summary>
        /// This wrapper and the ToDraw methods that follow share one shape: no arguments, and an
        /// int from the control returned unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawCircle()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14172), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ToDrawCircle();
            return __result;
        }

        /// <summary>
        /// Same shape as ToDrawCircle; the int result is not interpreted here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawBSPline()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14200), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ToDrawBSPline();
            return __result;
        }

        /// <summary>
        /// No arguments and no managed state, so repeated calls rely entirely on the control's own
        /// handling.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawEllipse()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14230), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ToDrawEllipse();
            return __result;
        }

        /// <summary>
        /// Forwards with no arguments and returns the control's int unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawEllipseArc()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14260), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ToDrawEllipseArc();
            return __result;
        }

        /// <summary>
        /// The int result passes through untouched, as with the other ToDraw wrappers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawPoint()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14296), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ToDrawPoint();
            return __result;
        }

        /// <summary>
        /// Same pass-through shape as the ToDraw wrappers above.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawBox()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14322), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ToDrawBox();
            return __result;
        }

        /// <summary>
        /// No arguments are passed, and the int result is returned as is.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawCylinder()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14344), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ToDrawCylinder();
            return __result;
        }

        /// <summary>
        /// The last ToDraw wrapper; like the others, it keeps nothing between calls.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawSphere()
        {
            if (ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(StringResources.Decoder.Get(14376), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int __result = ocx.ToDrawSphere();
            return __result;
        }
    }
}
