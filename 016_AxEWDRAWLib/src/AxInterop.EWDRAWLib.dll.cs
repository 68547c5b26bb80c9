/*
 * Exposes commands of an ActiveX drawing control as methods on a Windows Forms AxHost, each one a
 * thin forwarder. Every method first checks the shared ocx field. If ocx is null, it throws
 * InvalidActiveXStateException with a message looked up by number in StringTable and the
 * MethodInvoke kind. Otherwise it calls the member of the same name on ocx with the same arguments
 * in the same order and returns that result unchanged. Ref parameters let ocx write values back
 * into the caller's variables, and object parameters are handed on without any check, so ocx must
 * be set before any of these methods is called.
 */
namespace AxEWDRAWLib
{
	#pragma warning disable 1591
	using System.ComponentModel;
	using System.Runtime.CompilerServices;
	using System.Windows.Forms;
	// One more part of AxEWdraw: its attributes and the ocx field stand in AxInterop.EWDRAWLib.cs.
	public partial class AxEWdraw : AxHost
	{
		/// <summary>
		/// NoInlining tells the JIT to keep this wrapper as its own call frame, as on every method
		/// here; Xor hands ent1 and ent2 to ocx and returns whatever int it gives back.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int Xor(int ent1, int ent2)
		{
			// Without this check a call made before ocx is set would fail with a
			// NullReferenceException on the next line, instead of the more descriptive
			// InvalidActiveXStateException.
			if (ocx == null)
			{
				// Each method passes its own StringTable number, so the message differs per
				// method, while the invoke kind is MethodInvoke in every one.
				throw new InvalidActiveXStateException(StringTable.Get(7626), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.Xor(ent1, ent2);
			// The cast leaves the value as it is; the int from ocx reaches the caller unmodified.
			return ((int)(__result));
		}

		/// <summary>
		/// Returns nothing, so a caller learns nothing about success here; the wrapper adds only
		/// the null check before forwarding.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void ToDrawTrim()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7636), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ToDrawTrim();
		}

		/// <summary>
		/// Like the other ToDraw methods that return int, the value is taken from ocx and returned
		/// without interpretation.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawPolygon()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7660), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawPolygon();
			return ((int)(__result));
		}

		/// <summary>
		/// Returns void, unlike SetTrimTolerance, which reports a bool; the tolerance is passed
		/// through with no range check.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void SetRelateTol(double tol)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7690), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.SetRelateTol(tol);
		}

