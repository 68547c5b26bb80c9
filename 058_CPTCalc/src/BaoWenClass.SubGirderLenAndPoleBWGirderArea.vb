' Computes quantities for the grid-column path of BaoWenClass: how much of a girder's
' cross-section line is covered by crossing girders, the girder and slab band area along a
' column's side line, and an average slab overlap height over a column's side lines. Plan overlap
' comes from GetOverObj1Graphy and IsOverGraphy/IsOverGraphy1, and elevation overlap comes from
' IsCross. The code treats IsCross's last argument as the overlapping height. Both
' GirderHeightAddBoardPly overloads report an area through their ByRef girderArea and return a
' height. The first overload gets that area from GetZQBWPoleBWGirderArea.
Option Explicit On
Imports CPTCalc.BaseGraphy
Imports GraphicsMathLib.OverlayClass
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports CPTCalc.GriderClass
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports System.Math
Imports CPTCalc.ConstantTable
Imports GraphicsMathLib.LayerObjectClass

Partial Public Class BaoWenClass
    Inherits BaoWenDecorateBase

    '网格柱的纵梁

    '获取单根纵梁自身长度（需要扣梁交叉面积？）
    Private Function GetSubGirderLen(ByVal colCrossGirder As Collection, ByVal obj As GraphicsBlock, _
                               ByVal girderElem As Element, ByVal poleAreaGraphys As GraphicsBlock(), ByRef crossGirderArea As Double, ByRef bottomlen As Double, ByRef isnotgirder As Boolean, ByVal countItem As String) As Double
        ' Without crossing girders the function returns 0 and leaves crossGirderArea, bottomlen
        ' and isnotgirder as the caller passed them.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then Return 0
        Dim girderObj As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, girderElem)
        If girderObj Is Nothing Then Return 0
        Dim girderClassName As String = GetComponentClassName(curEle, m_doc, "图层")
        Dim begPt As New PointDouble, endPt As New PointDouble
        ' The begin point of obj is the anchor: the girder line's distance to it sets how far the
        ' line is moved onto the column face.
        obj.GetBegEndPoint(begPt, endPt)

        Dim leadBeg1 As New PointDouble, leadEnd1 As New PointDouble
        girderObj.GetBegEndPoint(leadBeg1, leadEnd1)

        Dim xs As Double = 0
        xs = GetPtToLine(leadBeg1, leadEnd1, begPt)

        '梁中线移至柱面
        Dim CrossLine As GraphicsBlock = GetMoveObj(girderObj, CInt(xs), begPt)

        '梁中线移到柱边的截面
        Dim MoveCrossObj As GraphicsBlock = GetCrossPartObj(CrossLine, obj)

        Dim sumLen As Double = 0
        Dim girderLen As Double = 0
        Dim girderHei As Double = 0
        ' The girder's own height decides later whether a crossing counts as full-height length or
        ' as partial area.
        GetGriderHeight(m_doc, girderElem, girderHei, Nothing, m_app)

        Dim girder_Up As Integer = 0
        Dim girder_Down As Integer = 0
        ' Absolute bottom and top of this girder; note the argument order is down, then up.
        GetQFAbsoluteUDHeight(m_doc, m_app, girderElem, girder_Down, girder_Up)

        Dim up As Integer = 0
        Dim down As Integer = 0
        ' When isnotgirder comes in True, the first element is processed even if it is this girder
        ' itself; the flag is then cleared, so later matches are skipped and the caller sees False
        ' afterwards.
        For Each el As Element In colCrossGirder
            If (isnotgirder) Then
                isnotgirder = False
            ElseIf (girderElem.Id.IntegerValue = el.Id.IntegerValue) Then
                Continue For
            End If
            up = 0
            down = 0
            GetQFAbsoluteUDHeight(m_doc, m_app, el, down, up)
            Dim crossheight As Double = 0

            '2019/1/14 修订梁扣除交叉区域 
            If (IsCross(girder_Up, girder_Down, up, down, crossheight)) Then
                '判断是否是主梁交界处

                Dim crossgirderheight As Double = 0
                GetGriderHeight(m_doc, el, crossgirderheight, Nothing, m_app)

                ' The crossing girder's plan area is intersected with the moved cross-section
                ' line, so only the part of the line that it covers is measured.
                Dim areaObj As GraphicsBlock = ConstructGirderAreaObj(el)
                Dim objs() As GraphicsBlock = Nothing
                GetOverObj1Graphy(CadObj, MoveCrossObj, areaObj, objs)
                If (objs Is Nothing) Then Continue For

                Dim crosslen As Double = 0
                '累加计算面积
                For Each obb As GraphicsBlock In objs
                    ' The covered length is added first, then any part of it lying inside the
                    ' column-area graphics is taken back out.
                    crosslen = crosslen + obb.CalcLen
                    '需要减去边柱的部分，边柱需要扣除
                    If (Not poleAreaGraphys Is Nothing) Then
                        For Each layerObj As GraphicsBlock In poleAreaGraphys
                            Dim objs1() As GraphicsBlock = Nothing
                            GetOverObj1Graphy(CadObj, obb, layerObj, objs1)

                            '需要减去柱相关计算
                            If (Not objs1 Is Nothing) Then
                                For Each sumObb As GraphicsBlock In objs1
                                    crosslen = crosslen - sumObb.CalcLen
                                Next
                            End If
                        Next
                    End If
                Next
                ' A crossing that lies entirely on the column area nets to zero or less and is
                ' ignored.
                If (crosslen <= 0) Then Continue For

                '梁按照底标高统计计算
                If (crossheight >= girderHei OrElse System.Math.Abs(crossheight - girderHei) < 2 AndAlso _
                                      Not (countItem = GetMessageByID(6052) Or countItem = GetMessageByID(6174))) Then
                    sumLen = sumLen + crosslen
                Else
                    crossGirderArea = crossGirderArea + crosslen * crossheight
                    '2023/2/21 如果是大主梁底需要计算
                    If ((girder_Down > down AndAlso girder_Down < up) OrElse (Math.Abs(girder_Down - down) < 0.00001 AndAlso _
                        girderElem.Id.IntegerValue > el.Id.IntegerValue) OrElse (Math.Abs(girder_Down - up) < 0.00001)) Then '大主梁在下面直接添加，相同梁，id较大添加额外底部尺寸
                        bottomlen = bottomlen + crosslen
                    End If
                End If
            End If
        Next

        ' Only full-height crossings are returned; crossGirderArea and bottomlen accumulate onto
        ' whatever the caller passed in.
        Return sumLen
    End Function

    '工程量计算-柱侧面线与本梁的跨部分面积
    Private Function GetZQBWPoleBWGirderArea(ByVal wall As Element, ByVal poleAreaObj As GraphicsBlock, _
                                        ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection) As Double
        ' Builds a band around the wall midline clipped to the column area and gathers girders and
        ' slabs that cross it in plan and elevation. It returns the girders' length × height minus
        ' slab overlaps, but only above a threshold. Info collections hold groups of four entries:
        ' line piece, top, bottom, element id.
        Dim crossGirderArea As Double = 0
        Dim colGirderInfo As New Collection
        Dim colSlabInfo As New Collection
        Dim bottom As Integer = 0
        Dim top As Integer = 0
        ' Wall bottom and top are the elevation range that every crossing girder and slab is
        ' tested against.
        GetWallAbsoluteUDHeight(wall.Document, wall, bottom, top)

        Dim obj As GraphicsBlock
        obj = GetWallMidlineObj(wall)
        Dim thickness As Double = GetWallPlyByType(m_doc, wall)
        '旧版：需要延伸到柱中线
        '新版：取真实的柱边线

        Dim newobjs() As GraphicsBlock = Nothing
        GetOverObj1Graphy(CadObj, obj, poleAreaObj, newobjs)
        If (newobjs Is Nothing) Then Return 0

        ' Only the first piece of the midline inside the column area is used from here on.
        obj = newobjs(0)

        ' The band is built from the clipped line and half the wall thickness and serves only for
        ' the plan overlap tests below.
        Dim areaObj As GraphicsBlock = GetAreaObj(obj, thickness / 2)

        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each el As Element In colCrossGirder
                Dim up As Integer = 0
                Dim down As Integer = 0

                Dim xsfgirder As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, el)
                If Not xsfgirder Is Nothing Then
                    Dim girderXS As Double = GetGirderXS(xsfgirder, el)
                    ' With a factor of 1 the absolute heights are read directly; otherwise they
                    ' are rebuilt from the bounding box.
                    If (Math.Abs(girderXS - 1) < 0.0001) Then
                        GetQFAbsoluteUDHeight(m_doc, m_app, el, down, up)
                    Else
                        Dim box As BoundingBoxXYZ
                        Dim gTop, gBottom, gMiddle As Double
                        box = el.BoundingBox(CType(m_doc.GetElement(el.OwnerViewId), Autodesk.Revit.DB.View))
                        ' Revit reports coordinates in feet, and 304.8 converts them to
                        ' millimetres, e.g. Min.Z = 10 gives 3048.
                        gBottom = box.Min.Z * 304.8
                        gTop = box.Max.Z * 304.8

                        gMiddle = (gTop + gBottom) / 2

                        Dim girderHeight As Integer = 0
                        GetGriderHeight(m_doc, el, girderHeight, Nothing, m_app)
                        ' Example: middle 3000 and height 600 give up 3300 and down 2700. With a
                        ' wall bottom of 3000, subStance is -300 and the shift gives up 3000 and
                        ' down 2400, so the girder top lands on the wall bottom.
                        up = gMiddle + girderHeight / 2
                        down = gMiddle - girderHeight / 2

                        Dim subStance As Double = bottom - up

                        '相对于绝对，需要换成ID中记过的楼层梁底标高
                        up = up + subStance
                        down = down + subStance
                    End If
                    Dim dTag As Integer = 0

                    If (IsCross(bottom, top, up, down, dTag)) Then
                        Dim cGirderXS As Integer = 0
                        Dim cgirder_Down As Integer = 0

                        ' The fourth output of GetGriderHeight is halved here to build the
                        ' crossing girder's plan area from its line.
                        GetGriderHeight(m_doc, el, cgirder_Down, cGirderXS, m_app)

                        Dim girderAreaObj As GraphicsBlock = GetAreaObj(xsfgirder, cGirderXS / 2)
                        '存在柱边和梁边有交际才扣除截面积
                        If (Not girderAreaObj Is Nothing) AndAlso (IsOverGraphy1(areaObj, girderAreaObj)) Then
                            Dim newobjs1() As GraphicsBlock = Nothing
                            GetOverObj1Graphy(CadObj, obj, girderAreaObj, newobjs1)
                            If (Not newobjs1 Is Nothing) Then
                                Dim sumarea As Double = 0
                                ' Unit-factor girders are kept only when their top is within 300
                                ' of the wall bottom. Shifted girders already have their top moved
                                ' onto the wall bottom, so in practice they pass.
                                If Math.Abs(up - bottom) < 300 OrElse Math.Abs(girderXS - 1) > 0.0001 Then
                                    For Each newobj1 As GraphicsBlock In newobjs1
                                        sumarea = sumarea + newobj1.CalcLen
                                        colGirderInfo.Add(newobj1)
                                        colGirderInfo.Add(up)
                                        colGirderInfo.Add(down)
                                        colGirderInfo.Add(el.Id.IntegerValue)
                                    Next
                                End If

                            End If
                        End If
                    End If
                End If
            Next
        End If

        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each elem As Element In colCrossFloor
                ' Only elements whose layer class name is 楼板 are taken as slabs.
                If Not GetComponentClassName(elem, m_doc, "图层") = "楼板" Then Continue For
                Dim bottomSlab As Integer = 0
                Dim topSlab As Integer = 0

                '获取板信息
                Dim BoardXS As Double = BoardClass.GetBoardXS(elem.Document, m_app, elem, False)
                If Math.Abs(BoardXS - 1) < 0.0001 Then
                    ' The top and bottom of the slab come back in that order, matching the
                    ' variable names.
                    GetBoardAbsoluteUDHeight(m_doc, elem, topSlab, bottomSlab)
                Else
                    Dim box As BoundingBoxXYZ
                    Dim gTop, gBottom, gMiddle As Double

                    box = elem.BoundingBox(CType(m_doc.GetElement(elem.OwnerViewId), Autodesk.Revit.DB.View))
                    gBottom = box.Min.Z * 304.8
                    gTop = box.Max.Z * 304.8

                    gMiddle = (gTop + gBottom) / 2
                    Dim boardPlyThen As Double = GetBoardPlyByType(m_doc, elem)
                    topSlab = gMiddle + boardPlyThen / 2
                    bottomSlab = gMiddle - boardPlyThen / 2

                    ' As with girders, the slab is shifted so that its top equals the wall bottom.
                    Dim subStance As Double = bottom - topSlab
                    '相对于绝对，需要换成ID中记过的楼层梁底标高
                    topSlab = topSlab + subStance
                    bottomSlab = bottomSlab + subStance
                End If

                Dim dTag As Integer = 0
                If (IsCross(bottom, top, topSlab, bottomSlab, dTag)) Then
                    Dim bottomAreaObj As GraphicsBlock = GetBoardBottomAreaObj(elem)
                    If bottomAreaObj Is Nothing OrElse Not IsOverGraphy1(areaObj, bottomAreaObj) Then Continue For

                    Dim newobjs1() As GraphicsBlock = Nothing
                    GetOverObj1Graphy(CadObj, obj, bottomAreaObj, newobjs1)
                    If (Not newobjs1 Is Nothing) Then
                        Dim Lenx As Double = 0
                        For Each newobj1 As GraphicsBlock In newobjs1
                            If (colGirder Is Nothing OrElse colGirder.Count = 0) Then
                                Lenx = Lenx + newobj1.CalcLen
                            End If
                            ' Every overlapping slab piece is recorded in the same four-entry
                            ' layout as girders so both lists can be walked in step 4.
                            colSlabInfo.Add(newobj1)
                            colSlabInfo.Add(topSlab)
                            colSlabInfo.Add(bottomSlab)
                            colSlabInfo.Add(elem.Id.IntegerValue)
                        Next
                    End If
                End If
            Next
        End If

        Dim obbjs3 As Collection = Nothing
        Dim obbjs4 As Collection = Nothing
        GetOrderObjParam(obj, colGirderInfo, obbjs3)
        ' Without any ordered girder piece there is nothing to deduct from, so the result is 0
        ' even when slabs were found.
        If obbjs3 Is Nothing OrElse obbjs3.Count = 0 Then Return 0
        GetOrderObjParam(obj, colSlabInfo, obbjs4)

        Dim girderArea As Double = 0
        For i As Integer = 1 To obbjs3.Count Step 4
            ' Area of one girder piece is length × |top − bottom|, e.g. 500 × (3000 − 2400) =
            ' 300000.
            girderArea = girderArea + CType(obbjs3(i), GraphicsBlock).CalcLen * Math.Abs(obbjs3(i + 1) - obbjs3(i + 2))

            If Not obbjs4 Is Nothing AndAlso obbjs4.Count > 0 Then
                Dim lineObj As GraphicsBlock = obbjs3(i)
                Dim topSlab As Double = obbjs3(i + 1)
                Dim bottomSlab As Double = obbjs3(i + 2)
                For j As Integer = 1 To obbjs4.Count Step 4
                    Dim slabObj As GraphicsBlock = obbjs4(j)
                    Dim top1Slab As Double = obbjs4(j + 1)
                    Dim buttom1Slab As Double = obbjs4(j + 2)
                    Dim xx As Double = GetCrossPartLen(lineObj, slabObj)
                    Dim dTag As Integer = 0
                    If (IsCross(topSlab, bottomSlab, top1Slab, buttom1Slab, dTag)) Then
                        ' Where a slab's elevation range overlaps this girder piece, plan overlap
                        ' length × overlap height is subtracted so the shared volume is not
                        ' counted twice.
                        girderArea = girderArea - GetCrossPartLen(lineObj, slabObj) * dTag
                    End If
                Next
            End If
        Next
        '只要大于条件都得加内面
        If girderArea > 300000 Then
            Return girderArea
        Else
            Return 0
        End If
    End Function

    '计算叠合板钢筋砼时找梁的情况 
    Private Function GirderHeightAddBoardPly(ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, ByVal pelem As Element, ByRef girderArea As Double) As Double
        ' Slab-based overload: collects slabs that overlap the column in both elevation and plan.
        ' It computes the girder and slab band area for curEle from them and returns a height
        ' derived from those slabs.
        Dim layerObj As GraphicsBlock = Nothing
        GetComponentAreaGraphy(m_doc, m_app, pelem, layerObj)

        ' A column with no area graphic or zero area yields 0 and leaves girderArea untouched.
        If (layerObj Is Nothing OrElse layerObj.CalcArea <= 0) Then Return 0

        Dim poleFloor_Up As Integer = 0
        Dim poleFloor_Down As Integer = 0
        GetPoleAbsoluteUDHeight(m_doc, pelem, poleFloor_Up, poleFloor_Down)

        Dim X1s() As Integer = Nothing
        Dim Y1s() As Integer = Nothing
        Dim poleLen As Double = 0
        Dim poleWid As Double = 0
        Dim clsname As String = GetComponentClassName(pelem, m_doc, "图层")

        Dim bwCol As New Collection
        '获取命中楼板信息
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each el As Element In colCrossFloor
                Dim up As Integer = 0
                Dim down As Integer = 0

                GetBoardAbsoluteUDHeight(m_doc, el, up, down)

                Dim dTag As Integer = 0

                '为网格柱计算边柱按照边柱只部分钢筋砼按照板的厚度增加
                If IsCross(poleFloor_Up, poleFloor_Down, up, down, dTag) Then
                    Dim bottomAreaObj As GraphicsBlock = GetBoardBottomAreaObj(el)
                    If (Not bottomAreaObj Is Nothing) AndAlso (IsOverGraphy(bottomAreaObj, layerObj)) Then
                        ' The arrays start as Nothing and grow by one per matching slab, so X1s(k)
                        ' and Y1s(k) stay paired with the k-th slab added to bwCol. With no match
                        ' they reach GetCrossHeight as Nothing.
                        If X1s Is Nothing Then
                            ReDim X1s(0)
                            ReDim Y1s(0)
                        Else
                            ReDim Preserve X1s(X1s.Length)
                            ReDim Preserve Y1s(Y1s.Length)
                        End If
                        X1s(X1s.Length - 1) = up
                        Y1s(Y1s.Length - 1) = down
                        bwCol.Add(el)
                    End If
                End If
            Next
        End If

        ' Only slabs that passed both overlap tests are handed on; colCrossFloor itself is not.
        girderArea = GetZQBWPoleBWGirderArea(curEle, layerObj, colCrossGirder, bwCol)
        '保留单元素，如果只有一个元素，返回是最大的高度
        Return GetCrossHeight(poleFloor_Up, poleFloor_Down, X1s, Y1s)
    End Function

    '计算现浇的时候叠合板厚度额外的加进去 
    Private Function GirderHeightAddBoardPly(ByVal pelem As Element, ByVal colPoleSideLine As Collection, _
                                             ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, _
                                             ByVal girderCondition As Double, ByRef girderArea As Double, ByRef col3DCheckId As Collection) As Double
        '为了考虑板厚计算增加的面积 
        Dim layerObj As GraphicsBlock = Nothing
        ' Side-line overload: for each side line it orders the girder and board pieces by
        ' elevation and sums length × overlap height. 楼板 pieces go into a weighted height, and the
        ' other listed classes add to girderArea. Element ids are recorded in col3DCheckId.
        GetComponentAreaGraphy(m_doc, m_app, pelem, layerObj)

        ' Missing side lines or an empty column area returns 0 before girderArea or col3DCheckId
        ' are touched.
        If (colPoleSideLine Is Nothing OrElse colPoleSideLine.Count = 0) OrElse (layerObj Is Nothing OrElse layerObj.CalcArea <= 0) Then Return 0

        Dim poleFloor_Up As Integer = 0
        Dim poleFloor_Down As Integer = 0
        GetPoleAbsoluteUDHeight(m_doc, pelem, poleFloor_Up, poleFloor_Down)


        Dim layerDic As New Collection
        layerDic.Add("钢筋砼板", "钢筋砼板")
        layerDic.Add("条形基础", "条形基础")
        layerDic.Add("墙", "墙")
        layerDic.Add("筏板基础", "筏板基础")
        layerDic.Add("独立基础", "独立基础")

        Dim layerClsDic As New Collection
        layerClsDic.Add("楼板")

        '用于统计柱得信息
        Dim Area1 As Double = 0
        Dim Area2 As Double = 0


        For Each SideLine As GraphicsBlock In colPoleSideLine
            ' Area2 sums every side line's length and becomes the divisor of the weighted average.
            Area2 = Area2 + SideLine.CalcLen

            '状态是4的加入超高列表
            Dim secColFloor As Collection = Nothing

            '只有获取到层高，需要获取层高的工况三 框架梁和板
            Dim colCal1FormatObjs As Collection = GetLevelLineGraphyWithGirderAndBoard(pelem, 1, 0, SideLine, colCrossFloor, colCrossGirder, secColFloor)

            '获取有序层高列表
            Dim colCalFormatObjs As Collection = OrderAreaGraphysByElevation1(colCal1FormatObjs)

            If Not colCalFormatObjs Is Nothing Then
                For Each colObjs As Collection In colCalFormatObjs
                    If colObjs.Count = 0 Then Continue For

                    Dim ColOrderObjParam As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(SideLine, colObjs, ColOrderObjParam)
                    If Not ColOrderObjParam Is Nothing AndAlso ColOrderObjParam.Count > 0 Then
                        For Each ObjParam As OverObjClass In ColOrderObjParam
                            ' A piece with id 0 has no element behind it and is skipped.
                            If Not ObjParam.id = 0 Then
                                Dim sfcclassname As String = GetComponentClassName(m_doc.GetElement(New ElementId(ObjParam.id)), _
                                                                           m_doc, "图层")
                                Dim crossHeight As Integer = 0
                                If (IsCross(poleFloor_Up, poleFloor_Down, ObjParam.upHeight, ObjParam.downHeight, crossHeight)) Then
                                    If (sfcclassname = "楼板") Then
                                        '参与的中线长
                                        Area1 = Area1 + ObjParam.obj.CalcLen * crossHeight
                                    ElseIf (sfcclassname = "钢筋砼板" OrElse sfcclassname = "条形基础" OrElse _
                                    sfcclassname = "墙" OrElse sfcclassname = "筏板基础" OrElse sfcclassname = "独立基础") Then
                                        ' girderArea is ByRef and accumulates onto the caller's
                                        ' value rather than starting from 0.
                                        girderArea = girderArea + ObjParam.obj.CalcLen * crossHeight
                                    End If
                                    '将ID加入，避免相同绘制API处理
                                    If (Not col3DCheckId.Contains(ObjParam.id.ToString)) Then
                                        col3DCheckId.Add(ObjParam.id, ObjParam.id.ToString)
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        Next

        '柱需要叠加板厚的面积不足条件值的不考虑叠加面积
        If (girderArea <= girderCondition * 1000 * 1000) Then girderArea = 0
        ' Side lines totalling under 1 return 0, which also avoids dividing by zero.
        If (Area2 < 1) Then Return 0

        ' Length-weighted average overlap height of 楼板 pieces, e.g. a 1000-long piece overlapping
        ' 120 on side lines totalling 1000 gives 120.
        Return Area1 / Area2
    End Function

End Class
