using Autodesk.Revit.DB;
using System;
using System.Linq;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 点线公共类, what 012 DorsaTo's pipe, duct and tray connections ask of points and lines: the line of a run, the
	/// connector at a point, where lines meet or come closest, and whether they run together or square.
	/// </summary>
	public partial class PointLineClass {
		/// <summary>
		/// Two points closer than this (feet) are one point.
		/// </summary>
		const double TOLERANCE = 0.0001;

		/// <summary>
		/// 管线转直线: the run's location line, from its start to its end.
		/// </summary>
		public static Line ToLineByMEPCurve(MEPCurve mepCurve) {
			Curve curve = ((LocationCurve)mepCurve.Location).Curve;
			return Line.CreateBound(curve.GetEndPoint(0), curve.GetEndPoint(1));
		}

		/// <summary>
		/// 点处的连接件: the run's end connector nearest to the point.
		/// </summary>
		public static Connector GetMEPCurveConnectorByXYZ(MEPCurve mepCurve, XYZ pt) {
			return mepCurve.ConnectorManager.Connectors.Cast<Connector>().OrderBy(c => c.Origin.DistanceTo(pt)).FirstOrDefault();
		}

		/// <summary>
		/// 点处的连接件: the run's end connector nearest to the point; with <paramref name="isFar"/> the one at its other end.
		/// </summary>
		public static Connector GetMEPCurveConnectorByXYZ(MEPCurve mepCurve, XYZ pt, bool isFar) {
			var ends = mepCurve.ConnectorManager.Connectors.Cast<Connector>().OrderBy(c => c.Origin.DistanceTo(pt)).ToList();
			return isFar ? ends.LastOrDefault() : ends.FirstOrDefault();
		}

		/// <summary>
		/// 最近点的连接件: the run's end connector nearest to the point that is still open; with
		/// <paramref name="isConnected"/> also a joined one.
		/// </summary>
		public static Connector GetMEPCurveConnectorByCloseXYZ(MEPCurve mepCurve, XYZ pt, bool isConnected) {
			return mepCurve.ConnectorManager.Connectors.Cast<Connector>().Where(c => isConnected || !c.IsConnected)
				.OrderBy(c => c.Origin.DistanceTo(pt)).FirstOrDefault();
		}

		/// <summary>
		/// 垂足: the foot of the perpendicular from the point to the curve's line (taken endless).
		/// </summary>
		public static XYZ GetLineVerticalPt(Curve cur, XYZ pt) {
			XYZ p0 = cur.GetEndPoint(0), d = (cur.GetEndPoint(1) - p0).Normalize();
			return p0 + d * (pt - p0).DotProduct(d);
		}

		/// <summary>
		/// 垂足: the foot of the perpendicular from the point to the line (taken endless), as the first item.
		/// </summary>
		public static Tuple<XYZ> LineVerticalPt(Line line, XYZ pt) => Tuple.Create(GetLineVerticalPt(line, pt));

		/// <summary>
		/// 点是否在线上: whether the point lies on the line between its ends, or with <paramref name="isExtend"/> anywhere
		/// on the endless line.
		/// </summary>
		public static bool IsXYZInLine(Curve cur, XYZ pt, bool isExtend) {
			XYZ p0 = cur.GetEndPoint(0), p1 = cur.GetEndPoint(1);
			XYZ foot = GetLineVerticalPt(cur, pt);
			if (foot.DistanceTo(pt) > TOLERANCE) {
				return false;
			}
			return isExtend || Math.Abs(p0.DistanceTo(pt) + pt.DistanceTo(p1) - p0.DistanceTo(p1)) < TOLERANCE;
		}

		/// <summary>
		/// 点是否在管线上: of the run's location line.
		/// </summary>
		public static bool IsXYZInLine(MEPCurve mepCurve, XYZ pt, bool isExtend) {
			return IsXYZInLine(ToLineByMEPCurve(mepCurve), pt, isExtend);
		}

		/// <summary>
		/// 两线最近点: the points of the two lines that come closest, <paramref name="pt1"/> on the first; the lines taken
		/// endless, or with <paramref name="isBound"/> between their ends. Parallel lines: the first line's start and its
		/// foot on the second.
		/// </summary>
		public static void LineNearbyPt(Curve cur1, Curve cur2, bool isBound, ref XYZ pt1, ref XYZ pt2) {
			XYZ p1 = cur1.GetEndPoint(0), p2 = cur2.GetEndPoint(0);
			XYZ e1 = cur1.GetEndPoint(1) - p1, e2 = cur2.GetEndPoint(1) - p2;
			double a = e1.DotProduct(e1), b = e1.DotProduct(e2), c = e2.DotProduct(e2);
			XYZ w = p1 - p2;
			double d = e1.DotProduct(w), e = e2.DotProduct(w);
			double denom = a * c - b * b;
			double s, t;
			if (denom < 1e-12 * a * c) {
				s = 0;
				t = e / c;
			}
			else {
				s = (b * e - c * d) / denom;
				t = (a * e - b * d) / denom;
			}
			if (isBound) {
				s = Math.Max(0, Math.Min(1, s));
				t = Math.Max(0, Math.Min(1, (b * s + e) / c));
				s = Math.Max(0, Math.Min(1, (b * t - d) / a));
			}
			pt1 = p1 + e1 * s;
			pt2 = p2 + e2 * t;
		}

		/// <summary>
		/// 两线最近点: the point of the first line that comes closest to the second.
		/// </summary>
		public static void LineNearbyPt(Curve cur1, Curve cur2, bool isBound, ref XYZ pt1) {
			XYZ pt2 = null;
			LineNearbyPt(cur1, cur2, isBound, ref pt1, ref pt2);
		}

		/// <summary>
		/// 曲线延长线交点: where the two curves, taken endless, meet (see the list form).
		/// </summary>
		public static XYZ GetCurveExtendIntersectionPoint(Curve cur1, Curve cur2) {
			return GetCurveExtendIntersectionPoint(new System.Collections.Generic.List<Curve> { cur1, cur2 });
		}

		/// <summary>
		/// 两线最近端夹角: the angle (radians, 0 to π) between the two lines, each pointing away from its end that lies
		/// nearest to the other line's ends.
		/// </summary>
		public static double GetLineRecentlyPtAngle(Line line1, Line line2) {
			XYZ[] a = { line1.GetEndPoint(0), line1.GetEndPoint(1) }, b = { line2.GetEndPoint(0), line2.GetEndPoint(1) };
			int ia = 0, ib = 0;
			double best = double.MaxValue;
			for (int i = 0; i < 2; i++) {
				for (int j = 0; j < 2; j++) {
					if (a[i].DistanceTo(b[j]) < best) {
						best = a[i].DistanceTo(b[j]);
						ia = i;
						ib = j;
					}
				}
			}
			return (a[1 - ia] - a[ia]).AngleTo(b[1 - ib] - b[ib]);
		}

		/// <summary>
		/// 是否共线: the lines are parallel within <paramref name="angleTolerance"/> (degrees) and the second lies on the
		/// first's endless line within <paramref name="distanceTolerance"/> (feet).
		/// </summary>
		public static bool IsLineCollinear(Curve cur1, Curve cur2, double angleTolerance, double distanceTolerance) {
			XYZ d1 = (cur1.GetEndPoint(1) - cur1.GetEndPoint(0)).Normalize(), d2 = (cur2.GetEndPoint(1) - cur2.GetEndPoint(0)).Normalize();
			double angle = d1.AngleTo(d2);
			if (Math.Min(angle, Math.PI - angle) > angleTolerance * Math.PI / 180) {
				return false;
			}
			return GetLineVerticalPt(cur1, cur2.GetEndPoint(0)).DistanceTo(cur2.GetEndPoint(0)) <= distanceTolerance &&
				GetLineVerticalPt(cur1, cur2.GetEndPoint(1)).DistanceTo(cur2.GetEndPoint(1)) <= distanceTolerance;
		}

		/// <summary>
		/// 是否共线: of the runs' location lines.
		/// </summary>
		public static bool IsLineCollinear(MEPCurve mepCurve1, MEPCurve mepCurve2, double angleTolerance, double distanceTolerance) {
			return IsLineCollinear(ToLineByMEPCurve(mepCurve1), ToLineByMEPCurve(mepCurve2), angleTolerance, distanceTolerance);
		}

		/// <summary>
		/// 共线不相交: the lines lie on one line; with <paramref name="isBound"/> their pieces must also not overlap (they may
		/// touch at an end).
		/// </summary>
		public static bool IsLineCollinearNoIntersection(Curve cur1, Curve cur2, bool isBound) {
			if (!IsLineCollinear(cur1, cur2, 0.01, 0.001)) {
				return false;
			}
			if (!isBound) {
				return true;
			}
			XYZ p0 = cur1.GetEndPoint(0), d = (cur1.GetEndPoint(1) - p0).Normalize();
			double a0 = 0, a1 = (cur1.GetEndPoint(1) - p0).DotProduct(d);
			double b0 = (cur2.GetEndPoint(0) - p0).DotProduct(d), b1 = (cur2.GetEndPoint(1) - p0).DotProduct(d);
			return Math.Min(a1, Math.Max(b0, b1)) - Math.Max(a0, Math.Min(b0, b1)) <= TOLERANCE;
		}

		/// <summary>
		/// 是否垂直: the lines stand square to each other within <paramref name="tolerance"/> (the cosine of their angle).
		/// </summary>
		public static bool IsLineVertical(Curve cur1, Curve cur2, double tolerance) {
			XYZ d1 = (cur1.GetEndPoint(1) - cur1.GetEndPoint(0)).Normalize(), d2 = (cur2.GetEndPoint(1) - cur2.GetEndPoint(0)).Normalize();
			return Math.Abs(d1.DotProduct(d2)) <= tolerance;
		}

		/// <summary>
		/// 是否垂直: of the runs' location lines.
		/// </summary>
		public static bool IsLineVertical(MEPCurve mepCurve1, MEPCurve mepCurve2, double tolerance) {
			return IsLineVertical(ToLineByMEPCurve(mepCurve1), ToLineByMEPCurve(mepCurve2), tolerance);
		}
	}
}
