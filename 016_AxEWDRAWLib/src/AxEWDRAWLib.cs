/*
 * Exposes the drawing, geometry, selection and view operations of a hosted ActiveX control to
 * Windows Forms code as members of the AxHost subclass AxEWdraw. Every method follows one pattern.
 * It checks the ocx field and throws AxHost.InvalidActiveXStateException, marked as a method
 * invocation, when ocx is null. Otherwise it forwards its arguments unchanged to the member of ocx
 * with the same name and returns that result. The wrapper keeps no state of its own besides ocx,
 * so all geometry, selection and view state lives in the control, and values returned through ref
 * parameters are written by the control, not computed here.
 */
namespace AxEWDRAWLib
{
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    public partial class AxEWdraw : AxHost
    {
        // Methods
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawCone()
        {
            // ocx is the one piece of state every method depends on. Testing it first turns a call
            // made while the control has no live interface into a descriptive exception, instead
            // of a NullReferenceException from the forwarding line.
            if (this.ocx == null) {
                // The exception's name argument comes from
                // btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA, called with a numeric key that
                // differs per method. ActiveXInvokeKind.MethodInvoke marks the failure as a method
                // call rather than a property get or set.
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14404), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The int from the control is handed back untouched. The wrapper gives no special
            // meaning to zero or negative values.
            int toDrawCone = this.ocx.ToDrawCone();
            return toDrawCone;
        }

        /// <summary>
        /// NoInlining stops the JIT from inlining this wrapper, and the same attribute sits on
        /// every method here. Being virtual, each forwarding method can be overridden in a
        /// subclass.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawTorus()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14428), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawTorus = this.ocx.ToDrawTorus();
            return toDrawTorus;
        }

