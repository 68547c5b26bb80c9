using Autodesk.Revit.DB;
using System;
using System.Collections.Generic;
using System.Linq;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 管道连接处理公共类: joins runs of one document with fittings.
	/// </summary>
	public partial class PipeConnectionCommon {
		Document _document;
		public PipeConnectionCommon(Document doc) {
			this._document = doc;
		}

		/// <summary>
		/// 弯头连接: the facing ends of the two runs are brought to the point where their lines meet and joined there
		/// with an elbow. False when the runs are parallel or the elbow cannot be placed.
		/// </summary>
		public bool MEPCurveElbow(MEPCurve mepCurve1, MEPCurve mepCurve2) {
			try {
				LocationCurve lc1 = (LocationCurve)mepCurve1.Location, lc2 = (LocationCurve)mepCurve2.Location;
				XYZ corner = PointLineClass.GetCurveExtendIntersectionPoint(new List<Curve> { lc1.Curve, lc2.Curve });
				if (corner == null) {
					return false;
				}
				int end1 = NearEnd(lc1.Curve, corner), end2 = NearEnd(lc2.Curve, corner);
				lc1.Curve = WithEnd(lc1.Curve, end1, corner);
				lc2.Curve = WithEnd(lc2.Curve, end2, corner);
				Connector c1 = mepCurve1.ConnectorManager.Connectors.Cast<Connector>().First(c => c.Id == end1);
				Connector c2 = mepCurve2.ConnectorManager.Connectors.Cast<Connector>().First(c => c.Id == end2);
				return this._document.Create.NewElbowFitting(c1, c2) != null;
			}
			catch (Exception) {
				return false;
			}
		}

		static int NearEnd(Curve curve, XYZ pt) {
			return curve.GetEndPoint(0).DistanceTo(pt) <= curve.GetEndPoint(1).DistanceTo(pt) ? 0 : 1;
		}

		static Curve WithEnd(Curve curve, int end, XYZ pt) {
			return end == 0 ? Line.CreateBound(pt, curve.GetEndPoint(1)) : Line.CreateBound(curve.GetEndPoint(0), pt);
		}
	}
}
