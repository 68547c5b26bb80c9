' Measures how much of a solid is occupied by other elements, and collects the pieces of a curve
' that pass through elements. Each GetIntersectVolume function builds a solid for each element in
' the collection with a type-specific helper and intersects it with diffSolid. It adds the overlap
' volume in cubic millimetres, then replaces diffSolid by what is left, so collection order
' decides which element is credited with shared space, and the caller's solid comes back reduced.
' A failing element is logged into colErrorCpt and sets isError, and the loop goes on. The
' GetLineParam subs turn each element into a solid, take the curve pieces inside it from
' GetLineSolid, and append one LineOverLineInfo3D per piece.
Imports Autodesk.Revit.DB

Partial Public Class BaseGraphy

	''' <summary>
	''' Returns 0 and leaves diffSolid untouched when there are no elements or no solid to measure;
	''' otherwise diffSolid is replaced step by step, and ids of elements that really overlapped are
	''' recorded in col3DCheckId.
	''' </summary>
	Public Function GetIntersectVolumeYZB(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			Try
				Dim getSolid As Solid = GetYZBSolid(elem)
				' An element whose solid does not meet the remaining diffSolid contributes
				' nothing, keeps diffSolid as it is, and its id is not recorded.
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					Continue For
				End If
				' The difference is computed before the volume is added, so if it throws, this
				' element adds no volume and diffSolid keeps its previous shape.
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				' Revit volumes are in cubic feet and 304.8 is millimetres per foot, so the factor
				' is 28,316,846.592; an overlap of 0.5 cubic feet adds about 14,158,423.
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				' Because diffSolid is ByRef, later elements and the caller see only the part not
				' yet claimed, so space shared by two elements is counted once, for the first of
				' them.
				diffSolid = getVolumeSolid
				' The id is added as item with its string as key, and Contains checks that key
				' first, so a repeated element does not raise a duplicate-key error; when
				' col3DCheckId is Nothing, tracking is skipped.
				If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(CStr(elem.Id.IntegerValue)) = True Then
				Else
					col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
				End If
			Catch ex As Exception
				' Any exception from building the solid or from the Boolean operations lands here,
				' so a single bad element is logged and flagged, never stopping the total.
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
		Next
		Return allVolume
	End Function

	Public Function GetIntersectVolumeYZYTB(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			Try
				' Takes the element solid from GetYZKTBSolid, so for the same input this function
				' gives the same total and the same diffSolid as GetIntersectVolumeYZKTB.
				Dim getSolid As Solid = GetYZKTBSolid(elem)
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
				If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(CStr(elem.Id.IntegerValue)) = True Then
				Else
					col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
				End If
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
		Next
		Return allVolume
	End Function

	Public Function GetIntersectVolumeYZKTB(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			Try
				Dim getSolid As Solid = GetYZKTBSolid(elem)
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
				If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(CStr(elem.Id.IntegerValue)) = True Then
				Else
					col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
				End If
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
		Next
		Return allVolume
	End Function

	Public Function GetIntersectVolumeYZLT(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			Try
				' The solid comes from the element's own geometry at medium detail level rather
				' than from a type-specific helper.
				Dim getSolid As Solid = CalcGeometry3D.GetSolid(elem, ViewDetailLevel.Medium)
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
				If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(CStr(elem.Id.IntegerValue)) = True Then
				Else
					col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
				End If
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
		Next
		Return allVolume
	End Function

	''' <summary>
	''' Same subtraction as the overloads above, but without id tracking; each element solid built
	''' here is disposed once it has been used.
	''' </summary>
	Public Function GetIntersectVolumeYZL(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			' GetYZLSolid is called outside the Try, so an exception from it leaves this function
			' instead of being logged into colErrorCpt.
			Dim getSolid As Solid = GetYZLSolid(elem)
			Try
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					' Disposed here because Continue For skips the Dispose call at the end of the
					' loop body.
					If getSolid IsNot Nothing Then getSolid.Dispose()
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
			' Runs both after success and after a caught failure, so the element solid is released
			' either way; it relies on getSolid not being Nothing on these paths.
			getSolid.Dispose()
		Next
		Return allVolume
	End Function

	Public Function GetIntersectVolumeYZQ(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			' Built outside the Try, as in the YZL version, so a failure here reaches the caller.
			Dim getSolid As Solid = GetYZQSolid(elem)
			Try
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					If getSolid IsNot Nothing Then getSolid.Dispose()
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
			getSolid.Dispose()
		Next
		Return allVolume
	End Function

	Public Function GetIntersectVolumeYZB(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			' Same structure as GetIntersectVolumeYZL, with the element solid taken from
			' GetYZBSolid.
			Dim getSolid As Solid = GetYZBSolid(elem)
			Try
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					If getSolid IsNot Nothing Then getSolid.Dispose()
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
			getSolid.Dispose()
		Next
		Return allVolume
	End Function

	Public Function GetIntersectVolumeYZYTB(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			' Also uses GetYZKTBSolid, so this overload and the next return the same result for
			' the same input.
			Dim getSolid As Solid = GetYZKTBSolid(elem)
			Try
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					If getSolid IsNot Nothing Then getSolid.Dispose()
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
			getSolid.Dispose()
		Next
		Return allVolume
	End Function

	Public Function GetIntersectVolumeYZKTB(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			Dim getSolid As Solid = GetYZKTBSolid(elem)
			Try
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					If getSolid IsNot Nothing Then getSolid.Dispose()
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
			getSolid.Dispose()
		Next
		Return allVolume
	End Function

	Public Function GetIntersectVolumeHJD(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, ByRef col3DCheckId As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		' BoundingBoxXYZ Min and Max are in the box's own coordinates, so the origin's Z is added
		' to get model heights; with origin Z 10, Max.Z 3 and Min.Z -1 this gives maxZ 13 and minZ
		' 9.
		Dim originZ As Double = diffSolid.GetBoundingBox().Transform.Origin.Z
		Dim maxZ As Double = diffSolid.GetBoundingBox().Max.Z + originZ
		Dim minZ As Double = diffSolid.GetBoundingBox().Min.Z + originZ
		Dim allVolume As Double = 0
		' The height range is taken once from the solid as passed in, so later subtraction inside
		' the loop does not change the limits handed to GetHJDSolid.
		For Each elem As Element In colInterElem
			Try
				' GetHJDSolid receives the height range of the measured solid, so the solid it
				' builds for the element depends on that range as well as on the element.
				Dim getSolid As Solid = GetHJDSolid(elem, maxZ, minZ)
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
				If col3DCheckId Is Nothing OrElse col3DCheckId.Contains(CStr(elem.Id.IntegerValue)) = True Then
				Else
					col3DCheckId.Add(elem.Id.IntegerValue, elem.Id.IntegerValue.ToString)
				End If
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
		Next
		Return allVolume
	End Function

	''' <summary>
	''' Same as the overload above but without recording ids; as there, no solid is disposed.
	''' </summary>
	Public Function GetIntersectVolumeHJD(colInterElem As Microsoft.VisualBasic.Collection, ByRef diffSolid As Solid, ByRef colErrorCpt As Microsoft.VisualBasic.Collection, Optional ByRef isError As Boolean = False) As Double
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 OrElse diffSolid Is Nothing Then
			Return 0
		End If
		Dim originZ As Double = diffSolid.GetBoundingBox().Transform.Origin.Z
		Dim maxZ As Double = diffSolid.GetBoundingBox().Max.Z + originZ
		Dim minZ As Double = diffSolid.GetBoundingBox().Min.Z + originZ
		Dim allVolume As Double = 0
		For Each elem As Element In colInterElem
			Try
				Dim getSolid As Solid = GetHJDSolid(elem, maxZ, minZ)
				Dim getIsSolid As Solid = Intersect.GetIntersectSolidNotTry(diffSolid, getSolid)
				If getIsSolid Is Nothing Then
					Continue For
				End If
				Dim getVolumeSolid As Solid = Intersect.GetDifferenceSolidNotTry(diffSolid, getSolid)
				allVolume = allVolume + getIsSolid.Volume * 304.8 * 304.8 * 304.8
				diffSolid = getVolumeSolid
			Catch ex As Exception
				CalcLogClass.CptSubErrorlog(elem, colErrorCpt)
				isError = True
			End Try
		Next
		Return allVolume
	End Function

	''' <summary>
	''' For each element, fetches its fine-detail solids, unions them and splits the curve against
	''' the result; elements with no solids or no union are skipped without a log entry.
	''' </summary>
	Public Sub GetLineParam(curve As Curve, priority As Integer, colInterElem As Microsoft.VisualBasic.Collection, ByRef listInParam As List(Of BaseGraphy.LineOverLineInfo3D))
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
			Return
		End If
		For Each elem As Element In colInterElem
			' The False argument and Fine detail level are passed through to
			' CalcGeometry3D.GetSolids; an empty or Nothing array means the element has nothing to
			' test.
			Dim arrSolid As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
			If arrSolid Is Nothing OrElse arrSolid.Length = 0 Then
				Continue For
			End If
			Dim unionSolid As Solid = Intersect.GetUnionSolid(arrSolid)
			If unionSolid Is Nothing Then
				Continue For
			End If
			' Each curve piece from GetLineSolid becomes its own record, so one element can add
			' several entries or none.
			Dim listCurve As List(Of Curve) = GetLineSolid(unionSolid, curve)
			For Each inCurve As Curve In listCurve
				Dim info As New BaseGraphy.LineOverLineInfo3D()
				info.curve = inCurve
				info.elem = elem
				info.priority = priority
				' listInParam must already exist; it is only appended to, never replaced, so
				' results from several calls accumulate in one list.
				listInParam.Add(info)
			Next
		Next
	End Sub

	''' <summary>
	''' Same as GetLineParam except that the element solid comes from GetJSJSolid, with no union
	''' step.
	''' </summary>
	Public Sub GetLineParamJSJ(curve As Curve, priority As Integer, colInterElem As Microsoft.VisualBasic.Collection, ByRef listInParam As List(Of BaseGraphy.LineOverLineInfo3D))
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
			Return
		End If
		For Each elem As Element In colInterElem
			Dim getSolid As Solid = GetJSJSolid(elem)
			If getSolid Is Nothing Then
				Continue For
			End If
			Dim listCurve As List(Of Curve) = GetLineSolid(getSolid, curve)
			For Each inCurve As Curve In listCurve
				Dim info As New BaseGraphy.LineOverLineInfo3D()
				info.curve = inCurve
				info.elem = elem
				info.priority = priority
				listInParam.Add(info)
			Next
		Next
	End Sub

	Public Sub GetLineParamMCD(curve As Curve, priority As Integer, colInterElem As Microsoft.VisualBasic.Collection, ByRef listInParam As List(Of BaseGraphy.LineOverLineInfo3D))
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
			Return
		End If
		For Each elem As Element In colInterElem
			Dim insertPnt As XYZ = Nothing
			' insertPnt is passed only because GetMCDSolid takes it; its value is not read
			' afterwards.
			Dim getSolid As Solid = GetMCDSolid(elem, insertPnt)
			If getSolid Is Nothing Then
				Continue For
			End If
			Dim listCurve As List(Of Curve) = GetLineSolid(getSolid, curve)
			For Each inCurve As Curve In listCurve
				Dim info As New BaseGraphy.LineOverLineInfo3D()
				info.curve = inCurve
				info.elem = elem
				info.priority = priority
				listInParam.Add(info)
			Next
		Next
	End Sub

	''' <summary>
	''' Chooses how to build each element's solid: with isDedMYC set, or when the element does not
	''' pass IsGZZMYC, all fine-detail solids are unioned; otherwise GetMYCBoadySolid is used.
	''' </summary>
	Public Sub GetLineParamPole(curve As Curve, priority As Integer, colInterElem As Microsoft.VisualBasic.Collection, ByRef listInParam As List(Of BaseGraphy.LineOverLineInfo3D), isDedMYC As Boolean)
		If colInterElem Is Nothing OrElse colInterElem.Count = 0 Then
			Return
		End If
		' One Judgement instance serves every element in the loop.
		Dim judge As New Judgement()
		For Each elem As Element In colInterElem
			Dim getSolid As Solid = Nothing
			' When isDedMYC is True the IsGZZMYC check is never made, so every element goes
			' through the union path.
			If isDedMYC Then
				Dim arrSolid As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
				If arrSolid Is Nothing OrElse arrSolid.Length = 0 Then
					Continue For
				End If
				getSolid = Intersect.GetUnionSolid(arrSolid)
			ElseIf judge.IsGZZMYC(PubModule.m_doc, PubModule.m_app, elem) Then
				getSolid = GetMYCBoadySolid(elem)
			Else
				Dim arrSolid As Solid() = CalcGeometry3D.GetSolids(elem, False, ViewDetailLevel.Fine)
				If arrSolid Is Nothing OrElse arrSolid.Length = 0 Then
					Continue For
				End If
				getSolid = Intersect.GetUnionSolid(arrSolid)
			End If
			' Covers a union or body solid that could not be built, so such elements add no
			' entries.
			If getSolid Is Nothing Then
				Continue For
			End If
			Dim listCurve As List(Of Curve) = GetLineSolid(getSolid, curve)
			For Each inCurve As Curve In listCurve
				Dim info As New BaseGraphy.LineOverLineInfo3D()
				info.curve = inCurve
				info.elem = elem
				info.priority = priority
				' Every piece from the same call carries the same priority value passed in by the
				' caller.
				listInParam.Add(info)
			Next
		Next
	End Sub
End Class