        /// <summary>
        /// The six ref doubles go by reference, so the control writes its outputs straight into the
        /// caller's variables. The bool is the control's own result, and the wrapper does not reset
        /// the outputs when it is false, so check it before trusting them.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetEntDirection(int ent, ref double x, ref double y, ref double z, ref double vx, ref double vy, ref double vz)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14454), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Because the outputs are ref rather than out, their incoming values reach the control
            // too. C# requires them to be definitely assigned before this call.
            bool entDirection = this.ocx.GetEntDirection(ent, ref x, ref y, ref z, ref vx, ref vy, ref vz);
            return entDirection;
        }

        /// <summary>
        /// There are no arguments, so the int result depends only on state inside the control. Two
        /// calls in a row can return different values if that state changes between them.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int GetEntSel()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14488), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int entSel = this.ocx.GetEntSel();
            return entSel;
        }

        /// <summary>
        /// ToDrawCopy, ToDrawMove, ToDrawRotate and ToDrawScale return void, so the caller gets no
        /// identifier or status back from them. Any outcome has to be read from the control
        /// afterwards.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawCopy()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14510), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawCopy();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawMove()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14534), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawMove();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawRotate()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14558), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawRotate();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawScale()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14586), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawScale();
        }

        /// <summary>
        /// cen and vec are typed object, so the compiler checks nothing about them; whatever is
        /// passed reaches the control as given, and their expected shape is decided there. dist is
        /// the only plain numeric input, and x, y and z carry the result back by ref.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void Polar(object cen, object vec, double dist, ref double x, ref double y, ref double z)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14612), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // With a void result, the only output is what the control writes into x, y and z. If
            // it writes nothing, the caller's variables keep the values they had before the call.
            this.ocx.Polar(cen, vec, dist, ref x, ref y, ref z);
        }

        /// <summary>
        /// Nine ref doubles come back in three groups of three: the sp, ep and v triples. The bool
        /// is the control's own flag, and the wrapper leaves the ref values as the control left
        /// them, whatever it returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetLinePoint(int ent, ref double spX, ref double spY, ref double spZ, ref double epX, ref double epY, ref double epZ, ref double vx, ref double vy, ref double vz)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14626), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool linePoint = this.ocx.GetLinePoint(ent, ref spX, ref spY, ref spZ, ref epX, ref epY, ref epZ, ref vx, ref vy, ref vz);
            return linePoint;
        }

        /// <summary>
        /// Reads one segment of the entity, chosen by index, with isArc as an extra ref flag beside
        /// the nine coordinates. index is an int here, while GetNearestSegment reports an index as
        /// a short; a short from there widens implicitly when passed here.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetPolyLineSegment(int ent, int index, ref double spX, ref double spY, ref double spZ, ref double epX, ref double epY, ref double epZ, ref double vx, ref double vy, ref double vz, ref bool isArc)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14654), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // index is forwarded without being compared with GetPolyLineSegmentSize. Any range
            // check on it happens inside the control, not in this wrapper.
            bool polyLineSegment = this.ocx.GetPolyLineSegment(ent, index, ref spX, ref spY, ref spZ, ref epX, ref epY, ref epZ, ref vx, ref vy, ref vz, ref isArc);
            return polyLineSegment;
        }

        /// <summary>
        /// Pairs with GetPolyLineSegment: the int returned is the bound for a loop over index
        /// values. For example, a result of 3 lets a caller try index 0, 1 and 2 if the control
        /// counts from zero.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int GetPolyLineSegmentSize(int ent)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14694), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int polyLineSegmentSize = this.ocx.GetPolyLineSegmentSize(ent);
            return polyLineSegmentSize;
        }

        /// <summary>
        /// inX, inY and inZ go by value, so only index is written back. Because index is a ref
        /// short, passing an int variable here does not compile; declare a short, then widen it
        /// afterwards if needed.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetNearestSegment(int ent, double inX, double inY, double inZ, ref short index)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14742), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool nearestSegment = this.ocx.GetNearestSegment(ent, inX, inY, inZ, ref index);
            return nearestSegment;
        }

        /// <summary>
        /// Unlike GetDist, every coordinate here goes by value, so the caller's variables cannot
        /// change. Only the returned double carries the result.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual double PointDistance(double spX, double spY, double spZ, double epX, double epY, double epZ)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14780), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The explicit cast converts whatever numeric type the control's PointDistance returns
            // to double. If that type is already double, the cast changes nothing.
            double pointDistance = (double)this.ocx.PointDistance(spX, spY, spZ, epX, epY, epZ);
            return pointDistance;
        }

        /// <summary>
        /// pt and vecNormalize are untyped object arguments forwarded as given, and angle and
        /// length go by value. Both the bool result and the ref x, y and z come straight from the
        /// control.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool PolarOnPlane(object pt, double angle, double length, object vecNormalize, ref double x, ref double y, ref double z)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14810), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.PolarOnPlane(pt, angle, length, vecNormalize, ref x, ref y, ref z);
            return returnValue;
        }

        /// <summary>
        /// Three doubles go by value and nothing comes back, so the caller cannot tell from this
        /// call whether the control accepted the values.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void SetViewProj(double vx, double vy, double vz)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14838), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetViewProj(vx, vy, vz);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawPrism()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14864), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawPrism = this.ocx.ToDrawPrism();
            return toDrawPrism;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawDelete()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14890), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawDelete();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawPipe()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14918), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawPipe = this.ocx.ToDrawPipe();
            return toDrawPipe;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawMirror()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14942), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawMirror = this.ocx.ToDrawMirror();
            return toDrawMirror;
        }

        /// <summary>
        /// ToDrawUnion, ToDrawSubtract and ToDrawIntersect share one shape: no inputs, and an int
        /// from the control passed through as is. Whatever operands they act on must already be
        /// known to the control, since none are passed here.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawUnion()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14970), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawUnion = this.ocx.ToDrawUnion();
            return toDrawUnion;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawSubtract()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(14996), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawSubtract = this.ocx.ToDrawSubtract();
            return toDrawSubtract;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawIntersect()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15028), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawIntersect = this.ocx.ToDrawIntersect();
            return toDrawIntersect;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawMakeFace()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15062), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawMakeFace = this.ocx.ToDrawMakeFace();
            return toDrawMakeFace;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawOffset()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15094), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawOffset = this.ocx.ToDrawOffset();
            return toDrawOffset;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawRevol()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15122), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawRevol = this.ocx.ToDrawRevol();
            return toDrawRevol;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int ToDrawThruSections()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15148), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int toDrawThruSections = this.ocx.ToDrawThruSections();
            return toDrawThruSections;
        }

        /// <summary>
        /// AddOrRemoveSelect and IsSelected both take just an entity int and forward it unchanged.
        /// The selection lives in the control, not here, so IsSelected on the same ent after
        /// AddOrRemoveSelect reflects whatever that call changed there.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool AddOrRemoveSelect(int ent)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15188), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.AddOrRemoveSelect(ent);
            return returnValue;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool IsSelected(int ent)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15226), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.IsSelected(ent);
            return returnValue;
        }

        /// <summary>
        /// ToDrawPan through ToDrawOrbit take no arguments and return nothing. The wrapper only
        /// guards ocx and forwards, so view changes are visible only through the control itself.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawPan()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15250), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawPan();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawZoom()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15272), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawZoom();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawZoomAll()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15296), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawZoomAll();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawZoomWindow()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15326), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawZoomWindow();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawOrbit()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15362), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawOrbit();
        }

        /// <summary>
        /// ToDraw2DText and ToDrawImage accept no text, image or file arguments. Any such input has
        /// to be gathered by the control on its own.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDraw2DText()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15388), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDraw2DText();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawImage()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15416), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawImage();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawColor()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15442), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawColor();
        }

        /// <summary>
        /// ToDrawFillet, ToDrawChamfer, ToDrawBreak and ToDrawExtend are parameterless and void
        /// like the view commands. The entities they work on are not named in the call.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawFillet()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15468), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawFillet();
        }

        /// <summary>
        /// ent1 and ent2 are forwarded in the order given, and isInfinit by value, with no checks.
        /// The short result comes back unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetEntIntersectPoints(int ent1, int ent2, bool isInfinit)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15496), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short entIntersectPoints = this.ocx.GetEntIntersectPoints(ent1, ent2, isInfinit);
            return entIntersectPoints;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawChamfer()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15542), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawChamfer();
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawBreak()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15572), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawBreak();
        }

        /// <summary>
        /// GetExplodeIDBufferSize and GetExplodeIDBuffer form a pair over a buffer held inside the
        /// control. The size call gives the count, and the index call reads one entry at a time, so
        /// a size of 4 suggests four reads in a loop bounded by that count.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int GetExplodeIDBufferSize()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15598), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int explodeIDBufferSize = this.ocx.GetExplodeIDBufferSize();
            return explodeIDBufferSize;
        }

        /// <summary>
        /// Nothing here stores or caches the buffer, so each read is a fresh call into the control.
        /// If the control changes the buffer between reads, the entries can shift.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int GetExplodeIDBuffer(int index)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15646), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // index goes through without a bounds test against GetExplodeIDBufferSize; any range
            // handling belongs to the control.
            int explodeIDBuffer = this.ocx.GetExplodeIDBuffer(index);
            return explodeIDBuffer;
        }

        /// <summary>
        /// One call yields both an int result and x, y and z by ref. Read them together, since a
        /// later call with the same variables overwrites them.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int GetOneEntSel(ref double x, ref double y, ref double z)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15686), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int oneEntSel = this.ocx.GetOneEntSel(ref x, ref y, ref z);
            return oneEntSel;
        }

        /// <summary>
        /// Nine ref doubles come back: cx, cy and cz, then radius, startAngle and endAngle, then
        /// vx, vy and vz. The angle units are whatever the control uses; the wrapper converts
        /// nothing.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetArc(int ent, ref double cx, ref double cy, ref double cz, ref double radius, ref double startAngle, ref double endAngle, ref double vx, ref double vy, ref double vz)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15714), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool arc = this.ocx.GetArc(ent, ref cx, ref cy, ref cz, ref radius, ref startAngle, ref endAngle, ref vx, ref vy, ref vz);
            return arc;
        }

        /// <summary>
        /// Takes the same kind of ent argument as GetArc but fills nine values as three x, y, z
        /// triples in the order 1, 2, 3. The bool is again the control's own flag.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetArc3P(int ent, ref double x1, ref double y1, ref double z1, ref double x2, ref double y2, ref double z2, ref double x3, ref double y3, ref double z3)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15730), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool arc3p = this.ocx.GetArc3P(ent, ref x1, ref y1, ref z1, ref x2, ref y2, ref z2, ref x3, ref y3, ref z3);
            return arc3p;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ToDrawExtend()
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15750), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawExtend();
        }

        /// <summary>
        /// Eight ref doubles come back, the same layout as GetArc without startAngle and endAngle.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetCircle(int ent, ref double cx, ref double cy, ref double cz, ref double radius, ref double vx, ref double vy, ref double vz)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15778), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool circle = this.ocx.GetCircle(ent, ref cx, ref cy, ref cz, ref radius, ref vx, ref vy, ref vz);
            return circle;
        }

        /// <summary>
        /// The flag goes by value and no result is returned. The mode set here shows only in the
        /// control's later drawing.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void SetViewHideMode(bool isHide)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15800), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetViewHideMode(isHide);
        }

        /// <summary>
        /// blockname and the scale factors go by value, while insertpt and axis are untyped objects
        /// passed as given. The wrapper checks neither blockname for null nor the scales for zero;
        /// the int result is the control's.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int InsertBlock(string blockname, object insertpt, double xscale, double yscale, double zscale, double angle, object axis)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15834), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.InsertBlock(blockname, insertpt, xscale, yscale, zscale, angle, axis);
            return returnValue;
        }

        /// <summary>
        /// Unlike PointDistance, all six coordinates go by ref, so the control may both read them
        /// and write new values into them. The distance comes back as the double result through the
        /// same cast.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual double GetDist(ref double spX, ref double spY, ref double spZ, ref double epX, ref double epY, ref double epZ)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15860), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double dist = (double)this.ocx.GetDist(ref spX, ref spY, ref spZ, ref epX, ref epY, ref epZ);
            return dist;
        }

        /// <summary>
        /// index goes by value, and red, green and blue are shorts written back by ref. They widen
        /// to int implicitly for Color.FromArgb, which throws if any of them is outside 0 to 255.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void IndexToRGB(short index, ref short red, ref short green, ref short blue)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15878), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.IndexToRGB(index, ref red, ref green, ref blue);
        }

        /// <summary>
        /// width and height are short, so sizes above 32767 cannot be passed. filename goes through
        /// unchanged, and the bool result is the control's report of the save.
        /// </summary>
        [MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool SaveViewToBMP(string filename, short width, short height, short colorindex)
        {
            if (this.ocx == null) {
                throw new AxHost.InvalidActiveXStateException(btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(15902), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SaveViewToBMP(filename, width, height, colorindex);
            return returnValue;
        }

    }

}
