using Autodesk.Revit.DB;
using System;
using System.Collections.Generic;
using System.Linq;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 公共方法 (012 DorsaTo names it Comm): the connector of a run or fitting at a point, the nearest and square points
	/// of lines, the axis a line runs along, the face of an element towards a direction, the type of a loaded family.
	/// </summary>
	public class Common {
		static List<Connector> Connectors(Element elem) {
			ConnectorManager manager = (elem as MEPCurve)?.ConnectorManager ?? (elem as FamilyInstance)?.MEPModel?.ConnectorManager;
			return manager == null ? new List<Connector>() : manager.Connectors.Cast<Connector>().ToList();
		}

		/// <summary>
		/// 点处的连接件: the run's or fitting's connector nearest to the point; with <paramref name="isFar"/> the farthest.
		/// Null when it has none.
		/// </summary>
		public static Connector ConnectorByXYZ(Element elem, XYZ pt, bool isFar) {
			var ends = Connectors(elem).OrderBy(c => c.Origin.DistanceTo(pt)).ToList();
			return isFar ? ends.LastOrDefault() : ends.FirstOrDefault();
		}

		/// <summary>
		/// 平面上点处的连接件: the run's connector nearest to the point seen in plan (its height left aside);
		/// <paramref name="isClick"/> tells whether the point lies on that end in plan.
		/// </summary>
		public static Connector ConnectorByXYZByXY(MEPCurve mepCurve, XYZ pt, ref bool isClick) {
			Func<Connector, double> planDistance = c => Math.Sqrt(Math.Pow(c.Origin.X - pt.X, 2) + Math.Pow(c.Origin.Y - pt.Y, 2));
			Connector end = Connectors(mepCurve).OrderBy(planDistance).FirstOrDefault();
			isClick = end != null && planDistance(end) < 0.0001;
			return end;
		}

		/// <summary>
		/// 点处的连接件: the run's or fitting's connector nearest to the point.
		/// </summary>
		public static Connector ConnectorByXYZ(Element elem, XYZ pt) => ConnectorByXYZ(elem, pt, false);

		/// <summary>
		/// 最近点的连接件: the run's or fitting's connector nearest to the point; null when it has none.
		/// </summary>
		public static Connector ConnectorByNearbyXYZ(Element elem, XYZ pt) => ConnectorByXYZ(elem, pt, false);

		/// <summary>
		/// 未连接的连接件: the first connector of the run or fitting that nothing is joined to; null when all are joined.
		/// </summary>
		public static Connector NoConnector(Element elem) => Connectors(elem).FirstOrDefault(c => !c.IsConnected);

		/// <summary>
		/// 线上最近点: the point of the line (between its ends) nearest to the point.
		/// </summary>
		public static void LineNearbyPt(Line line, XYZ pt, ref XYZ nearPt) {
			XYZ p0 = line.GetEndPoint(0), p1 = line.GetEndPoint(1), d = p1 - p0;
			double t = Math.Max(0, Math.Min(1, (pt - p0).DotProduct(d) / d.DotProduct(d)));
			nearPt = p0 + d * t;
		}

		/// <summary>
		/// 两线最近点: the points of the two lines that come closest (see PointLineClass.LineNearbyPt).
		/// </summary>
		public static void LineNearbyPt(Line line1, Line line2, bool isBound, ref XYZ pt1, ref XYZ pt2) =>
			PointLineClass.LineNearbyPt(line1, line2, isBound, ref pt1, ref pt2);

		/// <summary>
		/// 垂足: the foot of the perpendicular from the point to the line (taken endless).
		/// </summary>
		public static XYZ LineVerticalPt(Line line, XYZ pt) => PointLineClass.GetLineVerticalPt(line, pt);

		/// <summary>
		/// 延伸点: the point <paramref name="length"/> away from <paramref name="pt"/> along the direction.
		/// </summary>
		public static XYZ GetExpendPt(XYZ pt, XYZ direction, double length) => pt + direction.Normalize() * length;

		/// <summary>
		/// 线的方向轴: the axis (±X, ±Y, ±Z) the line runs most nearly along; null when no axis comes first.
		/// </summary>
		public static XYZ DirectionAxisByLine(Line line) {
			XYZ d = line.Direction;
			double lx = Math.Abs(Math.Abs(d.X) - 1), ly = Math.Abs(Math.Abs(d.Y) - 1), lz = Math.Abs(Math.Abs(d.Z) - 1);
			if (lx < ly && lx < lz) return d.X > 0 ? XYZ.BasisX : -XYZ.BasisX;
			if (ly < lx && ly < lz) return d.Y > 0 ? XYZ.BasisY : -XYZ.BasisY;
			if (lz < lx && lz < ly) return d.Z > 0 ? XYZ.BasisZ : -XYZ.BasisZ;
			return null;
		}

		/// <summary>
		/// 构件的面: the plane face of the element's body whose normal points along the direction; null when none does.
		/// </summary>
		public static Face FindElementFace(Element elem, XYZ direction) {
			var geometry = elem.get_Geometry(new Options { ComputeReferences = true });
			if (geometry == null || direction == null) return null;
			foreach (GeometryObject obj in geometry) {
				if (!(obj is Solid solid)) continue;
				foreach (Face face in solid.Faces)
					if (face is PlanarFace pf && pf.FaceNormal.AngleTo(direction) < 0.01) return face;
			}
			return null;
		}

		/// <summary>
		/// 布置族: the first type of the loaded family of that name, made active for placing; null when the document has
		/// no such family.
		/// </summary>
		public static FamilySymbol LayoutFamily(Document doc, string familyName) {
			var family = new FilteredElementCollector(doc).OfClass(typeof(Family)).Cast<Family>().FirstOrDefault(f => f.Name == familyName);
			var symbol = family?.GetFamilySymbolIds().Select(id => doc.GetElement(id)).OfType<FamilySymbol>().FirstOrDefault();
			if (symbol != null && !symbol.IsActive) symbol.Activate();
			return symbol;
		}
	}
}
