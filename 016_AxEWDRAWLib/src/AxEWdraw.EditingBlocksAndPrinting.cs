#pragma warning disable CA1303, CS1591, 618, 419, 1573, 8981
namespace AxEWDRAWLib
{
    public partial class AxEWdraw : System.Windows.Forms.AxHost
    {

        /// <summary>
        /// Get the last selected point&apos;s display type
        /// </summary>
        /// <param name="pointtype">
        /// output param: point type
        /// </param>
        /// <param name="color">
        /// output param: point color
        /// </param>
        /// <param name="scale">
        /// output param: display scale
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void GetPointStyle(ref short pointtype, ref short color, ref double scale)
        {
            // Every wrapper starts with this guard because the ocx field is null until the control
            // has been created and activated. Calling before then raises
            // InvalidActiveXStateException naming this method and the invoke kind, instead of a
            // NullReferenceException.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPointStyle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The three ref arguments go straight to the control and are overwritten there. Their
            // values on entry are not read by this wrapper, so callers may pass zeros.
            this.ocx.GetPointStyle(ref pointtype, ref color, ref scale);
        }

        /// <summary>
        /// Draw 3d text
        /// </summary>
        /// <param name="str">
        /// str:3d text string
        /// </param>
        /// <param name="font">
        /// font:font name only support ttf
        /// </param>
        /// <param name="lbpt">
        /// lbpt:left bottom point (x1,y1,z1)
        /// </param>
        /// <param name="high">
        /// high:draw text height
        /// </param>
        /// <param name="rotate">
        /// rotate:rotate angle (in radian)
        /// </param>
        /// <param name="thickness">
        /// thickness:draw thickness
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Text3D(string str, string font, object lbpt, double high, double rotate, double thickness)
        {
            // The null check comes before any argument is touched. An inactive control fails the
            // same way whether or not str, font or lbpt are valid.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Text3D", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // lbpt is typed as object so the point can be marshalled as a COM VARIANT. The wrapper
            // does not check its shape or length, so the control decides whether the point is
            // acceptable.
            int returnValue = this.ocx.Text3D(str, font, lbpt, high, rotate, thickness);
            return returnValue;
        }

        /// <summary>
        /// Add Draft Angle to the 3dSolid
        /// </summary>
        /// <param name="iD">
        /// entity ID
        /// </param>
        /// <param name="angle">
        /// draft angle(0.0 ~20.0)
        /// </param>
        /// <param name="vec">
        /// pulling direction
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Draft3DSolid(int iD, double angle, object vec)
        {
            // The guard throws rather than returning false. Callers therefore cannot tell an
            // inactive control from a failed draft by the return value alone.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Draft3DSolid", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The documented angle range of 0.0 to 20.0 is not enforced here. A value such as 25.0
            // reaches the control unchanged, and any rejection shows up only as the returned bool.
            bool returnValue = this.ocx.Draft3DSolid(iD, angle, vec);
            return returnValue;
        }
        
        /// <summary>
        /// get entity type
        /// </summary>
        /// <param name="iD">
        /// entity ID
        /// </param>
        /// <returns>
        /// return entity type
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual short GetEntType(int iD)
        {
            // The check runs on every call, not once per object. A control that is recreated, with
            // ocx set back to null in between, is caught on the next call.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntType", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The short returned is passed through unmapped. The meaning of each type code comes
            // from the control, and the same codes are what DeleteEntKind accepts.
            short returnValue = this.ocx.GetEntType(iD);
            return returnValue;
        }
        
        /// <summary>
        /// Like every member here, this is NoInlining and virtual. The JIT keeps it as its own
        /// frame, and a subclass can override it to run code before or after the control call.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ReDrawView()
        {
            // This method has no return value, so this exception is the only failure signal the
            // wrapper gives for a redraw on an inactive control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReDrawView", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ReDrawView();
        }

        /// <summary>
        /// get the current layer name
        /// </summary>
        /// <returns>
        /// retrun layer name
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual string GetCurLayerName()
        {
            // The string returned by the control is handed back as is. This wrapper neither turns
            // null into an empty string nor trims it.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCurLayerName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetCurLayerName();
            return returnValue;
        }
        