		/// <summary>
		/// No arguments go to ocx; the int result is passed back as is.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawDiameterDim()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7718), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawDiameterDim();
			return ((int)(__result));
		}

		/// <summary>
		/// Same shape as ToDrawDiameterDim: a null check, then a forwarded call whose int is
		/// returned.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawRadiusDim()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7756), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawRadiusDim();
			return ((int)(__result));
		}

		/// <summary>
		/// Has no arguments, unlike ToDrawLinearDimByPt further down; both return the int from ocx.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawLinearDim()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7790), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawLinearDim();
			return ((int)(__result));
		}

		/// <summary>
		/// The int result comes straight from ocx.ToDrawAngleDim.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawAngleDim()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7824), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawAngleDim();
			return ((int)(__result));
		}

		/// <summary>
		/// Returns the int from ocx unchanged; ForcePointDimToWCS below takes a bool for the same
		/// control.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawPointDim()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7856), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawPointDim();
			return ((int)(__result));
		}

		/// <summary>
		/// isForce is forwarded as a bool with no state kept on this side.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void ForcePointDimToWCS(bool isForce)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7888), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ForcePointDimToWCS(isForce);
		}

		/// <summary>
		/// No arguments; the int comes from ocx as is.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawQDim()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7928), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawQDim();
			return ((int)(__result));
		}

		/// <summary>
		/// The bool from ocx is the only outcome the caller gets; tol is not checked for sign or
		/// zero before forwarding.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool SetTrimTolerance(double tol)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7952), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.SetTrimTolerance(tol);
			return ((bool)(__result));
		}

		/// <summary>
		/// isOn is a bool here, while EnableUndoRedo and EnableDrag take an int for their switch.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void EnableWireOfShape(bool isOn)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(7988), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.EnableWireOfShape(isOn);
		}

		/// <summary>
		/// iColor and iWidth are forwarded as two ints in that order, with no range check on
		/// either.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void SetWireOfShape(int iColor, int iWidth)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8026), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.SetWireOfShape(iColor, iWidth);
		}

		/// <summary>
		/// Takes no point arguments despite its name; only the returned int comes back.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawLinearDimByPt()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8058), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawLinearDimByPt();
			return ((int)(__result));
		}

		/// <summary>
		/// Forwards with no arguments and returns the int from ocx.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int Region()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8100), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.Region();
			return ((int)(__result));
		}

		/// <summary>
		/// sX and sY reach ocx exactly as given; no coordinate conversion happens in this wrapper,
		/// so the caller must supply whatever space ocx expects.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int PickRegion(int sX, int sY)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8116), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.PickRegion(sX, sY);
			return ((int)(__result));
		}

		/// <summary>
		/// Both strings go to ocx without a null or empty check; the bool result is the only report
		/// of the outcome.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool RenameLayer(string oldname, string newname)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8140), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.RenameLayer(oldname, newname);
			return ((bool)(__result));
		}

		/// <summary>
		/// width, height and colorindex are short, so callers holding int values must cast them,
		/// and values above 32767 cannot be passed.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool PreviewToBMP(string filename, short width, short height, short colorindex)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8166), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.PreviewToBMP(filename, width, height, colorindex);
			return ((bool)(__result));
		}

		/// <summary>
		/// Returns the int from ocx without conversion.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int GetFontSize()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8194), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.GetFontSize();
			return ((int)(__result));
		}

		/// <summary>
		/// The string from ocx is returned as is, with no null or empty check on this side.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual string GetFontName(int inX)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8220), ActiveXInvokeKind.MethodInvoke);
			}
			string __result = ocx.GetFontName(inX);
			return ((string)(__result));
		}

		/// <summary>
		/// The three ucs values go in by value and the three wcs values are ref, so ocx can write
		/// into the caller's variables; C# requires those variables to be assigned before the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void VECUCS2WCS(double ucsVX, double ucsVY, double ucsVZ, ref double wcsVX, ref double wcsVY, ref double wcsVZ)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8246), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.VECUCS2WCS(ucsVX, ucsVY, ucsVZ, ref wcsVX, ref wcsVY, ref wcsVZ);
		}

		/// <summary>
		/// No arguments and no result; only the null check happens before forwarding.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void InitFonts()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8270), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.InitFonts();
		}

		/// <summary>
		/// iID selects the entity on the ocx side; the string is returned without checks, and
		/// SetEntName below takes the same iID.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual string GetEntName(int iID)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8292), ActiveXInvokeKind.MethodInvoke);
			}
			string __result = ocx.GetEntName(iID);
			return ((string)(__result));
		}

		/// <summary>
		/// Forwards iID and entname together; the bool from ocx is the only sign of whether the
		/// name was set.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool SetEntName(int iID, string entname)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8316), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.SetEntName(iID, entname);
			return ((bool)(__result));
		}

		/// <summary>
		/// No arguments; the int from ocx is returned unchanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int GetEntAxisSel()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8340), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.GetEntAxisSel();
			return ((int)(__result));
		}

		/// <summary>
		/// iD is passed by value and the six ref doubles let ocx write a base point (bx, by, bz)
		/// and a vector (vx, vy, vz) back to the caller, alongside the bool result.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool GetAxis(int iD, ref double bx, ref double by, ref double bz, ref double vx, ref double vy, ref double vz)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8370), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.GetAxis(iD, ref bx, ref by, ref bz, ref vx, ref vy, ref vz);
			return ((bool)(__result));
		}

		/// <summary>
		/// len and rad are forwarded in that order; the bool from ocx is returned.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool SetAxisStyle(double len, double rad)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8388), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.SetAxisStyle(len, rad);
			return ((bool)(__result));
		}

		/// <summary>
		/// Takes the same iD and six values as GetAxis, but by value, so nothing is written back;
		/// only the bool returns.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool SetAxis(int iD, double bx, double by, double bz, double vx, double vy, double vz)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8416), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.SetAxis(iD, bx, by, bz, vx, vy, vz);
			return ((bool)(__result));
		}

		/// <summary>
		/// Same six inputs as SetAxis without an iD; the int result comes from ocx.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int MakeAxis(double bx, double by, double bz, double vx, double vy, double vz)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8434), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.MakeAxis(bx, by, bz, vx, vy, vz);
			return ((int)(__result));
		}

		/// <summary>
		/// mode is an int forwarded without any check on its value.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void SetSelAxisMode(int mode)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8454), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.SetSelAxisMode(mode);
		}

		/// <summary>
		/// Returns the int from ocx unchanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawShell()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8486), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawShell();
			return ((int)(__result));
		}

		/// <summary>
		/// No arguments; the int comes from ocx as is.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ToDrawOffsetFace()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8512), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ToDrawOffsetFace();
			return ((int)(__result));
		}

		/// <summary>
		/// ent, axis and angle reach ocx in that order; angle is not normalised here.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int RevolByAngle(int ent, int axis, double angle)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8548), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.RevolByAngle(ent, axis, angle);
			return ((int)(__result));
		}

		/// <summary>
		/// Same shape as Xor: two ints in, the int from ocx out.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int Join(int ent1, int ent2)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8576), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.Join(ent1, ent2);
			return ((int)(__result));
		}

		/// <summary>
		/// imageName goes to ocx without any check that it is non-null or names an existing file.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void SetBackGroundImage(string imageName)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8588), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.SetBackGroundImage(imageName);
		}

		/// <summary>
		/// The switch is an int, not a bool, and any value is passed through unchanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void EnableUndoRedo(int isEnable)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8628), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.EnableUndoRedo(isEnable);
		}

		/// <summary>
		/// Undo and Redo take no arguments and return nothing, so their effect is visible only
		/// through the control.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void Undo()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8660), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Undo();
		}

		/// <summary>
		/// Like Undo, this is a bare forward after the null check.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void Redo()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8672), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.Redo();
		}

		/// <summary>
		/// Three ints go to ocx in order; Edge4Surface below takes four.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int Edge3Surface(int ent1, int ent2, int ent3)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8684), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.Edge3Surface(ent1, ent2, ent3);
			return ((int)(__result));
		}

		/// <summary>
		/// Four ints are forwarded in the order given; the int result comes from ocx.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int Edge4Surface(int ent1, int ent2, int ent3, int ent4)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8712), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.Edge4Surface(ent1, ent2, ent3, ent4);
			return ((int)(__result));
		}

		/// <summary>
		/// origin and vec are typed object, so any value compiles; this wrapper does not check
		/// their shape or length before forwarding.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int Split3DSolid(int ent, object origin, object vec)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8740), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.Split3DSolid(ent, origin, vec);
			return ((int)(__result));
		}

		/// <summary>
		/// ent goes in by value, and the sixteen ref doubles receive, in order, a centre, two
		/// radii, start and end angles, a vector, and x and y direction triples.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool GetEllipse(int ent, ref double cx, ref double cy, ref double cz, ref double rad1, ref double rad2, ref double startAngle, ref double endAngle, ref double vx, ref double vy, ref double vz, ref double xDirectionx, ref double xDirectiony, ref double xDirectionz, ref double yDirectionx, ref double yDirectiony, ref double yDirectionz)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8768), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.GetEllipse(ent, ref cx, ref cy, ref cz, ref rad1, ref rad2, ref startAngle, ref endAngle, ref vx, ref vy, ref vz, ref xDirectionx, ref xDirectiony, ref xDirectionz, ref yDirectionx, ref yDirectiony, ref yDirectionz);
			return ((bool)(__result));
		}

		/// <summary>
		/// cen, vec, xDirection and yDirection are objects handed to ocx unchecked, while the two
		/// radii are doubles.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int EllipseByAxis(object cen, double majorradius, double minorradius, object vec, object xDirection, object yDirection)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8792), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.EllipseByAxis(cen, majorradius, minorradius, vec, xDirection, yDirection);
			return ((int)(__result));
		}

		/// <summary>
		/// Matches EllipseByAxis but inserts startAngle and endAngle between the radii and vec, and
		/// the argument order must follow that.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int ArcOfEllipseByAxis(object cen, double majorradius, double minorradius, double startAngle, double endAngle, object vec, object xDirection, object yDirection)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8822), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.ArcOfEllipseByAxis(cen, majorradius, minorradius, startAngle, endAngle, vec, xDirection, yDirection);
			return ((int)(__result));
		}

		/// <summary>
		/// Returns the size reported by ocx; GetIDBuffer below takes an index, and this wrapper
		/// checks it against nothing.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int GetIDBufferSize()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8862), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.GetIDBufferSize();
			return ((int)(__result));
		}

		/// <summary>
		/// index is forwarded with no range check against GetIDBufferSize, so bounds handling is
		/// left to ocx.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual int GetIDBuffer(int index)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8896), ActiveXInvokeKind.MethodInvoke);
			}
			int __result = ocx.GetIDBuffer(index);
			return ((int)(__result));
		}

		/// <summary>
		/// Forwards with no arguments or result.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void ClearIDBuffer()
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8922), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.ClearIDBuffer();
		}

		/// <summary>
		/// degMin and degMax are shorts forwarded without checking that degMin is not greater than
		/// degMax.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void SetPointsToBSPlineDegree(short degMin, short degMax)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(8952), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.SetPointsToBSPlineDegree(degMin, degMax);
		}

		/// <summary>
		/// Like EnableUndoRedo, the switch is an int passed through unchanged.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void EnableDrag(int isEnable)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(9004), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.EnableDrag(isEnable);
		}

		/// <summary>
		/// The double from ocx is returned. The six ref values let ocx write two points back to the
		/// caller: (x1, y1, z1) and (x2, y2, z2).
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual double GetEntDistance(int ent1, int ent2, ref double x1, ref double y1, ref double z1, ref double x2, ref double y2, ref double z2)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(9028), ActiveXInvokeKind.MethodInvoke);
			}
			double __result = ocx.GetEntDistance(ent1, ent2, ref x1, ref y1, ref z1, ref x2, ref y2, ref z2);
			return ((double)(__result));
		}

		/// <summary>
		/// Two ints in, and the bool from ocx is returned as is.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual bool Is3DSolidCollision(int ent1, int ent2)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(9060), ActiveXInvokeKind.MethodInvoke);
			}
			bool __result = ocx.Is3DSolidCollision(ent1, ent2);
			return ((bool)(__result));
		}

		/// <summary>
		/// isOn is a bool forwarded unchanged after the null check.
		/// </summary>
		[MethodImpl(MethodImplOptions.NoInlining)]
		public virtual void EnableAntialiasing(bool isOn)
		{
			if (ocx == null)
			{
				throw new InvalidActiveXStateException(StringTable.Get(9100), ActiveXInvokeKind.MethodInvoke);
			}
			ocx.EnableAntialiasing(isOn);
		}
	}
	#pragma warning restore 1591
}
