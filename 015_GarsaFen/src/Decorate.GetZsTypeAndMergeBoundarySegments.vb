' Collects Revit element types whose "构件类型" property matches a category chosen from a class id,
' attaches an entity to "装饰构件" types, deletes detail lines, and turns room boundary loops into a
' flat list of BoundarySegmentEx where collinear pieces of the same element are joined.
' MergeBoundarySegments walks each loop, fills in a missing element from a neighbouring segment
' and merges collinear neighbours. When any segment belongs to category -2001330, it then hands
' the list to GetRealBSElementAll, which gives those segments the element of a nearby segment
' whose "构件类型" is one of four allowed values. GetRealBSElement1, GetRealBSElement2 and GetIntList
' hold other neighbour-substitution rules based on endpoint gaps and a "砼"-first preference. The
' methods share m_activeDoc and m_NoDelLines with the rest of the class.
Imports Autodesk.Revit.DB
Imports System.Data.OleDb
Imports System.IO
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Autodesk.Revit
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture

Partial Public Class Decorate

	''' <summary>
	''' 得到装饰构件类型
	''' </summary>
	Public Shared Function GetZsType(doc As Document, classid As Integer) As List(Of Element)
		' Each known classid fixes both the Revit type class to collect and the exact "构件类型" text
		' an element type must carry; several ids map to the same pair, e.g. tpClassid and
		' ldmClassid both give FloorType with "装饰构件". An unknown classid returns Nothing rather
		' than an empty list, so callers must check for it.
		Dim m_componentType As String = ""
		Dim m_type As Type = Nothing
		Select Case classid
			Case tpClassid
				m_type = GetType(FloorType)
				m_componentType = "装饰构件"
			Case ldmClassid
				m_type = GetType(FloorType)
				m_componentType = "装饰构件"
			Case tjxClassid
				m_type = GetType(WallType)
				m_componentType = "装饰构件"
			Case nqmClassid
				m_type = GetType(WallType)
				m_componentType = "装饰构件"
			Case qqClassid
				m_type = GetType(WallType)
				m_componentType = "装饰构件"
			Case wqmClassid
				m_type = GetType(WallType)
				m_componentType = "外墙面"
			Case dlzmClassid
				m_type = GetType(WallType)
				m_componentType = "独立柱面"
			Case lczsClassid
				m_type = GetType(WallType)
				m_componentType = "梁侧装饰"
			Case dtjbClassid
				m_type = GetType(WallType)
				m_componentType = "电梯井壁"
			Case tqbwClassid
				m_type = GetType(WallType)
				m_componentType = "砼墙保温"
			Case zqbwClassid
				m_type = GetType(WallType)
				m_componentType = "砖墙保温"
			Case zbwClassid
				m_type = GetType(WallType)
				m_componentType = "柱保温"
			Case lbwClassid
				m_type = GetType(WallType)
				m_componentType = "梁保温"
			Case wqfsClassid
				m_type = GetType(WallType)
				m_componentType = "外墙防水"
			Case jzmjClassid
				m_type = GetType(FilledRegionType)
				m_componentType = "建筑面积"
			Case jsjClassid
				m_type = GetType(WallType)
				m_componentType = "外墙脚手架"
			Case wmClassid
				m_type = GetType(RoofType)
				m_componentType = "屋面装饰"
			Case wmqjClassid
				m_type = GetType(WallType)
				m_componentType = "屋面起卷"
			Case floorClassid
				m_type = GetType(FloorType)
				m_componentType = "现浇板"
			Case baseFloorClassid
				m_type = GetType(FloorType)
				m_componentType = "筏板基础"
			Case ldmqjClassid
				m_type = GetType(WallType)
				m_componentType = "装饰构件"
			Case Else
				Return Nothing
		End Select
		If m_type IsNot Nothing Then
			'首先获得装饰构件类型
			Dim cl As FilteredElementCollector = New FilteredElementCollector(doc).OfClass(m_type)
			Dim types As IList(Of Element) = cl.ToElements()
			Dim nr_ADT2016_First As New List(Of Element)
			For Each elem As Element In types
				Dim strType As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem, doc, "构件类型")
				If strType = m_componentType Then
					nr_ADT2016_First.Add(elem)
				End If
			Next
			Return nr_ADT2016_First
		Else
			Return New List(Of Element)
		End If
	End Function
	Public Shared Sub SetType(doc As Document)
		' All property additions run in one transaction, so any exception rolls back every change
		' made so far and is swallowed without being reported.
		Dim ta1 As New Transaction(doc, "add")
		Try
			ta1.Start()
			Dim cl As FilteredElementCollector
			' Floor types and wall types are pooled into one list because "装饰构件" types are looked
			' for in both classes.
			cl = New FilteredElementCollector(doc).OfClass(GetType(FloorType))
			Dim types As List(Of Element) = cl.ToList
			cl = New FilteredElementCollector(doc).OfClass(GetType(WallType))
			types.AddRange(cl.ToList)

			'首先获得装饰构件类型
			Dim nr_ADT2016_First As New List(Of Element)
			For Each elem As Element In types
				Dim strType As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(elem, doc, "构件类型")
				If strType = "装饰构件" Then
					nr_ADT2016_First.Add(elem)
				End If
			Next

			' Each matching type gets the entity built by GetEntity for "装饰构件" attached through
			' AddProperty.
			For i As Integer = 0 To nr_ADT2016_First.Count - 1
				RevitLibIxreVik.RevitDBOClass.AddProperty(nr_ADT2016_First(i), RevitLibIxreVik.RevitDBOClass.GetEntity("装饰构件", doc, Nothing, ""))
			Next

			ta1.Commit()

		Catch ex As Exception
			ta1.RollBack()
		End Try
	End Sub
	Public Shared Sub DeleteDetailCurves(LineIds As List(Of ElementId), Optional bStart As Boolean = False)
		' The transaction is only started when bStart is False; a caller passing True must already
		' have a transaction open on m_activeDoc, and then HasStarted stays False so nothing is
		' committed here.
		Dim ta1 As New Transaction(m_activeDoc, "Delete")
		If bStart = False Then
			ta1.Start()
		End If
		For Each eid In LineIds
			' Ids listed in m_NoDelLines, compared by their string form, are kept.
			If m_NoDelLines.Contains(eid.ToString) Then
				Continue For
			End If
			Dim elem1 As Element = m_activeDoc.GetElement(eid)
			' The lookup skips ids whose element no longer exists in the document instead of
			' trying to delete them.
			If elem1 IsNot Nothing Then
				m_activeDoc.Delete(eid)
			End If
		Next
		If ta1.HasStarted Then
			ta1.Commit()
		End If
		' The caller's list is emptied, including ids that were kept, so it can be reused for the
		' next batch.
		LineIds.Clear()
	End Sub

	Public Shared Function MergeBoundarySegments(boundaries As IList(Of IList(Of BoundarySegment))) As List(Of BoundarySegmentEx)
		' Each loop of boundaries is built into its own list and then appended to one flat result;
		' b_constainsDoor records whether any segment's element is a FamilyInstance of category
		' -2001330 so the neighbour substitution runs once at the end.
		Dim re_segmentEx As New List(Of BoundarySegmentEx)
		Dim b_constainsDoor As Boolean = False
		For Each segments In boundaries
			Dim curSegmentsEx As New List(Of BoundarySegmentEx)
			For i As Integer = 0 To segments.Count - 1
				Dim boundaryElem As Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i))
				If TypeOf (boundaryElem) Is FamilyInstance Then
					If boundaryElem.Category.Id.IntegerValue = -2001330 Then
						b_constainsDoor = True
					End If
				End If
				Dim previous As New BoundarySegmentEx
				Dim current As New BoundarySegmentEx
				Dim nextSeg As New BoundarySegmentEx
				' The first segment of a loop is stored as it comes; when it has no element it
				' borrows the element of the loop's last segment if that is a Wall, otherwise of
				' the second segment if that is a Wall.
				If curSegmentsEx.Count = 0 Then
					previous.Curve = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentCurve(segments(i))
					previous.Element = boundaryElem
					If previous.Element Is Nothing Then
						If TypeOf RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(segments.Count - 1)) Is Wall Then
							previous.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(segments.Count - 1))
						ElseIf TypeOf RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i + 1)) Is Wall Then
							previous.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i + 1))
						End If
					End If
					curSegmentsEx.Add(previous)
				Else
					' previous is the last entry already stored, which may itself be a merged
					' segment, so a run keeps growing; three collinear pieces (0,0)-(1,0),
					' (1,0)-(2,0), (2,0)-(3,0) of one wall end up as a single (0,0)-(3,0).
					previous = curSegmentsEx.Item(curSegmentsEx.Count - 1)
					current.Curve = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentCurve(segments(i))
					current.Element = boundaryElem
					' The last segment's next neighbour wraps round to the loop's first segment.
					If i = segments.Count - 1 Then '最后一条边
						nextSeg.Curve = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentCurve(segments(0))
						nextSeg.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(0))
					Else
						nextSeg.Curve = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentCurve(segments(i + 1))
						nextSeg.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i + 1))
					End If
					' A segment without an element inherits the previous segment's element if that
					' is a Wall or a category -2001330 FamilyInstance, else the next segment's
					' under the same test; otherwise it stays Nothing.
					If current.Element Is Nothing Then
						If previous.Element IsNot Nothing AndAlso (TypeOf (previous.Element) Is Wall OrElse (TypeOf (previous.Element) Is FamilyInstance AndAlso previous.Element.Category.Id.IntegerValue = -2001330)) Then
							current.Element = previous.Element
						ElseIf nextSeg.Element IsNot Nothing AndAlso (TypeOf (nextSeg.Element) Is Wall OrElse (TypeOf (nextSeg.Element) Is FamilyInstance AndAlso nextSeg.Element.Category.Id.IntegerValue = -2001330)) Then
							current.Element = nextSeg.Element
						End If
					End If

					Dim v1 As XYZ = previous.Curve.GetEndPoint(1) - previous.Curve.GetEndPoint(0)
					Dim v2 As XYZ = current.Curve.GetEndPoint(1) - current.Curve.GetEndPoint(0)
					' AngleTo gives the angle between the two direction vectors in radians from 0
					' to pi, so a value below 0.001 means the pieces run the same way; pieces
					' running in opposite directions give about pi and are not merged.
					Dim angle As Double = v1.AngleTo(v2)
					' Merging needs the current piece to belong to a Wall and both pieces to share
					' the same element id; the stored previous entry is then replaced by one
					' spanning both.
					If TypeOf (current.Element) Is Wall AndAlso previous.Element IsNot Nothing AndAlso current.Element IsNot Nothing AndAlso previous.Element.Id = current.Element.Id AndAlso angle < 0.001 Then '共线
						curSegmentsEx.RemoveAt(curSegmentsEx.Count - 1)
						Dim modified As New BoundarySegmentEx
						If previous.Curve.GetType Is GetType(Line) Then
							modified.Curve = ComponentFunctionLib.GeometryClass.CreateLine(previous.Curve.GetEndPoint(0), current.Curve.GetEndPoint(1))
							modified.Element = previous.Element
						ElseIf previous.Curve.GetType Is GetType(Arc) Then
							' The new arc runs from the previous start to the current end and
							' passes through the shared junction point, the previous end.
							modified.Curve = Arc.Create(previous.Curve.GetEndPoint(0), current.Curve.GetEndPoint(1), previous.Curve.GetEndPoint(1))
							modified.Element = previous.Element
						End If
						curSegmentsEx.Add(modified)
					Else
						curSegmentsEx.Add(current)
					End If
				End If
			Next
			' Loops that produced nothing add nothing to the result.
			If curSegmentsEx.Count <> 0 Then
				re_segmentEx.AddRange(curSegmentsEx)
			End If
		Next

		If b_constainsDoor Then
			' Runs after all loops have been flattened, so the substitution sees neighbours across
			' loop boundaries in list order.
			GetRealBSElementAll(re_segmentEx)
		End If

		' 改进相邻的两条边的判断
		Dim first As BoundarySegmentEx = re_segmentEx.Item(0)
		' The wraparound check compares the first entry of the whole result with the last one;
		' when they share an element and direction, the last entry is dropped and its start
		' becomes the start of the first curve.
		Dim last As BoundarySegmentEx = re_segmentEx.Item(re_segmentEx.Count - 1)
		Dim v11 As XYZ = first.Curve.GetEndPoint(1) - first.Curve.GetEndPoint(0)
		Dim v21 As XYZ = last.Curve.GetEndPoint(1) - last.Curve.GetEndPoint(0)
		Dim angle1 As Double = v11.AngleTo(v21)
		If first.Element IsNot Nothing AndAlso last.Element IsNot Nothing AndAlso
			first.Element.Id = last.Element.Id AndAlso angle1 < 0.001 Then

			re_segmentEx.RemoveAt(re_segmentEx.Count - 1)
			If first.Curve.GetType Is GetType(Line) Then
				first.Curve = ComponentFunctionLib.GeometryClass.CreateLine(last.Curve.GetEndPoint(0), first.Curve.GetEndPoint(1))
			ElseIf first.Curve.GetType Is GetType(Arc) Then
				' For an arc, the old start of first, where the two pieces meet, is the point the
				' new arc passes through.
				first.Curve = Arc.Create(last.Curve.GetEndPoint(0), first.Curve.GetEndPoint(1), first.Curve.GetEndPoint(0))
			End If
		End If

		Return re_segmentEx
	End Function

	Public Shared Function MergeBoundarySegments1(boundaries As IList(Of IList(Of BoundarySegment))) As List(Of BoundarySegmentEx)
		' Works like MergeBoundarySegments but with one list for all loops: the first-segment
		' branch runs only for the very first segment overall, and the first segment of a later
		' loop is compared with the last entry of the loop before it. Element fallback accepts
		' only walls, merging does not require the current element to be a Wall, and no
		' substitution for category -2001330 is done.
		Dim re_segmentEx As New List(Of BoundarySegmentEx)
		For Each segments In boundaries
			For i As Integer = 0 To segments.Count - 1
				Dim boundaryElem As Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i))
				Dim previous As New BoundarySegmentEx
				Dim current As New BoundarySegmentEx
				Dim nextSeg As New BoundarySegmentEx
				If re_segmentEx.Count = 0 Then
					previous.Curve = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentCurve(segments(i))
					previous.Element = boundaryElem
					If previous.Element Is Nothing Then
						If TypeOf RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(segments.Count - 1)) Is Wall Then
							previous.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(segments.Count - 1))
						ElseIf TypeOf RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i + 1)) Is Wall Then
							previous.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i + 1))
						End If
					End If
					re_segmentEx.Add(previous)
				Else
					previous = re_segmentEx.Item(re_segmentEx.Count - 1)
					current.Curve = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentCurve(segments(i))
					current.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i))
					If i = segments.Count - 1 Then '最后一条边
						nextSeg.Curve = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentCurve(segments(0))
						nextSeg.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(0))
					Else
						nextSeg.Curve = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentCurve(segments(i + 1))
						nextSeg.Element = RevitLibIxreVik.RevitVersionClass.GetBoundarySegmentElem(m_activeDoc, segments(i + 1))
					End If
					If current.Element Is Nothing Then
						If previous.Element IsNot Nothing AndAlso TypeOf (previous.Element) Is Wall Then
							current.Element = previous.Element
						ElseIf nextSeg.Element IsNot Nothing AndAlso TypeOf (nextSeg.Element) Is Wall Then
							current.Element = nextSeg.Element
						End If
					End If

					Dim v1 As XYZ = previous.Curve.GetEndPoint(1) - previous.Curve.GetEndPoint(0)
					Dim v2 As XYZ = current.Curve.GetEndPoint(1) - current.Curve.GetEndPoint(0)
					Dim angle As Double = v1.AngleTo(v2)
					If previous.Element IsNot Nothing AndAlso current.Element IsNot Nothing AndAlso previous.Element.Id = current.Element.Id AndAlso angle < 0.001 Then '共线
						re_segmentEx.RemoveAt(re_segmentEx.Count - 1)
						Dim modified As New BoundarySegmentEx
						If previous.Curve.GetType Is GetType(Line) Then
							modified.Curve = ComponentFunctionLib.GeometryClass.CreateLine(previous.Curve.GetEndPoint(0), current.Curve.GetEndPoint(1))
							modified.Element = previous.Element
						ElseIf previous.Curve.GetType Is GetType(Arc) Then
							modified.Curve = Arc.Create(previous.Curve.GetEndPoint(0), current.Curve.GetEndPoint(1), previous.Curve.GetEndPoint(1))
							modified.Element = previous.Element
						End If
						re_segmentEx.Add(modified)
					Else
						re_segmentEx.Add(current)
					End If
				End If
			Next
		Next

		' 改进相邻的两条边的判断
		Dim first As BoundarySegmentEx = re_segmentEx.Item(0)
		Dim last As BoundarySegmentEx = re_segmentEx.Item(re_segmentEx.Count - 1)
		Dim v11 As XYZ = first.Curve.GetEndPoint(1) - first.Curve.GetEndPoint(0)
		Dim v21 As XYZ = last.Curve.GetEndPoint(1) - last.Curve.GetEndPoint(0)
		Dim angle1 As Double = v11.AngleTo(v21)
		If first.Element IsNot Nothing AndAlso last.Element IsNot Nothing AndAlso
			first.Element.Id = last.Element.Id AndAlso angle1 < 0.001 Then

			re_segmentEx.RemoveAt(re_segmentEx.Count - 1)
			If first.Curve.GetType Is GetType(Line) Then
				first.Curve = ComponentFunctionLib.GeometryClass.CreateLine(last.Curve.GetEndPoint(0), first.Curve.GetEndPoint(1))
			ElseIf first.Curve.GetType Is GetType(Arc) Then
				first.Curve = Arc.Create(last.Curve.GetEndPoint(0), first.Curve.GetEndPoint(1), first.Curve.GetEndPoint(0))
			End If
		End If

		Return re_segmentEx
	End Function

	''' <summary>
	''' 得到包含门的边，将门所在边的构件替换为相邻的砌体或砼墙
	''' </summary>
	Private Shared Sub GetRealBSElementAll(ByRef BoundarySegments As List(Of BoundarySegmentEx))
		' For each segment whose element is a category -2001330 FamilyInstance, scans forward for
		' the first segment with a different element id and takes that element only when its
		' "构件类型" is in allowTypes; a Nothing element or a non-matching type ends the scan. If
		' nothing was found, the same scan runs backward. Segments sharing the instance's id are
		' skipped, so a run of its pieces is looked past. The last segment only searches backward
		' and the first only forward.
		Dim allowTypes = New String() {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙"}
		For i As Integer = 0 To BoundarySegments.Count - 1
			Dim bse As BoundarySegmentEx = BoundarySegments.Item(i)
			Dim doorElem As Element = bse.Element
			If TypeOf (doorElem) Is FamilyInstance AndAlso doorElem.Category.Id.IntegerValue = -2001330 Then
				Dim isFind As Boolean = False
				If i <> BoundarySegments.Count - 1 Then '不是最后一条边
					For q As Integer = i To BoundarySegments.Count - 1
						Dim segAfter As Element = BoundarySegments.Item(q).Element
						If segAfter Is Nothing Then Exit For
						If segAfter.Id.IntegerValue = doorElem.Id.IntegerValue Then
							Continue For
						End If
						Dim type As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(segAfter, m_activeDoc, "构件类型")
						If allowTypes.Contains(type) Then
							isFind = True
							bse.Element = segAfter
						End If
						Exit For
					Next
				End If

				If isFind = False Then
					If i <> 0 Then '不是首条边
						For q As Integer = i To 0 Step -1
							Dim segBer As Element = BoundarySegments.Item(q).Element
							If segBer Is Nothing Then Exit For
							If segBer.Id.IntegerValue = doorElem.Id.IntegerValue Then
								Continue For
							End If
							Dim type As String = RevitLibIxreVik.RevitDBOClass.GetProperValue(segBer, m_activeDoc, "构件类型")
							If allowTypes.Contains(type) Then
								bse.Element = segBer
							End If
							Exit For
						Next
					End If
				End If
			End If
		Next
	End Sub
	Private Shared Sub GetRealBSElement2(ByRef BoundarySegments As List(Of BoundarySegmentEx))
		' Collects indices of category -2001330 FamilyInstance segments, groups them into runs of
		' adjacent indices with GetIntList, then gives each run one replacement element chosen
		' from the segments just before and after it.
		Dim indexList_qt As New List(Of List(Of Integer))
		Dim listhihidden0 As New List(Of Integer)
		For i As Integer = 0 To BoundarySegments.Count - 1
			Dim bse As BoundarySegmentEx = BoundarySegments.Item(i)
			Dim doorElem As Element = bse.Element
			If TypeOf (doorElem) Is FamilyInstance AndAlso doorElem.Category.Id.IntegerValue = -2001330 Then
				listhihidden0.Add(i)
			End If
		Next
		Dim listhihidden1 As New List(Of Integer)
		' Each GetIntList call adds the indices it grouped to listhihidden1, so the loop ends once
		' every collected index has been placed; with no such segments both counts are zero and
		' the loop is skipped.
		While listhihidden1.Count <> listhihidden0.Count
			indexList_qt.Add(GetIntList(listhihidden0, listhihidden1, BoundarySegments.Count - 1))
		End While

		For i As Integer = 0 To indexList_qt.Count - 1
			Dim pm As Element = Nothing
			Dim nm As Element = Nothing
			Dim dltjbm As Element = Nothing
			Dim startn As Integer = 0
			Dim endn As Integer = 0

			Dim indexList As List(Of Integer) = indexList_qt.Item(i)
			' For a run, endn is its first index and startn its last; the previous neighbour is
			' taken before endn and the next neighbour after startn, wrapping between index 0 and
			' the last index.
			If indexList_qt.Item(i).Count = 1 Then
				startn = indexList_qt.Item(i)(0)
				endn = indexList_qt.Item(i)(0)
			Else
				startn = indexList_qt.Item(i)(indexList_qt.Item(i).Count - 1)
				endn = indexList_qt.Item(i)(0)
			End If

			' If the run's start point is more than 0.5 internal units from the end of the segment
			' before it, the pieces are not treated as touching and the run is left unchanged; the
			' same gap test applies on the next side.
			If endn = 0 Then
				If BoundarySegments.Item(endn).Curve.GetEndPoint(0).DistanceTo(BoundarySegments.Item(BoundarySegments.Count - 1).Curve.GetEndPoint(1)) > 0.5 Then
					Continue For
				End If
				pm = BoundarySegments.Item(BoundarySegments.Count - 1).Element

			Else
				If BoundarySegments.Item(endn).Curve.GetEndPoint(0).DistanceTo(BoundarySegments.Item(endn - 1).Curve.GetEndPoint(1)) > 0.5 Then
					Continue For
				End If
				pm = BoundarySegments.Item(endn - 1).Element
			End If

			If startn = BoundarySegments.Count - 1 Then
				If BoundarySegments.Item(startn).Curve.GetEndPoint(1).DistanceTo(BoundarySegments.Item(0).Curve.GetEndPoint(0)) > 0.5 Then
					Continue For
				End If
				nm = BoundarySegments.Item(0).Element
			Else
				If BoundarySegments.Item(startn).Curve.GetEndPoint(1).DistanceTo(BoundarySegments.Item(startn + 1).Curve.GetEndPoint(0)) > 0.5 Then
					Continue For
				End If
				nm = BoundarySegments.Item(startn + 1).Element
			End If

			Dim typeP As String = ""
			Dim typeN As String = ""
			If pm IsNot Nothing Then
				typeP = RevitLibIxreVik.RevitDBOClass.GetProperValue(pm, m_activeDoc, "构件类型")
			End If
			If nm IsNot Nothing Then
				typeN = RevitLibIxreVik.RevitDBOClass.GetProperValue(nm, m_activeDoc, "构件类型")
			End If


			' Matching is by substring of "构件类型": both sides containing "砼" or both containing
			' "砌体" pick the previous neighbour; otherwise a "砼" side wins over a "砌体" side,
			' previous before next, and if neither side matches the run keeps its element.
			If (typeP.Contains("砼") AndAlso typeN.Contains("砼")) OrElse (typeP.Contains("砌体") AndAlso typeN.Contains("砌体")) Then
				For q As Integer = 0 To indexList.Count - 1
					BoundarySegments.Item(indexList.Item(q)).Element = pm
				Next
			ElseIf typeP.Contains("砼") Then '包含砼优先
				For q As Integer = 0 To indexList.Count - 1
					BoundarySegments.Item(indexList.Item(q)).Element = pm
				Next
			ElseIf typeN.Contains("砼") Then
				For q As Integer = 0 To indexList.Count - 1
					BoundarySegments.Item(indexList.Item(q)).Element = nm
				Next

			ElseIf typeP.Contains("砌体") Then
				For q As Integer = 0 To indexList.Count - 1
					BoundarySegments.Item(indexList.Item(q)).Element = pm
				Next
			ElseIf typeN.Contains("砌体") Then
				For q As Integer = 0 To indexList.Count - 1
					BoundarySegments.Item(indexList.Item(q)).Element = nm
				Next
			End If
		Next
	End Sub
	Private Shared Function GetIntList(columnNumbers As List(Of Integer), ByRef haveNumbers As List(Of Integer), lastIndex As Integer) As List(Of Integer)
		' Builds one run of consecutive indices from columnNumbers, skipping any already in
		' haveNumbers and adding each new member to it: a value one above the run's last joins the
		' end, one below its first joins the front, and lastIndex joins the front of a run
		' starting at 0. A second pass in reverse order catches values that can only join after
		' others were added. With columnNumbers {0,1,5,9} and lastIndex 9, the first pass builds
		' {0,1}, skips 5 and puts 9 in front as {9,0,1}; 5 is left for the next call, which
		' returns {5}.
		Dim indexNumbers As New List(Of Integer)
		For i As Integer = 0 To columnNumbers.Count - 1
			Dim a As Integer = columnNumbers.Item(i)
			If haveNumbers.Contains(a) Then
				Continue For
			Else
				If indexNumbers.Count = 0 Then
					indexNumbers.Add(a)
					haveNumbers.Add(a)
				Else
					If a - indexNumbers.Last = 1 Then
						indexNumbers.Add(a)
						haveNumbers.Add(a)
					ElseIf a - indexNumbers.First = -1 Then
						indexNumbers.Insert(0, a)
						haveNumbers.Add(a)
					ElseIf indexNumbers.First = 0 AndAlso a = lastIndex Then
						indexNumbers.Insert(0, a)
						haveNumbers.Add(a)
					Else
						Continue For
					End If
				End If
			End If
		Next
		For i As Integer = 0 To columnNumbers.Count - 1
			Dim a As Integer = columnNumbers.Item(columnNumbers.Count - 1 - i)
			If haveNumbers.Contains(a) Then
				Continue For
			Else
				If indexNumbers.Count = 0 Then
					indexNumbers.Add(a)
					haveNumbers.Add(a)
				Else
					If a - indexNumbers.Last = 1 Then
						indexNumbers.Add(a)
						haveNumbers.Add(a)
					ElseIf a - indexNumbers.First = -1 Then
						indexNumbers.Insert(0, a)
						haveNumbers.Add(a)
					ElseIf indexNumbers.First = 0 AndAlso a = lastIndex Then
						indexNumbers.Insert(0, a)
						haveNumbers.Add(a)
					Else
						Continue For
					End If
				End If
			End If
		Next
		Return indexNumbers
	End Function
	''' <summary>
	''' 得到包含门的边，将门所在边的构件替换为相邻的墙（砼优先）
	''' </summary>
	Private Shared Sub GetRealBSElement1(ByRef BoundarySegments As List(Of BoundarySegmentEx))
		' Gives each category -2001330 FamilyInstance segment, one at a time, the element of its
		' previous or next neighbour under the same "砼"-first substring rule as GetRealBSElement2.
		' A neighbour counts only when its endpoint lies within 0.5 internal units of the
		' segment's matching endpoint; if either gap is wider the segment is left as it is. Index
		' 0 looks back to the last segment and the last index looks ahead to index 0.
		For i As Integer = 0 To BoundarySegments.Count - 1
			Dim bse As BoundarySegmentEx = BoundarySegments.Item(i)
			Dim doorElem As Element = bse.Element
			If TypeOf (doorElem) Is FamilyInstance AndAlso doorElem.Category.Id.IntegerValue = -2001330 Then
				Dim pm As Element = Nothing
				Dim nm As Element = Nothing
				Dim dltjbm As Element = Nothing
				If i = 0 Then
					If BoundarySegments.Item(i).Curve.GetEndPoint(0).DistanceTo(BoundarySegments.Item(BoundarySegments.Count - 1).Curve.GetEndPoint(1)) > 0.5 Then
						Continue For
					Else
						pm = BoundarySegments.Item(BoundarySegments.Count - 1).Element
					End If

				Else
					If BoundarySegments.Item(i).Curve.GetEndPoint(0).DistanceTo(BoundarySegments.Item(i - 1).Curve.GetEndPoint(1)) > 0.5 Then
						Continue For
					Else
						pm = BoundarySegments.Item(i - 1).Element
					End If
				End If

				If i = BoundarySegments.Count - 1 Then
					If BoundarySegments.Item(i).Curve.GetEndPoint(1).DistanceTo(BoundarySegments.Item(0).Curve.GetEndPoint(0)) > 0.5 Then
						Continue For
					Else
						nm = BoundarySegments.Item(0).Element
					End If
				Else
					If BoundarySegments.Item(i).Curve.GetEndPoint(1).DistanceTo(BoundarySegments.Item(i + 1).Curve.GetEndPoint(0)) > 0.5 Then
						Continue For
					Else
						nm = BoundarySegments.Item(i + 1).Element
					End If
				End If

				Dim typeP As String = ""
				Dim typeN As String = ""

				If pm IsNot Nothing Then
					typeP = RevitLibIxreVik.RevitDBOClass.GetProperValue(pm, m_activeDoc, "构件类型")
				End If

				If nm IsNot Nothing Then
					typeN = RevitLibIxreVik.RevitDBOClass.GetProperValue(nm, m_activeDoc, "构件类型")
				End If

				' With previous "砌体内墙" and next "砼外墙" there is no shared material, the previous
				' lacks "砼" and the next contains it, so the next neighbour's element is used.
				If (typeP.Contains("砼") AndAlso typeN.Contains("砼")) OrElse (typeP.Contains("砌体") AndAlso typeN.Contains("砌体")) Then
					BoundarySegments.Item(i).Element = pm
				ElseIf typeP.Contains("砼") Then '包含砼优先
					BoundarySegments.Item(i).Element = pm
				ElseIf typeN.Contains("砼") Then
					BoundarySegments.Item(i).Element = nm

				ElseIf typeP.Contains("砌体") Then
					BoundarySegments.Item(i).Element = pm
				ElseIf typeN.Contains("砌体") Then
					BoundarySegments.Item(i).Element = nm

				End If
			End If
		Next
	End Sub
End Class
