' Gathers, for one girder, the nearby elements whose geometry matters when its areas are computed:
' shaped columns, bricks, wall piers, poles, walls, end girders, boards and full-height members.
' The girder-based routines read the girder's absolute top and bottom heights through ElevationLib
' and drop candidates for which IsCross returns False on those heights. Some also require a plan
' overlap with the girder's area graphic from ConstructGirderAreaObj. Results are
' CptLib.OverObjClass entries carrying a plan graphic, the element id and heights in millimetres,
' converted from Revit's internal feet with the factor 304.8. The routines depend on the shared
' m_doc and m_app members, and isCalcPolygon also uses the GriderMidLine and isSlope members.
Imports System.Math
Imports Autodesk.Revit.DB
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports BaseControlLib
Imports CadLib
Partial Public Class GriderClass
	Inherits BaseGraphy

#Region "Variable"
#End Region

#Region "Method"

#Region "临时结构 MidleLineArea"
	''' <summary>
	''' 临时方案
	''' </summary>
	''' <param name="girder"></param>
	''' <param name="colCrossPole"></param>
	''' <param name="colEndGirder"></param>
	''' <param name="colCrossTwall"></param>
	''' <param name="colCrossYZL"></param>
	''' <param name="colCrossYZQ"></param>
	''' <param name="colCrossYZB"></param>
	''' <param name="colCrossYZZ"></param>
	''' <returns></returns>
	''' <remarks>处理支座、暗柱、构造柱、P3、异形柱、丁砖、顺砖、墙垛、相交的端头就近的梁</remarks>
	Private Function GetGirderDTPoleWallGirderAreaParam(ByVal girder As Element, ByVal colCrossPole As Collection,
														ByVal colEndGirder As Collection, ByVal colCrossTwall As Collection,
														ByVal colCrossYZL As Collection, ByVal colCrossYZQ As Collection,
														ByVal colCrossYZB As Collection, ByVal colCrossYZZ As Collection) As Collection

		' Nothing is returned only when all seven inputs are null or empty. Otherwise a Collection
		' is returned, and it can be empty if no candidate passes the filters.
		If (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso
				(colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0) AndAlso
				(colEndGirder Is Nothing OrElse colEndGirder.Count = 0) AndAlso
				(colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0) AndAlso
				(colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0) AndAlso
				(colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0) AndAlso
				(colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0) Then
			Return Nothing
		End If
		Dim resultDTPoleWall As Collection = Nothing
		Dim girderHeight As Double = 0
		Call ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girder, 0, girderHeight, m_app)
		Dim curGirderBottomLine As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girder)
		' This plan area of the girder is the reference for the overlap tests on poles, walls and
		' end girders. The shaped-column, brick and wall-pier loops filter by height only.
		Dim girderArea As GraphicsBlock = ConstructGirderAreaObj(girder)
		'梁的标高
		Dim girderDownHeight As Double = 0, girderUpHeight As Double = 0
		' This call fills up then down, so girderUpHeight and girderDownHeight feed every IsCross
		' call below in that order.
		Call ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderUpHeight, girderDownHeight)
		resultDTPoleWall = New Collection
		'异形柱
		If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count > 0 Then
			For Each cIterator As Element In colCrossYZZ
				Dim curSolid As Solid = GetYZZSolid(cIterator)
				If curSolid Is Nothing Then Continue For
				Dim box As BoundingBoxXYZ = curSolid.GetBoundingBox()
				' The bounding box is local to its transform, so the origin's Z is added to get
				' model height before converting feet to millimetres. For example, Max.Z 1.0 plus
				' origin Z 2.0 gives 3.0 ft × 304.8 = 914.4, which CInt rounds to 914.
				Dim dUpHeight As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
				Dim dDownHeight As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), dUpHeight, dDownHeight, 0) Then Continue For
				' The plan graphic stored for this element is the lowest bottom face of its solid.
				' Solids without such a face are skipped.
				Dim curFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(curSolid)
				If curFace Is Nothing Then Continue For
				Dim objres As New CptLib.OverObjClass
				objres.obj = curFace
				objres.upHeight = dUpHeight
				objres.downHeight = dDownHeight
				objres.id = cIterator.Id.IntegerValue
				resultDTPoleWall.Add(objres)
			Next
		End If
		'丁砖
		If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
			For Each cIterator As Element In colCrossYZL
				Dim curSolid As Solid = GetYZLSolid(cIterator)
				If curSolid Is Nothing Then Continue For
				Dim box As BoundingBoxXYZ = curSolid.GetBoundingBox()
				Dim dUpHeight As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
				Dim dDownHeight As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), dUpHeight, dDownHeight, 0) Then Continue For
				Dim curFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(curSolid)
				If curFace Is Nothing Then Continue For
				Dim objres As New CptLib.OverObjClass
				objres.obj = curFace
				objres.upHeight = dUpHeight
				objres.downHeight = dDownHeight
				objres.id = cIterator.Id.IntegerValue
				resultDTPoleWall.Add(objres)
			Next
		End If
		'顺砖
		If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count > 0 Then
			For Each cIterator As Element In colCrossYZB
				Dim curSolid As Solid = GetYZBSolid(cIterator)
				If curSolid Is Nothing Then Continue For
				Dim box As BoundingBoxXYZ = curSolid.GetBoundingBox()
				Dim dUpHeight As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
				Dim dDownHeight As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), dUpHeight, dDownHeight, 0) Then Continue For
				Dim curFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(curSolid)
				If curFace Is Nothing Then Continue For
				Dim objres As New CptLib.OverObjClass
				objres.obj = curFace
				objres.upHeight = dUpHeight
				objres.downHeight = dDownHeight
				objres.id = cIterator.Id.IntegerValue
				resultDTPoleWall.Add(objres)
			Next
		End If
		'墙垛
		If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
			For Each cIterator As Element In colCrossYZQ
				Dim curSolid As Solid = GetYZQSolid(cIterator)
				If curSolid Is Nothing Then Continue For
				Dim box As BoundingBoxXYZ = curSolid.GetBoundingBox()
				Dim dUpHeight As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
				Dim dDownHeight As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), dUpHeight, dDownHeight, 0) Then Continue For
				Dim curFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(curSolid)
				If curFace Is Nothing Then Continue For
				Dim objres As New CptLib.OverObjClass
				objres.obj = curFace
				objres.upHeight = dUpHeight
				objres.downHeight = dDownHeight
				objres.id = cIterator.Id.IntegerValue
				resultDTPoleWall.Add(objres)
			Next
		End If
		' This is a second pass over the same wall piers using the solid from GetYZQBWSolid. A
		' pier can therefore add two entries, one from each solid, sharing the same id.
		If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
			For Each cIterator As Element In colCrossYZQ
				Dim curSolid As Solid = GetYZQBWSolid(cIterator)
				If curSolid Is Nothing Then Continue For
				Dim box As BoundingBoxXYZ = curSolid.GetBoundingBox()
				Dim dUpHeight As Integer = CInt((box.Max.Z + box.Transform.Origin.Z) * 304.8)
				Dim dDownHeight As Integer = CInt((box.Min.Z + box.Transform.Origin.Z) * 304.8)
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), dUpHeight, dDownHeight, 0) Then Continue For
				Dim curFace As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(curSolid)
				If curFace Is Nothing Then Continue For
				Dim objres As New CptLib.OverObjClass
				objres.obj = curFace
				objres.upHeight = dUpHeight
				objres.downHeight = dDownHeight
				objres.id = cIterator.Id.IntegerValue
				resultDTPoleWall.Add(objres)
			Next
		End If
		'柱
		If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
			For Each cIterator As Element In colCrossPole
				Dim dPoleUpHeight As Double = 0.0, dPoleDownHeight As Double = 0.0
				Call ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, cIterator, dPoleUpHeight, dPoleDownHeight)
				' Pole heights come back as Double and are truncated to Integer by CInt. The same
				' whole-millimetre values go to IsCross and are stored on the entry.
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), CInt(dPoleUpHeight), CInt(dPoleDownHeight), 0) Then Continue For
				Dim curPoleMidLineObj As GraphicsBlock = Nothing
				Call ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, cIterator, curPoleMidLineObj)
				If curPoleMidLineObj Is Nothing Then Continue For

				' A pole that crosses in height is added only if its area graphic overlaps the
				' girder's plan area.
				If OverlayClass.IsOverGraphy(girderArea, curPoleMidLineObj) Then
					Dim poleObjRES As New CptLib.OverObjClass
					poleObjRES.obj = curPoleMidLineObj
					poleObjRES.id = cIterator.Id.IntegerValue
					poleObjRES.upHeight = CInt(dPoleUpHeight)
					poleObjRES.downHeight = CInt(dPoleDownHeight)
					resultDTPoleWall.Add(poleObjRES)
				End If
			Next
		End If
		If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count > 0 Then
			For Each cIterator As Element In colCrossTwall
				Dim wallUpHeight As Double = 0.0, wallDownHeight As Double = 0.0
				' Walls use their own absolute height lookup. As with poles, they must pass both
				' the height test and the plan overlap with girderArea.
				Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, cIterator, wallUpHeight, wallDownHeight)
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), CInt(wallUpHeight), CInt(wallDownHeight), 0) Then Continue For
				Dim wallMidObj As GraphicsBlock = GetWallGraphy(cIterator)
				If GetWallMidlineObj(cIterator) Is Nothing OrElse wallMidObj Is Nothing Then Continue For
				Call MemoryProperDataClass.GetWallPlyByType(m_doc, cIterator)
				If OverlayClass.IsOverGraphy(girderArea, wallMidObj) Then
					Dim objRes As New CptLib.OverObjClass
					objRes.obj = wallMidObj
					objRes.id = cIterator.Id.IntegerValue
					objRes.upHeight = CInt(wallUpHeight)
					objRes.downHeight = CInt(wallDownHeight)
					resultDTPoleWall.Add(objRes)
				End If

			Next
		End If
		' Girders touching this girder's ends are compared area to area, with
		' ConstructGirderAreaObj building both sides of the overlap test.
		If colEndGirder IsNot Nothing AndAlso colEndGirder.Count > 0 Then
			For Each cIterator As Element In colEndGirder
				Dim crossUpHeight As Double = 0.0, crossDownHeight As Double = 0.0
				ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, cIterator, crossDownHeight, crossUpHeight)
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), CInt(crossUpHeight), CInt(crossDownHeight), 0) Then Continue For
				Dim girderMidObj As GraphicsBlock = ConstructGirderAreaObj(cIterator)
				If girderMidObj Is Nothing Then Continue For
				If OverlayClass.IsOverGraphy(girderArea, girderMidObj) Then
					Dim girderObjRes As New CptLib.OverObjClass
					girderObjRes.obj = girderMidObj
					girderObjRes.id = cIterator.Id.IntegerValue
					girderObjRes.upHeight = CInt(crossUpHeight)
					girderObjRes.downHeight = CInt(crossDownHeight)
					resultDTPoleWall.Add(girderObjRes)
				End If
			Next
		End If
		' Entries appear in group order: shaped columns, bricks, both wall-pier passes, poles,
		' walls and then end girders. Within each group they follow the input order.
		Return resultDTPoleWall
	End Function
#End Region

#Region "获取梁的板的最大厚度"
	''' <summary>
	''' 获取梁的相交板中最大厚度
	''' </summary>
	''' <param name="girder">梁信息</param>
	''' <param name="girderAreaGraphy">梁截面几何信息</param>
	''' <param name="colCrossFloor">相交板集合</param>
	''' <param name="avgBoardDownHeight">板底平均高度</param>
	''' <returns>板厚</returns>
	''' <remarks></remarks>
	Private Function GetGirderThickestBoard(ByVal girder As Element, ByVal xs As Double,
											ByVal girderAreaGraphy As GraphicsBlock, ByVal colCrossFloor As Collection,
											ByRef avgBoardDownHeight As Double) As Double
		' When there are no boards, 0 is returned and avgBoardDownHeight is left as the caller
		' passed it.
		If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then Return 0
		Dim girderDownHeight As Double = 0, girderUpHeight As Double = 0
		Call ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderUpHeight, girderDownHeight)
		Dim midsolibBoardthickest As Double = 0.0
		Dim dCurrentply As Double = 0
		' insertCount counts only boards that pass the height, bottom-area and overlap checks. It
		' is the divisor for the average bottom height.
		Dim insertCount As Integer = 0 '求平均底标高
		Dim boardBottomObj As GraphicsBlock = Nothing
		If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
			For Each cIterator As Element In colCrossFloor
				Dim boardUpHeight As Double = 0.0, boardDownHeight As Double = 0.0
				Call ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, cIterator, boardUpHeight, boardDownHeight)
				If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), CInt(boardUpHeight), CInt(boardDownHeight), dCurrentply) Then Continue For
				boardBottomObj = GetBoardBottomAreaObj(cIterator)
				If boardBottomObj Is Nothing Then Continue For
				' Boards are overlap-tested with IsOverGraphy1 against the passed
				' girderAreaGraphy, not against an area rebuilt from the girder.
				If Not OverlayClass.IsOverGraphy1(girderAreaGraphy, boardBottomObj) Then Continue For
				Dim dBoardWidth As Double = BoardClass.GetBoardXS(m_doc, m_app, cIterator, False)
				Dim boardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, cIterator)

				If boardPly <> 0 AndAlso dCurrentply > boardPly Then
					dCurrentply = boardPly
				End If
				Dim dValue As Double = 0
				' A board coefficient of 1 (within 1e-5) uses the board's own bottom height.
				' Otherwise the value is the midpoint of the class's downheight and UpHeight,
				' minus half of ply divided by the coefficient. For example, 3000 and 3600 give
				' 3300, and a ply of 120 with coefficient 2 gives 3300 − 30 = 3270.
				If Abs(dBoardWidth - 1) < 0.00001 Then
					dValue = boardDownHeight
				Else
					dValue = (downheight + UpHeight) / 2 - boardPly / dBoardWidth / 2
				End If
				insertCount += 1
				' The sum is added onto whatever value the caller supplied through the ByRef
				' argument, because it is not reset here.
				avgBoardDownHeight += dValue
				' The returned thickness is the largest dCurrentply seen across the boards that
				' pass the checks.
				midsolibBoardthickest = Max(midsolibBoardthickest, dCurrentply)
			Next
		End If
		' The non-zero count converts to True, so the division runs only when at least one board
		' was counted. For example, bottoms of 2880 and 2900 sum to 5780, and dividing by 2 gives
		' 2890.
		If insertCount Then avgBoardDownHeight /= insertCount
		Return midsolibBoardthickest
	End Function
