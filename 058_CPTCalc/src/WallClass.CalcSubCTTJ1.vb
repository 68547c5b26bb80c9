' Works out, for the current wall, where horizontal members listed as crossing it (walls are
' skipped) meet the wall in plan and height, and records one QFGParam per meeting in ctParams. For
' each qualifying item it finds the polygon where a side of the wall overlaps the item's plan
' area, then measures the wall thickness at that spot and the overlap length. It builds a strip
' where the item runs into the wall and gathers everything that also occupies that strip: other
' crossing items, door, window and opening locations, the GZZMYC and girder-board areas, and
' load-bearing columns and walls. It removes duplicates, adds up area times shared height into
' three volume buckets, and adds every element it checks to col3DCheckId.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Imports ReportCommonLib

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 计算墙面砂浆底层工程量
    ''' </summary>
    ''' <param name="wallPly"></param>
    ''' <param name="colCrossCT">天棚</param>
    ''' <param name="cutObj"></param>
    ''' <param name="ctParams"></param>
    ''' <param name="colPoleWallOverObj">柱,承重墙</param>
    ''' <param name="colGZZMYCParam"></param>
    ''' <param name="GirderBoardAreaParam">梁板</param>
    ''' <param name="col3DCheckId">需要进行三维校验的ID集合</param>
    ''' <remarks></remarks>
    Private Sub CalcSubCTTJ1(ByVal wallPly As Double, _
                                    ByVal colCrossCT As Collection, _
                                    ByVal cutObj As CadLib.GraphicsBlock, _
                                    ByRef ctParams As List(Of QFGParam), _
                                    ByVal colPoleWallOverObj As Collection, _
                                    ByVal colGZZMYCParam As Collection, _
                                    ByVal GirderBoardAreaParam As Collection, _
                                    ByRef col3DCheckId As Collection, _
                                    ByVal colCrossMCD As Collection, _
                                    Optional ByVal Isultra As Boolean = False)

        Dim cutLine As CadLib.GraphicsBlock
        Dim pt As CadLib.PointDouble
        Dim wallGraphy As CadLib.GraphicsBlock
        Dim upElemHeight As Integer
        Dim downElemHeight As Integer

        ' Nothing to measure without crossing items, so the method leaves ctParams and
        ' col3DCheckId untouched.
        If IsNothing(colCrossCT) = True OrElse colCrossCT.Count = 0 Then
            Return
        End If

        '获取基线
        cutLine = GetWallMidlineObj(curEle)
        ' pt receives only the baseline's start point, since the end-point argument is Nothing; pt
        ' later serves as the reference point when an item's line is moved onto the wall.
        pt = New CadLib.PointDouble()
        cutLine.GetBegEndPoint(pt, Nothing)
        ' The wall's plan outline is built from the midline geometry at thickness wallPly;
        ' overlapping item edges are clipped against it to measure the thickness actually used.
        wallGraphy = GetWallGraphy(curEle, Me.CurGraphy, wallPly)

        '需要过滤的顶端
        For Each item As Element In colCrossCT
            ' Only elements placed by a curve are treated as candidate items; point-based or
            ' unlocated elements are skipped.
            If item.Location Is Nothing Then Continue For
            If TypeOf (item.Location) Is Autodesk.Revit.DB.LocationCurve = False Then Continue For
            '跳过墙
            If TypeOf (item) Is Wall Then Continue For
            ' topHeight is filled by IsCross with the height shared by the wall and the item, and
            ' becomes ctParam.Height.
            Dim topHeight As Integer = 0
            ' The item's bottom and top are requested into downElemHeight and upElemHeight; every
            ' later IsCross in this iteration compares against this item's range, not the wall's.
            Call MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, item, downElemHeight, upElemHeight)
            ' In the Isultra case the wall's lower bound is raised by PubModule.CGCondition, so
            ' only the part of the item above that raised bottom can count.
            If Isultra = True Then
                If IsCross(upheight, downHeight + PubModule.CGCondition, upElemHeight, downElemHeight, topHeight) = False Then
                    Continue For
                End If
            Else
                If IsCross(upheight, downHeight, upElemHeight, downElemHeight, topHeight) = False Then
                    Continue For
                End If
            End If

            '过滤梁
            Dim cutObjGirder As CadLib.GraphicsBlock
            ' Items for which no component line graphic comes back are skipped, and nothing is
            ' recorded for them.
            cutObjGirder = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, item)
            If IsNothing(cutObjGirder) = False Then
                Dim upGirderHeight = 0
                ' upGirderHeight holds the item's top; it decides below which other crossing items
                ' may cut into this one.
                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, item, upGirderHeight, 0, PubModule.m_app)
                '梁平面边缘面积
                Dim girderBeamArea As CadLib.GraphicsBlock = ConstructGirderAreaObj(item)
                Dim colGirderEdges As Collection

                ' The item's edges that are not parallel to it; when the item runs parallel to the
                ' wall, these short ends are the edges that can cross the wall outline.
                colGirderEdges = GetNotParallelEdges(item, False)

                Dim girderEdgeObj1 As CadLib.GraphicsBlock = Nothing
                Dim girderEdgeObj2 As CadLib.GraphicsBlock = Nothing

                Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, item, upGirderHeight, 0, PubModule.m_app)

                Dim colGirderSideObj As Collection
                ' colGirderSideObj holds the current wall's two side objects, while
                ' colWallGriderSideObj holds the item's; the names are used as they stand.
                colGirderSideObj = GetWallSideObj(curEle, False)
                Dim colWallGriderSideObj As Collection
                colWallGriderSideObj = GetWallSideObj(item, False)

                '根据是否平行取墙,梁的边缘小线
                If LayerObjectClass.IsParallelObj(cutObjGirder, Me.CurGraphy) = True Then
                    ' Parallel item: its two end edges are the candidate short lines. Otherwise
                    ' the item's own two sides are used. In both branches the edges are taken only
                    ' when exactly two come back, so girderEdgeObj1 and girderEdgeObj2 stay
                    ' Nothing in any other case.
                    If IsNothing(colGirderEdges) = False AndAlso colGirderEdges.Count = 2 Then
                        girderEdgeObj1 = colGirderEdges(1)
                    End If
                    If IsNothing(colGirderEdges) = False AndAlso colGirderEdges.Count = 2 Then
                        girderEdgeObj2 = colGirderEdges(2)
                    End If
                Else
                    If IsNothing(colWallGriderSideObj) = False AndAlso colWallGriderSideObj.Count = 2 Then
                        girderEdgeObj1 = colWallGriderSideObj(1)
                    End If
                    If IsNothing(colWallGriderSideObj) = False AndAlso colWallGriderSideObj.Count = 2 Then
                        girderEdgeObj2 = colWallGriderSideObj(2)
                    End If
                End If

                Dim chartObj As CadLib.GraphicsBlock = Nothing
                Dim chartObj1 As CadLib.GraphicsBlock = Nothing
                Dim chartObj2 As CadLib.GraphicsBlock = Nothing

                '和墙面有相交的多边形
                Dim colOverObj() As CadLib.GraphicsBlock = Nothing
                ' Both wall sides are tried; a polyline side is replaced by the result of
                ' GetIntOutWallObj1 before the overlap test.
                If IsNothing(colGirderSideObj) = False AndAlso colGirderSideObj.Count = 2 Then
                    chartObj1 = colGirderSideObj(1)
                    If TypeOf chartObj1 Is CadLib.PolyLineBlock Then
                        chartObj1 = GetIntOutWallObj1(curEle, chartObj1)
                    End If
                End If
                If IsNothing(colGirderSideObj) = False AndAlso colGirderSideObj.Count = 2 Then
                    chartObj2 = colGirderSideObj(2)
                    If TypeOf chartObj2 Is CadLib.PolyLineBlock Then
                        chartObj2 = GetIntOutWallObj1(curEle, chartObj2)
                    End If
                End If
                ' The first wall side is overlapped with the item's plan area, and the second side
                ' is tried only when the first yields nothing. The first resulting polygon becomes
                ' chartObj.
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, chartObj1, girderBeamArea, colOverObj)
                If IsNothing(colOverObj) = True Then
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, chartObj2, girderBeamArea, colOverObj)
                End If

                If IsNothing(colOverObj) = False Then
                    chartObj = colOverObj(0)
                End If
                '和多边形相交的墙,梁的边缘小线
                Dim overLineObj() As CadLib.GraphicsBlock = Nothing
                ' Without an overlap polygon the item does not touch a wall face, so no QFGParam
                ' is created for it.
                If IsNothing(chartObj) = False Then
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderEdgeObj1, wallGraphy, overLineObj)

                    If IsNothing(overLineObj) = True Then
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, girderEdgeObj2, wallGraphy, overLineObj)
                    End If

                    ' Me.ply becomes the length of the item edge lying inside the wall outline. If
                    ' neither edge overlaps, Me.ply keeps whatever value it already held and that
                    ' value is written as Width.
                    If IsNothing(overLineObj) = False Then
                        Dim ovrLine As CadLib.GraphicsBlock
                        ovrLine = overLineObj(0)

                        Me.ply = CInt(ovrLine.CalcLen) '平面墙厚
                    End If

                    ' The parameter is added to ctParams before its volumes are known. The three
                    ' volume fields are assigned at the end only if the gathering below finds
                    ' something.
                    Dim ctParam As QFGParam
                    ctParam = New QFGParam()
                    ctParam.Height = topHeight
                    ctParam.Lenght = chartObj.CalcLen
                    ctParam.Width = Me.ply   '就是平面的墙厚
                    ctParams.Add(ctParam)

                    Dim crossVol As Double = 0
                    Dim poleVol As Double = 0
                    Dim mcdVol As Double = 0
                    '添加伸入墙内的体积进行扣减
                    Dim moveDist = GetTowObjDist(cutObjGirder, cutLine) '伸入墙内的距离
                    Dim moveChartObj As CadLib.GraphicsBlock
                    moveChartObj = LayerObjectClass.GetMoveObj(cutObjGirder, moveDist, pt)

                    '梁和墙又相交的部分
                    Dim crossPartObj As CadLib.GraphicsBlock
                    crossPartObj = LayerObjectClass.GetCrossPartObj(cutLine, moveChartObj)
                    Dim crosspartObj1 As CadLib.GraphicsBlock
                    ' The crossing segment on the baseline is turned into an area using half the
                    ' wall thickness; for example, a wallPly of 200 passes 100. This strip is the
                    ' region tested for overlaps.
                    crosspartObj1 = GetAreaObj(crossPartObj, wallPly / 2)

                    '获取梁和墙又相交得到多边形对应的天棚
                    If IsNothing(crosspartObj1) = False Then
                        ' colOverObj1 collects every object that may occupy the strip; each entry
                        ' carries a plan shape, a height range and an element id.
                        Dim colOverObj1 As New Collection
                        '获取吊顶对应的天棚
                        If IsNothing(colCrossCT) = False AndAlso colCrossCT.Count <> 0 Then
                            For Each ceil As Element In colCrossCT
                                ' The item itself is excluded, and other entries must again be
                                ' curve-located non-walls.
                                If ceil.Id.IntegerValue <> item.Id.IntegerValue Then
                                    If IsNothing(ceil.Location) = False AndAlso TypeOf (ceil.Location) Is Autodesk.Revit.DB.LocationCurve = True AndAlso (TypeOf (ceil) Is Wall) = False Then
                                        Dim topceilHeight As Integer = 0
                                        Dim downceiHeight As Integer = 0
                                        Call MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, ceil, downceiHeight, topceilHeight)
                                        Dim ceilCrossHeight As Integer = 0
                                        ' Other items are height-checked against this item's
                                        ' range. The item may only be cut by ones whose top is not
                                        ' above its own.
                                        If IsCross(upElemHeight, downElemHeight, topceilHeight, downceiHeight, ceilCrossHeight) = True Then
                                            Dim girderTopHeight = 0
                                            Dim girderDownHeight = 0
                                            Call MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, ceil, girderTopHeight, girderDownHeight, PubModule.m_app)
                                            ' With equal tops, only the other item with the
                                            ' smaller Id is kept, so a pair is counted once. For
                                            ' example, item 100 against other 90 keeps 90, while
                                            ' item 90 against other 100 skips 100.
                                            If upGirderHeight < girderTopHeight Then
                                                Continue For
                                            ElseIf upGirderHeight = girderTopHeight AndAlso item.Id.IntegerValue <= ceil.Id.IntegerValue Then
                                                Continue For
                                            End If

                                            '判断梁是否在吊顶上
                                            Dim cutObjGirder1 As CadLib.GraphicsBlock
                                            cutObjGirder1 = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, ceil)
                                            '梁平面边缘面积
                                            Dim girderBeamArea1 As CadLib.GraphicsBlock = ConstructGirderAreaObj(ceil)
                                            ' Another item counts only if its plan area exists and
                                            ' overlaps the strip.
                                            If IsNothing(girderBeamArea1) = True OrElse OverlayClass.IsOverGraphy1(crosspartObj1, girderBeamArea1) = False Then
                                                Continue For
                                            End If
                                            '把和多边形有相交关系的吊顶加入相交集合
                                            Dim overCtParam As CptLib.OverObjClass
                                            overCtParam = New CptLib.OverObjClass
                                            overCtParam.obj = girderBeamArea1
                                            overCtParam.upHeight = topceilHeight
                                            overCtParam.downHeight = downceiHeight
                                            overCtParam.id = ceil.Id.IntegerValue
                                            colOverObj1.Add(overCtParam)
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        ' Doors, windows and openings. An Opening is used only when its host is a
                        ' Wall, and its area width comes from that host's thickness.
                        If Not colCrossMCD Is Nothing AndAlso colCrossMCD.Count > 0 Then

                            For Each elem As Element In colCrossMCD

                                Dim hostWall As Wall = Nothing
                                Dim wallPly1 As Double = 0

                                ' Elements that are neither FamilyInstance nor Opening leave
                                ' hostWall as Nothing when the thickness is requested.
                                If TypeOf (elem) Is FamilyInstance Then
                                    hostWall = DirectCast(elem, FamilyInstance).Host
                                ElseIf TypeOf (elem) Is Opening Then
                                    If TypeOf (DirectCast(elem, Opening).Host) IsNot Wall Then
                                        Continue For
                                    End If
                                    hostWall = DirectCast(elem, Opening).Host
                                End If

                                wallPly1 = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, hostWall)

                                Dim colMCDLocObj = ConstructMLCLocation(PubModule.m_doc, elem)

                                Dim mLocObj As LevelLineGraphy

                                ' Each location segment is tested separately: first for height
                                ' overlap with the item, then for plan overlap of its
                                ' half-host-thickness area with the strip.
                                For Each locobj As LevelLineGraphy In colMCDLocObj

                                    mLocObj = locobj
                                    Dim locUpHeight As Double
                                    Dim dwHeight As Double
                                    locUpHeight = mLocObj.upheight
                                    dwHeight = mLocObj.downheight

                                    Dim topLocheight = 0

                                    If IsCross(upElemHeight, downElemHeight, locUpHeight, dwHeight, topLocheight) = True Then

                                        Dim newMCDAreaObj As GraphicsBlock
                                        newMCDAreaObj = GetAreaObj(mLocObj.lineGraphy, wallPly1 / 2)
                                        If OverlayClass.IsOverGraphy1(crosspartObj1, newMCDAreaObj) = True Then
                                            Dim overMCDParam As CptLib.OverObjClass
                                            overMCDParam = New CptLib.OverObjClass
                                            overMCDParam.obj = newMCDAreaObj
                                            overMCDParam.upHeight = locUpHeight
                                            overMCDParam.downHeight = dwHeight
                                            overMCDParam.id = elem.Id.IntegerValue
                                            colOverObj1.Add(overMCDParam)

                                        End If
                                    End If

                                Next

                            Next

                        End If

                        Dim crossGZZMYCCeil As CptLib.OverObjClass
                        If Not colGZZMYCParam Is Nothing AndAlso colGZZMYCParam.Count > 0 Then
                            ' GZZMYC areas are filtered only by height overlap with the item.
                            ' Their plan overlap is left to the duplicate removal and to the area
                            ' products below.
                            For Each gzzmycObj As LevelAreaGraphy In colGZZMYCParam
                                Dim crossAreaHeight As Integer = 0
                                If IsCross(upElemHeight, downElemHeight, gzzmycObj.upheight, gzzmycObj.downheight, crossAreaHeight) = True Then
                                    crossGZZMYCCeil = New OverObjClass
                                    crossGZZMYCCeil.obj = gzzmycObj.areaGraphy
                                    crossGZZMYCCeil.upHeight = gzzmycObj.upheight
                                    crossGZZMYCCeil.downHeight = gzzmycObj.downheight
                                    crossGZZMYCCeil.id = gzzmycObj.elem.Id.IntegerValue
                                    colOverObj1.Add(crossGZZMYCCeil)
                                End If
                            Next
                        End If

                        '梁板
                        If Not GirderBoardAreaParam Is Nothing AndAlso GirderBoardAreaParam.Count > 0 Then
                            ' Girder-board areas are handled exactly like the GZZMYC areas,
                            ' reusing the same crossGZZMYCCeil variable for each new entry.
                            For Each beamboardObj As LevelAreaGraphy In GirderBoardAreaParam
                                Dim crossAreaHeight As Integer = 0
                                If IsCross(upElemHeight, downElemHeight, beamboardObj.upheight, beamboardObj.downheight, crossAreaHeight) = True Then
                                    crossGZZMYCCeil = New OverObjClass
                                    crossGZZMYCCeil.obj = beamboardObj.areaGraphy
                                    crossGZZMYCCeil.upHeight = beamboardObj.upheight
                                    crossGZZMYCCeil.downHeight = beamboardObj.downheight
                                    crossGZZMYCCeil.id = beamboardObj.elem.Id.IntegerValue
                                    colOverObj1.Add(crossGZZMYCCeil)
                                End If

                            Next
                        End If

                        ' When nothing occupies the strip, the next item is taken. The QFGParam
                        ' already in ctParams then keeps whatever volumes it had, since they are
                        ' not assigned here.
                        If colOverObj1.Count = 0 Then
                            Continue For
                        End If
                        '过滤承重柱和承重墙
                        Dim cutCeilObj As CptLib.OverObjClass
                        ' Load-bearing columns and walls that share height with the item are added
                        ' only after the emptiness check, so on their own they never trigger a
                        ' volume calculation.
                        If IsNothing(colPoleWallOverObj) = False AndAlso colPoleWallOverObj.Count > 0 Then
                            For Each cutOverPoleWallObj As CptLib.OverObjClass In colPoleWallOverObj
                                Dim crossPoleHeight As Integer = 0
                                If IsCross(upElemHeight, downElemHeight, cutOverPoleWallObj.upHeight, cutOverPoleWallObj.downHeight, crossPoleHeight) = True Then
                                    colOverObj1.Add(cutOverPoleWallObj)
                                End If
                            Next
                        End If

                        ' cutCeilObj is the reference region: the strip with the item's height
                        ' range and Id, against which the duplicate removal works.
                        cutCeilObj = New CptLib.OverObjClass
                        cutCeilObj.obj = crosspartObj1
                        cutCeilObj.upHeight = upElemHeight
                        cutCeilObj.downHeight = downElemHeight
                        cutCeilObj.id = item.Id.IntegerValue

                        ' Door, window, column and opening class names form one group handed to
                        ' GetOverObjWithoutRepeat; each name is its own key.
                        Dim colcutPoleWallObj As New Collection
                        colcutPoleWallObj.Add("门", "门", Nothing, Nothing)
                        colcutPoleWallObj.Add("窗", "窗", Nothing, Nothing)
                        colcutPoleWallObj.Add("柱", "柱", Nothing, Nothing)
                        colcutPoleWallObj.Add("洞口", "洞口", Nothing, Nothing)

                        ' Ceiling holes, skirtings, isolated footings, parapets, square columns
                        ' and stair beams form the second name group.
                        Dim colcutObj As New Collection
                        colcutObj.Add("天棚洞", "天棚洞", Nothing, Nothing)
                        colcutObj.Add("踢脚线", "踢脚线", Nothing, Nothing)
                        colcutObj.Add("独立基础", "独立基础", Nothing, Nothing)
                        colcutObj.Add("栏板", "栏板", Nothing, Nothing)
                        colcutObj.Add("方柱", "方柱", Nothing, Nothing)
                        colcutObj.Add("梯梁", "梯梁", Nothing, Nothing)

                        Dim colOverObj2 As Collection = Nothing
                        ' colOverObj2 receives the deduplicated overlap entries; it may come back
                        ' Nothing or empty, in which case every volume stays 0.
                        Call GetOverObjWithoutRepeat(cutCeilObj, colcutPoleWallObj, colcutObj, colOverObj1, colOverObj2)

                        If IsNothing(colOverObj2) = False AndAlso colOverObj2.Count > 0 Then
                            Dim cutObjCount As Integer
                            cutObjCount = colOverObj2.Count
                            ' The Collection is 1-based, so the loop runs from 1 to Count.
                            For i As Integer = 1 To cutObjCount
                                '如果与多边形有相交区域,则求相交区域的面积
                                Dim overobj As CptLib.OverObjClass
                                overobj = colOverObj2(i)
                                '判断是否为空
                                If IsDBNull(overobj.id) = True OrElse overobj.id = 0 Then
                                    Continue For
                                End If

                                Dim crosHeight As Integer = 0
                                ' The overlap is tested again against the item's range, and
                                ' crosHeight becomes the multiplier. For example, an area of 20000
                                ' with a shared height of 300 adds 6,000,000.
                                If IsCross(upElemHeight, downElemHeight, overobj.upHeight, overobj.downHeight, crosHeight) = False Then
                                    Continue For
                                End If

                                '获取构件类型
                                Dim cutObjClassName As String
                                ' The element's class name is read from its S_MODEL_CLASSNAME
                                ' value; an empty result means the entry neither adds volume nor
                                ' enters col3DCheckId.
                                cutObjClassName = MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(overobj.id)), PubModule.m_doc, "S_MODEL_CLASSNAME")
                                If cutObjClassName <> "" Then
                                    ' Each class name goes to one bucket: wainscots, footings,
                                    ' parapets, square columns and stair beams go to crossVol;
                                    ' windows, doors and columns go to poleVol; skirtings, floors
                                    ' and stair undersides go to mcdVol. Any other name adds
                                    ' nothing, yet its id is still recorded.
                                    Select Case cutObjClassName
                                        Case "墙裙", "独立基础", "栏板", "方柱", "梯梁"
                                            crossVol += overobj.obj.CalcArea * crosHeight
                                        Case "窗", "门", "柱"
                                            poleVol += overobj.obj.CalcArea * crosHeight
                                        Case "踢脚线", "地面", "楼梯底面"
                                            mcdVol += overobj.obj.CalcArea * crosHeight
                                    End Select
                                    ' The string form of the id is the Collection key, so each
                                    ' element is added to col3DCheckId only once across all items
                                    ' and calls that share it.
                                    If col3DCheckId.Contains(overobj.id.ToString) = False Then
                                        col3DCheckId.Add(overobj.id, overobj.id.ToString, , )
                                    End If
                                End If
                            Next
                        End If
                        ' The three totals are written onto the same ctParam that was added to
                        ' ctParams earlier for this item.
                        ctParam.CrossVol = crossVol
                        ctParam.PoleCrossVol = poleVol
                        ctParam.MCDCrossVol = mcdVol
                    End If
                End If

            End If
        Next
    End Sub

End Class
