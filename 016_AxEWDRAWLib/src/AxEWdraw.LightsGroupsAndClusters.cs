/*
 * Forwards lighting, ray-trace, view, dimension, geometry-query, explode, cluster, language and
 * group calls from .NET callers to the ActiveX control held in the ocx field. Every public method
 * here is virtual, marked NoInlining, and has the same shape: it checks ocx for null and throws if
 * it is missing; otherwise it passes its arguments on in the same order and returns the control's
 * result unchanged. No wrapper keeps state of its own, so anything that ties calls together, such
 * as a stored view, a group id or cluster display, lives inside the control. Ref parameters let
 * the control write values straight into the caller's variables.
 */
using System;
using System.Windows.Forms;
namespace AxEWDRAWLib
{ 
	public partial class AxEWdraw : AxHost
	{

	/// <summary>
	/// NoInlining keeps each wrapper as its own frame in stack traces; the attribute is repeated on
	/// every method in this part of the class.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool SetLightPosition(string name , object pos) 
	{ 
	  // This guard opens every method here: when ocx is null, nothing is forwarded and the call
	  // fails before any argument reaches the control.
	  if (ocx == null) 
	  { 
		// The message text comes from StringDecoder.Decode with a number that differs per method,
		// and MethodInvoke tags the failure as a method call rather than a property get or set.
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4174), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  // name and pos are handed over untouched; pos is typed object, so the control alone decides
	  // what value shape it accepts, and nothing is checked on this side.
	  System.Boolean __bool = ocx.SetLightPosition(name , pos);
	  // The control's Boolean is passed back as is; the wrapper neither reads it nor turns a false
	  // into an exception.
	  return __bool; 
	}

	/// <summary>
	/// Same path as SetLightPosition, with dir forwarded as an untyped object and the bool result
	/// left for the caller to interpret.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool SetLightDirection(string name , object dir) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4210), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.SetLightDirection(name , dir);
	  return __bool; 
	}

