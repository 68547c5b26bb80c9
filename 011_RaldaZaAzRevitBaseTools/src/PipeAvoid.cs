/*
 * Reroutes a straight MEP curve in a Revit document around a crossing element, and finds which
 * elements cross. SingleAvoidPipe and DoubleAvoidPipe split the curve and copy it into pieces. One
 * piece is moved sideways by an offset vector, slanted pieces are laid between the old run and the
 * moved run, and neighbours are joined with elbows through PipeConnectionCommon on the same
 * document. The offset vector comes from the curve's dominant axis and an AvoidDirectionEnum, and
 * the slant end points come from CurveEvaluateXYZ. The modifying methods change the document, so
 * the caller must hold an open Revit transaction.
 */
using Autodesk.Revit.DB;
using Autodesk.Revit.DB.Electrical;
using Autodesk.Revit.DB.Mechanical;
using Autodesk.Revit.DB.Plumbing;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
namespace RaldaZa.AzRevitBase.Tools {
	public class PipeAvoid {
		/// <summary>
		/// 规定单位1米为304.8
		/// </summary>
		const double TOMETER = 304.8;
		/// <summary>
		/// 管道连接处理公共类
		/// </summary>
		Common.PipeConnectionCommon _pipeConnectionCommon;
		/// <summary>
		/// 文档
		/// </summary>
		Document _document;
		/// <summary>
		/// 构造函数
		/// </summary>
		/// <param name="doc"></param>
		public PipeAvoid(Document doc) {
			// Every copy, rotation and collector below acts on this document, and the connection
			// helper is built over the same one, so its elbows are placed there too.
			this._document = doc;
			this._pipeConnectionCommon = new Common.PipeConnectionCommon(this._document);
		}

