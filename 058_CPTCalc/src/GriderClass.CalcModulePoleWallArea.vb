' Works out, for one girder element, how much of its formwork area is taken up where it meets
' supporting members, and adds those areas into the ByRef per-category totals. The girder's
' absolute bottom and top elevations are read first and may be raised by the isUltra rule. Each
' non-empty collision collection is then turned into 2D footprints with elevation ranges, and only
' members that span the girder bottom are kept in a local list, in objParam and in poleObjs. That
' local list is finally overlapped with the girder's formwork outline through
' GetOverObjWithoutRepeat, and each resulting piece is added to a total chosen by its component
' class name. The method relies on shared members PubModule.m_doc, m_app, curEle, GriderMidLine,
' width and listOutWallLineData.
Imports CadLib
Imports CptLib
Imports ElevationLib

Partial Public Class GriderClass
    Inherits BaseGraphy

#Region "计算碰撞区域和模板面积"

    ''' <summary>
    ''' 根据参数修改计算碰撞区域和支模割模工程量
    ''' 依据《标准》20160126(附件四).pdf、20160106-2.pdf（2017-4-29）
    ''' </summary>
    ''' <param name="poleObjs">碰撞区域</param>
    ''' <param name="objParam">所有碰撞构件的模板面积和判断必要数据</param>
    Private Sub CalcModulePoleWallArea(ByVal elem As Autodesk.Revit.DB.Element,
                                       ByVal isDedParallel1 As Boolean,
                                       ByVal isDedParallel2 As Boolean,
                                       ByVal isDedParallel3 As Boolean,
                                       ByVal isDedUnparallel As Boolean,
                                       ByVal colCrossYZL As Collection,
                                       ByVal colCrossKQZ As Collection,
                                       ByVal colCrossWall As Collection,
                                       ByVal isUltra As Boolean,
                                       ByVal CGCondition As Double,
                                       ByVal girderZCDHeight As Double,
                                       ByRef poleObjs() As GraphicsBlock,
                                       ByRef yzlArea As Double,
                                       ByRef poleArea As Double,
                                       ByRef wallArea As Double,
                                       ByRef objParam As Collection,
                                       ByRef col3DCheckId As Collection,
                                       ByRef yzqarea As Double,
                                       ByVal colCrossYZQ As Collection,
                                       ByRef yzbArea As Double,
                                       ByVal colCrossYZB As Collection,
                                       ByRef yzneqArea As Double,
                                       ByRef yzzArea As Double,
                                       ByVal colCrossYZZ As Collection)
        ' objParam is shared with the caller and collects every candidate from every call, so it
        ' is created here only when the caller passes none.
        If objParam Is Nothing Then
            objParam = New Collection
        End If
        ' When all six collision collections are Nothing or empty, nothing is read or added and
        ' the ByRef totals keep their incoming values.
        If (IsNothing(colCrossKQZ) OrElse colCrossKQZ.Count = 0) AndAlso (IsNothing(colCrossWall) OrElse colCrossWall.Count = 0) AndAlso _
            (IsNothing(colCrossYZL) OrElse colCrossYZL.Count = 0) _
            AndAlso (IsNothing(colCrossYZQ) OrElse colCrossYZQ.Count = 0) _
            AndAlso (IsNothing(colCrossYZB) OrElse colCrossYZB.Count = 0) AndAlso (IsNothing(colCrossYZZ) OrElse colCrossYZZ.Count = 0) Then Exit Sub

        ' Both elevations are absolute values in millimetres, held as integers so they can be
        ' compared directly with the member ranges below.
        Dim girderUpHeight As Integer = 0
        Dim girderDownHeight As Integer = 0

        ' The output order is bottom first, then top, which is the reverse of the up/down order
        ' used by GetPoleAbsoluteUDHeight.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, elem, girderDownHeight, girderUpHeight)

        ''说明是抗震的柱，则cancelHeight为结构柱的结构顶标高,生成麻烦点，这里我们算计主梁在复核柱顶标高以做上碰撞区域处理
        If isUltra Then
            ' With threshold = girderZCDHeight + CGCondition, for example 3000 + 50 = 3050: a
            ' girder spanning 2800–3000 lies wholly below it and is skipped, while a girder
            ' spanning 2800–3400 keeps going with its bottom raised to 3050.
            If girderUpHeight <= girderZCDHeight + CGCondition Then
                Exit Sub
            ElseIf girderDownHeight < girderZCDHeight + CGCondition Then
                ' Assigning the Double sum to an Integer rounds it, and every later spanning test
                ' uses this raised bottom.
                girderDownHeight = girderZCDHeight + CGCondition
            End If
        End If
        Dim dvalue As Double = 0
        Dim dArea As Double = 0
        ' dvalue is used only to cap the overlap height measured for the KQZ members; dArea is
        ' filled but not read in this method.
        MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, elem, dvalue, dArea, PubModule.m_app) '获取当前梁渲染上高

        ' This outline is what every collected footprint is overlapped with at the end, so the
        ' deducted area is limited to the girder's own formwork.
        Dim girderModuleObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elem)  '获取梁的模板面积


        Dim tempColl As Collection
        Dim exceptionColl As New Collection

        '计算梁碰撞区域 始

        tempColl = New Collection()


        '单只有两边能够扣除（处理剪力墙）
        '需要获取梁的中线是否与剪力墙中线相交

        '计算扣减已知梁与未知柱的 碰撞区域 模板面积 
        If Not IsNothing(colCrossYZZ) AndAlso colCrossYZZ.Count > 0 Then
            ' The YZZ, YZL, YZB and two YZQ loops share one pattern: get a solid, read its Z
            ' range, keep it only if it overlaps the girder vertically and spans the girder
            ' bottom, then store its lowest bottom face as the footprint.
            For Each ele As Autodesk.Revit.DB.Element In colCrossYZZ
                Dim zhuSolid As Autodesk.Revit.DB.Solid = GetYZZSolid(ele)
                If IsNothing(zhuSolid) = False Then

                    Dim bbox As Autodesk.Revit.DB.BoundingBoxXYZ = zhuSolid.GetBoundingBox
                    ' The bounding box Z is in feet relative to the box transform, so the origin Z
                    ' is added and the sum multiplied by 304.8 to give absolute millimetres.
                    Dim maxHeight As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8 '割模高度
                    Dim minHeight As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8

                    ' This first check removes members whose height range does not overlap the
                    ' girder at all, before the bottom face is extracted.
                    If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, maxHeight, minHeight) Then
                        Dim bottomObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(zhuSolid)

                        If IsNothing(bottomObj) = False Then
                            ' The member must span the girder bottom: a column from 0 to 3000 with
                            ' the girder bottom at 2500 is kept, while one from 2600 to 3500 is
                            ' dropped even though it overlaps the girder.
                            If minHeight <= girderDownHeight AndAlso maxHeight >= girderDownHeight Then '相交处理
                                Dim objParam_ As OverObjClass = New OverObjClass()
                                objParam_.obj = bottomObj
                                objParam_.upHeight = maxHeight
                                objParam_.downHeight = minHeight

                                objParam_.id = ele.Id.IntegerValue
                                ' Priority 1 marks these solid-based footprints; KQZ members use 5
                                ' and walls use 6.
                                objParam_.priority = 1

                                tempColl.Add(objParam_)
                                ' Each kept entry goes to two places: tempColl, which is limited
                                ' to this girder and used for the final areas, and objParam, which
                                ' the caller keeps across calls.
                                objParam.Add(objParam_)

                                If IsNothing(poleObjs) Then
                                    ReDim poleObjs(0)
                                Else
                                    ' The array grows by one slot for each kept footprint while
                                    ' keeping earlier ones, so poleObjs always ends with the
                                    ' latest footprint.
                                    ReDim Preserve poleObjs(poleObjs.Length)
                                End If
                                poleObjs(poleObjs.Length - 1) = bottomObj
                            End If
                        End If
                    End If

                End If
            Next
        End If

        ' Same filtering as the YZZ loop, with the solid taken from GetYZLSolid.
        If IsNothing(colCrossYZL) = False AndAlso colCrossYZL.Count > 0 Then
            For Each ele As Autodesk.Revit.DB.Element In colCrossYZL
                Dim zhuSolid As Autodesk.Revit.DB.Solid = GetYZLSolid(ele) '扣减无柱帽的柱时，碰撞区域与模板面积一致，后续考虑碰撞区域与模板面积不一致的情况
                If IsNothing(zhuSolid) = False Then

                    Dim bbox As Autodesk.Revit.DB.BoundingBoxXYZ = zhuSolid.GetBoundingBox
                    Dim maxHeight As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8 '割模高度
                    Dim minHeight As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8

                    If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, maxHeight, minHeight) Then
                        Dim bottomObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(zhuSolid)

                        If IsNothing(bottomObj) = False Then
                            If (minHeight <= girderDownHeight) AndAlso (maxHeight >= girderDownHeight) Then '相交处理
                                Dim objParam_ As OverObjClass = New OverObjClass()
                                objParam_.obj = bottomObj
                                objParam_.upHeight = maxHeight
                                objParam_.downHeight = minHeight

                                objParam_.id = ele.Id.IntegerValue
                                objParam_.priority = 1
                                tempColl.Add(objParam_)
                                objParam.Add(objParam_)

                                If IsNothing(poleObjs) Then
                                    ReDim poleObjs(0)
                                Else
                                    ReDim Preserve poleObjs(poleObjs.Length)
                                End If
                                poleObjs(poleObjs.Length - 1) = bottomObj
                            End If
                        End If
                    End If

                End If

            Next
        End If


        ' Same filtering, with the solid taken from GetYZBSolid.
        If IsNothing(colCrossYZB) = False AndAlso colCrossYZB.Count > 0 Then
            For Each ele As Autodesk.Revit.DB.Element In colCrossYZB
                Dim zhuSolid As Autodesk.Revit.DB.Solid = GetYZBSolid(ele) '扣减无柱帽的柱时，碰撞区域与模板面积一致，后续考虑碰撞区域与模板面积不一致的情况
                If IsNothing(zhuSolid) = False Then

                    Dim bbox As Autodesk.Revit.DB.BoundingBoxXYZ = zhuSolid.GetBoundingBox
                    Dim maxHeight As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8 '割模高度
                    Dim minHeight As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8

                    If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, maxHeight, minHeight) Then
                        Dim bottomObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(zhuSolid)

                        If IsNothing(bottomObj) = False Then
                            If (minHeight <= girderDownHeight) AndAlso (maxHeight >= girderDownHeight) Then '相交处理
                                Dim objParam_ As OverObjClass = New OverObjClass()
                                objParam_.obj = bottomObj
                                objParam_.upHeight = maxHeight
                                objParam_.downHeight = minHeight

                                objParam_.id = ele.Id.IntegerValue
                                objParam_.priority = 1
                                tempColl.Add(objParam_)
                                objParam.Add(objParam_)

                                If IsNothing(poleObjs) Then
                                    ReDim poleObjs(0)
                                Else
                                    ReDim Preserve poleObjs(poleObjs.Length)
                                End If
                                poleObjs(poleObjs.Length - 1) = bottomObj
                            End If
                        End If
                    End If

                End If

            Next
        End If
        '计算已知梁与未知柱的 碰撞区域 模板面积结束
        If IsNothing(colCrossYZQ) = False AndAlso colCrossYZQ.Count > 0 Then
            ' First of two passes over colCrossYZQ; this one uses GetYZQSolid.
            For Each ele As Autodesk.Revit.DB.Element In colCrossYZQ
                Dim zhuSolid As Autodesk.Revit.DB.Solid = GetYZQSolid(ele) '扣减无柱帽的柱时，碰撞区域与模板面积一致，后续考虑碰撞区域与模板面积不一致的情况
                If IsNothing(zhuSolid) = False Then

                    Dim bbox As Autodesk.Revit.DB.BoundingBoxXYZ = zhuSolid.GetBoundingBox
                    Dim maxHeight As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8 '割模高度
                    Dim minHeight As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8

                    If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, maxHeight, minHeight) Then
                        Dim bottomObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(zhuSolid)

                        If IsNothing(bottomObj) = False Then
                            If (minHeight <= girderDownHeight) AndAlso (maxHeight >= girderDownHeight) Then '相交处理
                                Dim objParam_ As OverObjClass = New OverObjClass()
                                objParam_.obj = bottomObj
                                objParam_.upHeight = maxHeight
                                objParam_.downHeight = minHeight

                                objParam_.id = ele.Id.IntegerValue
                                objParam_.priority = 1
                                tempColl.Add(objParam_)
                                objParam.Add(objParam_)

                                If IsNothing(poleObjs) Then
                                    ReDim poleObjs(0)
                                Else
                                    ReDim Preserve poleObjs(poleObjs.Length)
                                End If
                                poleObjs(poleObjs.Length - 1) = bottomObj
                            End If
                        End If
                    End If

                End If
            Next
        End If
        '计算柱碰撞区域与模板结束


        '计算已知梁与未知柱的 碰撞区域 模板面积
        If IsNothing(colCrossYZQ) = False AndAlso colCrossYZQ.Count > 0 Then
            ' Second pass over the same colCrossYZQ members, this time with the solid from
            ' GetYZQBWSolid, so one member can add two footprints.
            For Each ele As Autodesk.Revit.DB.Element In colCrossYZQ
                Dim zhuSolid As Autodesk.Revit.DB.Solid = GetYZQBWSolid(ele) '扣减方式 切切不保底不碰墙 柱帽
                If IsNothing(zhuSolid) = False Then

                    Dim bbox As Autodesk.Revit.DB.BoundingBoxXYZ = zhuSolid.GetBoundingBox
                    Dim maxHeight As Integer = (bbox.Max.Z + bbox.Transform.Origin.Z) * 304.8 '割模高度
                    Dim minHeight As Integer = (bbox.Min.Z + bbox.Transform.Origin.Z) * 304.8

                    If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, maxHeight, minHeight) Then
                        Dim bottomObj As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(zhuSolid)

                        If IsNothing(bottomObj) = False Then
                            If (minHeight <= girderDownHeight) AndAlso (maxHeight >= girderDownHeight) Then '相交处理
                                Dim objParam_ As OverObjClass = New OverObjClass()
                                objParam_.obj = bottomObj
                                objParam_.upHeight = maxHeight
                                objParam_.downHeight = minHeight

                                objParam_.id = ele.Id.IntegerValue
                                objParam_.priority = 1
                                tempColl.Add(objParam_)
                                objParam.Add(objParam_)

                                If IsNothing(poleObjs) Then
                                    ReDim poleObjs(0)
                                Else
                                    ReDim Preserve poleObjs(poleObjs.Length)
                                End If
                                poleObjs(poleObjs.Length - 1) = bottomObj
                            End If
                        End If
                    End If

                End If
            Next
        End If
        '计算已知梁与未知柱的 碰撞区域 模板面积

        '计算构造柱的碰撞区域，并存储到对象数组中
        If IsNothing(colCrossKQZ) = False AndAlso colCrossKQZ.Count > 0 Then
            ' KQZ members get their elevations from element data and their footprint from
            ' GetComponentAreaGraphy, not from a solid's bounding box.
            For Each ele As Autodesk.Revit.DB.Element In colCrossKQZ

                Dim upHeightValue As Integer = 0
                Dim downHeightValue As Integer = 0

                ' The output order here is up, then down, the reverse of the girder call above.
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, ele, upHeightValue, downHeightValue)


                Dim baoHuRegion As Double = 0
                ' This five-argument overload also returns an overlap height in baoHuRegion, which
                ' is then capped at the girder height dvalue.
                If BaseGraphy.IsCross(upHeightValue, downHeightValue, girderUpHeight, girderDownHeight, baoHuRegion) Then
                    If baoHuRegion > dvalue Then baoHuRegion = dvalue

                    Dim poleArea_ As CadLib.GraphicsBlock = Nothing
                    MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, ele, poleArea_)

                    If IsNothing(poleArea_) = False Then
                        ' This is the same spanning rule used for the solids: the member's range
                        ' must include the girder bottom elevation.
                        If (downHeightValue <= girderDownHeight) AndAlso (upHeightValue >= girderDownHeight) Then '相交处理
                            Dim objParam_ As OverObjClass = New OverObjClass()
                            objParam_.obj = poleArea_
                            objParam_.id = ele.Id.IntegerValue
                            objParam_.upHeight = upHeightValue
                            objParam_.downHeight = downHeightValue
                            ' Priority 5 separates these entries from the priority-1 solids and
                            ' the priority-6 walls when objParam is processed later.
                            objParam_.priority = 5 '基层的碰撞区域扣减时，需要保睡SQZ

                            tempColl.Add(objParam_)
                            objParam.Add(objParam_)
                            If IsNothing(poleObjs) Then
                                ReDim poleObjs(0)
                            Else
                                ReDim Preserve poleObjs(poleObjs.Length)
                            End If
                            poleObjs(poleObjs.Length - 1) = poleArea_
                        End If
                    End If
                End If

            Next
        End If
        ' judge is created once and reused to test each wall that touches a colliding wall.
        Dim judge As New Judgement
        '计算已知梁与未知剪力墙的 碰撞区域模板面积
        If IsNothing(colCrossWall) = False AndAlso colCrossWall.Count > 0 Then
            For Each ele As Autodesk.Revit.DB.Element In colCrossWall
                ' Only Wall instances are handled; any other element in colCrossWall is ignored.
                If TypeOf ele Is Autodesk.Revit.DB.Wall Then
                    Dim upHeightValue As Integer = 0
                    Dim downHeightValue As Integer = 0


                    ' These heights come from the wall's own Document, while the intersection and
                    ' type lookups below use PubModule.m_doc.
                    MemoryProperDataClass.GetWallAbsoluteUDHeight(ele.Document, ele, upHeightValue, downHeightValue)
                    If BaseGraphy.IsCross(girderUpHeight, girderDownHeight, upHeightValue, downHeightValue) Then
                        Dim wallObj As GraphicsBlock = BaseGraphy.GetWallMidlineObj(ele)
                        Dim extendWalls As Collection = New Collection
                        Dim eleList As List(Of Autodesk.Revit.DB.Element) = Nothing
                        ' In single- or some-component calculation, only walls that intersect
                        ' directly are found, with no expansion; otherwise every element
                        ' intersecting the wall's box is searched.
                        If PubModule.IsSingleComponentCalc OrElse PubModule.IsSomeComponentCalc Then
                            eleList = Intersect.GetIntersectElementWithoutExpend(PubModule.m_doc, ele, GetType(Autodesk.Revit.DB.Wall), Autodesk.Revit.DB.BuiltInCategory.OST_Walls)
                        Else
                            eleList = Intersect.GetAllIntersectElemInBox(ele.Document, ele, False, False, False)
                        End If



                        If IsNothing(eleList) = False Then
                            For Each elem1 As Autodesk.Revit.DB.Element In eleList
                                ' Walls that pass IsTWall are collected so GetExtendWallLocation
                                ' can lengthen the midline up to them.
                                If judge.IsTWall(PubModule.m_doc, elem1) Then
                                    extendWalls.Add(elem1)
                                End If
                            Next
                        End If
                        ' The midline may be replaced by its extended form, and a Nothing result
                        ' skips this wall.
                        wallObj = GetExtendWallLocation(wallObj, ele, extendWalls)
                        If IsNothing(wallObj) = False Then

                            ' Offsetting the midline by half the thickness on each side gives a
                            ' band as wide as the wall, and that band is used as its footprint.
                            Dim plyDis As Double = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, ele)
                            Dim areaObj As GraphicsBlock = BaseGraphy.GetAreaObj(wallObj, plyDis / 2)

                            If IsNothing(areaObj) = False Then

                                Dim wallRecs() As GraphicsBlock = Nothing
                                ' Parallel walls are kept when isDedParallel1, isDedParallel2 or
                                ' isDedParallel3 is set and skipped otherwise; non-parallel walls
                                ' are kept only when isDedUnparallel is set.
                                If GraphicsMathLib.LayerObjectClass.IsParallelObj(GriderMidLine, wallObj) Then
                                    '平行
                                    If isDedParallel1 = False Then
                                        If isDedParallel2 Then
                                            Dim wallPly As Integer = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, ele)

                                            If BaseGraphy.IsAnGirder(wallObj, wallPly, GriderMidLine, width) Then
                                            Else
                                            End If
                                        ElseIf isDedParallel3 Then
                                            ' Only when the wall's class name matches the table
                                            ' entry that is later added to wallArea are its outer
                                            ' wall curves from listOutWallLineData turned into
                                            ' polylines and arcs in wallRecs.
                                            If ElevationLib.MemoryProperDataClass.GetComponentClassName(ele, PubModule.m_doc, StringTable.Decoder.GetString(4326)) = StringTable.Decoder.GetString(4478) Then
                                                For Each curveData As ComponentLib.CustomCurveData In PubModule.listOutWallLineData
                                                    If curveData.HostElemId.IntegerValue = ele.Id.IntegerValue Then
                                                        If TypeOf curveData.Curve Is Autodesk.Revit.DB.Line Then
                                                            Dim line As Autodesk.Revit.DB.Line = curveData.Curve
                                                            Dim startAndEndPoints(1) As CadLib.PointDouble
                                                            ' Endpoints are converted from Revit feet to
                                                            ' millimetres, and only X and Y are kept because the
                                                            ' footprints are 2D.
                                                            startAndEndPoints(0).X = GraphicsMathLib.Unit.CovertToMilliMeters(line.GetEndPoint(0).X)
                                                            startAndEndPoints(0).Y = GraphicsMathLib.Unit.CovertToMilliMeters(line.GetEndPoint(0).Y)
                                                            startAndEndPoints(1).X = GraphicsMathLib.Unit.CovertToMilliMeters(line.GetEndPoint(1).X)
                                                            startAndEndPoints(1).Y = GraphicsMathLib.Unit.CovertToMilliMeters(line.GetEndPoint(1).Y)
                                                            If IsNothing(wallRecs) Then
                                                                ReDim wallRecs(0)
                                                            Else
                                                                ReDim Preserve wallRecs(wallRecs.Length)
                                                            End If
                                                            wallRecs(wallRecs.Length - 1) = CType(GraphicsMathLib.LayerObjectClass.ConstructGraphy(startAndEndPoints(0), startAndEndPoints(1)), CadLib.PolyLineBlock)
                                                        ElseIf TypeOf curveData.Curve Is Autodesk.Revit.DB.Arc Then
                                                            Dim arc As Autodesk.Revit.DB.Arc = curveData.Curve
                                                            Dim arcObj As New CadLib.ArcBlock
                                                            Dim position As CadLib.PointDouble
                                                            position.X = GraphicsMathLib.Unit.CovertToMilliMeters(arc.Center.X)
                                                            position.Y = GraphicsMathLib.Unit.CovertToMilliMeters(arc.Center.Y)
                                                            Dim radius As Double = GraphicsMathLib.Unit.CovertToMilliMeters(arc.Radius)
                                                            Dim stAngle As Double = 0.0
                                                            Dim edAngle As Double = 0.0
                                                            ' TransAngle fills the start and end angles of the
                                                            ' arc so an ArcBlock can be built with the converted
                                                            ' centre and radius.
                                                            CalcTransform.TransAngle(arc, stAngle, edAngle)
                                                            If IsNothing(wallRecs) Then
                                                                ReDim wallRecs(0)
                                                            Else
                                                                ReDim Preserve wallRecs(wallRecs.Length)
                                                            End If
                                                            wallRecs(wallRecs.Length - 1) = CType(GraphicsMathLib.LayerObjectClass.ConstructGraphy1(position, radius, stAngle, edAngle), CadLib.ArcBlock)
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Else
                                            ' This skips to the next wall, so a parallel wall with
                                            ' no deduction flag set is never recorded.
                                            Continue For
                                        End If
                                    Else
                                        '不扣墙面积，直接插入矩形碰撞区域
                                    End If
                                Else
                                    If isDedUnparallel Then
                                    Else
                                        ' This skips to the next wall, so a non-parallel wall is
                                        ' recorded only when isDedUnparallel is set.
                                        Continue For
                                    End If


                                End If
                                ' A wall that reaches this point always goes into objParam, even
                                ' when it does not span the girder bottom.
                                Dim objParam_ As OverObjClass = New OverObjClass()
                                objParam_.obj = areaObj
                                objParam_.id = ele.Id.IntegerValue
                                objParam_.upHeight = upHeightValue
                                objParam_.downHeight = downHeightValue
                                objParam_.priority = 6 '基层的碰撞区域扣减时，需要保睡SQZ

                                objParam.Add(objParam_)
                                ' Only walls whose range includes the girder bottom are added to
                                ' tempColl and poleObjs, and so only these can count toward the
                                ' areas below.
                                If downHeightValue <= girderDownHeight AndAlso upHeightValue >= girderDownHeight Then
                                    tempColl.Add(objParam_)
                                    '模板面积部分存在疑虑
                                    If IsNothing(poleObjs) Then
                                        ReDim poleObjs(0)
                                    Else
                                        ReDim Preserve poleObjs(poleObjs.Length)
                                    End If
                                    poleObjs(poleObjs.Length - 1) = areaObj
                                End If

                            End If
                        End If
                    End If
                End If
            Next
        End If
        '计算已知梁与未知剪力墙的碰撞区域模板面积
        If Not tempColl.Count > 0 Then
            ' If no member was kept for this girder, the totals and col3DCheckId are left
            ' unchanged, although objParam may already have grown.
            Exit Sub
        End If

        ' The girder itself is wrapped the same way as the members, with curEle's id and the
        ' possibly raised bottom, so it can be overlapped with tempColl.
        Dim objParam1 As New OverObjClass
        objParam1.obj = girderModuleObj
        objParam1.id = curEle.Id.IntegerValue
        objParam1.upHeight = girderUpHeight
        objParam1.downHeight = girderDownHeight

        Dim result As Collection = Nothing
        ' The result collection comes from GetOverObjWithoutRepeat; each entry holds an overlap
        ' object, an id and the elevations that the loop reads.
        GetOverObjWithoutRepeat(objParam1, tempColl, result)
        If IsNothing(result) = False AndAlso result.Count > 0 Then
            Dim maxLength As Integer = result.Count
            Dim tempObjParam1 As OverObjClass
            ' Collection indices start at 1, so the loop runs from 1 to Count.
            For i As Integer = 1 To maxLength
                tempObjParam1 = result(i)
                ' The element is looked up again by its stored integer id so its class name can
                ' pick which total receives the area.
                Dim classname As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New Autodesk.Revit.DB.ElementId(tempObjParam1.id)), PubModule.m_doc, StringTable.Decoder.GetString(4326))

                '由于梁底与梁底的碰撞区域问题需要单独考虑的问题 梁支座上只有上表面与下表面相等与其相碰2016.10.20
                ''标准判断
                If girderDownHeight > tempObjParam1.downHeight AndAlso girderDownHeight < tempObjParam1.upHeight OrElse
                   (Math.Abs(girderDownHeight - tempObjParam1.downHeight) < 0.00001 OrElse Math.Abs(girderDownHeight - tempObjParam1.upHeight) < 0.00001) Then
                    '获取支座上方 上下表面与梁相碰的构件、
                    If classname = StringTable.Decoder.GetString(6850) OrElse _
                        classname = StringTable.Decoder.GetString(3334) OrElse classname = StringTable.Decoder.GetString(6860) OrElse classname = StringTable.Decoder.GetString(6868) OrElse classname = StringTable.Decoder.GetString(2254) _
                        OrElse classname = StringTable.Decoder.GetString(2186) Then
                        ' Every total is added to and never reset, so the caller has to set them
                        ' to zero before the first call if each girder's values should be kept
                        ' apart.
                        poleArea += tempObjParam1.obj.CalcArea
                    ElseIf classname = StringTable.Decoder.GetString(4478) OrElse classname = StringTable.Decoder.GetString(4468) Then '处理墙的碰撞面积 
                        wallArea += tempObjParam1.obj.CalcArea
                    ElseIf classname = StringTable.Decoder.GetString(11722) Then '异形柱
                        yzlArea += tempObjParam1.obj.CalcArea()
                    ElseIf classname = StringTable.Decoder.GetString(11732) OrElse classname = StringTable.Decoder.GetString(11744) Then
                        yzqarea += tempObjParam1.obj.CalcArea()
                    ElseIf classname = StringTable.Decoder.GetString(11756) Then
                        yzneqArea += tempObjParam1.obj.CalcArea()
                    ElseIf classname = StringTable.Decoder.GetString(11688) Then
                        yzbArea += tempObjParam1.obj.CalcArea()
                    ElseIf classname = StringTable.Decoder.GetString(11712) Then
                        yzzArea += tempObjParam1.obj.CalcArea()
                    End If
                    ' Ids are stored with their string form as the key, and the Contains check
                    ' stops duplicates, which would otherwise make Collection.Add throw.
                    If Not col3DCheckId.Contains(tempObjParam1.id.ToString()) Then
                        col3DCheckId.Add(tempObjParam1.id, tempObjParam1.id.ToString())
                    End If
                End If
            Next
        End If
    End Sub
#End Region
End Class
