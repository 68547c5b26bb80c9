' Derives profile loops at the mid-thickness of a wall by working on a temporary copy shifted 2000
' units along X. Edge loops from one face of each wall solid are moved half the wall width, then
' split into loops that touch a base outline and loops that do not. Touching loops are merged,
' stripped of outline curves, regrouped into joined chains, and each chain is closed with a line
' or arc. The copy is deleted and every curve is shifted back by the same 2000. Because the
' document is edited with CopyElements and Delete, the caller must already hold an open
' transaction.
Option Strict Off
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports System.Collections.Generic
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Imports RevitGeometryLib
Imports System.Math
Imports System
Partial Public Class GeometryClass



	''' <summary>
	''' Revit中将墙转换为CurveArrArray
	''' </summary>
	Public Shared Function GetCurveArrFromWallExNoTransaction(ByVal doc As Document, ByVal app As Application, ByVal wall As Wall) As CurveArrArray

		' tempWall is the copy; all geometry is read from it and it is deleted at the end, so the
		' original wall is not edited here.
		Dim tempWall As Wall = Nothing
		Try
			Dim ceis As New List(Of ElementId)
			ceis.Add(wall.Id)
			Dim newId_1 As ElementId = ElementTransformUtils.CopyElements(doc, ceis, New XYZ(2000, 0, 0)).First()
			tempWall = doc.GetElement(newId_1)
		Catch ex As Exception
			' If the copy cannot be made, an empty result is returned and nothing else runs.
			Return New CurveArrArray()
		Finally
		End Try

		Dim edgeLoops As New EdgeArrayArray()
		Dim curvesArr As New CurveArrArray()
		Dim reCurvesArr As New CurveArrArray()

		'获得Geometry
		Dim geoOption As Options = app.Create.NewGeometryOptions
		geoOption.ComputeReferences = True

		Dim geoElement As GeometryElement = Nothing
		Try
			geoElement = tempWall.Geometry(geoOption)
		Catch ex As Exception
			' The copy already exists at this point, so it is removed before returning empty.
			doc.Delete(tempWall.Id)
			Return New CurveArrArray()
		End Try

		Dim geoEnum As System.Collections.IEnumerator = geoElement.GetEnumerator
		' The location curve's type, Line or Arc, picks which offsetting branch runs and later how
		' chains are closed; any other type adds no loops.
		Dim locationCurve As Curve = GeometryGraphy.GetLocationCurve(tempWall)
		While geoEnum.MoveNext
			Dim tempSolid As Solid = TryCast(geoEnum.Current, Solid)
			If tempSolid Is Nothing Then Continue While
			' A solid this small is skipped.
			If tempSolid.Volume < 0.001 Then
				Continue While
			End If
			' edgeLoops is reset for each solid so loops of earlier solids are not offset and
			' appended again.
			edgeLoops = New EdgeArrayArray()

			Dim fa_itor As FaceArrayIterator = tempSolid.Faces.ForwardIterator

			If locationCurve.[GetType]() Is GetType(Line) Then
				Dim normal As XYZ
				' Only the first face returned by the iterator is used; if it is not planar, this
				' solid adds no loops.
				fa_itor.MoveNext()
				Dim pln_face As PlanarFace = TryCast(fa_itor.Current, PlanarFace)
				If pln_face IsNot Nothing Then
					' Half the wall width against the face normal sampled at UV (0.5, 0.5); for
					' width 0.5 and normal (0,1,0) every edge is shifted by (0,-0.25,0).
					normal = -tempWall.Width * pln_face.ComputeNormal(New UV(0.5, 0.5)) / 2
					Dim eal_itor As EdgeArrayArrayIterator = pln_face.EdgeLoops.ForwardIterator
					While eal_itor.MoveNext
						Dim ea As EdgeArray = TryCast(eal_itor.Current, EdgeArray)
						If ea IsNot Nothing Then
							edgeLoops.Append(ea)
						End If
					End While
				End If
				' 移动face
				'第一个是外沿
				'其他的是内沿
				For Each el As EdgeArray In edgeLoops
					Dim ca As New CurveArray
					For Each e As Edge In el
						ca.Append(e.AsCurve.CreateTransformed(Transform.CreateTranslation(normal)))
					Next
					curvesArr.Append(ca)
				Next

			ElseIf locationCurve.[GetType]() Is GetType(Arc) Then

				' 弧
				Dim lstCylindricalFace As New List(Of CylindricalFace)
				While fa_itor.MoveNext
					Dim cylFace As CylindricalFace = TryCast(fa_itor.Current, CylindricalFace)
					If cylFace IsNot Nothing Then
						lstCylindricalFace.Add(cylFace)
					End If

				End While

				' 获得arc的内外圆心和半径
				Dim cf As CylindricalFace = lstCylindricalFace(0)
				' 获得弧的edgeArray
				Dim eal_itor As EdgeArrayArrayIterator = cf.EdgeLoops.ForwardIterator
				' Only the first cylindrical face found is offset.
				While eal_itor.MoveNext
					Dim ea As EdgeArray = TryCast(eal_itor.Current, EdgeArray)
					If ea IsNot Nothing Then
						edgeLoops.Append(ea)
					End If
				End While

				Dim locArc As Arc = locationCurve
				Dim centerPt As XYZ = locArc.Center
				Dim outerR As Double = locArc.Radius
				' innerR is half the wall width and is used as an offset distance, not as a
				' radius.
				Dim innerR As Double = tempWall.Width / 2
				' On a curved wall an arc edge cannot simply be translated. Each edge is rebuilt
				' from its own ends and midpoint, shifted half the width along the radius toward
				' the location arc. Line edges become chords and arc edges become three-point arcs.
				For Each el As EdgeArray In edgeLoops

					Dim ca As New CurveArray
					' 内外偏移arc
					' 如果是line可以CreateTransformed(Transform.CreateTranslation(normal))，但arc不行
					For Each e As Edge In el

						Dim eCurve As Curve = e.AsCurve
						Dim centerPtOnCurve As XYZ = GeometryGraphy.GetCenterPtForCurve(eCurve)
						' Vectors from the location arc's centre to each end, taken at the end's
						' own height so they stay horizontal.
						Dim inerS As XYZ = eCurve.GetEndPoint(0) - New XYZ(centerPt.X, centerPt.Y, eCurve.GetEndPoint(0).Z)
						Dim inerE As XYZ = eCurve.GetEndPoint(1) - New XYZ(centerPt.X, centerPt.Y, eCurve.GetEndPoint(1).Z)

						Dim centerS As XYZ = centerPtOnCurve - New XYZ(centerPt.X, centerPt.Y, centerPtOnCurve.Z)

						Dim distanceToR As Double = inerS.GetLength()
						' The start point alone decides the direction for the whole edge: inside
						' the location radius it is pushed outward by half the width, otherwise
						' pulled inward; with radius 10 and width 1, an edge at radius 9.5 moves
						' to 10.
						If distanceToR < outerR Then
							inerS = inerS.Normalize * innerR
							inerE = inerE.Normalize * innerR

							centerS = centerS.Normalize * innerR
						Else
							inerS = inerS.Normalize * (-innerR)
							inerE = inerE.Normalize * (-innerR)

							centerS = centerS.Normalize * (-innerR)
						End If

						Dim newLineS As XYZ = eCurve.GetEndPoint(0) + inerS
						Dim newLineE As XYZ = eCurve.GetEndPoint(1) + inerE

						Dim newArcS As XYZ = centerPtOnCurve + centerS


						' Edges that are neither lines nor arcs are dropped from the loop.
						If TypeOf e.AsCurve Is Line Then
							ca.Append(CreateLine(newLineS, newLineE))
						ElseIf TypeOf e.AsCurve Is Arc Then
							ca.Append(Arc.Create(newLineS, newLineE, newArcS))
						End If

					Next
					curvesArr.Append(ca)
				Next
			End If

		End While

		' wallLower is the wall's base outline. In a family document it is a rectangle made from
		' the location line and the wall height.
		Dim isFamilyDocument As Boolean = False
		If doc.IsFamilyDocument Then
			isFamilyDocument = True
		End If
		Dim wallLower As New CurveArray
		If isFamilyDocument Then
			' In a family document the outline runs along the location curve, up at its end, back
			' along the top and down at its start, closing the rectangle.
			Dim height As Double = CDbl(tempWall.Parameter(BuiltInParameter.WALL_USER_HEIGHT_PARAM).AsDouble)
			Dim shift As XYZ = New XYZ(0, 0, height)

			Dim locCurve As Curve = GeometryGraphy.GetLocationCurve(tempWall)
			Dim locCurve_ceiling As Curve = CreateLine(locCurve.GetEndPoint(1) + shift, locCurve.GetEndPoint(0) + shift)

			Dim line_start As Curve = CreateLine(locCurve.GetEndPoint(1), locCurve_ceiling.GetEndPoint(0))
			Dim line_end As Curve = CreateLine(locCurve_ceiling.GetEndPoint(1), locCurve.GetEndPoint(0))

			wallLower.Append(locCurve)
			wallLower.Append(line_start)
			wallLower.Append(locCurve_ceiling)
			wallLower.Append(line_end)

		Else

			' Otherwise wallLower is handed to GetCurveArrFromWall, and the test below compares
			' against whatever it holds afterwards.
			GetCurveArrFromWall(doc, app, tempWall, wallLower, Nothing)
		End If

		' isRemove marks that reCurvesArr(0) already exists as the merge target for loops touching
		' wallLower.
		Dim isRemove As Boolean = False
		' 去掉底部和上部的
		For Each curves As CurveArray In curvesArr
			Dim each_IsRemove As Boolean = True
			For Each crv As Curve In curves
				' One curve on wallLower is enough: the first such loop is inserted at index 0,
				' and later touching loops are appended into that same entry instead of becoming
				' separate loops.
				If GeometryMath.CurveOnCurveArray(crv, wallLower, False) Then
					' 第一次加入一个曲线
					If Not isRemove Then
						reCurvesArr.Insert(curves, 0)
						isRemove = True
					Else
						For Each curve_1 As Curve In curves
							reCurvesArr(0).Append(curve_1)
						Next
					End If
					each_IsRemove = False
					Exit For
				End If
			Next
			' Loops with no curve on wallLower are kept unchanged after index 0.
			If each_IsRemove Then
				reCurvesArr.Append(curves)
			End If
		Next
		' 处理弧线
		Dim addRecurvesArr As New CurveArrArray
		' Only when the merged entry holds more than four curves are its curves not on wallLower
		' regrouped into chains; the merged entry itself stays in the result.
		If reCurvesArr(0).Size > 4 Then
			Dim tempCurves As New CurveArray
			For Each crv As Curve In reCurvesArr(0)
				If GeometryMath.CurveOnCurveArray(crv, wallLower, False) Then
					Continue For
				Else
					tempCurves.Append(crv)
				End If
			Next
			'合并
			Dim tempCurve As New CurveArray
			Dim ie As Integer = 0
			For Each crv As Curve In tempCurves
				If tempCurve.Size = 0 Then
					tempCurve.Append(crv)
					ie = ie + 1
				Else
					' A curve that joins the previous one extends the current chain; a break
					' starts a new chain.
					If GeometryMath.IsJoinCurves(crv, tempCurve(tempCurve.Size - 1), False, 0) Then
						tempCurve.Append(crv)
					Else
						addRecurvesArr.Append(tempCurve)
						tempCurve = New CurveArray
						tempCurve.Append(crv)
					End If
				End If
			Next
			If tempCurve.Size <> 0 Then
				If addRecurvesArr.Size = 0 Then
					addRecurvesArr.Append(tempCurve)
				Else
					' If the last chain runs into the first chain's first curve, the list wrapped
					' around, so its curves are inserted in order in front of the first chain.
					If GeometryMath.IsJoinCurves(tempCurve(tempCurve.Size - 1), addRecurvesArr(0)(0), False, 0) Then
						Dim ig As Integer = 0
						For Each crv As Curve In tempCurve

							addRecurvesArr(0).Insert(crv, ig)
							ig = ig + 1
						Next
					Else
						addRecurvesArr.Append(tempCurve)
					End If
				End If
			End If
			For Each curveArr As CurveArray In addRecurvesArr
				Dim firstCurve As Curve = curveArr(0)
				Dim lastCurve As Curve = curveArr(curveArr.Size - 1)
				Dim startP As XYZ = firstCurve.GetEndPoint(0)
				Dim endP As XYZ = lastCurve.GetEndPoint(1)
				' Each chain is closed from its first start point to its last end point, with a
				' straight line for line walls.
				If locationCurve.[GetType]() Is GetType(Line) Then
					Dim newLine As Line = CreateLine(startP, endP)
					If newLine IsNot Nothing Then
						curveArr.Append(newLine)
					End If
				ElseIf locationCurve.[GetType]() Is GetType(Arc) Then
					Dim startPZ As Double = startP.Z
					Dim endPZ As Double = endP.Z
					' For arc walls, ends at equal height get an arc about the location centre
					' lifted to that height, through the chord midpoint projected to that radius.
					' AngleTo gives 0 to π, so negative Y flips it: direction (0,-1,0) gives π/2,
					' becomes 3π/2, and the point lands at centre plus (0,-radius,0).
					If GeometryMath.double_equals(startPZ, endPZ) Then
						'同高才是弧
						Dim la As Arc = locationCurve
						Dim newCenter As XYZ = New XYZ(la.Center.X, la.Center.Y, endPZ)
						Dim radius As Double = endP.DistanceTo(newCenter)
						Dim tranMidP As XYZ = (startP + endP) / 2
						Dim dirXY As XYZ = tranMidP - newCenter
						Dim lx As Double = m_XAxis.AngleTo(dirXY)
						If dirXY.Y < 0 Then
							lx = 2 * PI - lx
						End If
						tranMidP = newCenter + New XYZ(System.Math.Cos(lx) * radius, System.Math.Sin(lx) * radius, 0)
						Dim newArc As Arc = Arc.Create(startP, endP, tranMidP)
						curveArr.Append(newArc)
					Else
						' Ends at different heights are joined by a straight line.
						Dim newLine As Line = CreateLine(startP, endP)
						If newLine IsNot Nothing Then
							curveArr.Append(newLine)
						End If
					End If
				End If

			Next


		End If

		' Closed chains are added after the existing loops.
		For Each curves As CurveArray In addRecurvesArr
			reCurvesArr.Append(curves)
		Next
		' The copy is no longer needed once every curve is built.
		doc.Delete(tempWall.Id)

		Dim lastCurvesArr As New CurveArrArray
		' 移动位置 
		For Each Curves As CurveArray In reCurvesArr
			Dim curves_1 As New CurveArray
			For Each crv As Curve In Curves
				' 移动
				crv = crv.CreateTransformed(Transform.CreateTranslation(New XYZ(-2000, 0, 0)))
				curves_1.Append(crv)
			Next
			lastCurvesArr.Append(curves_1)
		Next

		Return lastCurvesArr

	End Function

End Class
