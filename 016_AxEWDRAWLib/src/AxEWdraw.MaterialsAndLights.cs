// AxBeltaDex (namespace AxDorneNia) was another name for the same wrapper: its members are the rest of
// AxEWDRAWLib.AxEWdraw, so it is joined to it here as one more part.
namespace AxEWDRAWLib
{
    using System.Windows.Forms;

    public partial class AxEWdraw : AxHost
    {
        /// <summary>
        /// Computes nothing in managed code: the control works out the ellipse centre and writes cx
        /// and cy straight into the caller's variables, because both are passed through by ref.
        /// NoInlining stops the JIT from folding this body into callers, so the method keeps its
        /// own stack frame; virtual lets a subclass intercept the call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Cal2DEllipseCenter(double x1, double y1, double x2, double y2, double rad1, double rad2, double phi, bool isclockwise, ref double cx, ref double cy)
        {
            // The guard runs before any argument is used. If no control object is held, the caller
            // gets InvalidActiveXStateException marked as a method invoke, and cx and cy keep
            // whatever they held on entry.
            if (this.ocx == null)
            {
                // The message text is produced by StringDecoder.Decode only when this throw
                // happens, so a successful call never pays for that lookup.
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2282), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The control's bool is returned unchanged. The wrapper does not check whether cx and
            // cy were written when the result is false.
            bool returnValue = this.ocx.Cal2DEllipseCenter(x1, y1, x2, y2, rad1, rad2, phi, isclockwise, ref cx, ref cy);
            return returnValue;
        }

        /// <summary>
        /// Returns the control's int with no mapping or range check. The ten arguments cross in the
        /// order they arrive, so swapping the (x1, y1) and (x2, y2) pairs at the call site changes
        /// what the control receives.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Make2DEllipseByTwoPt(double cx, double cy, double x1, double y1, double x2, double y2, double rad1, double rad2, double phi, bool isclockwise)
        {
            // This is the same null check that guards its neighbours. A caller holding a wrapper
            // whose control object is absent fails here, before any geometry is sent.
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2322), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.Make2DEllipseByTwoPt(cx, cy, x1, y1, x2, y2, rad1, rad2, phi, isclockwise);
            return returnValue;
        }