		/// <summary>
		/// 单个管道躲避
		/// </summary>
		/// <param name="mepCurve">A管</param>
		/// <param name="point">躲避点,一般指B管与A管接触点</param>
		/// <param name="twoPoint">第二个点,一般指B管最垂点到原来A上距离垂点近的点,默认为z方向垂直向上偏移值</param>
		/// <param name="iDistance">偏移值,300代表300毫米,单位为毫米</param>
		/// <param name="dAngle">弧度,值越大两躲避管道越接近,范围在0-0.5</param>
		/// <param name="dirEnum">偏移方向,上下左右等方向偏移躲避</param>
		/// <returns>返回A管,C管,D管,元素集合,这里只返回管道,其他类型元素不做处理</returns>
		public IList<MEPCurve> SingleAvoidPipe(MEPCurve mepCurve, XYZ point, XYZ twoPoint, int iDistance, double dAngle, AvoidDirectionEnum dirEnum) {
			// On success the result holds three curves: the start-side copy, the rotated copy and
			// the original. It is empty when the offset end point cannot be found.
			IList<MEPCurve> lstMepcurve = new List<MEPCurve>();
			// 获取mepcurve 的曲线
			LocationCurve locCurve = mepCurve.Location as LocationCurve;
			// The original ends are read before the location is changed below, so they keep the
			// original geometry.
			XYZ sPoint = locCurve.Curve.GetEndPoint(0), ePoint = locCurve.Curve.GetEndPoint(1);
			// The original run is split at point: newCurve runs toward the start end and
			// secondNewCurve toward the far end.
			Curve newCurve = Line.CreateBound(point, sPoint);
			Curve secondNewCurve = Line.CreateBound(point, ePoint);
			// Chooses which half is moved. When the start end lies farther from point than from
			// twoPoint, the start-side half (later m1) is offset; otherwise the far-side half (the
			// original element) is.
			bool isCondition = sPoint.DistanceTo(point) > sPoint.DistanceTo(twoPoint);
			// Millimetres to feet: an iDistance of 300 gives a dis of about 0.984 ft.
			double dis = iDistance / TOMETER;
			// Checks that the half to be moved has room for the slant, before anything in the
			// document changes. The later calls use a translated copy of the same half, which has
			// the same length, so they find a point too. Example: dis 0.984 and dAngle 0.3 give
			// 0.940 ft. On a 3 ft half that is fraction 0.313 and passes; on a 1.5 ft half it is
			// 0.627 and fails.
			if (CurveEvaluateXYZ(isCondition ? newCurve : secondNewCurve, dis, dAngle) == null) {
				return lstMepcurve;
			}
			Line line1 = locCurve.Curve as Line;
			//方向向量
			XYZ dirXYZ = DirectionAxisPt(line1, dirEnum, dis);
			XYZ onetoe = point + dirXYZ, twoToe = ePoint + dirXYZ, threeToe = sPoint + dirXYZ;
			Curve newLine1 = Line.CreateBound(point, onetoe);
			//生成mepcurve
			Element pipe1 = this._document.GetElement(Autodesk.Revit.DB.ElementTransformUtils.CopyElement(this._document, mepCurve.Id, new XYZ(0, 0, 0)).ElementAt(0));
			MEPCurve m1 = pipe1 as MEPCurve;
			LocationCurve lc1 = m1.Location as LocationCurve;
			lc1.Curve = newCurve;
			mepCurve.ConnectToCurve(m1, sPoint);
			// The original element is cut back to the far half before the second copy is made, so
			// secondM1 starts out as that half.
			locCurve.Curve = secondNewCurve;
			Element secondDup = this._document.GetElement(Autodesk.Revit.DB.ElementTransformUtils.CopyElement(this._document, mepCurve.Id, new XYZ(0, 0, 0)).ElementAt(0)) as MEPCurve;
			MEPCurve secondM1 = secondDup as MEPCurve;
			LocationCurve lc2 = secondM1.Location as LocationCurve;
			Curve newCurve1;
			// The rotation axis is the axis of the offset's first non-zero component; with a zero
			// offset (iDistance 0) it stays Z.
			XYZ zDori = new XYZ(0, 0, 1);
			if (dirXYZ.X != 0) {
				zDori = new XYZ(1, 0, 0);
			}
			else if (dirXYZ.Y != 0) {
				zDori = new XYZ(0, 1, 0);
			}
			else if (dirXYZ.Z != 0) {
				zDori = new XYZ(0, 0, 1);
			}
			// Turning newCurve 90° about the offset axis at point gives a line through point that
			// is perpendicular to both the run and the offset. A quarter turn about that line
			// swings secondM1 from along the run to along the offset; its location curve is then
			// replaced below.
			newCurve1 = newCurve.CreateTransformed(Transform.CreateRotationAtPoint(zDori, Math.PI / 2, point));
			//旋转两管道，完成躲避
			ElementTransformUtils.RotateElement(this._document, secondM1.Id, Line.CreateBound(newCurve1.GetEndPoint(0), newCurve1.GetEndPoint(1)), (Math.PI / 2));
			if (isCondition) {
				// Start-side branch: m1 is shifted by onetoe - point, which equals dirXYZ, so it
				// runs from onetoe parallel to the old run.
				Curve transformedLine = lc1.Curve.CreateTransformed(Transform.CreateTranslation(onetoe - point));
				lc1.Curve = transformedLine;
				Curve currentCurve = lc1.Curve;
				//获取改造线延长xx度之后的点
				XYZ newEndPoint = CurveEvaluateXYZ(currentCurve, dis, dAngle);
				Line newLine = Line.CreateBound(newEndPoint, point);
				lc2.Curve = newLine;
				// interPoint is the first point reported for pipe1 that differs from onetoe, or
				// the first point if none differs; m1 is reset to start at newEndPoint so that it
				// meets the slant.
				List<XYZ> lsitXYZ = Common.ElementCommon.GetElementXYZ(pipe1);
				XYZ interPoint = lsitXYZ[0];
				foreach (var item in lsitXYZ) {
					if (!Common.PointLineClass.IsXYZIdentical(onetoe, item)) {
						interPoint = item;
						break;
					}
				}
				lc1.Curve = Line.CreateBound(newEndPoint, interPoint);
				// The elbows chain the original, the slant and the offset m1 in that order.
				_pipeConnectionCommon.MEPCurveElbow(mepCurve, secondM1);
				_pipeConnectionCommon.MEPCurveElbow(secondM1, m1);
				lstMepcurve.Add(m1);
				lstMepcurve.Add(secondM1);
				lstMepcurve.Add(mepCurve);
			}
			else {
				// Far-side branch: the original element, now running from point to ePoint, is
				// shifted by the offset, and m1 stays on the old line toward sPoint.
				Curve transformedLine = locCurve.Curve.CreateTransformed(Transform.CreateTranslation(onetoe - point));
				locCurve.Curve = transformedLine;
				Curve currentCurve = locCurve.Curve;
				XYZ newEndPoint = CurveEvaluateXYZ(currentCurve, dis, dAngle);
				Line newLine = Line.CreateBound(newEndPoint, point);
				lc2.Curve = newLine;
				// Same steps as the other branch, but over the original element's points, so the
				// moved original is reset to begin at newEndPoint.
				List<XYZ> lsitXYZ = Common.ElementCommon.GetElementXYZ(mepCurve);
				XYZ interPoint = lsitXYZ[0];
				foreach (var item in lsitXYZ) {
					if (!Common.PointLineClass.IsXYZIdentical(onetoe, item)) {
						interPoint = item;
						break;
					}
				}
				locCurve.Curve = Line.CreateBound(newEndPoint, interPoint);
				// Here the slant is elbowed to the moved original first, then m1 to the slant.
				_pipeConnectionCommon.MEPCurveElbow(secondM1, mepCurve);
				_pipeConnectionCommon.MEPCurveElbow(m1, secondM1);
				lstMepcurve.Add(m1);
				lstMepcurve.Add(secondM1);
				lstMepcurve.Add(mepCurve);
			}
			return lstMepcurve;
		}