        /// <summary>
        /// Get the entirity entity count
        /// </summary>
        /// <returns>
        /// return entity count
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetEntSize()
        {
            // The count and GetEntID are two separate calls with nothing shared in between. If
            // entities are added or deleted between them, the count no longer matches the list.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetEntSize();
            return returnValue;
        }
        
        /// <summary>
        /// get specific entity in entity list
        /// </summary>
        /// <param name="index">
        /// position in entity list
        /// </param>
        /// <returns>
        /// return entity ID
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetEntID(int index)
        {
            // index is forwarded without a bounds check against GetEntSize. Out-of-range handling
            // belongs entirely to the control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetEntID(index);
            return returnValue;
        }
        
        /// <summary>
        /// Delete all entities of the given type.
        /// </summary>
        /// <param name="enttype">
        /// entity type
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void DeleteEntKind(short enttype)
        {
            // Removal of every entity of one type happens in a single call. IDs from an earlier
            // GetEntSize or GetEntID loop may refer to deleted entities afterwards.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeleteEntKind", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.DeleteEntKind(enttype);
        }
        
        /// <summary>
        /// Set highlight color
        /// </summary>
        /// <param name="color">
        /// highlight color
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetHilightColor(short color)
        {
            // The colour is a short code rather than a System.Drawing.Color. No conversion happens
            // here, so the caller must already hold the control's own colour value.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetHilightColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // The bool reports whether the control accepted the colour. A false result leaves the
            // exception path unused, since the control was active.
            bool returnValue = this.ocx.SetHilightColor(color);
            return returnValue;
        }
        
        /// <summary>
        /// Set selection color
        /// </summary>
        /// <param name="color">
        /// selection color
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetSelectionColor(short color)
        {
            // This uses the same guard and pass-through pattern as SetHilightColor. The two
            // colours are set independently, and neither call changes the other.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetSelectionColor", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetSelectionColor(color);
            return returnValue;
        }

        /// <summary>
        /// Set tool bar to display or not.
        /// </summary>
        /// <param name="isDisplay">
        /// display tool bar
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetDisplayToolBar(bool isDisplay)
        {
            // Toggling the toolbar needs an active control too. Calling this from a form
            // constructor, before the handle exists, throws here.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetDisplayToolBar", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetDisplayToolBar(isDisplay);
        }
        
        /// <summary>
        /// get triangle information from the solid
        /// </summary>
        /// <param name="iD">
        /// solid ID
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool InitTriangulation(int iD)
        {
            // This begins the triangulation group: InitTriangulation, GetTriangleNum, GetTriangle
            // and ClearTriangleBuffer. The wrapper keeps no state between them, so any required
            // order is enforced only inside the control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("InitTriangulation", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // A false return means no triangle data was prepared for this ID. Reading
            // GetTriangleNum afterwards still returns whatever the control holds.
            bool returnValue = this.ocx.InitTriangulation(iD);
            return returnValue;
        }

        /// <summary>
        /// get the triangle number
        /// </summary>
        /// <returns>
        /// return the triangle number
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetTriangleNum()
        {
            // The count refers to the buffer filled by the latest InitTriangulation. For example,
            // a return of 12 suggests indexes for GetTriangle over twelve triangles, but whether
            // they start at 0 or 1 is set by the control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetTriangleNum", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // Zero is passed back like any other count. A solid that produced no triangles gives a
            // loop with no iterations rather than an exception.
            int returnValue = this.ocx.GetTriangleNum();
            return returnValue;
        }

        /// <summary>
        /// get current triangle
        /// </summary>
        /// <param name="x1">
        /// point 1 of the triangle
        /// </param>
        /// <param name="y1">
        /// point 1 of the triangle
        /// </param>
        /// <param name="z1">
        /// point 1 of the triangle
        /// </param>
        /// <param name="x2">
        /// point 2 of the triangle
        /// </param>
        /// <param name="y2">
        /// point 2 of the triangle
        /// </param>
        /// <param name="z2">
        /// point 2 of the triangle
        /// </param>
        /// <param name="x3">
        /// point 3 of the triangle
        /// </param>
        /// <param name="y3">
        /// point 3 of the triangle
        /// </param>
        /// <param name="z3">
        /// point 3 of the triangle
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetTriangle(int index, ref double x1, ref double y1, ref double z1, ref double x2, ref double y2, ref double z2, ref double x3, ref double y3, ref double z3)
        {
            // index has no documentation and no check here. The nine ref doubles are written by
            // the control as three x, y, z corners, in the order of the parameter list.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetTriangle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // When the bool is false, the nine output values should not be trusted. The wrapper
            // does not reset them, so they may keep whatever the caller passed in.
            bool returnValue = this.ocx.GetTriangle(index, ref x1, ref y1, ref z1, ref x2, ref y2, ref z2, ref x3, ref y3, ref z3);
            return returnValue;
        }