	/// <summary>
	/// The flag is only passed through; the wrapper keeps no copy, so a caller that needs the
	/// current setting must track it itself.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool EnableRayTrace(bool isOn) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4248), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.EnableRayTrace(isOn);
	  return __bool; 
	}

	/// <summary>
	/// r, g and b are shorts with no range check here, so values such as 300 or -1 reach the
	/// control exactly as given.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool SetLightColor(string name , short r , short g , short b) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4280), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.SetLightColor(name , r , g , b);
	  return __bool; 
	}

	/// <summary>
	/// Returns nothing, so at this layer only the ocx guard exception can signal a problem.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void ForceLineColorOnFace(short color) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4310), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.ForceLineColorOnFace(color);
	}

	/// <summary>
	/// depth passes through unchecked, zero and negative values included.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool SetRayTraceDepth(int depth) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4354), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.SetRayTraceDepth(depth);
	  return __bool; 
	}

	/// <summary>
	/// destination comes first and source second, and the call keeps that order, so swapping the
	/// arguments copies in the other direction.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool CopyMaterial(string destination , string source) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4390), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.CopyMaterial(destination , source);
	  return __bool; 
	}

	/// <summary>
	/// The block name, null included, goes to the control as is; the bool result is not acted on
	/// here.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool DeleteBlockDefine(string name) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4418), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.DeleteBlockDefine(name);
	  return __bool; 
	}

	/// <summary>
	/// type is a short forwarded without any mapping or validation.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void SetKeepTex(short type) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4456), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.SetKeepTex(type);
	}

	/// <summary>
	/// file, width and cIndex go straight to the control; the wrapper does not check the path or
	/// create folders, and returns the bool unread.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool SaveBMPWithRatio(string file , int width , short cIndex) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4480), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.SaveBMPWithRatio(file , width , cIndex);
	  return __bool; 
	}

	/// <summary>
	/// No view data is held on the managed side; whatever StoreView keeps for a later RestoreView
	/// lives in the control behind ocx.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void StoreView() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4516), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.StoreView();
	}

	/// <summary>
	/// The guard runs on each call by itself, so an earlier StoreView that succeeded does not
	/// exempt this call from the ocx check.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void RestoreView() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4538), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.RestoreView();
	}

	/// <summary>
	/// mode is an int forwarded unchanged; the wrapper defines no named values for it.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void DisableLenDimArrow(int mode) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4564), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.DisableLenDimArrow(mode);
	}

	/// <summary>
	/// Takes no arguments and only reads a double from the control.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  double GetDimTxt() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4604), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Double __dbl = ocx.GetDimTxt();
	  // The cast to double changes nothing; the value comes back exactly as the control gave it.
	  return (double)__dbl; 
	}

	/// <summary>
	/// width is forwarded unchecked, including zero or negative values.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void SetSolidLineWidth(int width) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4626), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.SetSolidLineWidth(width);
	}

	/// <summary>
	/// Six arguments are forwarded in declaration order: the entity id, an origin and direction
	/// pair, then origin, direction and x-direction; the object-typed points are not validated
	/// here.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool Ax3Trasf(int ent , object origin1 , object dir1 , object origin2 , object dir2 , object xdir2) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4664), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.Ax3Trasf(ent , origin1 , dir1 , origin2 , dir2 , xdir2);
	  return __bool; 
	}

	/// <summary>
	/// Unlike Ax3Trasf, xdir1 sits between dir1 and origin2, so seven arguments go out; reusing an
	/// Ax3Trasf argument list here would shift every later position by one.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool Ax3Trasf2(int ent , object origin1 , object dir1 , object xdir1 , object origin2 , object dir2 , object xdir2) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4684), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.Ax3Trasf2(ent , origin1 , dir1 , xdir1 , origin2 , dir2 , xdir2);
	  return __bool; 
	}

	/// <summary>
	/// The string is returned without trimming, caching or substitution of a default.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  System.String GetDimPrePost() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4706), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.String __str = ocx.GetDimPrePost();
	  return __str; 
	}

	/// <summary>
	/// Same handling as GetDimPrePost: the control's string is passed back untouched.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  System.String GetDimSufPost() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4736), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.String __str = ocx.GetDimSufPost();
	  return __str; 
	}

	/// <summary>
	/// The six doubles are passed by reference so the control writes the bounds into the caller's
	/// variables; the wrapper does not clear them first, so any value the control leaves alone
	/// keeps what the caller put in.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool GetSolidBnd(int ent , ref  double minX , ref  double minY , ref  double minZ , ref  double maxX , ref  double maxY , ref  double maxZ) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4766), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.GetSolidBnd(ent , ref  minX , ref  minY , ref  minZ , ref  maxX , ref  maxY , ref  maxZ);
	  return __bool; 
	}

	/// <summary>
	/// The twelve doubles go out in declaration order, min x, y, z then max x, y, z of the first
	/// box, followed by the same six for the second; passing a max before its min is not caught
	/// here.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool IsIntersectAABBs(double minx1 , double miny1 , double minz1 , double maxx1 , double maxy1 , double maxz1 , double minx2 , double miny2 , double minz2 , double maxx2 , double maxy2 , double maxz2) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4792), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.IsIntersectAABBs(minx1 , miny1 , minz1 , maxx1 , maxy1 , maxz1 , minx2 , miny2 , minz2 , maxx2 , maxy2 , maxz2);
	  return __bool; 
	}

	/// <summary>
	/// pnt goes in as an untyped object, and vx, vy and vz come back by reference from the control
	/// alongside the bool.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool GetVecByPtOfWire(int ent , object pnt ,ref  double vx ,ref  double vy ,ref  double vz) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4828), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.GetVecByPtOfWire(ent , pnt , ref vx , ref vy , ref vz);
	  return __bool; 
	}

	/// <summary>
	/// mode is an int forwarded unchanged.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void SetISOLineMode(int mode) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4864), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.SetISOLineMode(mode);
	}

	/// <summary>
	/// There is no return value, so the only result is what the control writes into x, y and z; u
	/// is forwarded unchecked.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void GetPointByLength(int ent , double u ,ref  double x ,ref  double y ,ref  double z) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4896), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.GetPointByLength(ent , u , ref x , ref y , ref z);
	}

	/// <summary>
	/// Fifteen ref doubles, five per corner in corner order 1, 2, 3: normal x, y, z followed by u
	/// and v; the call keeps that interleaving, so reordering parameters here would scramble
	/// corners.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool GetTriangleNomAndUV(int index ,ref  double nx1 ,ref  double ny1 ,ref  double nz1 ,ref  double u1 ,ref  double v1 ,ref  double nx2 ,ref  double ny2 ,ref  double nz2 ,ref  double u2 ,ref  double v2 ,ref  double nx3 ,ref  double ny3 ,ref  double nz3 ,ref  double u3 ,ref  double v3) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4932), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.GetTriangleNomAndUV(index , ref nx1 , ref ny1 , ref nz1 , ref u1 , ref v1 , ref nx2 , ref ny2 , ref nz2 , ref u2 , ref v2 , ref nx3 , ref ny3 , ref nz3 , ref u3 , ref v3);
	  return __bool; 
	}

	/// <summary>
	/// The flag is forwarded with no local record of the explode hiding state.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void HideExplode(bool isOn) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(4974), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.HideExplode(isOn);
	}

	/// <summary>
	/// Clears nothing on the managed side; the buffer named here belongs to the control.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void ClearExplodeIDBuffer() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5000), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.ClearExplodeIDBuffer();
	}

	/// <summary>
	/// Like the other explode calls, it is a bare forward whose effect lies wholly in the control.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void ClearHideExplode() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5044), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.ClearHideExplode();
	}

	/// <summary>
	/// index goes in and the control's int comes back unchanged; no range check is made here.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  int GetTriangleFaceIndex(int index) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5080), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Int32 __int = ocx.GetTriangleFaceIndex(index);
	  return __int; 
	}

	/// <summary>
	/// Both flags are forwarded in the order isOn, isCenter.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void KeepWorkPlaneDirectionView(bool isOn , bool isCenter) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5124), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.KeepWorkPlaneDirectionView(isOn , isCenter);
	}

	/// <summary>
	/// The int returned is the control's value as is; the wrapper gives it no meaning.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  int GetShpClassType(int ent) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5180), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Int32 __int = ocx.GetShpClassType(ent);
	  return __int; 
	}

	/// <summary>
	/// rows, cols and both distances go through unchanged, so rows 3 and cols 4 reach the control
	/// as 3 and 4 with no product or bounds computed here, and its int result is passed back
	/// untouched.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  int ArrayByRecangle(int ent , int rows , int cols , double rdist , double cdist) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5214), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Int32 __int = ocx.ArrayByRecangle(ent , rows , cols , rdist , cdist);
	  return __int; 
	}

	/// <summary>
	/// cen is an untyped object; num, angle and isRotate are forwarded as given, and no angle unit
	/// conversion happens here.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  int ArrayByPolar(int ent , object cen , int num , double angle , bool isRotate) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5248), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Int32 __int = ocx.ArrayByPolar(ent , cen , num , angle , isRotate);
	  return __int; 
	}

	/// <summary>
	/// The six refs receive start coordinates first and end coordinates second, written by the
	/// control into the caller's variables.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool GetWireFirstAndLastPt(int ent ,ref  double sX ,ref  double sY ,ref  double sz ,ref  double ex ,ref  double ey ,ref  double ez) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5276), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.GetWireFirstAndLastPt(ent , ref sX , ref sY , ref sz , ref ex , ref ey , ref ez);
	  return __bool; 
	}

	/// <summary>
	/// Only toggles the setting in the control; redraw and clear are separate calls, and no order
	/// among them is enforced on this side.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void EnableClusterLines(bool isOn) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5322), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.EnableClusterLines(isOn);
	}

	/// <summary>
	/// A bare forward; the wrapper does not check whether cluster lines were enabled first.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void RedrawClusterLines() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5362), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.RedrawClusterLines();
	}

	/// <summary>
	/// Clears nothing locally, since the cluster lines exist only inside the control.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void ClearClusterLines() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5402), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.ClearClusterLines();
	}

	/// <summary>
	/// The flag is forwarded with no local copy; SelectLang is a separate call that takes an
	/// explicit language number.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void EnableAutoSetLang(bool isOn) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5440), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.EnableAutoSetLang(isOn);
	}

	/// <summary>
	/// The point counterpart of EnableClusterLines, forwarded the same way.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void EnableClusterPoints(bool isOn) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5478), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.EnableClusterPoints(isOn);
	}

	/// <summary>
	/// Calls the control member of the same name; no local check precedes it.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void RedrawClustePoints() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5520), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.RedrawClustePoints();
	}

	/// <summary>
	/// Calls the control member of the same name, again with nothing held on the managed side.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void ClearClusteePoints() 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5560), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.ClearClusteePoints();
	}

	/// <summary>
	/// name and insertpt go to the control unchanged; the int result is neither checked nor stored
	/// by the wrapper.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  int InsertGroupFromFile(string name , object insertpt) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5600), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Int32 __int = ocx.InsertGroupFromFile(name , insertpt);
	  return __int; 
	}

	/// <summary>
	/// grpid and name are forwarded in that order, and the bool comes back unread.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool SetGroupName(int grpid , string name) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5642), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.SetGroupName(grpid , name);
	  return __bool; 
	}

	/// <summary>
	/// The int returned is passed through; the wrapper keeps no table of created groups.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  int MakeGroup(string name , object basept) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5670), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Int32 __int = ocx.MakeGroup(name , basept);
	  return __int; 
	}

	/// <summary>
	/// Beside name and basept, the plane is given as origin, direction and x-direction objects,
	/// forwarded in that order.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  int MakeGroupWithPlane(string name , object basept , object pln_org , object pln_dir , object pln_xdir) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5692), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Int32 __int = ocx.MakeGroupWithPlane(name , basept , pln_org , pln_dir , pln_xdir);
	  return __int; 
	}

	/// <summary>
	/// filename is handed over as is, with no path check here.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool WriteGroup(int grpid , string filename) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5732), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.WriteGroup(grpid , filename);
	  return __bool; 
	}

	/// <summary>
	/// Removes by name, not by grpid; the name is forwarded unchanged.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool DeleteGroupDefine(string name) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5756), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.DeleteGroupDefine(name);
	  return __bool; 
	}

	/// <summary>
	/// mode is forwarded on its own; the wrapper does not tie it to later MakeGroup calls itself.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  void SetAfterMakeGroup(short mode) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5794), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  ocx.SetAfterMakeGroup(mode);
	}

	/// <summary>
	/// x, y and z are filled by reference by the control; they are not reset beforehand.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool GetGroupInsPt(int grpid ,ref  double x ,ref  double y ,ref  double z) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5832), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.GetGroupInsPt(grpid , ref x , ref y , ref z);
	  return __bool; 
	}

	/// <summary>
	/// The group's name comes back as the control's string, unchanged.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  System.String GetGroupName(int grpid) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5862), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.String __str = ocx.GetGroupName(grpid);
	  return __str; 
	}

	/// <summary>
	/// grpid is forwarded and the control's answer is returned unchanged.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool IsGroup(int grpid) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5890), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.IsGroup(grpid);
	  return __bool; 
	}

	/// <summary>
	/// lng is forwarded unchanged, and the bool result is returned as is.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool SelectLang(int lng) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5908), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.SelectLang(lng);
	  return __bool; 
	}

	/// <summary>
	/// Only a bool comes back through this wrapper; grpid goes in and nothing else is returned or
	/// written by this method.
	/// </summary>
	[System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
	public virtual  bool GetGroupAllIDs(int grpid) 
	{ 
	  if (ocx == null) 
	  { 
		throw new AxHost.InvalidActiveXStateException(StringProtection.StringDecoder.Decode(5932), AxHost.ActiveXInvokeKind.MethodInvoke); 
	  } 
	  System.Boolean __bool = ocx.GetGroupAllIDs(grpid);
	  return __bool; 
	}
}
}
