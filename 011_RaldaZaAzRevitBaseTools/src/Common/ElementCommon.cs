using Autodesk.Revit.DB;
using System.Collections.Generic;
using System.Linq;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 元素公共类: the points and lines of elements.
	/// </summary>
	public partial class ElementCommon {
		/// <summary>
		/// 获取元素坐标 (as 047's PipeElemCommonClass.GetElementXYZ): a run's start and end; a fitting's connector
		/// origins by connector id; empty for anything else.
		/// </summary>
		public static List<XYZ> GetElementXYZ(Element elem) {
			List<XYZ> points = new List<XYZ>();
			FamilyInstance fitting = elem as FamilyInstance;
			if (fitting != null) {
				if (fitting.MEPModel == null || fitting.MEPModel.ConnectorManager == null) {
					return points;
				}
				points.AddRange(fitting.MEPModel.ConnectorManager.Connectors.Cast<Connector>().OrderBy(c => c.Id).Select(c => c.Origin));
				return points;
			}
			LocationCurve location = elem.Location as LocationCurve;
			if (location != null) {
				points.Add(location.Curve.GetEndPoint(0));
				points.Add(location.Curve.GetEndPoint(1));
			}
			return points;
		}

		/// <summary>
		/// 元素转直线: the element's location line; null when it has none.
		/// </summary>
		public static Line ToLine(Element elem) {
			LocationCurve location = elem.Location as LocationCurve;
			return location == null ? null : location.Curve as Line;
		}
	}
}