#End Region

#Region "获取相交端头墙及墙里面的构件"
	''' <summary>
	''' Finds walls crossing the girder in height and plan, then, for each such wall, the other
	''' crossing walls whose centre lines share an endpoint with it. Nothing is returned unless at
	''' least two walls cross the girder.
	''' </summary>
	Public Function GetGirderEndCrossWall(ByVal girder As Element, ByVal colCrossTwall As Collection) As Collection
		If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then Return Nothing
		Dim girderDownHeight As Double = 0, girderUpHeight As Double = 0
		Call ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderUpHeight, girderDownHeight)
		Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(girder)
		Dim colEndCrossPole As Collection = New Collection
		For Each cIterator As Element In colCrossTwall
			Dim wallUpHeight As Double = 0.0, wallDownHeight As Double = 0.0
			Call ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, cIterator, wallUpHeight, wallDownHeight)
			If Not IsCross(CInt(girderDownHeight), CInt(girderUpHeight), CInt(wallUpHeight), CInt(wallDownHeight), 0) Then Continue For
			Dim wallMidObj As GraphicsBlock = GetWallGraphy(cIterator)
			' The wall graphic is the first argument here, the reverse of the order used in
			' GetGirderDTPoleWallGirderAreaParam.
			If OverlayClass.IsOverGraphy(wallMidObj, girderAreaObj) Then
				colEndCrossPole.Add(cIterator)
			End If
		Next
		' With a single crossing wall there are no pairs to compare, so Nothing is returned
		' instead of an empty Collection.
		If colEndCrossPole.Count <= 1 Then Return Nothing
		'一头两面墙相交，获取墙相交的柱。
		Dim resColWall As Collection = New Collection
		For Each cWall As Element In colEndCrossPole
			Dim wallMidLineObj As GraphicsBlock = Nothing
			wallMidLineObj = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, cWall)
			If wallMidLineObj Is Nothing Then Continue For
			Dim wallAreaBegPoint As PointDouble = Nothing, wallAreaEndPoint As PointDouble = Nothing
			wallMidLineObj.GetBegEndPoint(wallAreaBegPoint, wallAreaEndPoint)
			Dim curWallPoleRes As New Collection
			'得到相交线段端点数据信息。
			For Each cPole As Element In colEndCrossPole
				' Ids are compared so that a wall is not matched against itself in this inner loop
				' over the same collection.
				If cPole.Id.IntegerValue <> cWall.Id.IntegerValue Then
					Dim poleMidLine As GraphicsBlock = Nothing
					poleMidLine = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, cPole)
					If poleMidLine Is Nothing Then Continue For
					Dim endPoint As PointDouble = Nothing
					endPoint = New PointDouble
					Dim firstPoint As PointDouble = Nothing
					firstPoint = New PointDouble
					poleMidLine.GetBegEndPoint(firstPoint, endPoint)
					' A neighbour counts when any of the four endpoint pairings match under
					' IsSamePoint. This covers walls meeting end to end in either direction.
					If ComponentMath.IsSamePoint(wallAreaBegPoint, firstPoint) OrElse ComponentMath.IsSamePoint(wallAreaBegPoint, endPoint) OrElse ComponentMath.IsSamePoint(wallAreaEndPoint, firstPoint) OrElse ComponentMath.IsSamePoint(wallAreaEndPoint, endPoint) Then
						curWallPoleRes.Add(cPole)
					End If
				End If
			Next
			If curWallPoleRes.Count <= 0 Then Continue For
			' Each wall with at least one neighbour is stored as a sub-collection of those
			' neighbours, keyed by its id converted to a string. Walls without neighbours are
			' omitted, so the result can be empty.
			resColWall.Add(curWallPoleRes, cWall.Id.IntegerValue)
		Next
		Return resColWall
	End Function

#End Region

#Region "求梁宽方向偏移值与梁遮挡的墙宽度成比例"
	''' <summary>
	''' Returns True at once when the girder's own coefficient differs from 1. Otherwise it returns
	''' True only if a height-crossing girder has a location coefficient other than 1.
	''' </summary>
	Private Function isCalcPolygon(ByVal curEle As Element, ByVal xs As Double, ByVal colCrossGirder As Collection) As Boolean
		'当截面梁宽方向偏移值不等于1的时候需要计算
		If Abs(xs - 1) > 0.00001 Then Return True
		' isSlope is reset only on the path where xs equals 1, because the early return above
		' leaves it unchanged.
		isSlope = False
		Dim isCalc As Boolean = False
		Dim dUpHeight As Integer = 0
		Dim dDownHeight As Integer = 0
		Call ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curEle, dDownHeight, dUpHeight)
		Dim girderGraphy As GraphicsBlock = GriderMidLine
		Dim girderAreaGraphy As GraphicsBlock = ConstructGirderAreaObj(curEle)
		Dim curBegPoint As New PointDouble
		Dim curEndPoint As New PointDouble
		girderGraphy.GetBegEndPoint(curBegPoint, curEndPoint)
		If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return isCalc
		For Each cIterator As Element In colCrossGirder
			Dim crossBeamUpHeight As Integer = 0
			Dim crossBeamDownHeight As Integer = 0
			Call ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, cIterator, crossBeamDownHeight, crossBeamUpHeight)
			Dim dBboatDeta As Double = 0
			If Not IsCross(dUpHeight, dDownHeight, crossBeamUpHeight, crossBeamDownHeight, dBboatDeta) Then Continue For
			Dim girderLocateGraphy As GraphicsBlock = GirderBase.ConstructGirderLocationGraphy(m_doc, m_app, cIterator)
			If girderLocateGraphy Is Nothing Then Continue For
			' Crossing girders whose own coefficient is 1 (within 1e-5) do not trigger the
			' calculation.
			If Abs(GetGirderXS(girderLocateGraphy, cIterator) - 1) < 0.00001 Then Continue For
			Call Intersect.IsSolidIntersect(curEle, cIterator)
			isCalc = True
			' The first qualifying crossing girder is enough, so the loop stops there.
			Exit For
		Next
		Return isCalc
	End Function
#End Region

#Region "通条通高构件"
	''' <summary>
	''' Each element's solids are merged, and every upward-facing planar face becomes an entry. That
	''' entry holds the face's outline, its holes, the face height as the top and the union's lowest
	''' point as the bottom.
	''' </summary>
	Private Function GetTYTGParam(ByVal colCrossTYTG As Collection) As Collection
		' Nothing here means there are no full-height members. An input that yields no faces gives
		' an empty Collection instead.
		If colCrossTYTG Is Nothing OrElse colCrossTYTG.Count = 0 Then Return Nothing '设置为nothing就是没有通条通高
		Dim resultRes As New Collection
		For Each eitr As Element In colCrossTYTG
			Dim solidArr() As Solid = CalcGeometry3D.GetSolids(eitr, False, ViewDetailLevel.Fine)
			' An element with no solids is skipped; entries gathered for the other elements are
			' kept.
			If solidArr Is Nothing OrElse solidArr.Length = 0 Then Continue For
			' Merging the solids first means faces are read from a single combined body rather
			' than from each separate solid.
			Dim resolid As Solid = Intersect.GetUnionSolid(solidArr)
			Dim box As BoundingBoxXYZ = resolid.GetBoundingBox()
			Dim downheights As Double = (box.Min.Z + box.Transform.Origin.Z) * 304.8
			For Each iface As Face In resolid.Faces
				If TypeOf iface Is PlanarFace Then
					' A planar face has a constant normal, so sampling at UV (0.5, 0.5) is enough.
					' A normal Z within 0.1 of 1 selects faces pointing up.
					If Math.Abs(iface.ComputeNormal(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z - 1) < 0.1 Then
						Dim resObj As GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(iface)
						If resObj Is Nothing Then Continue For
						Dim objres As New CptLib.OverObjClass
						objres.id = eitr.Id.IntegerValue
						objres.obj = resObj.areaObj
						objres.holes = resObj.holeObjs
						' The face origin's Z in feet times 304.8 gives the top in millimetres. An
						' element with several upward faces yields one entry per face, each with
						' its own top.
						objres.upHeight = CInt(CType(iface, PlanarFace).Origin.Z * 304.8)
						objres.downHeight = CInt(downheights)
						resultRes.Add(objres)
					End If
				End If
			Next
		Next
		Return resultRes
	End Function
#End Region

#End Region
End Class
