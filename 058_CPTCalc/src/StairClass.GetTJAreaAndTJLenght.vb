' Measures the largest closed region between two parallel runs of a Revit stair and returns its
' area and an area formula, lists detection openings that match user rules, and measures how far a
' set of shapes spans along a line or arc. GetTJArea turns landing outlines, run paths and run
' footprints into GraphicsBlock shapes and sorts the footprint edges with CheckLine. It extends
' the edges that face the other run with GetExtendLine and lets CloseClassNew split the drawing
' into closed regions. The largest region outside every landing and run is measured.
' GetStairDedectionsCheckContent reads floorParam and m_doc to fill calcResult, and GetTJLenght
' projects shapes onto a line or arc.
#Region "Imports"
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CADLib
Imports CommonLib
Imports CPTLib
Imports ElevationLib
Imports ComponentLib
Imports GraphicsMathLib
Imports Graphics2DLib

#End Region

Partial Public Class StairClass
    Inherits BaseGraphy

#Region "延伸探测口到楼梯底板"

    '获取踏步板的平台梁
    '获取踏步板两侧梁上各自的探测口，并求出中心点
    '求踏步板的面积
    Sub GetTJArea(ByVal stair As Element, ByRef area As Double, ByRef FormulaArea As String, ByRef TJCondition As Double, ByRef isCalc As Boolean)

        '获取所有平台园，链接到踏步板轮廓
        If TypeOf stair Is Stairs Then
            ' Run ids drive the whole method: with no runs nothing is written to the ByRef
            ' outputs, and the work below needs at least two runs because it pairs run 0 with run
            ' 1.
            Dim beamIds As List(Of ElementId) = CType(stair, Stairs).GetStairsRuns

            If beamIds IsNot Nothing Then
                If beamIds.Count = 0 Then
                    Exit Sub
                End If

                '获取起始平台和结束平台
                '获取楼梯的TJ板
                If beamIds.Count > 1 Then
                    ' colTJ holds one closed GraphicsBlock per landing footprint; it is drawn into
                    ' the region search and later used to reject regions that fall inside a
                    ' landing.
                    Dim colTJ As New Collection

                    Dim landingIds As List(Of ElementId) = CType(stair, Stairs).GetStairsLandings
                    If landingIds IsNot Nothing AndAlso landingIds.Count > 0 Then
                        For Each id In landingIds
                            Dim footLoop = CType(m_doc.GetElement(id), StairsLanding).GetFootprintBoundary
                            If footLoop IsNot Nothing Then
                                ' Only Line and Arc curves are copied; any other curve type in the
                                ' loop is skipped before conversion.
                                Dim iter = footLoop.GetCurveLoopIterator
                                Dim col As New Collection
                                Do While iter.MoveNext
                                    If TypeOf (iter.Current) Is Line Then
                                        col.Add(CType(iter.Current, Line))
                                    ElseIf TypeOf (iter.Current) Is Arc Then
                                        col.Add(CType(iter.Current, Arc))
                                    End If
                                Loop
                                Dim obj As GraphicsBlock = Nothing
                                ' GetGraphyByObjCol builds one shape from the collected curves;
                                ' when it cannot, obj stays Nothing and the landing adds no
                                ' outline.
                                Graphics2D.GetGraphyByObjCol(col, obj)
                                If obj IsNot Nothing Then
                                    colTJ.Add(obj)
                                End If
                            End If
                        Next
                    End If

                    '获取第一个楼梯段TJ板轮廓边
                    Dim stairRun1Ids As List(Of ElementId) = CType(stair, Stairs).GetStairsRuns
                    If stairRun1Ids IsNot Nothing AndAlso stairRun1Ids.Count > 0 Then
                        Dim stairRun1 = CType(m_doc.GetElement(stairRun1Ids(0)), StairsRun)
                        ' The run's stairs path is used as that run's reference line; its end
                        ' points later decide which footprint edges touch the path.
                        Dim tjPath = stairRun1.GetStairsPath
                        Dim line1 As GraphicsBlock = Nothing
                        If tjPath IsNot Nothing Then
                            Dim iter = tjPath.GetCurveLoopIterator
                            Dim col As New Collection
                            Do While iter.MoveNext
                                If TypeOf (iter.Current) Is Line Then
                                    col.Add(CType(iter.Current, Line))
                                ElseIf TypeOf (iter.Current) Is Arc Then
                                    col.Add(CType(iter.Current, Arc))
                                End If
                            Loop
                            Graphics2D.GetGraphyByObjCol(col, line1)
                        End If

                        '获取第二个楼梯段梯段梁
                        Dim stairRun2 = CType(m_doc.GetElement(stairRun1Ids(1)), StairsRun)
                        ' The rise height is read in Revit internal feet and multiplied by 304.8
                        ' to get millimetres.
                        Dim tkHeight As Integer = RevitLib.RevitVersionClass.GetElemParameter(stairRun2, BuiltInParameter.STAIRS_ACTUAL_RISE_HEIGHT).AsDouble * 304.8
                        Dim tkHeight_2 = tkHeight / 2
                        Dim tjPath2 = stairRun2.GetStairsPath
                        Dim line2 As GraphicsBlock = Nothing
                        If tjPath2 IsNot Nothing Then
                            Dim iter = tjPath2.GetCurveLoopIterator
                            Dim col As New Collection
                            Do While iter.MoveNext
                                If TypeOf (iter.Current) Is Line Then
                                    col.Add(CType(iter.Current, Line))
                                ElseIf TypeOf (iter.Current) Is Arc Then
                                    col.Add(CType(iter.Current, Arc))
                                End If
                            Loop
                            Graphics2D.GetGraphyByObjCol(col, line2)
                        End If

                        ' The measurement only runs when both walking paths are straight and
                        ' parallel; arcs or skewed runs leave area, FormulaArea and isCalc
                        ' untouched.
                        If TypeOf (line1) IsNot ArcBlock AndAlso TypeOf (line2) IsNot ArcBlock AndAlso LayerObjectClass.IsParallelObj(line1, line2) Then
                            Dim startLinePt1 As New PointDouble
                            Dim startLinePt2 As New PointDouble
                            line1.GetBegEndPoint(startLinePt1, startLinePt2)
                            Dim endLinePt1 As New PointDouble
                            Dim endLinePt2 As New PointDouble
                            line2.GetBegEndPoint(endLinePt1, endLinePt2)

                            '获取起始梯段梁和终止梯段梁
                            Dim tjList As New Collection '并集线段集合
                            ' tjList1 keeps each run's whole footprint outline, used later to drop
                            ' regions lying inside a run.
                            Dim tjList1 As New Collection '梯段梁轮廓集合
                            ' tjList2 keeps the edges that are extended into long cutting lines:
                            ' edges facing the other run plus edges touching an end of the run's
                            ' path.
                            Dim tjList2 As New Collection '探测口轮廓集合
                            ' tjList3 keeps every other footprint edge, drawn as it is.
                            Dim tjList3 As New Collection '非梯段梁非探测口
                            Dim colTJB As New Collection '第二个梯段的连接线集合
                            Dim tjBoud1 = stairRun1.GetFootprintBoundary '获取各自楼梯段的TJ板所在的梁轮廓
                            ' dir1 is the side of line1 on which line2 lies; a footprint edge of
                            ' run 1 whose midpoint lies on the same side faces run 2.
                            Dim dir1 = CheckLine(line1, line2)
                            If tjBoud1 IsNot Nothing Then
                                Dim iterBoud1 = tjBoud1.GetCurveLoopIterator
                                Dim col1 As New Collection
                                Do While iterBoud1.MoveNext
                                    Dim tjLine As GraphicsBlock = Nothing
                                    If TypeOf (iterBoud1.Current) Is Line Then
                                        col1.Add(CType(iterBoud1.Current, Line))

                                        Graphics2D.GetGraphyByObjCol(New Collection From {{CType(iterBoud1.Current, Line)}}, tjLine)

                                        ' Same side as run 2 means the edge faces the gap; only
                                        ' straight edges go into tjList, so arcs never take part
                                        ' in the distance test.
                                        If dir1 = CheckLine(line1, tjLine) Then
                                            tjList2.Add(tjLine)
                                            tjList.Add(tjLine)
                                        Else
                                            '获取起始梯段梁的两个点，看此线是否连接过这两个点
                                            Dim firstBeamLinePt1 As New PointDouble
                                            Dim firstBeamLinePt2 As New PointDouble
                                            tjLine.GetBegEndPoint(firstBeamLinePt1, firstBeamLinePt2)
                                            ' An edge that does not face run 2 is still extended
                                            ' when either end of the run 1 path lies on it, so the
                                            ' path ends take part in closing the gap region.
                                            If ComponentMath.IsOnLine(startLinePt1, firstBeamLinePt1, firstBeamLinePt2) = True OrElse ComponentMath.IsOnLine(startLinePt2, firstBeamLinePt1, firstBeamLinePt2) = True Then
                                                tjList2.Add(tjLine)
                                            Else
                                                tjList3.Add(tjLine)
                                            End If
                                        End If
                                    ElseIf TypeOf (iterBoud1.Current) Is Arc Then
                                        col1.Add(CType(iterBoud1.Current, Arc))

                                        Graphics2D.GetGraphyByObjCol(New Collection From {{CType(iterBoud1.Current, Arc)}}, tjLine)

                                        ' Arc edges are classed the same way as lines, by
                                        ' comparing the side of the arc's chord midpoint, but only
                                        ' the tjList2 group receives them.
                                        If dir1 = CheckLine(line1, tjLine) Then
                                            tjList2.Add(tjLine)
                                        Else
                                            '获取起始梯段梁的两个点，看此线是否连接过这两个点
                                            If ComponentMath.IsOnArc(startLinePt1, CType(tjLine, ArcBlock)) = True OrElse ComponentMath.IsOnArc(startLinePt2, CType(tjLine, ArcBlock)) = True Then
                                                tjList2.Add(tjLine)
                                            Else
                                                tjList3.Add(tjLine)
                                            End If
                                        End If

                                    End If
                                Loop

                                Dim startObj As GraphicsBlock = Nothing
                                ' The full run 1 footprint is also kept as one closed shape so
                                ' regions inside the run can be rejected later.
                                Graphics2D.GetGraphyByObjCol(col1, startObj)
                                If startObj IsNot Nothing Then
                                    tjList1.Add(startObj)
                                End If
                            End If

                            Dim tjBoud2 = stairRun2.GetFootprintBoundary '获取各自楼梯段的TJ板所在的梁轮廓
                            ' dir2 mirrors dir1: the side of line2 on which line1 lies, so run 2
                            ' edges facing run 1 share its sign.
                            Dim dir2 = CheckLine(line2, line1)
                            If tjBoud2 IsNot Nothing Then
                                Dim iterBoud2 = tjBoud2.GetCurveLoopIterator
                                Dim col2 As New Collection

                                Do While iterBoud2.MoveNext
                                    Dim tjLine As GraphicsBlock = Nothing

                                    If TypeOf (iterBoud2.Current) Is Line Then
                                        col2.Add(CType(iterBoud2.Current, Line))

                                        Graphics2D.GetGraphyByObjCol(New Collection From {{CType(iterBoud2.Current, Line)}}, tjLine)

                                        If dir2 = CheckLine(line2, tjLine) Then
                                            tjList2.Add(tjLine)
                                            ' colTJB collects run 2's straight edges that face run
                                            ' 1, the partner set for the distance test against
                                            ' tjList.
                                            colTJB.Add(tjLine)
                                        Else
                                            Dim endBeamLinePt1 As New PointDouble
                                            Dim endBeamLinePt2 As New PointDouble
                                            tjLine.GetBegEndPoint(endBeamLinePt1, endBeamLinePt2)
                                            If ComponentMath.IsOnLine(endLinePt1, endBeamLinePt1, endBeamLinePt2) = True OrElse ComponentMath.IsOnLine(endLinePt2, endBeamLinePt1, endBeamLinePt2) = True Then
                                                tjList2.Add(tjLine)
                                            Else
                                                tjList3.Add(tjLine)
                                            End If
                                        End If

                                    ElseIf TypeOf (iterBoud2.Current) Is Arc Then
                                        col2.Add(CType(iterBoud2.Current, Arc))

                                        Graphics2D.GetGraphyByObjCol(New Collection From {{CType(iterBoud2.Current, Arc)}}, tjLine)
                                        If dir2 = CheckLine(line2, tjLine) Then
                                            tjList2.Add(tjLine)
                                        Else
                                            ' The end points of the run 2 path play the same role
                                            ' here as the run 1 path ends did above.
                                            If ComponentMath.IsOnArc(endLinePt1, CType(tjLine, ArcBlock)) = True OrElse ComponentMath.IsOnArc(endLinePt2, CType(tjLine, ArcBlock)) = True Then
                                                tjList2.Add(tjLine)
                                            Else
                                                tjList3.Add(tjLine)
                                            End If
                                        End If
                                    End If
                                Loop

                                Dim endObj As GraphicsBlock = Nothing
                                Graphics2D.GetGraphyByObjCol(col2, endObj)
                                If endObj IsNot Nothing Then
                                    tjList1.Add(endObj)
                                End If
                            End If

                            '探测口每对梯段连接线最近的距离
                            Dim minDis As Double = Integer.MaxValue
                            ' The smallest distance is taken over every pair: for each facing edge
                            ' of run 1 and each facing edge of run 2, the start point of the run 2
                            ' edge is measured to the run 1 edge by GetPtToLine. Example: run 1
                            ' facing edge from (0,0) to (0,3000), run 2 edge starting at (150,0)
                            ' gives 150 if GetPtToLine returns the perpendicular distance.
                            For Each tj1 As GraphicsBlock In tjList
                                Dim tjPt1 As New PointDouble
                                Dim tjPt2 As New PointDouble
                                tj1.GetBegEndPoint(tjPt1, tjPt2)
                                For Each tj2 As GraphicsBlock In colTJB
                                    Dim tjPt1_2 As New PointDouble
                                    Dim tjPt2_2 As New PointDouble
                                    tj2.GetBegEndPoint(tjPt1_2, tjPt2_2)
                                    Dim dis = ComponentMath.GetPtToLine(tjPt1, tjPt2, tjPt1_2)
                                    If dis < minDis Then
                                        minDis = dis
                                    End If
                                Next
                            Next

                            ' TJCondition is the distance limit: with a gap of 150 and TJCondition
                            ' 200, isCalc becomes True and the area is computed; with 250 the
                            ' method stops with isCalc False. If either facing set is empty,
                            ' minDis stays at Integer.MaxValue and the method stops for any
                            ' smaller limit.
                            If minDis < TJCondition Then
                                isCalc = True
                            Else
                                isCalc = False
                                Exit Sub
                            End If

                            '求遮挡在TJ板下的探测口
                            '求TJ板轮廓之间的可见探测口，然后再求与连接线之间的探测口，求两种探测口的交集，即为遮挡在TJ板下的探测口
                            '获取直接在TJ板之间的探测口
                            Dim tjBlockData As New GraphicsBlockDataClass
                            ' Landings, the plain footprint edges and the extended lines are drawn
                            ' into one block set with the same second argument 0, so all of them
                            ' bound the closed regions found next.
                            For Each tj As GraphicsBlock In colTJ
                                tjBlockData.DrawObj(tj, 0)
                            Next

                            For Each tj As GraphicsBlock In tjList3
                                tjBlockData.DrawObj(tj, 0)
                            Next

                            '梯段梁延长线
                            For Each tj As GraphicsBlock In tjList2
                                ' Stretching facing edges and path-end edges far past the stair
                                ' closes the open gap between the runs so it becomes a closed
                                ' region.
                                Dim extLine = GetExtendLine(tj)
                                tjBlockData.DrawObj(extLine, 0)
                            Next

                            '获取图组数组
                            Dim unionArr() As Collection = Nothing
                            Dim setClose As New CloseClassNew
                            ' Duplicate shapes are removed before SetData, so the same edge drawn
                            ' twice from both runs or both lists counts once in the closed-region
                            ' search.
                            tjBlockData.DelSameObj()
                            setClose.SetData(tjBlockData.Tkeylist, tjBlockData.BlockInfoDic)
                            setClose.GetAllClose(unionArr)

                            If unionArr IsNot Nothing Then
                                '求包含探测口的并集轮廓
                                Dim unionList As New Collection
                                For i = 0 To unionArr.Length - 1
                                    Dim obj As UnionBlock = Nothing
                                    setClose.UnionPsToUnion(unionArr(i), obj)

                                    ' One interior point per region stands for the whole region in
                                    ' the containment tests below.
                                    Dim pt = LayerObjectClass.GetUnionIntPt(obj)

                                    '探测口不能与TJ板相交
                                    Dim isContainTJB As Boolean = False
                                    For Each tjb As GraphicsBlock In colTJ
                                        ' A region whose interior point is visible inside a
                                        ' landing outline is rejected, and the run outlines are
                                        ' not checked for it.
                                        If LayerObjectClass.IsVisible(tjb, pt) = True Then
                                            isContainTJB = True
                                            Exit For
                                        End If
                                    Next

                                    Dim isInStairRun As Boolean = False
                                    '探测口不能与梯段轮廓相交
                                    If isContainTJB = False Then
                                        For Each tj As GraphicsBlock In tjList1
                                            If LayerObjectClass.IsVisible(tj, pt) = True Then
                                                isInStairRun = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    ' Only regions outside every landing and every run footprint
                                    ' remain candidates.
                                    If isContainTJB = False AndAlso isInStairRun = False Then
                                        unionList.Add(obj)
                                    End If
                                Next

                                ' Among the candidates the largest area wins, since the extended
                                ' lines also cut out small slivers around the stair.
                                Dim outObj = LayerObjectClass.GetMaxAreaGraphy(GraphicsMathLib.PubModule.CadObj, unionList)

                                '整理线
                                BaseGraphy.UnionAreaGraphyCollinearLines(outObj)

                                ' No candidate left means the area is reported as 0 with a
                                ' not-found text in FormulaArea.
                                If outObj Is Nothing Then
                                    FormulaArea = "没找到探测口"
                                    area = 0
                                    Exit Sub
                                End If
                                Dim width As Double = 0
                                Dim height As Double = 0
                                ' CalcArea works in millimetres; a rectangle is reported as width
                                ' times height in metres, e.g. 1200 by 2400 gives 1.2 * 2.4 when
                                ' CTDbl keeps those digits, otherwise the area is given in square
                                ' metres, e.g. 2880000 gives 2.88.
                                Dim isRect = BaseGraphy.CalcArea(outObj, width, height, area)
                                If isRect = True Then
                                    FormulaArea = CTDbl(width / 1000) & " * " & CTDbl(height / 1000)
                                Else
                                    FormulaArea = CTDbl(area / 1000 / 1000)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Returns which side of line1's direction the midpoint of line2 lies on, using the 2D cross
    ''' product of the line1 direction with the vector from line1's start to that midpoint. Example:
    ''' line1 (0,0)-(10,0) and midpoint (5,3) give 10*3 - 5*0 = 30, so 1; midpoint (5,-3) gives -30,
    ''' so -1. A midpoint exactly on the line gives 0 and is reported as -1. Only end points are
    ''' read, so an arc counts by its chord.
    ''' </summary>
    Private Function CheckLine(line1 As GraphicsBlock, line2 As GraphicsBlock) As Integer
        Dim linePt1 As New PointDouble
        Dim linePt2 As New PointDouble
        line1.GetBegEndPoint(linePt1, linePt2)
        Dim linePtb As New PointDouble
        Dim linePtb2 As New PointDouble
        Dim linePtbM As New PointDouble
        line2.GetBegEndPoint(linePtb, linePtb2)
        linePtbM.X = (linePtb.X + linePtb2.X) / 2
        linePtbM.Y = (linePtb.Y + linePtb2.Y) / 2
        Dim pt1 As New PointDouble
        pt1.X = linePt2.X - linePt1.X
        pt1.Y = linePt2.Y - linePt1.Y

        Dim pt2 As New PointDouble
        pt2.X = linePtbM.X - linePt1.X
        pt2.Y = linePtbM.Y - linePt1.Y

        ' Positive cross product means the midpoint is counterclockwise from the direction of
        ' line1.
        If pt1.X * pt2.Y - pt2.X * pt1.Y > 0 Then
            Return 1
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Builds a straight line through the shape's two end points, extended 10000000 units at each
    ''' end by GetExtendPt, so it cuts across the whole stair in the region search.
    ''' </summary>
    Private Function GetExtendLine(line As GraphicsBlock) As GraphicsBlock
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        line.GetBegEndPoint(pt1, pt2)

        Dim pt1Extend = ComponentMath.GetExtendPt(pt1, pt2, 10000000)
        Dim pt2Extend = ComponentMath.GetExtendPt(pt2, pt1, 10000000)

        Return LayerObjectClass.ConstructGraphy(pt1Extend, pt2Extend)
    End Function

    ''' <summary>
    ''' Fills calcResult.col3DCheckDedContent with one CheckContent per configured detection rule
    ''' whose class names match any of the given element ids. Nothing is filled unless
    ''' IsSingleComponentCalc is set.
    ''' </summary>
    Sub GetStairDedectionsCheckContent(ByVal host As Object, ByVal colDedectionId As Collection, ByVal curType As String, ByVal countItem As String, ByRef calcResult As CptLib.CalcResult)
        If IsSingleComponentCalc = False Then
            Exit Sub
        End If
        ' checkHost is set before the id check, so the host is recorded even when no ids are
        ' given.
        calcResult.checkHost = host

        If colDedectionId Is Nothing Then
            Exit Sub
        End If

        ' The result collection is reset here, so later early exits leave it empty rather than
        ' holding entries from an earlier call.
        calcResult.col3DCheckDedContent = New Collection

        If floorParam.colDedectionContent.Contains(curType) = False Then
            Exit Sub
        End If

        '构件用户定义的规则
        Dim col As Collection = CType(floorParam.colDedectionContent(curType), Collection)
        ' A type and item without a user-defined rule produce no check entries.
        Dim userDefineRule = GetUserDefineRule(curType, countItem)

        If userDefineRule Is Nothing OrElse userDefineRule.Count = 0 Then
            Exit Sub
        End If

        If col.Contains(countItem) = False Then
            Exit Sub
        End If

        Dim colId As Collection = CType(col(countItem), Collection)

        For Each item In colId

            Dim dedection As Dedections = CType(item, Dedections)

            ' Entries with no name, the placeholder name 无, or no class names cannot match
            ' anything and are skipped.
            If dedection.name Is Nothing OrElse dedection.name.Length = 0 OrElse dedection.name = "无" OrElse dedection.colClassname Is Nothing OrElse dedection.colClassname.Count = 0 Then Continue For

            Dim checkItem As New CheckContent
            checkItem.name = dedection.name

            For Each id As Integer In colDedectionId
                ' Ids are given as integers and looked up in m_doc; ids with no element are
                ' ignored.
                Dim ele = m_doc.GetElement(New ElementId(id))

                If ele Is Nothing Then Continue For

                '过滤没有的
                Dim cName As String = MemoryProperDataClass.GetComponentClassName(ele, m_doc)

                ' Openings and stair landings get fixed class names here instead of the name from
                ' GetComponentClassName, so rules match them by those fixed names.
                If TypeOf (ele) Is Opening Then
                    cName = RevitData
                ElseIf TypeOf (ele) Is StairsLanding Then
                    cName = "止步板"
                End If

                If dedection.colClassname IsNot Nothing AndAlso dedection.colClassname.Contains(cName) Then
                    ' Matching ids are appended as text with a trailing comma; ids 101 and 205
                    ' give 101号探测口,205号探测口,
                    checkItem.id &= id.ToString & "号探测口,"
                End If
            Next

            ' A rule with no matching id adds no entry.
            If checkItem.id IsNot Nothing AndAlso checkItem.id.Length > 0 Then
                calcResult.col3DCheckDedContent.Add(checkItem)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the length covered along srcObj by srcObj itself together with all non-null objs,
    ''' after projecting each end of every obj onto srcObj with NormalLineInterSect. Returns 0 when
    ''' objs is Nothing or holds only Nothing entries.
    ''' </summary>
    Private Function GetTJLenght(ByVal srcObj As GraphicsBlock, ByVal objs As GraphicsBlock()) As Double
        If objs Is Nothing Then
            Return 0
        End If

        Dim pts() As PointDouble = Nothing
        Dim p1 As New PointDouble
        Dim p2 As New PointDouble
        srcObj.GetBegEndPoint(p1, p2)

        For i = 0 To objs.Length - 1
            Dim objz = objs(i)
            If objz IsNot Nothing Then
                ' pts grows by two slots per non-null obj, one for each projected end point.
                If pts Is Nothing Then
                    ReDim pts(1)
                Else
                    ReDim Preserve pts(pts.Length - 1 + 2)
                End If
                Dim pz1 As New PointDouble
                Dim pz2 As New PointDouble
                objz.GetBegEndPoint(pz1, pz2)

                pts(pts.Length - 2) = ComponentMath.NormalLineInterSect(pz1, p1, p2)
                pts(pts.Length - 1) = ComponentMath.NormalLineInterSect(pz2, p1, p2)
            End If
        Next

        If pts Is Nothing Then
            Return 0
        End If

        ' srcObj's own end points are added last, so the result is never shorter than the span of
        ' those end points.
        ReDim Preserve pts(pts.Length - 1 + 2)
        pts(pts.Length - 2) = p1
        pts(pts.Length - 1) = p2

        ' A PolyLineBlock is measured as a straight segment between the outermost ordered points.
        ' Example: srcObj (0,0)-(1000,0) and one obj whose ends project to (1200,0) and (1500,0)
        ' give ordered x values 0, 1000, 1200, 1500 and a length of 1500.
        If TypeOf srcObj Is PolyLineBlock Then
            ComponentMath.OrderLineArc(pts, srcObj)
            Dim outObj = LayerObjectClass.ConstructGraphy(pts(0), pts(pts.Length - 1))
            Return outObj.CalcLen()
        Else
            ' Any other srcObj is cast to ArcBlock; the points are ordered along the arc and a new
            ' arc is built from the first to the last point.
            OverlayClass.OrderArc(pts, CType(srcObj, ArcBlock))

            Dim startAngle As Double = 0
            Dim endAngle As Double = 0

            ' The arc's centre and radius are derived from srcObj's bounding rectangle DblMbr
            ' rather than read from the arc itself.
            Dim sp = ComponentMath.GetOriginPtByMbr(srcObj.DblMbr)
            Dim radius = ComponentMath.GetRadiusByMbr(srcObj.DblMbr)

            LayerObjectClass.GetBegEndPtAngle(pts(0), pts(pts.Length - 1), CType(srcObj, ArcBlock), startAngle, endAngle)

            Dim outObj = LayerObjectClass.ConstructGraphy1(sp, radius, startAngle, endAngle)
            Return outObj.CalcLen()
        End If

    End Function
#End Region
End Class
