Imports System.Runtime.InteropServices
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CADLib
Imports CptLib
Imports RevitLib
Imports ElevationLib
Imports ComponentLib
Imports ComponentProper
Imports GraphicsMathLib

Partial Public Class BaoWenDecorateBase
	Inherits BaseGraphy

	''' <summary>
	''' 装饰线向内偏移40值
	''' </summary>
	Protected DedMcmPRECISION As Double = 0


	Protected DedMcmPRECISIONQD As Double = 0


	''' <summary>
	''' 获取与装饰线相关墙，不分类型和上、下
	''' </summary>
	Public Function GetRelationWall(doc As Document, ByVal colCrossWallLB As Collection, ByVal lineDecorate As Element, ByVal decorateLineGraphy As GraphicsBlock, ByVal DedMcmPRECISION As Double) As List(Of Autodesk.Revit.DB.Wall)
		' Keeps each wall in colCrossWallLB that the decoration runs alongside. The vertical
		' overlap must exceed half the decoration's height, the plan lines must be parallel, their
		' distance may exceed the sum of both half widths plus the offset by at most 0.1, and the
		' moved decoration must share a stretch with the wall line. The parameter DedMcmPRECISION
		' shadows the field of the same name. A non-wall decoration, a missing or empty collection
		' or a null graphic gives an empty list, never Nothing.
		Dim listRst As New List(Of Wall)
		If TypeOf lineDecorate Is Wall = False Then Return listRst
		If colCrossWallLB Is Nothing OrElse colCrossWallLB.Count = 0 OrElse decorateLineGraphy Is Nothing Then Return listRst
		'撞墙高度
		Dim wallHeight As Double = GetWallHeight(doc, lineDecorate)
		'撞墙的高程和顶高程
		Dim decorateElevation1 As Integer = 0
		Dim decorateElevation2 As Integer = 0
		MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, lineDecorate, decorateElevation1, decorateElevation2)
		'撞墙宽度
		Dim width As Double = CInt(CType(lineDecorate, Wall).Width * 304.8)
		Dim walls As Collection = colCrossWallLB
		If Not walls Is Nothing AndAlso walls.Count > 0 Then
			Dim objCheck As New Judgement()
			' Items are read as Element from a late-bound Collection; anything that is not a Wall
			' is passed over by the next test.
			For Each spaceEle As Element In walls

				'与瓦块相交处里，分为相交处理，不相交不处理，最后直接移动到-40
				If TypeOf spaceEle Is Wall Then
					If objCheck.IsLB(doc, spaceEle) = False OrElse TypeOf spaceEle Is Wall Then
						Dim eleElevation1 As Integer = 0
						Dim eleElevation2 As Integer = 0
						MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, spaceEle, eleElevation1, eleElevation2)
						Dim elementInterCommomLen As Double = 0
						' Besides the yes/no answer, IsCross writes the overlap length into
						' elementInterCommomLen, which the half-height test below relies on.
						If BaseGraphy.IsCross(decorateElevation1, decorateElevation2, eleElevation1, eleElevation2, elementInterCommomLen) = True Then
							' Example: with wallHeight 3000, an overlap of 1600 passes and 1200
							' does not, because the overlap must be more than 1500.
							If elementInterCommomLen > wallHeight / 2 Then
								Dim radomGeometry As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(doc, m_app, spaceEle)
								' Only parallel walls go on; a wall meeting the decoration at an
								' angle is never returned, whatever its distance.
								If GraphicsMathLib.LayerObjectClass.IsParallelObj(radomGeometry, decorateLineGraphy) Then


									Dim wWidth As Double = (CType(spaceEle, Wall).Width * 304.8 / 2)
									Dim wallLastDecorateLineGraphy As GraphicsBlock = Nothing

									Dim wallSideLineGraphy As GraphicsBlock = GetWallSideParallelMidLine(spaceEle, True, colCrossWallLB)
									' Example with a 200 wall (wWidth 100), a 60 decoration (width
									' / 2 is 30) and an offset of 40: the limit is 170, so a
									' distance of 170.05 is kept and 170.2 is skipped by Continue
									' For.
									Dim dist As Double = Math.Abs(GetTwoObjDist(radomGeometry, decorateLineGraphy))
									If dist - (wWidth + (width / 2) + DedMcmPRECISION) > 0.1 Then Continue For

									Dim spt As PointDouble = New PointDouble
									' Only the start point of the wall line is used; it tells
									' GetMoveObj which side to move the decoration towards, and
									' the end point goes into a discarded PointDouble.
									radomGeometry.GetBegEndPoint(spt, New PointDouble)
									'增加对上下的判断，碰到另一面的偏移40线还是同一面偏移40线
									Dim moveObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(decorateLineGraphy, dist, spt)
									If GraphicsMathLib.LayerObjectClass.GetCrossPartLen(moveObj, radomGeometry) > 0 Then
										wallLastDecorateLineGraphy = moveObj
									End If

									' A wall passes when the current element's graphic CurGraphy
									' is not parallel to it, or when the moved copy overlapped it.
									' It is then added only for polyline or arc decorations, so
									' any other graphic type yields no walls.
									If GraphicsMathLib.LayerObjectClass.IsParallelObj(CurGraphy, radomGeometry) = False OrElse Not wallLastDecorateLineGraphy Is Nothing Then
										If TypeOf decorateLineGraphy Is PolyLineBlock Then
											listRst.Add(spaceEle)
										ElseIf TypeOf decorateLineGraphy Is ArcBlock Then
											listRst.Add(spaceEle)
										End If

									End If
								End If
							End If
						End If
					End If
				End If
			Next
		End If
		Return listRst
	End Function


	''' <summary>
	''' 获取与装饰线相关墙，不分类型和上、下
	''' </summary>
	Public Function GetRelationWall1(doc As Document, ByVal colCrossWallLB As Collection, ByVal lineDecorate As Element, ByVal decorateLineGraphy As GraphicsBlock, ByVal DedMcmPRECISION As Double) As List(Of Autodesk.Revit.DB.Wall)
		' Same filter as GetRelationWall, except that any vertical overlap reported by IsCross is
		' enough. There is no more-than-half-height test, so this can return walls that
		' GetRelationWall drops, for example a wall overlapping by 300 when wallHeight is 3000.
		Dim listRst As New List(Of Wall)
		If TypeOf lineDecorate Is Wall = False Then Return listRst
		If colCrossWallLB Is Nothing OrElse colCrossWallLB.Count = 0 OrElse decorateLineGraphy Is Nothing Then Return listRst
		'撞墙高度
		Dim wallHeight As Double = GetWallHeight(doc, lineDecorate)
		'撞墙的高程和顶高程
		Dim decorateElevation1 As Integer = 0
		Dim decorateElevation2 As Integer = 0
		MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, lineDecorate, decorateElevation1, decorateElevation2)
		'撞墙宽度
		Dim width As Double = CInt(CType(lineDecorate, Wall).Width * 304.8)
		Dim walls As Collection = colCrossWallLB
		If Not walls Is Nothing AndAlso walls.Count > 0 Then
			Dim objCheck As New Judgement()
			For Each spaceEle As Element In walls

				'与瓦块相交处里，分为相交处理，不相交不处理，最后直接移动到-40
				If TypeOf spaceEle Is Wall Then
					If objCheck.IsLB(doc, spaceEle) = False OrElse TypeOf spaceEle Is Wall Then
						Dim eleElevation1 As Integer = 0
						Dim eleElevation2 As Integer = 0
						MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, spaceEle, eleElevation1, eleElevation2)
						Dim elementInterCommomLen As Double = 0
						If BaseGraphy.IsCross(decorateElevation1, decorateElevation2, eleElevation1, eleElevation2, elementInterCommomLen) = True Then

							Dim radomGeometry As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(doc, m_app, spaceEle)
							If GraphicsMathLib.LayerObjectClass.IsParallelObj(radomGeometry, decorateLineGraphy) Then


								Dim wWidth As Double = (CType(spaceEle, Wall).Width * 304.8 / 2)
								Dim wallLastDecorateLineGraphy As GraphicsBlock = Nothing

								Dim wallSideLineGraphy As GraphicsBlock = GetWallSideParallelMidLine(spaceEle, True, colCrossWallLB)
								Dim dist As Double = Math.Abs(GetTwoObjDist(radomGeometry, decorateLineGraphy))
								' Same distance limit as GetRelationWall: half of each width plus
								' the offset, with 0.1 of slack.
								If dist - (wWidth + (width / 2) + DedMcmPRECISION) > 0.1 Then Continue For

								Dim spt As PointDouble = New PointDouble
								radomGeometry.GetBegEndPoint(spt, New PointDouble)
								'增加对上下的判断，碰到另一面的偏移40线还是同一面偏移40线
								Dim moveObj As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(decorateLineGraphy, dist, spt)
								If GraphicsMathLib.LayerObjectClass.GetCrossPartLen(moveObj, radomGeometry) > 0 Then
									wallLastDecorateLineGraphy = moveObj
								End If

								' The acceptance rule again reads CurGraphy, so the inherited
								' current graphic must be set even though the decoration graphic
								' is passed in.
								If GraphicsMathLib.LayerObjectClass.IsParallelObj(CurGraphy, radomGeometry) = False OrElse Not wallLastDecorateLineGraphy Is Nothing Then
									If TypeOf decorateLineGraphy Is PolyLineBlock Then
										listRst.Add(spaceEle)
									ElseIf TypeOf decorateLineGraphy Is ArcBlock Then
										listRst.Add(spaceEle)
									End If

								End If
							End If
						End If
					End If
				End If
			Next
		End If
		Return listRst
	End Function


	'获取与装饰线相关柱
	Public Function GetZMZSRelationPole(doc As Document, ByVal colCrossPole As Collection, ByVal lineDecorate As Element, ByVal decorateLineGraphy As GraphicsBlock) As List(Of Element)
		' Returns the columns whose vertical overlap with the decoration exceeds half its height
		' and whose plan area is either crossed by the decoration line or overlaps the decoration
		' wall's own area outline.
		Dim listRst As New List(Of Element)
		If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 OrElse decorateLineGraphy Is Nothing Then Return listRst
		' The checks run in this order, so an empty column collection yields an empty list while a
		' non-wall decoration yields Nothing; callers must handle both.
		If TypeOf lineDecorate Is Wall = False Then Return Nothing

		' If the wall area cannot be built, the outline fallback below is skipped, and only a
		' direct crossing can add a column.
		Dim wallAreaObj As GraphicsBlock = BaseGraphy.ConstructWallAreaObj(lineDecorate)

		'撞墙高度
		Dim wallHeight As Double = GetWallHeight(doc, lineDecorate)
		'撞墙的高程和顶高程
		Dim decorateElevation1 As Integer = 0
		Dim decorateElevation2 As Integer = 0
		MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, lineDecorate, decorateElevation1, decorateElevation2)

		For Each radomGeometry As Element In colCrossPole
			Dim eleElevation1 As Integer = 0
			Dim eleElevation2 As Integer = 0
			MemoryProperDataClass.GetPoleAbsoluteUDHeight(doc, radomGeometry, eleElevation1, eleElevation2)

			Dim elementInterCommomLen As Double = 0
			If BaseGraphy.IsCross(decorateElevation1, decorateElevation2, eleElevation1, eleElevation2, elementInterCommomLen) = True Then
				' Same threshold as GetRelationWall: with wallHeight 3000, a column overlapping by
				' 1500 or less is ignored.
				If elementInterCommomLen > wallHeight / 2 Then
					Dim areaObj As GraphicsBlock = Nothing
					' Columns whose area graphic cannot be produced (the call returns False) are
					' skipped without error.
					If MemoryProperDataClass.GetComponentAreaGraphy(doc, m_app, radomGeometry, areaObj) = True Then
						If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(decorateLineGraphy, areaObj) = True Then
							'装饰线和柱相交
							listRst.Add(radomGeometry)
						Else
							'装饰线和柱不相交
							If Not wallAreaObj Is Nothing Then
								' Fallback for a decoration line that misses the column: the
								' column still counts when its area overlaps the decoration wall's
								' area.
								If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaObj, wallAreaObj) Then
									'装饰有一跟边线在柱子内部上
									listRst.Add(radomGeometry)
								End If
							End If
						End If
					End If
				End If
			End If
		Next
		Return listRst
	End Function

	'获取与装饰线相关梁
	Public Function GetRelationGirder(doc As Document, ByVal colCrossGirder As Collection, ByVal lineDecorate As Element, ByVal decorateLineGraphy As GraphicsBlock) As List(Of Element)
		' Returns beams with a curve location whose vertical range overlaps the decoration at all,
		' whose plan line is parallel to the decoration and whose constructed beam area is crossed
		' by the decoration line. Unlike the wall and column filters, it applies no half-height
		' test and does not check that the decoration is a wall.
		Dim listRst As New List(Of Element)
		If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 OrElse decorateLineGraphy Is Nothing Then Return listRst
		'撞墙的高程和顶高程
		Dim decorateElevation1 As Integer = 0
		Dim decorateElevation2 As Integer = 0
		MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, lineDecorate, decorateElevation1, decorateElevation2)
		Dim walls As Collection = colCrossGirder
		If Not walls Is Nothing AndAlso walls.Count > 0 Then
			Dim objCheck As New Judgement()
			For Each spaceEle As Element In walls

				' Beams without a LocationCurve cannot give a plan line or area, so they are left
				' out.
				If Not (spaceEle.Location Is Nothing) AndAlso TypeOf spaceEle.Location Is LocationCurve Then
					Dim eleElevation1 As Integer = 0
					Dim eleElevation2 As Integer = 0
					' The out arguments are passed as eleElevation2 then eleElevation1, the
					' reverse of the wall and column helpers, and IsCross below receives them as
					' eleElevation1, eleElevation2.
					MemoryProperDataClass.GetQFAbsoluteUDHeight(doc, m_app, spaceEle, eleElevation2, eleElevation1)
					Dim elementInterCommomLen As Integer = 0
					If BaseGraphy.IsCross(decorateElevation1, decorateElevation2, eleElevation1, eleElevation2, elementInterCommomLen) = True Then
						Dim radomGeometry As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(doc, m_app, spaceEle)
						If GraphicsMathLib.LayerObjectClass.IsParallelObj(radomGeometry, decorateLineGraphy) Then
							' The area comes from ConstructGirderAreaObj rather than
							' GetComponentAreaGraphy, so it is built from the beam element itself.
							Dim areaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(spaceEle)
							If GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(decorateLineGraphy, areaObj) = True Then
								'装饰线和梁相交
								listRst.Add(spaceEle)
							End If
						End If
					End If
				End If
			Next
		End If
		Return listRst
	End Function

	''' <summary>
	''' 得到装饰和墙不相交的放脚线部分
	''' </summary>
	''' <param name="decorate">装饰</param>
	''' <param name="colCrossPole">与装饰相交的柱</param>
	''' <param name="decorateLineGraphy">装饰图元</param>
	Public Function GetPoleLengthWithoutWall(ByVal decorate As Element, ByVal colCrossPole As Collection, ByVal decorateLineGraphy As GraphicsBlock, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double
		' Sums, over columns that overlap the decoration vertically, the pieces of the decoration
		' line that lie inside each column's area but not on its outline, and returns that total
		' negated as a deduction. An empty or missing column collection returns 0.
		If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
			Return 0
		End If

		Dim poleLen As Double = 0


		Dim decorateElevation1 As Integer = 0
		Dim decorateElevation2 As Integer = 0
		' Elevations are read through the inherited m_doc, not a passed document.
		MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, decorate, decorateElevation1, decorateElevation2)

		For Each spaceEle As Element In colCrossPole

			Dim eleElevation1 As Integer = 0
			Dim eleElevation2 As Integer = 0
			Dim wHeight As Double = MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, spaceEle, eleElevation1, eleElevation2)

			Dim elementInterCommomLen As Integer = 0
			If BaseGraphy.IsCross(decorateElevation1, decorateElevation2, eleElevation1, eleElevation2, elementInterCommomLen) = True Then
				Dim radomGeometry As GraphicsBlock = Nothing
				If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, spaceEle, radomGeometry) Then

					Dim cross As GraphicsBlock() = Nothing
					' GetOverObj1Graphy splits the decoration line at the column area and returns
					' the overlapping pieces in cross, which stays Nothing when there are none.
					OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decorateLineGraphy, radomGeometry, cross)
					If Not cross Is Nothing Then
						For Each item As GraphicsBlock In cross
							' Pieces that run along the column boundary are not counted, only
							' those crossing its interior; for example, inside pieces of 120 and
							' 80 plus a 50 piece on the outline add 200.
							If OverlayClass.IsOnObjPath(radomGeometry, item) = False Then
								poleLen = poleLen + item.CalcLen()
							End If
						Next
						' A VB Collection throws on a duplicate key, so the Contains test lets
						' each column id be recorded once across repeated calls. A column is
						' recorded whenever it produced any pieces, even if all of them lay on its
						' outline.
						If Not QM3DCheckIdClass.colPoleSide.Contains(spaceEle.Id.IntegerValue.ToString) Then
							QM3DCheckIdClass.colPoleSide.Add(spaceEle.Id.IntegerValue, spaceEle.Id.IntegerValue.ToString)
						End If
					End If
				End If
			End If
		Next

		' The sign marks a deduction: with 200 inside the columns the result is -200.
		Return -poleLen
	End Function

	'获取装饰线往外移动40到混凝土线的定位线
	Public Function GetDecorateMoveToWallLocationLine(ByVal wallElem As Element, ByVal decorateElem As Element) As GraphicsBlock
		' Moves the decoration's plan line sideways by its distance to the wall's plan line,
		' toward the wall line's start point, bringing it onto the wall's line. Both graphics come
		' from the inherited m_doc and m_app.
		Dim decorateLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, decorateElem)
		Dim wallLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem)

		Dim spt As New PointDouble
		wallLineGraphy.GetBegEndPoint(spt, New PointDouble)
		Dim dist As Double = Math.Abs(GetTwoObjDist(decorateLineGraphy, wallLineGraphy))
		Return LayerObjectClass.GetMoveObj(decorateLineGraphy, dist, spt)
	End Function

	'获取墙梁所在位置的定位线
	Public Function GetWallExtensionSideLine(ByVal wall As Autodesk.Revit.DB.Wall, ByVal wallSideLineGraphy As GraphicsBlock, ByVal colWallLB As Collection) As GraphicsBlock
		' Rebuilds the wall's side line at each end where another wall meets it at an angle.
		' Neighbours sharing the wall's start or end point and overlapping it vertically are
		' grouped per end, and one is picked per end by angle. The point derived from both offset
		' lines is projected onto the side line, and the line is rebuilt from those points.
		Dim infoEle As ElementId = Elevation.GetElementElevationID(m_doc, wall)

		' With no candidate or only one there is nothing to meet at an end, so the side line is
		' returned as given.
		If colWallLB Is Nothing OrElse colWallLB.Count = 0 OrElse colWallLB.Count = 1 Then
			Return wallSideLineGraphy
		End If
		'获取相交墙
		Dim spaceElements As New List(Of Element)
		' Copied into a list for index access in the loop below.
		For Each item As Element In colWallLB
			spaceElements.Add(item)
		Next

		Dim eleElevation1 As Integer = 0
		Dim eleElevation2 As Integer = 0
		MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, eleElevation1, eleElevation2)

		' Each end uses three Collections filled in step (neighbour line, angle, neighbour
		' element), so index j of one matches index j of the others. The plain set is for
		' neighbours at the wall's start point and the T set for its end point. VB Collections are
		' 1-based.
		Dim colOverPt As Collection = New Collection
		Dim colKnifeMoveAngles As Collection = New Collection
		Dim colKnifeMoveLines As Collection = New Collection
		Dim colOverPtT As Collection = New Collection
		Dim colKnifeMoveAnglesT As Collection = New Collection
		Dim colKnifeMoveLinesT As Collection = New Collection

		Dim ptKnifeGeometry As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
		' Assignment to Integer rounds the millimetre width, which is later halved as the wall's
		' offset.
		Dim wallWidth As Integer = wall.Width * 304.8
		Dim ptKnifeBeg As New PointDouble
		Dim ptKnifeEnd As New PointDouble
		ptKnifeGeometry.GetBegEndPoint(ptKnifeBeg, ptKnifeEnd)

		Dim a As New PointDouble
		Dim b As New PointDouble
		wallSideLineGraphy.GetBegEndPoint(a, b)

		'反向型墙，不算放脚
		Dim isT As Boolean = IsTWall(wall)

		'若被连梁打断
		If Not spaceElements Is Nothing AndAlso spaceElements.Count > 0 Then
			For index As Integer = 0 To spaceElements.Count - 1
				If TypeOf spaceElements(index) Is Wall Then
					If Not wall.Id.IntegerValue = spaceElements(index).Id.IntegerValue Then
						' When IsTWall holds for the wall, only other walls for which it also
						' holds are considered at its ends; otherwise every neighbour is.
						If isT AndAlso Not IsTWall(spaceElements(index)) Then
							Continue For
						End If
						Dim skEleElevation1 As Integer = 0
						Dim skEleElevation2 As Integer = 0
						' Neighbour elevations are read through PubModule.m_doc, while the wall's
						' own came from wall.Document.
						MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, spaceElements(index), skEleElevation1, skEleElevation2)
						Dim elementInterCommomLen As Integer = 0
						If BaseGraphy.IsCross(eleElevation1, eleElevation2, skEleElevation1, skEleElevation2, elementInterCommomLen) = True Then

							Dim skPtKnifeGeometry As GraphicsBlock = Nothing
							skPtKnifeGeometry = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, spaceElements(index))

							Dim c As New PointDouble
							Dim d As New PointDouble
							skPtKnifeGeometry.GetBegEndPoint(c, d)
							' Parallel neighbours are ignored; only walls meeting at an angle can
							' shift an end.
							If ComponentMath.IsParallel(c, d, ptKnifeBeg, ptKnifeEnd) = False Then
								' Which end of the neighbour touches which end of the wall decides
								' the group and the angle. The angle is computed by
								' GetTowLinesAngle from the wall's far end, the neighbour's other
								' end and the shared point.
								If ComponentMath.IsSamePoint(c, ptKnifeBeg) Then
									colOverPt.Add(skPtKnifeGeometry)
									Dim ang As Double = ComponentMath.GetTowLinesAngle(ptKnifeEnd, d, ptKnifeBeg)
									colKnifeMoveAngles.Add(ang)
									colKnifeMoveLines.Add(spaceElements(index))
								ElseIf ComponentMath.IsSamePoint(d, ptKnifeBeg) Then
									colOverPt.Add(skPtKnifeGeometry)

									Dim ang As Double = ComponentMath.GetTowLinesAngle(ptKnifeEnd, c, ptKnifeBeg)
									colKnifeMoveAngles.Add(ang)
									colKnifeMoveLines.Add(spaceElements(index))
								ElseIf ComponentMath.IsSamePoint(c, ptKnifeEnd) Then
									colOverPtT.Add(skPtKnifeGeometry)
									Dim ang As Double = ComponentMath.GetTowLinesAngle(ptKnifeBeg, d, ptKnifeEnd)
									colKnifeMoveAnglesT.Add(ang)
									colKnifeMoveLinesT.Add(spaceElements(index))
								ElseIf ComponentMath.IsSamePoint(d, ptKnifeEnd) Then
									colOverPtT.Add(skPtKnifeGeometry)
									Dim ang As Double = ComponentMath.GetTowLinesAngle(ptKnifeBeg, c, ptKnifeEnd)
									colKnifeMoveAnglesT.Add(ang)
									colKnifeMoveLinesT.Add(spaceElements(index))
								End If
							End If
						End If
					End If
				End If
			Next
		Else
			colOverPt = Nothing
			colKnifeMoveAngles = Nothing
			colKnifeMoveLines = Nothing
			colOverPtT = Nothing
			colKnifeMoveAnglesT = Nothing
			colKnifeMoveLinesT = Nothing

			Return wallSideLineGraphy
		End If

		Dim midPt As PointDouble = New PointDouble
		' Midpoint of the side line, used to tell on which side of the wall line the side line
		' lies when choosing a neighbour.
		Dim center As New PointDouble((a.x + b.x) / 2, (a.y + b.y) / 2)
		Dim knifePTKnifeMove As New PointDouble
		Dim pt As PointDouble = New PointDouble
		' Chooses one neighbour for the start end. If the angle toward the side line's midpoint is
		' smaller than the first neighbour's angle, the smallest angle wins; otherwise the largest
		' wins. Example: knifeAng2 90 with angles 120 and 250 picks 120, while knifeAng2 200 picks
		' 250.
		If colKnifeMoveAngles.Count > 0 Then
			Dim knifeAng2 As Double = ComponentMath.GetTowLinesAngle(ptKnifeEnd, center, ptKnifeBeg)
			Dim knifeMoveLine As GraphicsBlock = Nothing
			Dim curMoveWall As Element = Nothing
			Dim isRight As Boolean = False
			' Collection items are Object, so these comparisons are late bound, and starting from
			' Double.MaxValue or Double.MinValue makes the first item the initial pick.
			If knifeAng2 < colKnifeMoveAngles(1) Then
				isRight = False
				Dim curAngle As Double = Double.MaxValue
				For j As Integer = 1 To colKnifeMoveAngles.Count
					If colKnifeMoveAngles(j) < curAngle Then
						curAngle = colKnifeMoveAngles(j)
						knifeMoveLine = colOverPt(j)
						curMoveWall = colKnifeMoveLines(j)
					End If
				Next
			Else
				isRight = True
				Dim curAngle As Double = Double.MinValue
				For j As Integer = 1 To colKnifeMoveAngles.Count
					If colKnifeMoveAngles(j) > curAngle Then
						curAngle = colKnifeMoveAngles(j)
						knifeMoveLine = colOverPt(j)
						curMoveWall = colKnifeMoveLines(j)

					End If
				Next
			End If

			Dim curMoveElevation1 As Double = 0
			If Not curMoveWall Is Nothing Then
				' Half the chosen neighbour's width in millimetres, used as its offset.
				curMoveElevation1 = (CType(curMoveWall, Wall).Width * 304.8) / 2
			End If

			' isRight only swaps which line and offset come first in GetTowGraphyIntOutPt. The
			' resulting point is then dropped perpendicularly onto the side line a-b by
			' NormalLineInterSect.
			If isRight Then
				knifePTKnifeMove = LayerObjectClass.GetTowGraphyIntOutPt(knifeMoveLine, curMoveElevation1, ptKnifeGeometry, wallWidth / 2, New PointDouble())
				knifePTKnifeMove = ComponentMath.NormalLineInterSect(knifePTKnifeMove, a, b)
			Else
				knifePTKnifeMove = LayerObjectClass.GetTowGraphyIntOutPt(ptKnifeGeometry, wallWidth / 2, knifeMoveLine, curMoveElevation1, New PointDouble())
				knifePTKnifeMove = ComponentMath.NormalLineInterSect(knifePTKnifeMove, a, b)
			End If
		End If
		Dim pt1 As PointDouble = New PointDouble
		Dim knifePTKnifeMoveT As New PointDouble
		' Same selection for the end-point group, with the angle measured at the end point toward
		' the start point.
		If colKnifeMoveAnglesT.Count > 0 Then

			Dim knifeAng2 As Double = ComponentMath.GetTowLinesAngle(ptKnifeBeg, center, ptKnifeEnd)
			Dim knifeMoveLine As GraphicsBlock = Nothing
			Dim curMoveWall As Element = Nothing

			Dim isRight As Boolean = False
			If knifeAng2 < colKnifeMoveAnglesT(1) Then
				isRight = False
				Dim curAngle As Double = Double.MaxValue
				For j As Integer = 1 To colKnifeMoveAnglesT.Count
					If colKnifeMoveAnglesT(j) < curAngle Then
						curAngle = colKnifeMoveAnglesT(j)
						knifeMoveLine = colOverPtT(j)
						curMoveWall = colKnifeMoveLinesT(j)
					End If
				Next
			Else
				isRight = True

				Dim curAngle As Double = Double.MinValue
				For j As Integer = 1 To colKnifeMoveAnglesT.Count
					If colKnifeMoveAnglesT(j) > curAngle Then
						curAngle = colKnifeMoveAnglesT(j)
						knifeMoveLine = colOverPtT(j)
						curMoveWall = colKnifeMoveLinesT(j)
					End If
				Next
			End If

			Dim curMoveElevation1 As Double = 0
			If Not curMoveWall Is Nothing Then
				curMoveElevation1 = (CType(curMoveWall, Wall).Width * 304.8) / 2
			End If

			If isRight Then
				knifePTKnifeMoveT = LayerObjectClass.GetTowGraphyIntOutPt(knifeMoveLine, curMoveElevation1, ptKnifeGeometry, wallWidth / 2, New PointDouble)
				knifePTKnifeMoveT = ComponentMath.NormalLineInterSect(knifePTKnifeMoveT, a, b)
			Else
				knifePTKnifeMoveT = LayerObjectClass.GetTowGraphyIntOutPt(ptKnifeGeometry, wallWidth / 2, knifeMoveLine, curMoveElevation1, New PointDouble())
				knifePTKnifeMoveT = ComponentMath.NormalLineInterSect(knifePTKnifeMoveT, a, b)
			End If
		End If
		'判断，若两头都与墙交，定位线轨迹不变
		If ComponentMath.IsPtDblNothing(knifePTKnifeMove) AndAlso ComponentMath.IsPtDblNothing(knifePTKnifeMoveT) Then
			Return wallSideLineGraphy
		ElseIf ComponentMath.IsPtDblNothing(knifePTKnifeMove) Then
			' Only the end-point side moved, so the line runs from whichever side-line end is
			' farther from the new point. Example: a (0,0), b (1000,0) and a new point (950,0)
			' give dis1 950 > dis2 50, so the result runs from a to (950,0).
			Dim dis1 As Double = ComponentMath.CalcDistance(a, knifePTKnifeMoveT)
			Dim dis2 As Double = ComponentMath.CalcDistance(b, knifePTKnifeMoveT)
			If dis1 > dis2 Then
				colOverPt = Nothing
				colKnifeMoveAngles = Nothing
				colKnifeMoveLines = Nothing
				colOverPtT = Nothing
				colKnifeMoveAnglesT = Nothing
				colKnifeMoveLinesT = Nothing
				Return LayerObjectClass.ConstructGraphy(a, knifePTKnifeMoveT)
			Else
				colOverPt = Nothing
				colKnifeMoveAngles = Nothing
				colKnifeMoveLines = Nothing
				colOverPtT = Nothing
				colKnifeMoveAnglesT = Nothing
				colKnifeMoveLinesT = Nothing
				Return LayerObjectClass.ConstructGraphy(b, knifePTKnifeMoveT)
			End If
		ElseIf ComponentMath.IsPtDblNothing(knifePTKnifeMoveT) Then
			' Mirror case for a start-end point only, with the same farther-end rule.
			Dim dis1 As Double = ComponentMath.CalcDistance(a, knifePTKnifeMove)
			Dim dis2 As Double = ComponentMath.CalcDistance(b, knifePTKnifeMove)
			If dis1 > dis2 Then
				colOverPt = Nothing
				colKnifeMoveAngles = Nothing
				colKnifeMoveLines = Nothing
				colOverPtT = Nothing
				colKnifeMoveAnglesT = Nothing
				colKnifeMoveLinesT = Nothing
				Return LayerObjectClass.ConstructGraphy(a, knifePTKnifeMove)
			Else
				colOverPt = Nothing
				colKnifeMoveAngles = Nothing
				colKnifeMoveLines = Nothing
				colOverPtT = Nothing
				colKnifeMoveAnglesT = Nothing
				colKnifeMoveLinesT = Nothing
				Return LayerObjectClass.ConstructGraphy(b, knifePTKnifeMove)
			End If
		Else
			' Both ends produced points, so the line is rebuilt between them in start-then-end
			' order.
			Return LayerObjectClass.ConstructGraphy(knifePTKnifeMove, knifePTKnifeMoveT)
		End If
	End Function

	''' <summary>
	''' 装饰跨柱，相交处给柱定位
	''' </summary>
	Public Function CalcColumeSideLenBaoWen(ByVal colCrossPole As Collection, ByVal colCrossPoleLB As Collection,
					ByVal wElem As Element, ByVal decObj As GraphicsBlock, ByVal decorateWallSideOverLineGraphy As GraphicsBlock, ByRef PoleObjs As GraphicsBlock(),
					ByVal colLineDecorateOrBW As Collection, ByVal colCrossRoom As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double

		' Adds up GetPoleLenBaoWen for each column that is on the same level as wElem, overlaps it
		' vertically, and has at least one overlapping piece of CurGraphy off its outline. Every
		' processed column area is appended to PoleObjs, and columns with a result of at least 1
		' are recorded. Totals whose magnitude is below PRECISION come back as 0.
		Dim allPoleLen As Double = 0
		Dim wallInfoEle As ElementId = Elevation.GetElementElevationID(m_doc, wElem)

		If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
			Return 0
		End If
		Dim wallAreaObj As GraphicsBlock = BaseGraphy.ConstructWallAreaObj(wElem)
		Dim wallElevation1 As Integer = 0
		Dim wallElevation2 As Integer = 0
		Dim wallHeight As Double = MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, wElem, wallElevation1, wallElevation2)
		Dim colElevation As Element = Nothing
		If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
			For Each radomGeometry As Element In colCrossPole

				' Columns are matched to the wall by the id of their level element; a column with
				' no level is skipped.
				colElevation = Elevation.GetElementElevation(m_doc, radomGeometry, PubModule.listProjectLevel)
				If colElevation Is Nothing Then Continue For

				If wallInfoEle.IntegerValue = colElevation.Id.IntegerValue Then
					Dim poleElevation1 As Integer = 0
					Dim poleElevation2 As Integer = 0
					Dim poleHeight As Double = MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, radomGeometry, poleElevation1, poleElevation2)

					Dim elementInterCommomLen As Integer = 0
					If BaseGraphy.IsCross(wallElevation1, wallElevation2, poleElevation1, poleElevation2, elementInterCommomLen) = True Then

						Dim areaObj As GraphicsBlock = Nothing
						MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, radomGeometry, areaObj)
						If Not areaObj Is Nothing Then
							Dim isAllInWall As Boolean = True
							Dim cross As GraphicsBlock() = Nothing
							' The pieces are cut from the inherited CurGraphy, not from decObj. A
							' column is skipped only when every piece lies on its outline; no
							' pieces at all, or any interior piece, keeps it.
							OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, areaObj, cross)
							If Not cross Is Nothing Then
								For Each item As GraphicsBlock In cross
									If OverlayClass.IsOnObjPath(areaObj, item) = False Then isAllInWall = False
								Next
							Else
								isAllInWall = False
							End If
							If isAllInWall Then Continue For

							'柱与装饰线相交，直接偏40
							Dim poleLenByDec As Double = GetPoleLenBaoWen(colCrossPoleLB, wElem, decObj, radomGeometry, decorateWallSideOverLineGraphy, colLineDecorateOrBW, colCrossRoom)
							allPoleLen = allPoleLen + poleLenByDec
							' PoleObjs is ByRef and is never cleared here, so it grows by one area
							' per processed column across calls; the first one creates a
							' one-element array.
							If PoleObjs Is Nothing Then
								ReDim PoleObjs(0 To 0)
							Else
								ReDim Preserve PoleObjs(LBound(PoleObjs) To UBound(PoleObjs) + 1)
							End If
							PoleObjs(UBound(PoleObjs)) = areaObj

							' Only results of 1 or more record the column id, yet every result,
							' negative or tiny, has already been added to the total.
							If Not poleLenByDec < 1 Then
								If Not QM3DCheckIdClass.colPoleSide.Contains(radomGeometry.Id.IntegerValue.ToString) Then
									QM3DCheckIdClass.colPoleSide.Add(radomGeometry.Id.IntegerValue, radomGeometry.Id.IntegerValue.ToString)
								End If
							End If
						End If
					End If
				End If
			Next
		End If
		' Example: partial results 0.3 and -0.3 sum to 0, below PRECISION, so 0 is returned.
		If Math.Abs(allPoleLen) < PRECISION Then
			Return 0
		End If
		Return allPoleLen
	End Function

	''' <summary>
	''' 计算墙与柱相交处柱的定位
	''' </summary>
	Public Function CalcColumeSideLen(elem As Element, ByVal DedMcmPRECISION As Double, ByVal colCrossPole As Collection, ByVal colCrossRoom As Collection,
									  ByVal colCrossWall As Collection, ByVal colLineDecorateOrBW As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double

		' Locates the current decoration CurGraphy against its nearest related wall and sums
		' GetDecoratePoleLen over columns on the same level that overlap it vertically and have an
		' overlapping piece off their outline. Returns 0 when there are no columns, no related
		' walls, or no wall side line overlapping CurGraphy.
		Dim allPoleLen As Double = 0
		If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
			Return allPoleLen
		End If
		Dim wallInfoEle As ElementId = Elevation.GetElementElevationID(m_doc, elem)
		Dim wallElevation1 As Integer = 0
		Dim wallElevation2 As Integer = 0
		Dim wallHeight As Double = MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, wallElevation1, wallElevation2)

		' Related walls come from GetRelationWall with CurGraphy as the decoration graphic, so the
		' stricter half-height rule applies here.
		Dim decorateWalls As List(Of Wall) = GetRelationWall(PubModule.m_doc, colCrossWall, elem, CurGraphy, DedMcmPRECISION)
		If decorateWalls Is Nothing OrElse decorateWalls.Count = 0 Then Return 0

		Dim dWall As Wall = Nothing
		Dim midLine As GraphicsBlock = Nothing
		' The start value equals Integer.MaxValue, so any real distance is smaller.
		Dim dist1 As Double = 2147483647

		' Within each wall, the nearest side line that shares a stretch with CurGraphy wins. The
		' loop stops at the first wall that yields any line, so a closer line on a later wall is
		' never compared. Example: walls A (line at 150) and B (line at 100), in that order, give
		' A's line.
		For Each dwall1 As Wall In decorateWalls
			Dim obj1s As GraphicsBlock() = GetWallSideParallelMidLine(dwall1, True)
			If Not obj1s Is Nothing Then
				For Each obj1 As GraphicsBlock In obj1s
					Dim dist As Double = Math.Abs(GetTwoObjDist(CurGraphy, obj1))
					If dist < dist1 Then
						If GetCrossPartLen(CurGraphy, obj1) > 0 Then
							midLine = obj1
							dist1 = dist
							dWall = dwall1
						End If
					End If
				Next
			End If
			If Not dWall Is Nothing Then Exit For
		Next

		If dWall Is Nothing Then Return 0

		Dim sptT As New PointDouble
		Dim eptT As New PointDouble
		midLine.GetBegEndPoint(sptT, eptT)

		Dim sptT1 As New PointDouble
		Dim eptT1 As New PointDouble
		CurGraphy.GetBegEndPoint(sptT1, eptT1)
		' decObjT is CurGraphy moved by dist1 toward the chosen side line's start point, bringing
		' it onto that side line.
		Dim decObjT As GraphicsBlock = LayerObjectClass.GetMoveObj(CurGraphy, dist1, sptT)

		Dim colElevation As Element = Nothing
		If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
			' Items are Object, so Id and the other members are resolved late bound.
			For Each radomGeometry As Object In colCrossPole
				colElevation = Elevation.GetElementElevation(m_doc, radomGeometry, PubModule.listProjectLevel)
				If colElevation Is Nothing Then Continue For

				If wallInfoEle.IntegerValue = colElevation.Id.IntegerValue Then
					Dim areaObj As GraphicsBlock = Nothing
					MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, radomGeometry, areaObj)
					If Not areaObj Is Nothing Then
						Dim isAllInWall As Boolean = True
						Dim cross As GraphicsBlock() = Nothing
						OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, areaObj, cross)
						If Not cross Is Nothing Then
							For Each item As GraphicsBlock In cross
								If OverlayClass.IsOnObjPath(areaObj, item) = False Then isAllInWall = False
							Next
						Else
							isAllInWall = False
						End If
						If isAllInWall Then Continue For

						'解决墙过柱
						Dim poleElevation1 As Integer = 0
						Dim poleElevation2 As Integer = 0
						Dim poleHeight As Double = MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, radomGeometry, poleElevation1, poleElevation2)
						Dim elementInterCommomLen As Integer = 0
						If BaseGraphy.IsCross(wallElevation1, wallElevation2, poleElevation1, poleElevation2, elementInterCommomLen) = True Then
							Dim poleLenByDec As Double = 0
							poleLenByDec = GetDecoratePoleLen(elem, decObjT, dWall, radomGeometry, colCrossRoom, colCrossWall, colLineDecorateOrBW)

							' A result of exactly 0 is neither added nor recorded; any other
							' value, positive or negative, is both.
							If Not poleLenByDec = 0 Then
								allPoleLen += poleLenByDec

								If Not QM3DCheckIdClass.colPoleSide.Contains(radomGeometry.Id.IntegerValue.ToString) Then
									QM3DCheckIdClass.colPoleSide.Add(radomGeometry.Id.IntegerValue, radomGeometry.Id.IntegerValue.ToString)
								End If
							End If
						End If
					End If
				End If
			Next
		End If
		Return allPoleLen
	End Function

	''' <summary>
	''' 计算墙与柱相交处柱的定位
	''' </summary>
	Public Function CalcColumeSideLen1(elem As Element, ByVal nqmGraphy As GraphicsBlock, ByVal ply As Double, ByVal DedMcmPRECISION As Double, ByVal colCrossPole As Collection, ByVal colCrossRoom As Collection,
									  ByVal colCrossWall As Collection, ByVal colLineDecorateOrBW As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double

		' Variant of CalcColumeSideLen for a supplied decoration graphic nqmGraphy and thickness
		' ply. For each column, GetPoleExtendPly returns an extension and two flags, decObjT is
		' shifted by -ply/2 relative to the wall's line start, and GetPoleLen combines both
		' positions into the column result.
		Dim allPoleLen As Double = 0
		If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
			Return allPoleLen
		End If
		Dim wallInfoEle As ElementId = Elevation.GetElementElevationID(m_doc, elem)
		Dim wallElevation1 As Integer = 0
		Dim wallElevation2 As Integer = 0
		Dim wallHeight As Double = MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, wallElevation1, wallElevation2)

		' Related walls are found for nqmGraphy, but CurGraphy is still read by the outline test
		' below.
		Dim decorateWalls As List(Of Wall) = GetRelationWall(PubModule.m_doc, colCrossWall, elem, nqmGraphy, DedMcmPRECISION)
		If decorateWalls Is Nothing OrElse decorateWalls.Count = 0 Then Return 0

		Dim dWall As Wall = Nothing
		Dim midLine As GraphicsBlock = Nothing
		Dim dist1 As Double = 2147483647

		For Each dwall1 As Wall In decorateWalls
			Dim obj1s As GraphicsBlock() = GetWallSideParallelMidLine(dwall1, True)
			If Not obj1s Is Nothing Then
				For Each obj1 As GraphicsBlock In obj1s
					Dim dist As Double = Math.Abs(GetTwoObjDist(nqmGraphy, obj1))
					If dist < dist1 Then
						If GetCrossPartLen(nqmGraphy, obj1) > 0 Then
							midLine = obj1
							dist1 = dist
							dWall = dwall1
						End If
					End If
				Next
			End If
			If Not dWall Is Nothing Then Exit For
		Next

		If dWall Is Nothing Then Return 0
		' The wall line's start serves as the reference point for the half-thickness shift below.
		Dim wallLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, dWall)
		Dim wallSpt As PointDouble = New PointDouble
		Dim wallEpt As PointDouble = New PointDouble

		wallLine.GetBegEndPoint(wallSpt, wallEpt)

		Dim sptT As New PointDouble
		Dim eptT As New PointDouble
		midLine.GetBegEndPoint(sptT, eptT)

		Dim sptT1 As New PointDouble
		Dim eptT1 As New PointDouble
		nqmGraphy.GetBegEndPoint(sptT1, eptT1)
		Dim decObjT As GraphicsBlock = LayerObjectClass.GetMoveObj(nqmGraphy, dist1, sptT)

		Dim colElevation As Element = Nothing
		If Not colCrossPole Is Nothing AndAlso colCrossPole.Count > 0 Then
			For Each radomGeometry As Object In colCrossPole
				colElevation = Elevation.GetElementElevation(m_doc, radomGeometry, PubModule.listProjectLevel)
				If colElevation Is Nothing Then Continue For

				If wallInfoEle.IntegerValue = colElevation.Id.IntegerValue Then
					Dim areaObj As GraphicsBlock = Nothing
					MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, radomGeometry, areaObj)
					If Not areaObj Is Nothing Then
						Dim isAllInWall As Boolean = True
						Dim cross As GraphicsBlock() = Nothing
						' The fully-on-outline test uses CurGraphy, while the wall search above
						' used nqmGraphy.
						OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, CurGraphy, areaObj, cross)
						If Not cross Is Nothing Then
							For Each item As GraphicsBlock In cross
								If OverlayClass.IsOnObjPath(areaObj, item) = False Then isAllInWall = False
							Next
						Else
							isAllInWall = False
						End If
						If isAllInWall Then Continue For


						'解决墙过柱
						Dim poleElevation1 As Integer = 0
						Dim poleElevation2 As Integer = 0
						Dim poleHeight As Double = MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, radomGeometry, poleElevation1, poleElevation2)
						Dim elementInterCommomLen As Integer = 0
						If BaseGraphy.IsCross(wallElevation1, wallElevation2, poleElevation1, poleElevation2, elementInterCommomLen) = True Then
							Dim isRight2 As Boolean = False
							Dim isByNbPly As Boolean = False
							' The flags isRight2 and isByNbPly start False and are passed, as
							' GetPoleExtendPly leaves them, to GetPoleLen together with the length
							' it returns.
							Dim poleLenByDecPly As Double = GetPoleExtendPly(elem, decObjT, dWall, radomGeometry, colCrossRoom, colCrossWall, colLineDecorateOrBW, isRight2, isByNbPly)
							'依据偏移后的曲线对柱进行定位
							Dim decObjT2 As GraphicsBlock = LayerObjectClass.GetMoveObj(decObjT, -ply / 2, wallSpt)
							Dim poleLenByDec2 As Double = GetPoleLen(elem, decorateWalls, decObjT2, decObjT, ply, DedMcmPRECISION, dWall, radomGeometry, poleLenByDecPly, colCrossRoom, colCrossWall, colLineDecorateOrBW, isRight2, isByNbPly)

							' As in CalcColumeSideLen, only nonzero results are summed and
							' recorded.
							If Not poleLenByDec2 = 0 Then
								allPoleLen += poleLenByDec2

								If Not QM3DCheckIdClass.colPoleSide.Contains(radomGeometry.Id.IntegerValue.ToString) Then
									QM3DCheckIdClass.colPoleSide.Add(radomGeometry.Id.IntegerValue, radomGeometry.Id.IntegerValue.ToString)
								End If
							End If
						End If
					End If
				End If
			Next
		End If
		Return allPoleLen
	End Function


	''' <summary>
	''' 计算墙与柱相交处柱的定位
	''' </summary>
	Public Function CalcColumeSideLenWMQJ(elem As Element, ByVal decorateLineGraphy As GraphicsBlock, ByVal colCrossPole As Collection, ByVal colCrossRoom As Collection,
										  ByVal colCrossWall As Collection, ByVal colLineDecorateOrBW As Collection, ByRef QM3DCheckIdClass As QM3DCheckIdClass) As Double

		' Sums GetPoleLenWMQJ over columns that overlap the element vertically, skipping columns
		' with an outline edge overlapping decorateLineGraphy. Unlike the other CalcColumeSideLen
		' variants, there is no level match and no related-wall search. Columns with a nonzero
		' result are recorded once.
		Dim allPoleLen2 As Double = 0
		If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
			Return allPoleLen2
		End If
		Dim wallInfoEle As ElementId = Elevation.GetElementElevationID(m_doc, elem)
		Dim wallElevation1 As Integer = 0
		Dim wallElevation2 As Integer = 0
		Dim wallHeight As Double = MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, wallElevation1, wallElevation2)

		For Each radomGeometry As Object In colCrossPole
			Dim areaObj As GraphicsBlock = Nothing
			MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, radomGeometry, areaObj)
			If areaObj Is Nothing Then Continue For
			Dim isAllInDec As Boolean = False
			' Only union outlines are checked edge by edge; a column area of any other type is
			' never skipped here.
			If TypeOf areaObj Is UnionBlock Then
				Dim tUnion As UnionBlock = areaObj
				' UnionBlock.data is indexed from 1 to Count.
				For i As Integer = 1 To tUnion.data.Count
					If OverlayClass.IsOverLineGraphy(decorateLineGraphy, tUnion.data(i)) Then
						isAllInDec = True
						Exit For
					End If
				Next
			End If
			If Not isAllInDec Then
				Dim eleElevation1 As Integer = 0
				Dim eleElevation2 As Integer = 0
				MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, radomGeometry, eleElevation1, eleElevation2)
				Dim elementInterCommomLen As Integer = 0

				If BaseGraphy.IsCross(wallElevation1, wallElevation2, eleElevation1, eleElevation2, elementInterCommomLen) = True Then
					Dim allPoleLen21 As Double = GetPoleLenWMQJ(elem, decorateLineGraphy, radomGeometry, colLineDecorateOrBW)
					If Not allPoleLen21 = 0 Then
						allPoleLen2 += allPoleLen21

						If Not QM3DCheckIdClass.colPoleSide.Contains(radomGeometry.Id.IntegerValue.ToString) Then
							QM3DCheckIdClass.colPoleSide.Add(radomGeometry.Id.IntegerValue, radomGeometry.Id.IntegerValue.ToString)
						End If
					End If
				End If

			End If
		Next
		Return allPoleLen2
	End Function
	''' <summary>
	''' Measures how far the decoration's pieces run around a column. It picks an end of obj lying
	''' off the column and builds a graph of the current element's nearby pieces, obj (typed keyId)
	''' and the column outline (type 0). It walks that graph from the chosen end with CloseClassNew
	''' and sums the walked pieces, minus obj's own length. Both ends on the outline give 0, and no
	''' usable free end gives -obj.CalcLen.
	''' </summary>
	Private Function GetPoleLenWMQJ(elem As Element, obj As GraphicsBlock, poleElem As Element, colLineDecorateOrBW As Collection) As Double
		'求柱跟墙的相交定位

		Dim pt3 As PointDouble
		Dim pt4 As PointDouble
		ComponentMath.GetBegEndPt(obj, pt3, pt4)
		'与墙相交的柱
		Dim areaObj As GraphicsBlock = Nothing
		MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, areaObj)
		If areaObj Is Nothing Then Return 0

		Dim orgPt3 As New PointDouble
		' An end can start the walk only when it is neither on the column outline nor reported by
		' IsVisible for the column area. pt3 is tried first, then pt4, and the direction comes
		' from the three-argument IsSclock.
		Dim t3IsVisible As Boolean = GraphicsMathLib.OverlayClass.IsOnObjPath(areaObj, pt3)
		Dim t4IsVisible As Boolean = GraphicsMathLib.OverlayClass.IsOnObjPath(areaObj, pt4)
		Dim isSclock As Boolean = False
		If Not t3IsVisible Then
			If Not LayerObjectClass.IsVisible(areaObj, pt3) Then
				orgPt3 = pt3
				isSclock = Me.IsSclock(obj, orgPt3, pt4)
			Else
				If Not t4IsVisible Then
					If Not LayerObjectClass.IsVisible(areaObj, pt4) Then
						orgPt3 = pt4
						isSclock = Me.IsSclock(obj, orgPt3, pt3)

					Else
						' Neither end is usable, so the whole of obj is deducted.
						Return -obj.CalcLen
					End If
				Else
					' pt3 is reported by IsVisible and pt4 lies on the outline, which also deducts
					' the whole of obj.
					Return -obj.CalcLen
				End If
			End If
		Else
			If Not t4IsVisible Then
				If Not LayerObjectClass.IsVisible(areaObj, pt4) Then
					orgPt3 = pt4
					isSclock = Me.IsSclock(obj, orgPt3, pt3)
				Else
					Return -obj.CalcLen
				End If
			Else

				' Both ends sit on the outline, so nothing is added or deducted.
				Return 0
			End If
		End If

		Dim drawObj As New GraphicsMathLib.GraphicsBlockDataClass
		Dim keyId As Integer = elem.Id.IntegerValue
		Elevation.GetElementElevationID(m_doc, poleElem)
		Dim wallElevation1 As Integer = 0
		Dim wallElevation2 As Integer = 0
		Dim wallHeight As Double = MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, poleElem, wallElevation1, wallElevation2)
		Dim elevation1 As Integer = 0
		Dim elevation2 As Integer = 0
		Dim elementHeight As Double = MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, curEle, elevation1, elevation2)
		' The walk needs the current graphic as a union of pieces; any other graphic returns 0
		' after the end analysis.
		If TypeOf CurGraphy IsNot UnionBlock Then
			Return 0
		End If

		Dim tempCur As UnionBlock = CurGraphy
		' Only pieces of the current element with an end reported by IsVisible or lying on the
		' column outline are added, typed with curEle's id, which keeps the graph local to the
		' column.
		For Each item As GraphicsBlock In tempCur.data
			Dim pt1 As New PointDouble
			Dim pt2 As New PointDouble
			item.GetBegEndPoint(pt1, pt2)
			If LayerObjectClass.IsVisible(areaObj, pt1) OrElse LayerObjectClass.IsVisible(areaObj, pt2) OrElse OverlayClass.IsOnObjPath(areaObj, pt1) OrElse OverlayClass.IsOnObjPath(areaObj, pt2) Then
				drawObj.DrawObj(item, curEle.Id.IntegerValue)
			End If
		Next

		' The type passed to DrawObj marks each piece's origin: keyId for obj and 0 for the column
		' outline. The second walk below reads this back through blockInfo.type.
		drawObj.DrawObj(obj, keyId)
		drawObj.DrawObj(areaObj, 0)

		Dim gClose As New GraphicsMathLib.CloseClassNew
		Dim objs As Microsoft.VisualBasic.Collection = Nothing

		' Duplicate pieces are removed before the data is handed to CloseClassNew.
		drawObj.DelSameObj()
		gClose.SetData(drawObj.Tkeylist, drawObj.BlockInfoDic)

		Dim UserPt2 As New UserPointNew
		Dim UserPt3 As New UserPointNew
		Dim UserPt1 As UserPointNew() = Nothing
		' GetObjsByfid starts at orgPt3 on the keyId object, in the direction given by isSclock,
		' and fills objs with the walked UserPointNew items. The loops below start at item 2.
		gClose.GetObjsByfid(orgPt3, isSclock, keyId, objs, UserPt3, UserPt2, UserPt1)
		' UserPt2 identifies the block whose graphic and type are passed to IsNeedCalcPoleZWMQJ.
		Dim blockInfo2 As BlockInfo = drawObj.BlockInfoDic.Item(UserPt2.Tkey)

		Dim loopObj1 As GraphicsBlock = blockInfo2.obj
		Dim loopIType As Integer = blockInfo2.type
		Dim poleLen As Double = 0
		Dim isNothingPt As Boolean = False

		Dim isExitCalc As Boolean = False
		Dim spiltGraphys As GraphicsBlock() = Nothing
		' OrElse short-circuits: when UserPt3 has no point the check is not run, so spiltGraphys
		' stays Nothing and every walked piece from the second on is counted.
		If ComponentMath.IsPtDblNothing(UserPt3.pt) OrElse IsNeedCalcPoleZWMQJ(poleElem, Nothing, obj, loopObj1, elem.Id, loopIType, UserPt3, UserPt2, colLineDecorateOrBW, isExitCalc, spiltGraphys) Then
			For i As Integer = 2 To objs.Count
				Dim obj2 As GraphicsBlock = drawObj.BlockInfoDic(CType(objs.Item(i), UserPointNew).Tkey).obj
				' Walked pieces overlapping a same-class decoration line that lies along a column
				' edge are skipped, so that stretch is not counted for this decoration.
				If Not spiltGraphys Is Nothing Then
					Dim IsNeedCalcPoleZwmqj1 As Boolean = False

					For Each item As GraphicsBlock In spiltGraphys
						If OverlayClass.IsOverLineGraphy(obj2, item) Then
							IsNeedCalcPoleZwmqj1 = True
							Exit For
						End If
					Next
					If IsNeedCalcPoleZwmqj1 Then
						Continue For
					End If
				End If
				poleLen += obj2.CalcLen
			Next
			' Walked length minus obj's length; for example, pieces of 300, 200 and 150 with obj
			' 400 give 250.
			Return poleLen - obj.CalcLen
		Else
			' isExitCalc is set only when IsNeedCalcPoleZWMQJ found that decObj does not cross the
			' column's interior, which makes the result 0; otherwise the stricter walk below runs.
			If isExitCalc Then
				Return 0
			End If
		End If

		' Second walk: it adds pieces of this decoration, and adds column outline segments only
		' when obj is an arc and both ends of the segment lie on it. It stops at the first other
		' piece. Example: keyId pieces of 300 and 200 followed by an outline segment, with a
		' straight obj of 400, give 500 - 400 = 100.
		For i As Integer = 2 To objs.Count

			Dim blockInfo As BlockInfo = drawObj.BlockInfoDic.Item(CType(objs.Item(i), UserPointNew).Tkey)
			Dim obj2 As GraphicsBlock = blockInfo.obj
			If blockInfo.type = keyId Then
				'相交的同type物体直接加长度
				poleLen += obj2.CalcLen
			ElseIf blockInfo.type = 0 AndAlso TypeOf obj2 Is PolyLineBlock AndAlso TypeOf obj Is ArcBlock Then
				Dim t1 As New PointDouble
				Dim t2 As New PointDouble
				obj2.GetBegEndPoint(t1, t2)
				If ComponentMath.IsOnArc(t1, obj) AndAlso ComponentMath.IsOnArc(t2, obj) Then
					poleLen += obj2.CalcLen
				Else
					Exit For
				End If
			Else
				Exit For
			End If

		Next
		Return poleLen - obj.CalcLen

	End Function

	''' <summary>
	''' Decides, for curEle's decoration class, whether a column needs measuring. It works out
	''' whether decObj crosses the column's interior, then collects other same-class decorations on
	''' the column's level that overlap it vertically and overlap obj; those lying along a column
	''' edge go into OnPoleLines instead. It returns False with isExit set when decObj does not
	''' cross the interior, and False with endDec set when a collected decoration overlapping the
	''' column wins the id and start-point test. Otherwise it returns True.
	''' </summary>
	Protected Function IsNeedCalcPoleZ(ByVal poleElem As Element, ByVal colCrossWallLB As Collection, ByVal decObj As GraphicsBlock, ByVal obj As GraphicsBlock, ByVal curid As ElementId, ByVal wid As Integer, ByVal BegUserPt As UserPointNew, ByVal EndUserPt As UserPointNew, ByVal colLineDecorateOrBW As Collection, ByRef isExit As Boolean, ByRef OnPoleLines As GraphicsBlock(), Optional ByRef endDec As Element = Nothing) As Boolean
		'判断柱是否需要计算

		Dim gPt As New GraphyRec
		Dim oldObj As GraphicsBlock = obj
		Dim ptKnifeGeometryPoleFrm As GraphicsBlock = Nothing
		Dim colDecorateObjs As OverObjClass() = Nothing

		Dim elem As Element = poleElem
		' Without a class name for curEle the answer is False, and isExit stays untouched.
		Dim cName As String = MemoryProperDataClass.GetComponentClassName(curEle, m_doc, "装饰曲线")
		If cName Is Nothing Then Return False

		' Despite the name, this is the column's level, used to match the other decorations.
		Dim wallInfoEle As ElementId = Elevation.GetElementElevationID(m_doc, poleElem)

		Dim poleElevation1 As Integer = 0
		Dim poleElevation2 As Integer = 0
		MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, poleElem, poleElevation1, poleElevation2)

		Dim gGraphy As GraphicsBlock = Nothing
		MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, gGraphy)
		' isAllInDec is True when the column has no area, when decObj does not cross the area, or
		' when every crossing piece lies on the outline. It is False when a piece goes through the
		' interior or when no pieces are returned.
		Dim isAllInDec As Boolean = True
		If Not gGraphy Is Nothing Then
			'柱在墙内的判断
			If OverlayClass.IsLineOverAreaGraphy(decObj, gGraphy) Then
				Dim decorateCross As GraphicsBlock() = Nothing
				OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decObj, gGraphy, decorateCross)
				If Not decorateCross Is Nothing Then
					For Each item As GraphicsBlock In decorateCross
						If OverlayClass.IsOnObjPath(gGraphy, item) = False Then isAllInDec = False
					Next
				Else
					isAllInDec = False
				End If
			Else
				isAllInDec = True
			End If
		End If
		If Not colLineDecorateOrBW Is Nothing AndAlso colLineDecorateOrBW.Count > 0 Then
			For Each item As Element In colLineDecorateOrBW
				Dim colE As Element = Elevation.GetElementElevation(m_doc, item, listProjectLevel)
				If colE Is Nothing OrElse Not colE.Id.IntegerValue = wallInfoEle.IntegerValue Then Continue For

				Dim eleElevation1 As Integer = 0
				Dim eleElevation2 As Integer = 0
				MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, item, eleElevation1, eleElevation2)
				Dim elementInterCommomLen As Integer = 0
				If BaseGraphy.IsCross(poleElevation1, poleElevation2, eleElevation1, eleElevation2, elementInterCommomLen) Then
					' Only other decorations with the same class name as curEle count; the
					' decoration curid itself is excluded.
					If MemoryProperDataClass.GetComponentClassName(item, m_doc, "装饰曲线") = cName AndAlso item.Id.IntegerValue <> curid.IntegerValue Then
						Dim eleGeometry As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
						Dim canAdd As Boolean = True
						If Not gGraphy Is Nothing AndAlso TypeOf gGraphy Is UnionBlock Then
							Dim pGraphy As UnionBlock = gGraphy
							'是否在柱子内
							For i As Integer = 1 To pGraphy.data.Count
								' A line along a column edge is appended to the caller's
								' OnPoleLines and kept out of colDecorateObjs.
								If OverlayClass.IsOverLineGraphy(eleGeometry, pGraphy.data(i)) Then
									If OnPoleLines Is Nothing Then
										ReDim OnPoleLines(0 To 0)
									Else
										ReDim Preserve OnPoleLines(LBound(OnPoleLines) To UBound(OnPoleLines) + 1)
									End If

									OnPoleLines(UBound(OnPoleLines)) = eleGeometry

									canAdd = False
									Exit For
								End If
							Next
						End If
						If OverlayClass.IsOverLineGraphy(eleGeometry, obj) Then
							If canAdd Then
								If colDecorateObjs Is Nothing Then
									ReDim colDecorateObjs(0 To 0)
								Else
									ReDim Preserve colDecorateObjs(LBound(colDecorateObjs) To UBound(colDecorateObjs) + 1)
								End If
								Dim gg As OverObjClass = New OverObjClass
								gg.obj = eleGeometry
								gg.id = item.Id.IntegerValue
								colDecorateObjs(UBound(colDecorateObjs)) = gg
							End If
						End If
					End If
				End If
			Next
		End If
		Dim cross As OverObjClass() = Nothing
		Dim canAdd1 As Boolean = True
		' With no other decoration collected, isAllInDec alone decides: True sets isExit and
		' returns False, otherwise the result is True.
		If colDecorateObjs Is Nothing Then
			If isAllInDec Then
				isExit = True
				Return False
			Else
				Return True
			End If
		Else
			For Each item As OverObjClass In colDecorateObjs
				If (OverlayClass.IsOverGraphy(gGraphy, item.obj)) Then
					canAdd1 = False
					If cross Is Nothing Then
						ReDim cross(0 To 0)
					Else
						ReDim Preserve cross(LBound(cross) To UBound(cross) + 1)
					End If
					cross(UBound(cross)) = item
				End If
			Next

			' None of the collected decorations overlaps the column area, so the same isAllInDec
			' rule decides.
			If canAdd1 Then
				If isAllInDec Then
					isExit = True
					Return False
				Else
					Return True
				End If
			Else
				If isAllInDec Then
					isExit = True
					Return False
				Else
					For Each item As OverObjClass In cross
						Dim eleGeometry As GraphicsBlock = item.obj
						Dim ele As Integer = item.id
						' Overlapping decorations are settled by id: the current one returns False
						' only against a decoration whose id is not larger. Example: curid 500
						' against 420 returns False with endDec 420, while curid 420 against 500
						' fails the test and ends with True. The other line must also contain the
						' walk's start point BegUserPt.pt.
						If curid.IntegerValue >= ele AndAlso OverlayClass.IsOverLineGraphy(eleGeometry, oldObj) Then
							If TypeOf eleGeometry Is PolyLineBlock Then
								Dim pt1 As New PointDouble, pt2 As New PointDouble
								eleGeometry.GetBegEndPoint(pt1, pt2)
								If Not ComponentMath.IsOnSect(BegUserPt.pt, pt1, pt2) Then Continue For
								endDec = m_doc.GetElement(New ElementId(ele))
								Return False
							Else
								If ComponentMath.IsOnArc(BegUserPt.pt, eleGeometry) = False Then
									Continue For
								End If
								endDec = m_doc.GetElement(New ElementId(ele))
								Return False
							End If
						End If
					Next
					Return True
				End If
			End If
		End If
	End Function
	''' <summary>
	''' Variant of IsNeedCalcPoleZ that takes the other decoration lines directly as graphics. There
	''' is no level, elevation or class-name filter on them, and every collected entry carries
	''' curEle's id.
	''' </summary>
	Protected Function IsNeedCalcPoleZ1(ByVal poleElem As Element, ByVal colCrossWallLB As Collection, ByVal decObj As GraphicsBlock, ByVal obj As GraphicsBlock, ByVal curid As ElementId, ByVal wid As Integer, ByVal BegUserPt As UserPointNew, ByVal EndUserPt As UserPointNew, ByVal colLineDecorateOrBW As Dictionary(Of GraphicsBlock, Microsoft.VisualBasic.Collection).KeyCollection, ByRef isExit As Boolean, ByRef OnPoleLines As GraphicsBlock(), Optional ByRef endDec As Element = Nothing) As Boolean
		'判断柱是否需要计算

		Dim gPt As New GraphyRec
		Dim oldObj As GraphicsBlock = obj
		Dim ptKnifeGeometryPoleFrm As GraphicsBlock = Nothing
		Dim colDecorateObjs As OverObjClass() = Nothing

		Dim elem As Element = poleElem
		' The class name must still exist for curEle, or the answer is False.
		Dim cName As String = MemoryProperDataClass.GetComponentClassName(curEle, m_doc, "装饰曲线")
		If cName Is Nothing Then Return False

		Dim wallInfoEle As ElementId = Elevation.GetElementElevationID(m_doc, poleElem)

		Dim poleElevation1 As Integer = 0
		Dim poleElevation2 As Integer = 0
		MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, poleElem, poleElevation1, poleElevation2)

		Dim gGraphy As GraphicsBlock = Nothing
		MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, gGraphy)
		Dim isAllInDec As Boolean = True
		If Not gGraphy Is Nothing Then
			'柱在墙内的判断
			If OverlayClass.IsLineOverAreaGraphy(decObj, gGraphy) Then
				Dim decorateCross As GraphicsBlock() = Nothing
				OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decObj, gGraphy, decorateCross)
				If Not decorateCross Is Nothing Then
					For Each item As GraphicsBlock In decorateCross
						If OverlayClass.IsOnObjPath(gGraphy, item) = False Then isAllInDec = False
					Next
				Else
					isAllInDec = False
				End If
			Else
				isAllInDec = True
			End If
		End If
		If Not colLineDecorateOrBW Is Nothing AndAlso colLineDecorateOrBW.Count > 0 Then
			For Each item As GraphicsBlock In colLineDecorateOrBW
				Dim canAdd As Boolean = True
				If Not gGraphy Is Nothing AndAlso TypeOf gGraphy Is UnionBlock Then
					Dim pGraphy As UnionBlock = gGraphy
					'是否在柱子内
					For i As Integer = 1 To pGraphy.data.Count
						If OverlayClass.IsOverLineGraphy(item, pGraphy.data(i)) Then

							If OnPoleLines Is Nothing Then
								ReDim OnPoleLines(0 To 0)
							Else
								ReDim Preserve OnPoleLines(LBound(OnPoleLines) To UBound(OnPoleLines) + 1)
							End If

							OnPoleLines(UBound(OnPoleLines)) = item

							canAdd = False
							Exit For
						End If
					Next
				End If

				If OverlayClass.IsOverLineGraphy(item, obj) Then
					If canAdd Then
						If colDecorateObjs Is Nothing Then
							ReDim colDecorateObjs(0 To 0)
						Else
							ReDim Preserve colDecorateObjs(LBound(colDecorateObjs) To UBound(colDecorateObjs) + 1)
						End If
						Dim gg As OverObjClass = New OverObjClass
						gg.obj = item
						' Every entry gets curEle's id, so the closing id test compares curid with
						' that single id.
						gg.id = curEle.Id.IntegerValue
						colDecorateObjs(UBound(colDecorateObjs)) = gg
					End If
				End If
			Next
		End If
		Dim cross As OverObjClass() = Nothing
		Dim canAdd1 As Boolean = True
		If colDecorateObjs Is Nothing Then
			If isAllInDec Then
				isExit = True
				Return False
			Else
				Return True
			End If
		Else
			For Each item As OverObjClass In colDecorateObjs
				If (OverlayClass.IsOverGraphy(gGraphy, item.obj)) Then
					canAdd1 = False
					If cross Is Nothing Then
						ReDim cross(0 To 0)
					Else
						ReDim Preserve cross(LBound(cross) To UBound(cross) + 1)
					End If
					cross(UBound(cross)) = item
				End If
			Next

			If canAdd1 Then
				If isAllInDec Then
					isExit = True
					Return False
				Else
					Return True
				End If
			Else
				If isAllInDec Then
					isExit = True
					Return False
				Else
					For Each item As OverObjClass In cross
						Dim eleGeometry As GraphicsBlock = item.obj
						Dim ele As Integer = item.id
						If curid.IntegerValue >= ele AndAlso OverlayClass.IsOverLineGraphy(eleGeometry, oldObj) Then
							If TypeOf eleGeometry Is PolyLineBlock Then
								Dim pt1 As New PointDouble, pt2 As New PointDouble
								eleGeometry.GetBegEndPoint(pt1, pt2)
								If Not ComponentMath.IsOnSect(BegUserPt.pt, pt1, pt2) Then Continue For
								endDec = m_doc.GetElement(New ElementId(ele))
								Return False
							Else
								If ComponentMath.IsOnArc(BegUserPt.pt, eleGeometry) = False Then
									Continue For
								End If
								endDec = m_doc.GetElement(New ElementId(ele))
								Return False
							End If
						End If
					Next
					Return True
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Variant for GetPoleLenWMQJ. The class name comes from the element curid rather than curEle,
	''' there is no level filter, a decoration that does not overlap oldObj is not collected, and no
	''' endDec is returned.
	''' </summary>
	Private Function IsNeedCalcPoleZWMQJ(ByVal poleElem As Element, ByVal colCrossWallLB As Collection, ByVal decObj As GraphicsBlock, ByVal obj As GraphicsBlock, ByVal curid As ElementId, ByVal wid As Integer, ByVal BegUserPt As UserPointNew, ByVal EndUserPt As UserPointNew, ByVal colLineDecorateOrBW As Collection, ByRef isExit As Boolean, ByRef OnPoleLines As GraphicsBlock()) As Boolean
		Dim gPt As New GraphyRec
		Dim oldObj As GraphicsBlock = obj
		Dim ptKnifeGeometryPoleFrm As GraphicsBlock = Nothing
		Dim colDecorateObjs As OverObjClass() = Nothing


		'判断是不是装饰线，不是装饰线不计算
		Dim elem As Element = m_doc.GetElement(curid)
		Dim cName As String = MemoryProperDataClass.GetComponentClassName(elem, m_doc, "装饰曲线")
		If cName Is Nothing Then Return False

		Dim poleElevation1 As Integer = 0
		Dim poleElevation2 As Integer = 0
		MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, poleElem, poleElevation1, poleElevation2)

		Dim gGraphy As GraphicsBlock = Nothing
		MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleElem, gGraphy)
		Dim isAllInDec As Boolean = True
		If Not gGraphy Is Nothing Then
			'柱在墙内的判断
			If OverlayClass.IsLineOverAreaGraphy(decObj, gGraphy) Then
				Dim decorateCross As GraphicsBlock() = Nothing
				OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, decObj, gGraphy, decorateCross)
				If Not decorateCross Is Nothing Then
					For Each item As GraphicsBlock In decorateCross
						If OverlayClass.IsOnObjPath(gGraphy, item) = False Then isAllInDec = False
					Next
				Else
					isAllInDec = False
				End If
			Else
				isAllInDec = True
			End If
		End If
		If Not colLineDecorateOrBW Is Nothing AndAlso colLineDecorateOrBW.Count > 0 Then
			For Each item As Element In colLineDecorateOrBW
				Dim eleElevation1 As Integer = 0
				Dim eleElevation2 As Integer = 0
				MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, item, eleElevation1, eleElevation2)
				Dim elementInterCommomLen As Integer = 0
				If BaseGraphy.IsCross(poleElevation1, poleElevation2, eleElevation1, eleElevation2, elementInterCommomLen) Then
					'判断有没有相同装饰线覆盖的
					If MemoryProperDataClass.GetComponentClassName(item, m_doc, "装饰曲线") = cName Then
						'就是本身跳过
						If item.Id.IntegerValue <> curid.IntegerValue Then
							Dim eleGeometry As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, item)
							Dim canAdd As Boolean = True
							' A line that misses oldObj is not collected, but it is still appended
							' to OnPoleLines below when it overlaps a column edge.
							If Not OverlayClass.IsOverLineGraphy(eleGeometry, oldObj) Then
								canAdd = False
							End If
							If Not gGraphy Is Nothing AndAlso TypeOf gGraphy Is UnionBlock Then
								Dim pGraphy As UnionBlock = gGraphy
								'是否在柱子内
								For i As Integer = 1 To pGraphy.data.Count
									If OverlayClass.IsOverLineGraphy(eleGeometry, pGraphy.data(i)) Then

										If OnPoleLines Is Nothing Then
											ReDim OnPoleLines(0 To 0)
										Else
											ReDim Preserve OnPoleLines(LBound(OnPoleLines) To UBound(OnPoleLines) + 1)
										End If

										OnPoleLines(UBound(OnPoleLines)) = eleGeometry

										canAdd = False
										Exit For
									End If
								Next
							End If
							If canAdd Then
								If colDecorateObjs Is Nothing Then
									ReDim colDecorateObjs(0 To 0)
								Else
									ReDim Preserve colDecorateObjs(LBound(colDecorateObjs) To UBound(colDecorateObjs) + 1)
								End If
								Dim gg As OverObjClass = New OverObjClass
								gg.obj = eleGeometry
								gg.id = item.Id.IntegerValue
								colDecorateObjs(UBound(colDecorateObjs)) = gg
							End If
						End If
					End If
				End If
			Next
		End If
		Dim cross As OverObjClass() = Nothing
		Dim canAdd1 As Boolean = True
		If colDecorateObjs Is Nothing Then
			If isAllInDec Then
				isExit = True
				Return False
			Else
				Return True
			End If
		Else
			For Each item As OverObjClass In colDecorateObjs
				If (OverlayClass.IsOverGraphy(gGraphy, item.obj)) Then
					canAdd1 = False
					If cross Is Nothing Then
						ReDim cross(0 To 0)
					Else
						ReDim Preserve cross(LBound(cross) To UBound(cross) + 1)
					End If
					cross(UBound(cross)) = item
				End If
			Next

			If canAdd1 Then
				If isAllInDec Then
					isExit = True
					Return False
				Else
					Return True
				End If
			Else
				If isAllInDec Then
					' As in the other branches, isExit is set, so GetPoleLenWMQJ returns 0.
					isExit = True
					Return False
				Else
					For Each item As OverObjClass In cross
						Dim eleGeometry As GraphicsBlock = item.obj
						Dim ele As Integer = item.id
						' Same id and start-point test as IsNeedCalcPoleZ, but the other
						' decoration is not reported.
						If curid.IntegerValue >= ele AndAlso OverlayClass.IsOverLineGraphy(eleGeometry, oldObj) Then
							If TypeOf eleGeometry Is PolyLineBlock Then
								Dim pt1 As New PointDouble, pt2 As New PointDouble
								eleGeometry.GetBegEndPoint(pt1, pt2)
								If Not ComponentMath.IsOnSect(BegUserPt.pt, pt1, pt2) Then Continue For
								Return False
							Else
								If ComponentMath.IsOnArc(BegUserPt.pt, eleGeometry) = False Then
									Continue For
								End If
								Return False
							End If
						End If
					Next
					Return True
				End If

			End If
		End If


	End Function


	''' <summary>
	''' 偏小的方向（左、上）为true,偏大的方向（右、下）为false
	''' </summary>
	Protected Function IsSclock(ByVal Obj As GraphicsBlock, ByVal spt As PointDouble, ByVal Otherpt As PointDouble, ByVal wElem As Element) As Boolean
		' Chooses a walk direction from the wall's geometry. It takes the first parallel side line
		' of wElem that shares a stretch with Obj, and returns False if there is none or if the
		' wall line is missing. For an arc wall, the side line's radius compared with the wall's
		' decides: the outer side gives False when spt is Obj's start and True otherwise, and the
		' inner side gives the reverse. For a straight wall, an angle above 180 gives True.
		Dim wallLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, m_app, wElem)
		Dim firstClockWiseObj As GraphicsBlock = Nothing

		'顺时针最近的一个平行obj
		Dim dObj As GraphicsBlock = Obj
		Dim obj1s As GraphicsBlock() = GetWallSideParallelMidLine(wElem, True)
		Dim pt3 As PointDouble, pt4 As PointDouble
		If Not obj1s Is Nothing Then
			For Each obj1 As GraphicsBlock In obj1s
				If LayerObjectClass.GetCrossPartLen(dObj, obj1) > 0 Then
					firstClockWiseObj = obj1
					Exit For
				End If
			Next
		End If

		If firstClockWiseObj Is Nothing Then Return False
		ComponentMath.GetBegEndPt(firstClockWiseObj, pt3, pt4)


		If wallLineGraphy Is Nothing Then
			Return False
		ElseIf TypeOf wallLineGraphy Is ArcBlock Then
			' Radii are estimated from each graphic's bounding rectangle through GetRadiusByMbr.
			Dim dia As Double = ComponentMath.GetRadiusByMbr(firstClockWiseObj.DblMbr)
			Dim wallDia As Double = ComponentMath.GetRadiusByMbr(wallLineGraphy.DblMbr)
			Dim pt1 As New PointDouble
			Dim pt2 As New PointDouble
			ComponentMath.GetBegEndPt(Obj, pt1, pt2)

			' Example: a side line radius of 5100 against a wall radius of 5000 is the outer side,
			' so spt equal to Obj's start returns False.
			If dia > wallDia Then
				If ComponentMath.IsSamePoint(spt, pt1) Then
					Return False
				Else
					Return True
				End If
			Else
				If ComponentMath.IsSamePoint(spt, pt1) Then
					Return True
				Else
					Return False
				End If
			End If
		Else
			Dim pt1 As New PointDouble
			Dim pt2 As New PointDouble
			ComponentMath.GetBegEndPt(wallLineGraphy, pt1, pt2)

			Dim midpoint As New PointDouble((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
			' GetTowLinesAngle is given spt, Otherpt and the wall line's midpoint; for example,
			' 270 returns True and 90 returns False.
			Dim angNB As Double = ComponentMath.GetTowLinesAngle(spt, Otherpt, midpoint)
			If angNB > 180 Then
				Return True
			Else
				Return False
			End If
		End If
	End Function
	''' <summary>
	''' Chooses a walk direction from the decoration alone. It builds outlines around Obj with
	''' GetAreaObj using 40 and 20, and in each takes a parallel edge whose midpoint is not reported
	''' by IsVisible for CurGraphy. The edge from the 40 outline plays the side line and the edge
	''' from the 20 outline the reference, with the same arc and angle rules as the wall overload; a
	''' missing edge gives False.
	''' </summary>
	Private Function IsSclock(ByVal Obj As GraphicsBlock, ByVal spt As PointDouble, ByVal Otherpt As PointDouble) As Boolean

		Dim dObjT2 As GraphicsBlock = Nothing
		Dim dObjT1 As GraphicsBlock = Nothing
		Dim fixedDecorate As GraphicsBlock = BaseGraphy.GetAreaObj(Obj, 40)
		Dim fixedDecorate1 As GraphicsBlock = BaseGraphy.GetAreaObj(Obj, 20)

		If TypeOf fixedDecorate1 Is PolyLineBlock Then
			Dim tpoly As PolyLineBlock = fixedDecorate1
			' The last iteration closes ps(Length-2) back to ps(0), so ps(Length-1) is never an
			' edge end; for example, five points give edges 0-1, 1-2, 2-3 and 3-0.
			For i As Integer = 0 To tpoly.ps.Length - 2
				Dim edgeObj As GraphicsBlock
				If i < tpoly.ps.Length - 2 Then
					edgeObj = LayerObjectClass.ConstructGraphy(tpoly.ps(i), tpoly.ps(i + 1))
				Else
					edgeObj = LayerObjectClass.ConstructGraphy(tpoly.ps(i), tpoly.ps(0))
				End If
				If LayerObjectClass.IsParallelObj(edgeObj, Obj) Then
					Dim ptE As New PointDouble
					Dim ptB As New PointDouble
					edgeObj.GetBegEndPoint(ptB, ptE)
					Dim pt As New PointDouble((ptB.X + ptE.X) / 2, (ptB.Y + ptE.Y) / 2)
					' Later matches overwrite earlier ones, so the last qualifying edge is kept.
					If LayerObjectClass.IsVisible(CurGraphy, pt) = False Then
						dObjT2 = edgeObj
					End If
				End If
			Next
		ElseIf TypeOf fixedDecorate1 Is UnionBlock Then
			Dim tUnion As UnionBlock = fixedDecorate1
			Dim decorateObjs As New Collection
			For Each tObj As GraphicsBlock In tUnion.data
				If LayerObjectClass.IsParallelObj(tObj, Obj) Then
					Dim ptE As New PointDouble
					Dim ptB As New PointDouble
					tObj.GetBegEndPoint(ptB, ptE)
					' GetMidPt is used for union edges, which may be arcs.
					Dim pt As PointDouble = OverlayClass.GetMidPt(tObj, ptB, ptE)
					If LayerObjectClass.IsVisible(CurGraphy, pt) = False Then
						dObjT2 = tObj
					End If
				End If
			Next
		End If

		'顺时针最近的一个平行obj
		If TypeOf fixedDecorate Is PolyLineBlock Then
			Dim tpoly As PolyLineBlock = fixedDecorate
			For i As Integer = 0 To tpoly.ps.Length - 2
				Dim edgeObj As GraphicsBlock
				If i < tpoly.ps.Length - 2 Then
					edgeObj = LayerObjectClass.ConstructGraphy(tpoly.ps(i), tpoly.ps(i + 1))
				Else
					edgeObj = LayerObjectClass.ConstructGraphy(tpoly.ps(i), tpoly.ps(0))
				End If
				If LayerObjectClass.IsParallelObj(edgeObj, Obj) Then
					Dim ptE As New PointDouble
					Dim ptB As New PointDouble
					edgeObj.GetBegEndPoint(ptB, ptE)
					Dim pt As New PointDouble((ptB.X + ptE.X) / 2, (ptB.Y + ptE.Y) / 2)
					If LayerObjectClass.IsVisible(CurGraphy, pt) = False Then
						dObjT1 = edgeObj
					End If
				End If
			Next
		ElseIf TypeOf fixedDecorate Is UnionBlock Then
			Dim tUnion As UnionBlock = fixedDecorate
			Dim decorateObjs As New Collection
			For Each tObj As GraphicsBlock In tUnion.data
				If LayerObjectClass.IsParallelObj(tObj, Obj) Then
					Dim ptE As New PointDouble
					Dim ptB As New PointDouble
					tObj.GetBegEndPoint(ptB, ptE)
					Dim pt As PointDouble = OverlayClass.GetMidPt(tObj, ptB, ptE)
					If LayerObjectClass.IsVisible(CurGraphy, pt) = False Then
						dObjT1 = tObj
					End If
				End If
			Next
		End If

		If dObjT1 Is Nothing Then Return False

		Dim pt31 As PointDouble, pt41 As PointDouble
		ComponentMath.GetBegEndPt(dObjT1, pt31, pt41)


		If dObjT2 Is Nothing Then
			Return False
		ElseIf TypeOf dObjT2 Is ArcBlock Then
			' dObjT1 from the 40 outline is compared with dObjT2 from the 20 outline, and a larger
			' first radius is handled like the outer side in the wall overload.
			Dim dia As Double = ComponentMath.GetRadiusByMbr(dObjT1.DblMbr)
			Dim wallDia As Double = ComponentMath.GetRadiusByMbr(dObjT2.DblMbr)
			Dim pt1 As New PointDouble
			Dim pt2 As New PointDouble
			ComponentMath.GetBegEndPt(Obj, pt1, pt2)

			If dia > wallDia Then
				If ComponentMath.IsSamePoint(spt, pt1) Then
					Return False
				Else
					Return True
				End If
			Else
				If ComponentMath.IsSamePoint(spt, pt1) Then
					Return True
				Else
					Return False
				End If
			End If
		Else
			Dim pt1 As New PointDouble
			Dim pt2 As New PointDouble
			ComponentMath.GetBegEndPt(dObjT2, pt1, pt2)

			Dim midpoint As New PointDouble((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
			' The angle is taken with the reference edge's midpoint; above 180 returns True.
			Dim angNB As Double = ComponentMath.GetTowLinesAngle(spt, Otherpt, midpoint)
			If angNB > 180 Then
				Return True
			Else
				Return False
			End If
		End If
	End Function

	''' <summary>
	''' Collects other walls on curElem's level that intersect poleElem and share curElem's class
	''' name. The result alternates graphic and element, so item 2k-1 is the plan line and item 2k
	''' the element; items are added without keys.
	''' </summary>
	Public Function GetPoleSameLayerDecorate(curElem As Element, poleElem As Element) As Collection
		Dim rst As New Collection
		Dim cName As String = MemoryProperDataClass.GetComponentClassName(curElem, m_doc, "装饰曲线")
		Dim wallInfoEle As ElementId = Elevation.GetElementElevationID(m_doc, curElem)

		Dim walls As List(Of Element) = Intersect.GetIntersectElemByLevel(m_doc, poleElem,
																		  wallInfoEle, GetType(Wall), BuiltInCategory.OST_Walls)
		If walls Is Nothing OrElse walls.Count = 0 Then Return rst
		For Each element As Element In walls
			If Not element.Id.IntegerValue = curElem.Id.IntegerValue AndAlso MemoryProperDataClass.GetComponentClassName(element, m_doc, "装饰曲线") = cName Then
				Dim graphyPoleLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, element)
				rst.Add(graphyPoleLine, Nothing, Nothing, Nothing)
				rst.Add(element, Nothing, Nothing, Nothing)

			End If
		Next
		Return rst
	End Function

	''' <summary>
	''' 获取样列与前端相交的范围
	''' </summary>
	''' <param name="wList"></param>
	Protected Function GetSideFace(ByVal wList As List(Of Autodesk.Revit.DB.Wall), ByRef decSolid As Solid) As Face
		' Cuts the current element's solid with a vertical plane and returns a vertical face of
		' the kept piece passing through the plane's point, with the piece in decSolid. By
		' default, the plane passes through the centre line's midpoint with normal direction × Z.
		' The first wall in wList whose midpoint is off the centre line moves the plane to the
		' foot of the perpendicular from that midpoint, with the normal pointing toward it.
		Dim solidT = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
		' Without a solid or a curve location, decSolid gets whatever solid there is (possibly
		' Nothing) and no face is returned.
		If solidT Is Nothing OrElse Not TypeOf curEle.Location Is LocationCurve Then
			decSolid = solidT
			Return Nothing
		End If

		Dim tCurve As Curve = CType(curEle.Location, LocationCurve).Curve
		' A curved element is not cut: decSolid is the whole solid, and the face comes from
		' GetWallExteriorSideFace.
		If TypeOf tCurve Is Line = False Then
			decSolid = solidT
			Return CalcGeometry3D.GetWallExteriorSideFace(curEle)
		End If

		Dim sPt As XYZ = tCurve.GetEndPoint(0)
		Dim vLine As XYZ = (tCurve.GetEndPoint(1) - sPt)
		Dim midPt As XYZ = tCurve.Evaluate(0.5, True)
		Dim vXYZ As XYZ = vLine.CrossProduct(XYZ.BasisZ)

		If wList IsNot Nothing AndAlso wList.Count > 0 Then
			For Each item As Element In wList
				If TypeOf item Is Wall Then
					Dim cLine As Curve = CType(item.Location, LocationCurve).Curve
					Dim pt1 As XYZ = cLine.Evaluate(0.5, True)
					' angel is the scalar projection of the wall midpoint onto the line direction.
					' Example: a line from (0,0,0) to (10,0,0) and a midpoint of (4,3,0) give
					' angel 4, pt2 (4,0,0) and vPT (0,3,0).
					Dim angel As Double = vLine.DotProduct(pt1 - tCurve.GetEndPoint(0)) / vLine.GetLength
					Dim pt2 As XYZ = sPt + angel * vLine.Normalize()
					Dim vPT As XYZ = pt1 - pt2
					' A wall whose midpoint lies on the centre line gives no usable normal and is
					' skipped; the first wall off the line wins.
					If vPT.GetLength > GeometryMath.Precision2 Then
						midPt = pt2
						vXYZ = vPT
						Exit For
					End If
				End If
			Next
		End If

		Dim plane As Plane = RevitVersionClass.NewPlane(vXYZ, midPt)

		' CutWithHalfSpace keeps the part of the solid on the side the plane normal points to,
		' here toward the wall's midpoint.
		decSolid = BooleanOperationsUtils.CutWithHalfSpace(solidT, plane)
		If decSolid Is Nothing Then Return Nothing

		Dim tFace As Face = Nothing
		For Each item As Face In decSolid.Faces
			' Only faces that are vertical at UV (0.5, 0.5) are candidates, and the first one
			' passing through midPt within PRECISION is returned.
			If Math.Abs(item.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION Then
				Dim dis As Double = CalcGeometry3D.CalcPointToFaceDistance(item, midPt)
				If Math.Abs(dis) < PRECISION Then
					tFace = item
					Exit For
				End If
			End If
		Next
		Return tFace
	End Function

	''' <summary>
	''' Same cut as the wall overload of GetSideFace, but any element in wList with a curve location
	''' can set the plane. Without a solid or a curve location, it returns Nothing and leaves
	''' decSolid as passed.
	''' </summary>
	Protected Function GetGirderSideFace(ByVal wList As List(Of Element), ByRef decSolid As Solid) As Face
		Dim solidT = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
		If solidT Is Nothing Then Return Nothing

		If Not TypeOf curEle.Location Is LocationCurve Then
			Return Nothing
		End If
		Dim tCurve As Curve = CType(curEle.Location, LocationCurve).Curve
		If TypeOf tCurve Is Line = False Then
			decSolid = solidT
			Return CalcGeometry3D.GetWallExteriorSideFace(curEle)
		End If

		Dim sPt As XYZ = tCurve.GetEndPoint(0)
		Dim vLine As XYZ = (tCurve.GetEndPoint(1) - sPt)
		Dim midPt As XYZ = tCurve.Evaluate(0.5, True)
		Dim vXYZ As XYZ = vLine.CrossProduct(XYZ.BasisZ)

		If wList IsNot Nothing AndAlso wList.Count > 0 Then
			For Each item As Element In wList
				If Not item.Location Is Nothing AndAlso TypeOf item.Location Is LocationCurve Then
					Dim cLine As Curve = CType(item.Location, LocationCurve).Curve
					Dim pt1 As XYZ = cLine.Evaluate(0.5, True)
					Dim angel As Double = vLine.DotProduct(pt1 - tCurve.GetEndPoint(0)) / vLine.GetLength
					Dim pt2 As XYZ = sPt + angel * vLine.Normalize()
					Dim vPT As XYZ = pt1 - pt2
					If vPT.GetLength > GeometryMath.Precision2 Then
						midPt = pt2
						vXYZ = vPT
						Exit For
					End If
				End If
			Next
		End If

		Dim plane As Plane = RevitVersionClass.NewPlane(vXYZ, midPt)

		decSolid = BooleanOperationsUtils.CutWithHalfSpace(solidT, plane)
		If decSolid Is Nothing Then Return Nothing

		Dim tFace As Face = Nothing
		For Each item As Face In decSolid.Faces
			If Math.Abs(item.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION Then
				Dim dis As Double = CalcGeometry3D.CalcPointToFaceDistance(item, midPt)
				If Math.Abs(dis) < PRECISION Then
					tFace = item
					Exit For
				End If
			End If
		Next
		Return tFace
	End Function

	''' <summary>
	''' 获取装饰与柱相交的范围
	''' </summary>
	''' <param name="listPole"></param>
	Protected Function GetSideFace(listPole As List(Of Element), ByRef decSolid As Solid) As Face
		' Intersects the current element's solid with each column's solid and keeps the first
		' non-Nothing result in decSolid, then returns its vertical face through the centre line's
		' midpoint. decSolid is ByRef and is only filled while it is Nothing, so a solid passed in
		' is kept.
		If listPole Is Nothing OrElse listPole.Count = 0 Then Return Nothing

		Dim solidT = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(curEle, False, ViewDetailLevel.Fine))
		Dim wallL As Line = TryCast(CType(curEle.Location, LocationCurve).Curve, Line)
		' A curved centre line returns GetWallSideFace directly and leaves decSolid unchanged.
		If wallL Is Nothing Then Return CalcGeometry3D.GetWallSideFace(curEle)
		Dim sPt As XYZ = wallL.Evaluate(0.5, True)
		Dim pt1 As XYZ = wallL.GetEndPoint(0)
		Dim vXYZ As XYZ = wallL.GetEndPoint(1) - pt1

		For Each item As Element In listPole
			Dim solidT1 = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(item, False, ViewDetailLevel.Fine))
			Dim solid2 As Solid = Intersect.GetIntersectSolid(solidT, solidT1)

			If decSolid Is Nothing Then decSolid = solid2
		Next

		If decSolid Is Nothing Then Return Nothing

		Dim tFace As Face = Nothing
		For Each item As Face In decSolid.Faces
			If Math.Abs(item.ComputeNormal(New UV(0.5, 0.5)).Z) < PRECISION Then
				Dim dis As Double = CalcGeometry3D.CalcPointToFaceDistance(item, sPt)
				If Math.Abs(dis) < PRECISION Then
					tFace = item
					Exit For
				End If
			End If
		Next
		Return tFace
	End Function

	''' <summary>
	''' 获取装饰延伸线
	''' </summary>
	Public Function GetDecExtendObj(elem As Element, ByVal ply As Double, ByVal DedMcmPRECISION As Double, ByVal wlist As List(Of Autodesk.Revit.DB.Wall), ByVal colCrossWall As Collection, ByVal colLineDecorateOrBW As Collection) As GraphicsBlock

		'不管样列跟前端，从底界面往上放出
		If colLineDecorateOrBW Is Nothing OrElse colLineDecorateOrBW.Count = 0 Then
			' Adjusts the current decoration's offset line at its ends where other decorations of
			' the same class on the same level meet it at an angle. CurGraphy is brought onto the
			' nearest overlapping side line of the first suitable wall in wlist (decObjT1).
			' Neighbours are taken in their positions from GetDecBaoWenObj, and one per end is
			' picked by the angle rule of GetWallExtensionSideLine. The rebuilt line is moved by
			' ply/2 relative to the side line's start point.
			Return CurGraphy
		End If
		'获取装饰相交墙上的id
		Dim wallInfoEle As ElementId = Elevation.GetElementElevationID(m_doc, elem)

		Dim eleElevation1 As Integer = 0
		Dim eleElevation2 As Integer = 0
		MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, elem, eleElevation1, eleElevation2)

		'解决样列制作眩光时，遇到眩光在中间时的特殊情况，无墙时，不伸长
		If wlist Is Nothing OrElse wlist.Count = 0 Then
			' Without related walls the decoration is not moved or extended.
			Return CurGraphy
		End If


		Dim Dwall As Wall = Nothing
		Dim midLine As GraphicsBlock = Nothing
		Dim dist1 As Double = 2147483647
		' Same nearest-side-line selection as CalcColumeSideLen, stopping at the first wall that
		' yields a line.
		For Each radomGeometry As Wall In wlist
			Dim obj1s As GraphicsBlock() = GetWallSideParallelMidLine(radomGeometry, True)
			If Not obj1s Is Nothing Then
				For Each obj1 As GraphicsBlock In obj1s
					Dim dist As Double = Math.Abs(GetTwoObjDist(CurGraphy, obj1))
					If dist < dist1 Then
						If GetCrossPartLen(CurGraphy, obj1) > 0 Then
							midLine = obj1
							dist1 = dist
							Dwall = radomGeometry
						End If
					End If
				Next
			End If
			If Not Dwall Is Nothing Then Exit For
		Next

		If Dwall Is Nothing Then Return CurGraphy
		Dim wallLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, Dwall)
		Dim midSpt As New PointDouble
		midLine.GetBegEndPoint(midSpt, New PointDouble)
		Dim curSpt As New PointDouble
		CurGraphy.GetBegEndPoint(curSpt, New PointDouble)
		Dim decObjT1 As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(CurGraphy, dist1, midSpt)
		Dim ptt As New PointDouble
		wallLine.GetBegEndPoint(ptt, New PointDouble)
		' ptKnifeGeometry is decObjT1 shifted by -ply/2 relative to the wall line start. Its ends
		' bound the rebuilt line, while decObjT1's ends spt and ept are matched against
		' neighbours.
		Dim ptKnifeGeometry As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetMoveObj(decObjT1, -ply / 2, ptt)

		Dim colOverPt As Collection = New Collection
		Dim colKnifeMoveAngles As Collection = New Collection
		Dim colKnifeMoveLines As Collection = New Collection
		Dim colOverPtT As Collection = New Collection
		Dim colKnifeMoveAnglesT As Collection = New Collection
		Dim colKnifeMoveLinesT As Collection = New Collection

		Dim spt As New PointDouble
		Dim ept As New PointDouble
		decObjT1.GetBegEndPoint(spt, ept)
		Dim ptKnifeBeg As New PointDouble
		Dim ptKnifeEnd As New PointDouble
		ptKnifeGeometry.GetBegEndPoint(ptKnifeBeg, ptKnifeEnd)

		Dim wallInfoEleT As ElementId = Elevation.GetElementElevationID(m_doc, elem)
		Dim sCompName As String = MemoryProperDataClass.GetComponentClassName(elem, m_doc, "装饰曲线")

		If colLineDecorateOrBW Is Nothing OrElse colLineDecorateOrBW.Count = 0 Then
			Return decObjT1
		End If


		Dim colElevation As Element = Nothing
		For Each item As Element In colLineDecorateOrBW

			colElevation = Elevation.GetElementElevation(m_doc, item, PubModule.listProjectLevel)
			If colElevation Is Nothing Then Continue For

			' Only decorations on the same level element and with the same class name are
			' compared.
			If colElevation.Id.IntegerValue = wallInfoEleT.IntegerValue Then
				Dim itemElevation1 As Integer = 0
				Dim itemElevation2 As Integer = 0
				MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, item, itemElevation1, itemElevation2)
				'判断有没有相同装饰线覆盖的
				Dim compName1 As String = MemoryProperDataClass.GetComponentClassName(item, m_doc, "装饰曲线")
				If compName1 = sCompName Then
					'装饰跨柱和墙角的判断以及相交处理
					Dim eleGeometry As GraphicsBlock = GetDecBaoWenObj(item, DedMcmPRECISION, colCrossWall)
					If eleGeometry Is Nothing Then Continue For

					Dim pt3 As New PointDouble
					Dim pt4 As New PointDouble
					eleGeometry.GetBegEndPoint(pt3, pt4)
					Dim ang As Double = Nothing
					If ComponentMath.IsParallel(spt, ept, pt3, pt4) = False Then
						If ComponentMath.IsSamePoint(pt3, spt) Then



							colOverPt.Add(eleGeometry)
							ang = ComponentMath.GetTowLinesAngle(ept, pt4, spt)
							' For a Double, Nothing is 0, so a zero angle skips adding the angle
							' and element for that neighbour.
							If ang = Nothing Then Continue For
							colKnifeMoveAngles.Add(ang)
							colKnifeMoveLines.Add(item)

						ElseIf ComponentMath.IsSamePoint(pt4, spt) Then

							colOverPt.Add(eleGeometry)
							ang = ComponentMath.GetTowLinesAngle(ept, pt3, spt)
							If ang = Nothing Then Continue For
							colKnifeMoveAngles.Add(ang)
							colKnifeMoveLines.Add(item)

						ElseIf ComponentMath.IsSamePoint(pt3, ept) Then
							colOverPtT.Add(eleGeometry)
							ang = ComponentMath.GetTowLinesAngle(spt, pt4, ept)
							If ang = Nothing Then Continue For
							colKnifeMoveAnglesT.Add(ang)
							colKnifeMoveLinesT.Add(item)


						ElseIf ComponentMath.IsSamePoint(pt4, ept) Then
							colOverPtT.Add(eleGeometry)
							ang = ComponentMath.GetTowLinesAngle(spt, pt3, ept)
							If ang = Nothing Then Continue For
							colKnifeMoveAnglesT.Add(ang)
							colKnifeMoveLinesT.Add(item)


						End If
					End If
				End If
			End If
		Next



		Dim knifePTKnifeMove As New PointDouble
		' Midpoint of the shifted line, standing in for the side line midpoint in the angle rule.
		Dim center As New PointDouble((ptKnifeBeg.X + ptKnifeEnd.X) / 2, (ptKnifeBeg.Y + ptKnifeEnd.Y) / 2)
		If colKnifeMoveAngles.Count > 0 Then
			Dim knifeAng2 As Double = ComponentMath.GetTowLinesAngle(ept, center, spt)
			Dim knifeMoveLine As GraphicsBlock = Nothing
			Dim curMoveWall As Element = Nothing
			Dim isRight As Boolean = False

			If knifeAng2 < colKnifeMoveAngles(1) Then
				isRight = False
				Dim curAngle As Double = Double.MaxValue
				For j As Integer = 1 To colKnifeMoveAngles.Count
					If colKnifeMoveAngles(j) < curAngle Then
						curAngle = colKnifeMoveAngles(j)
						knifeMoveLine = colOverPt(j)
						curMoveWall = colKnifeMoveLines(j)
					End If
				Next
			Else
				isRight = True
				Dim curAngle As Double = Double.MinValue
				For j As Integer = 1 To colKnifeMoveAngles.Count
					If colKnifeMoveAngles(j) > curAngle Then
						curAngle = colKnifeMoveAngles(j)
						knifeMoveLine = colOverPt(j)
						curMoveWall = colKnifeMoveLines(j)
					End If
				Next
			End If

			Dim curMoveElevation1 As Double = 0
			If Not curMoveWall Is Nothing Then
				' The neighbour's offset is half of the value RevitDBOClass.GetPropertyValue
				' returns for its type element, converted with CDbl.
				curMoveElevation1 = CDbl(RevitDBOClass.GetPropertyValue(m_doc.GetElement(curMoveWall.GetTypeId()), "", m_doc)) / 2
			End If

			If isRight Then
				' The decoration's own offset is half the thickness, applied to decObjT1; isRight
				' swaps the argument order as in GetWallExtensionSideLine.
				knifePTKnifeMove = LayerObjectClass.GetTowGraphyIntOutPt(knifeMoveLine, curMoveElevation1, decObjT1, ply / 2, New PointDouble)
			Else
				knifePTKnifeMove = LayerObjectClass.GetTowGraphyIntOutPt(decObjT1, ply / 2, knifeMoveLine, curMoveElevation1, New PointDouble)
			End If
		End If


		Dim knifePTKnifeMoveT As New PointDouble
		If colKnifeMoveAnglesT.Count > 0 Then

			Dim knifeAng2 As Double = ComponentMath.GetTowLinesAngle(spt, center, ept)
			Dim knifeMoveLine As GraphicsBlock = Nothing
			Dim curMoveWall As Element = Nothing
			Dim isRight As Boolean = False
			If knifeAng2 < colKnifeMoveAnglesT(1) Then
				isRight = False
				Dim curAngle As Double = Double.MaxValue
				For j As Integer = 1 To colKnifeMoveAnglesT.Count
					If colKnifeMoveAnglesT(j) < curAngle Then
						curAngle = colKnifeMoveAnglesT(j)
						knifeMoveLine = colOverPtT(j)
						curMoveWall = colKnifeMoveLinesT(j)
					End If
				Next
			Else
				isRight = True
				Dim curAngle As Double = Double.MinValue
				For j As Integer = 1 To colKnifeMoveAnglesT.Count
					If colKnifeMoveAnglesT(j) > curAngle Then
						curAngle = colKnifeMoveAnglesT(j)
						knifeMoveLine = colOverPtT(j)
						curMoveWall = colKnifeMoveLinesT(j)
					End If
				Next
			End If

			Dim curMoveElevation1 As Double = 0
			If Not curMoveWall Is Nothing Then
				curMoveElevation1 = CDbl(RevitDBOClass.GetPropertyValue(m_doc.GetElement(curMoveWall.GetTypeId()), "", m_doc)) / 2
			End If

			If isRight Then
				knifePTKnifeMoveT = LayerObjectClass.GetTowGraphyIntOutPt(knifeMoveLine, curMoveElevation1, decObjT1, ply / 2, New PointDouble)
			Else
				knifePTKnifeMoveT = LayerObjectClass.GetTowGraphyIntOutPt(decObjT1, ply / 2, knifeMoveLine, curMoveElevation1, New PointDouble)
			End If
		End If

		'判断，若两头都与墙交不变
		If ComponentMath.IsPtDblNothing(knifePTKnifeMove) AndAlso ComponentMath.IsPtDblNothing(knifePTKnifeMoveT) Then
			' With no new point at either end, the original CurGraphy is returned, not the moved
			' copy.
			Return CurGraphy
		Else
			Dim knifeRst As GraphicsBlock = Nothing
			If ComponentMath.IsPtDblNothing(knifePTKnifeMove) Then
				' Only the end-point side changed, so the line runs from the farther end of
				' ptKnifeGeometry to the new point; for example, ends at 0 and 1000 with the point
				' at 980 give 0 to 980.
				Dim dis1 As Double = ComponentMath.CalcDistance(ptKnifeBeg, knifePTKnifeMoveT)
				Dim dis2 As Double = ComponentMath.CalcDistance(ptKnifeEnd, knifePTKnifeMoveT)
				If dis1 > dis2 Then
					colOverPt = Nothing
					colKnifeMoveAngles = Nothing
					colKnifeMoveLines = Nothing
					colOverPtT = Nothing
					colKnifeMoveAnglesT = Nothing
					colKnifeMoveLinesT = Nothing
					knifeRst = LayerObjectClass.ConstructGraphy(ptKnifeBeg, knifePTKnifeMoveT)
				Else
					colOverPt = Nothing
					colKnifeMoveAngles = Nothing
					colKnifeMoveLines = Nothing
					colOverPtT = Nothing
					colKnifeMoveAnglesT = Nothing
					colKnifeMoveLinesT = Nothing
					knifeRst = LayerObjectClass.ConstructGraphy(ptKnifeEnd, knifePTKnifeMoveT)
				End If
			ElseIf ComponentMath.IsPtDblNothing(knifePTKnifeMoveT) Then
				Dim dis1 As Double = ComponentMath.CalcDistance(ptKnifeBeg, knifePTKnifeMove)
				Dim dis2 As Double = ComponentMath.CalcDistance(ptKnifeEnd, knifePTKnifeMove)
				If dis1 > dis2 Then
					colOverPt = Nothing
					colKnifeMoveAngles = Nothing
					colKnifeMoveLines = Nothing
					colOverPtT = Nothing
					colKnifeMoveAnglesT = Nothing
					colKnifeMoveLinesT = Nothing
					knifeRst = LayerObjectClass.ConstructGraphy(ptKnifeBeg, knifePTKnifeMove)
				Else
					colOverPt = Nothing
					colKnifeMoveAngles = Nothing
					colKnifeMoveLines = Nothing
					colOverPtT = Nothing
					colKnifeMoveAnglesT = Nothing
					colKnifeMoveLinesT = Nothing
					knifeRst = LayerObjectClass.ConstructGraphy(ptKnifeEnd, knifePTKnifeMove)
				End If
			Else
				knifeRst = LayerObjectClass.ConstructGraphy(knifePTKnifeMove, knifePTKnifeMoveT)
			End If
			' The rebuilt line is moved by ply/2 relative to the side line's start point before it
			' is returned.
			Return GraphicsMathLib.LayerObjectClass.GetMoveObj(knifeRst, ply / 2, midSpt)
		End If

	End Function

	''' <summary>
	''' Returns elem's plan line moved onto the nearest overlapping side line of the first related
	''' wall, found with GetRelationWall and the given offset. Without walls or a matching side
	''' line, the line is returned unmoved. The return type is Object, holding a GraphicsBlock.
	''' </summary>
	Public Function GetDecBaoWenObj(ByVal elem As Element, ByVal DedMcmPRECISION As Double, ByVal colCrossWall As Collection) As Object
		Dim radomGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
		If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then Return radomGraphy

		Dim walls As List(Of Wall) = GetRelationWall(PubModule.m_doc, colCrossWall, elem, radomGraphy, DedMcmPRECISION)
		If walls Is Nothing OrElse walls.Count = 0 Then Return radomGraphy

		Dim dWall As Wall = Nothing
		Dim midLine As GraphicsBlock = Nothing
		Dim dist1 As Double = 2147483647

		For Each dwall1 As Wall In walls
			Dim obj1s As GraphicsBlock() = GetWallSideParallelMidLine(dwall1, True)
			If Not obj1s Is Nothing Then
				For Each obj1 As GraphicsBlock In obj1s
					Dim dist As Double = Math.Abs(GetTwoObjDist(radomGraphy, obj1))
					If dist < dist1 Then
						If GetCrossPartLen(radomGraphy, obj1) > 0 Then
							midLine = obj1
							dist1 = dist
							dWall = dwall1
						End If
					End If
				Next
			End If
			If Not dWall Is Nothing Then Exit For
		Next

		If dWall Is Nothing Then Return radomGraphy
		Dim spt As New PointDouble

		midLine.GetBegEndPoint(spt, New PointDouble)
		Return LayerObjectClass.GetMoveObj(radomGraphy, dist1, spt)
	End Function

	''' <summary>
	''' 获取x-s的ply值
	''' </summary>
	Protected Sub GetXsPly(ByVal countItem As String, ByRef calcResult As CalcResult, ByRef calcItemResult As CalcResult,
					   ByRef colQDValue As Collection, ByRef colItemValue As Collection, ByVal characteristic As String)
		' Reads the XsPly parameter of curEle as lines of key-value text. For each configured key
		' in the paired collections, it divides the difference from the colTValueT value by the
		' colQDValueT value. Each nonzero result adds a copy of the result, with remark and
		' characteristic text, to colItemValue or colQDValue.
		Dim colSValueT As Collection = Nothing, colTValueT As Collection = Nothing, colQDValueT As Collection = Nothing
		Dim colItemSValueT As Collection = Nothing, colItemTValueT As Collection = Nothing, colItemQDValueT As Collection = Nothing
		' GetItemAddValue fills the three label groups. In each collection, odd items hold the key
		' matched against the parameter text, and the following even item holds the key used when
		' adding the result.
		GetItemAddValue(MemoryProperDataClass.curType, countItem, "屋内引上", colSValueT, colItemSValueT)
		GetItemAddValue(MemoryProperDataClass.curType, countItem, "屋内留尺", colTValueT, colItemTValueT)
		GetItemAddValue(MemoryProperDataClass.curType, countItem, "屋内取费", colQDValueT, colItemQDValueT)

		' GetParameters returns every parameter with that name, and the first one giving non-empty
		' text is used.
		Dim params As List(Of Parameter) = CType(curEle.GetParameters("XsPly"), List(Of Parameter))
		If Not params Is Nothing AndAlso params.Count <> 0 Then
			Dim str As String = ""
			For Each pEle As Parameter In params
				' Double parameters give their formatted text through AsValueString. A read that
				' throws is ignored, leaving str as it was.
				Try
					Select Case pEle.StorageType
						Case StorageType.Integer : str = pEle.AsInteger
						Case StorageType.String : str = pEle.AsString
						Case StorageType.Double : str = pEle.AsValueString
						Case StorageType.None
						Case Else : str = ""
					End Select
				Catch ex As Exception

				End Try

				If Not str = "" Then Exit For
			Next

			If Not str Is Nothing AndAlso Not str = "" Then
				Dim dics As New Dictionary(Of String, Double)
				' Each line separated by a carriage return is split on '-'. The key is the text
				' before the first dash, and the value comes from GetValue on the text after it.
				' Lines without a dash are skipped, and anything after a second dash is ignored. A
				' repeated key makes Dictionary.Add throw, which is not caught here.
				For Each item As String In str.Split(CChar(vbCr))
					Dim listC As String() = item.Split(CChar("-"))
					If Not listC(0) = item Then
						Dim addValue As Double = GetValue(listC(1).Replace("减少" & Chr(&HD), "").Replace("增加" & Chr(&HD), ""))
						Dim key1 As String = listC(0).Replace("减少" & Chr(&HD), "").Replace("增加" & Chr(&HD), "")
						dics.Add(key1, addValue)
					End If
				Next

				Dim val1 As New Collection
				If Not colSValueT.Count = 0 Then
					For i As Integer = 1 To colSValueT.Count Step 2
						If dics.ContainsKey(colSValueT.Item(i)) Then
							' Example: a parameter value of 240 for key S, a set value of 200 and
							' a divisor of 20 give (240 - 200) / 20 = 2, so the remark reports 2
							' and the result is added under colSValueT(i+1).
							Dim changeValue As String = ((dics(colSValueT.Item(i)) - CDbl(colTValueT.Item(i))) / CDbl(colQDValueT.Item(i))).ToString
							If Not CDbl(changeValue) = 0 Then
								calcResult.remark = "屋内设定厚度" & changeValue & "发生变化"
								calcResult.characteristic = characteristic & "实际屋内厚度减" & changeValue & "个定额厚度"
								' A Collection key that is already present makes Add throw, so
								' each even-position key can be used once per collection.
								colItemValue.Add(calcResult.Copy, colSValueT(i + 1))
							End If
						End If
					Next
				End If

				If Not colItemSValueT.Count = 0 Then
					For i As Integer = 1 To colItemSValueT.Count Step 2
						If dics.ContainsKey(colItemSValueT.Item(i)) Then
							' Same calculation for the item-level collections, adding to
							' colQDValue.
							Dim changeValue As String = ((dics(colItemSValueT.Item(i)) - CDbl(colItemTValueT.Item(i))) / CDbl(colItemQDValueT.Item(i))).ToString
							If Not CDbl(changeValue) = 0 Then
								calcItemResult.remark = "屋内设定厚度" & changeValue & "发生变化"
								calcItemResult.characteristic = characteristic & "实际屋内厚度减" & changeValue & "个定额厚度"
								colQDValue.Add(calcItemResult.Copy, colItemSValueT.Item(i + 1))
							End If
						End If
					Next
				End If
			End If
		End If
	End Sub

End Class
