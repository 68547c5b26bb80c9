' Measures how a girder's side faces and bottom are cut by other girders that meet it in plan and
' in height, handing lengths and areas to RetriveDeduction together with the running ByRef totals.
' The current girder's centre line, width and elevations are read once. Each candidate in
' colCrossGirder is then filtered by height overlap, by direction (parallel girders are ignored)
' and by geometric contact with the current girder's rectangular footprint. Without poles, every
' candidate is tested against the whole centre line. With poles, the centre line is first split
' into the stretches no pole overlaps, and each stretch is tested against every candidate. For
' each measured candidate, an area rebuilt from its centre line (trimmed where it runs inside the
' current footprint) is appended to crossGirderParam, and ids whose deduction succeeded go into
' col3DCheckId.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices
Imports GraphicsMathLib
Imports CADLib

Partial Public Class GriderClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 得到横向梁的长度和面积
    ''' </summary>
    Private Sub GetCrossGirderLengthArea2017_New(curGirder As Autodesk.Revit.DB.Element, calcBottom As Boolean, poleObjs() As GraphicsBlock, colCrossGirder As Collection, ByRef crossLen As Double, ByRef crossArea As Double, ByRef bottomArea As Double, ByRef crossGirderParam As Collection, ByRef additionalBottomArea As Double, ByRef col3DCheckId As Collection)
        ' Without candidates there is nothing to deduct, and every ByRef output, including
        ' crossGirderParam, is left exactly as it was passed in.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Exit Sub
        Dim curHeight As Double
        Dim curUpHeight As Double
        Dim curDownHeight As Double
        Dim curWidth As Double
        Dim curLineGraphy As Global.CADLib.GraphicsBlock

        Dim crossGirderHeight As Double

        ' Absolute bottom and top elevations of the current girder, in that argument order; every
        ' candidate's elevations are compared against this pair in IsCross and in the trimming
        ' tests.
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, curGirder, curDownHeight, curUpHeight)

        ' Section height and width of the current girder; the width sets the half-width of the
        ' footprint and the spacing of the side lines.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, curGirder, curHeight, curWidth, Nothing)

        ' Plan centre line of the current girder, before any extension against poles or
        ' candidates.
        curLineGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curGirder)

        Dim startCurGirderPt As PointDouble = Nothing
        Dim endCurGirderPt As PointDouble = Nothing

        ' crossGirderParam is only appended to and never cleared, so entries left by earlier calls
        ' that share the same collection are kept.
        If crossGirderParam Is Nothing Then crossGirderParam = New Collection

        '如有必要,进行梁宽度延伸处理
        curLineGraphy = GetExtendGirderLocation(curLineGraphy, curGirder, poleObjs, colCrossGirder)

        ' Without a centre line no footprint or contact test is possible, so nothing is
        ' accumulated.
        If curLineGraphy Is Nothing Then Exit Sub

        ' End points of the possibly extended centre line; they are compared with each candidate's
        ' end points to detect end-to-end contact, and tested against candidate footprints for
        ' curIsEnd and curIsOnPath.
        curLineGraphy.GetBegEndPoint(startCurGirderPt, endCurGirderPt)

        '构造出当前梁的矩形面
        Dim curGirderAreaGraphy As Global.CADLib.GraphicsBlock
        curGirderAreaGraphy = ConstructGirderAreaObj(curGirder)

        ' Footprint of the current girder: the centre line offset by half the width to each side,
        ' e.g. a width of 300 gives 150 each way. Only this offset footprint is used from here on.
        curGirderAreaGraphy = GetAreaObj(curLineGraphy, curWidth / 2)

        If curGirderAreaGraphy Is Nothing Then Exit Sub


        ' Two side lines at the current width; each branch passes them to
        ' GetGirderOverLineObjWithoutPole or GetGirderOverLineObjWithPole, and the lines returned
        ' are fed one at a time to RetriveDeduction.
        Dim curGirderSideLines As Collection
        '构建梁的两侧边
        curGirderSideLines = ConstructGirderSideObj(curLineGraphy, curWidth)


        Dim im_j As New Judgement

        ' Flag of curEle from im_j.IsLL; it is compared with each candidate's flag to set isCorner
        ' or isCenter.
        Dim isGirderLL As Boolean = im_j.IsLL(m_doc, curEle)
        '找到与之相交的横向梁
        If poleObjs Is Nothing Then
            ' Branch without poles: every candidate is checked against the whole current girder.
            For Each crossGirder As Autodesk.Revit.DB.Element In colCrossGirder
                ' Only candidates placed by a location curve have a plan centre line to intersect,
                ' so others are skipped.
                If crossGirder.Location Is Nothing OrElse Not TypeOf crossGirder.Location Is Autodesk.Revit.DB.LocationCurve Then Continue For

                Dim crossGirderUpHeight As Double = 0
                Dim crossGirderDownHeight As Double = 0
                ' Candidate elevations are fetched for every curve-based candidate, before any
                ' plan test, because the height test comes first.
                ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossGirder, crossGirderDownHeight, crossGirderUpHeight)

                Dim crossHeight As Double = 0
                ' A candidate qualifies if its elevation range overlaps the current one (IsCross
                ' also returns the overlap in crossHeight), or, when the bottom is being
                ' calculated, if the current bottom sits at or below the candidate's top, so a
                ' girder lying under the current one still counts.
                If IsCross(curUpHeight, curDownHeight, crossGirderUpHeight, crossGirderDownHeight, crossHeight) OrElse (calcBottom AndAlso curDownHeight <= crossGirderUpHeight) Then '高度相交
                    '相交则继续判断

                    Dim crossWidth As Double = 0
                    ' crossWidth is used only for the trimmed area built at the end of this
                    ' iteration.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, crossGirder, crossGirderHeight, crossWidth, Nothing)

                    ' The overlap is clamped only when it exceeds both section heights, and then
                    ' to the smaller one: overlap 800 with heights 600 and 500 becomes 500, while
                    ' overlap 800 with heights 600 and 900 stays 800 because it does not exceed
                    ' 900.
                    If crossHeight > crossGirderHeight Then
                        If crossHeight > curHeight Then
                            crossHeight = System.Math.Min(crossGirderHeight, curHeight)
                        End If
                    End If
                    Dim crossGirderAreaGraphy As Global.CADLib.GraphicsBlock
                    '通过参数构建梁的面

                    crossGirderAreaGraphy = ConstructGirderAreaObj(crossGirder)
                    ' Without a candidate footprint no intersection can be measured, so the
                    ' candidate is skipped.
                    If crossGirderAreaGraphy Is Nothing Then Continue For

                    Dim crossLineGraphy As Global.CADLib.GraphicsBlock

                    ' Candidate centre line, extended against poleObjs (Nothing in this branch)
                    ' and curEle; a missing line skips the candidate.
                    crossLineGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirder)

                    '如有必要,进行梁宽度延伸处理
                    crossLineGraphy = GetExtendGirderLocation(crossLineGraphy, crossGirder, poleObjs, curEle)


                    If crossLineGraphy Is Nothing Then Continue For

                    ' Same IsLL test applied to the candidate, so the two flags can be compared.
                    Dim isGirderCrosfLL As Boolean = im_j.IsLL(m_doc, crossGirder)

                    Dim isCorner As Boolean
                    ' isCorner is True when both girders give the same IsLL result and False when
                    ' they differ; it is stored as isSomeType and also gates the skip in the
                    ' trimming tests.
                    If isGirderLL Xor isGirderCrosfLL Then
                        isCorner = False
                    Else
                        isCorner = True
                    End If


                    Dim startPt As Global.CADLib.PointDouble
                    Dim endPt As Global.CADLib.PointDouble
                    startPt = New Global.CADLib.PointDouble
                    endPt = New Global.CADLib.PointDouble

                    ' Candidate end points, used for corner detection, for the footprint contact
                    ' flags and as the base of the trimmed line.
                    crossLineGraphy.GetBegEndPoint(startPt, endPt)

                    Dim isCornerExists As Boolean = False

                    '横向梁是否为两物体的顶点关联
                    If ComponentMath.IsSamePoint(startCurGirderPt, startPt) OrElse ComponentMath.IsSamePoint(startCurGirderPt, endPt) OrElse
                       ComponentMath.IsSamePoint(endCurGirderPt, startPt) OrElse ComponentMath.IsSamePoint(endCurGirderPt, endPt) Then
                        ' A shared end point means the girders meet end to end. If the current
                        ' girder is shallower than the candidate, the candidate is dropped
                        ' outright; otherwise the non-corner block below is still skipped, so
                        ' corner candidates never reach RetriveDeduction or crossGirderParam in
                        ' this branch.
                        isCornerExists = True
                        If curHeight < crossGirderHeight Then
                            Continue For
                        End If
                    End If

                    ' Only candidates without a shared end point are measured, which is why
                    ' isCornerExists is always False when it is stored in crossData below.
                    If Not isCornerExists Then
                        Dim isBiggerAng As Boolean
                        '如果没有顶点检测到，则进行附加算法判断（主要是为了雨棚的情况下）
                        isBiggerAng = IsBigger(curGirder, crossGirder, False)

                        ' startPtIsEnd becomes True when either candidate end point passes
                        ' IsVisible or IsOnObjPath on the current footprint, and endPtIsEnd only
                        ' when one passes IsOnObjPath; they are stored as isEnd and isOnPath
                        ' respectively.
                        Dim startPtIsEnd As Boolean = False
                        Dim endPtIsEnd As Boolean = False

                        If LayerObjectClass.IsVisible(curGirderAreaGraphy, startPt) OrElse LayerObjectClass.IsVisible(curGirderAreaGraphy, endPt) _
                            OrElse OverlayClass.IsOnObjPath(curGirderAreaGraphy, startPt) OrElse OverlayClass.IsOnObjPath(curGirderAreaGraphy, endPt) Then
                            startPtIsEnd = True
                            If OverlayClass.IsOnObjPath(curGirderAreaGraphy, startPt) OrElse OverlayClass.IsOnObjPath(curGirderAreaGraphy, endPt) Then
                                endPtIsEnd = True
                            End If

                        End If

                        ' curIsEnd and curIsOnPath are the mirror tests, made with the current
                        ' girder's end points against the candidate footprint.
                        Dim curIsEnd As Boolean = False

                        If LayerObjectClass.IsVisible(crossGirderAreaGraphy, startCurGirderPt) OrElse LayerObjectClass.IsVisible(crossGirderAreaGraphy, endCurGirderPt) Then
                            curIsEnd = True
                        End If

                        Dim curIsOnPath As Boolean = False
                        If OverlayClass.IsOnObjPath(crossGirderAreaGraphy, startCurGirderPt) OrElse OverlayClass.IsOnObjPath(crossGirderAreaGraphy, endCurGirderPt) Then
                            curIsOnPath = True
                        End If

                        ' Parallel girders are not treated as crossing, so they contribute no
                        ' deduction and no crossGirderParam entry.
                        If Not LayerObjectClass.IsParallelObj(curLineGraphy, crossLineGraphy) Then

                            ' Side lines of the current girder selected against the candidate
                            ' footprint and the candidate end points; Nothing means no side is
                            ' cut.
                            Dim curSideLines() As GraphicsBlock = GetGirderOverLineObjWithoutPole(curGirderSideLines, curLineGraphy, curGirderAreaGraphy, crossGirderAreaGraphy, startPt, endPt)

                            Dim crossOverAreaGraphys() As GraphicsBlock = Nothing
                            ' Intersection pieces of the two footprints; both these and the side
                            ' lines must exist before anything is measured.
                            OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, curGirderAreaGraphy, crossGirderAreaGraphy, crossOverAreaGraphys)
                            '获取两边线与横向梁面相交的最短的一端
                            If curSideLines IsNot Nothing AndAlso Not crossOverAreaGraphys Is Nothing Then
                                ' One GirderOverClass per side line pairs that line with the first
                                ' intersection piece it crosses and with that piece's edges
                                ' running along the current girder.
                                Dim girderMbrOverCollection As New Collection
                                For Each curSideLine As Global.CADLib.GraphicsBlock In curSideLines
                                    Dim girderMbrOver As New GirderOverClass
                                    girderMbrOver.overLine = curSideLine

                                    For Each crossObj As GraphicsBlock In crossOverAreaGraphys
                                        If OverlayClass.IsLineOverAreaGraphy(curSideLine, crossObj) Then
                                            girderMbrOver.overArea = crossObj
                                            ' Each matched intersection piece is cast to
                                            ' UnionBlock to walk its edges, so the cast throws if
                                            ' GetOverGraphy returns another kind. An edge is kept
                                            ' when it is parallel to the current centre line and
                                            ' lies on the current footprint's path.
                                            For Each subObj As Global.CADLib.GraphicsBlock In CType(crossObj, UnionBlock).data
                                                If LayerObjectClass.IsParallelObj(subObj, curLineGraphy) AndAlso OverlayClass.IsOnObjPath(curGirderAreaGraphy, subObj) Then
                                                    If girderMbrOver.overSideLine Is Nothing Then
                                                        ' Grows overSideLine by one slot per kept edge:
                                                        ' ReDim (0) creates one slot, and ReDim Preserve to
                                                        ' the old Length adds one, so the new edge always
                                                        ' goes at Length - 1.
                                                        ReDim girderMbrOver.overSideLine(0)
                                                    Else
                                                        ReDim Preserve girderMbrOver.overSideLine(girderMbrOver.overSideLine.Length)
                                                    End If
                                                    girderMbrOver.overSideLine(girderMbrOver.overSideLine.Length - 1) = subObj
                                                End If
                                            Next


                                            ' Only the first intersection piece a side line
                                            ' crosses is recorded.
                                            Exit For
                                        End If
                                    Next

                                    ' The entry is added even when no piece was crossed, in which
                                    ' case overArea and overSideLine stay Nothing.
                                    girderMbrOverCollection.Add(girderMbrOver)

                                Next

                                ' crossData gathers the heights, contact flags and widths passed
                                ' to RetriveDeduction; only the per-side fields are overwritten in
                                ' the loop below.
                                Dim crossData As GirderCrossData = Nothing

                                crossData.crossHeight = crossHeight
                                crossData.curHeight = curHeight

                                crossData.curDownHeight = curDownHeight
                                crossData.curUpHeight = curUpHeight

                                crossData.crossGirderHeight = crossGirderHeight
                                crossData.crossGirderDownHeight = crossGirderDownHeight
                                crossData.crossGirderUpHeight = crossGirderUpHeight

                                crossData.calcBottom = calcBottom

                                crossData.isBiggerAng = isBiggerAng
                                crossData.isEnd = startPtIsEnd

                                crossData.isOnPath = endPtIsEnd
                                crossData.curIsEnd = curIsEnd
                                crossData.curIsOnPath = curIsOnPath
                                crossData.isCorner = isCornerExists

                                crossData.curWidth = curWidth

                                ' isSomeType receives the same-kind flag and isLL the candidate's
                                ' own flag.
                                crossData.isSomeType = isCorner
                                crossData.isLL = isGirderCrosfLL

                                crossData.girderOverAreaGraphys = Nothing

                                ' For bottom calculation the full footprint intersection is
                                ' recomputed and passed on; in the pole branch the same field
                                ' holds only the parts no pole covers.
                                If calcBottom Then
                                    Dim curCrossOverAreaGraphys() As GraphicsBlock = Nothing
                                    OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, curGirderAreaGraphy, crossGirderAreaGraphy, curCrossOverAreaGraphys)
                                    crossData.girderOverAreaGraphys = curCrossOverAreaGraphys

                                End If
                                ' isLineCross records whether the current centre line itself
                                ' crosses the candidate footprint, as opposed to only its sides.
                                If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, crossGirderAreaGraphy) Then
                                    crossData.isLineCross = True
                                Else
                                    crossData.isLineCross = False
                                End If


                                ' isCalculated starts True and is handed to RetriveDeduction for
                                ' every side line; the trimming block below runs only if it is
                                ' still True afterwards.
                                Dim isCalculated As Boolean = True
                                '单侧线的形式获得墙梁面
                                For Each girderMbrOver As GirderOverClass In girderMbrOverCollection
                                    ' Each side line starts with boardArea 0 and carries its own
                                    ' line, edges and intersection piece, while the height and
                                    ' contact fields stay shared across side lines.
                                    Dim boardArea = 0
                                    crossData.boardArea = boardArea
                                    crossData.lineObj = girderMbrOver.overLine
                                    crossData.sideLines = girderMbrOver.overSideLine
                                    crossData.areaGraphy = girderMbrOver.overArea
                                    crossData.isNotOverPole = False
                                    '如果有一部分没有柱子覆盖，则整面面积计算为柱子覆盖。
                                    If Not poleObjs Is Nothing Then
                                        For i As Integer = 0 To poleObjs.Length - 1
                                            If OverlayClass.IsOverGraphy(poleObjs(i), crossData.areaGraphy) Then
                                                crossData.isNotOverPole = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    ' RetriveDeduction receives the running totals, and a True
                                    ' result marks the candidate for 3D checking.
                                    If RetriveDeduction(crossData, crossArea, crossLen, bottomArea, additionalBottomArea, isCalculated) Then
                                        ' col3DCheckId is keyed by the id string so each candidate
                                        ' is added once however many side lines succeed; the
                                        ' collection must not be Nothing.
                                        If Not col3DCheckId.Contains(crossGirder.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(crossGirder.Id.IntegerValue, crossGirder.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Next


                                ' Trimming: if the candidate centre line runs into the current
                                ' footprint, the length inside is measured so the candidate's area
                                ' can be rebuilt from a shortened line. At most one end is
                                ' trimmed, because the start is tried first and the end only when
                                ' the start was not.
                                Dim isStartOverLine As Boolean = False
                                Dim isEndOverLine As Boolean = False
                                Dim startOverLineLen As Double = 0
                                If isCalculated Then
                                    ' The start end only counts when startPt is on the path of, or
                                    ' passes IsVisible on, the current footprint, and the
                                    ' candidate line overlaps that footprint.
                                    If OverlayClass.IsOnObjPath(curGirderAreaGraphy, startPt) OrElse LayerObjectClass.IsVisible(curGirderAreaGraphy, startPt) Then
                                        If OverlayClass.IsLineOverAreaGraphy(crossLineGraphy, curGirderAreaGraphy) Then
                                            If curIsEnd OrElse curIsOnPath Then
                                                If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, crossGirderAreaGraphy) Then
                                                    ' With end contact and both centre lines crossing
                                                    ' the other footprint, the trim is skipped when the
                                                    ' current girder is no deeper and its bottom no
                                                    ' higher than the candidate, isBiggerAng is set, the
                                                    ' equal-height-different-bottom case does not apply,
                                                    ' and the kinds match or the candidate is not IsLL.
                                                    If curHeight <= crossGirderHeight AndAlso curDownHeight <= crossGirderDownHeight Then
                                                        If isBiggerAng AndAlso Not (curHeight = crossGirderHeight AndAlso curDownHeight <> crossGirderDownHeight) AndAlso (isCorner OrElse Not isGirderCrosfLL) Then
                                                            GoTo Line2
                                                        End If
                                                    End If

                                                    ' Pieces of the candidate centre line inside the
                                                    ' current footprint; all their lengths are summed,
                                                    ' so pieces of 120 and 80 give startOverLineLen 200.
                                                    Dim lineOverGraphys() As GraphicsBlock = Nothing
                                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossLineGraphy, curGirderAreaGraphy, lineOverGraphys)
                                                    ' No overlap pieces: the start stays untrimmed and
                                                    ' the end is tried instead.
                                                    If lineOverGraphys Is Nothing Then GoTo Line2

                                                    isStartOverLine = True

                                                    For Each crossOverAreaGraphy As GraphicsBlock In lineOverGraphys
                                                        startOverLineLen += crossOverAreaGraphy.CalcLen()
                                                    Next
                                                    GoTo Line2
                                                End If
                                            End If
                                            ' Without end contact, the overlap is measured with no
                                            ' height or angle conditions.
                                            Dim crossOverAreaGraphy1() As GraphicsBlock = Nothing
                                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossLineGraphy, curGirderAreaGraphy, crossOverAreaGraphy1)

                                            If Not crossOverAreaGraphy1 Is Nothing Then
                                                isStartOverLine = True
                                                For Each overGraphy As GraphicsBlock In crossOverAreaGraphy1
                                                    startOverLineLen += overGraphy.CalcLen()
                                                Next
                                            End If
                                        End If
                                    End If
' Falls through here with isStartOverLine False whenever the start was not trimmed, and the end
' then gets the same tests.
Line2:
                                    If Not isStartOverLine Then

                                        If OverlayClass.IsOnObjPath(curGirderAreaGraphy, endPt) OrElse LayerObjectClass.IsVisible(curGirderAreaGraphy, endPt) Then
                                            If OverlayClass.IsLineOverAreaGraphy(crossLineGraphy, curGirderAreaGraphy) Then
                                                If curIsEnd OrElse curIsOnPath Then
                                                    If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, crossGirderAreaGraphy) Then
                                                        If curHeight <= crossGirderHeight AndAlso curDownHeight <= crossGirderDownHeight Then
                                                            If isBiggerAng AndAlso Not (curHeight = crossGirderHeight AndAlso curDownHeight <> crossGirderDownHeight) AndAlso (isCorner OrElse Not isGirderCrosfLL) Then
                                                                GoTo Line3
                                                            End If
                                                        End If
                                                        Dim lineOverGraphys() As GraphicsBlock = Nothing
                                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossLineGraphy, curGirderAreaGraphy, lineOverGraphys)
                                                        If lineOverGraphys Is Nothing Then GoTo Line3
                                                        isEndOverLine = True
                                                        For Each crossOverAreaGraphy As GraphicsBlock In lineOverGraphys
                                                            ' The end overlap is summed into the same
                                                            ' startOverLineLen, which is still 0 because the
                                                            ' start was not trimmed.
                                                            startOverLineLen += crossOverAreaGraphy.CalcLen()

                                                        Next
                                                        GoTo Line3
                                                    End If
                                                End If
                                                Dim crossOverAreaGraphy1() As GraphicsBlock = Nothing
                                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossLineGraphy, curGirderAreaGraphy, crossOverAreaGraphy1)

                                                If Not crossOverAreaGraphy1 Is Nothing Then
                                                    isEndOverLine = True
                                                    For Each overGraphy As GraphicsBlock In crossOverAreaGraphy1
                                                        startOverLineLen += overGraphy.CalcLen()
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
' Reached directly when isCalculated is False, in which case both points stay untrimmed.
Line3:
                                '构建新的线供新的面计算使用
                                Dim newStartPt As Global.CADLib.PointDouble = startPt
                                Dim newEndPt As Global.CADLib.PointDouble = endPt


                                If isStartOverLine Then
                                    ' The start point is moved by the negated overlap along the
                                    ' start-to-end angle; an overlap of 200 passes -200 to
                                    ' GetExtendPt.
                                    Dim startLineAng As Double = ComponentMath.GetLineAngle(startPt, endPt)
                                    newStartPt = ComponentMath.GetExtendPt(startPt, startLineAng, -startOverLineLen)
                                End If

                                ' The end point is moved the same way, along the end-to-start
                                ' angle.
                                If isEndOverLine Then
                                    Dim startLineAng As Double = ComponentMath.GetLineAngle(endPt, startPt)
                                    newEndPt = ComponentMath.GetExtendPt(endPt, startLineAng, -startOverLineLen)
                                End If

                                Dim curSideObj As GraphicsBlock = Nothing
                                ' Straight candidates get a new two-point line from the trimmed
                                ' points; arcs are rebuilt whole and ignore the trimming, and any
                                ' other kind leaves curSideObj Nothing.
                                If TypeOf crossLineGraphy Is Global.CADLib.PolyLineBlock Then
                                    curSideObj = LayerObjectClass.ConstructGraphy(newStartPt, newEndPt)
                                ElseIf TypeOf crossLineGraphy Is Global.CADLib.ArcBlock Then
                                    Dim r As Double = ComponentMath.GetRadiusByMbr(CType(crossLineGraphy, ArcBlock).DblMbr)
                                    Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(CType(crossLineGraphy, ArcBlock).DblMbr)
                                    ' The arc is rebuilt from the centre and radius of its
                                    ' bounding box, with its angles mirrored through 360 and
                                    ' swapped: StartAng 30 and EndAng 90 give 270 to 330.
                                    Dim startAng As Double = 360 - CType(crossLineGraphy, ArcBlock).EndAng
                                    Dim endAng As Double = 360 - CType(crossLineGraphy, ArcBlock).StartAng
                                    curSideObj = LayerObjectClass.ConstructGraphy1(originPt, r, startAng, endAng)
                                End If

                                Dim curHeightAreaGraphy As Global.CADLib.GraphicsBlock
                                ' Half-width offset of the new line. CInt rounds the width first,
                                ' so a width of 250.6 gives 251 / 2 = 125.5, unlike the unrounded
                                ' half-width of the current footprint.
                                curHeightAreaGraphy = GetAreaObj(curSideObj, CInt(crossWidth) / 2)

                                ' If no area comes back, the untrimmed footprint from
                                ' ConstructGirderAreaObj is recorded instead.
                                If Not curHeightAreaGraphy Is Nothing Then
                                    crossGirderAreaGraphy = curHeightAreaGraphy
                                End If
                                ' Every measured non-parallel candidate is recorded with its
                                ' footprint, elevations and integer id, whether or not
                                ' RetriveDeduction returned True.
                                Dim overObj As New CptLib.OverObjClass
                                overObj.obj = crossGirderAreaGraphy
                                overObj.upHeight = crossGirderUpHeight
                                overObj.downHeight = crossGirderDownHeight
                                overObj.id = crossGirder.Id.IntegerValue
                                crossGirderParam.Add(overObj)
                            End If
                        End If

                    End If
                End If
            Next
        Else
            ' Branch with poles: the stretches of the current centre line that no pole overlaps
            ' are found first, and only those are tested against candidates.
            Dim overPoleAreaGraphys() As GraphicsBlock = Nothing
            ' Pieces of the centre line overlapping each pole are gathered into one array; poles
            ' the line does not touch add nothing.
            For Each poleObj As GraphicsBlock In poleObjs
                Dim objs As GraphicsBlock() = Nothing
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, curLineGraphy, poleObj, objs)
                If objs IsNot Nothing Then
                    For Each item As GraphicsBlock In objs
                        ' Same grow-by-one pattern: the first piece creates slot 0, and each later
                        ' one extends the array by one.
                        If overPoleAreaGraphys Is Nothing Then
                            ReDim overPoleAreaGraphys(0)
                        Else
                            ReDim Preserve overPoleAreaGraphys(overPoleAreaGraphys.Length)
                        End If
                        overPoleAreaGraphys(overPoleAreaGraphys.Length - 1) = item

                    Next
                End If

            Next

            ' GetNotOverPart removes the pole-covered pieces from the centre line; when it yields
            ' Nothing, no deduction and no crossGirderParam entry is made.
            Dim notOverPartLines() As GraphicsBlock = Nothing
            GetNotOverPart(curLineGraphy, overPoleAreaGraphys, notOverPartLines)

            If notOverPartLines IsNot Nothing Then

                ' Every candidate is tested once per uncovered stretch, so a candidate next to
                ' several stretches can be measured and recorded in crossGirderParam several
                ' times.
                For Each notOverPartLine As GraphicsBlock In notOverPartLines

                    For Each loopGirder As Autodesk.Revit.DB.Element In colCrossGirder
                        If loopGirder.Location Is Nothing OrElse Not TypeOf loopGirder.Location Is Autodesk.Revit.DB.LocationCurve Then Continue For

                        Dim loopGirderUpHeight As Double = 0
                        Dim loopGirderDownHeight As Double = 0
                        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, loopGirder, loopGirderDownHeight, loopGirderUpHeight)

                        Dim crossHeight As Double = 0
                        ' Here only a real elevation overlap qualifies: unlike the branch without
                        ' poles, there is no calcBottom alternative and no clamp of crossHeight.
                        If IsCross(curUpHeight, curDownHeight, loopGirderUpHeight, loopGirderDownHeight, crossHeight) Then '高度相交

                            Dim loopGirderHeight As Double
                            Dim loopGirderWidth As Double
                            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, loopGirder, loopGirderHeight, loopGirderWidth, Nothing)

                            Dim loopGirderAreaGraphy As Global.CADLib.GraphicsBlock
                            '通过参数构建梁的面

                            loopGirderAreaGraphy = ConstructGirderAreaObj(loopGirder)
                            ' Candidates without a footprint cannot be intersected and are
                            ' skipped.
                            If loopGirderAreaGraphy Is Nothing Then Continue For

                            Dim loopLineGraphy As Global.CADLib.GraphicsBlock

                            loopLineGraphy = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, loopGirder)

                            '如有必要,进行梁宽度延伸处理
                            loopLineGraphy = GetExtendGirderLocation(loopLineGraphy, loopGirder, poleObjs, curEle)


                            ' The candidate line is extended against the poles and curEle; a
                            ' missing line skips the candidate.
                            If loopLineGraphy Is Nothing Then Continue For

                            Dim isLoopGirderLL As Boolean = im_j.IsLL(m_doc, loopGirder)

                            Dim isCenter As Boolean
                            ' isCenter plays the role isCorner plays in the other branch and is
                            ' stored as isSomeType.
                            If isGirderLL Xor isLoopGirderLL Then
                                isCenter = False
                            Else
                                isCenter = True
                            End If


                            Dim startPt As Global.CADLib.PointDouble
                            Dim endPt As Global.CADLib.PointDouble
                            startPt = New Global.CADLib.PointDouble
                            endPt = New Global.CADLib.PointDouble

                            loopLineGraphy.GetBegEndPoint(startPt, endPt)

                            ' Shared end points are only recorded here; unlike the branch without
                            ' poles, such candidates are neither dropped nor excluded from
                            ' measurement.
                            Dim isCornerExists As Boolean = False
                            '横向梁是否为两物体的顶点关联
                            If ComponentMath.IsSamePoint(startCurGirderPt, startPt) OrElse ComponentMath.IsSamePoint(startCurGirderPt, endPt) OrElse
                               ComponentMath.IsSamePoint(endCurGirderPt, startPt) OrElse ComponentMath.IsSamePoint(endCurGirderPt, endPt) Then
                                isCornerExists = True
                            End If
                            ' isBiggerAng is a Double here: -1 when IsBigger is True and 0
                            ' otherwise, so the trimming tests compare it with 0.
                            Dim isBiggerAng As Double = If(IsBigger(curGirder, loopGirder, False), -1, 0)

                            Dim startPtIsEnd As Boolean = False
                            Dim endPtIsEnd As Boolean = False


                            ' Same end point flags as the other branch, tested against the current
                            ' footprint and the candidate footprint.
                            If LayerObjectClass.IsVisible(curGirderAreaGraphy, startPt) OrElse LayerObjectClass.IsVisible(curGirderAreaGraphy, endPt) _
                                OrElse OverlayClass.IsOnObjPath(curGirderAreaGraphy, startPt) OrElse OverlayClass.IsOnObjPath(curGirderAreaGraphy, endPt) Then
                                startPtIsEnd = True
                                If OverlayClass.IsOnObjPath(curGirderAreaGraphy, startPt) OrElse OverlayClass.IsOnObjPath(curGirderAreaGraphy, endPt) Then
                                    endPtIsEnd = True
                                End If

                            End If

                            Dim curIsEnd As Boolean = False

                            If LayerObjectClass.IsVisible(loopGirderAreaGraphy, startCurGirderPt) OrElse LayerObjectClass.IsVisible(loopGirderAreaGraphy, endCurGirderPt) Then
                                curIsEnd = True
                            End If

                            Dim curIsOnPath As Boolean = False
                            If OverlayClass.IsOnObjPath(loopGirderAreaGraphy, startCurGirderPt) OrElse OverlayClass.IsOnObjPath(loopGirderAreaGraphy, endCurGirderPt) Then
                                curIsOnPath = True
                            End If
                            If Not LayerObjectClass.IsParallelObj(curLineGraphy, loopLineGraphy) Then
                                ' Side lines are limited to the current uncovered stretch; a
                                ' candidate touching no side of this stretch is skipped without a
                                ' crossGirderParam entry.
                                Dim curSideLines() As GraphicsBlock = GetGirderOverLineObjWithPole(curGirderSideLines, notOverPartLine, loopGirderAreaGraphy, curGirderAreaGraphy, startPt, endPt)

                                If curSideLines Is Nothing Then Continue For

                                ' crossData is declared inside the loop, so sideLines, areaGraphy
                                ' and isNotOverPole keep their default values in this branch; only
                                ' lineObj and boardArea change per side line.
                                Dim crossData As GirderCrossData = Nothing
                                crossData.crossHeight = crossHeight
                                crossData.curHeight = curHeight

                                crossData.curDownHeight = curDownHeight
                                crossData.curUpHeight = curUpHeight

                                crossData.crossGirderHeight = loopGirderHeight
                                crossData.crossGirderDownHeight = loopGirderDownHeight
                                crossData.crossGirderUpHeight = loopGirderUpHeight

                                crossData.calcBottom = calcBottom

                                crossData.isBiggerAng = isBiggerAng
                                crossData.isEnd = startPtIsEnd

                                crossData.isOnPath = endPtIsEnd
                                crossData.curIsEnd = curIsEnd
                                crossData.curIsOnPath = curIsOnPath

                                crossData.isCorner = isCornerExists

                                crossData.curWidth = curWidth

                                crossData.isSomeType = isCenter
                                crossData.isLL = isLoopGirderLL

                                crossData.girderOverAreaGraphys = Nothing

                                ' Bottom overlap: each footprint intersection piece minus every
                                ' pole that overlaps it, so only the part of the junction not
                                ' covered by poles is passed on.
                                If crossData.calcBottom Then
                                    Dim crossOverAreaGraphys() As GraphicsBlock = Nothing
                                    '获得与当前梁相交的交集面
                                    OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, curGirderAreaGraphy, loopGirderAreaGraphy, crossOverAreaGraphys)

                                    Dim notOverPoinseObjs() As GraphicsBlock = Nothing
                                    If Not crossOverAreaGraphys Is Nothing Then
                                        For Each curGraphy As GraphicsBlock In crossOverAreaGraphys

                                            Dim overQZObjs() As GraphicsBlock = Nothing
                                            '循环所有裙柱 求不被任何裙柱覆盖的面
                                            For Each poweObj As GraphicsBlock In poleObjs
                                                ' Poles overlapping this piece are collected; if
                                                ' none do, overQZObjs is still Nothing when handed
                                                ' to GetNotOverGraphy.
                                                If OverlayClass.IsOverGraphy1(curGraphy, poweObj) Then
                                                    If overQZObjs Is Nothing Then
                                                        ReDim overQZObjs(0)
                                                    Else
                                                        ReDim Preserve overQZObjs(overQZObjs.Length)
                                                    End If
                                                    overQZObjs(overQZObjs.Length - 1) = poweObj
                                                End If
                                            Next
                                            '求不被任何裙柱覆盖的面
                                            Dim notOverQZObjs() As GraphicsBlock = Nothing
                                            ' Remainders of all pieces are appended to
                                            ' notOverPoinseObjs; when no piece leaves a remainder,
                                            ' the field ends up Nothing.
                                            GraphyMath.GetNotOverGraphy(GraphicsMathLib.PubModule.CadObj, curGraphy, overQZObjs, notOverQZObjs)

                                            If Not notOverQZObjs Is Nothing Then
                                                For Each notOverQzItem As GraphicsBlock In notOverQZObjs
                                                    If notOverPoinseObjs Is Nothing Then
                                                        ReDim notOverPoinseObjs(0)
                                                    Else
                                                        ReDim Preserve notOverPoinseObjs(notOverPoinseObjs.Length)
                                                    End If
                                                    notOverPoinseObjs(notOverPoinseObjs.Length - 1) = notOverQzItem
                                                Next
                                            End If

                                        Next
                                    End If
                                    ' The result does not depend on the stretch, so it is
                                    ' recomputed identically for each uncovered stretch.
                                    crossData.girderOverAreaGraphys = notOverPoinseObjs
                                End If

                                If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, loopGirderAreaGraphy) Then
                                    crossData.isLineCross = True
                                Else
                                    crossData.isLineCross = False
                                End If
                                ' As in the other branch, the trimming below needs isCalculated to
                                ' remain True after every RetriveDeduction call.
                                Dim isCalculated As Boolean = True

                                For Each curSideLine As GraphicsBlock In curSideLines
                                    Dim boardArea = 0
                                    crossData.boardArea = boardArea
                                    crossData.lineObj = curSideLine
                                    ' Same accumulation and one-time id registration as the branch
                                    ' without poles.
                                    If RetriveDeduction(crossData, crossArea, crossLen, bottomArea, additionalBottomArea, isCalculated) Then
                                        If Not col3DCheckId.Contains(loopGirder.Id.IntegerValue.ToString) Then
                                            col3DCheckId.Add(loopGirder.Id.IntegerValue, loopGirder.Id.IntegerValue.ToString)
                                        End If
                                    End If
                                Next

                                Dim isStartOverLine As Boolean = False
                                Dim isEndOverLine As Boolean = False
                                Dim startOverLineLen As Double = 0
                                ' Trimming mirrors the branch without poles, with isBiggerAng
                                ' compared against 0 and isCenter in place of isCorner.
                                If isCalculated Then
                                    If OverlayClass.IsOnObjPath(curGirderAreaGraphy, startPt) OrElse LayerObjectClass.IsVisible(curGirderAreaGraphy, startPt) Then


                                        If OverlayClass.IsLineOverAreaGraphy(loopLineGraphy, curGirderAreaGraphy) Then
                                            If curIsEnd OrElse curIsOnPath Then
                                                If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, loopGirderAreaGraphy) Then
                                                    If curHeight <= loopGirderHeight AndAlso curDownHeight <= loopGirderDownHeight Then
                                                        If isBiggerAng <> 0 AndAlso Not (curHeight = loopGirderHeight AndAlso curDownHeight <> loopGirderDownHeight) AndAlso (isCenter OrElse Not isLoopGirderLL) Then
                                                            GoTo Line6
                                                        End If
                                                    End If
                                                    Dim crossOverAreaGraphys() As GraphicsBlock = Nothing
                                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, loopLineGraphy, curGirderAreaGraphy, crossOverAreaGraphys)
                                                    If crossOverAreaGraphys Is Nothing Then GoTo Line6

                                                    isStartOverLine = True
                                                    For Each crossOverAreaGraphy As GraphicsBlock In crossOverAreaGraphys
                                                        startOverLineLen += crossOverAreaGraphy.CalcLen()
                                                    Next
                                                    GoTo Line6
                                                End If
                                            End If
                                            Dim crossOverAreaGraphy1() As GraphicsBlock = Nothing
                                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, loopLineGraphy, curGirderAreaGraphy, crossOverAreaGraphy1)

                                            If Not crossOverAreaGraphy1 Is Nothing Then
                                                isStartOverLine = True
                                                For Each overGraphy As GraphicsBlock In crossOverAreaGraphy1
                                                    startOverLineLen += overGraphy.CalcLen()
                                                Next
                                            End If
                                        End If
                                    End If
' Falls through here with isStartOverLine False whenever the start was not trimmed, and the end
' gets the same tests.
Line6:
                                    If Not isStartOverLine Then
                                        If OverlayClass.IsOnObjPath(curGirderAreaGraphy, endPt) OrElse LayerObjectClass.IsVisible(curGirderAreaGraphy, endPt) Then
                                            If OverlayClass.IsLineOverAreaGraphy(loopLineGraphy, curGirderAreaGraphy) Then
                                                If curIsEnd OrElse curIsOnPath Then
                                                    If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, loopGirderAreaGraphy) Then
                                                        If curHeight <= loopGirderHeight AndAlso curDownHeight <= loopGirderDownHeight Then
                                                            If isBiggerAng <> 0 AndAlso Not (curHeight = loopGirderHeight AndAlso curDownHeight <> loopGirderDownHeight) AndAlso (isCenter OrElse Not isLoopGirderLL) Then
                                                                GoTo Line7
                                                            End If
                                                        End If
                                                        Dim crossOverAreaGraphys() As GraphicsBlock = Nothing
                                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, loopLineGraphy, curGirderAreaGraphy, crossOverAreaGraphys)
                                                        If crossOverAreaGraphys Is Nothing Then GoTo Line7
                                                        isEndOverLine = True
                                                        For Each crossOverAreaGraphy As GraphicsBlock In crossOverAreaGraphys
                                                            ' Summed into startOverLineLen, which is still 0
                                                            ' because the start was not trimmed.
                                                            startOverLineLen += crossOverAreaGraphy.CalcLen()
                                                        Next
                                                        GoTo Line7
                                                    End If
                                                End If
                                                Dim crossOverAreaGraphy1() As GraphicsBlock = Nothing
                                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, loopLineGraphy, curGirderAreaGraphy, crossOverAreaGraphy1)

                                                If Not crossOverAreaGraphy1 Is Nothing Then
                                                    isEndOverLine = True
                                                    For Each overGraphy As GraphicsBlock In crossOverAreaGraphy1
                                                        startOverLineLen += overGraphy.CalcLen()
                                                    Next
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
' Reached directly when isCalculated is False, in which case both points stay untrimmed.
Line7:
                                '构建新的线供新的面计算使用
                                Dim newStartPt As Global.CADLib.PointDouble = startPt
                                Dim newEndPt As Global.CADLib.PointDouble = endPt


                                If isStartOverLine Then
                                    Dim startLineAng As Double = ComponentMath.GetLineAngle(startPt, endPt)
                                    newStartPt = ComponentMath.GetExtendPt(startPt, startLineAng, -startOverLineLen)
                                End If

                                If isEndOverLine Then
                                    Dim startLineAng As Double = ComponentMath.GetLineAngle(endPt, startPt)
                                    newEndPt = ComponentMath.GetExtendPt(endPt, startLineAng, -startOverLineLen)
                                End If


                                ' Straight candidates use the trimmed points, while arcs are
                                ' rebuilt whole from their bounding box with mirrored, swapped
                                ' angles.
                                Dim curSideObj As GraphicsBlock = Nothing
                                If TypeOf loopLineGraphy Is Global.CADLib.PolyLineBlock Then
                                    curSideObj = LayerObjectClass.ConstructGraphy(newStartPt, newEndPt)
                                ElseIf TypeOf loopLineGraphy Is Global.CADLib.ArcBlock Then
                                    Dim r As Double = ComponentMath.GetRadiusByMbr(CType(loopLineGraphy, ArcBlock).DblMbr)
                                    Dim originPt As PointDouble = ComponentMath.GetOriginPtByMbr(CType(loopLineGraphy, ArcBlock).DblMbr)
                                    Dim startAng As Double = 360 - CType(loopLineGraphy, ArcBlock).EndAng
                                    Dim endAng As Double = 360 - CType(loopLineGraphy, ArcBlock).StartAng
                                    curSideObj = LayerObjectClass.ConstructGraphy1(originPt, r, startAng, endAng)
                                End If

                                Dim curHeightAreaGraphy As Global.CADLib.GraphicsBlock
                                ' Rounded half-width as in the other branch; if no area comes
                                ' back, the untrimmed candidate footprint is recorded.
                                curHeightAreaGraphy = GetAreaObj(curSideObj, CInt(loopGirderWidth) / 2)

                                If Not curHeightAreaGraphy Is Nothing Then
                                    loopGirderAreaGraphy = curHeightAreaGraphy
                                End If
                                Dim overObj As New CptLib.OverObjClass
                                overObj.obj = loopGirderAreaGraphy
                                overObj.upHeight = loopGirderUpHeight
                                overObj.downHeight = loopGirderDownHeight
                                overObj.id = loopGirder.Id.IntegerValue
                                ' Appended once per candidate per uncovered stretch that reaches
                                ' this point.
                                crossGirderParam.Add(overObj)
                            End If
                        End If

                    Next

                Next
            End If

        End If
    End Sub
End Class