        /// <summary>
        /// clear the triangle buffer
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ClearTriangleBuffer()
        {
            // This releases the triangle buffer. After it runs, GetTriangle indexes from the
            // earlier InitTriangulation no longer refer to prepared data unless InitTriangulation
            // is called again.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ClearTriangleBuffer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ClearTriangleBuffer();
        }
        
        /// <summary>
        /// Explode the 3d polyline into lines
        /// </summary>
        /// <param name="iD">
        /// entity ID
        /// </param>
        /// <returns>
        /// return ture or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Explode(int iD)
        {
            // The bool says only whether the explode succeeded. The IDs of the resulting lines are
            // not returned here and must be found through the entity list.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Explode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.Explode(iD);
            return returnValue;
        }

        /// <summary>
        /// add fillet into 3d polyline
        /// </summary>
        /// <param name="ent">
        /// entity ID
        /// </param>
        /// <param name="fillet">
        /// radius of the fillet
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Fillet3DPolyline(int ent, double fillet)
        {
            // The int returned is passed back without interpretation. The summary gives no meaning
            // for it, so treat it according to the control's rules.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Fillet3DPolyline", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.Fillet3DPolyline(ent, fillet);
            return returnValue;
        }

        /// <summary>
        /// get each corner point of polyline
        /// </summary>
        /// <param name="index">
        /// position in the polyline
        /// </param>
        /// <param name="p1x">
        /// corner point (3 points for each arc)
        /// </param>
        /// <param name="p1y">
        /// corner point
        /// </param>
        /// <param name="p1z">
        /// corner point
        /// </param>
        /// <param name="p2x">
        /// midlle point of arc
        /// </param>
        /// <param name="p2y">
        /// midlle point of arc
        /// </param>
        /// <param name="p2z">
        /// midlle point of arc
        /// </param>
        /// <param name="p3x">
        /// end point of arc
        /// </param>
        /// <param name="p3y">
        /// end point of arc
        /// </param>
        /// <param name="p3z">
        /// end point of arc
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetCornerOfFillet(int index, ref double p1x, ref double p1y, ref double p1z, ref double p2x, ref double p2y, ref double p2z, ref double p3x, ref double p3y, ref double p3z)
        {
            // Per the parameter notes, each corner gives three points: the corner or arc start,
            // the arc middle, and the arc end. That is nine doubles per index.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCornerOfFillet", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            // This reads from the polyline state left by the control's last fillet or drawing
            // operation. Nothing in this wrapper ties the index to a particular entity ID.
            bool returnValue = this.ocx.GetCornerOfFillet(index, ref p1x, ref p1y, ref p1z, ref p2x, ref p2y, ref p2z, ref p3x, ref p3y, ref p3z);
            return returnValue;
        }

        /// <summary>
        /// Draw polylines on the screen.
        /// </summary>
        /// <returns>
        /// return drawing polyline&apos;s entity ID
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawPolyLine()
        {
            // This starts an interactive polyline draw. The returned ID comes from the control,
            // and this call does not wait for any user input handled in this class.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToDrawPolyLine", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.ToDrawPolyLine();
            return returnValue;
        }
        
        /// <summary>
        /// set the polyline&apos;s point
        /// </summary>
        /// <param name="pnt">
        /// start point
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ToSetDrawPoint(object pnt)
        {
            // pnt is a VARIANT-marshalled object. The wrapper sends the same reference for every
            // call, so supplying points in sequence is up to the caller.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToSetDrawPoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToSetDrawPoint(pnt);
        }

