' Works out, for one girder, how every girder that crosses it in plan cuts into it, and adds the
' lengths and areas to be deducted into the ByRef totals through RetriveDeduction. For each
' crossing girder it tests whether the two overlap in height and builds plan areas from both
' center lines. It then finds where their outlines overlap, packs the heights, end and type flags
' and overlap shapes into a GirderCrossData value, and calls RetriveDeduction once for each
' overlap piece. Afterwards it may lengthen the crossing girder's center line by the part the
' current girder covers, and records the crossing girder's area and height range in
' CrossGirderParam. Each crossing girder that produced a deduction has its id recorded in
' col3DCheckId.
Option Explicit On

Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Imports ElevationLib

Partial Public Class GriderClass
    Inherits BaseGraphy
#Region "梁--钢梁的处理"

#Region "工具方法"
    ''' <summary>
    ''' 获取梁相交梁的空间信息(钢梁)
    ''' (modify) 20171127
    ''' </summary>
    ''' <param name="CurGirder"></param>
    ''' <param name="girderSides"></param>
    ''' <param name="CalcBottom"></param>
    ''' <param name="CalcTop"></param>
    ''' <param name="PoleObjs"></param>
    ''' <param name="objParam1"></param>
    ''' <param name="objParam2"></param>
    ''' <param name="ColCrossGirder"></param>
    ''' <param name="CrossLen"></param>
    ''' <param name="CrossArea"></param>
    ''' <param name="bottomArea"></param>
    ''' <param name="CrossGirderParam"></param>
    ''' <param name="additionalBottomArea"></param>
    ''' <param name="additionalTopArea"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <remarks></remarks>
    Private Sub GetCrossGirderLengthArea2017_New(ByVal CurGirder As Element,
                                ByVal girderSides() As GraphicsBlock,
                                ByVal CalcBottom As Boolean, ByVal CalcTop As Boolean,
                                ByVal PoleObjs() As GraphicsBlock,
                                ByVal objParam1 As Collection, ByVal objParam2 As Collection,
                                ByVal ColCrossGirder As Collection,
                                ByRef CrossLen As Double, ByRef CrossArea As Double,
                                ByRef bottomArea As Double, ByRef CrossGirderParam As Collection,
                                ByRef additionalBottomArea As Double,
                                ByRef additionalTopArea As Double, ByRef col3DCheckId As Collection)
        ' An empty or missing crossing collection leaves every ByRef total and collection exactly
        ' as the caller passed it.
        If ColCrossGirder Is Nothing OrElse ColCrossGirder.Count = 0 Then Exit Sub
        '获取梁下皮和上皮面积
        Dim curUpHeight As Double = 0
        Dim curBottomHeight As Double = 0
        ' Absolute bottom and top elevations of the current girder; every vertical overlap test
        ' below compares these with the crossing girder's elevations.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, CurGirder, curBottomHeight, curUpHeight)
        '获取自身高度
        Dim curWidth As Double = 0
        Dim curHeight As Double = 0
        ' Gives the section height and the plan width; the width sets the plan area and the side
        ' lines.
        MemoryProperDataClass.GetGriderHeight(m_doc, CurGirder, curHeight, curWidth)
        '获取中心线
        Dim curLineGraphy = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, CurGirder)
        Dim curBegPt As PointDouble = New PointDouble
        Dim curEndPt As PointDouble = New PointDouble

        '---------------------------------------------------------
        If CrossGirderParam Is Nothing Then
            ' Created here when the caller passes Nothing, because every crossing girder that
            ' reaches the end of the loop is appended to it.
            CrossGirderParam = New Collection
        End If

        ' The class member CurGraphy is the center line used from here on, so every endpoint and
        ' area test below is measured against it.
        curLineGraphy = CurGraphy
        '----------------------------------------------------------------

        If curLineGraphy Is Nothing Then Exit Sub
        ' These two points drive the shared-corner test and the tests of whether the current
        ' girder ends inside a crossing girder.
        curLineGraphy.GetBegEndPoint(curBegPt, curEndPt)

        Dim CurGirderArea As GraphicsBlock
        CurGirderArea = ConstructGirderAreaObj(CurGirder)  '----------------------
        ' The plan area is built from the center line with half the width, so a girder 300 wide is
        ' given 150.
        CurGirderArea = GetAreaObj(curLineGraphy, curWidth / 2)

        If CurGirderArea Is Nothing Then Exit Sub

        ' The side lines built from the full width are what GetGirderOverLineObjWithoutPole cuts
        ' against each crossing area.
        Dim girderSide = ConstructGirderSideObj(curLineGraphy, curWidth) '----------------
        Dim judge As New Judgement
        ' The LL flag of curEle is compared with each crossing girder's flag to decide whether the
        ' two are of the same kind.
        Dim curIsLL As Boolean = judge.IsLL(m_doc, curEle)

        '获取交叉梁与本梁的绘制信息---------------------------------------------------------------------------------
        For Each crossGirder As Element In ColCrossGirder
            ' Only girders placed along a curve have a center line, so elements without a
            ' LocationCurve are skipped.
            If crossGirder.Location Is Nothing Then Continue For
            If Not TypeOf crossGirder.Location Is LocationCurve Then Continue For
            '获取下皮和上皮面积
            Dim crossUpHeight As Double = 0
            Dim crossBottomHeight As Double = 0
            MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossGirder, crossBottomHeight, crossUpHeight)

            '获取交叉梁的高度--------------------------------------
            Dim crossHeight As Double = 0

            ' CInt rounds to the nearest whole number, with ties going to even (2.5 gives 2, 3.5
            ' gives 4), and it throws when a value falls outside Int32. Only IsCross sees these
            ' rounded values; the tests further down use the unrounded doubles.
            Dim girderUpH As Integer = CInt(curUpHeight)
            Dim girderBottomH As Integer = CInt(curBottomHeight)
            Dim crossUpH As Integer = CInt(crossUpHeight)
            Dim crossBottomH As Integer = CInt(crossBottomHeight)


            ' crossHeight starts at 0 and is passed to IsCross. A pair also passes when bottom
            ' calculation is on and the current bottom is at or below the crossing top, even if
            ' IsCross says no. For example, a current bottom of 3000 against a crossing top of
            ' 3200 passes this way.
            If IsCross(girderUpH, girderBottomH, crossUpH, crossBottomH, crossHeight) OrElse
                (CalcBottom AndAlso curBottomHeight <= crossUpHeight) Then

                Dim crossWidth As Double = 0
                Dim crossGirderH As Double = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, crossGirder, crossGirderH, crossWidth)
                '梁平面宽
                If (crossHeight > crossGirderH) AndAlso crossHeight > curHeight Then
                    crossHeight = Math.Min(crossGirderH, curHeight)
                End If

                Dim crossGirderG = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGirder)
                ' The crossing center line may be extended using the poles and curEle; a Nothing
                ' result drops this crossing girder entirely.
                crossGirderG = GetExtendGirderLocation(crossGirderG, crossGirder, PoleObjs, curEle)
                If crossGirderG Is Nothing Then Continue For
                '获取中心线
                Dim crossGirderArea As GraphicsBlock
                crossGirderArea = ConstructGirderAreaObj(crossGirder)
                ' Uses half the crossing width, the same rule as for the current girder.
                crossGirderArea = GetAreaObj(crossGirderG, crossWidth / 2)

                If crossGirderArea Is Nothing Then Continue For

                Dim crossGirderIsLL As Boolean = judge.IsLL(m_doc, crossGirder)
                Dim crossGirderJudge As Boolean
                ' The judge flag is True when both girders are LL or neither is, and False when
                ' exactly one of them is.
                If curIsLL Xor crossGirderIsLL Then
                    crossGirderJudge = False
                Else
                    crossGirderJudge = True
                End If
                '---------------------------------------------------------------------------------------
                Dim begPt As PointDouble = New PointDouble
                Dim endpt As PointDouble = New PointDouble
                crossGirderG.GetBegEndPoint(begPt, endpt)

                Dim IsEnd As Boolean = False
                ' A shared endpoint means the two girders meet at a corner.
                If ComponentMath.IsSamePoint(curBegPt, begPt) OrElse
                    ComponentMath.IsSamePoint(curBegPt, endpt) OrElse
                    ComponentMath.IsSamePoint(curEndPt, begPt) OrElse
                    ComponentMath.IsSamePoint(curEndPt, endpt) Then
                    IsEnd = True

                    ' At a shared corner the pair is skipped when the current section is lower
                    ' than the crossing one: there is no deduction and no CrossGirderParam entry
                    ' from this side.
                    If curHeight < crossGirderH Then
                        Continue For
                    End If
                End If


                '截面积算法
                Dim isBiggerAng As Boolean = IsBigger(CurGirder, crossGirder)
                '线路绘制信息-----------------------------------------------------------------------
                Dim Is_End As Boolean = False
                Dim Is_OnPath As Boolean = False

                ' Is_End means a crossing endpoint lies inside or on the outline of the current
                ' area; Is_OnPath narrows that to the outline only.
                If LayerObjectClass.IsVisible(CurGirderArea, begPt) OrElse LayerObjectClass.IsVisible(CurGirderArea, endpt) _
                    OrElse OverlayClass.IsOnObjPath(CurGirderArea, begPt) OrElse OverlayClass.IsOnObjPath(CurGirderArea, endpt) Then
                    Is_End = True
                    If OverlayClass.IsOnObjPath(CurGirderArea, begPt) OrElse OverlayClass.IsOnObjPath(CurGirderArea, endpt) Then
                        Is_OnPath = True
                    End If
                End If


                Dim Cur_Is_End As Boolean = False
                Dim Cur_Is_OnPath As Boolean = False
                ' These mirror the previous flags with the roles swapped, but they are set
                ' independently. An endpoint strictly inside sets Cur_Is_End and leaves
                ' Cur_Is_OnPath False.
                If LayerObjectClass.IsVisible(crossGirderArea, curBegPt) OrElse LayerObjectClass.IsVisible(crossGirderArea, curEndPt) Then
                    Cur_Is_End = True
                End If
                If OverlayClass.IsOnObjPath(crossGirderArea, curBegPt) OrElse OverlayClass.IsOnObjPath(crossGirderArea, curEndPt) Then
                    Cur_Is_OnPath = True
                End If
                '获取重合面
                '避免平行成分之后的结果
                If Not LayerObjectClass.IsParallelObj(curLineGraphy, crossGirderG) Then
                    ' This is reached only for pairs that are not parallel; a parallel crossing
                    ' girder gets no deduction and no CrossGirderParam entry.
                    Dim overSideLineObj() As GraphicsBlock =
                        GetGirderOverLineObjWithoutPole(girderSide, _
                                                        curLineGraphy, CurGirderArea, _
                                                        crossGirderArea, begPt, endpt)

                    Dim overAreaGraphys() As GraphicsBlock = Nothing
                    ' Returns the polygons where the two plan areas overlap, or Nothing when they
                    ' do not overlap.
                    OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGirderArea, crossGirderArea, overAreaGraphys)

                    ' When no side line overlaps, the crossing girder is neither deducted nor
                    ' recorded.
                    If Not overSideLineObj Is Nothing Then
                        Dim overGirderCol As New Collection
                        ' With no overlap polygon, each side line becomes its own single-entry
                        ' side list.
                        If overAreaGraphys Is Nothing Then
                            For Each overlinetmp As GraphicsBlock In overSideLineObj
                                Dim tmpGirderOver As New GirderOverClass
                                tmpGirderOver.overLine = overlinetmp
                                ReDim tmpGirderOver.overSideLine(0)
                                tmpGirderOver.overSideLine(tmpGirderOver.overSideLine.Length - 1) = overlinetmp
                                overGirderCol.Add(tmpGirderOver)
                            Next
                        Else
                            For Each overlinetmp In overSideLineObj
                                Dim tmpGirderOver As New GirderOverClass
                                tmpGirderOver.overLine = overlinetmp
                                ' Only the first overlap polygon the side line lies over is used;
                                ' Exit For stops the search there.
                                For Each overAreaTmp As GraphicsBlock In overAreaGraphys
                                    If OverlayClass.IsLineOverAreaGraphy(overlinetmp, overAreaTmp) Then
                                        tmpGirderOver.overArea = overAreaTmp
                                        For Each overAreaLineTmp As GraphicsBlock In CType(overAreaTmp, UnionBlock).data
                                            ' Edges are kept only when they run parallel to the
                                            ' current center line and lie on the current area's
                                            ' outline. Each kept edge grows the array by one
                                            ' through ReDim Preserve. In a rectangular overlap
                                            ' with two such edges, overSideLine ends up with 2
                                            ' entries.
                                            If LayerObjectClass.IsParallelObj(overAreaLineTmp, curLineGraphy) Then
                                                If OverlayClass.IsOnObjPath(CurGirderArea, overAreaLineTmp) Then
                                                    If tmpGirderOver.overSideLine Is Nothing Then
                                                        ReDim tmpGirderOver.overSideLine(0)
                                                    Else
                                                        ReDim Preserve tmpGirderOver.overSideLine(tmpGirderOver.overSideLine.Length)
                                                    End If
                                                    '老版本：多边形的第一边总是取到的
                                                    '现版本：求得多边形的所有边
                                                    tmpGirderOver.overSideLine(tmpGirderOver.overSideLine.Length - 1) = overAreaLineTmp
                                                End If
                                            End If
                                        Next
                                        Exit For
                                    End If
                                Next
                                overGirderCol.Add(tmpGirderOver)
                            Next
                        End If
                        '获得梁参数结构
                        Dim girderData As GirderCrossData = Nothing
                        ' Holds every flag and height RetriveDeduction needs for this pair. The
                        ' per-piece fields are overwritten inside the loop below.
                        With girderData
                            .crossGirder = crossGirder
                            .crossHeight = crossHeight
                            .curHeight = curHeight
                            .curDownHeight = curBottomHeight
                            .curUpHeight = curUpHeight
                            .crossGirderHeight = crossGirderH
                            .crossGirderDownHeight = crossBottomHeight
                            .crossGirderUpHeight = crossUpHeight
                            .calcBottom = CalcBottom
                            .calcTop = CalcTop
                            .isBiggerAng = isBiggerAng
                            .isEnd = Is_End
                            .isOnPath = Is_OnPath
                            .curIsEnd = Cur_Is_End
                            .curIsOnPath = Cur_Is_OnPath
                            .isCorner = IsEnd
                            .curWidth = curWidth
                            .isSomeType = crossGirderJudge
                            .isLL = crossGirderIsLL
                        End With
                        '交叉梁为重复绘制的功能-----------------
                        Dim girderBottomAreaGraphys() As GraphicsBlock = Nothing
                        Dim girderTopAreaGraphys() As GraphicsBlock = Nothing

                        If girderData.calcBottom Then
                            ' The bottom overlap is built only when bottom calculation is on and
                            ' the current bottom lies within the crossing girder's height range.
                            ' With a crossing range of 2500 to 3000, a bottom at 2800 gives the
                            ' overlap and a bottom at 3100 leaves it Nothing.
                            If curBottomHeight <= crossUpHeight AndAlso curBottomHeight >= crossBottomHeight Then
                                OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGirderArea, crossGirderArea, girderBottomAreaGraphys)
                            End If
                        End If

                        girderData.girderOverAreaGraphys = girderBottomAreaGraphys

                        '顶上的重叠部分
                        If curUpHeight <= crossUpHeight And curUpHeight >= crossBottomHeight Then
                            OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, CurGirderArea, crossGirderArea, girderTopAreaGraphys)
                        End If

                        girderData.girderTopAreaGraphys = girderTopAreaGraphys

                        ' isLineCross records whether the current center line passes over the
                        ' crossing area.
                        If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, crossGirderArea) Then
                            girderData.isLineCross = True
                        Else
                            girderData.isLineCross = False
                        End If

                        '遍历-------------------------
                        Dim isFirst As Boolean = True
                        ' RetriveDeduction is called once for each overlap piece, with the same
                        ' girderData; only the line, side lines and area change between calls.
                        For Each girderOverTmp As GirderOverClass In overGirderCol
                            '-----------------------------------------------
                            Dim boardArea As Double = 0
                            '有可能重叠面为多边形
                            girderData.boardArea = boardArea
                            girderData.lineObj = girderOverTmp.overLine
                            '---2008-03-28
                            girderData.sideLines = girderOverTmp.overSideLine

                            girderData.areaGraphy = girderOverTmp.overArea

                            ' The pole test depends only on the crossing area, so every piece gets
                            ' the same isNotOverPole result.
                            girderData.isNotOverPole = True
                            If PoleObjs Is Nothing = False Then
                                For i As Int32 = 0 To PoleObjs.Length - 1
                                    If OverlayClass.IsOverGraphy(PoleObjs(i), crossGirderArea) Then
                                        girderData.isNotOverPole = False
                                        Exit For
                                    End If
                                Next
                            End If

                            ' RetriveDeduction adds to CrossArea, CrossLen, bottomArea and the two
                            ' additional areas, and it also receives isFirst.
                            If RetriveDeduction(girderData, CurGirderArea, crossGirderArea, girderSides, _
                                                PoleObjs, _
                                                objParam1, objParam2, _
                                                     CrossArea, CrossLen, bottomArea, _
                                                     additionalBottomArea, _
                                                     additionalTopArea, isFirst _
                                                     ) Then

                                ' The Collection is keyed by the id as a string. Adding a key that
                                ' already exists would throw, so a crossing girder with several
                                ' deducting pieces is stored only once.
                                If col3DCheckId.Contains(crossGirder.Id.IntegerValue.ToString) = False Then
                                    col3DCheckId.Add(crossGirder.Id.IntegerValue, crossGirder.Id.IntegerValue.ToString)
                                End If

                            End If

                        Next

                        '计算交叉梁梁下部分（被开洞）----------------------------------------------
                        Dim calcBottomCross As Boolean = False
                        Dim calcTopCross As Boolean = False

                        Dim additionalLen As Double = 0

                        ' Extension runs only when isFirst is still True after the loop.
                        If isFirst Then

                            ' The begin-side check: the crossing girder starts on or inside the
                            ' current area and its center line runs over that area.
                            If OverlayClass.IsOnObjPath(CurGirderArea, begPt) _
                                OrElse LayerObjectClass.IsVisible(CurGirderArea, begPt) Then
                                '交叉梁被当前梁覆盖-------------------------------------------------
                                If OverlayClass.IsLineOverAreaGraphy(crossGirderG, CurGirderArea) Then
                                    '交叉梁在当前梁上开了洞

                                    '如果是相交类型，则不予考虑结合面------------------------------
                                    If Cur_Is_End OrElse Cur_Is_OnPath Then

                                        If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, crossGirderArea) Then
                                            ' For example, take a current section of 500 with
                                            ' bottom 2500 and a crossing section of 600 with
                                            ' bottom 2500. With isBiggerAng True, the heights
                                            ' differ, so the jump to secAdd is taken if the judge
                                            ' flag is True or the crossing girder is not LL.
                                            ' Nothing is added on the begin side, and the end side
                                            ' is tried next.
                                            If curHeight <= crossGirderH AndAlso
                                               curBottomHeight <= crossBottomHeight Then

                                                If isBiggerAng AndAlso
                                                   (curHeight <> crossGirderH OrElse curBottomHeight = crossBottomHeight) AndAlso
                                                   (crossGirderJudge OrElse Not crossGirderIsLL) Then
                                                    GoTo secAdd
                                                End If

                                            End If

                                            Dim objOvers() As GraphicsBlock = Nothing

                                            ' The pieces of the crossing center line that lie
                                            ' inside the current area; their summed lengths give
                                            ' the length to extend. Two pieces of 150 and 50 make
                                            ' additionalLen 200.
                                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossGirderG, CurGirderArea, objOvers)

                                            '有相交的区域-------------------------------
                                            If objOvers Is Nothing = False Then
                                                calcBottomCross = True
                                                '求得相交区域内的总长度
                                                For Each subObj In objOvers
                                                    additionalLen = additionalLen + subObj.CalcLen
                                                Next
                                            End If

                                            ' After the joint-face case is handled, the general
                                            ' calculation below is skipped.
                                            GoTo secAdd

                                        End If

                                    End If
                                    '-----------------------------------------------------------------

                                    Dim objOvers2() As GraphicsBlock = Nothing

                                    ' This is the general case when the current girder neither
                                    ' ends in nor on the crossing area: the covered length is
                                    ' summed the same way.
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossGirderG, CurGirderArea, objOvers2)

                                    If objOvers2 Is Nothing = False Then
                                        calcBottomCross = True
                                        '求得相交区域内的总长度
                                        For Each subObj In objOvers2
                                            additionalLen = additionalLen + subObj.CalcLen
                                        Next

                                    End If

                                End If

                            End If

