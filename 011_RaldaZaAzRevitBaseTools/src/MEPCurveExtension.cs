using Autodesk.Revit.DB;
using System.Collections.Generic;
using System.Linq;
namespace RaldaZa.AzRevitBase {
	/// <summary>
	/// 管线连接件扩展: the connectors at a run's ends, and handing its joins over to other runs.
	/// </summary>
	public static class MEPCurveExtension {
		/// <summary>
		/// Two points closer than this (feet) are the same point.
		/// </summary>
		const double TOLERANCE = 0.0001;

		/// <summary>
		/// 获取全部连接件: the run's own connectors.
		/// </summary>
		public static List<Connector> GetAllConnector(this MEPCurve mepCurve) {
			return mepCurve.ConnectorManager.Connectors.Cast<Connector>().ToList();
		}

		/// <summary>
		/// 获取点处的连接件: the run's own connector nearest to the point.
		/// </summary>
		public static Connector GetConnector(this MEPCurve mepCurve, XYZ point) {
			return mepCurve.GetAllConnector().OrderBy(c => c.Origin.DistanceTo(point)).FirstOrDefault();
		}

		/// <summary>
		/// 获取点处所连接的连接件: the connector of another element that is joined to the run's connector at the
		/// point; null when that end is open or no end lies at the point.
		/// </summary>
		public static Connector GetByConnector(this MEPCurve mepCurve, XYZ point) {
			Connector own = mepCurve.GetConnector(point);
			if (own == null || own.Origin.DistanceTo(point) > TOLERANCE) {
				return null;
			}
			return own.AllRefs.Cast<Connector>().FirstOrDefault(c => c.Owner.Id != mepCurve.Id);
		}

		/// <summary>
		/// 断开连接件: separates the run's connector from everything joined to it.
		/// </summary>
		public static void DisconnectFromConnector(this MEPCurve mepCurve, Connector connector) {
			foreach (Connector other in connector.AllRefs.Cast<Connector>().ToList()) {
				connector.DisconnectFrom(other);
			}
		}

		/// <summary>
		/// 连接转移: what is joined to the run at the point is joined to <paramref name="target"/>'s end at that point
		/// instead (the run is about to give up that end).
		/// </summary>
		public static void ConnectToCurve(this MEPCurve mepCurve, MEPCurve target, XYZ point) {
			Connector own = mepCurve.GetConnector(point);
			Connector theirs = target.GetConnector(point);
			if (own == null || theirs == null || own.Origin.DistanceTo(point) > TOLERANCE || theirs.Origin.DistanceTo(point) > TOLERANCE) {
				return;
			}
			foreach (Connector other in own.AllRefs.Cast<Connector>().Where(c => c.Owner.Id != mepCurve.Id).ToList()) {
				own.DisconnectFrom(other);
				theirs.ConnectTo(other);
			}
		}
	}
}
