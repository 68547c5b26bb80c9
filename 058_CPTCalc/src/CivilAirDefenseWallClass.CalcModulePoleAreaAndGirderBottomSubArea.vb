' Works out, for one girder of the current element, the areas on it that other components cover
' and which of its end faces stay exposed. CalcModulePoleArea measures where columns and equipment
' meet the girder's two sides. GetGirderBottomSubArea measures where floors, parallel girders and
' strips meet its bottom. GetNeedCalcDTLines decides which end lines remain. All three read the
' class's shared m_doc, m_app and curEle. The area methods add into ByRef totals without resetting
' them, so the caller must zero them first. They also record every contributing element id in
' col3DCheckId.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GraphicsMathLib
Imports CadLib
Imports CptLib
Imports ComponentProper
Imports ElevationLib

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy

    '计算防护墙上的模块面积
    Private Function CalcModulePoleArea(girderinfo As GirderCalcInfo, colCrossKQZ As Collection, colCrossLFQPole As Collection, isUltra As Boolean, CGCondition As Double, girderZCDHeight As Double, ByRef poleArea3 As Double, ByRef poleArea4 As Double,
                                        ByRef col3DCheckId As Collection) As Double
        ' Only the total contact on the two side faces is returned. poleArea3 and poleArea4 also
        ' receive that contact plus the footprint overlaps found at the end of the method, with
        ' poleArea4 able to count some of them twice.
        Dim poleArea As Double = 0
        ' With neither columns nor equipment there is nothing to measure, so the result is 0 and
        ' the ByRef totals are left untouched.
        If (colCrossKQZ Is Nothing OrElse colCrossKQZ.Count = 0) AndAlso (colCrossLFQPole Is Nothing OrElse colCrossLFQPole.Count = 0) Then Return 0
        Dim upHeight As Integer = girderinfo.upHeight
        Dim downHeight As Integer = girderinfo.downHeight
        '如果是超强抗核，那么算量高度为梁的底部往下1道墙高
        If isUltra Then
            ' Worked example: girderZCDHeight 3000 and CGCondition 200 give a new lower bound of
            ' 3200. A girder whose top is at or below 3200 has no height left to measure, so it
            ' contributes nothing.
            If upHeight <= girderZCDHeight + CGCondition Then Return 0
            downHeight = girderZCDHeight + CGCondition
        End If
        ' The girder's height caps each contact height below. The side lines in sideLine are the
        ' two faces whose lengths get multiplied by that height.
        Dim width As Double = girderinfo.height
        Dim girderWidth As Double = girderinfo.width
        Dim areaObj As GraphicsBlock = girderinfo.areaObj
        Dim objSides As GraphicsBlock() = girderinfo.sideLine
        ' Both side faces are required, because each contact is measured separately against side1
        ' and side2.
        If objSides Is Nothing OrElse objSides.Count < 2 Then Return 0
        Dim side1 As GraphicsBlock = objSides(0)
        Dim side2 As GraphicsBlock = objSides(1)

        '可能有孔的物体会跟侧面相交的结果集,其中一个物体可能对应两个GraphicsBlock,例如槽钢
        Dim col As New Collection
        Dim sideObjs As GraphicsBlock() = Nothing
        ' Collects each column's and equipment's footprint with its vertical range. The
        ' girder-footprint overlap step after both loops needs these.
        Dim colCrossKQZPolarWidth As New Collection '记录柱子宽度
        If (Not colCrossKQZ Is Nothing) AndAlso colCrossKQZ.Count > 0 Then
            For Each objEle As Element In colCrossKQZ
                Dim upH As Integer = 0
                Dim downH As Integer = 0
                '判断柱子和是否高于梁
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, objEle, upH, downH)
                Dim crossH As Double = 0
                ' IsCross returns the vertical overlap between the component and the girder range
                ' in crossH. Components that don't overlap vertically are skipped entirely, so
                ' they never reach the footprint list.
                If Not IsCross(upH, downH, upHeight, downHeight, crossH) Then Continue For
                ' Worked example: a column overlapping 900 of a girder 600 high counts only 600,
                ' since the side face is no taller than the girder.
                If crossH > width Then crossH = width
                Dim areaGraphy As GraphicsBlock = Nothing
                '拿到柱子的面积
                MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, objEle, areaGraphy)
                If areaGraphy Is Nothing Then Continue For
                '拿到柱子的面积跟墙相交部分(可能有一个元素对应多个GraphicsBlock)
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, side1, areaGraphy, sideObjs)
                '计算总长度
                Dim width1 As Double = 0
                If Not sideObjs Is Nothing Then
                    For Each graphyObj In sideObjs
                        width1 += graphyObj.CalcLen
                    Next
                    ' Worked example: pieces of 200 and 150 along side1 with crossH 600 add 350 ×
                    ' 600 = 210000 to all three totals.
                    poleArea += width1 * crossH
                    poleArea3 += width1 * crossH
                    poleArea4 += width1 * crossH
                    ' VB's Collection.Add throws when the key already exists. Checking the string
                    ' key first lets the same id arrive from both sides, or from several girders,
                    ' safely.
                    If Not col3DCheckId.Contains(objEle.Id.IntegerValue.ToString()) Then
                        col3DCheckId.Add(objEle.Id.IntegerValue, objEle.Id.IntegerValue.ToString())
                    End If
                End If
                '拿到柱子的面积跟墙相交部分(可能有一个元素对应多个GraphicsBlock)
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, side2, areaGraphy, sideObjs)
                '计算总长度
                Dim width2 As Double = 0
                If Not sideObjs Is Nothing Then
                    For Each graphyObj In sideObjs
                        width2 += graphyObj.CalcLen
                    Next
                    poleArea += width2 * crossH
                    poleArea3 += width2 * crossH
                    poleArea4 += width2 * crossH
                    If Not col3DCheckId.Contains(objEle.Id.IntegerValue.ToString()) Then
                        col3DCheckId.Add(objEle.Id.IntegerValue, objEle.Id.IntegerValue.ToString())
                    End If
                End If
                ' Only columns that overlap vertically and have a footprint get here. Their
                ' entries are still added even if neither side produced a contact piece.
                Dim optClass As New OverObjClass
                optClass.obj = areaGraphy
                optClass.id = objEle.Id.IntegerValue
                optClass.upHeight = upH
                optClass.downHeight = downH
                optClass.priority = 1
                colCrossKQZPolarWidth.Add(optClass)
            Next

        End If

        '处理设备
        If Not colCrossLFQPole Is Nothing AndAlso colCrossLFQPole.Count > 0 Then
            ' Equipment entries already carry their heights and footprint, so no document lookups
            ' are needed. Unlike columns, their ids are not recorded in col3DCheckId at this step.
            For Each poleCalcInfo As PoleCalcInfo In colCrossLFQPole
                Dim upH As Integer = poleCalcInfo.upHeight
                Dim downH As Integer = poleCalcInfo.downHeight
                Dim crossH As Double = 0
                If Not IsCross(upH, downH, upHeight, downHeight, crossH) Then Continue For
                If crossH > width Then crossH = width
                '拿到设备的面积
                Dim areaGraphy As GraphicsBlock = poleCalcInfo.areaObj
                If areaGraphy Is Nothing Then Continue For
                '拿到设备的面积跟墙相交部分(可能有一个元素对应多个GraphicsBlock)
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, side1, areaGraphy, sideObjs)
                '计算总长度
                Dim width1 As Double = 0
                If Not sideObjs Is Nothing Then
                    For Each graphyObj In sideObjs
                        width1 += graphyObj.CalcLen
                    Next
                    poleArea += width1 * crossH
                    poleArea3 += width1 * crossH
                    poleArea4 += width1 * crossH
                End If
                '拿到设备的面积跟墙相交部分(可能有一个元素对应多个GraphicsBlock)
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, side2, areaGraphy, sideObjs)
                '计算总长度
                Dim width2 As Double = 0
                If Not sideObjs Is Nothing Then
                    For Each graphyObj In sideObjs
                        width2 += graphyObj.CalcLen
                    Next
                    poleArea += width2 * crossH
                    poleArea3 += width2 * crossH
                    poleArea4 += width2 * crossH
                End If

                Dim optClass As New OverObjClass
                optClass.obj = areaGraphy
                ' The equipment entry is tagged with curEle's id rather than with an id of its
                ' own.
                optClass.id = curEle.Id.IntegerValue
                optClass.upHeight = upH
                optClass.downHeight = downH
                optClass.priority = 1
                colCrossKQZPolarWidth.Add(optClass)
            Next
        End If
        ' Once at least one component footprint exists, the girder footprint is compared against
        ' the collected footprints. The overlaps that GetOverObjs returns add area on top of the
        ' side-face contact.
        If colCrossKQZPolarWidth.Count > 0 Then
            Dim optClass As New OverObjClass
            optClass.obj = areaObj
            optClass.id = curEle.Id.IntegerValue
            optClass.upHeight = upHeight
            optClass.downHeight = downHeight
            Dim arrOver As Collection = Nothing
            GetOverObjs(optClass, colCrossKQZPolarWidth, arrOver)
            If Not arrOver Is Nothing AndAlso arrOver.Count > 0 Then
                For i As Integer = 1 To arrOver.Count
                    Dim obj As OverObjClass = arrOver(i)
                    ' Every overlap piece adds its area once to poleArea3, whatever its height.
                    poleArea3 += obj.obj.CalcArea()
                    Dim crossH As Double = 0
                    IsCross(obj.upHeight, obj.downHeight, upHeight, downHeight, crossH)
                    ' A component spanning the full girder height, within 1 unit, counts its
                    ' overlap twice in poleArea4. Otherwise it counts once. Worked example: width
                    ' 600 and crossH 599.5 count double, while crossH 450 counts once.
                    If crossH >= width Or Math.Abs(crossH - width) < 1 Then
                        poleArea4 += (obj.obj.CalcArea()) * 2
                    Else
                        poleArea4 += (obj.obj.CalcArea())
                    End If
                    If Not col3DCheckId.Contains(obj.id.ToString()) Then
                        col3DCheckId.Add(obj.id, obj.id.ToString())
                    End If


                Next
            End If
        End If


        Return poleArea
    End Function

    '获取梁的底面积
    Private Function GetGirderBottomSubArea(girderInfo As GirderCalcInfo,
                                            colCrossLJY As Collection,
                                            poleWallGirderParam As Collection,
                                            colCrossFloor As Collection,
                                            colParallelGirder As Collection,
                                            colParallelGirderParam As Collection,
                                            ByRef girderArea As Double,
                                            ByRef boardArea As Double,
                                            ByRef col3DCheckId As Collection
                                            ) As Double
        ' Gathers every floor, parallel girder and strip whose vertical range contains the
        ' girder's bottom and whose footprint overlaps the girder's footprint.
        Dim resultCol As New Collection
        Dim girderUpHeight As Integer = girderInfo.upHeight
        Dim girderDownHeight As Integer = girderInfo.downHeight
        Dim girderAreaObj As GraphicsBlock = girderInfo.areaObj

        ' Describes the girder itself, tagged with curEle's id, for the final overlap step.
        Dim girderClass As New OverObjClass
        girderClass.obj = girderAreaObj
        girderClass.id = curEle.Id.IntegerValue
        girderClass.upHeight = girderUpHeight
        girderClass.downHeight = girderDownHeight
        '处理板:
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each ele As Element In colCrossFloor
                ' Family instances keep a factor of 1 and so always use stored absolute heights.
                ' Other floors ask BoardClass for their factor.
                Dim boardXs As Double = 1
                If Not TypeOf ele Is FamilyInstance Then
                    boardXs = BoardClass.GetBoardXS(ele.Document, m_app, ele, False)
                End If
                Dim upH As Integer = 0
                Dim downH As Integer = 0
                ' With a factor of 1 the stored heights are used directly. Any other factor
                ' requires the floor's actual underside at this girder to be found geometrically.
                If Math.Abs(boardXs - 1) < 0.0001 Then
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ele, upH, downH)
                Else
                    '先确定板的上下表面需要先计算到板跟梁相交的几何关系
                    Dim bool As Boolean = Intersect.IsSolidIntersect(curEle, ele)
                    ' A floor whose solid doesn't intersect curEle is skipped before any face work
                    ' is done.
                    If Not bool Then Continue For
                    '其他图元只取一个面,即按绝对标高来计算

                    Dim bottomFace As PlanarFace = Nothing
                    If TypeOf ele Is Floor OrElse TypeOf ele Is Ceiling OrElse TypeOf ele Is FootPrintRoof OrElse TypeOf ele Is ExtrusionRoof Then
                        bottomFace = CalcGeometry3D.GetHostObjectBottomFace(ele)
                    Else
                        CalcGeometry3D.GetBottomCurveArray(ele.Document, m_app, ele, False, bottomFace)
                    End If

                    If bottomFace Is Nothing Then Continue For
                    Dim begPnt As New PointDouble
                    Dim endPnt As New PointDouble
                    CurGraphy.GetBegEndPoint(begPnt, endPnt)
                    Dim plyT As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, ele)
                    ' The midpoint of CurGraphy's begin and end points, in millimetres, is divided
                    ' by 304.8 into Revit's internal feet. This matches the units of the face's
                    ' origin and normal.
                    Dim midX As Double = (begPnt.X + endPnt.X) / 2 / 304.8
                    Dim midY As Double = (begPnt.Y + endPnt.Y) / 2 / 304.8
                    ' Solves the plane equation for the face's height at the midpoint, z = z0 −
                    ' (nx·(x−x0) + ny·(y−y0)) / nz, then converts back to millimetres. A level
                    ' face, with nx = ny = 0, simply gives z0. A vertical face, with nz = 0, has
                    ' no solution here.
                    downH = (bottomFace.Origin.Z - (bottomFace.FaceNormal.X * (midX - bottomFace.Origin.X) + bottomFace.FaceNormal.Y * (midY - bottomFace.Origin.Y)) / bottomFace.FaceNormal.Z) * 304.8
                    ' The top is the underside plus the type thickness scaled by the factor.
                    ' Worked example: 150 thick with factor 2 gives a top 300 above downH.
                    upH = downH + plyT * boardXs
                End If
                ' A floor is kept only when downH < girder bottom ≤ upH. Worked example: a floor
                ' spanning 2900–3000 keeps a girder bottom of 2950 or 3000, but drops 2900 and
                ' 3010.
                If girderDownHeight > upH OrElse girderDownHeight <= downH Then Continue For
                If Math.Abs(girderDownHeight - downH) < 0.0001 Then Continue For
                Dim floorBottomArea As GraphicsBlock = GetBoardBottomAreaObj(ele)
                If floorBottomArea Is Nothing Then Continue For
                ' The floor's bottom footprint must also overlap the girder footprint, so a floor
                ' that matches in height but lies beside the girder adds nothing.
                If OverlayClass.IsOverGraphy1(girderAreaObj, floorBottomArea) Then
                    Dim newClass As New OverObjClass
                    newClass.obj = floorBottomArea
                    newClass.id = ele.Id.IntegerValue
                    newClass.upHeight = upH
                    ' The priority tags distinguish the sources within resultCol: 4 for floors, 3
                    ' for parallel girders and 5 for strips.
                    newClass.priority = 4
                    newClass.downHeight = downH
                    resultCol.Add(newClass)
                End If
            Next
        End If
        '处理并行梁
        If Not colParallelGirderParam Is Nothing AndAlso colParallelGirderParam.Count > 0 Then
            For Each newClass As OverObjClass In colParallelGirderParam
                ' Parallel girders arrive already described, so only the same containment test
                ' against the girder bottom is applied.
                If girderDownHeight > newClass.upHeight OrElse girderDownHeight <= newClass.downHeight Then Continue For
                newClass.priority = 3
                resultCol.Add(newClass)
            Next
        End If
        '处理粮警726竖条
        If Not colCrossLJY Is Nothing AndAlso colCrossLJY.Count <> 0 Then
            For Each ljyEle As Element In colCrossLJY
                Dim upH As Double
                Dim downH As Double
                LJYClass.GetLJYAbsoluteUDHeight(m_doc, ljyEle, upH, downH)
                ' The strip's range is widened by 10 on each side before the overlap test. Worked
                ' example: a strip reported at 2000–2990 is tested as 1990–3000, so it still
                ' catches a girder at 3000. The overlap height is not needed here.
                If Not IsCross(girderUpHeight, girderDownHeight, upH + 10, downH - 10, 0) Then Continue For
                Dim areaObj As GraphicsBlock = Nothing
                LJYClass.GetLJYAreaGraphy(m_doc, ljyEle, areaObj)
                If areaObj Is Nothing Then Continue For
                If OverlayClass.IsOverGraphy1(girderAreaObj, areaObj) Then
                    Dim newClass As New OverObjClass
                    newClass.obj = areaObj
                    newClass.id = ljyEle.Id.IntegerValue
                    ' The widened range is stored as well, so later overlap handling sees the same
                    ' bounds as the test.
                    newClass.upHeight = upH + 10
                    newClass.downHeight = downH - 10
                    newClass.priority = 5
                    resultCol.Add(newClass)
                End If
            Next
        End If
        ' Entries from poleWallGirderParam are added only after this check. They alone therefore
        ' never produce any bottom area.
        If resultCol.Count = 0 Then Return 0
        If Not poleWallGirderParam Is Nothing AndAlso poleWallGirderParam.Count > 0 Then
            For Each overObjClss As OverObjClass In poleWallGirderParam
                resultCol.Add(overObjClss)
            Next
        End If
        '计算碰到梁的面积
        Dim girderbottomSubArea As Double = 0
        Dim outOverObjs As Collection = Nothing
        ' The girder is compared against all gathered footprints. Each overlap piece that comes
        ' back is then classified by its element's component class.
        GetOverObjWithoutRepeat(girderClass, resultCol, outOverObjs)
        If Not outOverObjs Is Nothing AndAlso outOverObjs.Count > 0 Then
            For i As Integer = 1 To outOverObjs.Count
                Dim info As OverObjClass = outOverObjs(i)
                ' Entries without a real element id cannot be classified and are skipped.
                If IsDBNull(info.id) OrElse info.id = 0 Then Continue For
                Dim className As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(info.id)), m_doc, "Components")
                '梁
                If className = "Beam" Then
                    girderbottomSubArea = girderbottomSubArea + info.obj.CalcArea()
                    '板
                ElseIf className = "Floors" Then
                    boardArea = boardArea + info.obj.CalcArea()
                    '并行梁
                ElseIf className = "KBseismicSupport" OrElse className = "GSCC型钢桁架" OrElse className = "mConcreteBox" OrElse className = "mConcreteNBolt" Then
                    ' One of these class names counts only if its id is a key in the
                    ' parallel-girder collection. Otherwise the entry is skipped, and its id is
                    ' not recorded either.
                    If colParallelGirderParam Is Nothing OrElse Not colParallelGirderParam.Contains(info.id) Then Continue For
                    girderArea = girderArea + info.obj.CalcArea()
                End If
                If Not col3DCheckId.Contains(info.id.ToString()) Then
                    col3DCheckId.Add(info.id, info.id.ToString())
                End If
            Next
        End If

        Return girderbottomSubArea
    End Function

    ''' <summary>
    ''' Returns the end lines of the girder that still need calculating. An end is dropped when
    ''' another crossing girder closes it. Crossing girders that meet an end without closing it are
    ''' collected in endCrossGirder.
    ''' </summary>
    Private Function GetNeedCalcDTLines(girderinfo As GirderCalcInfo, colCrossGirder As Collection, ByRef endCrossGirder As Collection) As GraphicsBlock()
        Dim dtLines As GraphicsBlock() = girderinfo.dtLine
        Dim currLine As GraphicsBlock = girderinfo.lineObj
        ' When there are fewer than two end lines, no crossing girders or no centre line, every
        ' end line is returned as it is. In that case endCrossGirder is not assigned.
        If dtLines Is Nothing OrElse dtLines.Length <= 1 OrElse colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 OrElse currLine Is Nothing Then Return dtLines
        Dim gBeg As New PointDouble
        Dim gEnd As New PointDouble
        currLine.GetBegEndPoint(gBeg, gEnd)
        Dim realSide1 As GraphicsBlock = dtLines(0)
        Dim sBeg1 As New PointDouble
        Dim sEnd1 As New PointDouble
        realSide1.GetBegEndPoint(sBeg1, sEnd1)
        Dim realSide2 As GraphicsBlock = dtLines(1)
        Dim sBeg2 As New PointDouble
        Dim sEnd2 As New PointDouble
        realSide2.GetBegEndPoint(sBeg2, sEnd2)
        Dim realBegLine As GraphicsBlock = Nothing
        Dim realEndLine As GraphicsBlock = Nothing
        ' Each end of the centre line is matched to whichever of the first two end lines it lies
        ' on, with side1 checked first.
        If ComponentMath.IsOnSect(gBeg, sBeg1, sEnd1) Then
            realBegLine = realSide1
        ElseIf ComponentMath.IsOnSect(gBeg, sBeg2, sEnd2) Then
            realBegLine = realSide2
        End If
        If ComponentMath.IsOnSect(gEnd, sBeg1, sEnd1) Then
            realEndLine = realSide1
        ElseIf ComponentMath.IsOnSect(gEnd, sBeg2, sEnd2) Then
            realEndLine = realSide2
        End If

        Dim newDTLines As GraphicsBlock() = Nothing
        ' If either end finds no end line, this block is skipped and Nothing is returned, meaning
        ' no end lines remain.
        If Not realBegLine Is Nothing AndAlso Not realEndLine Is Nothing Then
            endCrossGirder = New Collection
            Dim gUpH As Double = girderinfo.upHeight
            Dim gDownH As Double = girderinfo.downHeight
            Dim gHeight As Double = girderinfo.height
            Dim gArea As GraphicsBlock = girderinfo.areaObj
            Dim isFindBegLine As Boolean = False
            Dim isFindEndLine As Boolean = False
            For Each ele As Element In colCrossGirder
                Dim upH As Double = 0
                Dim downH As Double = 0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, downH, upH)
                ' Crossing girders with no vertical overlap with this girder are ignored. The
                ' overlap height is not needed.
                If Not IsCross(gUpH, gDownH, upH, downH, 0) Then Continue For
                Dim bottomH As Double = 0
                MemoryProperDataClass.GetGriderHeight(m_doc, ele, bottomH, 0, m_app)
                Dim otherArea As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                If otherArea Is Nothing Then Continue For
                Dim otherBeg As New PointDouble
                Dim otherEnd As New PointDouble
                otherArea.GetBegEndPoint(otherBeg, otherEnd)
                Dim otherGirderArea As GraphicsBlock = ConstructGirderAreaObj(ele)
                ' Only girders whose own footprint overlaps this girder's footprint can close or
                ' touch an end.
                If otherGirderArea Is Nothing OrElse Not OverlayClass.IsOverGraphy(otherGirderArea, gArea) Then Continue For

                If Not isFindBegLine Then
                    ' When the value from GetGriderHeight equals this girder's height, the girders
                    ' are compared geometrically. A shared endpoint closes the end at once.
                    If gHeight = bottomH Then
                        If ComponentMath.IsSamePoint(gBeg, otherBeg) OrElse ComponentMath.IsSamePoint(gBeg, otherEnd) Then
                            isFindBegLine = True
                        Else
                            If OverlayClass.IsOnObjPath(otherGirderArea, gBeg) Then
                                '如果压住起点的柱不隔断梁，则Continue
                                If Not OverlayClass.IsLineOverAreaGraphy(currLine, otherGirderArea) Then
                                    isFindBegLine = True
                                ElseIf OverlayClass.IsOnObjPath(gArea, otherBeg) OrElse OverlayClass.IsOnObjPath(gArea, otherEnd) Then
                                    '如果只是打掉，然后重新布置底面积，那么需要额外判断
                                    If IsBigger(girderinfo, ele, False) Then
                                        isFindBegLine = True
                                    End If
                                Else
                                    '如果隔断区域，则需要再判断相交的图元是否被其他物体遮挡，如果被遮挡，则相当于没有相交了
                                    If Not LayerObjectClass.IsVisible(gArea, otherBeg) AndAlso Not LayerObjectClass.IsVisible(gArea, otherEnd) Then
                                        isFindBegLine = True
                                    End If
                                End If
                            Else
                                ' The end is not on the other outline. The end is closed if it is
                                ' visible in the other footprint. Otherwise, if only this end
                                ' line, and not the centre line, meets that footprint, the girder
                                ' is just noted in endCrossGirder.
                                If LayerObjectClass.IsVisible(otherGirderArea, gBeg) Then
                                    isFindBegLine = True
                                Else
                                    If Not OverlayClass.IsLineOverAreaGraphy(currLine, otherGirderArea) AndAlso OverlayClass.IsLineOverAreaGraphy(realBegLine, otherGirderArea) Then
                                        endCrossGirder.Add(ele)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' When this girder's height exceeds the other's value, the other girder
                        ' never closes the end. It is only noted when it holds the end point
                        ' without crossing the centre line.
                        If gHeight > bottomH Then
                            If Not OverlayClass.IsLineOverAreaGraphy(currLine, otherGirderArea) Then
                                If OverlayClass.IsOnObjPath(otherGirderArea, gBeg) Then
                                    endCrossGirder.Add(ele)
                                End If
                            End If
                        Else
                            ' When the other value is larger, a visible end point or one on its
                            ' outline is enough to close the end.
                            If LayerObjectClass.IsVisible(otherGirderArea, gBeg) OrElse OverlayClass.IsOnObjPath(otherGirderArea, gBeg) Then
                                isFindBegLine = True
                            End If
                        End If
                    End If
                End If


                ' Applies the same rules as for the begin end, using gEnd and realEndLine.
                If Not isFindEndLine Then
                    If gHeight = bottomH Then
                        If ComponentMath.IsSamePoint(gEnd, otherBeg) OrElse ComponentMath.IsSamePoint(gEnd, otherEnd) Then
                            isFindEndLine = True
                        Else
                            If OverlayClass.IsOnObjPath(otherGirderArea, gEnd) Then
                                If Not OverlayClass.IsLineOverAreaGraphy(currLine, otherGirderArea) Then
                                    isFindEndLine = True
                                ElseIf OverlayClass.IsOnObjPath(gArea, otherBeg) OrElse OverlayClass.IsOnObjPath(gArea, otherEnd) Then
                                    '如果只是打掉，然后重新布置底面积，那么需要额外判断
                                    If IsBigger(girderinfo, ele, False) Then
                                        isFindEndLine = True
                                    End If
                                Else
                                    '如果隔断区域，则需要再判断相交的图元是否被其他物体遮挡，如果被遮挡，则相当于没有相交了
                                    If Not LayerObjectClass.IsVisible(gArea, otherBeg) AndAlso Not LayerObjectClass.IsVisible(gArea, otherEnd) Then
                                        isFindEndLine = True
                                    End If
                                End If
                            Else
                                If LayerObjectClass.IsVisible(otherGirderArea, gEnd) Then
                                    isFindEndLine = True
                                Else
                                    If Not OverlayClass.IsLineOverAreaGraphy(currLine, otherGirderArea) AndAlso OverlayClass.IsLineOverAreaGraphy(realEndLine, otherGirderArea) Then
                                        endCrossGirder.Add(ele)
                                    End If
                                End If
                            End If
                        End If
                    Else
                        If gHeight > bottomH Then
                            If Not OverlayClass.IsLineOverAreaGraphy(currLine, otherGirderArea) Then
                                If OverlayClass.IsOnObjPath(otherGirderArea, gEnd) Then
                                    endCrossGirder.Add(ele)
                                End If
                            End If
                        Else
                            If LayerObjectClass.IsVisible(otherGirderArea, gEnd) OrElse OverlayClass.IsOnObjPath(otherGirderArea, gEnd) Then
                                isFindEndLine = True
                            End If
                        End If
                    End If
                End If

                ' Once both ends are closed, the remaining girders are not examined, so they are
                ' not added to endCrossGirder.
                If isFindBegLine AndAlso isFindEndLine Then Exit For
            Next
            ' Each end left open contributes its end line: the begin end first, then the end end.
            ' The result therefore holds zero, one or two lines, and zero comes back as Nothing.
            If Not isFindBegLine Then
                If newDTLines Is Nothing Then
                    ReDim newDTLines(0)
                Else
                    ReDim Preserve newDTLines(newDTLines.Length)
                End If
                newDTLines(newDTLines.Length - 1) = realBegLine
            End If
            If Not isFindEndLine Then
                If newDTLines Is Nothing Then
                    ReDim newDTLines(0)
                Else
                    ReDim Preserve newDTLines(newDTLines.Length)
                End If
                newDTLines(newDTLines.Length - 1) = realEndLine
            End If
        End If
        Return newDTLines
    End Function

End Class
