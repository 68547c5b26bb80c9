' Computes girder quantities for a Revit element. One part builds a volume formula for the
' concrete where the girder meets poles and walls. The other part finds the length, the side areas
' and the formwork faces of polygonal girders. GetgirderTJ1 reads four settings from
' PubModule.GirderLTTJParam and returns a readable formula string together with its numeric value.
' The face methods take the element's solid, match the reference faces (leftPf and rightPf, or a
' list of curves) and sort the other faces into top, bottom and side groups whose areas are
' summed. Lengths are converted from Revit's internal feet to millimetres with 304.8, and areas
' with its square.
Imports Autodesk.Revit.DB

Partial Public Class GriderClass
	Inherits BaseGraphy
	''' <summary>
	''' Builds formu as text and val as its number. Each term is width × height × (depth term +
	''' height / tan(angle) / 2) × count × rate, with sizes in metres, and there is one term for the
	''' poles and one for the walls.
	''' </summary>
	Private Sub GetgirderTJ1(ByVal TQD As Integer, ByRef formu As String, ByRef val As Double)
		'木膜混凝土体积
		Dim rate As Double = GetGirderXS(Me.CurGraphy, Me.curEle)
		Dim t0 As Integer = 0
		Dim low As Double = 0
		Dim wall As Double = 0
		Dim angle As Double = 0
		Dim str1 As String = "T0"
		Dim str2 As String = "LOW"
		Dim str3 As String = "WALL"
		Dim str4 As String = "ANGLE"


		' With no settings, angle stays 0, so the method returns early with an empty formula and a
		' zero value.
		If PubModule.GirderLTTJParam Is Nothing OrElse PubModule.GirderLTTJParam.Count = 0 Then
			t0 = 0
			low = 0
			wall = 0
			angle = 0
		Else
			' Item on a missing key or a non-numeric value will fail in these conversions, so all
			' four keys must be present.
			t0 = CInt(PubModule.GirderLTTJParam.Item(str1))
			low = CDbl(PubModule.GirderLTTJParam.Item(str2))
			wall = CDbl(PubModule.GirderLTTJParam.Item(str3))
			angle = CDbl(PubModule.GirderLTTJParam.Item(str4))
		End If

		' Converts degrees to radians for Math.Tan; 45 becomes π/4, whose tangent is 1.
		angle = angle / 360 * Math.PI * 2
		If angle = 0 Then
			formu = ""
			val = 0
			Exit Sub
		End If
		Dim polenum As Integer = 0
		Dim tnum As Integer = 0
		Dim rcd As Integer = 0
		rcd = TQD
		Dim tqdinfo As String = ""
		Dim arrblk() As CadLib.GraphicsBlock = Nothing
		' Clears the stored info first, so a run that finds nothing leaves it empty rather than
		' holding the previous girder's text.
		Me.curValue.TQD = tqdinfo
		' The pole and wall counts and tqdinfo are read only after these two calls, which use rcd
		' and t0.
		GetPoleTQD1(rcd, t0, polenum, arrblk, tqdinfo)
		GetTWallTQD1(rcd, t0, arrblk, tnum, tqdinfo)
		If tqdinfo <> "" Then
			Me.curValue.TQD = tqdinfo
		End If
		If polenum > 0 Then
			' Chooses the depth term: height/1000/wall while half the height exceeds low,
			' otherwise low/1000.
			If Me.height / 2 > low Then
				' The text leaves out a rate factor within 1e-5 of 1, but val always multiplies by
				' rate.
				If Math.Abs(rate - 1) < 0.00001 Then
					formu = CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((Me.height / 1000)) & "/" & CTDbl(wall) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(polenum)
				Else
					formu = CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((Me.height / 1000)) & "/" & CTDbl(wall) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(polenum) & "*" & CTDbl(rate)
				End If
				' Example: width 300, height 600, wall 2, angle 45°, 2 poles, rate 1 gives
				' 0.3×0.6×(0.3+0.3)×2 = 0.216.
				val = Me.width / 1000 * Me.height / 1000 * (Me.height / 1000 / wall + Me.height / 1000 / Math.Tan(angle) / 2) * polenum * rate
			Else
				If Math.Abs(rate - 1) < 0.00001 Then
					formu = CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((low / 1000)) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(polenum)
				Else
					formu = CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((low / 1000)) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(polenum) & "*" & CTDbl(rate)
				End If
				val = Me.width / 1000 * Me.height / 1000 * (low / 1000 + Me.height / 1000 / Math.Tan(angle) / 2) * polenum * rate
			End If
		End If
		' When polenum is 0, formu and val still hold what the caller passed in, and the wall
		' terms are added onto them.
		If tnum > 0 Then

			If Me.height / 2 > low Then
				' The "+" joiner is only written when a pole term already exists.
				If formu = "" Then
					If Math.Abs(rate - 1) < 0.00001 Then
						formu = formu & CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((Me.height / 1000)) & "/" & CTDbl(wall) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(tnum)
					Else
						formu = formu & CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((Me.height / 1000)) & "/" & CTDbl(wall) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(tnum) & "*" & CTDbl(rate)
					End If

					val = val + Me.width / 1000 * Me.height / 1000 * (Me.height / 1000 / wall + Me.height / 1000 / Math.Tan(angle) / 2) * tnum * rate
				Else
					If Math.Abs(rate - 1) < 0.00001 Then
						formu = formu & "+" & CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((Me.height / 1000)) & "/" & CTDbl(wall) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(tnum)
					Else
						formu = formu & "+" & CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((Me.height / 1000)) & "/" & CTDbl(wall) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(tnum) & "*" & CTDbl(rate)
					End If

					val = val + Me.width / 1000 * Me.height / 1000 * (Me.height / 1000 / wall + Me.height / 1000 / Math.Tan(angle) / 2) * tnum * rate
				End If
			Else
				If formu = "" Then
					If Math.Abs(rate - 1) < 0.00001 Then
						formu = formu & CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((low / 1000)) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(tnum)

					Else
						formu = formu & CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((low / 1000)) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(tnum) & "*" & CTDbl(rate)

					End If
					val = val + Me.width / 1000 * Me.height / 1000 * (low / 1000 + Me.height / 1000 / Math.Tan(angle) / 2) * tnum * rate
				Else
					If Math.Abs(rate - 1) < 0.00001 Then
						formu = formu & "+" & CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((low / 1000)) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(tnum)

					Else
						formu = formu & "+" & CTDbl((Me.width / 1000)) & "*" & CTDbl((Me.height / 1000)) & "*(" & CTDbl((low / 1000)) & "+" & CTDbl((Me.height / 1000)) & "/" & CTDbl(Math.Tan(angle)) & "/2)*" & CTDbl(tnum) & "*" & CTDbl(rate)

					End If
					val = val + Me.width / 1000 * Me.height / 1000 * (low / 1000 + Me.height / 1000 / Math.Tan(angle) / 2) * tnum * rate
				End If
			End If
		End If
	End Sub
	'矩形梁夹角为多面体
	Private Sub GetPolygonGirderLengthArea(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByVal leftPf As PlanarFace, ByVal rightPf As PlanarFace,
									 ByRef girderLen As Double, ByRef leftSideArea As Double, ByRef rightSideArea As Double, ByRef dtFace As Collection)
		If TypeOf elem.Location Is LocationCurve Then
			Dim lncl As LocationCurve = elem.Location

			Dim c As Curve = lncl.Curve
			' The location curve length is in feet, so it is scaled to millimetres.
			girderLen = c.Length * 304.8
		End If
		' Only the side faces that are not null are passed on for matching.
		Dim dic As New Collection
		If leftPf IsNot Nothing Then
			dic.Add(leftPf)
		End If
		If rightPf IsNot Nothing Then
			dic.Add(rightPf)
		End If
		dtFace = CalcGeometry3D.GetEqualAppointSizeFace(elem, dic)
		' With fewer than two reference faces, the matching faces are found by
		' GetNonLinearCuttingFace instead.
		If dic.Count < 2 Then
			CalcGeometry3D.GetNonLinearCuttingFace(m_doc, app, elem, dtFace)
		End If
		' If no faces are found, girderLen and both areas keep their incoming values.
		If dtFace Is Nothing OrElse dtFace.Count = 0 Then
		ElseIf dtFace.Count >= 2 Then
			' Collection is 1-based, so items 1 and 2 are the first two matched faces.
			leftSideArea = CType(dtFace.Item(1), Face).Area * 304.8 * 304.8
			rightSideArea = CType(dtFace.Item(2), Face).Area * 304.8 * 304.8
			' A length near zero means there was no usable location curve, so the length is taken
			' from the bottom face.
			If girderLen < 0.0001 Then
				Dim inspf As PlanarFace = UnregularGirder.GetGirderInstanceDownPlanarFace(m_doc, Me.curEle)
				If inspf IsNot Nothing Then
					Dim itor As EdgeArrayArrayIterator = inspf.EdgeLoops.ForwardIterator
					Dim col As Collection = New Collection
					Do While itor.MoveNext
						If TypeOf itor.Current Is EdgeArray Then
							Dim ea As EdgeArray = itor.Current
							If ea IsNot Nothing Then
								For Each edge As Edge In ea
									Dim c As Curve = edge.AsCurve
									If TypeOf c Is Arc Then
										col.Add(c)
									End If
								Next
							End If
						End If
					Loop
					If col.Count > 0 Then
						Dim lensum As Double = 0
						For Each c As Curve In col
							lensum = lensum + c.Length * 304.8
						Next
						' Averages the arc edges of the bottom face; arcs of 5000 and 5400 mm give
						' 5200.
						girderLen = lensum / col.Count
					Else
						' Without arcs, the length is the distance between the two matched faces.
						girderLen = CalcGeometry3D.CalcFaceToFaceDistance(CType(dtFace.Item(1), PlanarFace), CType(dtFace.Item(2), PlanarFace))
					End If
				End If
			End If
		End If
	End Sub

	Public Sub GetPolygonGirderMBLength(ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByRef mouldLen As Double, ByRef brushuLen As Double, ByRef mouldArea As Double,
										ByRef mouldFace As Collection, ByRef lowestFace As Face, ByRef lowestLen As Double, ByRef lowestArea As Double, ByRef listSideFace As List(Of Face), ByRef listTopFace As List(Of Face))
		mouldFace = New Collection


		' If no solid can be extracted, the outputs are left untouched apart from an empty
		' mouldFace.
		Dim solid As Solid = CalcGeometry3D.ExtraSolid(elem)
		If solid Is Nothing Then

		Else
			Dim dic As New Collection
			If leftPf IsNot Nothing Then
				dic.Add(leftPf)
			End If
			If rightPf IsNot Nothing Then
				dic.Add(rightPf)
			End If
			Dim dtFace As Collection = CalcGeometry3D.GetEqualAppointSizeFace(solid, dic)
			Dim faceMinArea As Face = Nothing
			Dim faceMaxZ As Face = Nothing
			' Starting far below any real height lets the first upward-facing face become the top.
			Dim maxz As Double = Integer.MinValue
			' Without matched faces, the smallest planar face stands in as the reference face.
			If dtFace Is Nothing OrElse dtFace.Count = 0 Then
				For Each face As Face In solid.Faces
					If TypeOf face Is PlanarFace Then
						If faceMinArea Is Nothing Then
							faceMinArea = face
						Else
							If faceMinArea.Area > face.Area Then
								faceMinArea = face
							End If
						End If
					End If
					' The normal and point are sampled at parameter (0.5, 0.5); only faces whose
					' normal points up can be the top.
					If face.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
						If face.Evaluate(New UV(0.5, 0.5)).Z > maxz Then
							faceMaxZ = face
							maxz = face.Evaluate(New UV(0.5, 0.5)).Z
						End If
					End If
				Next
				If faceMinArea IsNot Nothing Then
					dtFace.Add(faceMinArea)
				End If
			Else
				For Each face As Face In solid.Faces
					If face.ComputeNormal(New UV(0.5, 0.5)).Z > 0 Then
						If face.Evaluate(New UV(0.5, 0.5)).Z > maxz Then
							faceMaxZ = face
							maxz = face.Evaluate(New UV(0.5, 0.5)).Z
						End If
					End If
				Next
			End If

			listTopFace.Add(faceMaxZ)
			Dim line As Curve = Nothing
			Dim lowestCurve As Curve = Nothing
			If dtFace Is Nothing OrElse dtFace.Count = 0 Then
				Exit Sub
			End If
			Dim dtCurve As Collection = Nothing
			' The first reference face yields the formwork lengths and the profile curves dtCurve,
			' one of which is the lowest curve.
			GetGirderMouldLengthCurve(m_doc, dtFace.Item(1), mouldLen, brushuLen, line, lowestCurve, dtCurve)
			lowestLen = lowestCurve.Length * 304.8
			Dim dt As Collection = CalcGeometry3D.GetNotEqualAppointSizeFace(app, solid, dic)
			If dt Is Nothing OrElse dt.Count = 0 Then
			Else
				If dtCurve IsNot Nothing AndAlso dtCurve.Count > 0 Then
					For Each face As Face In dt
						If face = faceMinArea Then Continue For
						For Each cu As Curve In dtCurve
							If UnregularGirder.IsCurveOnFacePath(cu, face) Then
								mouldFace.Add(face)
								mouldArea += face.Area * 304.8 * 304.8
								' The face that holds the lowest profile curve is the bottom, and
								' the others are sides.
								If cu.Equals(lowestCurve) Then
									lowestArea = face.Area * 304.8 * 304.8
									lowestFace = face
									' Jumping out after the first matching curve counts each face
									' once, even when several curves lie on it.
									GoTo NextStep
								Else
									listSideFace.Add(face)
									GoTo NextStep
								End If
							End If
						Next
NextStep:
					Next
				End If
				' Rectangular girders override the measured lengths, for example width 300 and
				' height 600 give 300 + 2×600 = 1500.
				If IsRect Then
					mouldLen = Me.width + Me.height * 2
					lowestLen = Me.width
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Sorts the faces of s by normal: top faces, downward bottom faces, end faces that contain a
	''' listed curve, and side faces.
	''' </summary>
	Public Sub GetPolygonGirderMBLength2(ByVal elem As Element, ByVal s As Solid, ByVal listCurve As List(Of Curve), ByRef mouldArea As Double,
										ByRef mouldFace As Collection, ByRef lowestFace As Face, ByRef lowestArea As Double, ByRef listSideFace As List(Of Face), ByRef listTopFace As List(Of Face), ByRef dtFace As Collection)
		mouldFace = New Collection


		If s Is Nothing Then

		Else
			Dim dic As New Collection
			' Keeps each curve's end points so they can be tested against the faces.
			For Each c1 As Curve In listCurve
				Dim lineInfo1 As New LineInfo
				Dim p1 As XYZ = c1.GetEndPoint(0)
				Dim p2 As XYZ = c1.GetEndPoint(1)
				lineInfo1.spt = p1
				lineInfo1.ept = p2
				lineInfo1.orgin = (p1 + p2) / 2
				lineInfo1.direction = p1 - p2
				dic.Add(lineInfo1)
			Next


			Dim maxz As Double = Integer.MinValue
			For Each face As Face In s.Faces
				If TypeOf face Is PlanarFace Then
					Dim pf As PlanarFace = face
					Dim normal As XYZ = face.ComputeNormal(New UV(0.5, 0.5))
					Dim angle As Double = normal.AngleTo(XYZ.BasisZ).ToDeg
					' Normals within 45° of +Z mark top candidates; a normal of (0, 0.5, 0.866) is
					' 30° away.
					If angle < 45 Then
						Dim v As XYZ = face.Evaluate(New UV(0.5, 0.5))
						' Faces level with the current highest top within PRECISION are kept
						' together. A higher face starts a new list, which replaces the caller's
						' list.
						If Math.Abs(v.Z - maxz) < PRECISION Then
							listTopFace.Add(face)
						ElseIf v.Z > maxz Then
							maxz = v.Z
							listTopFace = New List(Of Face)
							listTopFace.Add(face)
						End If
					ElseIf (Math.Abs(normal.Z + 1) < PRECISION) Then
						Dim p As XYZ = face.Evaluate(New UV(0.5, 0.5))
						mouldFace.Add(face)
						mouldArea += face.Area * 304.8 * 304.8
						lowestFace = face
						lowestArea = face.Area * 304.8 * 304.8
					Else
						Dim isInCurve As Boolean = False
						For Each li As LineInfo In dic
							Dim z1 As Double = CalcGeometry3D.CalcPointToFaceDistance(pf, li.orgin + XYZ.BasisZ * pf.Origin.Z)
							' A face holding both end points of any listed curve within 0.0001 is
							' treated as a reference face and kept out of the formwork.
							If CalcGeometry3D.GetPointToPlanarFace(li.spt, pf) < 0.0001 Then
								If CalcGeometry3D.GetPointToPlanarFace(li.ept, pf) < 0.0001 Then
									isInCurve = True
									Exit For
								End If
							End If
						Next
						If isInCurve = False Then
							listSideFace.Add(face)
							mouldFace.Add(face)
							mouldArea += face.Area * 304.8 * 304.8
						Else
							' dtFace must already exist, because faces are added to the collection
							' the caller passed.
							dtFace.Add(face)
						End If
					End If
				Else
					' Curved faces are always counted as sides and added to the formwork.
					listSideFace.Add(face)
					mouldFace.Add(face)
					mouldArea += face.Area * 304.8 * 304.8
				End If
			Next

		End If
	End Sub

End Class
