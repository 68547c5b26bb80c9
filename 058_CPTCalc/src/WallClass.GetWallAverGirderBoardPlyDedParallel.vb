' Works out, for a Revit wall, how much floor and girder height must be deducted from it, as an
' average over the wall's plan footprint. GetLevelAreaGraphy gathers plan footprints with
' elevation bands and priorities for crossing girders, GirderInfo girders, floors, floor openings
' and pole-wall entries. The two GetWallAverGirderBoardPlyByEntity overloads group those
' footprints by elevation and clip each group against the wall. They then add area × overlap
' height per element class, and a second pass subtracts floor openings. The total is divided by
' the footprint left after excluding non-deducted overlaps, and a formula text and the checked ids
' are returned through ByRef arguments.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib


Partial Public Class WallClass
	Inherits BaoWenDecorateBase

	''' <summary>
	''' Returns an OverObjClass (footprint, up/down elevation, element id, priority) for each
	''' crossing element whose footprint overlaps areaGraphy. Priority is 1 for pole-wall entries, 2
	''' for Revit girders, 3 for GirderInfo girders and 4 for floors. Openings of overlapping floors
	''' go into colFloorHoleLevelGraphy instead, so they can be subtracted separately.
	''' </summary>
	Private Overloads Function GetLevelAreaGraphy(ByVal wall As Element, ByVal isContainVerticalGirder As Boolean, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As Collection, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossFloor As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection
		Dim col As Collection
		Dim colAllAreaGraphy As Collection = New Collection
		' When all three crossing collections are empty, the jump skips everything, including the
		' pole-wall copies. colFloorHoleLevelGraphy is then left as passed in rather than set to
		' an empty collection.
		If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
			If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
				If colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0 Then GoTo SkipExit
			End If
		End If
		colFloorHoleLevelGraphy = New Collection
		Dim wallUpHeight As Double = 0
		Dim wallDownHeight As Double = 0
		MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
		Dim wallLineObj As GraphicsBlock = BaseGraphy.GetWallMidlineObj(wall)
		Dim wallAreaGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
		Dim wallWidth As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
		If wallWidth = 0 Then
			Try
				' This fallback runs when the type lookup gives 0. Revit reports Width in feet,
				' and × 304.8 converts it to millimetres, the unit of every height here; a
				' non-Wall element keeps 0.
				wallWidth = CType(wall, Autodesk.Revit.DB.Wall).Width * 304.8
			Catch ex As Exception

			End Try
		End If
		' Returning here leaves colFloorHoleLevelGraphy as the empty collection created above.
		If wallLineObj Is Nothing OrElse wallAreaGraphy Is Nothing Then Return colAllAreaGraphy
		Dim bIsTWall As Boolean = IsTWall(wall)
		Dim gider As New GriderClass
		If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
			For Each gi As Element In colCrossGirder
				Dim up As Integer = 0
				Dim down As Integer = 0
				Dim girderLine As GraphicsBlock = GriderClass.GetGirderLine(gi)
				girderLine = gider.GetExtendGirderLocation(girderLine, gi, colCrossGirder)
				If girderLine Is Nothing Then Continue For
				' A coefficient of 1 means a flat girder, whose absolute elevations are read
				' directly. Otherwise the band is rebuilt from the bounding-box midpoint ± half
				' the section height, then shifted so its top meets the wall top. Example: a box
				' of 2700–3300 with h = 600 gives 2700–3300; with a wall top of 3000, dH = −300
				' and the band becomes 2400–3000.
				If Math.Abs(GriderClass.GetGirderXS(girderLine, gi) - 1) < 0.0001 Then
					MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, gi, down, up)
				Else
					Dim bbox As BoundingBoxXYZ = gi.get_BoundingBox(m_doc.GetElement(gi.OwnerViewId))
					Dim girderUpHeight As Double = bbox.Max.Z * 304.8
					Dim girderDownHeight As Double = bbox.Min.Z * 304.8
					Dim mid As Double = (girderUpHeight + girderDownHeight) / 2
					Dim h As Integer = 0
					MemoryProperDataClass.GetGriderHeight(m_doc, gi, h, 0, m_app)
					' up and down are Integer, so these Double results are rounded on assignment.
					up = mid + h / 2
					down = mid - h / 2
					Dim dH As Double = wallUpHeight - up
					up = up + dH
					down = down + dH
				End If
				' Heights are compared as whole millimetres; a girder whose band does not cross
				' the wall's band is ignored.
				Dim h1 As Integer = CInt(wallUpHeight)
				Dim h2 As Integer = CInt(wallDownHeight)
				If IsCross(h1, h2, up, down) Then
					' On a T wall, only polyline girders parallel to the wall midline are kept,
					' and of those, any that BaseGraphy.IsAnGirder flags against the wall width
					' are dropped. Non-polyline girders pass straight through.
					If bIsTWall Then '处理T型墙
						If TypeOf girderLine Is PolyLineBlock Then
							If Not LayerObjectClass.IsParallelObj(wallLineObj, girderLine) Then Continue For
							Dim height As Double = 0
							MemoryProperDataClass.GetGriderHeight(m_doc, gi, 0, height, Nothing)
							If BaseGraphy.IsAnGirder(wallLineObj, CInt(wallWidth), girderLine, CInt(height)) Then
								Continue For
							End If
						End If
					Else
						' On other walls, a polyline girder not parallel to the midline is kept
						' only when isContainVerticalGirder is set.
						If TypeOf girderLine Is PolyLineBlock AndAlso Not isContainVerticalGirder AndAlso Not LayerObjectClass.IsParallelObj(wallLineObj, girderLine) Then
							Continue For '跳过交界处不平行的梁
						End If
					End If
					Dim width As Integer = 0
					Dim uheight As Integer = 0
					MemoryProperDataClass.GetGriderHeight(m_doc, gi, uheight, width, m_app)
					Dim girderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(gi)
					' Only footprints overlapping the wall's plan area are recorded, with the
					' possibly shifted band computed above.
					If girderAreaObj IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, girderAreaObj) Then
						Dim OverObj As OverObjClass = New OverObjClass
						OverObj.obj = girderAreaObj : OverObj.upHeight = up : OverObj.downHeight = down : OverObj.id = gi.Id.IntegerValue
						OverObj.priority = 2
						colAllAreaGraphy.Add(OverObj)
					End If
				End If
			Next
		End If
		If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
			For Each gi In colCrossRFQGirder
				' GirderInfo entries already carry their band, centre line and footprint, so no
				' Revit lookups are needed; non-rectangular ones are ignored.
				If gi.IsRect = False Then Continue For
				Dim up As Integer = CInt(gi.upHeight)
				Dim down As Integer = CInt(gi.downHeight)
				Dim girderLine As GraphicsBlock = gi.lineObj
				If girderLine Is Nothing Then Continue For
				Dim h1 As Integer = CInt(wallUpHeight)
				Dim h2 As Integer = CInt(wallDownHeight)
				If IsCross(h1, h2, up, down) = False Then Continue For
				' This follows the T-wall rule used for Revit girders, but the parallel test
				' applies to any line type and the width comes from GirderInfo.
				If bIsTWall Then '处理T型墙
					If Not LayerObjectClass.IsParallelObj(wallLineObj, girderLine) Then Continue For
					If BaseGraphy.IsAnGirder(wallLineObj, CInt(wallWidth), girderLine, CInt(gi.width)) Then
						Continue For
					End If
				Else
					If TypeOf girderLine Is PolyLineBlock AndAlso Not isContainVerticalGirder AndAlso Not LayerObjectClass.IsParallelObj(wallLineObj, girderLine) Then
						Continue For '跳过交界处不平行的梁
					End If
				End If
				Dim girderAreaObj As GraphicsBlock = gi.areaObj
				If girderAreaObj IsNot Nothing Then
					If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, girderAreaObj) Then
						Dim OverObj As OverObjClass = New OverObjClass
						OverObj.obj = girderAreaObj : OverObj.upHeight = up : OverObj.downHeight = down : OverObj.id = gi.id
						OverObj.priority = 3
						colAllAreaGraphy.Add(OverObj)
					End If
				End If
			Next
		End If
		If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
			For Each boardElement As Element In colCrossFloor
				' Family-instance floors are taken as flat (coefficient 1) without asking
				' BoardClass.
				Dim boardXs As Double = 1
				If Not TypeOf boardElement Is FamilyInstance Then
					boardXs = BoardClass.GetBoardXS(boardElement.Document, m_app, boardElement, False)
				End If
				' When the wall itself is sloped (xs not 1), flat boards are skipped; sloped
				' boards are kept for any wall.
				If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(boardXs - 1) < 0.0001 Then Continue For
				Dim upHeight As Integer = 0 : Dim downHeight As Integer = 0
				If Math.Abs(boardXs - 1) < 0.0001 Then
					MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, boardElement, upHeight, downHeight)
				Else
					Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, boardElement)
					Dim bbox As BoundingBoxXYZ = boardElement.get_BoundingBox(m_doc.GetElement(boardElement.OwnerViewId))
					Dim slabUpHeight As Double = bbox.Max.Z * 304.8
					Dim slabDownHeight As Double = bbox.Min.Z * 304.8
					If ply = 0 Then
						upHeight = slabUpHeight : downHeight = slabDownHeight
					Else
						' For a sloped board, the band is centred in the bounding box with the
						' type thickness. For example, a box of 2800–3400 with ply 120 gives up
						' 3160 and down 3040. With no thickness, the full box is used.
						upHeight = (slabUpHeight + slabDownHeight + ply) / 2 : downHeight = (slabUpHeight + slabDownHeight - ply) / 2
					End If
				End If

				Dim h1 As Integer = CInt(wallUpHeight)
				Dim h2 As Integer = CInt(wallDownHeight)
				If BaseGraphy.IsCross(h1, h2, upHeight, downHeight) = False Then Continue For
				Dim areaLayerObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(boardElement)
				If areaLayerObj IsNot Nothing Then
					If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaLayerObj) Then
						Dim OverObj As OverObjClass = New OverObjClass
						OverObj.obj = areaLayerObj : OverObj.upHeight = upHeight : OverObj.downHeight = downHeight : OverObj.id = boardElement.Id.IntegerValue
						OverObj.priority = 4
						colAllAreaGraphy.Add(OverObj)
						' Openings are collected only for boards whose bottom face overlaps the
						' wall, and each overlapping opening inherits the board's band, id and
						' priority.
						col = gider.GetHoleObj(m_doc, m_app, boardElement)
						If col IsNot Nothing AndAlso col.Count > 0 Then
							For Each areaLayerObj In col
								If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaLayerObj) Then
									Dim obj2 As OverObjClass = New OverObjClass
									obj2.obj = areaLayerObj : obj2.upHeight = upHeight : obj2.downHeight = downHeight : obj2.id = boardElement.Id.IntegerValue
									obj2.priority = 4
									colFloorHoleLevelGraphy.Add(obj2)
								End If
							Next
						End If
					End If
				End If
			Next
		End If
		' Pole-wall entries are copied rather than added directly, so setting priority 1 leaves
		' the caller's objects unchanged.
		If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
			For Each ov As OverObjClass In poleWallGirderAreaParam
				Dim ov2 As New OverObjClass
				ov2.obj = ov.obj : ov2.upHeight = ov.upHeight : ov2.downHeight = ov.downHeight
				ov2.id = ov.id : ov2.priority = 1
				colAllAreaGraphy.Add(ov2)
			Next
		End If
