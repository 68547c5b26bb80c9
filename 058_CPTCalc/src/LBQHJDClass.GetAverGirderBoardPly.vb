' Measures how much of one wall region is occupied by girders, floors, posts and other walls that
' meet it, and turns the girder share into an average thickness. GetAverGirderBoardPly is the
' entry point. It asks GetLevelAreaGraphy for each crossing element's plan region with top and
' bottom elevations in millimetres, and OrderAreaGraphysByElevation groups them into nested
' collections. Each group is filtered against the wall through GetOverObjWithoutRepeat, and the
' survivors are sorted by component class into the volume totals passed by reference. Contributing
' element ids are gathered once each into the caller's col3DCheckId.
Imports Autodesk.Revit
Imports Autodesk.Revit.ApplicationServices

Imports Autodesk.Revit.DB

Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExternalService
Imports Autodesk.Revit.DB.Visual
Imports Autodesk.Revit.DB.IFC
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.DB.Structure
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib


Partial Public Class LBQHJDClass
    Inherits BaseGraphy


    ''' <summary>
    ''' 累计墙与相交的线脚板、墙、柱、主梁的体积，并返回平均梁厚
    ''' </summary>
    ''' <param name="curEle">构件</param>
    ''' <param name="wallAreaGraphy">墙面积图元</param>
    ''' <param name="isHaveGirder">墙侧面是否有主梁</param>
    Private Function GetAverGirderBoardPly(ByVal curEle As Element, ByVal wallAreaGraphy As GraphicsBlock,
                                      ByRef isHaveGirder As Boolean,
                                      ByRef WallVol As Double, ByRef GirderVol As Double,
                                      ByRef XjbVol As Double, ByRef PoleVol As Double,
                                      ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection,
                                      ByVal colCrossPole As Collection, ByVal colCrossTWall As Collection,
                                      ByRef col3DCheckId As Collection) As Double
        ' Only girder volume goes into this local total, and it is the numerator of the returned
        ' average. The ByRef totals are added to rather than reset, so they keep whatever the
        ' caller passed in.
        Dim girderVolm As Double = 0

        ' The wall's top and bottom are taken from its bounding box in its owner view and
        ' converted from Revit's internal feet to millimetres by 304.8.
        Dim elebox As BoundingBoxXYZ = curEle.get_BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        Dim upH As Double = elebox.Max.Z * 304.8
        Dim downH As Double = elebox.Min.Z * 304.8

        '以下4个按道理不计入钢筋量计算
        Dim colExceptCom As Collection = New Collection
        ' Each name is stored with itself as key, and the set is handed to GetOverObjWithoutRepeat
        ' as the list of excluded names.
        colExceptCom.Add("底筋", "底筋")
        colExceptCom.Add("温度筋", "温度筋")
        colExceptCom.Add("支座筋1", "支座筋1")
        colExceptCom.Add("支座筋2", "支座筋2")


        ' GetLevelAreaGraphy returns regions in the order girders, crossing walls, posts, floors.
        ' The reordering groups them into nested collections, and each group is processed on its
        ' own below.
        Dim colAreaGraphy As Collection = GetLevelAreaGraphy(curEle, wallAreaGraphy,
                                                        colCrossGirder, colCrossFloor, colCrossPole, colCrossTWall)
        Dim orderedColAreaGraphy As Collection = OrderAreaGraphysByElevation(colAreaGraphy)

        If Not orderedColAreaGraphy Is Nothing AndAlso orderedColAreaGraphy.Count > 0 Then

            ' The wall is described the same way as the crossing pieces so it can be passed as the
            ' reference object when each group is filtered.
            Dim exceptOverObjdef As CptLib.OverObjClass = New CptLib.OverObjClass
            exceptOverObjdef.obj = wallAreaGraphy
            exceptOverObjdef.upHeight = upH
            exceptOverObjdef.downHeight = downH
            exceptOverObjdef.id = curEle.Id.IntegerValue

            ''准备判断专业
            Dim curJudgement As Judgement = New Judgement


            For Each AreaGraphyArray As Collection In orderedColAreaGraphy

                ' An empty group is skipped before any wrapper objects are built.
                If AreaGraphyArray.Count = 0 Then Continue For

                Dim over1ObjClassList As Collection = New Collection
                For Each LevelAreaGraphyITem As Object In AreaGraphyArray
                    Dim areaGraphyLevel As LevelAreaGraphy = CType(LevelAreaGraphyITem, LevelAreaGraphy)

                    Dim overobj1def As CptLib.OverObjClass = New CptLib.OverObjClass
                    overobj1def.obj = areaGraphyLevel.areaGraphy
                    overobj1def.upHeight = areaGraphyLevel.upheight
                    overobj1def.downHeight = areaGraphyLevel.downheight
                    overobj1def.id = areaGraphyLevel.elem.Id.IntegerValue

                    over1ObjClassList.Add(overobj1def)
                Next

                '过滤掉颜色不同的数据
                Dim checkObjClassList As Collection = Nothing
                ' The output list is filled by reference. A Nothing or empty result means nothing
                ' in this group is counted, and the next group is tried.
                GetOverObjWithoutRepeat(exceptOverObjdef, colExceptCom, Nothing, over1ObjClassList, checkObjClassList)

                If checkObjClassList Is Nothing OrElse checkObjClassList.Count <= 0 Then Continue For

                ' VB Collection indexes start at 1, hence the loop bounds.
                For i As Integer = 1 To checkObjClassList.Count
                    Dim CurOverClass As CptLib.OverObjClass = CType(checkObjClassList(i), CptLib.OverObjClass)
                    ' An id of 0 has no element to look up, so the piece is skipped before
                    ' GetElement is called.
                    If IsDBNull(CurOverClass.id) OrElse CurOverClass.id = 0 Then Continue For

                    Dim RelateComName As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(CurOverClass.id)),
                               m_doc, "")

                    Dim plyWall As Integer = 0     '墙构件厚度
                    ' plyWall starts at 0 and is passed to IsCross by reference. Whatever value it
                    ' holds afterwards is the thickness multiplied by each plan area below. A
                    ' piece counts only when its elevation range meets the wall's and it resolves
                    ' to a non-empty class name.
                    If IsCross(upH, downH, CurOverClass.upHeight, CurOverClass.downHeight, plyWall) AndAlso RelateComName <> "" Then
                        If curJudgement.IsXJB(RelateComName) Then '相交构件为线脚板
                            ' A molding board spanning more than 1000 mm of height has its
                            ' thickness replaced by the board type's thickness. For example, a
                            ' piece from 0 to 1500 uses the type thickness, while one from 2800 to
                            ' 3000 keeps the value from IsCross.
                            If Math.Abs(CurOverClass.upHeight - CurOverClass.downHeight) > 1000 Then
                                plyWall = MemoryProperDataClass.GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CurOverClass.id)))  '易错点：若为线脚板，需要考虑厚度
                            End If

                            ' Plan area times thickness gives a volume. The order of the Judgement
                            ' tests decides the category if a name matches more than one, and
                            ' names matching none are ignored entirely.
                            Dim XJBArea As Double = CurOverClass.obj.CalcArea() * plyWall
                            XjbVol += XJBArea
                            ' The collection is keyed by the id string, so the Contains check
                            ' avoids a duplicate-key error when the same element appears in
                            ' several groups.
                            If Not col3DCheckId.Contains(CurOverClass.id.ToString) Then
                                col3DCheckId.Add(CurOverClass.id, CurOverClass.id.ToString)
                            End If

                        ElseIf curJudgement.IsWall(RelateComName) Then
                            Dim curplyWall As Double = CurOverClass.obj.CalcArea() * plyWall
                            WallVol += curplyWall
                            If Not col3DCheckId.Contains(CurOverClass.id.ToString) Then
                                col3DCheckId.Add(CurOverClass.id, CurOverClass.id.ToString)
                            End If

                        ElseIf curJudgement.IsPole(RelateComName) Then
                            Dim curplyWall As Double = CurOverClass.obj.CalcArea() * plyWall
                            PoleVol += curplyWall
                            If Not col3DCheckId.Contains(CurOverClass.id.ToString) Then
                                col3DCheckId.Add(CurOverClass.id, CurOverClass.id.ToString)
                            End If

                        ElseIf curJudgement.IsMainGirder(RelateComName) Then
                            Dim GirderArea As Double = CurOverClass.obj.CalcArea() * plyWall
                            GirderVol += GirderArea
                            ' Girders are the only category also added to the local total that
                            ' drives the return value.
                            girderVolm += GirderArea
                            If Not col3DCheckId.Contains(CurOverClass.id.ToString) Then
                                col3DCheckId.Add(CurOverClass.id, CurOverClass.id.ToString)
                            End If

                        End If

                    End If
                Next
            Next
        End If

        Dim averGirderPly As Double = 0
        ' For example, girderVolm of 400,000,000 over a wall area of 2,000,000 gives 200. A zero
        ' or negative area leaves the result at 0 instead of dividing, and a negative quotient is
        ' clamped to 0.
        Dim totalarea As Double = wallAreaGraphy.CalcArea()
        If totalarea > 0 Then
            averGirderPly = girderVolm / totalarea
            If averGirderPly < 0 Then
                averGirderPly = 0
            End If
        End If

        Return averGirderPly
    End Function

    ''' <summary>
    ''' 当构件与梁、墙、柱或者楼板相交时，获取墙一层所需分层的区域集合
    ''' </summary>
    ''' <param name="curEle">墙图元</param>
    ''' <param name="wallAreaGraphy">墙一层的面域</param>
    ''' <returns>列表项中每项为一个与墙面域相交的梁、墙、柱或板的面域及其顶、底标高</returns>
    Private Function GetLevelAreaGraphy(ByVal curEle As Element, ByVal wallAreaGraphy As GraphicsBlock,
                                        ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection,
                                        ByVal colCrossPole As Collection, ByVal colCrossTWall As Collection) As Collection
        Dim colAreaGraphy As Collection = New Collection
        Dim oneLevelAreaGraphy As LevelAreaGraphy
        ' With no crossing elements of any kind, an empty collection rather than Nothing is
        ' returned, which the caller's Count check treats as no work.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
            (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
            (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) AndAlso
            (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) Then
            Return colAreaGraphy
        End If


        ' These are the same wall extents the caller computes, needed here so each crossing
        ' element's elevation band can be tested against them.
        Dim elebox As BoundingBoxXYZ = curEle.get_BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        Dim upH As Double = elebox.Max.Z * 304.8
        Dim downH As Double = elebox.Min.Z * 304.8

        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each crossgirder1 As Element In colCrossGirder
                ' These are Integer variables, so the Double results assigned below are rounded to
                ' whole millimetres.
                Dim girderTopOffset As Integer = 0
                Dim girderBottomOffset As Integer = 0

                Dim areaLayerGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossgirder1)

                If Not areaLayerGraphy Is Nothing Then
                    ' A coefficient within 0.0001 of 1 takes absolute top and bottom heights
                    ' directly. Any other value rebuilds the band from the bounding-box midpoint
                    ' and the girder height.
                    Dim gridXS As Double = GriderClass.GetGirderXS(areaLayerGraphy, crossgirder1)     '梁系数
                    If Math.Abs(gridXS - 1) < 0.0001 Then
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossgirder1, girderBottomOffset, girderTopOffset)
                    Else
                        Dim GirderPly As Integer = 0   '不含粉刷层 
                        Dim girderelebox As BoundingBoxXYZ = crossgirder1.get_BoundingBox(m_doc.GetElement(crossgirder1.OwnerViewId))
                        Dim girderUpH As Double = girderelebox.Max.Z * 304.8
                        Dim girderDownH As Double = girderelebox.Min.Z * 304.8
                        Dim midZ As Double = (girderUpH + girderDownH) / 2
                        MemoryProperDataClass.GetGriderHeight(m_doc, crossgirder1, GirderPly, Nothing, m_app)
                        girderTopOffset = midZ + GirderPly / 2
                        girderBottomOffset = midZ - GirderPly / 2

                        ' The rebuilt band is slid so its top meets the wall top. For example,
                        ' with a wall top of 3000, a girder box of 2600 to 3400 and a height of
                        ' 500, the band is 3250 to 2750, deltH is -250, and the final band is 3000
                        ' to 2500.
                        Dim deltH As Double = upH - girderTopOffset
                        girderTopOffset += deltH
                        girderBottomOffset += deltH
                    End If
                    ' Nothing is passed for the thickness argument because only whether the two
                    ' elevation ranges meet matters here.
                    If IsCross(upH,
                               downH,
                               girderTopOffset,
                               girderBottomOffset,
                               Nothing) Then

                        Dim girderWidth As Integer = 0
                        Dim girderHeight As Integer = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, crossgirder1, girderHeight, girderWidth, m_app)

                        ' Half the girder width is passed to GetAreaObj to build the plan region
                        ' from the girder's line graphy. A Nothing result drops the girder.
                        Dim girderGraphy As GraphicsBlock = GetAreaObj(areaLayerGraphy, girderWidth / 2)

                        If Not girderGraphy Is Nothing Then
                            ' Only girders whose region overlaps the wall region in plan are
                            ' recorded, carrying the adjusted top and bottom heights.
                            If OverlayClass.IsOverGraphy1(wallAreaGraphy, girderGraphy) Then
                                oneLevelAreaGraphy = New LevelAreaGraphy
                                oneLevelAreaGraphy.areaGraphy = girderGraphy
                                oneLevelAreaGraphy.upheight = girderTopOffset
                                oneLevelAreaGraphy.downheight = girderBottomOffset
                                oneLevelAreaGraphy.elem = crossgirder1
                                colAreaGraphy.Add(oneLevelAreaGraphy)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ' Crossing walls use the same coefficient test as girders, but read absolute heights
        ' through the pole routine. The rebuilt band is rounded with CInt before being shifted to
        ' the wall top.
        If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count > 0 Then '-处理与墙相交
            Dim wall1Graphy As GraphicsBlock = wallAreaGraphy
            For Each crosswall As Element In colCrossTWall

                Dim walltopOffset As Double = 0
                Dim wallbottomOffset As Double = 0

                Dim areaLayerGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crosswall)

                If Not areaLayerGraphy Is Nothing Then
                    Dim wallXS As Double = GriderClass.GetGirderXS(areaLayerGraphy, crosswall)   '墙系数
                    Dim bottomface As Face = CalcGeometry3D.GetBottomFace(crosswall, True)
                    Dim topface As Face = CalcGeometry3D.GetTopFace(crosswall, True)
                    If Math.Abs(wallXS - 1) < 0.0001 Then
                        MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crosswall, walltopOffset, wallbottomOffset)
                    Else
                        Dim WallPly As Integer = 0   '不含粉刷层 
                        Dim girderelebox As BoundingBoxXYZ = crosswall.get_BoundingBox(m_doc.GetElement(crosswall.OwnerViewId))
                        Dim girderUpH As Double = girderelebox.Max.Z * 304.8
                        Dim girderDownH As Double = girderelebox.Min.Z * 304.8
                        Dim midZ As Double = (girderUpH + girderDownH) / 2
                        MemoryProperDataClass.GetGriderHeight(m_doc, crosswall, WallPly, Nothing, m_app)
                        ' For example, a box of 0 to 3000 with a height value of 200 gives 1600 to
                        ' 1400. With a wall top of 2800, deltH is 1200, so the band becomes 2800
                        ' to 2600.
                        walltopOffset = CInt(midZ + WallPly / 2)
                        wallbottomOffset = CInt(midZ - WallPly / 2)


                        Dim deltH As Double = upH - walltopOffset
                        walltopOffset += deltH
                        wallbottomOffset += deltH
                    End If
                    If IsCross(upH,
                               downH,
                               walltopOffset,
                               wallbottomOffset,
                               Nothing) Then
                        Dim curPlyWall As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, crosswall)
                        ' The plan region is built from the line graphy using half the wall type's
                        ' thickness.
                        Dim wallRoomLayerGraphy As GraphicsBlock = GetAreaObj(areaLayerGraphy, curPlyWall / 2)

                        If Not wallRoomLayerGraphy Is Nothing Then
                            ' Besides overlapping the current wall in plan, the crossing wall is
                            ' dropped when IsAreaFullContain holds for its region against the
                            ' current wall's region.
                            If OverlayClass.IsOverGraphy1(wall1Graphy, wallRoomLayerGraphy) AndAlso Not LayerObjectClass.IsAreaFullContain(wallRoomLayerGraphy, wall1Graphy) Then

                                oneLevelAreaGraphy = New LevelAreaGraphy
                                oneLevelAreaGraphy.areaGraphy = wallRoomLayerGraphy
                                oneLevelAreaGraphy.upheight = walltopOffset
                                oneLevelAreaGraphy.downheight = wallbottomOffset
                                oneLevelAreaGraphy.elem = crosswall
                                colAreaGraphy.Add(oneLevelAreaGraphy)
                            End If
                        End If

                    End If
                End If
            Next
        End If

        '处理与标准层立柱相交的情况------------------------------------------------
        If Not colCrossPole Is Nothing Then
            ' Posts skip the elevation test. Their absolute heights are recorded as they are, and
            ' a post is kept only if its area region exists, has positive area, and overlaps the
            ' wall.
            For Each crosspole As Element In colCrossPole
                Dim curJudgement As Judgement = New Judgement
                Dim areaUpOffset As Integer = 0
                Dim areaDownOffset As Integer = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crosspole, areaUpOffset, areaDownOffset)

                Dim areaGraphy As GraphicsBlock = Nothing
                If MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crosspole, areaGraphy) Then

                    If Not areaGraphy Is Nothing AndAlso areaGraphy.CalcArea() > 0 Then
                        If OverlayClass.IsOverGraphy1(areaGraphy, wallAreaGraphy) Then '柱子要跟墙有接触

                            oneLevelAreaGraphy = New LevelAreaGraphy
                            oneLevelAreaGraphy.areaGraphy = areaGraphy
                            oneLevelAreaGraphy.upheight = areaUpOffset
                            oneLevelAreaGraphy.downheight = areaDownOffset
                            oneLevelAreaGraphy.elem = crosspole
                            colAreaGraphy.Add(oneLevelAreaGraphy)
                        End If

                    End If
                End If
            Next
        End If

        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then

            For Each CrossFloor As Element In colCrossFloor

                '获取floor顶标高和底标高
                Dim plyFloor As Double = 1
                Dim topOffset As Integer = 0
                Dim bottomOffset As Integer = 0

                ' Family instances keep the coefficient at 1 and so always take the
                ' absolute-height branch.
                If Not TypeOf (CrossFloor) Is FamilyInstance Then
                    plyFloor = BoardClass.GetBoardXS(CrossFloor.Document, m_app, CrossFloor, False)
                End If

                ' A coefficient within 0.0001 of 1 reads absolute top and bottom heights.
                ' Otherwise the band is centred on the floor's bounding box.
                If Math.Abs(plyFloor - 1) < 0.0001 Then '非等跨自由板
                    MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, CrossFloor, topOffset, bottomOffset)

                Else
                    Dim floorPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, CrossFloor)

                    Dim floorbox As BoundingBoxXYZ = CrossFloor.get_BoundingBox(m_doc.GetElement(CrossFloor.OwnerViewId))
                    Dim floorupH As Double = floorbox.Max.Z * 304.8
                    Dim floorDownH As Double = floorbox.Min.Z * 304.8
                    ' A zero type thickness falls back to the full bounding-box extents.
                    If floorPly = 0 Then
                        topOffset = floorupH
                        bottomOffset = floorDownH

                    Else
                        ' For example, a box of 2900 to 3100 with a thickness of 120 gives a top
                        ' of 3060 and a bottom of 2940. Unlike girders and walls, floor bands are
                        ' not shifted to the wall top.
                        topOffset = (floorupH + floorDownH + floorPly) / 2
                        bottomOffset = (floorupH + floorDownH - floorPly) / 2  '相交的楼板不能再取精装修厚度

                    End If

                End If
                If IsCross(upH,
                           downH,
                           topOffset,
                           bottomOffset,
                           Nothing) Then
                    ' The floor's bottom area region is the plan shape compared with the wall. A
                    ' floor with no such region is skipped.
                    Dim areaGraphy As GraphicsBlock = GetBoardBottomAreaObj(CrossFloor)
                    If Not areaGraphy Is Nothing Then
                        If OverlayClass.IsOverGraphy1(wallAreaGraphy, areaGraphy) Then
                            oneLevelAreaGraphy = New LevelAreaGraphy
                            oneLevelAreaGraphy.areaGraphy = areaGraphy
                            oneLevelAreaGraphy.upheight = topOffset
                            oneLevelAreaGraphy.downheight = bottomOffset
                            oneLevelAreaGraphy.elem = CrossFloor
                            colAreaGraphy.Add(oneLevelAreaGraphy)

                        End If
                    End If
                End If

            Next
        End If
        ' Items come out in the order girders, walls, posts, floors, and the caller reorders them
        ' by elevation before filtering.
        Return colAreaGraphy

    End Function

End Class
