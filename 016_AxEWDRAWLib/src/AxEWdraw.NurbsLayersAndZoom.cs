/*
 * Forwards calls from .NET code to the hosted control held in the shared ocx field of the AxEWdraw
 * host, covering print and view metrics, NURBS building and readback, a 3D point buffer, entity
 * and layer attributes, and view zoom, pan and rotation. Every method follows one pattern: it
 * checks ocx, throws InvalidActiveXStateException carrying its own name and the MethodInvoke kind
 * when ocx is null, and otherwise passes its arguments unchanged to the same-named member of ocx
 * and returns that member's result. Ref parameters let the control write values straight into the
 * caller's variables. No state is kept here beyond ocx, and no call order is enforced, so
 * sequences such as BeginNURBS, the AddOne members and EndNURBS run in exactly the order the
 * caller issues them.
 */
namespace AxEWDRAWLib
{
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    public partial class AxEWdraw : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// Every method in this partial class carries NoInlining, so the JIT never folds a wrapper
        /// into its caller. Each method is also virtual, so a subclass can override a single
        /// forwarded call. GetPrintArea passes four short variables by ref, so the caller's
        /// starting values reach the control and whatever the control writes comes back in the same
        /// variables.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void GetPrintArea(ref short width, ref short height, ref short offsetX, ref short offsetY)
        {
            // This guard runs before any argument reaches the control, so when it throws, width,
            // height, offsetX and offsetY keep exactly the values the caller passed in.
            if ((this.ocx == null))
            {
                // The string literal is the method name shown in the exception. If the method is
                // renamed, this literal must be changed too, or the message will name the wrong
                // member.
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPrintArea", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetPrintArea(ref width, ref height, ref offsetX, ref offsetY);
        }

        /// <summary>
        /// Has the same shape as GetPrintArea but targets the control's GetPrintPageSize member.
        /// The wrapper converts nothing, so the units and meaning of the four shorts are whatever
        /// the control writes.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void GetPrintPageSize(ref short width, ref short height, ref short offsetX, ref short offsetY)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPrintPageSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetPrintPageSize(ref width, ref height, ref offsetX, ref offsetY);
        }