        /// <summary>
        /// get the undone indeterminate point&apos;s direction
        /// </summary>
        /// <param name="vx">
        /// direction x value
        /// </param>
        /// <param name="vy">
        /// direction y value
        /// </param>
        /// <param name="vz">
        /// direction z value
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetCornerDirection(int index, ref double vx, ref double vy, ref double vz)
        {
            // index picks one of the corners counted by GetCornerSize. The three ref doubles
            // receive a direction vector, not a point.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCornerDirection", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetCornerDirection(index, ref vx, ref vy, ref vz);
            return returnValue;
        }

        /// <summary>
        /// get drawing polyline&apos;s intermedite point
        /// </summary>
        /// <returns>
        /// return point&apos;s count
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetCornerSize()
        {
            // Use this count as the upper limit when looping over GetCornerDirection. It is read
            // fresh on each call, so it can change while drawing is under way.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetCornerSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetCornerSize();
            return returnValue;
        }

        /// <summary>
        /// Write a string to the Entity-extension
        /// </summary>
        /// <param name="iD">
        /// entity ID
        /// </param>
        /// <param name="data">
        /// the string data
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetEntityUserData(int iD, string data)
        {
            // data is stored against the entity ID as given. An empty or null string goes to the
            // control unchanged, with no substitution by the wrapper.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetEntityUserData", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetEntityUserData(iD, data);
            return returnValue;
        }

        /// <summary>
        /// Read the string from Entity-extension
        /// </summary>
        /// <param name="iD">
        /// entity ID
        /// </param>
        /// <returns>
        /// return user string
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual string GetEntityUserData(int iD)
        {
            // This reads back what SetEntityUserData stored for the same ID. No caching happens
            // here, so each call goes to the control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetEntityUserData", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetEntityUserData(iD);
            return returnValue;
        }
        
        /// <summary>
        /// get the entity&apos;s nearest point to input point
        /// </summary>
        /// <param name="ent">
        /// entity ID
        /// </param>
        /// <param name="inX">
        /// input point
        /// </param>
        /// <param name="inY">
        /// input point
        /// </param>
        /// <param name="inZ">
        /// input point
        /// </param>
        /// <param name="outX">
        /// nearesr point
        /// </param>
        /// <param name="outY">
        /// nearesr point
        /// </param>
        /// <param name="outZ">
        /// nearesr point
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetNearestPoint(int ent, double inX, double inY, double inZ, ref double outX, ref double outY, ref double outZ)
        {
            // The input point is passed by value and the result comes back through three ref
            // doubles. The bool tells whether the outputs were filled.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetNearestPoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetNearestPoint(ent, inX, inY, inZ, ref outX, ref outY, ref outZ);
            return returnValue;
        }
        
        /// <summary>
        /// breaks a specific entity into two parts at the specified point(s)
        /// </summary>
        /// <param name="ent">
        /// entity to break
        /// </param>
        /// <param name="pnt1">
        /// point to break at.
        /// </param>
        /// <param name="pnt2">
        /// second point to break at,
        /// </param>
        /// <param name="outent1">
        /// returns the entity of the first portion re-use parameter must be nil first
        /// </param>
        /// <param name="outent2">
        /// returns the entity of the second portion re-use parameter must be nil first
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool BreakEntity(int ent, object pnt1, object pnt2, ref int outent1, ref int outent2)
        {
            // The parameter notes say outent1 and outent2 must be nil before reuse. The wrapper
            // does not clear them, so callers should reset both to 0 before each call.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BreakEntity", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.BreakEntity(ent, pnt1, pnt2, ref outent1, ref outent2);
            return returnValue;
        }
        
        /// <summary>
        /// extends or trims an entity to a boundary entity
        /// </summary>
        /// <param name="boundary">
        /// boundary entity
        /// </param>
        /// <param name="ent">
        /// entity to extend or trim
        /// </param>
        /// <param name="pnt">
        /// picked point of entity to be extended
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Extend(int boundary, int ent, object pnt)
        {
            // pnt picks which end of ent gets extended or trimmed. The same entity and boundary
            // can give different results for different picked points.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Extend", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.Extend(boundary, ent, pnt);
            return returnValue;
        }
        
