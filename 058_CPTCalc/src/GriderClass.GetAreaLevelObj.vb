' Gathers the elements around the current element curEle whose extents overlap it, and turns each
' into an OverObjClass. Each entry holds a 2D outline, an upper and a lower height, the element id
' and a priority. GetAreaLevelObj walks the candidate collections in a fixed order: YZZ, YZL, YZB
' and YZQ (twice, with two solid builders) at priority 1, poles at 2, HJD elements at 3, girders
' from the colGirder field at 4 and walls at 5. Each accepted entry is appended to both the
' caller's objParam and the returned list, in the same order. Girder areas are only staged in
' their own pass and are released during the wall pass, so the girder pass must run first.
Imports CadLib
Imports CadLib.CommonModule
Imports Autodesk.Revit.DB
Imports CadLib.CalcGeometry2D
Imports GraphicsMathLib.LayerObjectClass
Imports ElevationLib
Imports CptLib

Partial Public Class GriderClass
    Inherits BaseGraphy

    ''' <summary>
    ''' 获取当前面域或者拓展的面域和交叉的柱子轮廓与立面生成区域的重叠部分，默认是第一优先级
    ''' </summary>
    Private Function GetAreaLevelObj(ByVal isDedParallel1 As Boolean, ByVal isDedParallel2 As Boolean,
    ByVal isDedUnparallel As Boolean, ByVal colCrossYZL As Microsoft.VisualBasic.Collection,
    ByVal colCrossPole As Microsoft.VisualBasic.Collection, ByVal colCrossHJD As Microsoft.VisualBasic.Collection,
    ByVal colCrossTwall As Microsoft.VisualBasic.Collection, ByRef objParam As Microsoft.VisualBasic.Collection,
    ByVal colEndCrossWall As Microsoft.VisualBasic.Collection, ByVal colCrossYZQ As Microsoft.VisualBasic.Collection,
    ByVal colCrossYZB As Microsoft.VisualBasic.Collection, ByVal colCrossYZZ As Microsoft.VisualBasic.Collection) As List(Of OverObjClass)

        ' Every accepted entry is added here and to objParam together, so the returned list and
        ' objParam grow in step.
        Dim colCrossArea As New List(Of OverObjClass) '交叉区域

        ' Returns an empty list, leaving objParam untouched, only when all seven candidate
        ' collections are Nothing or empty. colGirder is not tested, and nothing is lost by that:
        ' girder areas can reach the result only through the wall pass, which needs colCrossTwall.
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            If colCrossYZL Is Nothing OrElse colCrossYZL.Count = 0 Then
                If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
                    If colCrossHJD Is Nothing OrElse colCrossHJD.Count = 0 Then
                        If colCrossYZQ Is Nothing OrElse colCrossYZQ.Count = 0 Then
                            If colCrossYZB Is Nothing OrElse colCrossYZB.Count = 0 Then
                                If colCrossYZZ Is Nothing OrElse colCrossYZZ.Count = 0 Then
                                    Return colCrossArea
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        Dim curWidth As Integer = 0
        Dim Height As Integer = 0

        ' The girder branch below passes the down height before the up height to this same method.
        ' So Height receives curEle's lower height and curWidth its upper height, both as
        ' Integers. The FilledRegion case and the girder shift rely on this reading.
        MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app,
        curEle, Height, curWidth)

        Dim colTemp As Collection

        ''提取墙、柱子与结构立面框线的交集---------------------------------------------------

        If colCrossYZZ IsNot Nothing AndAlso colCrossYZZ.Count > 0 Then
            ' A YZZ element is kept only if its solid exists, its Z span passes IsCross against
            ' the current range and an outline can be taken. The YZL, YZB and both YZQ passes
            ' repeat this pattern with their own solid builders.
            For Each ytL As Element In colCrossYZZ
                Dim sd As Solid = GetYZZSolid(ytL)

                If (sd IsNot Nothing) Then

                    Dim boundingBox As BoundingBoxXYZ = sd.GetBoundingBox()
                    ' Bounding-box Z is local to the box transform, so the origin's Z is added
                    ' before converting feet to millimetres with 304.8, and the Integer assignment
                    ' rounds. For example, Max.Z 9.5 ft with origin Z 1 ft gives 10.5 × 304.8 =
                    ' 3200.4, stored as 3200.
                    Dim maxZ As Integer = (boundingBox.Max.Z + boundingBox.Transform.Origin.Z) * 304.8
                    Dim minZ As Integer = (boundingBox.Min.Z + boundingBox.Transform.Origin.Z) * 304.8

                    ' This four-argument IsCross takes the current element's upper and lower
                    ' heights first, then the candidate's upper and lower heights.
                    If IsCross(curWidth, Height, maxZ, minZ) Then

                        ' The plan outline comes from GetSolidLowBottomFace; when it returns
                        ' Nothing, the element is dropped without an entry.
                        Dim maxGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sd)

                        If maxGraphy IsNot Nothing Then
                            Dim crossObj As New OverObjClass
                            crossObj.obj = maxGraphy
                            crossObj.upHeight = maxZ
                            crossObj.downHeight = minZ
                            crossObj.id = ytL.Id.IntegerValue
                            crossObj.priority = 1    '属于第一优先级
                            ' objParam is passed ByRef but never reassigned, so it must already be
                            ' a live collection whenever any entry is accepted.
                            objParam.Add(crossObj)
                            colCrossArea.Add(crossObj)

                        End If
                    End If
                End If

            Next
        End If


        ' YZL elements follow the same path as YZZ through GetYZLSolid and are also priority 1.
        If colCrossYZL IsNot Nothing AndAlso colCrossYZL.Count > 0 Then
            For Each ytL As Element In colCrossYZL
                Dim sd As Solid = GetYZLSolid(ytL)

                If (sd IsNot Nothing) Then

                    Dim boundingBox As BoundingBoxXYZ = sd.GetBoundingBox()
                    Dim maxZ As Integer = (boundingBox.Max.Z + boundingBox.Transform.Origin.Z) * 304.8
                    Dim minZ As Integer = (boundingBox.Min.Z + boundingBox.Transform.Origin.Z) * 304.8

                    If IsCross(curWidth, Height, maxZ, minZ) Then
                        Dim maxGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sd)

                        If maxGraphy IsNot Nothing Then
                            Dim crossObj As New OverObjClass
                            crossObj.obj = maxGraphy
                            crossObj.upHeight = maxZ
                            crossObj.downHeight = minZ
                            crossObj.id = ytL.Id.IntegerValue
                            crossObj.priority = 1    '属于第一优先级
                            objParam.Add(crossObj)
                            colCrossArea.Add(crossObj)

                        End If
                    End If
                End If

            Next
        End If

        ' YZB elements follow the same path through GetYZBSolid and are also priority 1.
        If colCrossYZB IsNot Nothing AndAlso colCrossYZB.Count > 0 Then
            For Each ytL As Element In colCrossYZB
                Dim sd As Solid = GetYZBSolid(ytL)

                If (sd IsNot Nothing) Then

                    Dim boundingBox As BoundingBoxXYZ = sd.GetBoundingBox()
                    Dim maxZ As Integer = (boundingBox.Max.Z + boundingBox.Transform.Origin.Z) * 304.8
                    Dim minZ As Integer = (boundingBox.Min.Z + boundingBox.Transform.Origin.Z) * 304.8

                    If IsCross(curWidth, Height, maxZ, minZ) Then
                        Dim maxGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sd)

                        If maxGraphy IsNot Nothing Then
                            Dim crossObj As New OverObjClass
                            crossObj.obj = maxGraphy
                            crossObj.upHeight = maxZ
                            crossObj.downHeight = minZ
                            crossObj.id = ytL.Id.IntegerValue
                            crossObj.priority = 1    '属于第一优先级
                            objParam.Add(crossObj)
                            colCrossArea.Add(crossObj)

                        End If
                    End If
                End If

            Next
        End If

        '-----------------------------获取窗区域
        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
            ' YZQ elements get two passes, one with GetYZQSolid and one with GetYZQBWSolid, so a
            ' single element can produce two priority-1 entries with the same id.
            For Each ytL As Element In colCrossYZQ
                Dim sd As Solid = GetYZQSolid(ytL)
                If (sd IsNot Nothing) Then

                    Dim boundingBox As BoundingBoxXYZ = sd.GetBoundingBox()
                    Dim maxZ As Integer = (boundingBox.Max.Z + boundingBox.Transform.Origin.Z) * 304.8
                    Dim minZ As Integer = (boundingBox.Min.Z + boundingBox.Transform.Origin.Z) * 304.8

                    If IsCross(curWidth, Height, maxZ, minZ) Then
                        Dim maxGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sd)

                        If maxGraphy IsNot Nothing Then
                            Dim crossObj As New OverObjClass
                            crossObj.obj = maxGraphy
                            crossObj.upHeight = maxZ
                            crossObj.downHeight = minZ
                            crossObj.id = ytL.Id.IntegerValue
                            crossObj.priority = 1    '属于第一优先级
                            objParam.Add(crossObj)
                            colCrossArea.Add(crossObj)

                        End If
                    End If
                End If

            Next
        End If

        If colCrossYZQ IsNot Nothing AndAlso colCrossYZQ.Count > 0 Then
            For Each ytL As Element In colCrossYZQ
                Dim sd As Solid = GetYZQBWSolid(ytL)
                If (sd IsNot Nothing) Then

                    Dim boundingBox As BoundingBoxXYZ = sd.GetBoundingBox()
                    Dim maxZ As Integer = (boundingBox.Max.Z + boundingBox.Transform.Origin.Z) * 304.8
                    Dim minZ As Integer = (boundingBox.Min.Z + boundingBox.Transform.Origin.Z) * 304.8

                    If IsCross(curWidth, Height, maxZ, minZ) Then
                        Dim maxGraphy As GraphicsBlock = CalcGeometry2D.GetSolidLowBottomFace(sd)

                        If maxGraphy IsNot Nothing Then
                            Dim crossObj As New OverObjClass
                            crossObj.obj = maxGraphy
                            crossObj.upHeight = maxZ
                            crossObj.downHeight = minZ
                            crossObj.id = ytL.Id.IntegerValue
                            crossObj.priority = 1    '属于第一优先级
                            objParam.Add(crossObj)
                            colCrossArea.Add(crossObj)

                        End If
                    End If
                End If

            Next
        End If

        ' Pole heights come from GetPoleAbsoluteUDHeight rather than from a solid bounding box,
        ' and the outline comes from GetComponentAreaGraphy.
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            For Each pole As Element In colCrossPole
                Dim upheight As Integer = 0
                Dim downHeight As Integer = 0

                MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, pole, upheight, downHeight)

                Dim dcsize As Double = 0
                ' This five-argument IsCross takes the pole's range first and the current range
                ' second. dcsize is filled by the call but not read afterwards.
                If IsCross(upheight, downHeight, curWidth, Height, dcsize) Then
                    Dim polegraphy As GraphicsBlock = Nothing

                    MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, pole, polegraphy)

                    If polegraphy IsNot Nothing Then
                        Dim crossobj As New OverObjClass
                        crossobj.obj = polegraphy
                        crossobj.id = pole.Id.IntegerValue
                        crossobj.upHeight = upheight
                        crossobj.downHeight = downHeight
                        crossobj.priority = 2
                        objParam.Add(crossobj)
                        colCrossArea.Add(crossobj)
                    End If
                End If
            Next
        End If

        If colCrossHJD IsNot Nothing AndAlso colCrossHJD.Count > 0 Then
            For Each ele As Element In colCrossHJD
                Dim upheight As Double = 0
                Dim downHeight As Double = 0

                ' A FilledRegion has no host, so it takes the current element's full range: the
                ' upper height from curWidth and the lower from Height.
                If TypeOf ele Is FilledRegion Then   '用于材料暂时用填充区域代替的情况
                    upheight = curWidth
                    downHeight = Height
                Else
                    Dim hostid As String = RevitLib.RevitDBOClass.GetProperValue(ele,
                    PubModule.m_doc, BuiltInParameter.INSERT_HOST_ID_PARAM)

                    ' Any other HJD element must be hosted by curEle. An empty host id or a
                    ' different host skips it, and CInt needs the parameter text to be numeric.
                    If hostid Is Nothing OrElse hostid.Length = 0 OrElse CInt(hostid) <> curEle.Id.IntegerValue Then
                        Continue For
                    End If

                    MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, ele, upheight, downHeight)

                End If

                ' HJD elements get no IsCross test; hosting by curEle, or being a FilledRegion, is
                ' their only admission rule.
                Dim hjdgraphy As GraphicsBlock = GetUpGraphy(PubModule.m_doc, PubModule.m_app, ele)

                If hjdgraphy IsNot Nothing Then
                    Dim crossobj As New OverObjClass
                    crossobj.obj = hjdgraphy
                    crossobj.id = ele.Id.IntegerValue
                    crossobj.upHeight = upheight
                    crossobj.downHeight = downHeight
                    crossobj.priority = 3
                    objParam.Add(crossobj)
                    colCrossArea.Add(crossobj)
                End If
            Next
        End If


        ''---------------提取墙、柱子与结构立面框线的交集---------------------------------

        colTemp = New Microsoft.VisualBasic.Collection()
        ' colTemp holds only curEle and is what GetExtendGirderLocation receives when extending
        ' each girder line.
        colTemp.Add(curEle)

        ' colSlabEdgeLine stages each girder's area with its unextended line and thickness; the
        ' girder pass itself never touches objParam or the result.
        Dim colSlabEdgeLine As New Microsoft.VisualBasic.Collection

        ' Girders come from the class field colGirder, not from a parameter.
        If colGirder IsNot Nothing AndAlso colGirder.Count > 0 Then
            For Each girder As Element In colGirder
                Dim girderUpH As Integer = 0
                Dim girderDownH As Integer = 0

                Dim girderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girder)

                If girderLine IsNot Nothing Then

                    Dim girderXS As Double = GetGirderXS(girderLine, girder)
                    Dim girderPly As Integer = 0
                    ' A factor within 0.0001 of 1 takes the girder's heights directly, with the
                    ' lower height as the first output.
                    If Math.Abs(girderXS - 1.0) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app,
                        girder, girderDownH, girderUpH)
                    Else    '主梁的厚度发生了变化的情况---------此时梁位置需要处理下----------------
                        ' Otherwise the heights are rebuilt from the midpoint of the owner-view
                        ' bounding box and the girder thickness. They are then shifted so that the
                        ' top matches curWidth.
                        Dim boundBox As BoundingBoxXYZ = girder.BoundingBox(CType(PubModule.m_doc.GetElement(girder.OwnerViewId), View))
                        Dim maxZ As Double = boundBox.Max.Z * 304.8
                        Dim minZ As Double = boundBox.Min.Z * 304.8
                        Dim middleZ As Double = (maxZ + minZ) / 2.0

                        Dim ply As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girder, ply, 0, PubModule.m_app)

                        girderUpH = middleZ + ply / 2.0
                        girderDownH = middleZ - ply / 2.0

                        ' For example, box Z from 2000 to 2400 mm gives a middle of 2200. A ply of
                        ' 300 gives 2350 and 2050. With curWidth 3000 the shift is 650, so the
                        ' girder becomes 3000 to 2700, its top level with the current upper
                        ' height.
                        Dim deltaYDis As Double = curWidth - girderUpH

                        '偏移回去
                        girderUpH = girderUpH + deltaYDis
                        girderDownH = girderDownH + deltaYDis
                    End If

                    If IsCross(curWidth, Height, girderUpH, girderDownH) Then
                        ' The line is fetched again for extension. girderLine, stored below as
                        ' lineObj, is the one used for the parallel test against walls.
                        Dim extendgirderLine As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, girder)

                        extendgirderLine = GetExtendGirderLocation(extendgirderLine, girder, colTemp)
                        If extendgirderLine IsNot Nothing Then
                            '获取主梁的厚度
                            Dim girderLineDownH As Integer = 0

                            MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girder, girderLineDownH, girderPly, PubModule.m_app)
                            ' Half of girderPly is the offset GetAreaObj uses to widen the
                            ' extended line into the girder's area.
                            Dim girderArea As GraphicsBlock = BaseGraphy.GetAreaObj(extendgirderLine, girderPly / 2.0)

                            If girderArea IsNot Nothing Then
                                Dim crossObj As New OverObjClass
                                crossObj.obj = girderArea
                                crossObj.id = girder.Id.IntegerValue
                                crossObj.upHeight = girderUpH
                                crossObj.downHeight = girderDownH
                                ' The priority-4 entry is only staged here and may never be
                                ' returned.
                                crossObj.priority = 4

                                Dim deviceLineAreaObj As New GirderLineAndArea
                                deviceLineAreaObj.AreaObj = girderArea
                                deviceLineAreaObj.lineObj = girderLine
                                deviceLineAreaObj.ply = girderPly
                                deviceLineAreaObj.OverObjClass = crossObj
                                colSlabEdgeLine.Add(deviceLineAreaObj)
                            End If
                        End If

                    End If

                End If

            Next

        End If

        If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count > 0 Then
            For Each wall As Element In colCrossTwall
                Dim upheight As Integer = 0
                Dim downHeight As Integer = 0

                ' Wall heights come from GetWallAbsoluteUDHeight and must overlap the current
                ' range through IsCross before any filter runs.
                MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, wall, upheight, downHeight)

                If IsCross(curWidth, Height, upheight, downHeight) Then
                    Dim wallMiddleLine As GraphicsBlock = Nothing

                    wallMiddleLine = GetWallMidlineObj(wall)

                    If wallMiddleLine IsNot Nothing Then

                        '获取砌体墙的厚度
                        Dim deviceLineXS As Integer = MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wall)

                        '条件筛选------------------------------------------------------

                        If GraphicsMathLib.LayerObjectClass.IsParallelObj(Me.GriderMidLine, wallMiddleLine) Then
                            ' Walls parallel to GriderMidLine survive only under isDedParallel1 or
                            ' isDedParallel2, and isDedParallel1 wins when both are set.
                            ' Non-parallel walls survive only under isDedUnparallel.
                            If isDedParallel1 Then
                                ' Under isDedParallel1, a parallel wall is kept only when its type
                                ' thickness is below Me.width. With width 200, a 180 wall stays,
                                ' while 200 and 240 walls are skipped.
                                If Me.width <= deviceLineXS Then
                                    Continue For
                                End If
                            ElseIf isDedParallel2 Then
                                ' Under isDedParallel2, the wall must pass IsAnGirder against the
                                ' girder midline and width, and its lower height must not exceed
                                ' Height.
                                If Not (IsAnGirder(wallMiddleLine, deviceLineXS, Me.GriderMidLine, Me.width)) OrElse downHeight > Height Then
                                    Continue For
                                End If
                            Else
                                Continue For
                            End If
                        ElseIf isDedUnparallel = False Then

                            Continue For

                        End If

                        Dim wallgraphy As GraphicsBlock = Nothing

                        ' A wall listed by its id string in colEndCrossWall gets an extended area
                        ' built from the collection stored under that key. Other walls use
                        ' GetWallGraphy.
                        If colEndCrossWall IsNot Nothing AndAlso colEndCrossWall.Count > 0 AndAlso colEndCrossWall.Contains(CStr(wall.Id.IntegerValue)) Then
                            Dim walllinegraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, wall)

                            wallgraphy = ConstructExtensionWallAreaObj(wall, walllinegraphy, CType(colEndCrossWall(CStr(wall.Id.IntegerValue)), Microsoft.VisualBasic.Collection), Nothing)
                        Else
                            wallgraphy = GetWallGraphy(wall)
                        End If

                        ' Girder areas reach the result only here, never in the girder loop. Each
                        ' is added at most once, when some kept wall's midline is parallel to the
                        ' girder line, and only when neither parallel flag is set. If no wall
                        ' survives the filters, no girder area is returned.
                        If colSlabEdgeLine.Count <> 0 Then
                            ' A wall reaching this point with both parallel flags clear must be
                            ' non-parallel to GriderMidLine with isDedUnparallel set. So girder
                            ' areas appear only in that configuration.
                            For Each deviceLineArea As GirderLineAndArea In colSlabEdgeLine
                                '砌体墙和设备之间的距离大于等于设备与主梁之间的距离的情况下只考虑其中心线与主梁方向平行
                                '的砌体墙，对于方向不平行的砌体墙不考虑获取的实体区域    2018/08/08
                                If Not isDedParallel1 AndAlso Not isDedParallel2 Then
                                    Dim isPara As Boolean = GraphicsMathLib.LayerObjectClass.IsParallelObj(deviceLineArea.lineObj, wallMiddleLine)
                                    ' The reference check stops a girder that several walls match
                                    ' from being added twice. A matched girder lands just before
                                    ' the wall that released it.
                                    If isPara AndAlso Not colCrossArea.Exists(Function(o) o Is deviceLineArea.OverObjClass) Then  '方向相同
                                        objParam.Add(deviceLineArea.OverObjClass)
                                        colCrossArea.Add(deviceLineArea.OverObjClass)
                                    End If
                                End If
                            Next
                        End If

                        ' The wall entry is appended whatever the area call returned, including
                        ' Nothing, so priority-5 entries are not filtered on their outline the way
                        ' the other kinds are.
                        Dim breakcrossobj As New OverObjClass
                        breakcrossobj.obj = wallgraphy
                        breakcrossobj.id = wall.Id.IntegerValue
                        breakcrossobj.upHeight = upheight
                        breakcrossobj.downHeight = downHeight
                        breakcrossobj.priority = 5
                        objParam.Add(breakcrossobj)
                        colCrossArea.Add(breakcrossobj)
                    End If
                End If
            Next
        End If

        ' Entries come out grouped by pass order, which follows priorities 1 to 5, except that
        ' girder entries are interleaved with the walls that release them.
        Return colCrossArea

    End Function

End Class
