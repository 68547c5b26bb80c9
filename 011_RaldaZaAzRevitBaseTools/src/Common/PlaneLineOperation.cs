using Autodesk.Revit.DB;
using System;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 平面投影: the plane through three points (as 047's PeltaTia.PlaneLineOperation), and lines projected onto it.
	/// </summary>
	public class PlaneLineOperation {
		double _A, _B, _C, _D;
		public PlaneLineOperation(XYZ pt1, XYZ pt2, XYZ pt3) {
			// The normal is the cross product of the two unit directions, so its length is the sine of the angle at pt1.
			XYZ v = (pt2 - pt1).Normalize().CrossProduct((pt3 - pt1).Normalize());
			_A = v.X;
			_B = v.Y;
			_C = v.Z;
			_D = -v.X * pt3.X - v.Y * pt3.Y - v.Z * pt3.Z;
		}

		/// <summary>
		/// 点到平面的有向距离.
		/// </summary>
		public double GetDis(XYZ pt) {
			return (_A * pt.X + _B * pt.Y + _C * pt.Z + _D) / Math.Sqrt(_A * _A + _B * _B + _C * _C);
		}

		/// <summary>
		/// 点投影到平面.
		/// </summary>
		public XYZ GetPointToPlane(XYZ pt) {
			double t = -GetDis(pt) / Math.Sqrt(_A * _A + _B * _B + _C * _C);
			return new XYZ(pt.X + t * _A, pt.Y + t * _B, pt.Z + t * _C);
		}

		/// <summary>
		/// 线投影到平面: both ends projected. A line square to the plane collapses, and Line.CreateBound refuses it.
		/// </summary>
		public Line GetLineToPlane(Line lin) {
			return Line.CreateBound(GetPointToPlane(lin.GetEndPoint(0)), GetPointToPlane(lin.GetEndPoint(1)));
		}
	}
}