		/// <summary>
		/// 双管同时避让
		/// </summary>
		/// <param name="mepCurve">A管</param>
		/// <param name="sPoint">与B管交点1</param>
		/// <param name="ePoint">与B管交点2</param>
		/// <param name="iDistance">偏移值</param>
		/// <param name="angle">角度</param>
		/// <param name="dirEnum">偏移方向</param>
		/// <returns>a,b,c,d实例集合</returns>
		public IList<MEPCurve> DoubleAvoidPipe(MEPCurve mepCurve, XYZ sPoint, XYZ ePoint, int iDistance, double angle, AvoidDirectionEnum dirEnum) {
			IList<MEPCurve> lstMepCurve = new List<MEPCurve>();
			// 获取mepcurve 的曲线
			LocationCurve locCurve = mepCurve.Location as LocationCurve;
			XYZ sLnPt = locCurve.Curve.GetEndPoint(0), eLnPt = locCurve.Curve.GetEndPoint(1);
			// Swaps the crossings so that sPoint is the one nearer end 0. The start piece and the
			// first slant are built around sPoint, the last piece around ePoint.
			if (sLnPt.DistanceTo(sPoint) > sLnPt.DistanceTo(ePoint)) {
				XYZ tempXYZ = sPoint;
				sPoint = ePoint;
				ePoint = tempXYZ;
			}

			//判断原有管两侧是否链接了其他元素
			List<Connector> lstconnect = mepCurve.GetAllConnector();
			// The end connectors are captured before the disconnect loop below, so they can be
			// attached to the first and last pieces at the end.
			Connector connectOne = mepCurve.GetByConnector(sLnPt);
			Connector connectTwo = mepCurve.GetByConnector(eLnPt);
			//偏移方向(根据原MEP线方向)
			double dis = iDistance / TOMETER;
			Line line1 = locCurve.Curve as Line;
			// Example: a run along X from (0,0,0) to (20,0,0) ft with crossings at x=8 and x=12,
			// iDistance 500 and Up gives a dis of about 1.640 and dirXYZ (0,0,1.640).
			XYZ dirXYZ = DirectionAxisByLine(line1, dirEnum, dis);
			XYZ sPoint1 = sPoint + dirXYZ;
			XYZ ePoint2 = ePoint + dirXYZ;
			Curve curve1 = Line.CreateBound(sLnPt, sPoint);
			Curve newCurve1 = Line.CreateBound(sPoint1, ePoint2);
			// The bridge is built in both directions so that each evaluation below measures inward
			// from its own end.
			Curve newCurve2 = Line.CreateBound(ePoint2, sPoint1);
			// Continuing the example with angle 0.5: 1.640·cos 0.5 ≈ 1.439 ft on a 4 ft bridge is
			// fraction 0.36, giving (9.44,0,1.64) and (10.56,0,1.64). With crossings 2 ft apart
			// the fraction is 0.72, so no point is found.
			XYZ newEndPoint1 = CurveEvaluateXYZ(newCurve1, dis, angle);
			XYZ newEndPoint2 = CurveEvaluateXYZ(newCurve2, dis, angle);
			// When either end cannot be found, the method returns an empty list before anything
			// in the document is changed.
			if (newEndPoint1 == null || newEndPoint2 == null) {
				return lstMepCurve;
			}
			//如果连接了，断开连接
			foreach (Connector conn in lstconnect) {
				mepCurve.DisconnectFromConnector(conn);
			}
			Curve workCurveOne = Line.CreateBound(sPoint1, sPoint);
			Curve workCurveTwo = Line.CreateBound(ePoint2, ePoint);
			Curve workELnPt = Line.CreateBound(ePoint, eLnPt);
			//创建Z轴方向暂时向量
			XYZ zDori = new XYZ(0, 0, 1);
			if (dirXYZ.X != 0) {
				zDori = new XYZ(1, 0, 0);
			}
			else if (dirXYZ.Y != 0) {
				zDori = new XYZ(0, 1, 0);
			}
			else if (dirXYZ.Z != 0) {
				zDori = new XYZ(0, 0, 1);
			}
			// The copies are made from the still unchanged original. m1 and m3 get a quarter turn
			// about a line through sPoint that is perpendicular to the run and the offset; m2 is
			// copied straight to the offset position. All their location curves are replaced
			// below.
			Element pipe1 = this._document.GetElement(Autodesk.Revit.DB.ElementTransformUtils.CopyElement(this._document, mepCurve.Id, new XYZ(0, 0, 0)).ElementAt(0));
			MEPCurve m1 = pipe1 as MEPCurve;
			LocationCurve lc1 = m1.Location as LocationCurve;
			Curve originPipeNewCurve1 = curve1.CreateTransformed(Transform.CreateRotationAtPoint(zDori, Math.PI / 2, sPoint));
			ElementTransformUtils.RotateElement(this._document, m1.Id, Line.CreateBound(originPipeNewCurve1.GetEndPoint(0), originPipeNewCurve1.GetEndPoint(1)), (Math.PI / 2));

			Element pipe2 = this._document.GetElement(Autodesk.Revit.DB.ElementTransformUtils.CopyElement(this._document, mepCurve.Id, dirXYZ).ElementAt(0)) as MEPCurve;
			MEPCurve m2 = pipe2 as MEPCurve;
			LocationCurve lc2 = m2.Location as LocationCurve;
			Element pipe3 = this._document.GetElement(Autodesk.Revit.DB.ElementTransformUtils.CopyElement(this._document, mepCurve.Id, new XYZ(0, 0, 0)).ElementAt(0)) as MEPCurve;
			MEPCurve m3 = pipe3 as MEPCurve;
			LocationCurve lc3 = m3.Location as LocationCurve;
			ElementTransformUtils.RotateElement(this._document, m3.Id, Line.CreateBound(originPipeNewCurve1.GetEndPoint(0), originPipeNewCurve1.GetEndPoint(1)), (Math.PI / 2));

			Element pipe4 = this._document.GetElement(Autodesk.Revit.DB.ElementTransformUtils.CopyElement(this._document, mepCurve.Id, new XYZ(0, 0, 0)).ElementAt(0)) as MEPCurve;
			MEPCurve m4 = pipe4 as MEPCurve;
			LocationCurve lc4 = m4.Location as LocationCurve;
			// Final chain: the original runs from sLnPt to sPoint, m1 slants to newEndPoint1, m2
			// bridges to newEndPoint2, m3 slants back to ePoint, and m4 runs from ePoint to eLnPt.
			// The earlier work curves are replaced by the slant ends.
			newCurve1 = Line.CreateBound(newEndPoint1, newEndPoint2);
			workCurveOne = Line.CreateBound(newEndPoint1, sPoint);
			workCurveTwo = Line.CreateBound(newEndPoint2, ePoint);
			locCurve.Curve = curve1;
			lc1.Curve = workCurveOne;
			lc2.Curve = newCurve1;
			lc3.Curve = workCurveTwo;
			lc4.Curve = workELnPt;
			this._pipeConnectionCommon.MEPCurveElbow(mepCurve, m1);
			this._pipeConnectionCommon.MEPCurveElbow(m2, m1);
			this._pipeConnectionCommon.MEPCurveElbow(m2, m3);
			this._pipeConnectionCommon.MEPCurveElbow(m3, m4);
			//加载连接件，判断A管原有管是否连接同系统其他元素
			//连接一侧连接件
			if (connectOne != null) {
				Connector rConne = mepCurve.GetConnector(sLnPt);
				if (!rConne.IsConnected) {
					rConne.ConnectTo(connectOne);
				}
			}
			//连接另外一侧连接件
			if (connectTwo != null) {
				Connector rConne = m4.GetConnector(eLnPt);
				if (!rConne.IsConnected) {
					rConne.ConnectTo(connectTwo);
				}
			}
			// The pieces are returned in chain order, from the start end to the far end.
			lstMepCurve.Add(mepCurve);
			lstMepCurve.Add(m1);
			lstMepCurve.Add(m2);
			lstMepCurve.Add(m3);
			lstMepCurve.Add(m4);
			return lstMepCurve;
		}

