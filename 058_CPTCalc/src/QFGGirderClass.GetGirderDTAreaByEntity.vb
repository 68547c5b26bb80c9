' Works out a girder's side-face quantity along the trench edges at its ends, then deducts what
' other elements cover along those edges. GetNeedCalcDTLines reads the shared CurGraphy line and
' the girder's two wall-side edges. It walks the crossing girders to decide which trench end is
' closed off by a girder of matching height, and collects girders that meet an end at another
' height into endCrossGirder. GetGirderDTAreaByEntity takes edge lines, adds length times girder
' height for each, and forwards an endCrossGirder collection to GetLevelLineGraphy1. It subtracts
' overlapping pieces grouped by elevation, recording each deducted element id. Both methods use
' the shared m_doc and m_app for element heights and geometry.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports GraphicsMathLib
Imports ElevationLib
Imports CommonLib
Imports CommonLib.CommonClass

Partial Public Class QFGGirderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' Returns the side edges at trench ends that are still open. endCrossGirder is replaced by a
    ''' new collection only when both trench ends match a side edge. On an early return or a failed
    ''' match, the caller's collection is left as passed.
    ''' </summary>
    Private Function GetNeedCalcDTLines(ByVal girder As Element, ByVal colCrossGirder As Collection,
                                   ByRef endCrossGirder As Collection) As GraphicsBlock()
        '获取墙两侧不平行边与地沟平行的边
        Dim wallSideTwoLineGraphy() As GraphicsBlock = GetWallSideNotParallelMidLine(girder, False)
        ' Read from the shared CurGraphy field right after the side edges are fetched. Its begin
        ' and end points anchor the edge matching and every per-end test below.
        Dim meditchGraphy As GraphicsBlock = CurGraphy

        '判断预处理
        If wallSideTwoLineGraphy Is Nothing OrElse wallSideTwoLineGraphy.Length <= 1 _
            OrElse colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 _
            OrElse meditchGraphy Is Nothing Then
            ' With fewer than two side edges, no crossing girders or no current line, there is
            ' nothing to filter. The side edges come back unchanged, which can be Nothing or a
            ' single edge.
            Return wallSideTwoLineGraphy
        End If

        Dim begPoint As New PointDouble, endPoint As New PointDouble
        meditchGraphy.GetBegEndPoint(begPoint, endPoint)

        '地沟两边的边
        Dim wallLineGraphy1 As GraphicsBlock = wallSideTwoLineGraphy(0)
        Dim wall1BegPoint As New PointDouble, wall1EndPoint As New PointDouble
        ' Both side edges are reduced to their end points so each trench end can be tested for
        ' lying on one of them.
        wallLineGraphy1.GetBegEndPoint(wall1BegPoint, wall1EndPoint)
        Dim wallLineGraphy2 As GraphicsBlock = wallSideTwoLineGraphy(1)
        Dim wall2BegPoint As New PointDouble, wall2EndPoint As New PointDouble
        wallLineGraphy2.GetBegEndPoint(wall2BegPoint, wall2EndPoint)

        '匹配地沟与墙边同方位的边
        Dim meditchWallGraphy1 As GraphicsBlock = Nothing
        Dim meditchWallGraphy2 As GraphicsBlock = Nothing
        ' Each trench end is assigned the side edge it lies on, with edge 1 tested first, so an
        ' end on both edges gets edge 1. An end on neither leaves its slot Nothing and skips the
        ' whole girder scan.
        If GraphicsMathLib.ComponentMath.IsOnSect(begPoint, wall1BegPoint, wall1EndPoint) Then
            meditchWallGraphy1 = wallLineGraphy1
        ElseIf GraphicsMathLib.ComponentMath.IsOnSect(begPoint, wall2BegPoint, wall2EndPoint) Then
            meditchWallGraphy1 = wallLineGraphy2
        End If
        If GraphicsMathLib.ComponentMath.IsOnSect(endPoint, wall1BegPoint, wall1EndPoint) Then
            meditchWallGraphy2 = wallLineGraphy1
        ElseIf GraphicsMathLib.ComponentMath.IsOnSect(endPoint, wall2BegPoint, wall2EndPoint) Then
            meditchWallGraphy2 = wallLineGraphy2
        End If

        ' Stays Nothing unless at least one end remains open. When both ends are closed, or an end
        ' could not be matched, the method returns Nothing.
        Dim resultDTArr() As GraphicsBlock = Nothing
        If meditchWallGraphy1 IsNot Nothing AndAlso meditchWallGraphy2 IsNot Nothing Then
            '查看截沟时遇到的梁
            endCrossGirder = New Collection

            '梁的上下皮标高
            Dim girderUpBPHeight As Double = 0, girderDownBPHeight As Double = 0
            ' This girder's absolute top and bottom elevations form the range each crossing girder
            ' is checked against for vertical overlap.
            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderUpBPHeight, girderDownBPHeight)
            '梁的高度
            Dim girderHeight As Double = 0
            Dim girderBottomHeight As Double = 0
            ' girderHeight is compared exactly against each crossing girder's height to choose
            ' among the equal, lower and taller branches.
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girder, girderHeight, girderBottomHeight, m_app)
            ' This girder's plan outline filters crossing girders: only those whose outline
            ' overlaps it are examined per end.
            Dim girderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girder)
            Dim crossPointing1 As Boolean = False, crossPointing2 As Boolean = False
            For Each currGirder As Element In colCrossGirder
                '高度
                Dim otherGirderDownBPHeight As Double = 0, otherGirderUpBPHeight As Double = 0
                ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, currGirder, otherGirderUpBPHeight, otherGirderDownBPHeight)
                Dim otherBeamHeight As Double = 0
                ' IsCross tests the two elevation ranges and writes a height into otherBeamHeight.
                ' In every branch below, otherBeamHeight equal to girderHeight within PRECISION
                ' closes that end. Any other value only records the crossing girder in
                ' endCrossGirder.
                If BaseGraphy.IsCross(girderDownBPHeight, girderUpBPHeight, otherGirderDownBPHeight, otherGirderUpBPHeight, otherBeamHeight) = True Then
                    '获取计算地沟的底标高
                    Dim currGirderHeight As Double = 0
                    Dim currGirderBottomHeight As Double = 0
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, currGirder, currGirderHeight, currGirderBottomHeight, m_app)
                    ' A crossing girder with no line graphy, or whose outline is missing or does
                    ' not overlap, cannot affect either end and is passed over.
                    Dim currGirderGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, currGirder)
                    If currGirderGraphy IsNot Nothing Then
                        Dim currBeamBegPoint As New PointDouble, currBeamEndPoint As New PointDouble
                        currGirderGraphy.GetBegEndPoint(currBeamBegPoint, currBeamEndPoint)
                        '验证平行边是否被梁集中标注部分截断
                        Dim girderGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(currGirder)
                        If girderGraphy IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy(girderGraphy, girderAreaObj) Then
                            ' Begin-end checks run only while that end is still open. For equal
                            ' heights the cases are tried in order: shared end point, begin point
                            ' on the outline path with the side edge fully inside, begin point
                            ' inside with the edge fully inside, and the trench missing the
                            ' outline while the edge crosses it.
                            If Not crossPointing1 Then
                                If girderHeight = currGirderHeight Then
                                    ' Girders joined end to end at the trench's begin point.
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(begPoint, currBeamBegPoint) OrElse
                                GraphicsMathLib.ComponentMath.IsSamePoint(begPoint, currBeamEndPoint) Then
                                        '首尾相连
                                        If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                            crossPointing1 = True
                                        Else
                                            endCrossGirder.Add(currGirder)
                                        End If
                                    ElseIf GraphicsMathLib.OverlayClass.IsOnObjPath(girderGraphy, begPoint) AndAlso
                                        GraphicsMathLib.LayerObjectClass.IsFullContain(girderGraphy, meditchWallGraphy1) Then
                                        '地沟边是否在梁内
                                        If Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(meditchGraphy, girderGraphy) Then
                                            ' The trench line itself does not run over the
                                            ' crossing girder, so the girder only caps this end.
                                            If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                                crossPointing1 = True
                                            Else
                                                endCrossGirder.Add(currGirder)
                                            End If
                                        Else
                                            '相交了，检查地沟终点是否也在此墙上
                                            If OverlayClass.IsOnObjPath(girderAreaObj, currBeamBegPoint) OrElse
                                            OverlayClass.IsOnObjPath(girderAreaObj, currBeamEndPoint) Then
                                                ' The trench runs over the crossing girder. When one
                                                ' of that girder's ends lies on this girder's
                                                ' outline, the end counts only if IsBigger returns
                                                ' True.
                                                Dim isCrossGirder As Boolean = False
                                                If IsBigger(girder, currGirder, isCrossGirder) Then
                                                    If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                                        crossPointing1 = True
                                                    Else
                                                        endCrossGirder.Add(currGirder)
                                                    End If
                                                End If
                                            ElseIf Not LayerObjectClass.IsVisible(girderAreaObj, currBeamBegPoint) AndAlso Not LayerObjectClass.IsVisible(girderAreaObj, currBeamEndPoint) Then
                                                ' Neither end of the crossing girder is visible
                                                ' inside this girder's outline, so it is treated as
                                                ' passing fully across the end.
                                                If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                                    crossPointing1 = True
                                                Else
                                                    endCrossGirder.Add(currGirder)
                                                End If
                                            End If
                                        End If
                                    ElseIf LayerObjectClass.IsVisible(girderGraphy, begPoint) AndAlso
                                        GraphicsMathLib.LayerObjectClass.IsFullContain(girderGraphy, meditchWallGraphy1) Then
                                        '地沟边是否全部在梁内
                                        If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                            ' Begin point inside the crossing girder's outline,
                                            ' with the whole side edge contained in it.
                                            crossPointing1 = True
                                        Else
                                            endCrossGirder.Add(currGirder)
                                        End If
                                    ElseIf Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(meditchGraphy, girderGraphy) AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(meditchWallGraphy1, girderGraphy) Then
                                        '梁是否与地沟截断了
                                        endCrossGirder.Add(currGirder)
                                    End If
                                ElseIf girderHeight > currGirderHeight Then
                                    '如果梁在墙边之下，那么梁是否与地沟相交
                                    If Not OverlayClass.IsLineOverAreaGraphy(meditchGraphy, girderGraphy) AndAlso
                                    OverlayClass.IsOnObjPath(girderGraphy, begPoint) Then
                                        ' A lower crossing girder never closes the end. It is only
                                        ' recorded when the trench line misses its outline and the
                                        ' begin point lies on that outline's path.
                                        endCrossGirder.Add(currGirder)
                                    End If
                                Else
                                    '以墙边为起点，梁是否到达墙边
                                    '要么梁的边在墙边上，要么梁全部在地沟内
                                    If LayerObjectClass.IsVisible(girderGraphy, begPoint) OrElse
                                    OverlayClass.IsOnObjPath(girderGraphy, begPoint) Then
                                        ' A taller crossing girder closes the end or is recorded
                                        ' when the begin point is inside or on its outline.
                                        If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                            crossPointing1 = True
                                        Else
                                            endCrossGirder.Add(currGirder)
                                        End If
                                    End If
                                End If
                            End If
                            ' Mirror of the begin-end block for the trench's end point and
                            ' meditchWallGraphy2. One girder can be added for both ends, so
                            ' endCrossGirder may hold the same element twice.
                            If Not crossPointing2 Then
                                If girderHeight = currGirderHeight Then
                                    If GraphicsMathLib.ComponentMath.IsSamePoint(endPoint, currBeamBegPoint) OrElse
                                GraphicsMathLib.ComponentMath.IsSamePoint(endPoint, currBeamEndPoint) Then
                                        '首尾相连
                                        If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                            crossPointing2 = True
                                        Else
                                            endCrossGirder.Add(currGirder)
                                        End If
                                    ElseIf GraphicsMathLib.OverlayClass.IsOnObjPath(girderGraphy, endPoint) AndAlso
                                        GraphicsMathLib.LayerObjectClass.IsFullContain(girderGraphy, meditchWallGraphy2) Then
                                        '地沟边是否在梁内
                                        If Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(meditchGraphy, girderGraphy) Then
                                            If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                                crossPointing2 = True
                                            Else
                                                endCrossGirder.Add(currGirder)
                                            End If
                                        Else
                                            '相交了，检查地沟终点是否也在此墙上
                                            If OverlayClass.IsOnObjPath(girderAreaObj, currBeamBegPoint) OrElse
                                            OverlayClass.IsOnObjPath(girderAreaObj, currBeamEndPoint) Then
                                                Dim isCrossGirder As Boolean = False
                                                If IsBigger(girder, currGirder, isCrossGirder) Then
                                                    If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                                        crossPointing2 = True
                                                    Else
                                                        endCrossGirder.Add(currGirder)
                                                    End If
                                                End If
                                            ElseIf Not LayerObjectClass.IsVisible(girderAreaObj, currBeamBegPoint) AndAlso Not LayerObjectClass.IsVisible(girderAreaObj, currBeamEndPoint) Then
                                                If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                                    crossPointing2 = True
                                                Else
                                                    endCrossGirder.Add(currGirder)
                                                End If
                                            End If
                                        End If
                                    ElseIf GraphicsMathLib.LayerObjectClass.IsVisible(girderGraphy, endPoint) AndAlso
                                        GraphicsMathLib.LayerObjectClass.IsFullContain(girderGraphy, meditchWallGraphy2) Then
                                        '地沟边是否全部在梁内
                                        If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                            crossPointing2 = True
                                        Else
                                            endCrossGirder.Add(currGirder)
                                        End If
                                    ElseIf Not GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(meditchGraphy, girderGraphy) AndAlso GraphicsMathLib.OverlayClass.IsLineOverAreaGraphy(meditchWallGraphy2, girderGraphy) Then
                                        '梁是否与地沟截断了
                                        endCrossGirder.Add(currGirder)
                                    End If
                                ElseIf girderHeight > currGirderHeight Then
                                    '如果梁在墙边之下，那么梁是否与地沟相交
                                    If Not OverlayClass.IsLineOverAreaGraphy(meditchGraphy, girderGraphy) AndAlso
                                    OverlayClass.IsOnObjPath(girderGraphy, endPoint) Then
                                        endCrossGirder.Add(currGirder)
                                    End If
                                Else
                                    '以墙边为起点，梁是否到达墙边
                                    '要么梁的边在墙边上，要么梁全部在地沟内
                                    If LayerObjectClass.IsVisible(girderGraphy, endPoint) OrElse
                                    OverlayClass.IsOnObjPath(girderGraphy, endPoint) Then
                                        If Math.Abs(girderHeight - otherBeamHeight) < PRECISION Then
                                            crossPointing2 = True
                                        Else
                                            endCrossGirder.Add(currGirder)
                                        End If
                                    End If
                                End If
                            End If
                            ' Once both ends are closed, nothing later can change the result, so
                            ' the scan stops. Girders after this point are neither checked nor
                            ' added to endCrossGirder.
                            If crossPointing1 AndAlso crossPointing2 Then
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next
            ' Open ends are appended with the begin-end edge first. ReDim Preserve to the current
            ' Length grows the array by one, so Nothing becomes length 1, then length 2.
            If crossPointing1 = False Then
                If resultDTArr Is Nothing Then
                    ReDim resultDTArr(0)
                Else
                    ReDim Preserve resultDTArr(resultDTArr.Length)
                End If
                resultDTArr(resultDTArr.Length - 1) = meditchWallGraphy1
            End If
            If crossPointing2 = False Then
                If resultDTArr Is Nothing Then
                    ReDim resultDTArr(0)
                Else
                    ReDim Preserve resultDTArr(resultDTArr.Length)
                End If
                ' If both trench ends matched the same side edge, that edge can appear twice in
                ' the result.
                resultDTArr(resultDTArr.Length - 1) = meditchWallGraphy2
            End If
        End If

        Return resultDTArr
    End Function

    '执行在开始计算地沟时遇到的平行边
    Private Function GetGirderDTAreaByEntity(ByVal girder As Element, ByVal xs As Double, ByVal dtLines() As GraphicsBlock,
                                         ByVal colCrossGirder As Collection, ByVal colCrossQFGGirder As Collection,
                                         ByVal colCrossCT As Collection, ByVal colCrossMCD As Collection, ByVal colCrossBoard As Collection,
                                         ByVal colCrossQwall As Collection, poleWallAreaGraphyParam As Collection,
                                         ByVal endCrossGirder As Collection,
                                         ByRef col3DCheckId As Collection, ByVal colTWall As Collection) As Double
        ' Sums, over the given edge lines, length times girder height minus the covered pieces,
        ' clamped at zero. A Nothing or empty array yields 0 without reading any element data.
        If dtLines Is Nothing OrElse dtLines.Count = 0 Then Return 0

        ' girderHeight is the multiplier for each edge's gross value. girderDownHeight and
        ' girderUpHeight bound the vertical overlap test for each deduction.
        Dim areaSum As Double = 0, girderHeight As Double = 0, girderBottomHeight As Double = 0
        '计算梁高度
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girder, girderHeight, girderBottomHeight, Nothing)

        '共梁高
        Dim girderDownHeight As Double = 0, girderUpHeight As Double = 0
        '主要是获取梁的上下皮标高
        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, girder, girderUpHeight, girderDownHeight)

        Dim girderGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(girder)

        ' The three type collections are keyed by their own enum values and never change. They are
        ' built once and handed to GetOrderObjParamWithoutRepeat for every edge and elevation
        ' group.
        Dim repeatParam As New Collection
        '构造板
        repeatParam.Add(PolylineTypeEnum.PTSlab, PolylineTypeEnum.PTSlab)
        '构造梁
        repeatParam.Add(PolylineTypeEnum.PTBeam, PolylineTypeEnum.PTBeam)
        '构造圈梁
        repeatParam.Add(PolylineTypeEnum.PTQLiang, PolylineTypeEnum.PTQLiang)
        '桩
        repeatParam.Add(PolylineTypeEnum.PTZhj, PolylineTypeEnum.PTZhj)
        '预制楼板
        repeatParam.Add(PolylineTypeEnum.PTYZSlab, PolylineTypeEnum.PTYZSlab)
        '墙
        repeatParam.Add(PolylineTypeEnum.PTWall, PolylineTypeEnum.PTWall)
        '地梁
        repeatParam.Add(PolylineTypeEnum.PTDXLiang, PolylineTypeEnum.PTDXLiang)

        '获取地沟相遇点应该扣减的截面
        Dim repeatParamCTCross As New Collection

        '构造柱
        repeatParamCTCross.Add(PolylineTypeEnum.PTGZZ, PolylineTypeEnum.PTGZZ)
        '砖墙
        repeatParamCTCross.Add(PolylineTypeEnum.PTWall, PolylineTypeEnum.PTWall)
        '墙板
        repeatParamCTCross.Add(PolylineTypeEnum.PTWallBoard, PolylineTypeEnum.PTWallBoard)
        '地梁
        repeatParamCTCross.Add(PolylineTypeEnum.PTDXLiang, PolylineTypeEnum.PTDXLiang)

        ' Slab, prefabricated slab, wall board and constructional column types make up the third
        ' type set.
        Dim repeatParamCross As New Collection
        repeatParamCross.Add(PolylineTypeEnum.PTSlab, PolylineTypeEnum.PTSlab)
        repeatParamCross.Add(PolylineTypeEnum.PTYZSlab, PolylineTypeEnum.PTYZSlab)
        repeatParamCross.Add(PolylineTypeEnum.PTWallBoard, PolylineTypeEnum.PTWallBoard)
        repeatParamCross.Add(PolylineTypeEnum.PTGZZ, PolylineTypeEnum.PTGZZ)

        ' Gross amount per edge first. For example, a 2400-long edge with girderHeight 500 adds
        ' 1,200,000 before any deduction.
        For Each tmpDTLine As GraphicsBlock In dtLines
            '将需求截面加上的工程量累加
            areaSum += tmpDTLine.CalcLen() * girderHeight

            ' GetLevelLineGraphy1 collects the pieces of other elements along this edge, using
            ' every crossing-element collection. OrderLineGraphysByElevation regroups them so each
            ' item is itself a collection.
            Dim objColl As Collection = GetLevelLineGraphy1(girder, xs, tmpDTLine, poleWallAreaGraphyParam,
                                                   colCrossGirder, colCrossQFGGirder, colCrossCT, colCrossMCD,
                                                   colCrossBoard, endCrossGirder, colCrossQwall, colTWall)
            Dim colEachElevateLineGraphy As Collection = OrderLineGraphysByElevation(objColl)

            If Not colEachElevateLineGraphy Is Nothing Then
                ' objColl is reused as the loop variable. Each grouped item is taken as a
                ' Collection, and empty groups are skipped.
                For Each objColl In colEachElevateLineGraphy
                    If objColl.Count = 0 Then Continue For

                    ' Flattens the group into a stride of four: line, top height, bottom height,
                    ' element id. GetOrderObjParamWithoutRepeat is handed this layout, and its
                    ' output is read back with the same stride.
                    Dim reObjColl As New Collection
                    '将集合对象数组转换为单个对象并存储在另外一个集合中
                    For Each levelLineItem As Object In objColl
                        ' An item that is not a LevelLineGraphy makes CType throw an
                        ' InvalidCastException.
                        Dim currLevelLineObj As LevelLineGraphy = CType(levelLineItem, LevelLineGraphy)
                        reObjColl.Add(currLevelLineObj.lineGraphy)
                        reObjColl.Add(currLevelLineObj.upheight)
                        reObjColl.Add(currLevelLineObj.downheight)
                        reObjColl.Add(currLevelLineObj.elem.Id.IntegerValue)
                    Next

                    Dim orderParamArr As Collection = Nothing
                    ' orderParamArr starts as Nothing and is checked for Nothing and emptiness
                    ' afterwards. A group that yields no pieces therefore deducts nothing.
                    GetOrderObjParamWithoutRepeat(tmpDTLine, repeatParam, repeatParamCTCross, repeatParamCross, reObjColl, orderParamArr)
                    '对有高度的部分减去
                    If Not orderParamArr Is Nothing AndAlso orderParamArr.Count > 0 Then
                        ' Collection indexes are 1-based, so i runs 1, 5, 9 and so on. i is the
                        ' piece's line, i+1 and i+2 its two heights, and i+3 its element id.
                        For i As Integer = 1 To orderParamArr.Count Step 4
                            '地沟与墙、圈梁相交，墙的高度遮住一部分地沟梁的长度，所以要剪断被墙、圈梁所遮盖的地沟梁
                            If orderParamArr(i + 3) <> 0 Then
                                Dim tmpWallType As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CInt(orderParamArr(i + 3)))),
                                                                     m_doc, "GGJ2012_Board_Class")
                                If tmpWallType = String.Empty Then Continue For

                                Dim tmpXishu As Integer = 0
                                ' The piece's heights are rounded to Integer by CInt before the
                                ' overlap test. tmpXishu is an Integer, so the height IsCross
                                ' writes back is held as a whole number and becomes the deduction
                                ' factor.
                                If BaseGraphy.IsCross(girderDownHeight, girderUpHeight,
                                                   CInt(orderParamArr(i + 1)), CInt(orderParamArr(i + 2)), tmpXishu) Then
                                    If tmpWallType = BOARDNAME Then
                                        ' For a board-class element whose two heights differ by
                                        ' more than 1000, the factor is replaced by the board ply
                                        ' from GetBoardPlyByType. For example, heights 3000 and 0
                                        ' use the ply, while 120 and 0 keep tmpXishu.
                                        If Math.Abs(orderParamArr(i + 1) - orderParamArr(i + 2)) > 1000 Then
                                            tmpXishu = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CInt(orderParamArr(i + 3)))))
                                        End If
                                    End If

                                    ' Deduction equals piece length times factor. An 800-long
                                    ' piece with factor 120 removes 96,000.
                                    areaSum -= CType(orderParamArr(i), GraphicsBlock).CalcLen() * tmpXishu
                                    ' col3DCheckId is keyed by the id string. The Contains check
                                    ' stops Collection.Add from throwing on a duplicate key when
                                    ' one element is deducted on several edges or groups.
                                    If col3DCheckId.Contains(orderParamArr(i + 3).ToString) = False Then
                                        col3DCheckId.Add(orderParamArr(i + 3), orderParamArr(i + 3).ToString)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        ' Deductions larger than the gross amount give 0 instead of a negative quantity.
        If areaSum < 0 Then areaSum = 0

        Return areaSum
    End Function
End Class
