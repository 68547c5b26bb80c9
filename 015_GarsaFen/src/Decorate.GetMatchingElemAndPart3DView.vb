' Works out which structural element each decoration boundary or detail curve belongs to, and
' prepares a 3D view that isolates the decorated elements. GetRealBSElement reassigns runs of
' structural-column boundary segments to the element of a neighbouring segment, choosing it by its
' 构件类型 value. The GetMatchingElem functions project the input curve and each candidate's edges or
' location curve onto one horizontal plane, then pick the element whose geometry lies on the
' curve. Part3DViewEx and Part3DView hide other elements in a shared 3D view, set a padded section
' box and activate that view. InspectDWallLocation realigns decoration walls to their stored
' curves, and several members read the shared m_activeDoc.
Imports System.Windows.Forms
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports ComponentFunctionLib
Imports ComponentFunctionLib.GeometryMath
Imports ComponentFunctionLib.GeometryClass
Imports RevitGeometryLib
Imports RevitGeometryLib.GeometryGraphy
Imports RevitLibIxreVik
Imports System.Linq

Partial Public Class Decorate
    ''' <summary>
    ''' 获取真实装饰放置面
    ''' </summary>
    ''' <param name="BoundarySegments">视图投影线获取装饰放置面</param>
    ''' <remarks>若为梁或柱则再寻找周边墙或柱作为装饰放置面（暂无梁）</remarks>
    Private Shared Sub GetRealBSElement(ByRef BoundarySegments As List(Of BoundarySegmentEx))
        ' These hold the elements of the segments just before and just after the current run of
        ' column segments, with the run wrapping around the list ends because the boundary is
        ' treated as a closed loop.
        Dim partEBeforeParentElem As Element = Nothing '顺时针寻找的装饰放置面件
        Dim partEAfterParentElem As Element = Nothing '逆时针寻找的装饰放置面件
        Dim partEParentElem As Element = Nothing
        ' bContinue stays True while consecutive segments are structural columns, and
        ' ContinueIndexs collects that run's indices so the run can be reassigned as one block
        ' once it ends.
        Dim bContinue As Boolean = False
        Dim ContinueIndexs As New List(Of Integer)
        For index As Integer = 0 To BoundarySegments.Count - 1
            If TypeOf BoundarySegments(index).Element Is FamilyInstance AndAlso BoundarySegments(index).Element.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralColumns Then '结构柱
                bContinue = True
                ' A run that reaches the last segment is closed here, so it is handled in this
                ' same pass rather than left unprocessed when the loop exits.
                If index = BoundarySegments.Count - 1 Then bContinue = False
                partEParentElem = BoundarySegments(index).Element
                ContinueIndexs.Add(index)
            Else
                bContinue = False
            End If
            ' This block runs only after a column run has ended, either at a non-column segment or
            ' at the end of the list.
            If partEParentElem IsNot Nothing AndAlso bContinue = False Then
                '寻找附近的梁或者柱
                If ContinueIndexs(0) = 0 Then
                    ' A run starting at index 0 takes its preceding element from the last segment;
                    ' with 5 segments and a run {0,1}, for example, the before element comes from
                    ' index 4.
                    partEBeforeParentElem = BoundarySegments(BoundarySegments.Count - 1).Element
                Else
                    partEBeforeParentElem = BoundarySegments(ContinueIndexs(0) - 1).Element
                End If
                ' A run ending at the last index takes its following element from segment 0.
                If ContinueIndexs(ContinueIndexs.Count - 1) = BoundarySegments.Count - 1 Then
                    partEAfterParentElem = BoundarySegments(0).Element
                Else
                    partEAfterParentElem = BoundarySegments(ContinueIndexs(ContinueIndexs.Count - 1) + 1).Element
                End If
                Dim beforeType As String = ""
                Dim afterType As String = ""
                ' A missing neighbour leaves its type text empty, so that side can never satisfy
                ' any of the Contains tests below.
                If partEBeforeParentElem IsNot Nothing Then
                    beforeType = RevitDBOClass.GetProperValue(partEBeforeParentElem, m_activeDoc,
                                                                    "构件类型")
                End If
                If partEAfterParentElem IsNot Nothing Then
                    afterType = RevitDBOClass.GetProperValue(partEAfterParentElem, m_activeDoc,
                                                                    "构件类型")
                End If
                ' Matching materials on both sides (砼 concrete or 砌体 masonry) split the run
                ' between the two neighbours. Otherwise the order of preference is concrete
                ' before, concrete after, masonry before, then masonry after. If none of these
                ' apply, the segments keep the column.
                If (beforeType.Contains("砼") AndAlso afterType.Contains("砼")) _
                OrElse (beforeType.Contains("砌体") AndAlso afterType.Contains("砌体")) Then
                    '两辆如果类型相同，依次修改柱子前后的装饰放置面，一半前一半后
                    For index2 As Integer = 0 To ContinueIndexs.Count - 1
                        ' Count / 2 uses floating division. With a run of 3, indices 0 and 1 (both
                        ' below 1.5) go to the before element and index 2 goes to the after
                        ' element, while a single-segment run goes entirely to the before element.
                        If index2 < ContinueIndexs.Count / 2 Then
                            BoundarySegments(ContinueIndexs(index2)).Element = partEBeforeParentElem
                        Else
                            BoundarySegments(ContinueIndexs(index2)).Element = partEAfterParentElem
                        End If
                    Next
                ElseIf beforeType.Contains("砼") Then '前面的为砼
                    For index2 As Integer = 0 To ContinueIndexs.Count - 1
                        BoundarySegments(ContinueIndexs(index2)).Element = partEBeforeParentElem
                    Next
                ElseIf afterType.Contains("砼") Then '后面的为砼
                    For index2 As Integer = 0 To ContinueIndexs.Count - 1
                        BoundarySegments(ContinueIndexs(index2)).Element = partEAfterParentElem
                    Next
                ElseIf beforeType.Contains("砌体") Then '前面的为砌体
                    For index2 As Integer = 0 To ContinueIndexs.Count - 1
                        BoundarySegments(ContinueIndexs(index2)).Element = partEBeforeParentElem
                    Next
                ElseIf afterType.Contains("砌体") Then '后面的为砌体
                    For index2 As Integer = 0 To ContinueIndexs.Count - 1
                        BoundarySegments(ContinueIndexs(index2)).Element = partEAfterParentElem
                    Next
                End If
                ' Clearing both lets the next run start fresh, and a Nothing partEParentElem keeps
                ' the block above from firing on ordinary segments.
                partEParentElem = Nothing
                ContinueIndexs.Clear()
            End If
        Next
    End Sub
    ''' <summary>
    ''' 根据线获取实体边界线所在边（容差控制前提所有元素和线均在一个平面内，故作投影）
    ''' </summary>
    ''' <param name="elems">实体元素</param>
    ''' <param name="detCurve">线段</param>
    ''' <param name="LX">元素类型</param>
    ''' <param name="MatchingCurve">匹配到的边界线</param>
    ''' <returns>与线相匹配的实体元素</returns>
    Public Shared Function GetMatchingElemForEdge(elems As List(Of Element), detCurve As Autodesk.Revit.DB.Curve, Optional LX As String = "",
                                                  Optional ByRef MatchingCurve As Curve = Nothing, Optional ByRef cr As CheckResult = Nothing) As Element
        Dim element As Element = Nothing
        Dim z1 As Double = detCurve.GetEndPoint(0).Z
        Dim z2 As Double = detCurve.GetEndPoint(1).Z
        ' A sloped curve is projected onto the horizontal plane through its start point, the same
        ' plane later used for element edges, so the matching is done in 2D.
        Dim pl As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, detCurve.GetEndPoint(0))
        If Not GeometryMath.double_equals(z1, z2) Then
            detCurve = CurveToPlane(detCurve, pl)
        End If
        Dim matchingcu As Curve = Nothing
        Dim bestcu As Curve = Nothing
        Dim L As Double = 0.0
        For Each elem As Element In elems
            ' An LX other than the three known keys leaves types as {""}, which turns off type
            ' filtering so every element is tested.
            Dim types As String() = {""}
            Select Case LX
                Case "墙"
                    types = New String() {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙",
                                        "砖基础", "间壁墙", "栏板"}
                Case "梁"
                    types = New String() {"框架梁", "独立梁", "次梁", "连梁",
                                        "暗梁", "圈梁"}
                Case "柱"
                    types = New String() {"框架柱", "墙柱", "构造柱", "柱帽"}
            End Select
            If types(0) <> "" Then
                Dim elemLX As String = RevitDBOClass.GetProperValue(elem, m_activeDoc, "构件类型")
                ' Elements with no 构件类型 value, or with a value outside the list, are skipped.
                If elemLX Is Nothing OrElse Not types.Contains(elemLX) Then Continue For
            End If
            Dim edgeArray As EdgeArray = GetPmEdgeArrFromInstance(m_activeDoc, m_activeDoc.Application, elem, -1)
            If edgeArray Is Nothing OrElse edgeArray.Size = 0 Then Continue For
            Dim curveArray As CurveArray = EdgeArrToCurveArr(edgeArray)
            curveArray = CurveArrToPlane(curveArray, pl)
            ' cr is only written on failure and is never reset, so after the loop it holds the
            ' message of the last element that failed, even if another element matched.
            If curveArray.Size = 0 Then
                If cr IsNot Nothing Then
                    cr.FailReason = "线和砼墙边线不重合"
                    cr.ProcessingMode = "提示内容:线和砼墙边线不重合，不重合的原因有" + vbCrLf +
                    "（1）绘制的线不在墙边线，请重新布置；" + vbCrLf +
                    "（2）图形上重合但是因连接关系导致墙边线和线不重合，请先取消墙体之间连接关系后重新布置；"

                End If
                Continue For
            End If
            ' A Nothing result means none of this element's projected edges lies on detCurve.
            matchingcu = GetCurveOnCurveArray(detCurve, curveArray, False)
            If matchingcu Is Nothing Then
                If cr IsNot Nothing Then
                    cr.FailReason = "线和砼墙边线不重合"
                    cr.ProcessingMode = "提示内容:线和砼墙边线不重合，不重合的原因有" + vbCrLf +
                    "（1）绘制的线不在墙边线，请重新布置；" + vbCrLf +
                    "（2）图形上重合但是因连接关系导致墙边线和线不重合，请先取消墙体之间连接关系后重新布置；"

                End If
                Continue For
            End If
            ' L = 0 means no match has been found yet, and afterwards the element with the longest
            ' matched edge wins. For example, matches of length 2.0 and then 3.5 keep the second
            ' element and its edge, and a later 3.5 does not replace it because the comparison is
            ' strict.
            If L = 0 Then
                L = matchingcu.Length
                element = elem
                bestcu = matchingcu
            Else
                If matchingcu.Length > L Then
                    L = matchingcu.Length
                    element = elem
                    bestcu = matchingcu
                End If
            End If
        Next
        ' MatchingCurve receives the matched edge of the returned element.
        MatchingCurve = bestcu
        Return element
    End Function


    ''' <summary>
    ''' Projects the curve and edges the same way as GetMatchingElemForEdge, but with no type
    ''' filtering or error reporting. A matched edge must cover at least half of detCurve, and among
    ''' qualifying elements the one with the largest value of built-in parameter -1001105 is
    ''' returned.
    ''' </summary>
    Public Shared Function GetMatchingElemForEdgeHigher(elems As List(Of Element), detCurve As Autodesk.Revit.DB.Curve, ByRef newBoundarySegments As List(Of BoundarySegmentEx)) As Element
        Dim element As Element = Nothing
        Dim z1 As Double = detCurve.GetEndPoint(0).Z
        Dim z2 As Double = detCurve.GetEndPoint(1).Z
        Dim pl As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, detCurve.GetEndPoint(0))
        If Not GeometryMath.double_equals(z1, z2) Then
            detCurve = CurveToPlane(detCurve, pl)
        End If
        Dim matchingcu As Curve = Nothing
        Dim L As Double = 0.0
        For Each elem As Element In elems
            Dim edgeArray As EdgeArray = GetPmEdgeArrFromInstance(m_activeDoc, m_activeDoc.Application, elem, -1)
            If edgeArray Is Nothing OrElse edgeArray.Size = 0 Then Continue For
            Dim curveArray As CurveArray = EdgeArrToCurveArr(edgeArray)
            curveArray = CurveArrToPlane(curveArray, pl)
            If curveArray.Size = 0 Then Continue For
            Dim tempcu As Curve = GetCurveOnCurveArray(detCurve, curveArray, False)
            If tempcu Is Nothing Then Continue For
            ' For a detCurve of length 4.0, a matched edge of 1.5 is rejected and one of 2.0 is
            ' kept.
            If tempcu.Length < detCurve.Length * 0.5 Then Continue For
            Dim ll As Double = elem.Parameter(CType(-1001105, BuiltInParameter)).AsDouble
            ' Because L starts at 0, an element is chosen only when its parameter value is
            ' positive, and ties keep the earlier element.
            If ll > L Then
                L = ll
                element = elem
            End If
        Next
        Return element
    End Function

    ''' <summary>
    ''' 通过获取装饰和实体元素定位线，返回定位线匹配的装饰放置面
    ''' </summary>
    ''' <param name="elems">装饰面层，实体元素集合</param>
    ''' <param name="detCurve">墙面层，定位线</param>
    ''' <param name="LX">实体元素类型标识符</param>
    ''' <returns>与定位线匹配的实体元素</returns>
    Public Shared Function GetMatchingElemForLocation(elems As List(Of Element), detCurve As Autodesk.Revit.DB.Curve, Optional LX As String = "") As Element
        Dim element As Element = Nothing
        Dim z1 As Double = detCurve.GetEndPoint(0).Z
        Dim z2 As Double = detCurve.GetEndPoint(1).Z
        Dim pl As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, detCurve.GetEndPoint(0))
        If Not GeometryMath.double_equals(z1, z2) Then
            detCurve = CurveToPlane(detCurve, pl)
        End If
        ' Returns the first element, in list order, whose location curve CurveOnCurve accepts
        ' against detCurve, or Nothing if none is accepted.
        For Each elem As Element In elems
            Dim vruveLocation As Curve = GetLocationCurve(elem)
            ' Location curves go onto the same horizontal plane as detCurve, so differences in
            ' height don't prevent a match.
            vruveLocation = CurveToPlane(vruveLocation, pl)
            If CurveOnCurve(detCurve, vruveLocation, False) Then
                element = elem
                Exit For
            End If
        Next
        Return element
    End Function

    ''' <summary>
    ''' 通过获取到的实体和装饰将对应的3D视图切割
    ''' </summary>
    ''' <param name="InElems">装饰和实体</param>
    ''' <param name="type">1：墙、板；2梁、板</param>
    Public Shared Sub Part3DViewEx(commandData As ExternalCommandData, ByVal doc As Document, InElems As List(Of Element), ByVal type As Integer)
        ' Isolates the given elements and their close surroundings in the shared 3D view. Their
        ' combined box is used to find nearby model elements, other elements around them are
        ' hidden, and a section box 100 mm larger than the input box is applied.
        If InElems Is Nothing Then Exit Sub
        Dim newlist As New List(Of Element)
        '3D视图（唯一）
        Dim v3d As View3D = Part3DViewClass.Create3DView(doc, "装饰区域显示", True)
        If v3d Is Nothing Then
            MsgBox("视图创建失败！", vbOKOnly, "提示：")
            Exit Sub
        End If
        '获取视图剖切范围
        Dim partBox As New BoundingBoxXYZ
        Dim InitialCreate As Boolean = True
        ' Boxes are taken in v3d, and elements with no box there are ignored. The first valid box
        ' seeds the union that GetNewBoundingBox then grows.
        For Each elem As Element In InElems '通过实体和装饰面层获取包络范围
            Dim boundbox As BoundingBoxXYZ = elem.BoundingBox(v3d)
            If boundbox Is Nothing Then Continue For
            If InitialCreate Then
                partBox = boundbox
                InitialCreate = False
            Else
                partBox = GetNewBoundingBox(partBox, boundbox)
            End If
        Next
        Dim SectionBox As New BoundingBoxXYZ
        ' A margin of 0.03 internal units on every side widens the search box used to collect
        ' neighbouring elements.
        SectionBox.Min = partBox.Min - New XYZ(0.03, 0.03, 0.03) 'Min Point
        SectionBox.Max = partBox.Max + New XYZ(0.03, 0.03, 0.03) 'Max Point
        '获取包络范围内的所有模型元素
        Dim allelems As IList(Of Element) = RevitIntersectClass.GetElementByBox(doc, SectionBox)
        If allelems.Count = 0 Then
            MsgBox("视图创建失败！", vbOKOnly, "提示：")
            Exit Sub
        End If
        Dim elems As New List(Of Element)
        Dim isExists As New List(Of ElementId)
        '筛选
        For Each elem As Element In allelems
            ' For type 1, floors are left out of the kept set, so they can end up hidden; other
            ' type values keep every element found.
            If type = 1 Then '墙、板
                If TypeOf elem Is Floor Then Continue For
            ElseIf type = 2 Then '梁、板

            End If
            elems.Add(elem)
        Next
        ' The union box of the kept elements defines the region whose other elements get hidden,
        ' and isExists lists the kept ids so the collector skips them.
        Dim bountypartBox As New BoundingBoxXYZ
        InitialCreate = True
        For Each e As Element In elems
            isExists.Add(e.Id)
            Dim box As BoundingBoxXYZ = e.BoundingBox(v3d)
            If box Is Nothing Then Continue For
            If InitialCreate Then
                bountypartBox = box
                InitialCreate = False
            Else
                bountypartBox = GetNewBoundingBox(bountypartBox, box)
            End If
        Next
        Dim qtBoundingBoxIntersectsFilter As BoundingBoxIntersectsFilter =
        New BoundingBoxIntersectsFilter(New Outline(bountypartBox.Min, bountypartBox.Max))
        Dim qtBoundingBoxIsInsideFilter As BoundingBoxIsInsideFilter =
             New BoundingBoxIsInsideFilter(New Outline(bountypartBox.Min, bountypartBox.Max))
        ' Combining the intersects and inside filters catches elements that lie partly or wholly
        ' within the region.
        Dim QzrefileterOr As LogicalOrFilter = New LogicalOrFilter(qtBoundingBoxIntersectsFilter, qtBoundingBoxIsInsideFilter)
        Dim colector As FilteredElementCollector = New FilteredElementCollector(doc, v3d.Id).WherePasses(QzrefileterOr).Excluding(isExists)
        Dim elemIdss As ICollection(Of ElementId) = colector.ToElementIds
        '按照其他的来过滤
        Dim typeFilter As ElementClassFilter = New ElementClassFilter(GetType(Group))
        Dim categoryFilter As ElementCategoryFilter = New ElementCategoryFilter(BuiltInCategory.OST_IOSModelGroups)
        ' Groups, matched by class or by model-group category, are kept out of the hide list.
        QzrefileterOr = New LogicalOrFilter(typeFilter, categoryFilter)
        Dim typeCollector As ICollection(Of ElementId) = colector.WherePasses(QzrefileterOr).ToElementIds
        Dim hideElemIds As New List(Of ElementId)
        For Each elemId As ElementId In elemIdss
            If typeCollector.Contains(elemId) Then Continue For
            Dim elem As Element = doc.GetElement(elemId)
            ' Only elements that the view reports as hideable are passed on to HideElements.
            If elem.CanBeHidden(v3d) Then
                hideElemIds.Add(elemId)
            End If
        Next
        Dim t As New Transaction(doc, "Part3DView")
        t.Start()
        If Not hideElemIds.Count = 0 Then
            RevitClass.HideElements(doc, v3d, hideElemIds)
        End If
        ' The section box is the input union padded by 100 mm, which is 100 / 304.8 feet, Revit's
        ' internal length unit.
        partBox.Min = partBox.Min - New XYZ(100 / 304.8, 100 / 304.8, 100 / 304.8) 'Min Point
        partBox.Max = partBox.Max + New XYZ(100 / 304.8, 100 / 304.8, 100 / 304.8) 'Max Point
        v3d.Parameter(BuiltInParameter.VIEWER_MODEL_CLIP_BOX_ACTIVE).Set(1)
        v3d.SetSectionBox(partBox)
        v3d.DisplayStyle = DisplayStyle.Shading
        t.Commit()
        ' The view is activated only after Commit, because the active view can't be switched while
        ' a transaction is open.
        commandData.Application.ActiveUIDocument.ActiveView = v3d
    End Sub

    ''' <summary>
    ''' Hides every hideable element visible in v3d except the valid input elements, however far
    ''' away they are, and sets a section box 100 mm beyond the combined box of the input elements.
    ''' </summary>
    Public Shared Sub Part3DView(uidoc As UIDocument, doc As Document, InElems As List(Of Element), type As Integer)
        If InElems Is Nothing OrElse InElems.Count = 0 Then Exit Sub
        Dim newlist As New List(Of Element)
        '3D视图（唯一）
        Dim v3d As View3D = Part3DViewClass.Create3DView(doc, "装饰区域显示", True)
        If v3d Is Nothing Then
            MsgBox("视图创建失败！", vbOKOnly, "提示：")
            Exit Sub
        End If
        '获取视图剖切范围
        Dim partBox As New BoundingBoxXYZ
        Dim InitialCreate As Boolean = True
        For Each elem As Element In InElems '通过实体和装饰面层获取包络范围
            ' Invalid (for example deleted) elements are skipped, both for the box and for the
            ' keep list, because reading their data would throw.
            If Not elem.IsValidObject Then Continue For
            Dim boundbox As BoundingBoxXYZ = elem.BoundingBox(v3d)
            If boundbox Is Nothing Then Continue For
            If InitialCreate Then
                partBox = boundbox
                InitialCreate = False
            Else
                partBox = GetNewBoundingBox(partBox, boundbox)
            End If
        Next
        Dim isExists As New List(Of ElementId)
        '筛选
        For Each elem As Element In InElems
            If Not elem.IsValidObject Then Continue For
            isExists.Add(elem.Id)
        Next
        '不显示的Elemsid
        Dim hideElemIds As New List(Of ElementId)
        Dim allelems As IList(Of Element) = Nothing
        ' Collects every element visible in v3d apart from the kept ones.
        allelems = New FilteredElementCollector(doc, v3d.Id).Excluding(isExists).ToElements
        For Each e As Element In allelems
            If e.CanBeHidden(v3d) Then
                hideElemIds.Add(e.Id)
            End If
        Next
        Dim t As New Transaction(doc, "Part3DView")
        t.Start()
        If Not hideElemIds.Count = 0 Then
            RevitClass.HideElements(doc, v3d, hideElemIds)
        End If
        Dim SectionBox As New BoundingBoxXYZ
        SectionBox.Min = partBox.Min - New XYZ(100 / 304.8, 100 / 304.8, 100 / 304.8) 'Min Point
        SectionBox.Max = partBox.Max + New XYZ(100 / 304.8, 100 / 304.8, 100 / 304.8) 'Max Point
        v3d.Parameter(BuiltInParameter.VIEWER_MODEL_CLIP_BOX_ACTIVE).Set(1)
        v3d.SetSectionBox(SectionBox)
        v3d.DisplayStyle = DisplayStyle.Shading
        t.Commit()
        uidoc.Application.ActiveUIDocument.ActiveView = v3d
    End Sub

    ''' <summary>
    ''' Realigns each decoration wall to its stored curve and, when bInspectEx is set, extends a
    ''' straight wall to cover a matching host wall edge. It changes wall locations, so the caller
    ''' must have a transaction open.
    ''' </summary>
    Public Shared Sub InspectDWallLocation(curveDatas As List(Of CustomCurveData))
        For Each customCurveData As CustomCurveData In curveDatas
            If customCurveData.DecorateWallId IsNot Nothing Then
                Dim wallelem As Element = m_activeDoc.GetElement(customCurveData.DecorateWallId)
                If wallelem Is Nothing Then Continue For
                Dim elemLocation As Curve = GetLocationCurve(wallelem)
                Dim decorateCurve As Curve = customCurveData.Curve
                '可能新生成的墙出问题
                If elemLocation.GetEndPoint(0).DistanceTo(customCurveData.Curve.GetEndPoint(0)) > 0.001 OrElse
                    elemLocation.GetEndPoint(1).DistanceTo(customCurveData.Curve.GetEndPoint(1)) > 0.001 Then
                    ' Endpoints are compared start-to-start and end-to-end with a 0.001 tolerance,
                    ' so a curve with reversed direction also counts as moved and gets reassigned.
                    DirectCast(wallelem.Location, LocationCurve).Curve = decorateCurve
                End If
                If customCurveData.bInspectEx Then
                    '存在检查更长的情况，更改
                    Dim inspectCurve As Curve = customCurveData.InspectCurve
                    ' A solid built from inspectCurve finds the walls in the active view that it
                    ' intersects.
                    Dim polySolid As Solid = GeometryClass.CreateSolidFormCurve(m_activeDoc, inspectCurve, 2 / 120, 100 / 3.048, New XYZ(0, 0, 1))
                    Dim existsElems As IList(Of Element) = Nothing
                    RevitIntersectClass.GetElementByInteserct(m_activeDoc, m_activeDoc.ActiveView.Id, GetType(Wall), polySolid, existsElems)
                    If existsElems.Count = 0 Then Continue For
                    Dim matchingcu As Curve = Nothing

                    For Each elem As Element In existsElems
                        ' Only walls with one of the listed 构件类型 values qualify, and the first
                        ' qualifying wall that has an edge lying on inspectCurve supplies
                        ' matchingcu.
                        Dim types As String() = {"砌体内墙", "砌体外墙", "砼内墙", "砼外墙", "砖基础", "间壁墙"}
                        Dim LX As String = RevitDBOClass.GetProperValue(elem, m_activeDoc,
                                                                    "构件类型")
                        If LX Is Nothing OrElse Not types.Contains(LX) Then Continue For
                        Dim edgeArray As EdgeArray = GetPmEdgeArrFromInstance(m_activeDoc, m_activeDoc.Application, elem, -1)
                        If edgeArray Is Nothing OrElse edgeArray.Size = 0 Then Continue For
                        ' Edges are projected onto the horizontal plane through the start point of
                        ' inspectCurve.
                        Dim pl As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, inspectCurve.GetEndPoint(0))
                        Dim curveArray As CurveArray = EdgeArrToCurveArr(edgeArray)
                        curveArray = CurveArrToPlane(curveArray, pl)
                        ' An empty projected edge set skips only this wall.
                        If curveArray.Size = 0 Then Continue For
                        matchingcu = GetCurveOnCurveArray(inspectCurve, curveArray, False)
                        If matchingcu IsNot Nothing Then Exit For
                    Next
                    If matchingcu Is Nothing Then Continue For
                    ' Only pairs where both curves are lines are extended; arcs make no change.
                    If TypeOf matchingcu Is Line AndAlso TypeOf customCurveData.Curve Is Line Then
                        Dim p1 As XYZ = matchingcu.GetEndPoint(0)
                        Dim p2 As XYZ = matchingcu.GetEndPoint(1)
                        Dim p3 As XYZ = customCurveData.Curve.GetEndPoint(0)
                        Dim p4 As XYZ = customCurveData.Curve.GetEndPoint(1)
                        ' The farthest of the four endpoint pairs spans both lines. For example,
                        ' edge (0,0)-(5,0) and curve (3,0)-(8,0) give distances 3, 8, 2 and 3, so
                        ' pair 2 wins and the wall becomes (0,0)-(8,0). Strict comparisons keep
                        ' the earlier pair on ties, and if every distance is zero no line is
                        ' created.
                        Dim tempInt As Integer = 0
                        Dim L As Double = 0.0
                        Dim completeLine As Line = Nothing
                        '1.验证哪两个点最远
                        If p1.DistanceTo(p3) > L Then
                            L = p1.DistanceTo(p3)
                            tempInt = 1
                        End If
                        If p1.DistanceTo(p4) > L Then
                            L = p1.DistanceTo(p4)
                            tempInt = 2
                        End If
                        If p2.DistanceTo(p3) > L Then
                            L = p2.DistanceTo(p3)
                            tempInt = 3
                        End If
                        If p2.DistanceTo(p4) > L Then
                            L = p2.DistanceTo(p4)
                            tempInt = 4
                        End If
                        If tempInt = 1 Then
                            completeLine = GeometryClass.CreateLine(p1, p3)
                        ElseIf tempInt = 2 Then
                            completeLine = GeometryClass.CreateLine(p1, p4)
                        ElseIf tempInt = 3 Then
                            completeLine = GeometryClass.CreateLine(p2, p3)
                        ElseIf tempInt = 4 Then
                            completeLine = GeometryClass.CreateLine(p2, p4)
                        End If
                        If completeLine IsNot Nothing Then
                            ' decorateCurve is a local variable, so customCurveData.Curve keeps
                            ' its old value and only the wall's location changes.
                            decorateCurve = completeLine
                            DirectCast(wallelem.Location, LocationCurve).Curve = completeLine
                        End If
                    ElseIf TypeOf matchingcu Is Arc AndAlso TypeOf customCurveData.Curve Is Arc Then
                    End If
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Finds the level of a detail line by matching its sketch plane name to the name of a floor
    ''' plan view from GetFloorViewPs, then maps that view's GenLevel through GetFloorLevel. Returns
    ''' Nothing when no view name matches.
    ''' </summary>
    Private Shared Function GetCurveElementLevel(curveElem As DetailLine) As Level
        Dim elevel As Level = Nothing
        Dim sketchPlaneName As String = curveElem.SketchPlane.Name
        Dim viewps As List(Of ViewPlan) = RevitFloorClass.GetFloorViewPs(m_activeDoc)
        For Each viewp As ViewPlan In viewps
            If viewp.Name = sketchPlaneName Then
                elevel = viewp.GenLevel
                Exit For
            End If
        Next
        If elevel IsNot Nothing Then
            Return RevitFloorClass.GetFloorLevel(m_activeDoc, elevel)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Treats curveDatas as a closed loop: for a host in category -2000066 it looks up the
    ''' neighbouring entries with wrap-around. With 4 entries, index 0 sees previous 3 and next 1,
    ''' and index 3 sees previous 2 and next 0.
    ''' </summary>
    Private Shared Sub AdjustCurveData(doc As Document, ByVal curveDatas As List(Of CustomCurveData))
        Dim index As Integer = -1
        For Each curveData As CustomCurveData In curveDatas
            ' index is advanced before any Continue For, so it always matches the position of the
            ' current item.
            index = index + 1
            If curveData.HostElemId Is Nothing Then Continue For
            Dim hostElem As Element = doc.GetElement(curveData.HostElemId)
            If hostElem Is Nothing Then Continue For
            If (hostElem.Category.Id.IntegerValue = -2000066 OrElse hostElem.Category.Id.IntegerValue = -2000066) OrElse hostElem.Category.Id.IntegerValue = -2000066 Then
                Dim PreviousCurveData As CustomCurveData = curveDatas((index - 1 + curveDatas.Count) Mod curveDatas.Count)
                Dim nextCurveData As CustomCurveData = curveDatas((index + 1) Mod curveDatas.Count)
            End If
        Next
    End Sub

End Class
