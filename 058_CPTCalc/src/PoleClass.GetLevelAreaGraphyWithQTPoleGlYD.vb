' Collects, for one host element, the plan outlines of nearby members whose height range crosses
' the host and whose outline overlaps the host's area outline. Each kept outline is tagged with
' its top and bottom heights in millimetres, its element id and a priority number. The single
' function works through eight cross collections in a fixed order: floors, girders, GirderInfo
' girders, QT poles, MCD openings, Ql, Gl and YD. It then appends the poleWallGirderAreaParam
' entries. Each pass filters by the xs coefficient rule, works out heights, tests vertical overlap
' with IsCross, builds a GraphicsBlock area and keeps it only when OverlayClass.IsOverGraphy1
' reports overlap with areaGraphy. Openings inside kept floors go out through
' colFloorHoleLevelGraphy instead of the returned list.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CptLib
Imports CptLib.GeometryClass
Imports ElevationLib
Imports GraphicsMathLib
Imports Graphics2DLib

Partial Public Class PoleClass
    Inherits BaseGraphy


    ''' <summary>
    ''' Returns one OverObjClass per overlapping member, with priority set by source: 1 parameters,
    ''' 2 girders, 3 GirderInfo girders, 4 floors, 5 QT poles, 6 MCD and MLC openings, 7 Ql, 8 Gl, 9
    ''' YD. hostUpheight and hostDownheight bound the host vertically. areaGraphy is the plan
    ''' outline that every candidate must overlap. colFloorHoleLevelGraphy is an output that
    ''' receives the floor openings.
    ''' </summary>
    Private Function GetLevelAreaGraphy(ByVal host As Element, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock, ByVal hostUpheight As Double, ByVal hostDownheight As Double, ByVal poleWallGirderAreaParam As List(Of OverObjClass),
                                                   ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection, ByVal colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossQTpole As Collection,
                                                   ByVal colCrossMCD As Collection,
                                                   ByVal colCrossQl As Collection, ByVal colCrossGl As Collection, ByVal colCrossYD As Collection,
                                                   ByRef colFloorHoleLevelGraphy As List(Of OverObjClass)) As List(Of OverObjClass)

        ' Result list, filled in collection order, so entries of a lower priority number are not
        ' necessarily first.
        Dim tList As New List(Of OverObjClass)
        ' When all eight cross collections are Nothing or empty, the empty list comes back at once
        ' and colFloorHoleLevelGraphy keeps whatever the caller passed in. poleWallGirderAreaParam
        ' is not part of this test, so its entries are returned only when at least one cross
        ' collection has items.
        If IsNothing(colCrossFloor) OrElse colCrossFloor.Count = 0 Then
            If IsNothing(colCrossGirder) OrElse colCrossGirder.Count = 0 Then

                If IsNothing(colCrossMCD) OrElse colCrossMCD.Count = 0 Then
                    If IsNothing(colCrossQTpole) OrElse colCrossQTpole.Count = 0 Then
                        If IsNothing(colCrossQl) OrElse colCrossQl.Count = 0 Then
                            If IsNothing(colCrossGl) OrElse colCrossGl.Count = 0 Then
                                If IsNothing(colCrossYD) OrElse colCrossYD.Count = 0 Then
                                    If IsNothing(colCrossRFQGirder) OrElse colCrossRFQGirder.Count = 0 Then
                                        Return tList
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Reset here, past the early return, so hole results never mix with a previous call's
        ' contents.
        colFloorHoleLevelGraphy = New List(Of OverObjClass)

        ' One GriderClass instance is shared by the floor hole lookup and every
        ' GetExtendGirderLocation call below.
        Dim girClass As New GriderClass
        Dim hostComponentClassName As String = MemoryProperDataClass.GetComponentClassName(host, m_doc, ColumnClassName)
        If IsNothing(colCrossFloor) = False AndAlso colCrossFloor.Count > 0 Then
            ' Floors: a floor is kept when its height band crosses the host and its bottom outline
            ' overlaps areaGraphy. Only a kept floor has its openings examined.
            For Each crossElem As Element In colCrossFloor
                Dim crossFlrXS As Double = 1
                ' Family-instance floors keep a coefficient of 1. Only other board elements ask
                ' BoardClass.GetBoardXS for theirs.
                If TypeOf crossElem Is FamilyInstance = False Then
                    crossFlrXS = BoardClass.GetBoardXS(crossElem.Document, m_app, crossElem, False)
                End If
                ' Skip rule used by every coefficient-based pass: when the host's xs differs from
                ' 1 but the cross element's coefficient is 1 (within 0.0001), the element is
                ' ignored. For example, xs 0.8 with floor 1 is skipped, while xs 0.8 with floor
                ' 0.8, or xs 1 with any floor, goes on to the height test.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(crossFlrXS - 1) < 0.0001 Then

                Else
                    '只有跨度不一致的情况下，再去计算



                    Dim flrUpHeight As Integer = 0
                    Dim flrDwHeight As Integer = 0
                    ' A coefficient of 1 takes the stored absolute top and bottom. Any other
                    ' coefficient derives the band from the element's bounding box and thickness.
                    If Math.Abs(crossFlrXS - 1) < 0.0001 Then
                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, crossElem, flrUpHeight, flrDwHeight)
                    Else
                        ' Thickness is read from the board type, in the same millimetre scale as
                        ' the converted bounding box.
                        Dim ply As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(m_doc, crossElem)
                        ' For a model element OwnerViewId is invalid, so GetElement gives Nothing
                        ' and BoundingBox returns the model-space box.
                        Dim boardBox As BoundingBoxXYZ = crossElem.BoundingBox(m_doc.GetElement(crossElem.OwnerViewId))
                        ' Revit internal lengths are feet; multiplying by 304.8 gives millimetres
                        ' to match the integer heights used elsewhere.
                        Dim pltMax As Double = boardBox.Max.Z * 304.8
                        Dim pltMin As Double = boardBox.Min.Z * 304.8

                        ' With no thickness, the full bounding box extent is used as the band.
                        If ply = 0 Then
                            flrUpHeight = pltMax
                            flrDwHeight = pltMin
                        Else
                            ' Centres a band of the type thickness on the box's mid-height. For
                            ' example, max 3000, min 2800 and ply 120 give top 2960 and bottom
                            ' 2840. Assignment to Integer rounds to the nearest whole number, with
                            ' halves going to even.
                            flrUpHeight = (pltMax + pltMin + ply) / 2
                            flrDwHeight = (pltMax + pltMin - ply) / 2
                        End If

                    End If
                    ' Arguments go host first, floor second. The girder-style passes below pass
                    ' the cross element first.
                    If IsCross(hostUpheight, hostDownheight, flrUpHeight, flrDwHeight) Then
                        ' The floor's bottom outline is the plan shape tested against areaGraphy.
                        ' A Nothing result drops the floor.
                        Dim flrAreaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(crossElem)
                        If IsNothing(flrAreaObj) = False Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, flrAreaObj) Then
                                ' Floor entry carries the floor's own height band and id.
                                Dim levelHoleInfor As New OverObjClass
                                levelHoleInfor.obj = flrAreaObj
                                levelHoleInfor.upHeight = flrUpHeight
                                levelHoleInfor.downHeight = flrDwHeight
                                levelHoleInfor.id = crossElem.Id.IntegerValue
                                ' Floors rank 4, between GirderInfo girders (3) and QT poles (5).
                                levelHoleInfor.priority = 4
                                tList.Add(levelHoleInfor)

                                ' Openings of the same floor are fetched only after the floor
                                ' itself overlaps, so holes of non-overlapping floors are never
                                ' reported.
                                Dim colFloorHoleInfor As Collection = girClass.GetHoleObj(m_doc, m_app, crossElem)
                                '处理每个洞
                                If IsNothing(colFloorHoleInfor) = False AndAlso colFloorHoleInfor.Count > 0 Then
                                    ' Each opening outline overlapping areaGraphy is recorded,
                                    ' even one only partly inside.
                                    For Each loopFloorHole As GraphicsBlock In colFloorHoleInfor
                                        '只要边界有相交 先不管相交部分是否是完全在内部
                                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, loopFloorHole) Then
                                            '将相交的洞口放到返回结果
                                            Dim levelHoleInfor1 As New OverObjClass
                                            levelHoleInfor1.obj = loopFloorHole
                                            levelHoleInfor1.upHeight = flrUpHeight
                                            levelHoleInfor1.downHeight = flrDwHeight
                                            levelHoleInfor1.id = crossElem.Id.IntegerValue
                                            levelHoleInfor1.priority = 4
                                            ' Hole entries reuse the parent floor's heights and
                                            ' id, so a caller can match each hole to its floor
                                            ' entry in the main list.
                                            colFloorHoleLevelGraphy.Add(levelHoleInfor1)
                                        End If
                                    Next
                                End If
                            End If

                        End If
                    End If
                End If
            Next
        End If


        ' Girders: same coefficient rule, but the coefficient comes from the location line and
        ' only curve-located elements get one. Others stay at 1.
        If IsNothing(colCrossGirder) = False AndAlso colCrossGirder.Count > 0 Then
            For Each crossElem As Element In colCrossGirder
                Dim crossGirderXS As Double = 1
                ' Point-located or unlocated elements skip GetGirderXS and are treated as
                ' coefficient 1.
                If TypeOf crossElem.Location Is LocationCurve Then
                    crossGirderXS = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, crossElem), crossElem)
                End If
                ' Same skip rule as the floor pass: a host xs other than 1 against a girder
                ' coefficient of 1 ignores the girder.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(crossGirderXS - 1) < 0.0001 Then

                Else

                    '只有跨度不一致的情况下，再去计算
                    Dim flrUpHeight As Integer = 0
                    Dim flrDwHeight As Integer = 0
                    If Math.Abs(crossGirderXS - 1) < 0.0001 Then
                        ' This call receives the bottom height before the top height, the reverse
                        ' of the floor and pole calls.
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossElem, flrDwHeight, flrUpHeight)
                    Else

                        Dim ply As Double = 0
                        ' Here the girder height from GetGriderHeight plays the role of the board
                        ' thickness in the midpoint band below.
                        MemoryProperDataClass.GetGriderHeight(m_doc, crossElem, ply)
                        ' Same model-space box and feet-to-millimetre conversion as the floor
                        ' pass.
                        Dim boardBox As BoundingBoxXYZ = crossElem.BoundingBox(m_doc.GetElement(crossElem.OwnerViewId))
                        Dim pltMax As Double = boardBox.Max.Z * 304.8
                        Dim pltMin As Double = boardBox.Min.Z * 304.8

                        If ply = 0 Then
                            flrUpHeight = pltMax
                            flrDwHeight = pltMin
                        Else
                            ' Same centring as for floors. For example, max 4000, min 3200 and
                            ' height 600 give top 3900 and bottom 3300.
                            flrUpHeight = (pltMax + pltMin + ply) / 2
                            flrDwHeight = (pltMax + pltMin - ply) / 2
                        End If

                    End If
                    ' Arguments go girder first, host second.
                    If IsCross(flrUpHeight, flrDwHeight, hostUpheight, hostDownheight) Then
                        '先获取请的轮廓线
                        Dim crosElemLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossElem)
                        ' The whole colCrossGirder collection is passed with the line, so the
                        ' extension can draw on the other girders in the same set. A Nothing
                        ' result drops the girder.
                        crosElemLineObj = girClass.GetExtendGirderLocation(crosElemLineObj, crossElem, colCrossGirder)
                        If IsNothing(crosElemLineObj) = False Then
                            Dim leftHeight As Integer = 0
                            ' Second GetGriderHeight form, used only to fill leftHeight. Half of
                            ' it is the offset given to GetAreaObj.
                            MemoryProperDataClass.GetGriderHeight(m_doc, crossElem, 0, leftHeight, m_app)
                            '获取梁的轮廓线  上

                            Dim crosElemAreaObj As GraphicsBlock = GetAreaObj(crosElemLineObj, CDbl(leftHeight / 2))
                            '判断是否相交
                            If IsNothing(crosElemAreaObj) = False Then
                                ' Only girders whose built outline overlaps the host area are
                                ' reported, at priority 2.
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, crosElemAreaObj) Then
                                    '将相交的梁放到返回结果
                                    Dim levelGirderInfor As New OverObjClass
                                    levelGirderInfor.obj = crosElemAreaObj
                                    levelGirderInfor.upHeight = flrUpHeight
                                    levelGirderInfor.downHeight = flrDwHeight
                                    levelGirderInfor.id = crossElem.Id.IntegerValue
                                    ' Girders rank 2, just after the passed-in parameters (1).
                                    levelGirderInfor.priority = 2
                                    tList.Add(levelGirderInfor)
                                End If
                            End If
                        End If
                    End If
                End If

            Next
        End If


        ' GirderInfo girders come with precomputed heights, line and area, so no Revit lookups
        ' happen in this pass.
        If IsNothing(colCrossRFQGirder) = False AndAlso colCrossRFQGirder.Count > 0 Then
            For Each girInfor As GirderInfo In colCrossRFQGirder
                '注意 xs并且不一致 还是不选中
                Dim crossGirderXS As Double = 1
                ' crossGirderXS is fixed at 1 here, so every entry is skipped whenever the host xs
                ' differs from 1. When xs is 1, all entries go on to the height test.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(crossGirderXS - 1) < 0.0001 Then
                Else

                    ' Stored heights are copied into Integer locals, matching the types the other
                    ' passes give IsCross.
                    Dim crossGirderUpHeight As Integer = girInfor.upHeight
                    Dim crossGirderDwHeight As Integer = girInfor.downHeight
                    If IsCross(crossGirderUpHeight, crossGirderDwHeight, hostUpheight, hostDownheight) Then
                        ' lineObj only gates the entry. The area actually tested and stored is the
                        ' precomputed areaObj.
                        If IsNothing(girInfor.lineObj) = False Then
                            Dim crosElemAreaObj As GraphicsBlock = girInfor.areaObj
                            '判断是否相交
                            If IsNothing(crosElemAreaObj) = False Then
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, crosElemAreaObj) Then
                                    '将相交的梁放到返回结果
                                    Dim levelGirderInfor As New OverObjClass
                                    levelGirderInfor.obj = crosElemAreaObj
                                    levelGirderInfor.upHeight = crossGirderUpHeight
                                    levelGirderInfor.downHeight = crossGirderDwHeight
                                    ' GirderInfo girders rank 3 and keep the id recorded in the
                                    ' GirderInfo, not an Element id.
                                    levelGirderInfor.priority = 3
                                    levelGirderInfor.id = girInfor.id
                                    tList.Add(levelGirderInfor)
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' QT poles: no coefficient filter. Any pole whose absolute top and bottom cross the host
        ' and whose plan area overlaps is kept.
        If IsNothing(colCrossQTpole) = False AndAlso colCrossQTpole.Count <> 0 Then
            For Each crossPole As Element In colCrossQTpole
                '获取柱的顶底高度
                Dim poleUpheight As Integer = 0
                Dim poleDownheight As Integer = 0
                ' Fills poleUpheight and poleDownheight in top-then-bottom order.
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, crossPole, poleUpheight, poleDownheight)
                ' Host first, pole second, as in the floor pass.
                If IsCross(hostUpheight, hostDownheight, poleUpheight, poleDownheight) Then
                    '获取相交的柱的面
                    Dim CrossAreaObj As GraphicsBlock = Nothing
                    ' The pole's plan area is returned through the last argument and tested
                    ' directly against areaGraphy.
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossPole, CrossAreaObj)
                    If OverlayClass.IsOverGraphy1(areaGraphy, CrossAreaObj) Then
                        Dim levelPoleInfor As New OverObjClass
                        levelPoleInfor.obj = CrossAreaObj
                        levelPoleInfor.upHeight = poleUpheight
                        levelPoleInfor.downHeight = poleDownheight
                        levelPoleInfor.id = crossPole.Id.IntegerValue
                        ' QT poles rank 5.
                        levelPoleInfor.priority = 5
                        tList.Add(levelPoleInfor)
                    End If
                End If
            Next
        End If

        ' MCD elements: each needs a host, taken from FamilyInstance.Host or Opening.Host.
        ' Elements of any other type, or without a host, are skipped.
        If IsNothing(colCrossMCD) = False AndAlso colCrossMCD.Count <> 0 Then
            For Each crossElemHost As Element In colCrossMCD
                '获取宿主的厚度
                Dim wallply As Integer = 0
                Dim hostElem As Element = Nothing
                ' Only these two types expose a host here; anything else leaves hostElem Nothing.
                If TypeOf crossElemHost Is FamilyInstance Then
                    hostElem = CType(crossElemHost, FamilyInstance).Host
                ElseIf TypeOf crossElemHost Is Opening Then
                    hostElem = CType(crossElemHost, Opening).Host
                End If
                ' Without a host no wall thickness is available, so the element contributes
                ' nothing.
                If IsNothing(hostElem) = False Then
                    ' The host wall's type thickness becomes the full width of the outline built
                    ' around the opening's centre line.
                    wallply = MemoryProperDataClass.GetWallPlyByType(m_doc, hostElem)

                    Dim temUp As Double = 0
                    Dim temDown As Double = 0
                    ' Real top and bottom arrive as Double and are rounded into Integer on the
                    ' next lines before the crossing test.
                    MemoryProperDataClass.GetMCDRealUDHeight(m_doc, crossElemHost, temUp, temDown)
                    Dim crossMCDUpHeight As Integer = temUp
                    Dim crossMCDDwHeight As Integer = temDown

                    ' Elements whose band misses the host are dropped before any outline is built.
                    If IsCross(hostUpheight, hostDownheight, crossMCDUpHeight, crossMCDDwHeight) = False Then Continue For

                    ' Elements classed as MLC are handled through their own location lines and
                    ' never reach the door, window or hole path below.
                    If MemoryProperDataClass.GetComponentClassName(crossElemHost, crossElemHost.Document, ColumnClassName) = MLCClassName Then
                        Dim colMLCLineGraphy As Collection = BaseGraphy.ConstructMLCLocation(m_doc, crossElemHost)
                        ' Each MLC line carries its own top and bottom, so one element can add
                        ' several entries with different heights.
                        For Each loopMLCLine As LevelLineGraphy In colMLCLineGraphy
                            ' Half the wall thickness as offset. For example, a 200 wall gives 100
                            ' and an odd 205 gives 102.5, since "/" keeps the fraction.
                            Dim crossMLCLineGraphy As GraphicsBlock = BaseGraphy.GetAreaObj(loopMLCLine.lineGraphy, CDbl(wallply / 2))
                            If IsNothing(crossMLCLineGraphy) = False Then
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, crossMLCLineGraphy) Then
                                    Dim levelMLCInfor As New OverObjClass
                                    levelMLCInfor.obj = crossMLCLineGraphy
                                    ' MLC entries take the line's heights, not the element-level
                                    ' temUp and temDown used in the crossing test.
                                    levelMLCInfor.upHeight = loopMLCLine.upheight
                                    levelMLCInfor.downHeight = loopMLCLine.downheight
                                    levelMLCInfor.id = crossElemHost.Id.IntegerValue
                                    levelMLCInfor.priority = 6
                                    tList.Add(levelMLCInfor)
                                End If
                            End If

                        Next
                        ' Skips the door, window and hole outline so MLC elements are not reported
                        ' twice.
                        Continue For
                    End If
                    '门窗，预埋孔洞
                    '首先生成宿主插入点中心线
                    Dim hostLineObj As GraphicsBlock = Nothing
                    ' Openings and door or window instances build their centre line differently. A
                    ' Nothing line drops the element.
                    If TypeOf crossElemHost Is Autodesk.Revit.DB.Opening Then
                        hostLineObj = BaseGraphy.ConstructHoleLocation(m_doc, crossElemHost)
                    Else
                        hostLineObj = BaseGraphy.ConstructDoorWindowLocation(m_doc, crossElemHost)
                    End If
                    If Not IsNothing(hostLineObj) Then
                        '获取宿主轮廓线 上面部分
                        Dim hostAreaObj As GraphicsBlock = GetAreaObj(hostLineObj, CDbl(wallply / 2))
                        If IsNothing(hostAreaObj) = False Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, hostAreaObj) Then
                                Dim crossElemInfor As New OverObjClass
                                crossElemInfor.obj = hostAreaObj
                                ' Door, window and hole entries keep the rounded element-level
                                ' heights at priority 6, the same rank as MLC entries.
                                crossElemInfor.upHeight = crossMCDUpHeight
                                crossElemInfor.downHeight = crossMCDDwHeight
                                crossElemInfor.priority = 6
                                crossElemInfor.id = crossElemHost.Id.IntegerValue
                                tList.Add(crossElemInfor)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Ql elements: same coefficient and height logic as the girder pass. When no extended line
        ' is available, the element's own plan area is used instead of dropping it.
        If IsNothing(colCrossQl) = False AndAlso colCrossQl.Count <> 0 Then
            For Each crossQl As Element In colCrossQl
                Dim crossGirderXS As Double = 1
                If TypeOf crossQl.Location Is LocationCurve Then
                    crossGirderXS = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, crossQl), crossQl)
                End If
                ' Same skip rule: a host xs other than 1 with a Ql coefficient of 1 ignores the
                ' element.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(crossGirderXS - 1) < 0.0001 Then

                Else


                    Dim flrUpHeight As Integer = 0
                    Dim flrDwHeight As Integer = 0
                    If Math.Abs(crossGirderXS - 1) < 0.0001 Then
                        ' Bottom before top, as in the girder pass.
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossQl, flrDwHeight, flrUpHeight)
                    Else
                        Dim ply As Double = 0
                        ' Explicit Nothing for the optional arguments is the same request as the
                        ' shorter girder form: only the height into ply.
                        MemoryProperDataClass.GetGriderHeight(m_doc, crossQl, ply, Nothing, Nothing)
                        Dim boardBox As BoundingBoxXYZ = crossQl.BoundingBox(m_doc.GetElement(crossQl.OwnerViewId))
                        Dim pltMax As Double = boardBox.Max.Z * 304.8
                        Dim pltMin As Double = boardBox.Min.Z * 304.8

                        If ply = 0 Then
                            flrUpHeight = pltMax
                            flrDwHeight = pltMin
                        Else
                            flrUpHeight = (pltMax + pltMin + ply) / 2
                            flrDwHeight = (pltMax + pltMin - ply) / 2
                        End If
                    End If
                    If IsCross(flrUpHeight, flrDwHeight, hostUpheight, hostDownheight) Then

                        Dim qlLineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossQl)
                        ' Extension sees the other Ql members as its collection.
                        qlLineObj = girClass.GetExtendGirderLocation(qlLineObj, crossQl, colCrossQl)
                        Dim qlAreaObj As GraphicsBlock = Nothing
                        ' Fallback: a Nothing line makes GetComponentAreaGraphy supply the outline
                        ' through its last argument.
                        If IsNothing(qlLineObj) Then
                            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossQl, qlAreaObj)
                        Else

                            Dim leftHeight As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, crossQl, 0, leftHeight, m_app)
                            ' Offset of half leftHeight. For example, leftHeight 300 gives 150.
                            qlAreaObj = GetAreaObj(qlLineObj, CDbl(leftHeight / 2))
                        End If

                        If IsNothing(qlAreaObj) = False Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, qlAreaObj) Then
                                Dim levelQlInfor As New OverObjClass
                                levelQlInfor.obj = qlAreaObj
                                levelQlInfor.upHeight = flrUpHeight
                                levelQlInfor.downHeight = flrDwHeight
                                levelQlInfor.id = crossQl.Id.IntegerValue
                                ' Ql entries rank 7.
                                levelQlInfor.priority = 7
                                tList.Add(levelQlInfor)
                            End If
                        End If
                    End If
                End If

            Next
        End If


        ' Gl elements: same structure as the Ql pass, with fallback to the component area.
        If IsNothing(colCrossGl) = False AndAlso colCrossGl.Count <> 0 Then
            For Each crossGl As Element In colCrossGl
                '获取封板的顶底高度
                Dim crossGirderXS As Double = 1
                If TypeOf crossGl.Location Is LocationCurve Then
                    crossGirderXS = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, crossGl), crossGl)
                End If
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(crossGirderXS - 1) < 0.0001 Then

                Else
                    Dim crossGLUpHeight As Integer = 0
                    Dim crossGlDwHeight As Integer = 0

                    If Math.Abs(crossGirderXS - 1) < 0.0001 Then
                        ' Bottom before top, matching the other QF-height calls.
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossGl, crossGlDwHeight, crossGLUpHeight)
                    Else
                        Dim ply As Double = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, crossGl, ply)
                        Dim boardBox As BoundingBoxXYZ = crossGl.BoundingBox(m_doc.GetElement(crossGl.OwnerViewId))
                        Dim pltMax As Double = boardBox.Max.Z * 304.8
                        Dim pltMin As Double = boardBox.Min.Z * 304.8

                        If ply = 0 Then
                            crossGLUpHeight = pltMax
                            crossGlDwHeight = pltMin
                        Else
                            crossGLUpHeight = (pltMax + pltMin + ply) / 2
                            crossGlDwHeight = (pltMax + pltMin - ply) / 2
                        End If
                    End If

                    If IsCross(crossGLUpHeight, crossGlDwHeight, hostUpheight, hostDownheight) Then
                        '获取与之相交的封板的实际信息线
                        Dim gLInfor As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossGl)
                        ' Extension draws on the Gl collection only.
                        gLInfor = girClass.GetExtendGirderLocation(gLInfor, crossGl, colCrossGl)
                        Dim gLAreaObj As GraphicsBlock = Nothing
                        ' No extended line means the element's own plan area is tested.
                        If IsNothing(gLInfor) Then
                            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossGl, gLAreaObj)
                        Else
                            Dim leftHeight As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, crossGl, 0, leftHeight, m_app)
                            gLAreaObj = GetAreaObj(gLInfor, CDbl(leftHeight / 2))
                        End If



                        If IsNothing(gLAreaObj) = False Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, gLAreaObj) Then
                                Dim levelGLInfor As New OverObjClass
                                levelGLInfor.obj = gLAreaObj
                                levelGLInfor.upHeight = crossGLUpHeight
                                levelGLInfor.downHeight = crossGlDwHeight
                                levelGLInfor.id = crossGl.Id.IntegerValue
                                ' Gl entries rank 8.
                                levelGLInfor.priority = 8
                                tList.Add(levelGLInfor)

                            End If
                        End If
                    End If
                End If

            Next
        End If

        ' YD elements: same structure as the Ql and Gl passes, giving the last and highest
        ' priority number.
        If IsNothing(colCrossYD) = False AndAlso colCrossYD.Count <> 0 Then
            For Each crossYD As Element In colCrossYD
                Dim crossGirderXS As Double = 1
                If TypeOf crossYD.Location Is LocationCurve Then
                    crossGirderXS = GriderClass.GetGirderXS(Graphics2D.GetLocationGraphy(m_doc, m_app, crossYD), crossYD)
                End If
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(crossGirderXS - 1) < 0.0001 Then

                Else
                    Dim ydUpHeight As Integer = 0
                    Dim ydDownHeight As Integer = 0
                    If Math.Abs(crossGirderXS - 1) < 0.0001 Then
                        ' Bottom height is filled first, then top.
                        MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, crossYD, ydDownHeight, ydUpHeight)
                    Else
                        Dim ply As Double = 0
                        MemoryProperDataClass.GetGriderHeight(m_doc, crossYD, ply)
                        Dim boardBox As BoundingBoxXYZ = crossYD.BoundingBox(m_doc.GetElement(crossYD.OwnerViewId))
                        Dim pltMax As Double = boardBox.Max.Z * 304.8
                        Dim pltMin As Double = boardBox.Min.Z * 304.8

                        If ply = 0 Then
                            ydUpHeight = pltMax
                            ydDownHeight = pltMin
                        Else
                            ydUpHeight = (pltMax + pltMin + ply) / 2
                            ydDownHeight = (pltMax + pltMin - ply) / 2
                        End If
                    End If

                    If IsCross(ydUpHeight, ydDownHeight, hostUpheight, hostDownheight) Then
                        Dim lineObj As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, crossYD)
                        ' Extension uses the YD collection as its neighbour set.
                        lineObj = girClass.GetExtendGirderLocation(lineObj, crossYD, colCrossYD)
                        Dim AreaObjH As GraphicsBlock = Nothing
                        If IsNothing(lineObj) Then
                            MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, crossYD, AreaObjH)
                        Else
                            Dim leftHeight As Integer = 0
                            MemoryProperDataClass.GetGriderHeight(m_doc, crossYD, 0, leftHeight, m_app)
                            AreaObjH = GetAreaObj(lineObj, CDbl(leftHeight / 2))
                        End If


                        If IsNothing(AreaObjH) = False Then
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, AreaObjH) Then

                                Dim levelOverhangInfor As New OverObjClass
                                levelOverhangInfor.obj = AreaObjH
                                levelOverhangInfor.upHeight = ydUpHeight
                                levelOverhangInfor.downHeight = ydDownHeight
                                levelOverhangInfor.id = crossYD.Id.IntegerValue
                                ' YD entries rank 9, the highest number set in this function.
                                levelOverhangInfor.priority = 9
                                tList.Add(levelOverhangInfor)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Caller-supplied outlines are copied into new objects, so the caller's items keep their
        ' own priority while the copies get 1.
        If IsNothing(poleWallGirderAreaParam) = False AndAlso poleWallGirderAreaParam.Count > 0 Then
            For Each loopParam As OverObjClass In poleWallGirderAreaParam
                Dim paraGraphy As New OverObjClass
                paraGraphy.obj = loopParam.obj
                paraGraphy.upHeight = loopParam.upHeight
                paraGraphy.downHeight = loopParam.downHeight
                paraGraphy.id = loopParam.id
                ' Every passed-in entry ranks 1 whatever priority it had before.
                paraGraphy.priority = 1
                tList.Add(paraGraphy)
            Next
        End If

        ' Order is floors, girders, GirderInfo girders, QT poles, MCD, Ql, Gl, YD, then the
        ' parameters. Floor holes are only in colFloorHoleLevelGraphy.
        Return tList

    End Function


End Class
