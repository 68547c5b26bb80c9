''' <summary>
''' A face made of exactly one conical outline stretched between two arcs, with most queries handed
''' straight to that outline. Create builds the outline from an upper and a lower arc and uses the
''' lower arc's plane normal as the axis when none is given. GetUpArcAndDownArc groups the arcs of a
''' curve list by circle and merges each group's angular span. It reports success only when two
''' circles remain, and its two arcs can then be passed to Create. Transforming, extending and
''' overlapping each wrap every resulting outline in a new single-outline face.
''' </summary>
Public Class CxConicalFace
	Inherits CxFace
	''' <summary>
	''' Private, so faces come only from Create and from the methods below, each of which passes a
	''' list holding one outline.
	''' </summary>
	Private Sub New(list As List(Of CxOutline))
		MyBase.New(list)
	End Sub
	Public Shared Function Create(upArc As CxArc, downArc As CxArc, Optional pAxis As CxXYZ = Nothing) As CxConicalFace
		If (pAxis Is Nothing) Then
			pAxis = downArc.Plane.Normal
		End If
		Dim pcone As CxConicalOutline = New CxConicalOutline(upArc, downArc, pAxis)
		If (pcone Is Nothing) Then
			Return Nothing
		End If
		Dim pnewolist As List(Of CxOutline) = New List(Of CxOutline)()
		pnewolist.Add(pcone)
		Return New CxConicalFace(pnewolist)

	End Function
	''' <summary>
	''' 从容器中获取上下圆
	''' </summary>
	Public Shared Function GetUpArcAndDownArc(listCurve As List(Of CxCurve), ByRef arc1 As CxArc, ByRef arc2 As CxArc) As Boolean
		' Each inner list is a group of arcs that IsSameCurve, called with bound False, matches
		' against the group's first arc; non-arc curves are skipped.
		Dim varArcList As List(Of List(Of CxArc)) = New List(Of List(Of CxArc))()
		For Each item In listCurve
			If (Not TypeOf item Is CxArc) Then
				Continue For
			End If
			Dim vararc As CxArc = TryCast(item, CxArc)
			Dim bcontain As Boolean = False
			For Each arclist In varArcList

				Dim farc As CxArc = arclist(0)
				If (farc.IsSameCurve(vararc, False)) Then
					bcontain = True
					arclist.Add(vararc)
					Exit For
				End If
			Next
			If (bcontain = False) Then
				Dim list1 As List(Of CxArc) = New List(Of CxArc)(New CxArc() {vararc})
				varArcList.Add(list1)
			End If
		Next
		'需要获取最小的起始角度和最大的终止角度
		For Each arclist In varArcList
			' A group with one arc keeps it unchanged.
			If (arclist.Count = 1) Then
				Continue For
			End If

			Dim varCxArc As CxArc = arclist(0)
			' A group collapses to one arc from its smallest start angle to its largest end angle,
			' so arcs 0–90 and 60–180 become 0–180. Gaps are not checked, so 0–30 and 90–120
			' become 0–120.
			Dim StarAngle = varCxArc.StarAngle
			Dim EndAngle = varCxArc.EndAngle
			For Each arc In arclist
				If (StarAngle > arc.StarAngle) Then
					StarAngle = arc.StarAngle
				End If
				If (EndAngle < arc.EndAngle) Then
					EndAngle = arc.EndAngle
				End If
			Next
			arclist.Clear()
			' The merged arc reuses the first arc's centre, radius and plane.
			arclist.Add(New CxArc(varCxArc.Orig, varCxArc.Radius, StarAngle, EndAngle, varCxArc.Plane))
		Next

		' Exactly two distinct circles are needed. arc1 and arc2 follow first appearance in
		' listCurve, not height, and both are left untouched when the result is False.
		If (varArcList.Count <> 2) Then
			Return False
		Else
			arc1 = varArcList(0)(0)
			arc2 = varArcList(1)(0)
			Return True
		End If
	End Function
	Public Overrides Function CreateTransformed(ts As CxTransform) As CxFace
		Dim pNewOutline As CxOutline = Me.Outlines(0).CreateTransformed(ts)
		Dim pNewList As List(Of CxOutline) = New List(Of CxOutline)()
		pNewList.Add(pNewOutline)
		Return New CxConicalFace(pNewList)
	End Function

	Public Overrides Function GetExtendFace(extenLen As Double) As CxFace
		Dim pNewOutline As CxOutline = Me.Outlines(0).GetExtendOutline(extenLen)
		Dim pNewList As List(Of CxOutline) = New List(Of CxOutline)()
		pNewList.Add(pNewOutline)
		Return New CxConicalFace(pNewList)
	End Function

	Public Overrides Function GetMinDistByXYZ(outpt As CxXYZ) As Double
		Return Me.Outlines(0).GetMinDistByXYZ(outpt)
	End Function

	Public Overrides Function Intersect(pFace As CxFace) As List(Of CxCurve)
		' The cast needs this face's first outline to be a CxConicalOutline, and only the other
		' face's first outline takes part.
		Return DirectCast(Me.Outlines(0), CxConicalOutline).Intersect(pFace.Outlines(0))
	End Function

	Public Overrides Function Intersect(curve As CxCurve, Optional isExpend As Boolean = True) As List(Of CxXYZ)
		Return Me.Outlines(0).Intersect(curve, isExpend)
	End Function


	Public Overrides Function IsEqualFace(pFace As CxFace) As Boolean
		Return False
	End Function

	Public Overrides Function IsIntersect(outline As CxFace) As Boolean
		Return False
	End Function

	Public Overrides Function IsSameFace(pFace As CxFace) As Boolean
		Return Me.Outlines(0).IsSameOutline(pFace.Outlines(0))
	End Function

	Public Overrides Function IsSimilaryFace(pFace As CxFace) As Boolean
		Return False
	End Function

	Public Overrides Function IsVisible(outCurve As CxCurve, Optional isOnEdge As Boolean = False) As Boolean
		Return False
	End Function

	Public Overrides Function IsVisible(Outxyz As CxXYZ, Optional isOnEdge As Boolean = False) As Boolean
		Return Me.Outlines(0).IsVisible(Outxyz, isOnEdge)
	End Function

	Public Overrides Function Overlap(curve As CxCurve, Optional isExpend As Boolean = True) As OutlineCurveOverlapResult
		Return Me.Outlines(0).Overlap(curve, isExpend)
	End Function

	Public Overrides Function Overlap(pFace As CxFace, Optional IsReverse As Boolean = False, Optional isUnionLine As Boolean = True) As List(Of CxFace)
		' The outline overlap is always called with False and True, whatever this method's
		' optional arguments are. Nothing or an empty result gives an empty list; otherwise each
		' piece becomes its own conical face.
		Dim plist As List(Of CxOutline) = Me.Outlines(0).Overlap(pFace.Outlines(0), False, True)
		If (plist Is Nothing OrElse plist.Count = 0) Then
			Return New List(Of CxFace)
		End If
		Dim vfacelist As List(Of CxFace) = New List(Of CxFace)()
		For i = 0 To plist.Count - 1
			Dim plistx As List(Of CxOutline) = New List(Of CxOutline)()
			plistx.Add(plist(i))
			Dim vartface As CxFace = New CxConicalFace(plistx)
			vfacelist.Add(vartface)
		Next
		Return vfacelist
	End Function

	Public Overrides Function Reversed() As CxFace
		Return Me
	End Function
End Class