        /// <summary>
        /// creates an arc given a normal
        /// </summary>
        /// <param name="pnt1">
        /// start point of arc
        /// </param>
        /// <param name="vec">
        /// normal
        /// </param>
        /// <param name="pnt2">
        /// end point of arc
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ArcByVec(object pnt1, object vec, object pnt2)
        {
            // The arc is defined by two end points and a normal vector. The normal sets the plane
            // and direction, and the int returned is the new entity's ID.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ArcByVec", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.ArcByVec(pnt1, vec, pnt2);
            return returnValue;
        }
        
        /// <summary>
        /// Trim &amp; extend two entities.
        /// </summary>
        /// <param name="ent1">
        /// first entity
        /// </param>
        /// <param name="ent2">
        /// second entity
        /// </param>
        /// <param name="pnt1">
        /// picked point of first entity
        /// </param>
        /// <param name="pnt2">
        /// picked point of second entity
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool ABCD(int ent1, int ent2, object pnt1, object pnt2)
        {
            // The doc summary calls this trim and extend of two entities. Each picked point
            // chooses which part of its own entity is kept.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ABCD", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.ABCD(ent1, ent2, pnt1, pnt2);
            return returnValue;
        }
        
        /// <summary>
        /// creates a fillet between two entities
        /// </summary>
        /// <param name="ent1">
        /// first entity
        /// </param>
        /// <param name="ent2">
        /// second entity
        /// </param>
        /// <param name="pnt1">
        /// picked point of first entity
        /// </param>
        /// <param name="pnt2">
        /// picked point of second entity
        /// </param>
        /// <param name="fillet">
        /// radius
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int fillet(int ent1, int ent2, object pnt1, object pnt2, double fillet)
        {
            // The method name and its radius parameter are both spelled fillet. Inside this body
            // the bare name refers to the double parameter.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("fillet", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.fillet(ent1, ent2, pnt1, pnt2, fillet);
            return returnValue;
        }
        
        /// <summary>
        /// creates cutting-off process at the vertex of two specific entites.
        /// </summary>
        /// <param name="ent1">
        /// first entity
        /// </param>
        /// <param name="ent2">
        /// second entity
        /// </param>
        /// <param name="pnt1">
        /// picked point of first entity
        /// </param>
        /// <param name="pnt2">
        /// picked point of second entity
        /// </param>
        /// <param name="dist1">
        /// first distance
        /// </param>
        /// <param name="dist2">
        /// second distance
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int Chamfer(int ent1, int ent2, object pnt1, object pnt2, double dist1, double dist2)
        {
            // dist1 applies along ent1 and dist2 along ent2, matching the parameter order. Passing
            // equal values gives a symmetric chamfer.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Chamfer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.Chamfer(ent1, ent2, pnt1, pnt2, dist1, dist2);
            return returnValue;
        }
        
        /// <summary>
        /// moves and stretches lines and polylines that are confined by a stretch frame
        /// </summary>
        /// <param name="ent">
        /// The entity to stretch
        /// </param>
        /// <param name="corner1">
        /// first corner point of stretch frame
        /// </param>
        /// <param name="corner2">
        /// second corner point of stretch frame
        /// </param>
        /// <param name="from">
        /// base point
        /// </param>
        /// <param name="to">
        /// new point
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool Stretch(int ent, object corner1, object corner2, object from, object to)
        {
            // Only parts inside the frame defined by corner1 and corner2 are moved. The
            // displacement is the vector from the from point to the to point.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Stretch", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.Stretch(ent, corner1, corner2, from, to);
            return returnValue;
        }
        
        /// <summary>
        /// Insert EWDrawing File as Block
        /// </summary>
        /// <param name="filename">
        /// File Name
        /// </param>
        /// <param name="insertpt">
        /// Insert Position
        /// </param>
        /// <param name="xscale">
        /// x Scale
        /// </param>
        /// <param name="yscale">
        /// y Scale
        /// </param>
        /// <param name="zscale">
        /// z Scale
        /// </param>
        /// <param name="angle">
        /// rotate angle(radian)
        /// </param>
        /// <param name="axis">
        /// axis of rotate
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int InsertBlockFromFile(string filename, object insertpt, double xscale, double yscale, double zscale, double angle, object axis)
        {
            // angle is in radians, so 90 degrees is about 1.5708. The wrapper checks neither the
            // scales nor the file path before calling the control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("InsertBlockFromFile", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.InsertBlockFromFile(filename, insertpt, xscale, yscale, zscale, angle, axis);
            return returnValue;
        }