' The end side is checked only when the begin side set nothing. As a result, at most one of
' calcBottomCross and calcTopCross becomes True, and additionalLen comes from one side only.
secAdd:
                            If Not calcBottomCross Then
                                If OverlayClass.IsOnObjPath(CurGirderArea, endpt) _
                                    OrElse LayerObjectClass.IsVisible(CurGirderArea, endpt) Then
                                    '交叉梁被当前梁覆盖-------------------------------------------------
                                    If OverlayClass.IsLineOverAreaGraphy(crossGirderG, CurGirderArea) Then
                                        '交叉梁在当前梁上开了洞

                                        '如果是相交类型，则不予考虑结合面------------------------------
                                        If Cur_Is_End OrElse Cur_Is_OnPath Then

                                            If OverlayClass.IsLineOverAreaGraphy(curLineGraphy, crossGirderArea) Then
                                                If curHeight <= crossGirderH AndAlso
                                                    curBottomHeight <= crossBottomHeight Then

                                                    If isBiggerAng AndAlso
                                                       (curHeight <> crossGirderH OrElse curBottomHeight = crossBottomHeight) AndAlso
                                                       (crossGirderJudge OrElse Not crossGirderIsLL) Then
                                                        GoTo secEnd
                                                    End If

                                                End If

                                                Dim objOvers() As GraphicsBlock = Nothing

                                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossGirderG, CurGirderArea, objOvers)

                                                '有相交的区域-------------------------------
                                                If objOvers Is Nothing = False Then
                                                    calcTopCross = True
                                                    '求得相交区域内的总长度
                                                    For Each subObj In objOvers
                                                        additionalLen = additionalLen + subObj.CalcLen
                                                    Next

                                                End If

                                                GoTo secEnd

                                            End If

                                        End If
                                        '-----------------------------------------------------------------------------------

                                        Dim objOvers2() As GraphicsBlock = Nothing

                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, crossGirderG, CurGirderArea, objOvers2)

                                        If objOvers2 Is Nothing = False Then
                                            calcTopCross = True
                                            '求得相交区域内的总长度
                                            For Each subObj In objOvers2
                                                additionalLen = additionalLen + subObj.CalcLen
                                            Next

                                        End If

                                    End If

                                End If
                            End If
                        End If