		/// <summary>
		/// 计算两管道相交面上的相交线，这些线是否和管道自身相交，相交则该交点和零管道距离
		/// </summary>
		/// <param name="elem1">A管</param>
		/// <param name="elem2">B管</param>
		/// <param name="leveValue">两管道之间的安全距离</param>
		/// <param name="sXYZ">在与A，B有相交的线上相交点</param>
		/// <param name="eXYZ">在与A，B有相交的线上相交点</param>
		/// <returns></returns>
		public bool InterElementLeveDistancePioint(Element elem1, Element elem2, int leveValue, ref XYZ sXYZ, ref XYZ eXYZ) {
			bool bFlag = false;
			sXYZ = null; eXYZ = null;
			// Both elements are read as lines, and origin is where they meet, as built by
			// WithThePlaneLinePt.
			Line childOne = Common.ElementCommon.ToLine(elem1);
			Line childTwo = Common.ElementCommon.ToLine(elem2);
			XYZ origin = WithThePlaneLinePt(childOne, childTwo, new XYZ(0, 0, 1), new XYZ(0, 0, 0), "z");
			Line newChildOne = Line.CreateBound(origin, childOne.GetEndPoint(0));
			Line newChildTwo = Line.CreateBound(origin, childOne.GetEndPoint(1));
			// leveValue is in millimetres and lengths are in feet, so length·304.8 gives
			// millimetres and the quotient is a fraction of each half. Example: 300 on a 5 ft half
			// (1524 mm) gives 0.197. A half shorter than 600 mm reaches 0.5.
			double distanceOne = leveValue / (newChildOne.Length * TOMETER);
			double distanceTwo = leveValue / (newChildTwo.Length * TOMETER);

			// A point is produced only when both fractions are under half. Each point is
			// then measured from the intersection point toward its end.
			if (distanceOne < 0.5 && distanceTwo < 0.5) {
				sXYZ = newChildOne.Evaluate(distanceOne, true);
				eXYZ = newChildTwo.Evaluate(distanceTwo, true);
				bFlag = true;
			}
			return bFlag;
		}

