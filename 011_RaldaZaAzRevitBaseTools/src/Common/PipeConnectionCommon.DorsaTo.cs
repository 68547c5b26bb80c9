using Autodesk.Revit.DB;
using System;
using System.Collections.Generic;
using System.Linq;
namespace RaldaZa.AzRevitBase.Common {
	/// <summary>
	/// 管道连接处理公共类, the joins of 012 DorsaTo's pipe, duct and tray connections: tees, crosses, unions and offsets
	/// (来回弯). Each brings the runs' facing ends to the point where they meet and places the fitting there; false
	/// when the runs don't lie as the join needs or the fitting can't be placed.
	/// </summary>
	public partial class PipeConnectionCommon {
		static Line LineOf(MEPCurve mepCurve) {
			return PointLineClass.ToLineByMEPCurve(mepCurve);
		}

		/// <summary>
		/// The run's end nearest to the point is moved onto it; its connector there comes back.
		/// </summary>
		static Connector EndAt(MEPCurve mepCurve, XYZ pt) {
			LocationCurve lc = (LocationCurve)mepCurve.Location;
			int end = NearEnd(lc.Curve, pt);
			if (!lc.Curve.GetEndPoint(end).IsAlmostEqualTo(pt)) {
				lc.Curve = WithEnd(lc.Curve, end, pt);
			}
			return mepCurve.ConnectorManager.Connectors.Cast<Connector>().First(c => c.Id == end);
		}

		static bool Collinear(MEPCurve a, MEPCurve b) {
			return PointLineClass.IsLineCollinear(LineOf(a), LineOf(b), 1, 0.01);
		}

		/// <summary>
		/// 三通连接: two of the runs lie on one line (the main, in either order of the arguments), the third is the branch;
		/// the tee stands where the branch's line meets the main's.
		/// </summary>
		public bool MEPCurveTee(MEPCurve mepCur1, MEPCurve mepCur2, MEPCurve mepCur3) {
			try {
				MEPCurve[] runs = { mepCur1, mepCur2, mepCur3 };
				int[][] orders = { new[] { 0, 1, 2 }, new[] { 0, 2, 1 }, new[] { 1, 2, 0 } };
				int[] order = orders.FirstOrDefault(o => Collinear(runs[o[0]], runs[o[1]]) && !Collinear(runs[o[0]], runs[o[2]]));
				if (order == null) {
					return false;
				}
				MEPCurve main1 = runs[order[0]], main2 = runs[order[1]], branch = runs[order[2]];
				XYZ pt = PointLineClass.GetCurveExtendIntersectionPoint(LineOf(main1), LineOf(branch));
				if (pt == null) {
					return false;
				}
				return this._document.Create.NewTeeFitting(EndAt(main1, pt), EndAt(main2, pt), EndAt(branch, pt)) != null;
			}
			catch (Exception) {
				return false;
			}
		}

		/// <summary>
		/// 四通连接: the runs lie two and two on two lines (in any order of the arguments); the cross stands where the
		/// two lines meet.
		/// </summary>
		public bool MEPCurveCross(MEPCurve mepCur1, MEPCurve mepCur2, MEPCurve mepCur3, MEPCurve mepCur4) {
			try {
				MEPCurve[] runs = { mepCur1, mepCur2, mepCur3, mepCur4 };
				int partner = Enumerable.Range(1, 3).FirstOrDefault(i => Collinear(runs[0], runs[i]));
				if (partner == 0) {
					return false;
				}
				int[] others = Enumerable.Range(1, 3).Where(i => i != partner).ToArray();
				MEPCurve a1 = runs[0], a2 = runs[partner], b1 = runs[others[0]], b2 = runs[others[1]];
				if (!Collinear(b1, b2) || Collinear(a1, b1)) {
					return false;
				}
				XYZ pt = PointLineClass.GetCurveExtendIntersectionPoint(LineOf(a1), LineOf(b1));
				if (pt == null) {
					return false;
				}
				return this._document.Create.NewCrossFitting(EndAt(a1, pt), EndAt(a2, pt), EndAt(b1, pt), EndAt(b2, pt)) != null;
			}
			catch (Exception) {
				return false;
			}
		}

		/// <summary>
		/// The end of each run that lies nearest to the other run's ends.
		/// </summary>
		static void FacingEnds(MEPCurve mepCur1, MEPCurve mepCur2, out XYZ end1, out XYZ end2) {
			Line l1 = LineOf(mepCur1), l2 = LineOf(mepCur2);
			var pairs = from i in new[] { 0, 1 } from j in new[] { 0, 1 }
						select new { a = l1.GetEndPoint(i), b = l2.GetEndPoint(j) };
			var best = pairs.OrderBy(p => p.a.DistanceTo(p.b)).First();
			end1 = best.a;
			end2 = best.b;
		}

		/// <summary>
		/// 直通连接: two runs on one line are joined where their facing ends meet halfway, by a union when they are of
		/// one size, else by a transition.
		/// </summary>
		public bool MEPCurveUnion(MEPCurve mepCur1, MEPCurve mepCur2) {
			try {
				if (!Collinear(mepCur1, mepCur2)) {
					return false;
				}
				XYZ end1, end2;
				FacingEnds(mepCur1, mepCur2, out end1, out end2);
				XYZ pt = (end1 + end2) / 2;
				Connector c1 = EndAt(mepCur1, pt), c2 = EndAt(mepCur2, pt);
				bool sameSize = Math.Abs(mepCur1.Diameter - mepCur2.Diameter) < 1e-9 && Math.Abs(mepCur1.Width - mepCur2.Width) < 1e-9 &&
					Math.Abs(mepCur1.Height - mepCur2.Height) < 1e-9;
				FamilyInstance fitting = sameSize ? this._document.Create.NewUnionFitting(c1, c2) : this._document.Create.NewTransitionFitting(c1, c2);
				return fitting != null;
			}
			catch (Exception) {
				return false;
			}
		}

		/// <summary>
		/// 来回弯: two parallel runs that don't lie on one line are joined by a run of the first one's type from one's
		/// facing end to the other's, with an elbow at each end.
		/// </summary>
		public bool MEPCurveBentBackAndForth(MEPCurve mepCur1, MEPCurve mepCur2) {
			try {
				Line l1 = LineOf(mepCur1), l2 = LineOf(mepCur2);
				double angle = l1.Direction.AngleTo(l2.Direction);
				if (Math.Min(angle, Math.PI - angle) > Math.PI / 180 || Collinear(mepCur1, mepCur2)) {
					return false;
				}
				XYZ end1, end2;
				FacingEnds(mepCur1, mepCur2, out end1, out end2);
				MEPCurve middle = this._document.GetElement(ElementTransformUtils.CopyElement(this._document, mepCur1.Id, XYZ.Zero).First()) as MEPCurve;
				((LocationCurve)middle.Location).Curve = Line.CreateBound(end1, end2);
				return MEPCurveElbow(mepCur1, middle) && MEPCurveElbow(middle, mepCur2);
			}
			catch (Exception) {
				return false;
			}
		}
	}
}