SkipExit:
		Return colAllAreaGraphy
	End Function

	''' <summary>
	''' Averages the deducted floor and girder height over the wall footprint. With isUltra, the
	''' wall bottom is first raised by CGCondition, and a wall no taller than CGCondition returns 0.
	''' rfqGirderVol is added to, not reset, and col3DCheckId must already exist because ids are
	''' added to it.
	''' </summary>
	Public Function GetWallAverGirderBoardPlyByEntity(ByVal wall As Element, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedUnparallel As Boolean, ByVal isUltra As Boolean, ByVal xs As Double, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByRef rfqGirderVol As Double, ByVal colCrossFloor As Collection, ByVal poleWallGirderAreaParam As Collection, _
									ByRef col3DCheckId As Collection, ByRef girderFormula As String) As Double
		Dim wallArea As Double = 0 : Dim girderArea As Double = 0
		Dim wallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall, CurGraphy)

		If wallGraphy Is Nothing Then Return 0

		Dim wallUpHeight As Double = 0
		Dim wallDownHeight As Double = 0
		MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
		If isUltra Then
			If wallUpHeight <= wallDownHeight + CGCondition Then Return 0
			wallDownHeight = wallDownHeight + CGCondition
		End If

		Dim colOverAreaLinePart As Collection = Nothing
		' colOverAreaLinePart comes back filled and drives the opening pass further down.
		Dim colAllAreaGraphy As Collection = GetLevelAreaGraphy(wall, isDedParallel1, isDedParallel2, isDedUnparallel, xs, wallGraphy, poleWallGirderAreaParam, colCrossGirder, colCrossRFQGirder, colCrossFloor, colOverAreaLinePart)
		' The result is a collection of elevation groups, each itself a Collection that is clipped
		' against the wall on its own.
		Dim colTemp As Collection = OrderAreaGraphysByElevation1(colAllAreaGraphy)

		Dim colRevitGirderBoardMaxArea As Double = 0
		Dim colGirderBoardOverlayGraphy As Collection = New Collection
		If colTemp IsNot Nothing AndAlso colTemp.Count > 0 Then
			Dim wallObj As OverObjClass = New OverObjClass
			wallObj.obj = wallGraphy : wallObj.upHeight = CInt(wallUpHeight) : wallObj.downHeight = CInt(wallDownHeight)
			wallObj.id = wall.Id.IntegerValue

			Dim judge As Judgement = New Judgement
			For Each col As Collection In colTemp
				If col.Count = 0 Then Continue For
				Dim collOverGirderBoard As Collection = Nothing
				' The overlap pieces of this group against wallObj come back in
				' collOverGirderBoard; each piece is read for its id, band, priority and area.
				GetOverObjWithoutRepeat(wallObj, col, collOverGirderBoard)
				If collOverGirderBoard Is Nothing OrElse collOverGirderBoard.Count = 0 Then Continue For
				For i As Integer = 1 To collOverGirderBoard.Count
					Dim ov As OverObjClass = collOverGirderBoard(i)
					If IsDBNull(ov.id) OrElse ov.id = 0 Then Continue For
					Dim strClass As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ov.id)), m_doc, g_tagClass)
					Dim tdvArea As Double
					Dim tdvPly As Integer = 0
					'将楼板超过墙体的情况排除   20160127
					If BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), ov.upHeight, ov.downHeight, tdvPly) = False Then Continue For
					If strClass = "" Then Continue For
					If (judge.IsXJB(strClass)) Then
						' For a band taller than 1000, the overlap value is replaced by the board
						' type thickness.
						If Math.Abs(ov.upHeight - ov.downHeight) > 1000 Then '获得楼板的实际高度
							tdvPly = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(ov.id)))
						End If
						tdvArea = ov.obj.CalcArea * tdvPly
						wallArea += tdvArea
						' col3DCheckId is keyed by the id text, so each element is added once
						' however many pieces it yields.
						If col3DCheckId.Contains(ov.id.ToString) = False Then col3DCheckId.Add(ov.id, ov.id.ToString)

					ElseIf (judge.IsMainGirder(strClass)) Then
						tdvArea = ov.obj.CalcArea * tdvPly
						wallArea += tdvArea : girderArea += tdvArea
						If col3DCheckId.Contains(ov.id.ToString) = False Then col3DCheckId.Add(ov.id, ov.id.ToString)

					ElseIf ov.priority = 3 Then
						tdvArea = ov.obj.CalcArea * tdvPly
						rfqGirderVol = rfqGirderVol + tdvArea
						If col3DCheckId.Contains(ov.id.ToString) = False Then col3DCheckId.Add(ov.id, ov.id.ToString)
					Else
						' Other classes are not deducted. Their footprint is instead taken out of
						' the averaging area, counted once per distinct shape and skipped for ids
						' listed in colSubVolPole.
						If IsExistAreaGraphy(ov.obj, colGirderBoardOverlayGraphy) = False Then
							If colSubVolPole.Contains(CType(ov.id, String)) = False Then '过滤掉墙柱的面积
								colRevitGirderBoardMaxArea += ov.obj.CalcArea
								colGirderBoardOverlayGraphy.Add(ov.obj)
							End If
						End If
					End If
				Next
			Next

		End If

		' In this second pass, pieces from floor-tagged elements subtract area × thickness from
		' the deduction, giving back volume where the collected parts are openings.
		Dim colTemp2 As Collection = OrderAreaGraphysByElevation1(colOverAreaLinePart)
		If colTemp2 IsNot Nothing AndAlso colTemp2.Count > 0 Then
			Dim wallObj As OverObjClass = New OverObjClass
			wallObj.obj = wallGraphy : wallObj.upHeight = CInt(wallUpHeight) : wallObj.downHeight = CInt(wallDownHeight)
			wallObj.id = wall.Id.IntegerValue
			For Each col As Collection In colTemp2
				If col.Count = 0 Then Continue For
				Dim collOverGirderBoard As Collection = Nothing
				GetOverObjWithoutRepeat(wallObj, col, collOverGirderBoard)
				If collOverGirderBoard Is Nothing OrElse collOverGirderBoard.Count = 0 Then Continue For
				For i As Integer = 1 To collOverGirderBoard.Count
					Dim ov As OverObjClass = collOverGirderBoard(i)
					If IsDBNull(ov.id) OrElse ov.id = 0 Then Continue For
					Dim strClass As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ov.id)), m_doc, g_tagClass)
					If strClass <> g_sFloorTag Then Continue For '20170901 去除中间的竖向线
					Dim tdvArea As Double
					Dim tdvPly As Integer = 0
					'将楼板超过墙体的情况排除   20160127
					If BaseGraphy.IsCross(CInt(wallUpHeight), CInt(wallDownHeight), ov.upHeight, ov.downHeight, tdvPly) = False Then Continue For
					If Math.Abs(ov.upHeight - ov.downHeight) > 1000 Then '获得楼板的实际高度
						tdvPly = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(ov.id)))
					End If
					tdvArea = ov.obj.CalcArea * tdvPly
					wallArea -= tdvArea

				Next
			Next
		End If

		Dim girderVol As Double = 0 '扣减梁板后的墙体体积
		Dim girderSideSectionWidth As Double = 0
		Dim sideArea As Double = wallGraphy.CalcArea
		' The average uses the footprint left after non-deducted overlaps. For example, a
		' footprint of 1,000,000 with 200,000 excluded leaves 800,000, and a deduction of
		' 480,000,000 then gives 600. If nothing remains, both results stay 0.
		Dim wallArea1 As Double = sideArea - colRevitGirderBoardMaxArea
		If wallArea1 > 0 Then
			girderVol = wallArea / (wallArea1)
			If girderVol < 0 Then girderVol = 0
			girderSideSectionWidth = girderArea / (wallArea1)
		End If
		' The formula text gives the main-girder share first, then the remaining share, each
		' divided by 1000 and formatted by CTDbl.
		girderFormula = "扣减联合梁板面积:" + CTDbl(girderSideSectionWidth / 1000) + "×展开长-" + CTDbl((girderVol - girderSideSectionWidth) / 1000)
		Return girderVol

	End Function

	''' <summary>
	''' Performs the same calculation as the overload above, but the wall's band comes from the
	''' caller rather than the wall, and there is no CGCondition trimming.
	''' </summary>
	Public Function GetWallAverGirderBoardPlyByEntity(ByVal wall As Element, ByVal wallUpheight As Double, ByVal wallDownheight As Double, ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean, ByVal isDedUnparallel As Boolean, ByVal xs As Double, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), _
									ByRef rfqGirderVol As Double, ByVal colCrossFloor As Collection, ByVal poleWallGirderAreaParam As Collection, ByRef col3DCheckId As Collection, ByRef girderFormula As String) As Double
		Dim WallArea As Double = 0 : Dim GirderArea As Double = 0
		Dim wallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall, CurGraphy)

		If wallGraphy Is Nothing Then Return 0

		Dim colOverAreaLinePart As Collection = Nothing
		Dim colAllAreaGraphy As Collection = GetLevelAreaGraphy(wall, isDedParallel1, isDedParallel2, isDedUnparallel, xs, wallGraphy, poleWallGirderAreaParam, colCrossGirder, colCrossRFQGirder, colCrossFloor, colOverAreaLinePart)
		Dim colTemp As Collection = OrderAreaGraphysByElevation1(colAllAreaGraphy)

		Dim colRevitGirderBoardMaxArea As Double = 0
		Dim colGirderBoardOverlayGraphy As Collection = New Collection
		If colTemp IsNot Nothing AndAlso colTemp.Count > 0 Then
			Dim wallObj As OverObjClass = New OverObjClass
			' The caller-supplied heights set the wall's band for clipping and for every IsCross
			' check below.
			wallObj.obj = wallGraphy : wallObj.upHeight = CInt(wallUpheight) : wallObj.downHeight = CInt(wallDownheight)
			wallObj.id = wall.Id.IntegerValue

			Dim judge As Judgement = New Judgement
			For Each col As Collection In colTemp
				If col.Count = 0 Then Continue For
				Dim collOverGirderBoard As Collection = Nothing
				GetOverObjWithoutRepeat(wallObj, col, collOverGirderBoard)
				If collOverGirderBoard Is Nothing OrElse collOverGirderBoard.Count = 0 Then Continue For
				For i As Integer = 1 To collOverGirderBoard.Count
					Dim ov As OverObjClass = collOverGirderBoard(i)
					If IsDBNull(ov.id) OrElse ov.id = 0 Then Continue For
					Dim strClass As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ov.id)), m_doc, g_tagClass)
					Dim tdvArea As Double
					Dim tdvPly As Integer = 0
					'将楼板超过墙体的情况排除   20160127
					If BaseGraphy.IsCross(CInt(wallUpheight), CInt(wallDownheight), ov.upHeight, ov.downHeight, tdvPly) = False Then Continue For
					If strClass = "" Then Continue For
					If (judge.IsXJB(strClass)) Then
						If Math.Abs(ov.upHeight - ov.downHeight) > 1000 Then '获得楼板的实际高度
							tdvPly = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(ov.id)))
						End If
						tdvArea = ov.obj.CalcArea * tdvPly
						WallArea += tdvArea
						If col3DCheckId.Contains(ov.id.ToString) = False Then col3DCheckId.Add(ov.id, ov.id.ToString)

					ElseIf (judge.IsMainGirder(strClass)) Then
						tdvArea = ov.obj.CalcArea * tdvPly
						WallArea += tdvArea : GirderArea += tdvArea
						If col3DCheckId.Contains(ov.id.ToString) = False Then col3DCheckId.Add(ov.id, ov.id.ToString)

					ElseIf ov.priority = 3 Then
						tdvArea = ov.obj.CalcArea * tdvPly
						rfqGirderVol = rfqGirderVol + tdvArea
						If col3DCheckId.Contains(ov.id.ToString) = False Then col3DCheckId.Add(ov.id, ov.id.ToString)
					Else
						If IsExistAreaGraphy(ov.obj, colGirderBoardOverlayGraphy) = False Then
							If colSubVolPole.Contains(CType(ov.id, String)) = False Then '过滤掉墙柱的面积
								colRevitGirderBoardMaxArea += ov.obj.CalcArea
								colGirderBoardOverlayGraphy.Add(ov.obj)
							End If
						End If
					End If
				Next
			Next

		End If

		Dim colTemp2 As Collection = OrderAreaGraphysByElevation1(colOverAreaLinePart)
		If colTemp2 IsNot Nothing AndAlso colTemp2.Count > 0 Then
			Dim wallObj As OverObjClass = New OverObjClass
			wallObj.obj = wallGraphy : wallObj.upHeight = CInt(wallUpheight) : wallObj.downHeight = CInt(wallDownheight)
			wallObj.id = wall.Id.IntegerValue
			For Each col As Collection In colTemp2
				If col.Count = 0 Then Continue For
				Dim collOverGirderBoard As Collection = Nothing
				GetOverObjWithoutRepeat(wallObj, col, collOverGirderBoard)
				If collOverGirderBoard Is Nothing OrElse collOverGirderBoard.Count = 0 Then Continue For
				For i As Integer = 1 To collOverGirderBoard.Count
					Dim ov As OverObjClass = collOverGirderBoard(i)
					If IsDBNull(ov.id) OrElse ov.id = 0 Then Continue For
					Dim strClass As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(ov.id)), m_doc, g_tagClass)
					If strClass <> g_sFloorTag Then Continue For '20170901 去除中间的竖向线
					Dim tdvArea As Double
					Dim tdvPly As Integer = 0
					'将楼板超过墙体的情况排除   20160127
					If BaseGraphy.IsCross(CInt(wallUpheight), CInt(wallDownheight), ov.upHeight, ov.downHeight, tdvPly) = False Then Continue For
					If Math.Abs(ov.upHeight - ov.downHeight) > 1000 Then '获得楼板的实际高度
						tdvPly = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(ov.id)))
					End If
					tdvArea = ov.obj.CalcArea * tdvPly
					' Openings can drive WallArea below zero; the clamp after the division turns
					' such a result into 0.
					WallArea -= tdvArea

				Next
			Next
		End If

		Dim girderVol As Double = 0 '扣减梁板后的墙体体积
		Dim girderSideSectionWidth As Double = 0
		Dim sideArea As Double = wallGraphy.CalcArea
		Dim wallArea1 As Double = sideArea - colRevitGirderBoardMaxArea
		If wallArea1 > 0 Then
			girderVol = WallArea / (wallArea1)
			If girderVol < 0 Then girderVol = 0
			girderSideSectionWidth = GirderArea / (wallArea1)
		End If
		girderFormula = "扣减联合梁板面积:" + CTDbl(girderSideSectionWidth / 1000) + "×展开长-" + CTDbl((girderVol - girderSideSectionWidth) / 1000)
		Return girderVol

	End Function

End Class