		/// <summary>
		/// 指定多个元素扩大外观轮廓求交,返回相交的元素集合
		/// </summary>
		/// <param name="doc">文档</param>
		/// <param name="elemList">元素集合</param>
		/// <returns>GeomIntersectElement集合</returns>
		public List<GeomIntersectElement> GetInterElementList(Document doc, IList<Element> elemList) {
			List<GeomIntersectElement> geomList = new List<GeomIntersectElement>();
			ICollection<ElementId> col = new List<ElementId>();
			foreach (var item in elemList)
				col.Add(item.Id);

			//extenorPlusElem扩大轮廓的元素
			foreach (var extenorPlusElem in elemList) {
				// An element already stored as the second of a pair is skipped entirely, so its
				// own crossings with later elements are not searched. This keeps a pair from being
				// stored again in reverse.
				bool isMark = false;
				foreach (var item in geomList) {
					if (item.Elem2.Id.IntegerValue == extenorPlusElem.Id.IntegerValue) {
						isMark = true;
						break;
					}
				}
				if (isMark) continue;
				// Only solids that sit directly in the geometry returned by get_Geometry are
				// tested; other geometry objects are skipped.
				Options opt = new Options();
				opt.ComputeReferences = true;
				GeometryElement gearRoom = extenorPlusElem.get_Geometry(opt);
				foreach (var geomObj in gearRoom) {
					if (geomObj is Solid) {
						Solid solid = geomObj as Solid;
						//被求交的元素集合
						FilteredElementCollector col1 = new FilteredElementCollector(doc, col);
						//获取与solid相交的元素
						ElementIntersectsSolidFilter fiter = new ElementIntersectsSolidFilter(solid);
						col1.WherePasses(fiter);
						foreach (var item in col1) {
							// An element intersects its own solid, so it is excluded here.
							if (item.Id.IntegerValue == extenorPlusElem.Id.IntegerValue) {
								continue;
							}
							GeomIntersectElement interElemOne = new GeomIntersectElement();
							interElemOne.Elem1 = extenorPlusElem;
							interElemOne.Elem2 = item;
							geomList.Add(interElemOne);
						}
					}
				}
			}
			return geomList;
		}

