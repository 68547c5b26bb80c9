using Autodesk.Revit.DB;
using System.Collections.Generic;
using System.Linq;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 元素公共类, what 012 DorsaTo's connections ask of a run or fitting: its connectors, the open ones, and the shape
	/// of its section.
	/// </summary>
	public partial class ElementCommon {
		static IEnumerable<Connector> Connectors(Element elem) {
			ConnectorManager manager = (elem as MEPCurve)?.ConnectorManager ?? (elem as FamilyInstance)?.MEPModel?.ConnectorManager;
			return manager == null ? Enumerable.Empty<Connector>() : manager.Connectors.Cast<Connector>().OrderBy(c => c.Id);
		}

		/// <summary>
		/// 全部连接件: the connectors of the run or fitting, by id; empty for anything else.
		/// </summary>
		public static List<Connector> GetElementsConnectorBunsenList(Element elem) {
			return Connectors(elem).ToList();
		}

		/// <summary>
		/// 未连接的连接件: the connectors of the run or fitting that nothing is joined to, by id.
		/// </summary>
		public static List<Connector> GetElementsNoConnector(Element elem) {
			return Connectors(elem).Where(c => !c.IsConnected).ToList();
		}

		/// <summary>
		/// 截面形状: "圆形" (round), "矩形" (rectangular) or "椭圆形" (oval), by the run's end connectors; "" when it has none.
		/// </summary>
		public static string GetElementSectionShape(Document doc, Element elem) {
			Connector end = Connectors(elem).FirstOrDefault();
			if (end == null) {
				return "";
			}
			switch (end.Shape) {
				case ConnectorProfileType.Round: return "圆形";
				case ConnectorProfileType.Rectangular: return "矩形";
				case ConnectorProfileType.Oval: return "椭圆形";
				default: return "";
			}
		}
	}
}