        /// <summary>
        /// The int channels are not clamped. A value such as 300 or -1 reaches the control exactly
        /// as given, so any limit on r, g and b is applied inside the control, not here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Make3DSolidPureColor(bool isOn, int r, int g, int b)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2366), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // isOn is forwarded alongside the colour, so a call with isOn false still carries r, g
            // and b across. The result the caller sees is whatever bool the control returns.
            bool returnValue = this.ocx.Make3DSolidPureColor(isOn, r, g, b);
            return returnValue;
        }

        /// <summary>
        /// The method returns nothing, so the only failure this wrapper raises itself is the
        /// missing-control exception. Anything that goes wrong further in surfaces only through the
        /// ocx call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void EnableImpDxfToOneWire(bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2410), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableImpDxfToOneWire(isOn);
        }

        /// <summary>
        /// ent is an int handle passed through untouched. The wrapper does not look it up, so for a
        /// handle that names nothing the answer is whatever the control decides.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Is3DSolid(int ent)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2456), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.Is3DSolid(ent);
            return returnValue;
        }

        /// <summary>
        /// Neither percent nor the colour is stored here. Any ordering or accumulation across
        /// repeated calls, together with MakeGradientColorFace and ClearGradientColor, is left
        /// entirely to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AddGradientColor(int percent, int r, int g, int b)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2478), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // percent is forwarded as given, with no check against a 0 to 100 range. For example,
            // 150 reaches the control as 150.
            bool returnValue = this.ocx.AddGradientColor(percent, r, g, b);
            return returnValue;
        }

        /// <summary>
        /// type is an int code the wrapper does not interpret. Both ent and type are handed over as
        /// they are, and the bool result comes back unaltered.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool MakeGradientColorFace(int ent, int type)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2514), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.MakeGradientColorFace(ent, type);
            return returnValue;
        }

        /// <summary>
        /// Takes no arguments and returns nothing. Calling it with no control attached is the one
        /// case the wrapper itself turns into an exception.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ClearGradientColor()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2560), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ClearGradientColor();
        }

        /// <summary>
        /// Like ClearLinesCloud below, this is a bare forward. The only logic in the wrapper is the
        /// attachment check.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ClearPtsCloud()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2600), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ClearPtsCloud();
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ClearLinesCloud()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2630), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ClearLinesCloud();
        }

        /// <summary>
        /// tID identifies the target and text goes across unchanged. A null string is not replaced
        /// or rejected here, so it reaches the control as null.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetFlatText(int tID, string text)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2664), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetFlatText(tID, text);
            return returnValue;
        }

        /// <summary>
        /// r, g and b are ref, so C# requires the caller to assign them before the call. The
        /// control then overwrites them in the caller's own variables. On a false result their
        /// contents are whatever the control left.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetRGBColor(int ent, ref int r, ref int g, ref int b)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2690), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetRGBColor(ent, ref r, ref g, ref b);
            return returnValue;
        }

        /// <summary>
        /// The flag is sent on each call with no caching. Calling twice with the same value makes
        /// two identical requests to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void MiddleButtonOrbit(bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2716), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MiddleButtonOrbit(isOn);
        }

        /// <summary>
        /// The int comes straight from the control. The wrapper gives no special meaning to zero or
        /// negative values, so any sentinel convention is the control's.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetCurrentEnt()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2754), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetCurrentEnt();
            return returnValue;
        }

        /// <summary>
        /// Like MiddleButtonOrbit, this is a single bool toggle forwarded as is. The wrapper keeps
        /// no record of the current setting, so a caller wanting the state must track it.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void LockMouseWheel(bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2784), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LockMouseWheel(isOn);
        }

        /// <summary>
        /// tol is forwarded without validation. Zero or a negative tolerance reaches the control
        /// exactly as passed, together with the isOn flag.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetCheckCollisionOverFace(bool isOn, double tol)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2816), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetCheckCollisionOverFace(isOn, tol);
        }

        /// <summary>
        /// The point is given as three separate doubles here, unlike the object-typed points used
        /// by CreateFlatTextByPt and the light methods.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool IsPointInFace(int ent, double x, double y, double z)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2870), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.IsPointInFace(ent, x, y, z);
            return returnValue;
        }

        /// <summary>
        /// pt is typed object and handed over without inspection, so its shape must match what the
        /// control expects. The string and font arguments and the int colour channels are likewise
        /// not checked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int CreateFlatTextByPt(string str, string font, object pt, int fontsize, int tR, int tG, int tB)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2900), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The int handle returned by the control is passed back unchanged. The wrapper does
            // not record it, so keeping track of created text is the caller's job.
            int returnValue = this.ocx.CreateFlatTextByPt(str, font, pt, fontsize, tR, tG, tB);
            return returnValue;
        }

        /// <summary>
        /// Shows nothing itself. The call is delegated in full once the control is confirmed
        /// present.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void AboutBox()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2940), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AboutBox();
        }

        /// <summary>
        /// Both handles are forwarded in order, so ent1 and ent2 are not interchangeable from the
        /// wrapper's side. The int result is returned unmapped.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Split3DSolidBySolid(int ent1, int ent2)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(2960), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.Split3DSolidBySolid(ent1, ent2);
            return returnValue;
        }

        /// <summary>
        /// Eight arguments pass in the declared order; the wrapper does not check the file path. In
        /// particular scaleU/scaleV and urepeat/vrepeat are easy to swap at a call site, since all
        /// are plain doubles.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetTexFaceOfSolid(string file, double uorigin, double vorigin, double urepeat, double vrepeat, double scaleU, double scaleV, double transparency)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3002), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetTexFaceOfSolid(file, uorigin, vorigin, urepeat, vrepeat, scaleU, scaleV, transparency);
        }

        /// <summary>
        /// Takes no arguments. The wrapper forwards the call without examining any earlier
        /// SetTexFaceOfSolid call, so any ordering requirement between the two is enforced, if at
        /// all, by the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ToDrawTexFaceOfSolid()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3040), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToDrawTexFaceOfSolid();
        }

        /// <summary>
        /// The path string is not normalised or checked for existence. The bool the control returns
        /// is the only success signal.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetTexLibPath(string path)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3084), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetTexLibPath(path);
            return returnValue;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void RemoveAllTex()
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3114), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.RemoveAllTex();
        }

        /// <summary>
        /// ang is forwarded as a raw double. Nothing here converts between degrees and radians, so
        /// the unit is whatever the control uses.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetTextureAngle(double ang)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3142), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetTextureAngle(ang);
        }

        /// <summary>
        /// type is an int code the wrapper passes without interpretation or range checking.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDimAZIN(int type)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3176), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetDimAZIN(type);
        }

        /// <summary>
        /// The islockdel flag is forwarded unchanged. As with the other toggles, no copy of the
        /// setting is kept on the managed side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void LockDelKey(bool islockdel)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3200), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.LockDelKey(islockdel);
        }

        /// <summary>
        /// Neither the handle nor the material name is checked. A name that has not been added with
        /// AddMaterial still reaches the control, and since the method is void, no success flag
        /// comes back to the caller.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetEntMaterial(int ent, string material)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3224), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetEntMaterial(ent, material);
        }

        /// <summary>
        /// Void, so the caller cannot tell from this wrapper whether the library was written. By
        /// contrast, LoadMaterialLib below returns a bool.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SaveMaterialLib(string libname)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3256), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SaveMaterialLib(libname);
        }

        /// <summary>
        /// The parameter spelled libnam is forwarded as is. The bool result is the only way the
        /// caller learns whether loading worked.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool LoadMaterialLib(string libnam)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3290), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.LoadMaterialLib(libnam);
            return returnValue;
        }

        /// <summary>
        /// The material name is the key used by the Set and Get material methods that follow. The
        /// wrapper does not check it for duplicates or emptiness, so a second add of the same name
        /// is left to the control.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AddMaterial(string material)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3324), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.AddMaterial(material);
            return returnValue;
        }

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool DeleteMaterial(string material)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3350), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.DeleteMaterial(material);
            return returnValue;
        }

        /// <summary>
        /// The colour channels are short, so an int variable needs an explicit cast. In an
        /// unchecked context (short)70000 becomes 4464, which is the value the control then
        /// receives. diffuseCoef and isOn pass as given.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetDiffuseOfMaterial(string material, double diffuseCoef, short r, short g, short b, bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3382), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetDiffuseOfMaterial(material, diffuseCoef, r, g, b, isOn);
            return returnValue;
        }

        /// <summary>
        /// Same shape as SetDiffuseOfMaterial: a name, a coefficient, three short channels and a
        /// flag, all forwarded in order with no clamping.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetAmbientOfMaterial(string material, double ambientCoef, short r, short g, short b, bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3426), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetAmbientOfMaterial(material, ambientCoef, r, g, b, isOn);
            return returnValue;
        }

        /// <summary>
        /// The wrapper does no range check on specularCoef or the channels. A negative coefficient
        /// arrives at the control unchanged.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetSpecularOfMaterial(string material, double specularCoef, short r, short g, short b, bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3470), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetSpecularOfMaterial(material, specularCoef, r, g, b, isOn);
            return returnValue;
        }

        /// <summary>
        /// Forwards the emissive values in the same order as the other three colour setters, so the
        /// Get counterpart can return them in the same slots.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetEmissiveOfMaterial(string material, double emissiveCoef, short r, short g, short b, bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3516), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetEmissiveOfMaterial(material, emissiveCoef, r, g, b, isOn);
            return returnValue;
        }

        /// <summary>
        /// Only a name and one coefficient, with no colour or flag. The double is passed through
        /// unmodified.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetShininessOfMaterial(string material, double shininessCoef)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3562), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetShininessOfMaterial(material, shininessCoef);
            return returnValue;
        }

        /// <summary>
        /// Like SetShininessOfMaterial, this sends one coefficient per material name, with no
        /// validation here.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetEnvReflexionOfMaterial(string material, double envreflexionCoef)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3610), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetEnvReflexionOfMaterial(material, envreflexionCoef);
            return returnValue;
        }

        /// <summary>
        /// All five outputs are ref, not out, so each must be definitely assigned before the call
        /// even though the control overwrites them. A typical call initialises them to 0 and false
        /// first.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetDiffuseOfMaterial(string material, ref double diffuseCoef, ref short r, ref short g, ref short b, ref bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3664), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The ref variables are handed straight to the control, so the caller sees the written
            // values the moment this returns. No copy is kept in the wrapper.
            bool returnValue = this.ocx.GetDiffuseOfMaterial(material, ref diffuseCoef, ref r, ref g, ref b, ref isOn);
            return returnValue;
        }

        /// <summary>
        /// Mirrors SetAmbientOfMaterial: the output slots come back in the same order the setter
        /// takes them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetAmbientOfMaterial(string material, ref double ambientCoef, ref short r, ref short g, ref short b, ref bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3708), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetAmbientOfMaterial(material, ref ambientCoef, ref r, ref g, ref b, ref isOn);
            return returnValue;
        }

        /// <summary>
        /// On a false result the wrapper leaves the ref values as the control left them. A caller
        /// should check the bool before trusting them.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetSpecularOfMaterial(string material, ref double specularCoef, ref short r, ref short g, ref short b, ref bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3752), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetSpecularOfMaterial(material, ref specularCoef, ref r, ref g, ref b, ref isOn);
            return returnValue;
        }

        /// <summary>
        /// Returns the emissive values through the caller's variables, with the same ref rules as
        /// the other material getters.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetEmissiveOfMaterial(string material, ref double emissiveCoef, ref short r, ref short g, ref short b, ref bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3798), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetEmissiveOfMaterial(material, ref emissiveCoef, ref r, ref g, ref b, ref isOn);
            return returnValue;
        }

        /// <summary>
        /// The single ref double is written by the control. Its prior value is only a required
        /// placeholder.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetShininessOfMaterial(string material, ref double shininessCoef)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3844), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetShininessOfMaterial(material, ref shininessCoef);
            return returnValue;
        }

        /// <summary>
        /// Paired with SetEnvReflexionOfMaterial, and follows the same single-coefficient ref
        /// pattern as GetShininessOfMaterial.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetEnvReflexionOfMaterial(string material, ref double envreflexionCoef)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3892), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetEnvReflexionOfMaterial(material, ref envreflexionCoef);
            return returnValue;
        }

        /// <summary>
        /// type is short, so an int code needs an explicit cast at the call site. The wrapper does
        /// not interpret the code.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetMaterialType(string material, short type)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3946), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetMaterialType(material, type);
            return returnValue;
        }

        /// <summary>
        /// The ref short must be initialised by the caller and is overwritten by the control. The
        /// bool tells whether that write is meaningful.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetMaterialType(string material, ref short type)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(3980), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetMaterialType(material, ref type);
            return returnValue;
        }

        /// <summary>
        /// dir is typed object and passed without inspection, so null or a wrongly sized array
        /// reaches the control unchanged. The name given here is the key used later by SetLightOn
        /// and DeleteLight.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AddDirectionalLight(string name, short r, short g, short b, object dir)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(4014), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.AddDirectionalLight(name, r, g, b, dir);
            return returnValue;
        }

        /// <summary>
        /// The light is addressed by name only. The wrapper keeps no table of lights, so an unknown
        /// name is judged by the control, whose bool is returned.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetLightOn(string name, bool isOn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(4056), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetLightOn(name, isOn);
            return returnValue;
        }

        /// <summary>
        /// Deletion is by name, and the wrapper does not track which names exist. Deleting twice
        /// sends two identical requests and returns both of the control's answers.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool DeleteLight(string name)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(4080), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.DeleteLight(name);
            return returnValue;
        }

        /// <summary>
        /// pos is an untyped object like dir in AddDirectionalLight. fact1 and fact2 are forwarded
        /// as plain doubles, in order, with no check on sign or range.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AddPositionalLight(string name, short r, short g, short b, object pos, double fact1, double fact2)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(4106), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.AddPositionalLight(name, r, g, b, pos, fact1, fact2);
            return returnValue;
        }

        /// <summary>
        /// This has the widest signature among the light methods: pos and dir are both object, so
        /// swapping them compiles without error. ang, fact1, fact2 and cn are forwarded in that
        /// order, with no check on sign or range.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AddSpotLight(string name, short r, short g, short b, object pos, object dir, double ang, double fact1, double fact2, double cn)
        {
            if (this.ocx == null)
            {
                throw new AxHost.InvalidActiveXStateException(EncodedStrings.StringDecoder.Decode(4146), AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The bool result is the control's own. The wrapper neither stores the light nor rolls
            // anything back on false.
            bool returnValue = this.ocx.AddSpotLight(name, r, g, b, pos, dir, ang, fact1, fact2, cn);
            return returnValue;
        }
    }
}