		/// <summary>
		/// 指定两个元素集合求交集,返回相交的元素集合
		/// </summary>
		/// <param name="doc">文档</param>
		/// <param name="elemList1">元素集合</param>
		/// <param name="elemList2">元素集合</param>
		/// <returns>GeomIntersectElement集合</returns>
		public List<GeomIntersectElement> GetInterElementList(Document doc, IList<Element> elemList1, IList<Element> elemList2) {
			List<GeomIntersectElement> geomList = new List<GeomIntersectElement>();
			ICollection<ElementId> col1 = new List<ElementId>();
			ICollection<ElementId> col2 = new List<ElementId>();
			ICollection<int> lstcol2 = new List<int>();
			foreach (var item in elemList1)
				col1.Add(item.Id);
			foreach (var item in elemList2)
				col2.Add(item.Id);
			foreach (var item in elemList2)
				lstcol2.Add(item.Id.IntegerValue);

			// No already-seen check is made here, so an element that is in both lists can give
			// both (a,b) and (b,a).
			foreach (var extenorPlusElem in elemList1) {
				Options opt = new Options();
				opt.ComputeReferences = true;
				GeometryElement gearRoom = extenorPlusElem.get_Geometry(opt);
				foreach (var geomObj in gearRoom) {
					if (geomObj is Solid) {
						Solid solid = geomObj as Solid;
						//被求交的元素集合
						FilteredElementCollector col3 = new FilteredElementCollector(doc, col2);
						//获取与solid相交的元素
						ElementIntersectsSolidFilter fiter = new ElementIntersectsSolidFilter(solid);
						col3.WherePasses(fiter);
						foreach (var item in col3) {
							if (item.Id.IntegerValue == extenorPlusElem.Id.IntegerValue) {
								continue;
							}
							if (!lstcol2.Contains(item.Id.IntegerValue)) {
								continue;
							}
							GeomIntersectElement interElemOne = new GeomIntersectElement();
							interElemOne.Elem1 = extenorPlusElem;
							interElemOne.Elem2 = item;
							geomList.Add(interElemOne);
						}
					}
				}
			}
			return geomList;
		}

		/// <summary>
		/// 判断A管与B管是否为管道
		/// </summary>
		/// <param name="elem1"></param>
		/// <param name="elem2"></param>
		/// <returns></returns>
		public bool IsConditionPipe(Element elem1, Element elem2) {
			bool bFlag = false;
			// Same runtime class: the pair qualifies unless the second element's dominant axis is
			// Z.
			if (elem1.GetType() == elem2.GetType()) {
				//管与管
				XYZ line1Dri = DirectionAxisByLine(elem1);
				XYZ line2Dri = DirectionAxisByLine(elem2);
				//直管
				bFlag = true;
				if (line2Dri.Z != 0) {
					bFlag = false;
				}
			}
			else {
				//管外其他元素
				var type = elem2.GetType().Name;
				// Different classes are matched on the first element's class name. A duct pairs
				// with anything, a cable tray with a pipe or a conduit, and a pipe with a conduit;
				// a conduit or any other class gives false.
				switch (elem1.GetType().Name) {
					case "Duct":
					bFlag = true;
					break;
					case "CableTray":
					if (type.Equals("Pipe") || type.Equals("Conduit")) {
						bFlag = true;
					}
					break;
					case "Pipe":
					if (type.Equals("Conduit")) {
						bFlag = true;
					}
					break;
					case "Conduit":
					break;
				}
			}
			return bFlag;
		}

		#region 公共方法
		/// <summary>
		/// 相交面上的相交点
		/// </summary>
		private XYZ WithThePlaneLinePt(Line lin1, Line lin2, XYZ axis, XYZ origin, string axisStr = "") {
			//直线tempChildOne的相交点
			XYZ stInlSq1 = lin1.GetEndPoint(0);
			XYZ enInlSq1 = lin1.GetEndPoint(1);
			XYZ stInlSq2 = lin2.GetEndPoint(0);
			List<Line> lstLine = new List<Line>();
			lstLine.Add(lin1);
			lstLine.Add(lin2);

			XYZ newTOne = null;
			XYZ dirr = null;//有直线方向计算出来的方向，目的是为了找到相交面
			XYZ dir1 = DirectionAxisByLine(lin1);
			XYZ dir2 = DirectionAxisByLine(lin2);
			// Picks the coordinate to pin at the end. A vertical line with one along X gives y, a
			// vertical line with one along Y gives x, and any other pair gives z.
			if (dir1.Z != 0 && dir2.X != 0 || dir2.Z != 0 && dir1.X != 0) {
				dirr = new XYZ(0, 1, 0);
				axisStr = "y";
			}
			else if (dir1.Z != 0 && dir2.Y != 0 || dir2.Z != 0 && dir1.Y != 0) {
				dirr = new XYZ(1, 0, 0);
				axisStr = "x";
			}
			else {
				dirr = new XYZ(0, 0, 1);
				axisStr = "z";
			}
			List<Curve> lstCurve = new List<Curve>();
			// The plane passes through both ends of lin1 and the start of lin2. Lines for which
			// GetLineToPlane gives null are dropped before the extended intersection is taken.
			Common.PlaneLineOperation planeLineCommon = new Common.PlaneLineOperation(stInlSq1, enInlSq1, stInlSq2);
			foreach (var item in lstLine) {
				Line line = planeLineCommon.GetLineToPlane(item);
				if (line != null)
					lstCurve.Add(line);
			}
			newTOne = Common.PointLineClass.GetCurveExtendIntersectionPoint(lstCurve);
			//空间内的直线实质是虚拟的，并没有真正的交点（这些线可能不会在同一面上）
			if (!string.IsNullOrEmpty(axisStr)) {
				//生成将相交点翻转到起点面上的相交点
				switch (axisStr) {
					case "x":
					case "X":
					newTOne = new XYZ(stInlSq1.X, newTOne.Y, newTOne.Z);
					break;
					case "y":
					case "Y":
					newTOne = new XYZ(newTOne.X, stInlSq1.Y, newTOne.Z);
					break;
					case "z":
					case "Z":
					newTOne = new XYZ(newTOne.X, newTOne.Y, stInlSq1.Z);
					break;
				}
			}
			return newTOne;
		}