        /// <summary>
        /// Takes no arguments and adds no handling of its own around the control's string.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual string GetPrintName()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPrintName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The string is returned as received, with no trimming, no check for empty and no
            // substitute for null, so callers must handle whatever the control produces.
            string _result = this.ocx.GetPrintName();
            return _result;
        }

        /// <summary>
        /// Two ref shorts are filled by the control. Each can hold only -32768 to 32767, so any
        /// larger size cannot come back through this signature.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void GetViewLogicSize(ref short width, ref short height)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetViewLogicSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetViewLogicSize(ref width, ref height);
        }

        /// <summary>
        /// Keeps the parameter names exactly as declared on the control's interface. Both values
        /// are forwarded by ref, with no scaling from one unit to another.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void GetPrinterResolution(ref short pIXELSX, ref short pIXELSY)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPrinterResolution", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetPrinterResolution(ref pIXELSX, ref pIXELSY);
        }

        /// <summary>
        /// isZoom goes to the control by value and the four bounds go by ref. The bool result is
        /// handed back untouched, and the wrapper does not reset the bounds when the result is
        /// false.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetViewWindow(ref short minX, ref short minY, ref short maxX, ref short maxY, bool isZoom)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetViewWindow", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.GetViewWindow(ref minX, ref minY, ref maxX, ref maxY, isZoom);
            return _result;
        }

        /// <summary>
        /// The three doubles are forwarded by value, and the object the control returns is handed
        /// back without inspection. Callers must cast it to whatever runtime type interop produced.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual object MakeVariant(double x, double y, double z)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MakeVariant", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            object _result = this.ocx.MakeVariant(x, y, z);
            return _result;
        }

        /// <summary>
        /// Forwards one weight per call. Nothing is collected on the .NET side, so the running
        /// count exists only inside the control and is read back through GetWeightsSize.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void AddOneWeight(double weight)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddOneWeight", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddOneWeight(weight);
        }

        /// <summary>
        /// Forwards one knot per call with no sorting or duplicate check here. Repeated or
        /// decreasing values reach the control exactly as given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void AddOneKnot(double knot)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddOneKnot", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddOneKnot(knot);
        }

        /// <summary>
        /// The multiplicity is a short, so a caller converting from int in an unchecked context
        /// wraps; for example, (short)40000 becomes -25536 before it ever reaches the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void AddOneMultiplicity(short multiplicity)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddOneMultiplicity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddOneMultiplicity(multiplicity);
        }

        /// <summary>
        /// The count comes from the control rather than from this class. Because the return type is
        /// short, any count above 32767 cannot be represented here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetKnotsSize()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetKnotsSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.GetKnotsSize();
            return _result;
        }

        /// <summary>
        /// Returns the control's weight count unchanged. It is not compared with GetKnotsSize or
        /// GetMultiplicitiesSize anywhere in this class.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetWeightsSize()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetWeightsSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.GetWeightsSize();
            return _result;
        }

        /// <summary>
        /// Returns the control's multiplicity count unchanged, with the same short range limit as
        /// the other size queries.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetMultiplicitiesSize()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetMultiplicitiesSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.GetMultiplicitiesSize();
            return _result;
        }

        /// <summary>
        /// degree and periodic are forwarded by value, and the int returned by the control is
        /// passed back without any check for failure values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int NURBS(short degree, bool periodic)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("NURBS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int _result = this.ocx.NURBS(degree, periodic);
            return _result;
        }

        /// <summary>
        /// Takes no arguments. The wrapper does not record that a NURBS sequence has begun, so
        /// nothing here stops Add calls made before or after it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void BeginNURBS()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BeginNURBS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.BeginNURBS();
        }

        /// <summary>
        /// Forwards the end of the sequence with no arguments. Any check that BeginNURBS was called
        /// first is left to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void EndNURBS()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EndNURBS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EndNURBS();
        }

        /// <summary>
        /// Forwards the entity id and returns the control's bool unchanged, so false is the only
        /// failure signal a caller receives.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetNURBS(int ent)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNURBS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.GetNURBS(ent);
            return _result;
        }

        /// <summary>
        /// Takes no entity argument, so which curve the degree describes is decided inside the
        /// control, not here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short NURBSDegree()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("NURBSDegree", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.NURBSDegree();
            return _result;
        }

        /// <summary>
        /// Like NURBSDegree, it has no entity parameter and simply relays the control's bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool NURBSIsPeriodic()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("NURBSIsPeriodic", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.NURBSIsPeriodic();
            return _result;
        }

        /// <summary>
        /// Also has no entity parameter. The bool returned is the control's own answer, with no
        /// check against GetWeightsSize.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool NURBSIsRational()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("NURBSIsRational", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.NURBSIsRational();
            return _result;
        }

        /// <summary>
        /// The short index is passed unchecked, and the weight comes back through the ref double.
        /// The bool result is the only success indicator this wrapper forwards.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetNURBSWeight(short index, ref double weight)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNURBSWeight", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.GetNURBSWeight(index, ref weight);
            return _result;
        }

        /// <summary>
        /// Same pattern as GetNURBSWeight, but for knots. Index range checking, if any, happens
        /// only in the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetNURBSKnot(short index, ref double knot)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNURBSKnot", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.GetNURBSKnot(index, ref knot);
            return _result;
        }

        /// <summary>
        /// Both index and multiplicity are shorts. The multiplicity is returned through ref
        /// alongside the bool result.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetNURBSMultiplicity(short index, ref short multiplicity)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNURBSMultiplicity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.GetNURBSMultiplicity(index, ref multiplicity);
            return _result;
        }

        /// <summary>
        /// index is a short here but an int in Get3DPtBuf, so only indexes up to 32767 can be
        /// written through this method, while reads accept the full int range.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool Set3DPtBuf(short index, double x, double y, double z)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Set3DPtBuf", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.Set3DPtBuf(index, x, y, z);
            return _result;
        }

        /// <summary>
        /// x, y and z are filled through ref. The bool result is returned unchanged, and the
        /// wrapper does not clear the coordinates when it is false.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool Get3DPtBuf(int index, ref double x, ref double y, ref double z)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Get3DPtBuf", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.Get3DPtBuf(index, ref x, ref y, ref z);
            return _result;
        }

        /// <summary>
        /// Has no return value, so the three ref doubles are the whole result and there is no
        /// success flag to test.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void CursorPos(ref double x, ref double y, ref double z)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CursorPos", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.CursorPos(ref x, ref y, ref z);
        }

        /// <summary>
        /// The solid id and distance are forwarded by value, with no sign or range check on dist in
        /// this wrapper.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool Chamfer3DSolid(int iD, double dist)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Chamfer3DSolid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.Chamfer3DSolid(iD, dist);
            return _result;
        }

        /// <summary>
        /// The colour comes back as a short chosen by the control. Layer colours from GetLayerColor
        /// use the same short type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetEntColor(int iD)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.GetEntColor(iD);
            return _result;
        }

        /// <summary>
        /// Forwards the id and widens the control's value to the declared double return type.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual double GetEntWidth(int iD)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntWidth", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The explicit cast fixes the public return type at double whatever numeric type the
            // interop member declares.
            double _result = ((double)(this.ocx.GetEntWidth(iD)));
            return _result;
        }

        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetEntLineType(int iD)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntLineType", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.GetEntLineType(iD);
            return _result;
        }

        /// <summary>
        /// Has no return value, so the caller gets no signal of whether the id was accepted.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void AddSectionID(int ent)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddSectionID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddSectionID(ent);
        }

        /// <summary>
        /// Returns the control's bool as is. The wrapper keeps no list of deleted ids, so deleting
        /// the same id twice simply reaches the control twice.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool Delete(int iD)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Delete", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.Delete(iD);
            return _result;
        }

        /// <summary>
        /// isDel is forwarded by value with ent, and the int result is relayed without
        /// interpretation.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int EntToFace(int ent, bool isDel)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EntToFace", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int _result = this.ocx.EntToFace(ent, isDel);
            return _result;
        }

        /// <summary>
        /// The short con is forwarded without validation, so any short value reaches the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void SetViewCondition(short con)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetViewCondition", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetViewCondition(con);
        }

        /// <summary>
        /// Takes no arguments and adds nothing beyond the shared null guard.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ZoomALL()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomALL", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomALL();
        }

        /// <summary>
        /// layerName is passed exactly as given. Whether names are case sensitive, and what happens
        /// with an unknown or null name, is decided by the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool SetLayerColor(string layerName, short iColor)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetLayerColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.SetLayerColor(layerName, iColor);
            return _result;
        }

        /// <summary>
        /// Follows the same pattern as SetLayerColor, forwarding the line type index as a short.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool SetLayerLineType(string layerName, short iLineType)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetLayerLineType", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.SetLayerLineType(layerName, iLineType);
            return _result;
        }

        /// <summary>
        /// dWidth is a double, whereas colour and line type are shorts. The bool result is passed
        /// back unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool SetLayerLineWidth(string layerName, double dWidth)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetLayerLineWidth", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.SetLayerLineWidth(layerName, dWidth);
            return _result;
        }

        /// <summary>
        /// Reads back the short colour for a layer name. There is no cache here, so each call goes
        /// to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetLayerColor(string layerName)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLayerColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.GetLayerColor(layerName);
            return _result;
        }

        /// <summary>
        /// Is the read counterpart of SetLayerLineType and relays the control's short.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetLayerLineType(string layerName)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLayerLineType", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.GetLayerLineType(layerName);
            return _result;
        }

        /// <summary>
        /// Forwards the name and returns the control's value cast to double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual double GetLayerLineWidth(string layerName)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLayerLineWidth", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // As in GetEntWidth, the cast pins the return type to double.
            double _result = ((double)(this.ocx.GetLayerLineWidth(layerName)));
            return _result;
        }

        /// <summary>
        /// Returns the control's on/off flag for the named layer. This class has no member that
        /// sets it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual bool GetLayerOn(string layerName)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLayerOn", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool _result = this.ocx.GetLayerOn(layerName);
            return _result;
        }

        /// <summary>
        /// The layer count is a short from the control. It is typically paired with GetLayerName to
        /// walk the layers, and this class adds no bounds checking.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short GetLayerSize()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLayerSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.GetLayerSize();
            return _result;
        }

        /// <summary>
        /// index is forwarded unchecked, and the name string is returned without any null or empty
        /// handling.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual string GetLayerName(short index)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetLayerName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string _result = this.ocx.GetLayerName(index);
            return _result;
        }

        /// <summary>
        /// Forwards the entity id and casts the control's result to double.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual double GetTransparency(int iD)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetTransparency", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            double _result = ((double)(this.ocx.GetTransparency(iD)));
            return _result;
        }

        /// <summary>
        /// mode is forwarded as a short with no validation of allowed values.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void SetViewDisplayMode(short mode)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetViewDisplayMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetViewDisplayMode(mode);
        }

        /// <summary>
        /// dx and dy are shorts, so each pan step is limited to -32768 to 32767 as passed in.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ViewPan(short dx, short dy)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ViewPan", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ViewPan(dx, dy);
        }

        /// <summary>
        /// The four shorts are forwarded in the order minX, minY, maxX, maxY. The wrapper does not
        /// swap them when min is greater than max.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ZoomWin(short minX, short minY, short maxX, short maxY)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ZoomWin", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ZoomWin(minX, minY, maxX, maxY);
        }

        /// <summary>
        /// Has the same signature as ZoomWin but calls a different member of the control. The point
        /// order x1, y1, x2, y2 is forwarded unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void Zoom(short x1, short y1, short x2, short y2)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Zoom", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Zoom(x1, y1, x2, y2);
        }

        /// <summary>
        /// axis is a short, while angle and the pivot x, y, z are doubles. All five are forwarded
        /// by value with no unit conversion.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void ViewRotate(short axis, double angle, double x, double y, double z)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ViewRotate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ViewRotate(axis, angle, x, y, z);
        }

        /// <summary>
        /// The selection count comes back as an int, unlike the short counts of the layer and NURBS
        /// queries.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int GetSelectEntSize()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSelectEntSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int _result = this.ocx.GetSelectEntSize();
            return _result;
        }

        /// <summary>
        /// index is an int to match GetSelectEntSize. It is passed through unchecked and the entity
        /// id is returned as received.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual int GetSelectEnt(int index)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetSelectEnt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int _result = this.ocx.GetSelectEnt(index);
            return _result;
        }

        /// <summary>
        /// The bool is forwarded as is. The wrapper tracks no lock state, so a lock followed by
        /// another lock reaches the control twice.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void LockScreen(bool isLock)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("LockScreen", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LockScreen(isLock);
        }

        /// <summary>
        /// The three doubles are not clamped or scaled here, and the short colour index is relayed
        /// from the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual short RGBToIndex(double red, double green, double blue)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RGBToIndex", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            short _result = this.ocx.RGBToIndex(red, green, blue);
            return _result;
        }

        /// <summary>
        /// Forwards the point type, colour and scale by value, with no check that color is a valid
        /// index from RGBToIndex.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(MethodImplOptions.NoInlining)]
        public virtual void SetPointStyle(short pointtype, short color, double scale)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetPointStyle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetPointStyle(pointtype, color, scale);
        }
    }
}
