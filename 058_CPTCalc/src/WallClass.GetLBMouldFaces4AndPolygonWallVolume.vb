' Collects the formwork faces of a hosted sweep's solid, finds the wall volume it shares with
' crossing walls, and measures how far columns and two classes of crossing components overlap the
' current element. Areas and volumes leave in square or cubic millimetres because Revit's internal
' feet are multiplied by 304.8 once per dimension. GetLBMouldFaces4 sorts faces by normal into
' top, bottom, side and end groups. GetPolygonWallVolume removes pole solids, intersects the rest
' with selected crossing walls, and appends those pieces to the caller's pole and wall
' collections. The methods read class state such as curEle, colFloor, m_doc, upheight and
' downHeight.
Imports System.Math
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB.Electrical
Imports ElementType = Autodesk.Revit.DB.ElementType
Imports System.Linq
Imports CadLib
Imports System.Windows.Forms
Imports Element = Autodesk.Revit.DB.Element
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports CadLib.ConversionClass

Partial Public Class WallClass
	Inherits BaoWenDecorateBase

	''' <summary>
	''' Returns Nothing when the element or solid is missing. templeteArea, dtArea and the face
	''' collections are ByRef and only added to, so totals build on whatever the caller passes in.
	''' </summary>
	Private Function GetLBMouldFaces4(elem As Element, s As Solid,
		ByRef templeteArea As Double, ByRef dtArea As Double, ByRef dtFaces As Collection,
		ByRef topestFaces As Collection,
		ByRef lowestFaces As Collection,
		isNeedTop As Boolean,
		isNeedDt As Boolean,
		isaddtop As Boolean,
		isaddlow As Boolean) As Collection
		If (elem Is Nothing) OrElse (s Is Nothing) Then
			Return Nothing
		End If
		Dim reVal As New Collection
		If dtFaces Is Nothing Then dtFaces = New Collection
		Dim curid = curEle.Id.IntegerValue
		Dim colGWallInfo As New Collection
		Dim hasFound As Boolean = False
		' Only the first floor that has any edge the sweep references is used. Each referenced
		' edge yields a WallInfo holding the curve midpoint and its end-to-start direction, which
		' later orients the side faces.
		For Each obj As Element In colFloor
			Dim s0 As Solid = ExtraSolid(obj)
			For Each se As Edge In s0.Edges
				Dim crv As Curve = CType(elem, HostedSweep).ReferenceCurve(se.Reference)
				If crv IsNot Nothing Then
					hasFound = True
					Dim host As HostObject = CType(obj, HostObject)

					Dim wi As New BaseGraphy.WallInfo
					Dim p1 = crv.GetEndPoint(0)
					Dim p2 = crv.GetEndPoint(1)
					wi.orgin = (p1 + p2) / 2
					wi.direction = p1 - p2
					If TypeOf crv Is Line Then
						wi.isArc = False
					Else
						wi.isArc = True
					End If
					colGWallInfo.Add(wi)
				End If
			Next
			If hasFound Then
				Exit For
			End If
		Next
		Dim topest As Double = 0
		' Starting at Integer.MaxValue makes the first downward face always become the lowest.
		Dim lowest As Double = Integer.MaxValue
		For Each f As Face In s.Faces
			If TypeOf f Is PlanarFace Then
				Dim pf As PlanarFace = CType(f, PlanarFace)
				' The normal is sampled at the middle of the face's parameter range, and PRECISION
				' decides whether its Z equals +1 (top) or -1 (bottom).
				Dim pz As XYZ = f.ComputeNormal(New UV(0.5, 0.5))
				If Abs(pz.Z - 1) < PRECISION Then
					Dim p1 As XYZ = f.Evaluate(New UV(0.5, 0.5))
					If topestFaces Is Nothing Then
						topest = p1.Z
						topestFaces = New Collection
						topestFaces.Add(f)
					ElseIf Abs(p1.Z - topest) < PRECISION Then
						topestFaces.Add(f)
					ElseIf p1.Z > topest Then
						If isaddtop Then
							For Each tf As Face In topestFaces
								reVal.Add(tf)
								templeteArea += tf.Area * 304.8 * 304.8
							Next
						End If
						topest = p1.Z
						topestFaces = New Collection
						topestFaces.Add(f)
					Else
						If isaddtop Then
							reVal.Add(f)
							templeteArea += f.Area * 304.8 * 304.8
						End If
					End If
				ElseIf Abs(pz.Z + 1) < PRECISION Then
					Dim p1 As XYZ = f.Evaluate(New UV(0.5, 0.5))
					If isaddlow Then
						reVal.Add(f)
						templeteArea += f.Area * 304.8 * 304.8
					End If
					' Faces level with the current lowest are grouped. A lower face starts a new
					' group, so lowestFaces ends up holding only the bottommost faces.
					If Abs(p1.Z - lowest) < PRECISION Then
						lowestFaces.Add(f)
					ElseIf p1.Z < lowest Then
						lowest = p1.Z
						lowestFaces = New Collection
						lowestFaces.Add(f)
					End If
				Else
					' A side face is matched to the WallInfo whose midpoint, lifted to the face
					' origin's Z, lies closest to the face plane.
					Dim nearWallInfo As BaseGraphy.WallInfo = Nothing
					Dim dis As Double = Integer.MaxValue
					For Each wi As BaseGraphy.WallInfo In colGWallInfo
						Dim cdis As Double = CalcPointToFaceDistance(pf, wi.orgin + XYZ.BasisZ * pf.Origin.Z)
						If nearWallInfo Is Nothing Then
							nearWallInfo = wi
							dis = cdis
						ElseIf dis > cdis Then
							nearWallInfo = wi
							dis = cdis
						End If
					Next
					' A normal perpendicular to the edge direction marks a long side face that
					' always counts as formwork. A normal parallel or opposite to it (angle 0 or
					' π) marks an end face that counts toward dtArea only when isNeedDt is set.
					' Faces with no matching WallInfo are dropped.
					If nearWallInfo IsNot Nothing AndAlso Abs(pz.AngleTo(nearWallInfo.direction) - Math.PI / 2) < PRECISION Then
						reVal.Add(f)
						templeteArea += f.Area * 304.8 * 304.8
					ElseIf nearWallInfo IsNot Nothing AndAlso ((Abs(pz.AngleTo(nearWallInfo.direction)) < PRECISION) OrElse Abs(pz.AngleTo(nearWallInfo.direction) - Math.PI) < PRECISION) Then
						If isNeedDt Then
							reVal.Add(f)
							dtFaces.Add(f)
							dtArea += f.Area * 304.8 * 304.8
						End If
					End If
				End If
			Else
				' Every non-planar face counts as formwork without any test.
				reVal.Add(f)
				templeteArea += f.Area * 304.8 * 304.8
			End If
		Next


		' The topmost faces are held back until here, so isNeedTop alone decides whether they are
		' counted.
		If isNeedTop Then
			For Each f As Face In topestFaces
				reVal.Add(f)
				templeteArea += f.Area * 304.8 * 304.8
			Next
		End If

		Return reVal
	End Function
	''' <summary>
	''' Adds up the areas of the regions where the wall and pole graphics overlap and multiplies by
	''' crossHeight. Returns 0 when there is no overlap.
	''' </summary>
	Private Function GetOverlayVolume(poleObj As GraphicsBlock, wallAreaObj As GraphicsBlock, crossHeight As Integer) As Double
		Dim area As Double = 0
		Dim gs As GraphicsBlock() = Nothing
		GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, wallAreaObj, poleObj, gs)
		If gs Is Nothing Then
			Return 0
		End If
		For Each g As GraphicsBlock In gs
			area += g.CalcArea
		Next
		Return area * crossHeight
	End Function

	''' <summary>
	''' Appends pt by growing the array one slot per call. ReDim Preserve copies the array each
	''' time.
	''' </summary>
	Private Sub GetPolePtOnSect(pt As PointDouble, ByRef polePs As PointDouble())
		If polePs Is Nothing Then
			ReDim polePs(0)
		Else
			ReDim Preserve polePs(polePs.Length)
		End If
		polePs(polePs.Length - 1) = pt
	End Sub

	''' <summary>
	''' Returns 0 and leaves colPoleSolid untouched when there are no crossing walls. colWallSolid
	''' is reset before the isDeduction check, so it comes back empty when deduction is off.
	''' </summary>
	Private Function GetPolygonWallVolume(elem As Element, unionSolid As Solid, colCrossWall As Collection, isDeduction As Boolean,
									ByRef colPoleSolid As Collection, ByRef colWallSolid As Collection) As Double
		Dim totalVolume As Double = 0
		If colCrossWall Is Nothing OrElse colCrossWall.Count = 0 Then
			Return 0
		End If
		colWallSolid = New Collection
		If Not isDeduction Then
			Return 0
		End If
		Dim tmpWallList As New Collection
		Dim judge As New Judgement
		Dim spycn = ElevationLib.MemoryProperDataClass.GetComponentClassName(elem, m_doc, AddressOf getspybyname)
		' When elem's class passes IsTWall, only crossing T walls with a larger id are kept.
		' Otherwise all T walls are kept, plus other walls with a larger id. The id comparison
		' makes only one member of each such pair deduct the shared volume.
		For Each obj As Element In colCrossWall
			If judge.IsTWall(spycn) Then
				If IsTWall(obj) AndAlso obj.Id.IntegerValue > elem.Id.IntegerValue Then
					tmpWallList.Add(obj)
				End If
			Else
				If (IsTWall(obj)) Then
					tmpWallList.Add(obj)
				Else
					If obj.Id.IntegerValue > elem.Id.IntegerValue Then
						tmpWallList.Add(obj)
					End If
				End If
			End If
		Next
		If Not colPoleSolid Is Nothing AndAlso colPoleSolid.Count > 0 Then
			' Subtracting the pole solids first stops volume already given to poles from being
			' deducted again. Differences of 0.01 cubic feet or less are ignored.
			Dim diffSolid = GetDifferenceSolid(unionSolid, colPoleSolid)
			If Not diffSolid Is Nothing AndAlso diffSolid.Volume > 0.01 Then
				Dim intersectSolids = GetSolidIntersectSolid(diffSolid, tmpWallList)
				If Not intersectSolids Is Nothing AndAlso intersectSolids.Count > 0 Then
					For Each sd As Solid In intersectSolids
						' One cubic foot is 304.8³ ≈ 28,316,847 cubic millimetres.
						totalVolume += sd.Volume * 304.8 * 304.8 * 304.8
					Next
				End If
			End If
		Else
			' colPoleSolid is now empty, so the second pass below also takes its else branch and
			' intersects the undivided union solid.
			colPoleSolid = New Collection
			Dim intersectSolids = GetSolidIntersectSolid(unionSolid, tmpWallList)
			If Not intersectSolids Is Nothing AndAlso intersectSolids.Count > 0 Then
				For Each sd As Solid In intersectSolids
					totalVolume += sd.Volume * 304.8 * 304.8 * 304.8
				Next
			End If
		End If
		'墙交的其他墙
		Dim tmpWallList2 As New Collection

		For Each obj As Element In tmpWallList
			tmpWallList2.Add(obj)
		Next
		If Not colPoleSolid Is Nothing AndAlso colPoleSolid.Count > 0 Then
			Dim diffSolid = GetDifferenceSolid(unionSolid, colPoleSolid)
			If Not diffSolid Is Nothing AndAlso diffSolid.Volume > 0.01 Then
				Dim intersectSolids = GetSolidIntersectSolid(diffSolid, tmpWallList2)
				If Not intersectSolids Is Nothing AndAlso intersectSolids.Count > 0 Then
					For Each sd As Solid In intersectSolids
						' Each intersected piece goes into both output collections, so later calls
						' subtract it as pole volume.
						colPoleSolid.Add(sd)
						colWallSolid.Add(sd)
					Next
				End If
			End If
		Else
			colPoleSolid = New Collection
			Dim intersectSolids = GetSolidIntersectSolid(unionSolid, tmpWallList2)
			If Not intersectSolids Is Nothing AndAlso intersectSolids.Count > 0 Then
				For Each sd As Solid In intersectSolids
					colPoleSolid.Add(sd)
					colWallSolid.Add(sd)
				Next
			End If
		End If
		Return totalVolume
	End Function

	''' <summary>
	''' Sums the lengths of the parts of qfgObj that overlap the area graphic of each column
	''' (structural or architectural) linked to curEle. Columns with no graphic or zero area are
	''' skipped.
	''' </summary>
	Private Function GetQFGPoleLen(qfgObj As GraphicsBlock) As Double
		Dim len As Double = 0
		Dim eleId = GetElementElevationID(m_doc, curEle)
		Dim colQFG = BaseGraphy.GetAllLinkElementWithTwoCategory(m_doc, GetType(FamilyInstance), BuiltInCategory.OST_StructuralColumns, BuiltInCategory.OST_Columns, curEle)
		If colQFG Is Nothing OrElse colQFG.Count = 0 Then
			Return len
		End If
		For Each obj As Element In colQFG
			Dim qg As GraphicsBlock = Nothing
			Dim solid = ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, obj, qg)
			If qg Is Nothing OrElse qg.CalcArea = 0 Then
				Continue For
			End If
			Dim retQG As GraphicsBlock() = Nothing
			OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, qfgObj, qg, retQG)
			If Not IsNothing(retQG) Then
				For Each q1 In retQG
					len += q1.CalcLen
				Next
			End If
		Next
		Return len
	End Function

	''' <summary>
	''' qlHeight and flHeight only ever grow, so the caller has to set their starting values.
	''' </summary>
	Private Sub GetQFHeight(colCrossQF As Collection, ByRef qlHeight As Integer, ByRef flHeight As Integer)
		If (colCrossQF Is Nothing) OrElse (colCrossQF.Count = 0) Then
			Return
		End If
		Dim areaG As GraphicsBlock = Nothing
		' When the current element is not a wall, areaG stays Nothing and only the parallel test
		' filters the crossing components.
		Dim wall As Wall = TryCast(curEle, Wall)
		If wall IsNot Nothing Then
			areaG = GetWallGraphy(curEle)
		End If
		For Each de As Element In colCrossQF
			Dim spycn = ElevationLib.MemoryProperDataClass.GetComponentClassName(de, m_doc, AddressOf getspybyname)
			If spycn = gcstQuanLiang OrElse spycn = gcstFangHuiSheShi Then
				Dim g = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, de)
				If LayerObjectClass.IsParallelObj(g, CurGraphy) Then
					If areaG Is Nothing OrElse OverlayClass.IsLineOverAreaGraphy(g, areaG) Then
						Dim lx As Integer = 0
						Dim up As Integer, down As Integer
						ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, de, up, down)
						' lx comes from BaseGraphy.IsCross, which compares the component's up/down
						' heights with the current element's upheight/downHeight. It is added only
						' when IsCross returns True.
						If BaseGraphy.IsCross(upheight, downHeight, down, up, lx) Then
							If Not ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, de) Is Nothing Then
								If spycn = gcstQuanLiang Then
									qlHeight += lx
								ElseIf spycn = gcstFangHuiSheShi Then
									flHeight += lx
								End If
							End If
						End If
					End If
				End If
			End If
		Next
	End Sub

End Class