		/// <summary>
		/// 管运动方向根据线判定
		/// </summary>
		/// <param name="line1">线</param>
		/// <param name="dirEnum">方向</param>
		/// <param name="iDistance">距离</param>
		/// <returns></returns>
		private XYZ DirectionAxisByLine(Line line1, AvoidDirectionEnum dirEnum, double iDistance) {
			XYZ dirXYZ = null;
			XYZ lineDri = line1.Direction;
			//欧氏距离
			double lOne = Math.Abs(Math.Abs(lineDri.X) - 1);
			double lTwo = Math.Abs(Math.Abs(lineDri.Y) - 1);
			double lThree = Math.Abs(Math.Abs(lineDri.Z) - 1);
			// Example: direction (0.96,0.28,0) gives 0.04, 0.72 and 1, so X dominates, and Left
			// with 0.984 gives (0,0.984,0). The sign of the line does not change the result.
			if (lOne < lTwo && lOne < lThree)  //X方向向量优先级最高
			{
				switch (dirEnum) {
					case AvoidDirectionEnum.Up:
					dirXYZ = new XYZ(0, 0, iDistance);
					break;
					case AvoidDirectionEnum.Down:
					dirXYZ = new XYZ(0, 0, -iDistance);
					break;
					case AvoidDirectionEnum.Left:
					dirXYZ = new XYZ(0, iDistance, 0);
					break;
					case AvoidDirectionEnum.Right:
					dirXYZ = new XYZ(0, -iDistance, 0);
					break;
				}
			}
			else if (lTwo < lOne && lTwo < lThree) //Y方向向量
			{
				switch (dirEnum) {
					case AvoidDirectionEnum.Up:
					dirXYZ = new XYZ(0, 0, iDistance);
					break;
					case AvoidDirectionEnum.Down:
					dirXYZ = new XYZ(0, 0, -iDistance);
					break;
					case AvoidDirectionEnum.Left:
					dirXYZ = new XYZ(iDistance, 0, 0);
					break;
					case AvoidDirectionEnum.Right:
					dirXYZ = new XYZ(-iDistance, 0, 0);
					break;
				}
			}
			else if (lThree < lOne && lThree < lTwo) //Z方向向量
			{
				// For a vertical run, Up and Down move along Y instead of Z.
				switch (dirEnum) {
					case AvoidDirectionEnum.Up:
					dirXYZ = new XYZ(0, iDistance, 0);
					break;
					case AvoidDirectionEnum.Down:
					dirXYZ = new XYZ(0, -iDistance, 0);
					break;
					case AvoidDirectionEnum.Left:
					dirXYZ = new XYZ(iDistance, 0, 0);
					break;
					case AvoidDirectionEnum.Right:
					dirXYZ = new XYZ(-iDistance, 0, 0);
					break;
				}
			}
			return dirXYZ;
		}

		/// <summary>
		/// 管运动方向根据线判定
		/// </summary>
		/// <param name="lin">线</param>
		/// <returns></returns>
		private XYZ DirectionAxisByLine(Line lin) {
			XYZ dirXYZ = null;
			XYZ lineDri = lin.Direction;
			//欧氏距离
			double lOne = Math.Abs(Math.Abs(lineDri.X) - 1);
			double lTwo = Math.Abs(Math.Abs(lineDri.Y) - 1);
			double lThree = Math.Abs(Math.Abs(lineDri.Z) - 1);
			// Returns the signed unit axis: direction (-0.8,0.6,0) scores 0.2 for X and 0.4 for Y,
			// so the result is (-1,0,0).
			if (lOne < lTwo && lOne < lThree)  //X方向向量优先级最高
			{
				dirXYZ = lineDri.X > 0 ? new XYZ(1, 0, 0) : new XYZ(-1, 0, 0);

			}
			else if (lTwo < lOne && lTwo < lThree) //Y方向向量
			{
				dirXYZ = lineDri.Y > 0 ? new XYZ(0, 1, 0) : new XYZ(0, -1, 0);
			}
			else if (lThree < lOne && lThree < lTwo) //Z方向向量
			{
				dirXYZ = lineDri.Z > 0 ? new XYZ(0, 0, 1) : new XYZ(0, 0, -1);
			}
			return dirXYZ;
		}