        /// <summary>
        /// define specific entities as block
        /// </summary>
        /// <param name="name">
        /// block name
        /// </param>
        /// <param name="basept">
        /// base point of block
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool WBlock(string name, object basept)
        {
            // This uses the entities collected by AddEntToBlockBuffer, so fill the buffer first.
            // The wrapper does not check that the buffer is non-empty.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WBlock", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.WBlock(name, basept);
            return returnValue;
        }
        
        /// <summary>
        /// add entities into block buffer
        /// </summary>
        /// <param name="ent">
        /// entity id
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool AddEntToBlockBuffer(int ent)
        {
            // Entities build up in the control's buffer across calls until ClearBlockBuffer runs.
            // Adding the same ID twice is not prevented here.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AddEntToBlockBuffer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.AddEntToBlockBuffer(ent);
            return returnValue;
        }
        
        /// <summary>
        /// clear the block buffer
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ClearBlockBuffer()
        {
            // Call this between block definitions. Otherwise entities from the previous WBlock
            // stay in the buffer.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ClearBlockBuffer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ClearBlockBuffer();
        }
        
        /// <summary>
        /// make EWDrawing file(*.ewd/*.ewg) into bitmap file(*.bmp) format
        /// </summary>
        /// <param name="filename">
        /// file name of .ewd or .ewg
        /// </param>
        /// <param name="imagefile">
        /// target image file
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetPreviewBMP(string filename, string imagefile)
        {
            // Both paths are passed as given. Whether relative paths resolve against the process
            // working directory is up to the control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPreviewBMP", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetPreviewBMP(filename, imagefile);
            return returnValue;
        }
        
        /// <summary>
        /// Display Window&apos;s printer select dialogbox
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool ChangePrinter()
        {
            // This shows a modal dialog from the control. The bool result tells whether a printer
            // was chosen, so callers should not assume a change took place.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ChangePrinter", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.ChangePrinter();
            return returnValue;
        }
        
        /// <summary>
        /// Set printer&apos;s Scale
        /// </summary>
        /// <param name="printunit">
        /// Printer Scale Value(mm/inch)
        /// </param>
        /// <param name="drawunit">
        /// Drawing Screen Scale Vlaue(mm/inch)
        /// </param>
        /// <param name="printunittype">
        /// printer scale unit type 0:mm , 1:inch
        /// </param>
        /// <param name="isScaletoFit">
        /// print to scale to fit
        /// </param>
        /// <returns>
        /// return ture or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetPrintScale(double printunit, double drawunit, short printunittype, bool isScaletoFit)
        {
            // The unit type short follows the documented convention: 0 means mm and 1 means inch.
            // Other values are forwarded unchecked.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetPrintScale", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetPrintScale(printunit, drawunit, printunittype, isScaletoFit);
            return returnValue;
        }

        /// <summary>
        /// Set printer&apos;s paper offset
        /// </summary>
        /// <param name="offX">
        /// x offset
        /// </param>
        /// <param name="offY">
        /// y offset
        /// </param>
        /// <param name="offsetunittype">
        /// printer offset unit type 0:mm , 1:inch
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetPrintOffset(double offX, double offY, short offsetunittype)
        {
            // The offsets use offsetunittype, which is separate from the unit type passed to
            // SetPrintScale. For example, 10 with type 0 means 10 mm, while 10 with type 1 means
            // 10 inches.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetPrintOffset", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetPrintOffset(offX, offY, offsetunittype);
            return returnValue;
        }
        
        /// <summary>
        /// get the entity count of block
        /// </summary>
        /// <returns>
        /// retrun block entity count
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetBlockEntSize()
        {
            // This gives the size of the block entity list that GetBlockEntID and GetBlockEntName
            // index into.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetBlockEntSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetBlockEntSize();
            return returnValue;
        }
        
        /// <summary>
        /// get the entity&apos;s ID of block
        /// </summary>
        /// <returns>
        /// retrun block entity&apos;s ID
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetBlockEntID(int index)
        {
            // index is not checked against GetBlockEntSize here.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetBlockEntID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetBlockEntID(index);
            return returnValue;
        }
        
