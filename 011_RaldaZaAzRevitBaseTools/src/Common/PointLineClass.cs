using Autodesk.Revit.DB;
using System.Collections.Generic;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 点线公共类: comparisons of points and crossings of lines.
	/// </summary>
	public partial class PointLineClass {
		/// <summary>
		/// 两点是否相同: closer than 0.0001 ft.
		/// </summary>
		public static bool IsXYZIdentical(XYZ pt1, XYZ pt2) {
			return pt1.DistanceTo(pt2) < 0.0001;
		}

		/// <summary>
		/// 曲线延长线交点: where the first two curves, taken as endless lines through their ends, meet (the middle of
		/// their closest points when they pass each other); null for parallel lines or fewer than two curves.
		/// </summary>
		public static XYZ GetCurveExtendIntersectionPoint(List<Curve> curves) {
			if (curves == null || curves.Count < 2) {
				return null;
			}
			XYZ p1 = curves[0].GetEndPoint(0), d1 = (curves[0].GetEndPoint(1) - p1).Normalize();
			XYZ p2 = curves[1].GetEndPoint(0), d2 = (curves[1].GetEndPoint(1) - p2).Normalize();
			double b = d1.DotProduct(d2);
			double denom = 1 - b * b;
			if (denom < 1e-12) {
				return null;
			}
			XYZ w = p1 - p2;
			double d = d1.DotProduct(w), e = d2.DotProduct(w);
			double s = (b * e - d) / denom, t = (e - b * d) / denom;
			return ((p1 + d1 * s) + (p2 + d2 * t)) / 2;
		}
	}
}
