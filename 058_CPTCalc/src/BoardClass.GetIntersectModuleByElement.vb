' Computes, for one element, how much of the given faces is covered by each of many categories of
' neighbouring elements, and adds the results into a BoardModuleInfo. The element's fine-detail
' solids are first merged into one region. Each category's elements are then split against that
' region into "Diff" and "Self" solid lists, and every call shares one collection, col. Planar
' faces are turned into 2D regions with holes, their overlaps are gathered under priority codes 1
' to 17, and each overlap area is added to the field for its code. Non-planar faces build
' per-category intersection solids the first time one appears and add the areas GetNeedSubArea
' returns. At the end the entries in col are passed to AddErrorInfo, while col3DCheckId collects
' the id of every element that overlapped.
Imports Autodesk.Revit.DB
Imports CADLib
Imports GraphicsDataClass
Imports CptLib
Imports XYZ = Autodesk.Revit.DB.XYZ
Imports Line = Autodesk.Revit.DB.Line
Imports Wall = Autodesk.Revit.DB.Wall
Imports ElevationLib
Imports GraphicsBaseClass
Imports Autodesk.Revit.UI
Imports ComponentLib
Imports System.Math


Partial Public Class BoardClass
	Inherits BaseGraphy

	''' <summary>
	''' 获取相交的模块
	''' </summary>
	''' <param name="elem"></param>
	''' <param name="colFace"></param>
	''' <param name="boardInterElem"></param>
	''' <param name="col3DCheckId"></param>
	''' <returns></returns>
	Private Function GetIntersectModule(elem As Element, colFace As List(Of Face), boardInterElem As BoardInterElem, ByRef col3DCheckId As Collection, CalcItem As String) As BoardModuleInfo
		' The result object is created first so the early exit below can return it, holding
		' whatever values a new BoardModuleInfo starts with.
		Dim boardModuleInfo = New BoardModuleInfo()
		' An empty face list returns at once, so no geometry is computed and AddErrorInfo is not
		' called for this element.
		If colFace.Count = 0 Then
			Return boardModuleInfo
		End If
		Dim col As Collection = New Collection()
		Dim basicConvert = New BasicClass()
		' The element's solids at Fine detail are merged into one solid, and every intersection
		' call below is measured against this single region.
		Dim itemRegion = Intersect.GetUnionSolid(CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine))

		' Each category has three lists. The first stays Nothing unless a non-planar face is met,
		' and the Diff and Self lists are filled right away for use on planar faces.
		Dim colInterZDSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterZDSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterZDSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		' The same col collection goes to every split call in this method and is handed to
		' AddErrorInfo at the end, so entries from all categories build up in it.
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterZD, colInterZDSolidInfoDiff, colInterZDSolidInfoSelf, col, False)

		Dim colInterMTJSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterMTJSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterMTJSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterMTJ, colInterMTJSolidInfoDiff, colInterMTJSolidInfoSelf, col, False)

		Dim colInterJCLSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterJCLSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterJCLSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterJCL, colInterJCLSolidInfoDiff, colInterJCLSolidInfoSelf, col, False)

		Dim colInterDLJCSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterDLJCSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterDLJCSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterDLJC, colInterDLJCSolidInfoDiff, colInterDLJCSolidInfoSelf, col, False)

		Dim colInterTXJCSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterTXJCSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterTXJCSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterTXJC, colInterTXJCSolidInfoDiff, colInterTXJCSolidInfoSelf, col, False)

		Dim colInterSBJCSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterSBJCSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterSBJCSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterSBJC, colInterSBJCSolidInfoDiff, colInterSBJCSolidInfoSelf, col, False)

		Dim colInterYZZSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterYZZSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterYZZSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		' The YZZ, YZL, YZQ, YZB, YZYTB, YZKTB and HJD categories use their own split routines,
		' and the other categories share GetInterAndDiffSolid.
		GetInterAndDiffSolidYZZ(itemRegion, boardInterElem.colInterYZZ, colInterYZZSolidInfoDiff, colInterYZZSolidInfoSelf, col, False)

		Dim colInterYZLSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterYZLSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterYZLSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolidYZL(itemRegion, boardInterElem.colInterYZL, colInterYZLSolidInfoDiff, colInterYZLSolidInfoSelf, col, False)

		Dim colInterYZQSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterYZQSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterYZQSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolidYZQ(itemRegion, boardInterElem.colInterYZQ, colInterYZQSolidInfoDiff, colInterYZQSolidInfoSelf, col, False)

		Dim colInterYZBSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterYZBSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterYZBSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolidYZB(itemRegion, boardInterElem.colInterYZB, colInterYZBSolidInfoDiff, colInterYZBSolidInfoSelf, col, False)

		Dim colInterYZYTBSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterYZYTBSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterYZYTBSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolidYZYTB(itemRegion, boardInterElem.colInterYZYTB, colInterYZYTBSolidInfoDiff, colInterYZYTBSolidInfoSelf, col, False)

		Dim colInterYZKTBSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterYZKTBSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterYZKTBSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolidYZKTB(itemRegion, boardInterElem.colInterYZKTB, colInterYZKTBSolidInfoDiff, colInterYZKTBSolidInfoSelf, col, False)

		Dim colInterYZLSolidInfo1 As List(Of SolidInfo) = Nothing
		Dim colInterYZLSolidInfo1Diff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterYZLSolidInfo1Self As List(Of SolidInfo) = New List(Of SolidInfo)
		' The colInterYZLT elements go through the generic split routine, yet on planar faces they
		' are reported under priority 1 together with the YZ categories.
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterYZLT, colInterYZLSolidInfo1Diff, colInterYZLSolidInfo1Self, col, False)

		Dim colInterZMSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterZMSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterZMSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterZM, colInterZMSolidInfoDiff, colInterZMSolidInfoSelf, col, False)

		Dim colInterPoleSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterPoleSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterPoleSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterPole, colInterPoleSolidInfoDiff, colInterPoleSolidInfoSelf, col, False)

		Dim colInterHJDSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterHJDSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterHJDSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolidHJD(itemRegion, boardInterElem.colInterHJD, colInterHJDSolidInfoDiff, colInterHJDSolidInfoSelf, col, False)

		Dim colInterTWallSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterTWallSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterTWallSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterTWall, colInterTWallSolidInfoDiff, colInterTWallSolidInfoSelf, col, False)

		Dim colInterGirderSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterGirderSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterGirderSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterGirder, colInterGirderSolidInfoDiff, colInterGirderSolidInfoSelf, col, False)

		Dim colInterJsjSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterJsjSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterJsjSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterJsj, colInterJsjSolidInfoDiff, colInterJsjSolidInfoSelf, col, False)

		Dim colInterDGSolidInfo As List(Of SolidInfo) = Nothing
		Dim colInterDGSolidInfoDiff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterDGSolidInfoSelf As List(Of SolidInfo) = New List(Of SolidInfo)
		' The DG category has its own split routine, which takes no trailing Boolean argument.
		GetDGInterAndDiffSolid(itemRegion, boardInterElem.colInterDG, colInterDGSolidInfoDiff, colInterDGSolidInfoSelf, col)

		Dim colInterLJYSolidInfo1 As List(Of SolidInfo) = Nothing
		Dim colInterLJYSolidInfo1Diff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colInterLJYSolidInfo1Self As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterLJY, colInterLJYSolidInfo1Diff, colInterLJYSolidInfo1Self, col, False)

		Dim colSlabEdgeSolidInfo1 As List(Of SolidInfo) = Nothing
		Dim colSlabEdgeSolidInfo1Diff As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colSlabEdgeSolidInfo1Self As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterSlabEdge, colSlabEdgeSolidInfo1Diff, colSlabEdgeSolidInfo1Self, col, False)

		' The board category has only Diff and Self lists. The non-planar branch never handles it,
		' so interBoardModule grows only from planar faces.
		Dim colBoardSolidInfo1 As List(Of SolidInfo) = New List(Of SolidInfo)
		Dim colBoardSolidInfo1Self As List(Of SolidInfo) = New List(Of SolidInfo)
		GetInterAndDiffSolid(itemRegion, boardInterElem.colInterBoard, colBoardSolidInfo1, colBoardSolidInfo1Self, col, False)

		' This flag makes the intersection solids for non-planar faces get built at most once per
		' call, on the first such face, and then reused for every later curved face.
		Dim bFirstCal As Boolean = True

		Dim itemLine1 As Line = Nothing
		Dim itemLine2 As Line = Nothing
		Dim itemOriPt As XYZ = Nothing
		Dim itemVecX As XYZ = Nothing
		Dim itemVecY As XYZ = Nothing
		' xRef and yRef are never changed here, so axisInfo always gets zero for both. xyzRef
		' starts as "顶底" and is passed to GetRelativeCoordinate.
		Dim xRef As Double = 0
		Dim yRef As Double = 0
		Dim xyzRef As String = "顶底"

		Dim axisInfo As New MTJClass.AxisInformation
		For Each curFace As Face In colFace
			If TypeOf curFace Is PlanarFace Then
				Dim bPlaneParallel As Boolean = False
				' The normal is sampled at the middle of the face's UV range. A Z component within
				' PRECISION of +1 or -1 marks a horizontal face. For example, a normal of (0, 0,
				' -1) gives |Z + 1| = 0, so the face counts as parallel.
				If Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z - 1) < PRECISION OrElse Math.Abs(curFace.ComputeNormal(New UV(0.5, 0.5)).Z + 1) < PRECISION Then
					bPlaneParallel = True
				End If
				' If no local coordinate system can be built for a planar face, the face is
				' skipped and adds no area. One axisInfo object is reused, and its fields are
				' overwritten for each face that succeeds.
				If CalcGeometry3D.GetRelativeCoordinate(curFace, itemLine1, itemLine2, itemOriPt, itemVecX, itemVecY, xyzRef) Then
					axisInfo.axisX = itemLine1
					axisInfo.axisY = itemLine2
					axisInfo.originPt = itemOriPt
					axisInfo.vectorX = itemVecX
					axisInfo.vectorY = itemVecY
					axisInfo.yRef = yRef
					axisInfo.xRef = xRef
					axisInfo.xyzRef = xyzRef
				Else
					Continue For
				End If

				Dim colROI As GraphicsWithHole()
				colROI = Nothing
				' Horizontal faces are turned into 2D regions without a local frame. All other
				' planar faces are mapped through axisInfo, so overlaps are measured in that
				' face's own plane.
				If bPlaneParallel Then
					CalcTransform.TransformFaceToAreaGraphy(curFace, colROI)
				Else
					CalcTransform.TransformFaceToAreaGraphy(curFace, axisInfo, colROI)
				End If

				If colROI IsNot Nothing Then
					' Each region with holes is handled on its own, and its overlap list starts
					' empty on every pass.
					For Each curHoleGraphy As GraphicsWithHole In colROI
						Dim colBasicOverObjClass1 As List(Of BasicOverObjClass1) = Nothing
						' Every call adds to the same colBasicOverObjClass1 list and tags what it
						' finds with the code given. That code later chooses the result field in
						' the Select Case below. All seven YZ-type categories use code 1.
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterYZZSolidInfoSelf, colInterYZZSolidInfoDiff, axisInfo, 1, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterYZLSolidInfoSelf, colInterYZLSolidInfoDiff, axisInfo, 1, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterYZQSolidInfoSelf, colInterYZQSolidInfoDiff, axisInfo, 1, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterYZBSolidInfoSelf, colInterYZBSolidInfoDiff, axisInfo, 1, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterYZYTBSolidInfoSelf, colInterYZYTBSolidInfoDiff, axisInfo, 1, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterYZKTBSolidInfoSelf, colInterYZKTBSolidInfoDiff, axisInfo, 1, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterYZLSolidInfo1Self, colInterYZLSolidInfo1Diff, axisInfo, 1, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterMTJSolidInfoSelf, colInterMTJSolidInfoDiff, axisInfo, 2, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterDLJCSolidInfoSelf, colInterDLJCSolidInfoDiff, axisInfo, 3, colBasicOverObjClass1)
						'区域面方式求与zdsolid的相交面积
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterZDSolidInfoSelf, colInterZDSolidInfoDiff, axisInfo, 4, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterJCLSolidInfoSelf, colInterJCLSolidInfoDiff, axisInfo, 5, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterTXJCSolidInfoSelf, colInterTXJCSolidInfoDiff, axisInfo, 6, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterSBJCSolidInfoSelf, colInterSBJCSolidInfoDiff, axisInfo, 7, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterZMSolidInfoSelf, colInterZMSolidInfoDiff, axisInfo, 8, colBasicOverObjClass1)
						'区域面方式求与桩solid的相交面积
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterPoleSolidInfoSelf, colInterPoleSolidInfoDiff, axisInfo, 9, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterHJDSolidInfoSelf, colInterHJDSolidInfoDiff, axisInfo, 10, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterTWallSolidInfoSelf, colInterTWallSolidInfoDiff, axisInfo, 11, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterGirderSolidInfoSelf, colInterGirderSolidInfoDiff, axisInfo, 12, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterJsjSolidInfoSelf, colInterJsjSolidInfoDiff, axisInfo, 13, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterDGSolidInfoSelf, colInterDGSolidInfoDiff, axisInfo, 14, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colInterLJYSolidInfo1Self, colInterLJYSolidInfo1Diff, axisInfo, 15, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colSlabEdgeSolidInfo1Self, colSlabEdgeSolidInfo1Diff, axisInfo, 16, colBasicOverObjClass1)
						GetAreaGraphyParam(curHoleGraphy, curFace, bPlaneParallel, colBoardSolidInfo1Self, colBoardSolidInfo1, axisInfo, 17, colBasicOverObjClass1)

						' A region that overlaps nothing in any category adds no area and no ids.
						If colBasicOverObjClass1 Is Nothing OrElse colBasicOverObjClass1.Count = 0 Then
							Continue For
						End If

						' The region itself is wrapped with priority 0 so GetModuleOverObj can
						' resolve the tagged overlaps against it.
						Dim curHoleUnion As New BasicOverObjClass1
						curHoleUnion.priority = 0
						curHoleUnion.obj = curHoleGraphy

						Dim colOverObj As List(Of BasicOverObjClass) = Nothing
						' GetModuleOverObj returns the overlap pieces, each with the priority and
						' element id used below.
						GetModuleOverObj(curHoleUnion, colBasicOverObjClass1, colOverObj)

						If colOverObj IsNot Nothing AndAlso colOverObj.Count <> 0 Then
							For Each curOverObjClass In colOverObj
								' The computed area is divided by 1,000 twice, so a CalcArea of
								' 2,500,000 adds 2.5 to the field.
								Dim itemArea As Double = curOverObjClass.obj.CalcArea / 1000 / 1000
								Select Case curOverObjClass.priority
									Case 1
										Dim itemComponentName As String
										' Code 1 covers seven categories, so the element's
										' component class name picks the field. "YZ牵板" and "YZT牵板"
										' both go to interYZQModule, and any other name adds no
										' area, though its id is still recorded below.
										itemComponentName = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(curOverObjClass.id)), PubModule.m_doc)
										If itemComponentName = "YZ竖板" Then
											boardModuleInfo.interYZZModule += itemArea
										ElseIf itemComponentName = "YZ立板" Then
											boardModuleInfo.interYZLModule += itemArea
										ElseIf itemComponentName = "YZ牵板" OrElse itemComponentName = "YZT牵板" Then
											boardModuleInfo.interYZQModule += itemArea
										ElseIf itemComponentName = "YZ变板" Then
											boardModuleInfo.interYZBModule += itemArea
										ElseIf itemComponentName = "YZ异形板" Then
											boardModuleInfo.interYZYTBModule += itemArea
										ElseIf itemComponentName = "YZ空调板" Then
											boardModuleInfo.interYZKTBModule += itemArea
										ElseIf itemComponentName = "YZ龙骨组合板" Then
											boardModuleInfo.interYZLTModule += itemArea
										End If
									Case 2
										boardModuleInfo.interMTJModule += itemArea
									Case 3
										boardModuleInfo.interDLJCModule += itemArea
									Case 4
										boardModuleInfo.interZDModule += itemArea
									Case 5
										boardModuleInfo.interJCLModule += itemArea
									Case 6
										boardModuleInfo.interTXJCModule += itemArea
									Case 7
										boardModuleInfo.interSBJCModule += itemArea
									Case 8
										boardModuleInfo.interZMModule += itemArea
									Case 9
										boardModuleInfo.interPoleModule += itemArea
									Case 10
										boardModuleInfo.interHJDModule += itemArea
									Case 11
										boardModuleInfo.interTWallModule += itemArea
									Case 12
										boardModuleInfo.interGirderModule += itemArea
									Case 13
										boardModuleInfo.interJSJModule += itemArea
									Case 14
										boardModuleInfo.interDGModule += itemArea
									Case 15
										boardModuleInfo.interLJYModule += itemArea
									Case 16
										boardModuleInfo.interSlabEdgeModule += itemArea
									Case 17
										boardModuleInfo.interBoardModule += itemArea
								End Select

								' Collection.Add throws if a key is already present. This check
								' records each overlapping element id only once, even when that
								' element overlaps several faces or regions.
								If Not col3DCheckId.Contains(curOverObjClass.id.ToString()) Then
									col3DCheckId.Add(curOverObjClass.id, curOverObjClass.id.ToString())
								End If
							Next
						End If
					Next
				End If
			Else
				' These lists are built here rather than before the loop, so elements whose faces
				' are all planar never pay for computing them.
				If bFirstCal Then
					colInterYZZSolidInfo = GetInterSolidYZZ(boardInterElem.colInterYZZ, itemRegion, col, False)
					colInterYZLSolidInfo = GetInterSolidYZL(boardInterElem.colInterYZL, itemRegion, col, False)
					colInterYZQSolidInfo = GetInterSolidYZQ(boardInterElem.colInterYZQ, itemRegion, col, False)
					colInterYZBSolidInfo = GetInterSolidYZB(boardInterElem.colInterYZB, itemRegion, col, False)
					colInterYZYTBSolidInfo = GetInterSolidYZYTB(boardInterElem.colInterYZYTB, itemRegion, col, False)
					colInterYZKTBSolidInfo = GetInterSolidYZKTB(boardInterElem.colInterYZKTB, itemRegion, col, False)
					' The YZLT, MTJ, DLJC and most later categories use the generic GetInterSolid.
					' YZ-type categories and HJD have their own routines, and the board category
					' is not built at all.
					colInterYZLSolidInfo1 = GetInterSolid(boardInterElem.colInterYZLT, itemRegion, col, False)
					colInterMTJSolidInfo = GetInterSolid(boardInterElem.colInterMTJ, itemRegion, col, False)
					colInterDLJCSolidInfo = GetInterSolid(boardInterElem.colInterDLJC, itemRegion, col, False)
					colInterZDSolidInfo = GetInterSolid(boardInterElem.colInterZD, itemRegion, col, False)
					colInterJCLSolidInfo = GetInterSolid(boardInterElem.colInterJCL, itemRegion, col, False)
					colInterTXJCSolidInfo = GetInterSolid(boardInterElem.colInterTXJC, itemRegion, col, False)
					colInterSBJCSolidInfo = GetInterSolid(boardInterElem.colInterSBJC, itemRegion, col, False)
					colInterZMSolidInfo = GetInterSolid(boardInterElem.colInterZM, itemRegion, col, False)
					colInterPoleSolidInfo = GetInterSolid(boardInterElem.colInterPole, itemRegion, col, False)
					colInterHJDSolidInfo = GetInterSolidHJD(boardInterElem.colInterHJD, itemRegion, col, False)
					colInterTWallSolidInfo = GetInterSolid(boardInterElem.colInterTWall, itemRegion, col, False)
					colInterGirderSolidInfo = GetInterSolid(boardInterElem.colInterGirder, itemRegion, col, False)
					colInterJsjSolidInfo = GetInterSolid(boardInterElem.colInterJsj, itemRegion, col, False)
					colInterDGSolidInfo = GetInterSolid(boardInterElem.colInterDG, itemRegion, col, False)
					colInterLJYSolidInfo1 = GetInterSolid(boardInterElem.colInterLJY, itemRegion, col, False)
					colSlabEdgeSolidInfo1 = GetInterSolid(boardInterElem.colInterSlabEdge, itemRegion, col, False)
					bFirstCal = False
				End If

				' For each non-planar face, GetNeedSubArea returns one area per category and it is
				' added straight to the field, with no division by 1,000 as in the planar branch.
				' It is called for the same categories as above, except the board.
				boardModuleInfo.interYZZModule += GetNeedSubArea(curFace, colInterYZZSolidInfo, True)
				boardModuleInfo.interYZLModule += GetNeedSubArea(curFace, colInterYZLSolidInfo, True)
				boardModuleInfo.interYZQModule += GetNeedSubArea(curFace, colInterYZQSolidInfo, True)
				boardModuleInfo.interYZBModule += GetNeedSubArea(curFace, colInterYZBSolidInfo, True)
				boardModuleInfo.interYZYTBModule += GetNeedSubArea(curFace, colInterYZYTBSolidInfo, True)
				boardModuleInfo.interYZKTBModule += GetNeedSubArea(curFace, colInterYZKTBSolidInfo, True)
				boardModuleInfo.interYZLTModule += GetNeedSubArea(curFace, colInterYZLSolidInfo1, True)
				boardModuleInfo.interMTJModule += GetNeedSubArea(curFace, colInterMTJSolidInfo, True)
				boardModuleInfo.interDLJCModule += GetNeedSubArea(curFace, colInterDLJCSolidInfo, True)
				boardModuleInfo.interZDModule += GetNeedSubArea(curFace, colInterZDSolidInfo, True)
				boardModuleInfo.interJCLModule += GetNeedSubArea(curFace, colInterJCLSolidInfo, True)
				boardModuleInfo.interTXJCModule += GetNeedSubArea(curFace, colInterTXJCSolidInfo, True)
				boardModuleInfo.interSBJCModule += GetNeedSubArea(curFace, colInterSBJCSolidInfo, True)
				boardModuleInfo.interZMModule += GetNeedSubArea(curFace, colInterZMSolidInfo, True)
				boardModuleInfo.interPoleModule += GetNeedSubArea(curFace, colInterPoleSolidInfo, True)
				boardModuleInfo.interHJDModule += GetNeedSubArea(curFace, colInterHJDSolidInfo, True)
				boardModuleInfo.interTWallModule += GetNeedSubArea(curFace, colInterTWallSolidInfo, True)
				boardModuleInfo.interJSJModule += GetNeedSubArea(curFace, colInterJsjSolidInfo, True)
				boardModuleInfo.interGirderModule += GetNeedSubArea(curFace, colInterGirderSolidInfo, True)
				boardModuleInfo.interLJYModule += GetNeedSubArea(curFace, colInterLJYSolidInfo1, True)
				boardModuleInfo.interSlabEdgeModule += GetNeedSubArea(curFace, colSlabEdgeSolidInfo1, True)
				boardModuleInfo.interDGModule += GetNeedSubArea(curFace, colInterDGSolidInfo, True)
			End If

		Next

		' The errors are reported for curEle, not for the elem parameter, under CalcItem. This
		' line is reached only when the face list was not empty.
		AddErrorInfo(curEle, col, CalcItem)
		Return boardModuleInfo
	End Function

End Class