        /// <summary>
        /// get the count of defined blocks
        /// </summary>
        /// <returns>
        /// retrun defined block count
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int GetDefineBlockSize()
        {
            // The count of defined blocks serves as the limit for GetDefineBlockName indexes.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDefineBlockSize", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.GetDefineBlockSize();
            return returnValue;
        }
        
        /// <summary>
        /// get the define block&apos;s name from EWDrawing file
        /// </summary>
        /// <param name="index">
        /// define block&apos;s index
        /// </param>
        /// <returns>
        /// retrun define block&apos;s name
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual string GetDefineBlockName(int index)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetDefineBlockName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetDefineBlockName(index);
            return returnValue;
        }
        
        /// <summary>
        /// get the entity&apos;s name of block
        /// </summary>
        /// <returns>
        /// retrun define block&apos;s entity&apos;s name
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual string GetBlockEntName(int index)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetBlockEntName", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            string returnValue = this.ocx.GetBlockEntName(index);
            return returnValue;
        }
        
        /// <summary>
        /// Set OSNAP Mode
        /// </summary>
        /// <param name="mode">
        /// OSNAP Mode
        /// 0x000 : OFF
        /// 0x001 : Nearest Point of an entity
        /// 0x002 : End Point of an entity
        /// 0x004 : Center Point of an entity
        /// 0x008 : Midlle Point of an entity
        /// 0x010 : intersection Point of two entites
        /// 0x100 : Origin(0,0) of the drawing
        /// 0x200 : End Point of a picked entity
        /// 0x400 : Middle Point of a picked entity
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool SetOSNAPMode(short mode)
        {
            // The mode values are bit flags and can be combined with OR. For example, 0x002 |
            // 0x004 = 0x006 snaps to both end and center points, and 0 turns snapping off. The
            // largest documented flag, 0x400, fits in a short.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetOSNAPMode", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.SetOSNAPMode(mode);
            return returnValue;
        }
        
        /// <summary>
        /// Turn on/off ortho mode
        /// </summary>
        /// <param name="isOn">
        /// turn on/off
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void SetORTHO(bool isOn)
        {
            // Ortho is a simple on/off switch. Calling it again with the same value leaves it
            // unchanged.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SetORTHO", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetORTHO(isOn);
        }

        /// <summary>
        /// Get the last selected point
        /// </summary>
        /// <param name="x">
        /// output param: point x
        /// </param>
        /// <param name="y">
        /// output param: point y
        /// </param>
        /// <param name="z">
        /// output param: point z
        /// </param>
        /// <returns>
        /// return true or false
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual bool GetPoint(ref double x, ref double y, ref double z)
        {
            // The bool tells whether a last selected point exists. If it is false, the ref outputs
            // keep the caller's values.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("GetPoint", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            bool returnValue = this.ocx.GetPoint(ref x, ref y, ref z);
            return returnValue;
        }
        
        /// <summary>
        /// Draw lines on the screen.
        /// </summary>
        /// <returns>
        /// return drawing line&apos;s entity ID
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawLine()
        {
            // As with ToDrawPolyLine, this starts an interactive draw and returns the entity ID
            // from the control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToDrawLine", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.ToDrawLine();
            return returnValue;
        }

        /// <summary>
        /// set line draw distance
        /// </summary>
        /// <param name="dist">
        /// fixed value
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ToSetDrawDist(double dist)
        {
            // This fixes the line length for the next draw. The wrapper accepts 0 or negative
            // values without checking.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToSetDrawDist", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToSetDrawDist(dist);
        }
        
        /// <summary>
        /// set line draw angle
        /// </summary>
        /// <param name="angle">
        /// fixed value
        /// </param>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual void ToSetDrawAngle(double angle)
        {
            // This fixes the draw angle, and no range check happens here.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToSetDrawAngle", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ToSetDrawAngle(angle);
        }

        /// <summary>
        /// Draw arc on the screen.
        /// </summary>
        /// <returns>
        /// return drawing arc&apos;s entity ID
        /// </returns>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        public virtual int ToDrawArc()
        {
            // This starts an interactive arc draw. The returned ID comes straight from the
            // control.
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToDrawArc", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            int returnValue = this.ocx.ToDrawArc();
            return returnValue;
        }
    }
}
