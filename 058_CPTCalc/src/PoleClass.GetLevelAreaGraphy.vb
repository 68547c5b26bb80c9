' Collects, for one host element, the plan outlines of crossing floors, girders, GirderInfo
' records, MCD elements and QL elements, keeping only those whose height range IsCross accepts
' against the host's and whose outline IsOverGraphy1 finds overlapping areaGraphy. Each kept item
' becomes an OverObjClass with its outline, rounded up/down heights, element id and a fixed
' priority: floors 4, girders 2, GirderInfo 3, MCD 5 and QL 6. The caller's
' poleWallGirderAreaParam entries are appended last with priority 1. Holes of kept floors go to
' the ByRef colFloorHoleLevelGraphy instead of the returned list.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports CptLib
Imports GraphicsMathLib
Imports Graphics2DLib

Partial Public Class PoleClass
	Inherits BaseGraphy

	<MethodImpl(MethodImplOptions.NoInlining)>
	Private Function GetLevelAreaGraphy(ByVal host As Element, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock, ByVal poleWallGirderAreaParam As List(Of OverObjClass), ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByRef colFloorHoleLevelGraphy As List(Of OverObjClass), ByVal colCrossQL As Collection, ByVal colCrossMCD As Collection) As List(Of OverObjClass)
		Dim overObjList As New List(Of OverObjClass)()
		' The list comes back empty only when all five crossing collections are Nothing or empty.
		' In that case poleWallGirderAreaParam is not copied and colFloorHoleLevelGraphy keeps
		' whatever the caller passed in.
		If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
			If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
				If colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0 Then
					If colCrossQL Is Nothing OrElse colCrossQL.Count = 0 Then
						If colCrossMCD Is Nothing OrElse colCrossMCD.Count = 0 Then
							Return overObjList
						End If
					End If
				End If
			End If
		End If
		' The hole list is replaced only after the early exit, so every run that reaches the scans
		' starts it fresh.
		colFloorHoleLevelGraphy = New List(Of OverObjClass)()
		' This single GriderClass instance is used both to read floor holes and to extend QL
		' location lines.
		Dim colFloorHoleGraphy As New GriderClass()
		Dim poleUpZ As Double = 0.0
		Dim poleDownZ As Double = 0.0
		Dim compClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, PubModule.m_doc, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326))
		Dim jg As New Judgement()
		' Host heights are filled only for hosts judged to be a pole or a wall; any other class
		' leaves both at 0.0.
		If jg.IsPole(compClassName) Then
			ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, host, poleUpZ, poleDownZ)
		ElseIf jg.IsWall(compClassName) Then
			ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, host, poleUpZ, poleDownZ)
		End If
		Dim floorXs As Double
		Dim floorUpHeight As Integer
		Dim floorDownHeight As Integer
		Dim levelLineGraphy As GraphicsBlock
		If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
			For Each board As Element In colCrossFloor
				floorXs = 1.0
				' FamilyInstance floors keep a factor of 1.0, and only other board elements get
				' their factor from BoardClass.
				If TypeOf board IsNot FamilyInstance Then
					floorXs = BoardClass.GetBoardXS(board.Document, PubModule.m_app, board, False)
				End If
				' When the caller's xs differs from 1 by more than 0.0001, elements whose own
				' factor is about 1 are skipped. When xs is about 1, every element is processed.
				If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(floorXs - 1) < 0.0001 Then
					Continue For
				End If
				floorUpHeight = 0
				floorDownHeight = 0
				If Math.Abs(floorXs - 1) < 0.0001 Then
					Dim floorUpZ As Double = CDbl(floorUpHeight)
					Dim floorDownZ As Double = CDbl(floorDownHeight)
					' An element whose factor is about 1 takes its heights from the stored
					' elevation data, rounded to whole numbers by Math.Round, which rounds halves
					' to even (2.5 becomes 2).
					ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, board, floorUpZ, floorDownZ)
					floorDownHeight = CInt(Math.Round(floorDownZ))
					floorUpHeight = CInt(Math.Round(floorUpZ))
				Else
					Dim floorDiameter As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, board)
					' For a model element OwnerViewId is invalid, so GetElement returns Nothing
					' and the model-space bounding box is used. Its Z values are in Revit feet,
					' and 304.8 converts them to millimetres.
					Dim floorBox As BoundingBoxXYZ = board.BoundingBox(PubModule.m_doc.GetElement(board.OwnerViewId))
					Dim upZ As Double = floorBox.Max.Z * 304.8
					Dim downZ As Double = floorBox.Min.Z * 304.8
					If floorDiameter = 0.0 Then
						floorUpHeight = CInt(Math.Round(upZ))
						floorDownHeight = CInt(Math.Round(downZ))
					Else
						' Centres the type thickness on the box midpoint. For example, a box from
						' 2700 to 3000 with thickness 120 gives an up height of (5700+120)/2 =
						' 2910 and a down height of 2790.
						floorUpHeight = CInt(Math.Round((upZ + downZ + floorDiameter) / 2.0))
						floorDownHeight = CInt(Math.Round((upZ + downZ - floorDiameter) / 2.0))
					End If
				End If
				' The host heights are rounded here as well, so the test compares integer ranges.
				If BaseGraphy.IsCross(CInt(Math.Round(poleUpZ)), CInt(Math.Round(poleDownZ)), floorUpHeight, floorDownHeight, 0) Then
					levelLineGraphy = BaseGraphy.GetBoardBottomAreaObj(board)
					If levelLineGraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, levelLineGraphy) Then
						Dim levelLineGraphyObjClass As New OverObjClass()
						levelLineGraphyObjClass.obj = levelLineGraphy
						levelLineGraphyObjClass.upHeight = floorUpHeight
						levelLineGraphyObjClass.downHeight = floorDownHeight
						levelLineGraphyObjClass.priority = 4
						levelLineGraphyObjClass.id = board.Id.IntegerValue
						overObjList.Add(levelLineGraphyObjClass)
						' Holes are looked up only for floors whose bottom outline was kept. Each
						' hole must overlap areaGraphy by itself and inherits the floor's heights,
						' id and priority.
						Dim floorHoleGraphyAll As Collection = colFloorHoleGraphy.GetHoleObj(PubModule.m_doc, PubModule.m_app, board)
						If floorHoleGraphyAll IsNot Nothing AndAlso floorHoleGraphyAll.Count > 0 Then
							For Each floorHoleGraphy As GraphicsBlock In floorHoleGraphyAll
								If OverlayClass.IsOverGraphy1(areaGraphy, floorHoleGraphy) Then
									Dim floorHoleLevelGraphyObjClass As New OverObjClass()
									floorHoleLevelGraphyObjClass.obj = floorHoleGraphy
									floorHoleLevelGraphyObjClass.upHeight = floorUpHeight
									floorHoleLevelGraphyObjClass.downHeight = floorDownHeight
									floorHoleLevelGraphyObjClass.id = board.Id.IntegerValue
									floorHoleLevelGraphyObjClass.priority = 4
									colFloorHoleLevelGraphy.Add(floorHoleLevelGraphyObjClass)
								End If
							Next
						End If
					End If
				End If
			Next
		End If
		If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
			For Each grider As Element In colCrossGirder
				Dim girderXS As Double = 1.0
				' Only curve-located girders get a factor from their location line; all others
				' keep 1.0.
				If TypeOf grider.Location Is LocationCurve Then
					girderXS = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, grider), grider)
				End If
				If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(girderXS - 1) < 0.0001 Then
					Continue For
				End If
				Dim gupZ As Integer = 0
				Dim gdownZ As Integer = 0
				If Math.Abs(girderXS - 1) < 0.0001 Then
					Dim upZ As Double = CDbl(gdownZ)
					Dim downZ As Double = CDbl(gupZ)
					' The result of the fourth argument becomes gdownZ and the result of the fifth
					' becomes gupZ, which is the opposite of the local names.
					ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, grider, upZ, downZ)
					gupZ = CInt(Math.Round(downZ))
					gdownZ = CInt(Math.Round(upZ))
				Else
					Dim csHeight As Double = 0.0
					ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, grider, csHeight, 0.0, Nothing)
					Dim upZ As Double
					Dim downZ As Double
					Dim box As BoundingBoxXYZ = grider.BoundingBox(PubModule.m_doc.GetElement(grider.OwnerViewId))
					upZ = box.Max.Z * 304.8
					downZ = box.Min.Z * 304.8
					If csHeight = 0.0 Then
						gupZ = CInt(Math.Round(upZ))
						gdownZ = CInt(Math.Round(downZ))
					Else
						' Uses the same midpoint rule as the floors, with the section height from
						' GetGriderHeight in place of the thickness.
						gupZ = CInt(Math.Round((upZ + downZ + csHeight) / 2.0))
						gdownZ = CInt(Math.Round((upZ + downZ - csHeight) / 2.0))
					End If
				End If
				If BaseGraphy.IsCross(gupZ, gdownZ, CInt(Math.Round(poleUpZ)), CInt(Math.Round(poleDownZ)), 0) Then
					Dim girderGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, grider)
					' The location line is rebuilt against all crossing girders before it is
					' widened. If that returns Nothing, the girder is dropped.
					girderGraphy = GirderBase.ConstructBigGirderLocationGraphy(grider, girderGraphy, colCrossGirder, Nothing, False)
					If girderGraphy IsNot Nothing Then
						Dim levelLineGraphyObjClass As GraphicsBlock
						Dim OverGirderGraphyObjClass As OverObjClass
						Dim height As Integer = 0
						ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, grider, 0.0, height, PubModule.m_app)
						' The outline is built from half the height value, rounded to even; a
						' height of 125 gives 62.
						levelLineGraphyObjClass = BaseGraphy.GetAreaObj(girderGraphy, CInt(Math.Round(height / 2.0)))
						If levelLineGraphyObjClass IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, levelLineGraphyObjClass) Then
							OverGirderGraphyObjClass = New OverObjClass()
							OverGirderGraphyObjClass.obj = levelLineGraphyObjClass
							OverGirderGraphyObjClass.upHeight = gupZ
							OverGirderGraphyObjClass.downHeight = gdownZ
							OverGirderGraphyObjClass.priority = 2
							OverGirderGraphyObjClass.id = grider.Id.IntegerValue
							overObjList.Add(OverGirderGraphyObjClass)
						End If
					End If
				End If
			Next
		End If
		If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
			For Each girderInfo As GirderInfo In colCrossRFQGirder
				Dim girderXS As Double = 1.0
				' girderXS is fixed at 1.0 here, so every GirderInfo entry is skipped whenever xs
				' differs from 1.
				If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(girderXS - 1) < 0.0001 Then
					Continue For
				End If
				Dim gupZ As Integer = CInt(Math.Round(girderInfo.upHeight))
				Dim gdownZ As Integer = CInt(Math.Round(girderInfo.downHeight))
				' Records need both a line object and an area object, but only areaObj is tested
				' for overlap and stored.
				If BaseGraphy.IsCross(gupZ, gdownZ, CInt(Math.Round(poleUpZ)), CInt(Math.Round(poleDownZ)), 0) AndAlso girderInfo.lineObj IsNot Nothing Then
					Dim grid As GraphicsBlock = girderInfo.areaObj
					If grid IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, grid) Then
						Dim overObj As New OverObjClass()
						overObj.obj = grid
						overObj.upHeight = gupZ
						overObj.downHeight = gdownZ
						overObj.priority = 3
						overObj.id = girderInfo.id
						overObjList.Add(overObj)
					End If
				End If
			Next
		End If
		If colCrossMCD IsNot Nothing AndAlso colCrossMCD.Count <> 0 Then
			For Each mcd As Element In colCrossMCD
				Dim mcdPly As Integer = 0
				Dim mcdHost As Element = Nothing
				' Only FamilyInstance and Opening elements can supply a host; any other element,
				' or one with no host, is skipped.
				If TypeOf mcd Is FamilyInstance Then
					mcdHost = DirectCast(mcd, FamilyInstance).Host
				ElseIf TypeOf mcd Is Opening Then
					mcdHost = DirectCast(mcd, Opening).Host
				End If
				If mcdHost Is Nothing Then
					Continue For
				End If
				' The thickness comes from the host's wall type and is rounded before it is halved
				' below.
				mcdPly = CInt(Math.Round(ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, mcdHost)))
				Dim mcdUpHeight As Double = 0.0
				Dim mcdDownHeight As Double = 0.0
				ElevationLib.MemoryProperDataClass.GetMCDRealUDHeight(PubModule.m_doc, mcd, mcdUpHeight, mcdDownHeight)
				If Not BaseGraphy.IsCross(CInt(Math.Round(poleUpZ)), CInt(Math.Round(poleDownZ)), CInt(Math.Round(mcdUpHeight)), CInt(Math.Round(mcdDownHeight)), 0) Then
					Continue For
				End If
				' Elements whose component class name matches one fixed value are split into
				' several location pieces. Each piece keeps its own up and down heights, while all
				' other MCD elements use the heights read above.
				If ElevationLib.MemoryProperDataClass.GetComponentClassName(mcd, mcd.Document, btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(4326)) = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6840) Then
					Dim mlc As Collection = BaseGraphy.ConstructMLCLocation(PubModule.m_doc, mcd)
					For Each mlcInfo As LevelLineGraphy In mlc
						' Every piece uses the same half-thickness, for example 240 gives 120, and
						' each overlapping piece adds a separate entry with the MCD element's id.
						Dim mlcLevelLineGraphy As GraphicsBlock = BaseGraphy.GetAreaObj(mlcInfo.lineGraphy, CInt(Math.Round(mcdPly / 2.0)))
						If mlcLevelLineGraphy IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, mlcLevelLineGraphy) Then
							Dim overObjClass As New OverObjClass()
							overObjClass.obj = mlcLevelLineGraphy
							overObjClass.upHeight = CInt(Math.Round(mlcInfo.upheight))
							overObjClass.downHeight = CInt(Math.Round(mlcInfo.downheight))
							overObjClass.priority = 5
							overObjClass.id = mcd.Id.IntegerValue
							overObjList.Add(overObjClass)
						End If
					Next
				Else
					Dim mcdLine As GraphicsBlock = Nothing
					' Openings and other hosted elements use different location builders. A
					' Nothing result drops the element.
					If TypeOf mcd Is Opening Then
						mcdLine = BaseGraphy.ConstructHoleLocation(PubModule.m_doc, mcd)
					Else
						mcdLine = BaseGraphy.ConstructDoorWindowLocation(PubModule.m_doc, mcd)
					End If
					If mcdLine IsNot Nothing Then
						Dim levelLineGraphyObjClass As GraphicsBlock = BaseGraphy.GetAreaObj(mcdLine, CInt(Math.Round(mcdPly / 2.0)))
						If levelLineGraphyObjClass IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, levelLineGraphyObjClass) Then
							Dim overObjClass As New OverObjClass()
							overObjClass.obj = levelLineGraphyObjClass
							overObjClass.upHeight = CInt(Math.Round(mcdUpHeight))
							overObjClass.downHeight = CInt(Math.Round(mcdDownHeight))
							overObjClass.priority = 5
							overObjClass.id = mcd.Id.IntegerValue
							overObjList.Add(overObjClass)
						End If
					End If
				End If
			Next
		End If
		If colCrossQL IsNot Nothing AndAlso colCrossQL.Count <> 0 Then
			For Each top As Element In colCrossQL
				Dim girderXS As Double = 1.0
				' QL elements go through the same factor, height and IsCross steps as the girders
				' above.
				If TypeOf top.Location Is LocationCurve Then
					girderXS = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, top), top)
				End If
				If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(girderXS - 1) < 0.0001 Then
					Continue For
				End If
				Dim gupZ As Integer = 0
				Dim gdownZ As Integer = 0
				If Math.Abs(girderXS - 1) < 0.0001 Then
					Dim upZ As Double = CDbl(gdownZ)
					Dim downZ As Double = CDbl(gupZ)
					ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, top, upZ, downZ)
					gupZ = CInt(Math.Round(downZ))
					gdownZ = CInt(Math.Round(upZ))
				Else
					Dim csHeight2 As Double = 0.0
					ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, top, csHeight2, 0.0, Nothing)
					Dim box As BoundingBoxXYZ = top.BoundingBox(PubModule.m_doc.GetElement(top.OwnerViewId))
					Dim upZ As Double = box.Max.Z * 304.8
					Dim downZ As Double = box.Min.Z * 304.8
					If csHeight2 = 0.0 Then
						gupZ = CInt(Math.Round(upZ))
						gdownZ = CInt(Math.Round(downZ))
					Else
						gupZ = CInt(Math.Round((upZ + downZ + csHeight2) / 2.0))
						gdownZ = CInt(Math.Round((upZ + downZ - csHeight2) / 2.0))
					End If
				End If
				If BaseGraphy.IsCross(gupZ, gdownZ, CInt(Math.Round(poleUpZ)), CInt(Math.Round(poleDownZ)), 0) Then
					Dim girderGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, top)
					' Unlike girders, QL location lines are extended against colCrossGirder by the
					' shared GriderClass instance, not against the other QL elements.
					girderGraphy = colFloorHoleGraphy.GetExtendGirderLocation(girderGraphy, top, colCrossGirder)
					If girderGraphy IsNot Nothing Then
						Dim levelLineGraphyObjClass As GraphicsBlock
						Dim OverGirderGraphyObjClass As OverObjClass
						Dim height As Integer = 0
						ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, top, 0.0, height, PubModule.m_app)
						levelLineGraphyObjClass = BaseGraphy.GetAreaObj(girderGraphy, CInt(Math.Round(height / 2.0)))
						If levelLineGraphyObjClass IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(areaGraphy, levelLineGraphyObjClass) Then
							OverGirderGraphyObjClass = New OverObjClass()
							OverGirderGraphyObjClass.obj = levelLineGraphyObjClass
							OverGirderGraphyObjClass.upHeight = gupZ
							OverGirderGraphyObjClass.downHeight = gdownZ
							OverGirderGraphyObjClass.id = top.Id.IntegerValue
							OverGirderGraphyObjClass.priority = 6
							overObjList.Add(OverGirderGraphyObjClass)
						End If
					End If
				End If
			Next
		End If
		If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
			' Caller-supplied entries are copied without any height or overlap test. Their
			' original priority is replaced with 1, and the source objects are not modified.
			For Each preObj As OverObjClass In poleWallGirderAreaParam
				Dim overObjClass As New OverObjClass()
				overObjClass.obj = preObj.obj
				overObjClass.upHeight = preObj.upHeight
				overObjClass.downHeight = preObj.downHeight
				overObjClass.priority = 1
				overObjClass.id = preObj.id
				overObjList.Add(overObjClass)
			Next
		End If
		' Entries appear in the order floors, girders, GirderInfo records, MCD elements, QL
		' elements, then caller entries.
		Return overObjList
	End Function
End Class
