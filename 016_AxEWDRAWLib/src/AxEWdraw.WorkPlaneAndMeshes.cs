#pragma warning disable 1591

namespace AxEWDRAWLib {
    
    
    /// <summary>
    /// 將 Windows ActiveX 控制項公開為 Windows Form 控制項。
    /// </summary>
    public partial class AxEWdraw : System.Windows.Forms.AxHost {
        
        /// <summary>
        /// level is forwarded as given with no range check here, so any short value, including zero
        /// or a negative one, reaches the control.
        /// </summary>
        public virtual void SetShapeSmooth(short level) {
            // The guard comes first so that a call made while ocx is null fails with
            // InvalidActiveXStateException rather than a NullReferenceException on the forwarding
            // line. The string argument names the method being called, and the same pattern opens
            // every method below.
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetShapeSmooth", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetShapeSmooth(level);
        }
        
        /// <summary>
        /// origin and vec are typed object, so whatever the caller supplies is marshaled to the
        /// control as a VARIANT without any shape, length or null check in this wrapper.
        /// </summary>
        public virtual void SetWorkPlane(object origin, object vec) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetWorkPlane", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetWorkPlane(origin, vec);
        }
        
        /// <summary>
        /// The command text is forwarded unchanged; a null or empty string is not rejected here,
        /// and nothing is returned, so this call gives the caller no success signal.
        /// </summary>
        public virtual void SendCommandStr(string commandstr) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SendCommandStr", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SendCommandStr(commandstr);
        }
        
        /// <summary>
        /// The int comes straight from the control, and this wrapper gives no meaning of its own to
        /// zero or negative results.
        /// </summary>
        public virtual int ToDrawWedge() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToDrawWedge", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.ToDrawWedge();
            return p0;
        }
        
        /// <summary>
        /// No copy of isOn is kept in this class; IsUCS below asks the control each time instead of
        /// reading a cached flag.
        /// </summary>
        public virtual void EnableUCS(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableUCS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableUCS(isOn);
        }
        
        /// <summary>
        /// Only the flag is forwarded, and nothing is returned to confirm the setting took effect.
        /// </summary>
        public virtual void SetOldPts2BSPline(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetOldPts2BSPline", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetOldPts2BSPline(isOn);
        }
        
        /// <summary>
        /// Takes no arguments, so anything this call depends on must already be held by the
        /// control; the wrapper passes nothing.
        /// </summary>
        public virtual void SetWorkPlaneBySolid() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetWorkPlaneBySolid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetWorkPlaneBySolid();
        }
        
        /// <summary>
        /// Like SetWorkPlane, the single origin object is passed through as a VARIANT with no
        /// validation here.
        /// </summary>
        public virtual void SetWorkPlaneOrgPt(object origin) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetWorkPlaneOrgPt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetWorkPlaneOrgPt(origin);
        }
        
        /// <summary>
        /// All twelve values are ref parameters, so the caller must pass initialized variables, as
        /// C# requires for ref. The caller then reads the control's output in the same order,
        /// grouped by name as origin, vec, xDir and yDir triples.
        /// </summary>
        public virtual void GetWorkPlane(ref double orgX, ref double orgY, ref double orgZ, ref double vx, ref double vy, ref double vz, ref double xDirX, ref double xDirY, ref double xDirZ, ref double yDirX, ref double yDirY, ref double yDirZ) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetWorkPlane", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.GetWorkPlane(ref orgX, ref orgY, ref orgZ, ref vx, ref vy, ref vz, ref xDirX, ref xDirY, ref xDirZ, ref yDirX, ref yDirY, ref yDirZ);
        }
        
        /// <summary>
        /// The input point is passed by value and the converted point comes back through wcsX, wcsY
        /// and wcsZ. For example, passing (1, 2, 3) leaves the control's result for that point in
        /// the caller's three variables.
        /// </summary>
        public virtual void UCS2WCS(double ucsX, double ucsY, double ucsZ, ref double wcsX, ref double wcsY, ref double wcsZ) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UCS2WCS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.UCS2WCS(ucsX, ucsY, ucsZ, ref wcsX, ref wcsY, ref wcsZ);
        }
        
        /// <summary>
        /// Mirrors UCS2WCS with the roles swapped: the three wcs values go in by value and the
        /// three ucs ref variables receive the result.
        /// </summary>
        public virtual void WCS2UCS(double wcsX, double wcsY, double wcsZ, ref double ucsX, ref double ucsY, ref double ucsZ) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WCS2UCS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.WCS2UCS(wcsX, wcsY, wcsZ, ref ucsX, ref ucsY, ref ucsZ);
        }
        
        /// <summary>
        /// The result is read from the control on every call; nothing is cached here.
        /// </summary>
        public virtual bool IsUCS() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsUCS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.IsUCS();
            return p0;
        }
        
        /// <summary>
        /// Forwards the flag only; there is no matching getter in this part of the class.
        /// </summary>
        public virtual void EnableDisplayLenAng(bool isOn) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableDisplayLenAng", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableDisplayLenAng(isOn);
        }
        
        /// <summary>
        /// ent and divNum go through unchanged, with no check here for a zero or negative divNum.
        /// The control's bool result is returned as is.
        /// </summary>
        public virtual bool DivideEnt(int ent, int divNum) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DivideEnt", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.DivideEnt(ent, divNum);
            return p0;
        }
        
        /// <summary>
        /// Three double coordinates go in and two int screen values come back through sX and sY,
        /// which the caller must initialize because they are ref.
        /// </summary>
        public virtual void Coordinate2Screen(double cx, double cy, double cz, ref int sX, ref int sY) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Coordinate2Screen", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.Coordinate2Screen(cx, cy, cz, ref sX, ref sY);
        }
        
        /// <summary>
        /// The name string is forwarded unchanged and the control's bool is returned. The wrapper
        /// holds no list of names of its own, so the answer depends entirely on the attached
        /// control.
        /// </summary>
        public virtual bool IsSupportFunction(string sfname) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("IsSupportFunction", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.IsSupportFunction(sfname);
            return p0;
        }
        
        /// <summary>
        /// Forwards the flag only; the wrapper keeps no record of whether it was enabled.
        /// </summary>
        public virtual void AbsoluteAnimation(bool isEnable) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AbsoluteAnimation", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AbsoluteAnimation(isEnable);
        }
        
        /// <summary>
        /// The five object arguments are passed as VARIANTs without inspection, and angle is
        /// forwarded as the same double with no unit conversion here.
        /// </summary>
        public virtual void SetAnimationAx3(int ent, object origin, object vec, object xDir, object ax1origin, object ax1vec, double angle) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetAnimationAx3", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetAnimationAx3(ent, origin, vec, xDir, ax1origin, ax1vec, angle);
        }
        
        /// <summary>
        /// Takes no arguments and returns the control's int unchanged.
        /// </summary>
        public virtual int NetworkSrf() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("NetworkSrf", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.NetworkSrf();
            return p0;
        }
        
        /// <summary>
        /// Returns nothing, so a duplicate or unknown ent produces no signal through this wrapper.
        /// </summary>
        public virtual void AddIDToBuffer(int ent) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddIDToBuffer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AddIDToBuffer(ent);
        }
        
        /// <summary>
        /// iMaxDeg is forwarded as given; no bounds are applied in this class.
        /// </summary>
        public virtual void SetEdge2SurfaceMaxDegree(short iMaxDeg) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEdge2SurfaceMaxDegree", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetEdge2SurfaceMaxDegree(iMaxDeg);
        }
        
        /// <summary>
        /// The parameter keeps the name iMaxDeg here, and its value is forwarded to
        /// SetEdge2SurfaceMaxSeg unchanged.
        /// </summary>
        public virtual void SetEdge2SurfaceMaxSeg(short iMaxDeg) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEdge2SurfaceMaxSeg", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetEdge2SurfaceMaxSeg(iMaxDeg);
        }
        
        /// <summary>
        /// tol is passed as given, including zero or negative values, and the control's bool result
        /// is returned untouched.
        /// </summary>
        public virtual bool SetVARIANT_BOOLOperationTolerance(double tol) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetVARIANT_BOOLOperationTolerance", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.SetVARIANT_BOOLOperationTolerance(tol);
            return p0;
        }
        
        /// <summary>
        /// Takes no arguments and returns the control's int unchanged.
        /// </summary>
        public virtual int MakeSolidFromFaces() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MakeSolidFromFaces", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.MakeSolidFromFaces();
            return p0;
        }
        
        /// <summary>
        /// The colour arrives as three separate ints and is not clamped to any range here. The
        /// texture coordinates tU and tV are forwarded as given, and the control's int result is
        /// returned.
        /// </summary>
        public virtual int MeshAddOnlyNewVertex(double x, double y, double z, int cRed, int cGreen, int cBlue, double tU, double tV) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MeshAddOnlyNewVertex", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.MeshAddOnlyNewVertex(x, y, z, cRed, cGreen, cBlue, tU, tV);
            return p0;
        }
        
        /// <summary>
        /// v1, v2 and v3 are ints forwarded as given. The normal (nx, ny, nz) is not normalized or
        /// checked for zero length in this wrapper.
        /// </summary>
        public virtual int MeshAddIndexTriangle(int v1, int v2, int v3, double nx, double ny, double nz) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MeshAddIndexTriangle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.MeshAddIndexTriangle(v1, v2, v3, nx, ny, nz);
            return p0;
        }
        
        /// <summary>
        /// Takes no mesh id, unlike EnableMeshColorMode further down, which passes a meshid along
        /// with the flag.
        /// </summary>
        public virtual void MeshColorMode(bool isColorMode) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MeshColorMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MeshColorMode(isColorMode);
        }
        
        /// <summary>
        /// The file name is forwarded unchanged and nothing is returned. SetMeshTextureFile below
        /// takes a meshid and does return a bool.
        /// </summary>
        public virtual void MeshTextureFile(string texturefile) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MeshTextureFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MeshTextureFile(texturefile);
        }
        
        /// <summary>
        /// meshid goes in unchanged and the control's int result is returned as is.
        /// </summary>
        public virtual int ConvertMeshToSolid(int meshid) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ConvertMeshToSolid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.ConvertMeshToSolid(meshid);
            return p0;
        }
        
        /// <summary>
        /// Both ints are forwarded in the order given, ent first and surface second.
        /// </summary>
        public virtual int Split3DSolidBySurface(int ent, int surface) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Split3DSolidBySurface", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.Split3DSolidBySurface(ent, surface);
            return p0;
        }
        
        /// <summary>
        /// offset is passed as given, with no sign or range check here.
        /// </summary>
        public virtual int Impress(int ent, int face, double offset) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Impress", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.Impress(ent, face, offset);
            return p0;
        }
        
        /// <summary>
        /// Same argument shape as Impress, except the third value is named depth. It is likewise
        /// forwarded without checks.
        /// </summary>
        public virtual int ImpressWithHole(int ent, int face, double depth) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ImpressWithHole", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.ImpressWithHole(ent, face, depth);
            return p0;
        }
        
        /// <summary>
        /// The count is fetched from the control on each call, so it reflects any vertices added
        /// through the other mesh methods only as far as the control reports them.
        /// </summary>
        public virtual int GetMeshVertexSize(int meshid) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetMeshVertexSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.GetMeshVertexSize(meshid);
            return p0;
        }
        
        /// <summary>
        /// As with the vertex count, nothing is cached and every call queries the control again.
        /// </summary>
        public virtual int GetMeshTriangleSize(int meshid) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetMeshTriangleSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.GetMeshTriangleSize(meshid);
            return p0;
        }
        
        /// <summary>
        /// Eight ref parameters receive the vertex data: three coordinates, three colour ints and
        /// two texture values. The caller should check the bool result before trusting them, since
        /// this wrapper does not inspect it.
        /// </summary>
        public virtual bool GetMeshVertex(int meshid, int index, ref double x, ref double y, ref double z, ref int cRed, ref int cGreen, ref int cBlue, ref double u, ref double v) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetMeshVertex", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.GetMeshVertex(meshid, index, ref x, ref y, ref z, ref cRed, ref cGreen, ref cBlue, ref u, ref v);
            return p0;
        }
        
        /// <summary>
        /// The three ints and the normal come back through ref parameters. The bool result is
        /// returned as the control gave it.
        /// </summary>
        public virtual bool GetMeshTriangle(int meshid, int index, ref int n1, ref int n2, ref int n3, ref double nx, ref double ny, ref double nz) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetMeshTriangle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.GetMeshTriangle(meshid, index, ref n1, ref n2, ref n3, ref nx, ref ny, ref nz);
            return p0;
        }
        
        /// <summary>
        /// Takes the same values as GetMeshVertex in the same order, but by value, so a vertex read
        /// there can be written back by passing the same variables here.
        /// </summary>
        public virtual bool SetMeshVertex(int meshid, int index, double x, double y, double z, int cRed, int cGreen, int cBlue, double u, double v) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetMeshVertex", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.SetMeshVertex(meshid, index, x, y, z, cRed, cGreen, cBlue, u, v);
            return p0;
        }
        
        /// <summary>
        /// Parameter order matches GetMeshTriangle, with the values passed by value instead of ref.
        /// </summary>
        public virtual bool SetMeshTriangle(int meshid, int index, int n1, int n2, int n3, double nx, double ny, double nz) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetMeshTriangle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.SetMeshTriangle(meshid, index, n1, n2, n3, nx, ny, nz);
            return p0;
        }
        
        /// <summary>
        /// Only meshid and index are forwarded; the control's bool is the sole indication of
        /// whether anything was removed.
        /// </summary>
        public virtual bool DeleteMeshTriangle(int meshid, int index) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteMeshTriangle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.DeleteMeshTriangle(meshid, index);
            return p0;
        }
        
        /// <summary>
        /// Unlike MeshAddOnlyNewVertex, this call also carries a meshid. The control's int result
        /// is returned unchanged.
        /// </summary>
        public virtual int AddMeshVertex(int meshid, double x, double y, double z, int cRed, int cGreen, int cBlue, double u, double v) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddMeshVertex", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.AddMeshVertex(meshid, x, y, z, cRed, cGreen, cBlue, u, v);
            return p0;
        }
        
        /// <summary>
        /// Takes no mesh id; EnableMeshUVMode below is the variant that passes one.
        /// </summary>
        public virtual void MeshUVMode(bool isUVMode) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MeshUVMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.MeshUVMode(isUVMode);
        }
        
        /// <summary>
        /// meshid and the flag are forwarded in that order, and nothing is returned.
        /// </summary>
        public virtual void EnableMeshUVMode(int meshid, bool isUVMode) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableMeshUVMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableMeshUVMode(meshid, isUVMode);
        }
        
        /// <summary>
        /// Same shape as EnableMeshUVMode, forwarding meshid and the colour flag with no return
        /// value.
        /// </summary>
        public virtual void EnableMeshColorMode(int meshid, bool isColorMode) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("EnableMeshColorMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.EnableMeshColorMode(meshid, isColorMode);
        }
        
        /// <summary>
        /// Takes no arguments and returns the control's int as is.
        /// </summary>
        public virtual int MakeTINMesh() {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MakeTINMesh", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.MakeTINMesh();
            return p0;
        }
        
        /// <summary>
        /// mode is forwarded as a short with no check here against any set of allowed values.
        /// </summary>
        public virtual void SetVARIANT_BOOLOperationTolMode(short mode) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetVARIANT_BOOLOperationTolMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetVARIANT_BOOLOperationTolMode(mode);
        }
        
        /// <summary>
        /// ss is typed object, so it is marshaled to the control as a VARIANT without inspection.
        /// The int result is returned unchanged.
        /// </summary>
        public virtual int MakeSS(object ss) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MakeSS", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.MakeSS(ss);
            return p0;
        }
        
        /// <summary>
        /// Same triangle data as MeshAddIndexTriangle, plus a leading meshid. n1 to n3 and the
        /// normal are forwarded without validation.
        /// </summary>
        public virtual int AddMeshTriangle(int meshid, int n1, int n2, int n3, double nx, double ny, double nz) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddMeshTriangle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int p0;
            p0 = this.ocx.AddMeshTriangle(meshid, n1, n2, n3, nx, ny, nz);
            return p0;
        }
        
        /// <summary>
        /// The string is returned exactly as the control gave it. This wrapper does not turn a null
        /// or empty result into anything else.
        /// </summary>
        public virtual string GetMeshTextureFile(int meshid) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetMeshTextureFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string p0;
            p0 = this.ocx.GetMeshTextureFile(meshid);
            return p0;
        }
        
        /// <summary>
        /// All seven outputs are ref parameters the caller must initialize. mode comes back as a
        /// short and the six doubles in repeat, origin, scale order.
        /// </summary>
        public virtual bool GetMeshTextureParameter(int meshid, ref short mode, ref double urepeat, ref double vrepeat, ref double uorigin, ref double vorigin, ref double uscale, ref double vscale) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetMeshTextureParameter", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.GetMeshTextureParameter(meshid, ref mode, ref urepeat, ref vrepeat, ref uorigin, ref vorigin, ref uscale, ref vscale);
            return p0;
        }
        
        /// <summary>
        /// The argument order matches GetMeshTextureParameter, so values read there can be passed
        /// straight back here by value.
        /// </summary>
        public virtual bool SetMeshTextureParameter(int meshid, short mode, double urepeat, double vrepeat, double uorigin, double vorigin, double uscale, double vscale) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetMeshTextureParameter", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.SetMeshTextureParameter(meshid, mode, urepeat, vrepeat, uorigin, vorigin, uscale, vscale);
            return p0;
        }
        
        /// <summary>
        /// Returns the control's bool, unlike the meshless MeshTextureFile above, which returns
        /// nothing. texturefile is forwarded unchanged.
        /// </summary>
        public virtual bool SetMeshTextureFile(int meshid, string texturefile) {
            if ((this.ocx == null)) {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetMeshTextureFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool p0;
            p0 = this.ocx.SetMeshTextureFile(meshid, texturefile);
            return p0;
        }
    }
}
#pragma warning restore 1591