' Without any extension, both points stay at the original endpoints of the extended center line.
secEnd:
                        '//-------------求得新的中心线
                        Dim newbegPt As PointDouble = begPt
                        Dim newEndpt As PointDouble = endpt

                        If calcBottomCross Then
                            ' GetExtendPt moves the begin point using the begin-to-end angle with
                            ' the covered length negated.
                            Dim begAng = ComponentMath.GetLineAngle(begPt, endpt)
                            newbegPt = ComponentMath.GetExtendPt(begPt, begAng, -additionalLen)
                        End If


                        If calcTopCross Then
                            ' The end point is moved the same way, using the end-to-begin angle.
                            Dim endAng = ComponentMath.GetLineAngle(endpt, begPt)
                            newEndpt = ComponentMath.GetExtendPt(endpt, endAng, -additionalLen)
                        End If
                        ''//-----------------------------------------------------------------
                        Dim newCenGraphy As GraphicsBlock = Nothing
                        ' Only a polyline center line uses the moved points. An arc is rebuilt
                        ' from the center and radius of its DblMbr, with its angles mirrored:
                        ' StartAng 30 and EndAng 120 become 240 and 330.
                        If TypeOf crossGirderG Is PolyLineBlock Then
                            newCenGraphy = LayerObjectClass.ConstructGraphy(newbegPt, newEndpt)
                        ElseIf TypeOf crossGirderG Is ArcBlock Then
                            Dim r = ComponentMath.GetRadiusByMbr(CType(crossGirderG, ArcBlock).DblMbr)
                            Dim p = ComponentMath.GetOriginPtByMbr(CType(crossGirderG, ArcBlock).DblMbr)
                            Dim startAng = 360 - CType(crossGirderG, ArcBlock).EndAng
                            Dim endAng = 360 - CType(crossGirderG, ArcBlock).StartAng
                            newCenGraphy = LayerObjectClass.ConstructGraphy1(p, r, startAng, endAng)
                        End If
                        '//-----------------------------
                        Dim newCrossGirderArea As GraphicsBlock = GetAreaObj(newCenGraphy, CInt(crossWidth) / 2)

                        ' The rebuilt area replaces the old one only when one was produced;
                        ' otherwise the earlier crossing area is recorded.
                        If Not newCrossGirderArea Is Nothing Then
                            crossGirderArea = newCrossGirderArea
                        End If
                        '--------------------------------------------------

                        Dim tmpObjParam As New OverObjClass
                        ' Records the crossing area with its top and bottom elevations and its
                        ' integer element id for later checks against other components.
                        tmpObjParam.obj = crossGirderArea
                        tmpObjParam.upHeight = crossUpHeight
                        tmpObjParam.downHeight = crossBottomHeight
                        tmpObjParam.id = crossGirder.Id.IntegerValue
                        CrossGirderParam.Add(tmpObjParam)
                        ' AddGirderParam receives the same area and height range, along with
                        ' CrossGirderParam, the object parameter collections and the poles.
                        AddGirderParam(crossGirder, crossGirderArea, crossUpHeight, crossBottomHeight, CrossGirderParam, objParam1, objParam2, PoleObjs)
                    End If
                End If
            End If

        Next

    End Sub


#End Region

#End Region


End Class
