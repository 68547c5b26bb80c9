using Autodesk.Revit.DB;
using System;
using System.Collections.Generic;
using System.Linq;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 公共方法 (012 DorsaTo names it Comm): the connector of a run or fitting at a point.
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
	}
}
