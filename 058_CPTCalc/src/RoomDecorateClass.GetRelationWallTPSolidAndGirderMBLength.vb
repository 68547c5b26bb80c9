' Builds the geometric relations a room decoration calculation needs. It turns Revit curve arrays
' into GraphicsBlock outlines, pairs each decoration line with nearby walls, builds a room solid,
' and sorts a girder solid's faces into side faces and one bottom face. GetRelationWall indexes
' the crossing walls in a QuadTreeClass and then queries that tree once per decoration line,
' filling three dictionaries that share the same GraphicsBlock keys. GetTPSolid extrudes the first
' room loop from the top elevation of curEle and subtracts any later loops that intersect it.
' Lengths are handled in millimetres and converted from Revit feet by 304.8.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports ComponentLib
Imports ElevationLib
Imports Graphics2DLib
Imports GraphicsMathLib

Partial Public Class RoomDecorateClass
	Inherits BaoWenDecorateBase

	''' <summary>
	''' Moves the decoration line onto the wall location line. The distance between the two lines is
	''' taken as an absolute value, so the direction of the move comes only from the wall's start
	''' point, which is passed to GetMoveObj as the reference.
	''' </summary>
	Public Function GetDecorateMoveToWallLocationLine(ByVal wallElem As Element, ByVal decorateLineGraphy As GraphicsBlock) As GraphicsBlock
		Dim wallLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wallElem)
		Dim wallLinePtStart As New PointDouble()
		Dim wallLinePtEnd As New PointDouble()
		wallLineGraphy.GetBegEndPoint(wallLinePtStart, wallLinePtEnd)
		' 构件定位线与墙定位线移动的距离(用来向哪个方向移动定位线)
		Dim dist As Double = Math.Abs(GetTwoObjDist(decorateLineGraphy, wallLineGraphy))
		' 根据距离移动
		Return LayerObjectClass.GetMoveObj(decorateLineGraphy, dist, wallLinePtStart)
	End Function

	''' <summary>
	''' Makes one GraphicsBlock per curve. Only Line, Arc and HermiteSpline are accepted: any other
	''' curve type makes the whole result Nothing rather than a partial collection.
	''' </summary>
	Shared Function TransformFaceToAreaGraphys(ByVal curveArr As CurveArray) As Collection
		If curveArr Is Nothing Then
			Return Nothing
		End If
		Dim colGraphys As New Collection
		For Each curve1 As Curve In curveArr
			Dim lineCollection As New Collection
			If TypeOf curve1 Is Line Then
				lineCollection.Add(TryCast(curve1, Line))
			ElseIf TypeOf curve1 Is Arc Then
				lineCollection.Add(TryCast(curve1, Arc))
			ElseIf TypeOf curve1 Is HermiteSpline Then
				lineCollection.Add(TryCast(curve1, HermiteSpline))
			End If
			If lineCollection Is Nothing OrElse lineCollection.Count = 0 Then
				Return Nothing
			End If
			Dim tmpGraphy As GraphicsBlock = Nothing
			Graphics2D.GetGraphyByObjCol(lineCollection, tmpGraphy)
			colGraphys.Add(tmpGraphy)
		Next
		Return colGraphys
	End Function

	''' <summary>
	''' Same conversion as the CurveArray overload, but only the first array in the list is read and
	''' any further arrays are ignored.
	''' </summary>
	Shared Function TransformFaceToAreaGraphys(ByVal curveArr As List(Of CurveArray)) As Collection
		If curveArr Is Nothing Then
			Return Nothing
		End If
		Dim colGraphys As New Collection
		For Each curve1 As Curve In curveArr(0)
			Dim lineCollection As New Collection
			If TypeOf curve1 Is Line Then
				lineCollection.Add(TryCast(curve1, Line))
			ElseIf TypeOf curve1 Is Arc Then
				lineCollection.Add(TryCast(curve1, Arc))
			ElseIf TypeOf curve1 Is HermiteSpline Then
				lineCollection.Add(TryCast(curve1, HermiteSpline))
			End If
			If lineCollection Is Nothing OrElse lineCollection.Count = 0 Then
				Return Nothing
			End If
			Dim tmpGraphy As GraphicsBlock = Nothing
			Graphics2D.GetGraphyByObjCol(lineCollection, tmpGraphy)
			colGraphys.Add(tmpGraphy)
		Next
		Return colGraphys
	End Function

	''' <summary>
	''' Maps every decoration GraphicsBlock to its related walls, and adds the same key to TQwalist
	''' or QQwlist only when that sub-collection is non-empty. Both dictionaries must already exist
	''' and must not hold these keys, because Dictionary.Add throws on a duplicate key.
	''' </summary>
	Public Function GetRelationWall(ByVal doc As Document, ByVal colCrossWallLB As Collection, ByVal lineDecorate As Element, ByVal decorateLineGraphys As Collection,
									ByVal DedMcmPRECISION As Double, ByRef TQwalist As Dictionary(Of GraphicsBlock, Collection), ByRef QQwlist As Dictionary(Of GraphicsBlock, Collection)) As Dictionary(Of GraphicsBlock, Collection)
		Dim pairWallAndBoardline As New Dictionary(Of GraphicsBlock, Collection)
		If colCrossWallLB Is Nothing OrElse colCrossWallLB.Count = 0 Then
			Return pairWallAndBoardline
		ElseIf decorateLineGraphys Is Nothing Then
			Return pairWallAndBoardline
		End If
		' Each crossing element is stored under its integer id with its line widened by half its
		' thickness, so the later bounding-box queries find walls whose body overlaps a decoration
		' line and not only their centre line. For example, a width of 200 gives an offset of 100.
		Dim qTree As New QuadTreeClass
		For Each elem As Element In colCrossWallLB
			Dim tmpAreaObj As GraphicsBlock = Nothing
			Dim boardLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(doc, m_app, elem)
			Dim boardWidth As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
			tmpAreaObj = BaseGraphy.GetAreaObj(boardLineGraphy, CInt(boardWidth / 2))
			If tmpAreaObj IsNot Nothing Then
				qTree.InsertObj(elem.Id.IntegerValue, tmpAreaObj)
			End If
		Next
		Dim topHeight As Integer = 0
		Dim bottomHeight As Integer = 0
		' The decoration's vertical extent sets the threshold below: a wall counts only if its
		' vertical overlap is more than half of this height. For example, a decoration from 0 to
		' 3000 needs more than 1500 of overlap, so a 1200 overlap is skipped.
		MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, lineDecorate, topHeight, bottomHeight)
		Dim DecorateLBHeight As Double = topHeight - bottomHeight
		If colCrossWallLB IsNot Nothing AndAlso colCrossWallLB.Count > 0 Then
			Dim judge As New Judgement
			For Each boardGraphy As GraphicsBlock In decorateLineGraphys
				Dim relationWalls As Collection = Nothing
				relationWalls = New Collection
				Dim relationWalls2 As Collection = Nothing
				Dim relationWalls3 As Collection = Nothing
				relationWalls2 = New Collection
				relationWalls3 = New Collection
				' Candidates come from the quad tree, searched with the decoration's bounding
				' rectangle, and only Wall elements go any further.
				For Each id As Integer In qTree.GetIdListByMBR(boardGraphy.DblMbr)
					Dim lbQuery As Element = m_doc.GetElement(New ElementId(id))
					If pairWallAndBoardline.ContainsKey(boardGraphy) OrElse TypeOf lbQuery IsNot Wall Then
						'继续
					Else
						If Not judge.IsLB(doc, lbQuery) OrElse TypeOf lbQuery Is Wall Then
							Dim wallTopHeight As Integer = 0, wallBottomHeight As Integer = 0
							MemoryProperDataClass.GetWallAbsoluteUDHeight(doc, lbQuery, wallTopHeight,
															   wallBottomHeight)
							Dim crossHeight As Double = 0.0
							If BaseGraphy.IsCross(topHeight, bottomHeight, wallTopHeight,
											   wallBottomHeight, crossHeight) AndAlso crossHeight > DecorateLBHeight / 2 Then
								'为了获取最大的相交墙
								Dim wallGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(doc, m_app, lbQuery)
								If LayerObjectClass.IsParallelObj(wallGraphy, boardGraphy) Then
									' Half the wall thickness in millimetres, since Width is in
									' feet. A wall about 0.656 ft wide gives roughly 100.
									Dim wallWidth As Double = CType(lbQuery, Wall).Width * 304.8 / 2
									Dim lineBoardgraphy As GraphicsBlock = Nothing
									Dim dist As Double = Math.Abs(GetTwoObjDist(wallGraphy, boardGraphy))
									' A parallel wall is dropped when the centre distance exceeds
									' 1.5 times this half-width plus DedMcmPRECISION by more than
									' 0.1. For example, a 200 wall with a precision of 5 has a
									' limit of 155, so a distance of 160 is skipped and 150 is
									' kept.
									If dist - (wallWidth + wallWidth / 2 + DedMcmPRECISION) > 0.1 Then
										Continue For
									End If
									Dim wallLineBegin As New PointDouble
									Dim wallLineEnd As New PointDouble
									wallGraphy.GetBegEndPoint(wallLineBegin, wallLineEnd)
									Dim tempGraphy As GraphicsBlock
									' The decoration is shifted onto the wall line, and it is kept
									' only if the shifted copy overlaps the wall line with a
									' positive length. This drops parallel walls that lie beside
									' the decoration but further along its direction.
									tempGraphy = LayerObjectClass.GetMoveObj(boardGraphy, dist, wallLineBegin)
									If LayerObjectClass.GetCrossPartLen(tempGraphy, wallGraphy) > 0 Then
										lineBoardgraphy = tempGraphy
									End If
									If Not LayerObjectClass.IsParallelObj(boardGraphy, wallGraphy) OrElse lineBoardgraphy IsNot Nothing Then
										' Only PolyLineBlock decorations are classified, so any
										' other decoration keeps an empty collection in the
										' result.
										If TypeOf boardGraphy Is PolyLineBlock Then
											Dim Intername As String = MemoryProperDataClass.
												GetComponentClassName(lbQuery, lbQuery.Document,
												$"GG_{FloorConstant.ModelFamilyName.WALL}")
											' The wall's class name is compared with two fixed
											' codes. A match goes into both relationWalls and
											' relationWalls2, which later feeds TQwalist. The next
											' test sends two other codes to relationWalls3, which
											' feeds QQwlist, and a wall matching none of the codes
											' is not recorded.
											If Intername = "&H646767" + "78545128" OrElse Intername = "69675053584353393269" Then
												relationWalls2.Add(lbQuery)
												relationWalls.Add(lbQuery)
											End If
											If Intername = "6a6b683574632738753656" OrElse
											   Intername = "6797376285" Then
												relationWalls3.Add(lbQuery)
												relationWalls.Add(lbQuery)
											End If
										End If
									End If
								End If
							End If
						End If
					End If
				Next

				' Every decoration line gets an entry here, even when no wall matched.
				pairWallAndBoardline.Add(boardGraphy, relationWalls)
				If relationWalls3 IsNot Nothing AndAlso relationWalls3.Count > 0 Then
					QQwlist.Add(boardGraphy, relationWalls3)
				End If
				If relationWalls2 IsNot Nothing AndAlso relationWalls2.Count > 0 Then
					TQwalist.Add(boardGraphy, relationWalls2)
				End If
			Next


		End If
		Return pairWallAndBoardline
	End Function

	''' <summary>
	''' The first loop is shifted so that its first point's Z sits at the top elevation of curEle
	''' (millimetres divided by 304.8 to get feet), then extruded upward along Z by zcdheight
	''' millimetres. For example, a top of 3000 with a loop at Z 0 shifts it by about 9.843 ft. An
	''' exception is swallowed and leaves the solid as Nothing.
	''' </summary>
	Public Function GetTPSolid(ByVal room As List(Of CurveArray), ByVal zcdheight As Double) As Solid
		Dim CrossSolid As Solid = Nothing

		'获取拼接构件的顶底标高
		Dim bottomHeight As Double = 0.0
		Dim topheight As Double = 0.0
		MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, curEle, bottomHeight, topheight)
		Dim zhou As XYZ = New XYZ(0, 0, 1)
		'房间不同高度是否不同处理
		Try
			Dim roomheight1 As Double = room(0)(0).GetEndPoint(0).Z
			Dim translateTrans As Transform = Transform.CreateTranslation(XYZ.BasisZ * (topheight / 304.8 - roomheight1))
			Dim roombase As CurveArray = New CurveArray()
			For Each c As Curve In room(0)
				roombase.Append(c.CreateTransformed(translateTrans))
			Next
			CrossSolid = GeometryClass.CreateSolidFormCurveArr(m_doc, roombase, zcdheight / 304.8, zhou)
		Catch ex As Exception

		End Try

		' A missing or zero-volume solid is returned as it is, without any subtraction.
		If CrossSolid Is Nothing OrElse CrossSolid.Volume = 0 OrElse room.Count = 0 Then
			Return CrossSolid
		Else
			Dim trans As Transform
			Try
				Dim room_atatCurveLoop As CurveLoop = New CurveLoop()
				Dim listroom As List(Of CurveLoop) = New List(Of CurveLoop)()
				' Each further loop is shifted and extruded the same way and subtracted only if it
				' intersects the current solid. Because CrossSolid is reassigned after each step,
				' an exception keeps whatever has been subtracted so far.
				For index As Integer = 1 To room.Count - 1
					Dim roomheight2 As Double = room(index)(0).GetEndPoint(0).Z
					trans = Transform.CreateTranslation(XYZ.BasisZ * (topheight / 304.8 - roomheight2))

					Dim roombase As CurveArray = New CurveArray()
					For Each c As Curve In room(index)
						roombase.Append(c.CreateTransformed(trans))
					Next
					Dim crossSloid1 As Solid = GeometryClass.CreateSolidFormCurveArr(m_doc, roombase, zcdheight / 304.8, zhou)
					If Intersect.GetIntersectSolidNotTry(CrossSolid, crossSloid1) IsNot Nothing Then
						CrossSolid = Intersect.GetDifferenceSolidNotTry(CrossSolid, crossSloid1)
					End If

				Next
			Catch ex As Exception

			End Try
			Return CrossSolid
		End If

	End Function

	''' <summary>
	''' listSideFace is created when it is Nothing and appended to otherwise. Faces of the element
	''' solid whose size matches pf1 or pf2 from IsRectGirder give the reference face.
	''' </summary>
	Public Sub GetPolygonGirderMBLength(	ByVal app As Application,
											ByVal elem As Element,
											ByRef listSideFace As List(Of Face),
											ByRef lowestFace As Face)
		If listSideFace Is Nothing Then
			listSideFace = New List(Of Face)
		End If

		Dim s As Solid = CalcGeometry3D.ExtraSolid(elem)
		If s Is Nothing Then
			Return
		End If

		Dim pf1 As PlanarFace = Nothing
		Dim pf2 As PlanarFace = Nothing
		UnregularGirder.IsRectGirder(m_doc, elem, False, False, pf1, pf2)
		Dim col As New Collection
		If pf1 IsNot Nothing Then
			col.Add(pf1)
		End If
		If pf2 IsNot Nothing Then
			col.Add(pf2)
		End If

		Dim colEqual As Collection = CalcGeometry3D.GetEqualAppointSizeFace(s, col)
		Dim liveFace As Face = Nothing
		Dim zmax As Double = Integer.MinValue
		If colEqual Is Nothing OrElse colEqual.Count = 0 Then
			' When no face matches, the planar face with the smallest area becomes the reference
			' instead. liveFace stays Nothing on the other branch, so the skip further down only
			' takes effect in this fallback.
			For Each curFace As Face In s.Faces
				If TypeOf curFace Is PlanarFace Then
					If liveFace Is Nothing Then
						liveFace = curFace
					Else
						If liveFace.Area > curFace.Area Then
							liveFace = curFace
						End If
					End If
				End If
				If curFace.ComputeNormal(New UV(0.5, 0.5)).Z > 0 AndAlso curFace.Evaluate(New UV(0.5, 0.5)).Z > zmax Then
					zmax = curFace.Evaluate(New UV(0.5, 0.5)).Z
				End If
			Next

			If liveFace IsNot Nothing Then
				If colEqual Is Nothing Then
					colEqual = New Collection
				End If
				colEqual.Add(liveFace)
			End If
		Else
			For Each curFace As Face In s.Faces
				If curFace.ComputeNormal(New UV(0.5, 0.5)).Z > 0 AndAlso curFace.Evaluate(New UV(0.5, 0.5)).Z > zmax Then
					zmax = curFace.Evaluate(New UV(0.5, 0.5)).Z
				End If
			Next
		End If

		Dim outBottomLineCurve As Curve = Nothing
		Dim listBottomCurves As Collection = Nothing
		If colEqual IsNot Nothing AndAlso colEqual.Count <> 0 Then
			Dim mouldLengthTotal As Double = 0.0
			Dim mouldLengthViewPort As Double = 0.0
			Dim mouldLengthCurve As Curve = Nothing
			Dim minunderFace As Face = CType(colEqual.Item(1), Face)
			' The first reference face drives GetGirderMouldLengthCurve, whose outputs
			' outBottomLineCurve and listBottomCurves are used to classify the remaining faces.
			GetGirderMouldLengthCurve(m_doc, minunderFace,
												   mouldLengthTotal, mouldLengthViewPort, mouldLengthCurve,
												   outBottomLineCurve, listBottomCurves)

			Dim colNotEqual As Collection = CalcGeometry3D.GetNotEqualAppointSizeFace(app, s, col)
			If colNotEqual Is Nothing OrElse colNotEqual.Count = 0 Then
				Return
			End If

			If listBottomCurves Is Nothing OrElse listBottomCurves.Count <= 0 Then
				Return
			End If

			' Each remaining face that lies along a bottom curve becomes lowestFace if that curve
			' equals outBottomLineCurve, and is otherwise added to the side faces. Exit For stops
			' at the first matching curve, so each face is classified once and lowestFace is never
			' also added as a side.
			For Each curFace As Face In colNotEqual
				If curFace = liveFace Then
					Continue For
				End If

				For Each tmpCurve As Curve In listBottomCurves
					If UnregularGirder.IsCurveOnFacePath(tmpCurve, curFace) = True Then
						If tmpCurve.Equals(outBottomLineCurve) Then
							lowestFace = curFace
							Exit For
						End If

						listSideFace.Add(curFace)
						Exit For
					End If
				Next
			Next
		End If
	End Sub

	''' <summary>
	''' Works from a solid and curves supplied by the caller. listSideFace is not created here, so
	''' it must already exist. Each curve is reduced to a LineInfo holding its endpoints, midpoint
	''' and direction.
	''' </summary>
	Public Sub GetPolygonGirderMBLength2(ByVal elem As Element,
											ByVal s As Solid,
											ByVal listCurve As List(Of Curve),
											ByRef listSideFace As List(Of Face),
											ByRef lowestFace As Face)

		If s Is Nothing Then
			Return
		End If

		Dim colCurveInfos As New Collection
		For Each crv As Curve In listCurve

			Dim curveInfo As New LineInfo

			Dim pt1 As XYZ = crv.GetEndPoint(0)
			Dim pt2 As XYZ = crv.GetEndPoint(1)
			curveInfo.spt = pt1
			curveInfo.ept = pt2
			curveInfo.orgin = (pt1 + pt2) / 2
			curveInfo.direction = pt1 - pt2
			colCurveInfos.Add(curveInfo)
		Next

		Dim zmax As Double = Integer.MinValue
		' A planar face whose normal is within 45 degrees of +Z counts as a top and is left out.
		' For example, a tilt of 30 degrees is skipped and a tilt of 60 degrees goes on to the
		' side test.
		For Each curFace As Face In s.Faces
			If TypeOf curFace Is PlanarFace Then
				Dim pf As PlanarFace = CType(curFace, PlanarFace)
				Dim normal As XYZ = DirectCast(TryCast(curFace, PlanarFace), Face).ComputeNormal(New UV(0.5, 0.5))
				Dim ang As Double = normal.AngleTo(XYZ.BasisZ).ToDeg
				If ang < 45 Then
					Dim pt As XYZ = curFace.Evaluate(New UV(0.5, 0.5))

					If Math.Abs(pt.Z - zmax) < PRECISION Then
					ElseIf pt.Z > zmax Then
						zmax = pt.Z
					End If
					Continue For
				End If
				' A downward normal sets lowestFace, and the last such face wins. Any other planar
				' face is a side unless both endpoints of some supplied curve lie within 0.0001 of
				' it.
				If Math.Abs(normal.Z + 1) < PRECISION Then
					Dim pt As XYZ = curFace.Evaluate(New UV(0.5, 0.5))
					lowestFace = curFace
				Else
					Dim flag As Boolean = False
					For Each info As LineInfo In colCurveInfos
						Dim raypt As XYZ = info.orgin + XYZ.BasisZ * pf.Origin.Z
						Dim dist As Double = CalcGeometry3D.CalcPointToFaceDistance(pf, raypt)
						If CalcGeometry3D.GetPointToPlanarFace(info.spt, CType(curFace, PlanarFace)) _
							< 0.0001 AndAlso CalcGeometry3D.GetPointToPlanarFace(info.ept, CType(curFace, PlanarFace)) _
							< 0.0001 Then
							flag = True
							Exit For
						End If
					Next

					If flag = True Then
					Else
						listSideFace.Add(curFace)
					End If
				End If
			Else
				' Non-planar faces are always treated as sides.
				listSideFace.Add(curFace)
			End If
		Next
	End Sub
	''' <summary>
	''' Same classification as GetPolygonGirderMBLength2 but without excluding faces by curve. A
	''' face is left out as a top only when its normal Z is within PRECISION of 1, so a sloped top
	''' face lands in listSideFace.
	''' </summary>
	Public Sub GetPolygonGirderMBLength3(ByVal elem As Element,
											ByVal s As Solid,
											ByRef listSideFace As List(Of Face),
											ByRef lowestFace As Face)
		If s Is Nothing Then
			Return
		End If

		Dim zmax As Double = Integer.MinValue
		For Each curFace As Face In s.Faces
			If TypeOf curFace Is PlanarFace Then
				Dim pf As PlanarFace = CType(curFace, PlanarFace)
				Dim normal As XYZ = DirectCast(TryCast(curFace, PlanarFace), Face).ComputeNormal(New UV(0.5, 0.5))

				If Math.Abs(normal.Z - 1) < PRECISION Then
					Dim pt As XYZ = curFace.Evaluate(New UV(0.5, 0.5))
					If Math.Abs(pt.Z - zmax) < PRECISION Then
						'这种情况一般不可能出现，除非设计人员的设计中房间底部是复杂的板或者登，这个函数只考虑一般情况
					ElseIf pt.Z > zmax Then
						zmax = pt.Z
					End If
				ElseIf Math.Abs(normal.Z + 1) < PRECISION Then
					Dim pt As XYZ = curFace.Evaluate(New UV(0.5, 0.5))
					lowestFace = curFace
				Else
					listSideFace.Add(curFace)
				End If
			Else
				listSideFace.Add(curFace)
			End If
		Next
	End Sub

End Class