		/// <summary>
		/// 管运动方向根据产生碰撞的类判断
		/// </summary>
		/// <param name="elem"></param>
		/// <returns></returns>
		private XYZ DirectionAxisByLine(Element elem) {
			// The element is read as a line and passed to the line version.
			Line lin = Common.ElementCommon.ToLine(elem);
			return DirectionAxisByLine(lin);
		}

		/// <summary>
		/// 管运动方向根据线判定
		/// </summary>
		/// <param name="line1">线</param>
		/// <param name="dirEnum">方向</param>
		/// <param name="iDistance">距离</param>
		/// <returns></returns>
		private XYZ DirectionAxisPt(Line line1, AvoidDirectionEnum dirEnum, double iDistance) {
			// The mapping is case for case the same as in the three-argument DirectionAxisByLine.
			XYZ dirXYZ = null;
			XYZ lineDri = line1.Direction;
			//欧氏距离
			double lOne = Math.Abs(Math.Abs(lineDri.X) - 1);
			double lTwo = Math.Abs(Math.Abs(lineDri.Y) - 1);
			double lThree = Math.Abs(Math.Abs(lineDri.Z) - 1);
			if (lOne < lTwo && lOne < lThree)  //X方向向量优先级最高
			{
				switch (dirEnum) {
					case AvoidDirectionEnum.Up:
					dirXYZ = new XYZ(0, 0, iDistance);
					break;
					case AvoidDirectionEnum.Down:
					dirXYZ = new XYZ(0, 0, -iDistance);
					break;
					case AvoidDirectionEnum.Left:
					dirXYZ = new XYZ(0, iDistance, 0);
					break;
					case AvoidDirectionEnum.Right:
					dirXYZ = new XYZ(0, -iDistance, 0);
					break;
				}
			}
			else if (lTwo < lOne && lTwo < lThree) //Y方向向量
			{
				switch (dirEnum) {
					case AvoidDirectionEnum.Up:
					dirXYZ = new XYZ(0, 0, iDistance);
					break;
					case AvoidDirectionEnum.Down:
					dirXYZ = new XYZ(0, 0, -iDistance);
					break;
					case AvoidDirectionEnum.Left:
					dirXYZ = new XYZ(iDistance, 0, 0);
					break;
					case AvoidDirectionEnum.Right:
					dirXYZ = new XYZ(-iDistance, 0, 0);
					break;
				}
			}
			else if (lThree < lOne && lThree < lTwo) //Z方向向量
			{
				switch (dirEnum) {
					case AvoidDirectionEnum.Up:
					dirXYZ = new XYZ(0, iDistance, 0);
					break;
					case AvoidDirectionEnum.Down:
					dirXYZ = new XYZ(0, -iDistance, 0);
					break;
					case AvoidDirectionEnum.Left:
					dirXYZ = new XYZ(iDistance, 0, 0);
					break;
					case AvoidDirectionEnum.Right:
					dirXYZ = new XYZ(-iDistance, 0, 0);
					break;
				}
			}
			return dirXYZ;
		}

		/// <summary>
		/// cur管线获的cosH角度值的延长线端点XYZ值
		/// </summary>
		/// <param name="cur">管线</param>
		/// <param name="cosH">另cosH值</param>
		/// <param name="angle">角度</param>
		/// <returns>端点XYZ值</returns>
		private XYZ CurveEvaluateXYZ(Curve cur, double cosH, double angle) {
			XYZ newEndPoint = null;
			//另H值为绝对值
			double absH = Math.Abs(cosH);
			//另转化浮点值
			double donwH = Math.Cos(angle) * absH;
			//当前总长
			double len = cur.Length;
			//另延长浮点值
			double newLen = donwH / len;
			//端点XYZ值延长Cos值
			//如果延长量大于等于同，则表示另个方向
			if (newLen < 0.5) {
				newEndPoint = cur.Evaluate(newLen, true);
			}
			return newEndPoint;
		}

		#endregion
	}
}
