' Collects and measures the places where crossing floors, girders and related elements cut a
' room-decoration host's line or outline in plan, for elevation quantity deductions.
' GetLevelLineGraphyWithGirderAndBoard keeps the floor and girder elements whose height band
' crosses the host's band. For each, it turns the pieces of the host line that overlap the
' element's outline into LevelLineGraphy records holding that element's top and bottom heights.
' GetNQMDedGirderEndArea groups those records by elevation, removes repeats, and sums length times
' an IsCross factor into girderArea for six element classes. GetLDMColumnSideLen nets outline
' lengths of related elements against an area outline. The methods share PubModule.m_doc, m_app
' and CadObj, and record touched element ids in col3DCheckId, keyed by the id string.
Imports Autodesk.Revit.DB
Imports CADLib
Imports CptLib
Imports EleDataSave
Imports ElevationLib
Imports Graphics2DLib
Imports GraphicsMathLib

Partial Public Class RoomDecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' 获取立面梁的面积
    ''' </summary>
    ''' <param name="colCrossPole"></param>
    ''' <param name="ldm"></param>
    ''' <param name="AreaObj"></param>
    ''' <param name="jqLineObj"></param>
    ''' <param name="col3DCheckId"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetLDMColumnSideLen(colCrossPole As Collection, ldm As Element, AreaObj As GraphicsBlock, jqLineObj As GraphicsBlock, ByRef col3DCheckId As Collection) As Double
        ' Without the line object no overlap can be tested, so the method returns 0 before any
        ' element lookup.
        If jqLineObj Is Nothing Then
            Return 0
        End If

        Dim totalLen As Double = 0

        ' The related elements come from GetLDMRelationPole, and a Nothing or empty result gives
        ' 0.
        Dim colQuantingDet As List(Of Element) = GetLDMRelationPole(colCrossPole, ldm)
        If colQuantingDet Is Nothing OrElse colQuantingDet.Count = 0 Then Return 0

        ' The first element that IsActiveCrossFrameStruct accepts ends the method with
        ' GetFrameStructIntervalLen's result, which discards any length already summed from
        ' earlier elements.
        For Each qj As Element In colQuantingDet
            Dim isInStruct As Boolean = ComponentWithFrame.IsActiveCrossFrameStruct(qj)
            If isInStruct = True Then
                Return GetFrameStructIntervalLen(PubModule.m_doc, qj, jqLineObj, AreaObj)
            End If
            '获取构件的轮廓面积
            Dim qjAreaObj As GraphicsBlock = Nothing
            ' The element outline comes back through the ByRef argument, and outlines that are
            ' missing or have no positive area are skipped.
            ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, qj, qjAreaObj)

            If qjAreaObj Is Nothing Then Continue For
            If qjAreaObj.CalcArea <= 0 Then Continue For

            ' An element outline lying wholly inside AreaObj adds nothing; only outlines that
            ' jqLineObj touches reach the length sums below.
            If LayerObjectClass.IsFullContain(AreaObj, qjAreaObj) Then

            ElseIf OverlayClass.IsLineOverAreaGraphy(jqLineObj, qjAreaObj) Then '挑梁边线跟构件轮廓是否有关系
                ' The element outline pieces outside AreaObj are added and the AreaObj pieces
                ' outside the element outline are subtracted. For example, 800 added and 300
                ' subtracted nets 500, and the running total can go below zero.
                Dim notOverLineObjs2() As GraphicsBlock = Nothing
                Dim notOverLineObjs3() As GraphicsBlock = Nothing

                '获取不相交的轮廓
                OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, qjAreaObj, AreaObj, notOverLineObjs2)

                '获取不相交的房间边线
                OverlayClass.GetNotOverObj1Line(GraphicsMathLib.PubModule.CadObj, AreaObj, qjAreaObj, notOverLineObjs3)

                If notOverLineObjs2 IsNot Nothing Then
                    For ii = 0 To notOverLineObjs2.Length - 1
                        totalLen += notOverLineObjs2(ii).CalcLen
                    Next
                    ' Collection.Add throws on a duplicate key, so the Contains check on the id
                    ' string guards each addition, and col3DCheckId must already exist.
                    If Not col3DCheckId.Contains(qj.Id.IntegerValue.ToString) Then
                        col3DCheckId.Add(qj.Id.IntegerValue, qj.Id.IntegerValue.ToString)
                    End If
                End If

                If notOverLineObjs3 IsNot Nothing Then
                    For ii = 0 To notOverLineObjs3.Length - 1
                        totalLen -= notOverLineObjs3(ii).CalcLen
                    Next
                    If Not col3DCheckId.Contains(qj.Id.IntegerValue.ToString) Then
                        col3DCheckId.Add(qj.Id.IntegerValue, qj.Id.IntegerValue.ToString)
                    End If
                End If
            End If


        Next

        ' This is reached only when no related element was a frame structure, and it returns the
        ' net length rather than an area.
        Return totalLen

    End Function

    ''' <summary>
    ''' 吊顶
    ''' </summary>
    ''' <param name="colQJId">吊顶Id</param>
    Public Sub GetSideFaceCheckContent(colQJId As Collection, ByRef calcResult As CalcResult)
        'NQM天花三维模型按要求进行透明显示。
        If calcResult.col3DCheckDedContent Is Nothing Then calcResult.col3DCheckDedContent = New Collection
        ' CheckContent is filled field by field, and one entry per call carries every id in
        ' colQJId.
        Dim chkContent As CheckContent

        chkContent.name = "吊顶"
        For Each qjId As Integer In colQJId
            ' Each id is appended with a trailing semicolon, so ids 12 then 34 append "12;" then
            ' "34;". Every item must convert to Integer.
            chkContent.id += qjId.ToString & ";"
        Next

        ' One entry is added per call, even when colQJId is empty.
        calcResult.col3DCheckDedContent.Add(chkContent)
    End Sub

    ''' <summary>
    ''' 获取扣减梁端面积
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetNQMDedGirderEndArea(poleDecorate As Element, wlist As Collection, lineGraphy As GraphicsBlock,
                                       mbGirderCondition As Double,
                                       colCrossPole As Collection,
                                       colCrossFloor As Collection,
                                       isDedGirderEnd As Boolean,
                                       girderCondition As Double, isDedGirder As Boolean,
                                       colCrossGirder As Collection, isCalcEdgeOverlay As Boolean,
                                       isUltra As Boolean, ultraCondition As Double, ByRef girderArea As Double, ByRef col3DCheckId As Collection)
        ' Only floors and girders feed this total, so with neither present girderArea is left as
        ' the caller passed it. The method adds to girderArea and never resets it.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
                (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then Return


        Dim up As Integer = 0
        Dim down As Integer = 0
        ' The bottom and top heights of the host decoration fill down and up and bound every
        ' IsCross test below.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, poleDecorate, up, down)
        ' With isUltra the top is replaced so the band spans ultraCondition above the bottom, e.g.
        ' down 2800 and ultraCondition 3000 give up 5800. Because up is Integer, a fractional
        ' result is rounded.
        If isUltra Then
            up = down + ultraCondition
        End If

        Dim lineObj As GraphicsBlock = Nothing
        ' A caller-supplied line takes precedence; otherwise the host's own line graphic is
        ' fetched, and with neither there is nothing to measure.
        If lineGraphy IsNot Nothing Then
            lineObj = lineGraphy
        Else
            lineObj = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(PubModule.m_doc, PubModule.m_app, poleDecorate)
        End If
        If lineObj Is Nothing Then Return
        ' These class names (each key equals its value) and the single "梁" entry in colOrderFilter
        ' are passed to GetOrderObjParamWithoutRepeat to steer its ordering.
        Dim colFilter As New Collection
        colFilter.Add("叠级", "叠级")
        colFilter.Add("栏杆", "栏杆")
        colFilter.Add("扶手", "扶手")
        colFilter.Add("轻钢龙骨", "轻钢龙骨")
        colFilter.Add("带裙龙骨", "带裙龙骨")
        colFilter.Add("半高墙龙骨", "半高墙龙骨")

        Dim colOrderFilter As New Collection
        colOrderFilter.Add("梁", "梁")

        ' Passing xs as 1 makes the xs filter inside keep every element. Passing Nothing for the
        ' hole collection means floor-hole edges are not used here.
        Dim colLevelLine = GetLevelLineGraphyWithGirderAndBoard(poleDecorate, wlist, 1, mbGirderCondition,
                                                                lineObj, colCrossPole, colCrossFloor, isDedGirderEnd,
                                                                girderCondition, isDedGirder, colCrossGirder,
                                                                isCalcEdgeOverlay, Nothing)
        ' The level lines are regrouped by elevation, and each group is de-duplicated separately.
        Dim colQuestCol As Collection = OrderLineGraphysByElevation(colLevelLine)
        If colQuestCol IsNot Nothing Then
            For Each col As Collection In colQuestCol
                If col.Count = 0 Then Continue For
                ' Each LevelLineGraphy is flattened into four consecutive items: line, upheight,
                ' downheight and element id. orderRes is read with the same stride of four, so i+1
                ' to i+3 hold the heights and id.
                Dim col2 As New Collection
                For Each it As LevelLineGraphy In col
                    col2.Add(it.lineGraphy)
                    col2.Add(it.upheight)
                    col2.Add(it.downheight)
                    col2.Add(it.elem.Id.IntegerValue)
                Next
                Dim orderRes As Collection = Nothing
                GetOrderObjParamWithoutRepeat(lineObj, colFilter, colOrderFilter, col2, orderRes)
                If orderRes IsNot Nothing AndAlso orderRes.Count > 0 Then
                    For i = 1 To orderRes.Count Step 4
                        ' Entries with id 0 name no element and are skipped before the element
                        ' lookup.
                        If orderRes(i + 3) = 0 Then
                            Continue For
                        End If
                        Dim linelayer As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(CInt(orderRes(i + 3)))), PubModule.m_doc)

                        Dim jzxs As Integer = 0
                        ' The host's band is compared with the segment's heights, and the jzxs
                        ' value that IsCross fills multiplies the segment length.
                        If IsCross(up, down, orderRes(i + 1), orderRes(i + 2), jzxs) Then
                            ' Only these six classes contribute, e.g. a 1500 segment with jzxs 120
                            ' adds 180000. Other classes that pass IsCross add nothing.
                            If linelayer = "atArchJava|栏杆" OrElse linelayer = "atArchJava|叠级" OrElse linelayer = "atArchJava|扶手" OrElse
                            linelayer = "atArchJava|轻钢龙骨" OrElse linelayer = "atArchJava|带裙龙骨" OrElse linelayer = "atArchJava|半高墙龙骨" Then
                                girderArea += DirectCast(orderRes.Item(i), GraphicsBlock).CalcLen * jzxs
                                ' The id string is the key, so each element is recorded once in
                                ' col3DCheckId.
                                If Not col3DCheckId.Contains(orderRes(i + 3).ToString) Then col3DCheckId.Add(orderRes(i + 3), orderRes(i + 3).ToString)
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 获取层高线及台板、吊顶轮廓
    ''' </summary>
    ''' <param name="host"></param>
    ''' <param name="wlist"></param>
    ''' <param name="xs"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLevelLineGraphyWithGirderAndBoard(host As Element, wlist As Collection, xs As Double, mbGirderCondition As Double,
                                                         lineGraphy As GraphicsBlock, colCrossPole As Collection, colCrossFloor As Collection,
                                                         isDedGirderEnd As Boolean, girderCondition As Double, isDedGirder As Boolean,
                                                         colCrossGirder As Collection, isCalcEdgeOverlay As Boolean, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        ' The hole collection is reset first, so the caller always gets a non-Nothing collection,
        ' even on an early return.
        colFloorHoleLevelGraphy = New Collection
        Dim col As New Collection
        ' An empty result is returned only when floors, girders and poles are all absent.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
                (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso
                (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) Then
            Return col
        End If

        Dim areaObj As GraphicsBlock = Nothing
        ' The host's area outline is the overlap reference, and without it nothing can be tested.
        ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, host, areaObj)
        If areaObj Is Nothing Then Return col

        Dim hostDown As Double = 0
        Dim up As Double = 0
        Dim hostClass As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(host, PubModule.m_doc)
        Dim j As New Judgement
        ' The height source depends on the host class: pole, wall, or any other component.
        ' hostDown and up then bound every IsCross test for floors and girders.
        If j.IsPole(hostClass) Then
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, host, hostDown, up)
        ElseIf j.IsWall(hostClass) Then
            ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, host, hostDown, up)
        Else
            ElevationLib.MemoryProperDataClass.GetComponentElevation(PubModule.m_doc, host, hostDown, up)
        End If
        Dim girderCls As New GriderClass
        Dim battenGraphy As GraphicsBlock = Nothing
        ' When wlist has items, the wall graphic of its first Element replaces areaObj as the
        ' overlap reference. Whether battenGraphy exists also decides the girder edge filtering
        ' further down.
        If wlist IsNot Nothing AndAlso wlist.Count > 0 Then
            battenGraphy = BaseGraphy.GetWallGraphy(DirectCast(wlist(1), Element))
        End If
        If battenGraphy IsNot Nothing Then
            areaObj = battenGraphy
        End If
        ' With an empty or absent wlist the width stays 0. Otherwise its first item must be a
        ' Wall. Feet become whole millimetres, e.g. 0.656 ft ×
        ' 304.8 = 199.95, which CInt rounds to 200.
        Dim width As Double = 0
        If wlist IsNot Nothing AndAlso wlist.Count > 0 Then
            width = CInt(DirectCast(wlist(1), Wall).Width * 304.8)
        End If

        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each Ele As Element In colCrossFloor
                Dim modelXs As Double = 1
                ' An element is kept when either xs or its own modelXs is within 0.0001 of 1;
                ' otherwise it is skipped.
                If Math.Abs(xs - 1) <= 0.0001 Then
                ElseIf Math.Abs(modelXs - 1) < 0.0001 Then
                Else
                    Continue For
                End If
                Dim up1 As Integer = 0
                Dim down1 As Integer = 0
                If Math.Abs(modelXs - 1) < 0.0001 Then
                    ' With modelXs at 1, absolute board heights are used directly.
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, Ele, up1, down1)
                Else
                    ' Otherwise the heights come from the owner-view bounding box in millimetres.
                    ' With a thickness, the band is centred on the box midpoint, e.g. xUp 3000,
                    ' xDown 2800 and ply 120 give up1 2960 and down1 2840.
                    Dim bbox As BoundingBoxXYZ = Ele.get_BoundingBox(PubModule.m_doc.GetElement(Ele.OwnerViewId))
                    Dim xUp = bbox.Max.Z * CommonConstTitle.Const_Feet2mm
                    Dim xDown = bbox.Min.Z * CommonConstTitle.Const_Feet2mm
                    Dim ply As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, Ele)
                    If ply = 0 Then
                        up1 = xUp
                        down1 = xDown
                    Else
                        up1 = (xUp + xDown + ply) / 2
                        down1 = (xUp + xDown - ply) / 2
                    End If
                End If
                Dim index As Integer = 0
                ' Only floors whose band crosses the host's band contribute edges.
                If IsCross(hostDown, up, up1, down1, index) Then
                    Dim floorAreaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(Ele)
                    If floorAreaObj IsNot Nothing Then
                        Dim notOverLineObjs As GraphicsBlock() = Nothing

                        ' The pieces of lineGraphy that this call returns against the floor's
                        ' bottom outline become the candidate edges.
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, floorAreaObj, notOverLineObjs)

                        If notOverLineObjs IsNot Nothing Then
                            ' If the reference outline overlaps the floor, edges lying on the
                            ' floor outline within width are dropped unless isCalcEdgeOverlay is
                            ' set. Without overlap, every edge is kept.
                            If OverlayClass.IsOverGraphy1(areaObj, floorAreaObj) Then
                                For Each edge In notOverLineObjs
                                    If isCalcEdgeOverlay = False AndAlso CalcGeometry2D.IsOnObjPath(floorAreaObj, edge, width) Then
                                        Continue For
                                    End If
                                    ' Each record carries the floor's band and element, which
                                    ' later elevation grouping and class lookups rely on.
                                    Dim levelLine As LevelLineGraphy
                                    levelLine.lineGraphy = edge
                                    levelLine.upheight = up1
                                    levelLine.downheight = down1
                                    levelLine.elem = Ele
                                    col.Add(levelLine)
                                Next
                            Else
                                For Each edge In notOverLineObjs
                                    Dim levelLine As LevelLineGraphy
                                    levelLine.lineGraphy = edge
                                    levelLine.upheight = up1
                                    levelLine.downheight = down1
                                    levelLine.elem = Ele
                                    col.Add(levelLine)
                                Next
                            End If


                            ' Edges cut by holes in the floor go to colFloorHoleLevelGraphy, not
                            ' to the returned collection.
                            Dim floorHoleObjs As Collection = girderCls.GetHoleObj(PubModule.m_doc, PubModule.m_app, Ele)
                            If floorHoleObjs IsNot Nothing AndAlso floorHoleObjs.Count > 0 Then
                                For Each hole As GraphicsBlock In floorHoleObjs
                                    Dim notOverLineHole As GraphicsBlock() = Nothing
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, hole, notOverLineHole)
                                    If notOverLineHole IsNot Nothing Then
                                        ' The overlap test here still uses the whole floor
                                        ' outline. Under overlap, hole edges are collected only
                                        ' when isCalcEdgeOverlay is False, and are dropped only if
                                        ' they lie on the floor outline and the host class is WQM.
                                        If OverlayClass.IsOverGraphy1(areaObj, floorAreaObj) Then
                                            For Each edge In notOverLineHole
                                                If isCalcEdgeOverlay = False Then
                                                    If CalcGeometry2D.IsOnObjPath(floorAreaObj, edge, width) AndAlso j.IsWQM(hostClass) Then
                                                        Continue For
                                                    End If
                                                    Dim levelLine As LevelLineGraphy
                                                    levelLine.lineGraphy = edge
                                                    levelLine.upheight = up1
                                                    levelLine.downheight = down1
                                                    levelLine.elem = Ele
                                                    colFloorHoleLevelGraphy.Add(levelLine)
                                                End If
                                            Next
                                        Else
                                            For Each edge In notOverLineHole
                                                Dim levelLine As LevelLineGraphy
                                                levelLine.lineGraphy = edge
                                                levelLine.upheight = up1
                                                levelLine.downheight = down1
                                                levelLine.elem = Ele
                                                colFloorHoleLevelGraphy.Add(levelLine)
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '梁层高
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each Ele As Element In colCrossGirder
                Dim modelXs As Double = 1
                Dim locCurve As GraphicsBlock = Nothing
                Dim isDig As Boolean = False
                ' Only curve-located girders get a location line and their own modelXs; other
                ' girders keep Nothing and 1.
                If TypeOf Ele.Location Is LocationCurve Then
                    locCurve = Graphics2D.GetLocationGraphy(PubModule.m_doc, PubModule.m_app, Ele)
                    ' For NQM or WQM hosts, a girder parallel to the host line is skipped unless
                    ' isDedGirder is set. When kept, it is marked isDig, which bypasses the
                    ' girderCondition test below.
                    If j.IsNQM(hostClass) OrElse j.IsWQM(hostClass) Then
                        If LayerObjectClass.IsParallelObj(locCurve, lineGraphy) Then
                            If isDedGirder = False Then
                                Continue For
                            End If
                            isDig = True
                        End If
                    End If
                    modelXs = GriderClass.GetGirderXS(locCurve, Ele)
                End If
                If Math.Abs(xs - 1) <= 0.0001 Then
                ElseIf Math.Abs(modelXs - 1) < 0.0001 Then
                Else
                    Continue For
                End If
                Dim girderHeight As Double = 0.0
                Dim girderWidth As Double = 0.0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, Ele, girderWidth, girderHeight)
                ' Width times height must exceed mbGirderCondition, then girderCondition unless
                ' isDig. For example, 200×600 = 120000 passes a 50000 limit but fails a 150000
                ' one, so the girder is skipped unless it is parallel.
                If (girderWidth * girderHeight) - mbGirderCondition > 0 Then
                    If isDig OrElse (girderWidth * girderHeight - girderCondition) > 0 Then
                    Else
                        Continue For
                    End If
                    Dim up1 As Integer = 0
                    Dim down1 As Integer = 0

                    If Math.Abs(modelXs - 1) < 0.0001 Then
                        ' This call takes down1 before up1 as its arguments.
                        ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, Ele, down1, up1)
                    Else
                        Dim girderDownTop As Double = 0.0
                        ' girderDownTop is filled from the same argument position that held
                        ' girderWidth above. It is then used as a band height centred on the
                        ' bounding-box midpoint, with the same formula as for floors.
                        ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, Ele, girderDownTop, 0)
                        Dim bbox As BoundingBoxXYZ = Ele.get_BoundingBox(PubModule.m_doc.GetElement(Ele.OwnerViewId))
                        Dim xUp = bbox.Max.Z * CommonConstTitle.Const_Feet2mm
                        Dim xDown = bbox.Min.Z * CommonConstTitle.Const_Feet2mm
                        If girderDownTop = 0 Then
                            up1 = xUp
                            down1 = xDown
                        Else
                            up1 = (girderDownTop + xDown + xUp) / 2
                            down1 = (xUp + xDown - girderDownTop) / 2
                        End If
                    End If

                    Dim index As Integer = 0
                    ' Here the girder band comes first and the host band second in the IsCross
                    ' arguments.
                    If IsCross(up1, down1, hostDown, up, index) Then
                        ' The girder's plan outline plays the role that the floor's bottom outline
                        ' plays above.
                        Dim girderAreaObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(Ele)
                        If girderAreaObj IsNot Nothing Then
                            Dim notOverLineObjs As GraphicsBlock() = Nothing
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderAreaObj, notOverLineObjs)
                            If notOverLineObjs IsNot Nothing Then
                                If OverlayClass.IsOverGraphy1(areaObj, girderAreaObj) Then
                                    For Each edge In notOverLineObjs
                                        ' An edge is dropped only when all four hold:
                                        ' isCalcEdgeOverlay is False, a batten exists, the edge
                                        ' lies on the girder outline within width, and the
                                        ' girder's location line overlaps the batten.
                                        If isCalcEdgeOverlay OrElse battenGraphy Is Nothing OrElse CalcGeometry2D.IsOnObjPath(girderAreaObj, edge, width) = False OrElse OverlayClass.IsLineOverAreaGraphy(locCurve, battenGraphy) = False Then
                                            Dim levelLine As LevelLineGraphy
                                            levelLine.lineGraphy = edge
                                            levelLine.upheight = up1
                                            levelLine.downheight = down1
                                            levelLine.elem = Ele
                                            col.Add(levelLine)
                                        End If
                                    Next
                                Else
                                    For Each edge In notOverLineObjs
                                        Dim levelLine As LevelLineGraphy
                                        levelLine.lineGraphy = edge
                                        levelLine.upheight = up1
                                        levelLine.downheight = down1
                                        levelLine.elem = Ele
                                        col.Add(levelLine)
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If

            Next
        End If

        ' The collection holds floor edges first, then girder edges, each in loop order.
        Return col

    End Function

    ''' <summary>
    ''' Reads a height from the parameters with the given name into Heigh, and sets Calc to "手动"
    ''' when no usable value results.
    ''' </summary>
    Public Shared Sub GetParamHeight(curEle As Element, name As String, ByRef Heigh As Double, ByRef Calc As String)
        Dim pList = curEle.GetParameters(name)
        If pList IsNot Nothing Then
            For Each pa In pList
                ' Once Heigh is positive, no further parameters are read, so the first positive
                ' value wins. A positive value passed in is kept unchanged.
                If Not (Heigh > 0) Then
                    Try
                        If pa IsNot Nothing Then
                            ' AsValueString returns display text, which is implicitly converted to
                            ' Double. Text that does not convert throws, and the empty Catch
                            ' ignores it.
                            Heigh = pa.AsValueString()
                        End If
                    Catch tE As Exception
                    End Try
                End If
            Next
        Else
            Calc = "手动"
        End If
        ' A final value of 0 also marks the result as manual, while a negative value leaves Calc
        ' untouched.
        If Heigh = 0 Then
            Calc = "手动"
        End If
    End Sub

End Class
