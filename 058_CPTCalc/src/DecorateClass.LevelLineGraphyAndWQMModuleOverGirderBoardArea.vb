' Finds the horizontal line pieces where floors, girders and floor holes cut across a wall or
' column's plan line, and turns them into deduction areas for a wall's model area.
' GetLevelLineGraphyWithGirderBoard filters crossing floors and girders by elevation overlap,
' section size and coefficient. It intersects their plan outlines with the host line and returns
' LevelLineGraphy records with top and bottom elevations, keeping floor-hole pieces in a separate
' ByRef collection. GetWQMModuleOverGirderBoardArea gets such records from
' GetWQMLevelLineGraphyWithGirderBoard and groups them by elevation. It flattens each group into
' four-value records (line, top, bottom, element id) for GetOrderObjParamWithoutRepeat, adds piece
' length times vertical overlap to per-category ByRef area totals, and then subtracts board-hole
' pieces. Heights are millimetres converted from Revit's internal feet by the factor 304.8.
Imports System.Windows.Forms
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports CadLib
Imports ElevationLib.MemoryProperDataClass
Imports Graphics2DLib.Graphics2D
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports GraphicsMathLib.PubModule
Imports ProjectSetless
Imports PubInstance

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase

    ''' <summary>
    ''' Returns LevelLineGraphy records for floors and girders whose plan outline crosses lineGraphy
    ''' and whose elevation range overlaps the host's. Floor-hole pieces go to
    ''' colFloorHoleLevelGraphy instead. xs is a coefficient compared against 1 to decide which
    ''' crossing components are processed. mbGirderCondition and girderCondition are minimum girder
    ''' section sizes (height × width).
    ''' </summary>
    Public Function GetLevelLineGraphyWithGirderAndBoard(ByVal host As Element, wlist As List(Of Wall), ByVal xs As Double, mbGirderCondition As Double, ByVal lineGraphy As GraphicsBlock, ByVal colCrossPole As Collection, ByVal colCrossFloor As Collection, ByVal isDedGirderEnd As Boolean, girderCondition As Double, isDedGirder As Boolean, ByVal colCrossGirder As Collection, isCalcEdgeOverlay As Boolean, ByRef colFloorHoleLevelGraphy As Collection) As Collection
        Dim retcol As New Collection
        ' The hole collection is reset before any early return, so callers always get a collection
        ' back, possibly empty.
        colFloorHoleLevelGraphy = New Collection
        ' Nothing crosses the host, so an empty result is returned without reading any geometry.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colCrossPole Is Nothing OrElse colCrossPole.Count = 0) Then
            Return retcol
        End If
        '获取墙体范围
        Dim areaObj As GraphicsBlock = Nothing
        GetComponentAreaGraphy(m_doc, m_app, host, areaObj)
        ' Without the host's area outline, no line can be classified as inside or outside, so the
        ' method returns empty.
        If areaObj Is Nothing Then
            Return retcol
        End If
        Dim upHeight As Double = 0
        Dim downHeight As Double = 0
        ' The host's own top and bottom elevations come from a height routine chosen by its class:
        ' column, wall, or generic component. A crossing component is kept only if its range
        ' overlaps this one.
        Dim componentClassName As String = GetComponentClassName(host, m_doc, ComponentType.EWP.GetText())
        Dim jdg As New Judgement
        If jdg.IsPole(componentClassName) Then
            GetPoleAbsoluteUDHeight(m_doc, host, upHeight, downHeight)
        ElseIf jdg.IsWall(componentClassName) Then
            GetWallAbsoluteUDHeight(m_doc, host, upHeight, downHeight)
        Else
            GetComponentElevation(m_doc, host, upHeight, downHeight)
        End If

        Dim cr As New GriderClass
        '获取扣梁效果面积
        Dim areaWallObj As GraphicsBlock = Nothing
        ' When walls are supplied, the first wall's graphic replaces the host area as the region
        ' that lines are tested against.
        If wlist IsNot Nothing AndAlso wlist.Count > 0 Then
            areaWallObj = BaseGraphy.GetWallGraphy(wlist(0))
        End If
        '处理大梁部分的 面图元
        If areaWallObj IsNot Nothing Then
            areaObj = areaWallObj
        End If
        '设置阈值
        Dim m_sillheight As Double = CType(CType(curEle, Wall).Width * 304.8, Integer)

        '偏移向量
        Dim returnVect As String = String.Empty
        '生成楼面的线图元集合
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each elem As Element In colCrossFloor
                '设置系数
                Dim floorXs As Double = 1.0

                ' floorXs is fixed at 1.0, so the second test is always false and floors are
                ' processed only when xs is within 0.0001 of 1.
                If Not (Math.Abs(xs - 1) > 0.0001) OrElse Not (Math.Abs(floorXs - 1) < 0.0001) Then
                    Dim floorUpHeight As Integer = 0
                    Dim floorDownHeight As Integer = 0

                    If Math.Abs(floorXs - 1) < 0.0001 Then
                        ' Fills the floor's absolute top and bottom elevations in whole
                        ' millimetres.
                        GetBoardAbsoluteUDHeight(m_doc, elem, floorUpHeight, floorDownHeight)
                    Else
                        Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                        Dim boundUpheight As Double = bb.Max.Z * 304.8
                        Dim boundDownheight As Double = bb.Min.Z * 304.8
                        Dim ply = GetBoardPlyByType(m_doc, elem)
                        If ply = 0 Then
                            floorUpHeight = boundUpheight
                            floorDownHeight = boundDownheight
                        Else
                            floorUpHeight = (boundUpheight + boundDownheight + ply) / 2
                            floorDownHeight = (boundUpheight + boundDownheight - ply) / 2
                        End If
                    End If
                    Dim crossHeight As Integer = 0
                    ' IsCross checks whether the host range and the floor range overlap, with
                    ' crossHeight as an out value. Floors entirely above or below the host
                    ' contribute nothing.
                    If Not BaseGraphy.IsCross(CType(upHeight, Integer), CType(downHeight, Integer), floorUpHeight, floorDownHeight, crossHeight) Then Continue For

                    '获取包线
                    Dim curFloorObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(elem)
                    If curFloorObj Is Nothing Then Continue For
                    '获取交线
                    Dim lineArr() As GraphicsBlock = Nothing
                    ' Intersects the host line with the floor's bottom outline. lineArr receives
                    ' the resulting pieces and stays Nothing when there is no intersection.
                    GetOverObj1Graphy(CadObj, lineGraphy, curFloorObj, lineArr)
                    If lineArr Is Nothing Then Continue For
                    '添加线到集合中
                    If IsOverGraphy1(areaObj, curFloorObj) Then
                        For Each line As GraphicsBlock In lineArr
                            If Not isCalcEdgeOverlay Then
                                ' A piece within m_sillheight of the floor outline's edge is
                                ' treated as running along that edge, so it is not counted as a
                                ' crossing.
                                If CalcGeometry2D.IsOnObjPath(curFloorObj, line, m_sillheight) Then Continue For

                                Dim llg As New LevelLineGraphy
                                llg.lineGraphy = line
                                llg.upheight = floorUpHeight
                                llg.downheight = floorDownHeight
                                llg.elem = elem
                                retcol.Add(llg)
                            End If
                        Next
                    Else
                        For Each line As GraphicsBlock In lineArr
                            Dim llg As New LevelLineGraphy
                            llg.lineGraphy = line
                            llg.upheight = floorUpHeight
                            llg.downheight = floorDownHeight
                            llg.elem = elem
                            retcol.Add(llg)
                        Next
                    End If
                    '获取孔集合
                    Dim holeObjCol As Collection = cr.GetHoleObj(m_doc, m_app, elem)
                    If holeObjCol Is Nothing OrElse holeObjCol.Count <= 0 Then Continue For
                    '获取孔包线
                    For Each holeObj As GraphicsBlock In holeObjCol
                        '获取交线
                        GetOverObj1Graphy(CadObj, lineGraphy, holeObj, lineArr)
                        If lineArr Is Nothing Then Continue For

                        '添加线到集合中
                        If IsOverGraphy1(areaObj, curFloorObj) Then
                            For Each line As GraphicsBlock In lineArr
                                If Not isCalcEdgeOverlay Then
                                    ' Inside the overlapping case, an on-edge hole piece is
                                    ' dropped only when the host class is WQM. Other host classes
                                    ' keep it.
                                    If CalcGeometry2D.IsOnObjPath(curFloorObj, line, m_sillheight) _
                                    AndAlso jdg.IsWQM(componentClassName) Then
                                        Continue For
                                    End If
                                    Dim llg As New LevelLineGraphy
                                    llg.lineGraphy = line
                                    llg.upheight = floorUpHeight
                                    llg.downheight = floorDownHeight
                                    llg.elem = elem
                                    colFloorHoleLevelGraphy.Add(llg)
                                End If
                            Next
                        Else
                            For Each line As GraphicsBlock In lineArr
                                Dim llg As New LevelLineGraphy
                                llg.lineGraphy = line
                                llg.upheight = floorUpHeight
                                llg.downheight = floorDownHeight
                                llg.elem = elem
                                colFloorHoleLevelGraphy.Add(llg)
                            Next
                        End If
                    Next
                End If
            Next
        End If

        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elem As Element In colCrossGirder
                Dim tmpxs As Double = 1.0

                '判断是否多段线
                Dim floorLineGraphy As GraphicsBlock = Nothing
                Dim isDedGirder2 As Boolean = False
                ' Only girders placed by a location curve get a plan line, a parallel check and
                ' their own coefficient. Other girders keep tmpxs = 1.0.
                If TypeOf elem.Location Is LocationCurve Then
                    floorLineGraphy = GetLocationGraphy(m_doc, m_app, elem)
                    ' For NQM and WQM hosts, a girder parallel to the host line is skipped unless
                    ' isDedGirder is set. If kept, it is flagged so the girderCondition size limit
                    ' below does not apply to it.
                    If jdg.IsNQM(componentClassName) OrElse jdg.IsWQM(componentClassName) Then
                        If IsParallelObj(floorLineGraphy, lineGraphy) Then
                            If Not isDedGirder Then Continue For
                            isDedGirder2 = True
                        End If
                    End If
                    tmpxs = GriderClass.GetGirderXS(floorLineGraphy, elem)
                End If

                ' A girder is processed when xs is within 0.0001 of 1, or when its own coefficient
                ' differs from 1. For example, with xs = 0.5, only girders whose coefficient is
                ' not 1 pass.
                If Not (Math.Abs(xs - 1) > 0.0001) OrElse Not (Math.Abs(tmpxs - 1) < 0.0001) Then
                    Dim girderWidth As Double = 0
                    Dim girderHeight As Double = 0
                    GetGriderHeight(m_doc, elem, girderHeight, girderWidth, Nothing)
                    ' Girders with a section (height × width) no larger than mbGirderCondition are
                    ' always ignored. The girderCondition limit on the next line is waived only
                    ' for the parallel girders flagged above.
                    If girderHeight * girderWidth <= mbGirderCondition Then Continue For
                    If Not isDedGirder2 AndAlso girderHeight * girderWidth <= girderCondition Then Continue For

                    Dim upHeight2 As Integer = 0
                    Dim downHeight2 As Integer = 0
                    If Math.Abs(tmpxs - 1) < 0.0001 Then
                        ' Girders with coefficient 1 take their absolute top and bottom elevations
                        ' from GetQFAbsoluteUDHeight.
                        GetQFAbsoluteUDHeight(m_doc, m_app, elem, downHeight2, upHeight2)
                    Else
                        Dim mad As Double = 0
                        GetGriderHeight(m_doc, elem, mad, 0, Nothing)
                        Dim bb As BoundingBoxXYZ = elem.get_BoundingBox(m_doc.GetElement(elem.OwnerViewId))
                        Dim boundUpheight As Double = bb.Max.Z * 304.8
                        Dim boundDownheight As Double = bb.Min.Z * 304.8
                        ' Otherwise the range is centred on the bounding box's vertical midpoint
                        ' with the girder's height. For example, a box from 3000 to 3600 mm with
                        ' height 500 gives 3550 top and 3050 bottom. A zero height falls back to
                        ' the raw box limits.
                        If mad = 0 Then
                            upHeight2 = boundUpheight
                            downHeight2 = boundDownheight
                        Else
                            upHeight2 = (boundUpheight + boundDownheight + mad) / 2
                            downHeight2 = (boundUpheight + boundDownheight - mad) / 2
                        End If
                    End If
                    Dim crossHeight As Integer = 0
                    ' Same overlap test as for floors, with the girder range as the first pair and
                    ' the host range as the second.
                    If Not BaseGraphy.IsCross(CType(upHeight2, Integer), CType(downHeight2, Integer), CType(upHeight, Integer), CType(downHeight, Integer), crossHeight) Then Continue For
                    '获取包线
                    Dim curGirderObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elem)
                    If curGirderObj Is Nothing Then Continue For
                    '获取交线
                    Dim lineArr() As GraphicsBlock = Nothing
                    GetOverObj1Graphy(CadObj, lineGraphy, curGirderObj, lineArr)
                    If lineArr Is Nothing Then Continue For
                    '添加线到集合中
                    If IsOverGraphy1(areaObj, curGirderObj) Then
                        For Each line As GraphicsBlock In lineArr
                            ' A piece inside the host area is kept unless all of these hold: edge
                            ' overlay is off, a wall area exists, the piece lies on the girder
                            ' outline's path, and the girder's location line lies over the wall
                            ' area.
                            If isCalcEdgeOverlay OrElse areaWallObj Is Nothing _
                            OrElse Not CBool(CalcGeometry2D.IsOnObjPath(curGirderObj, line, m_sillheight)) _
                            OrElse Not IsLineOverAreaGraphy(floorLineGraphy, areaWallObj) Then
                                Dim llg As New LevelLineGraphy
                                llg.lineGraphy = line
                                llg.upheight = upHeight2
                                llg.downheight = downHeight2
                                llg.elem = elem
                                retcol.Add(llg)
                            End If
                        Next
                    Else
                        For Each line As GraphicsBlock In lineArr
                            Dim llg As New LevelLineGraphy
                            llg.lineGraphy = line
                            llg.upheight = upHeight2
                            llg.downheight = downHeight2
                            llg.elem = elem
                            retcol.Add(llg)
                        Next
                    End If

                End If
            Next
        End If


        Return retcol
    End Function

    ''' <summary>
    ''' 计算模型面积 ，墙体含梁板扣减
    ''' </summary>
    Private Sub GetWQMModuleOverGirderBoardArea(ByVal host As Element, ByVal poleOrWall As Element, ByVal lineGraphy As GraphicsBlock, mbGirderCondition As Double, ByVal colCrossFloor As Collection,
                                 isDedGirderEnd As Boolean, isDedGirder As Boolean, ByVal colCrossGirder As Collection, colCrossYP As Collection, colTYTGParam As Collection, colYXParam As Collection,
                                 isCalcEdgeOverlay As Boolean, isUltra As Boolean, ultraCondition As Double,
                                 wallLineParam As Collection, ByRef wallGirderBoardLineParam As Collection,
                                 ByRef boardArea As Double, ByRef girderArea As Double, ByRef ypArea As Double, ByRef tytgArea As Double, ByRef yxArea As Double, ByRef QM3DCheckIdClass As QM3DCheckIdClass)

        ' Returns immediately when there are no crossing floors, girders, YP components, TYTG
        ' parameters or YX parameters, leaving every ByRef area unchanged. The area values are
        ' added to, never reset, so totals accumulate across calls.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) AndAlso (colTYTGParam Is Nothing OrElse colTYTGParam.Count = 0) AndAlso (colYXParam Is Nothing OrElse colYXParam.Count = 0) AndAlso (colCrossYP Is Nothing OrElse colCrossYP.Count = 0) Then
            Return
        End If
        '1.获取墙体高度 毫米
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        ' Wall top and bottom are read in whole millimetres. Every deduction below uses only the
        ' part of a component that overlaps this range.
        GetWallAbsoluteUDHeight(m_doc, host, upHeight, downHeight)
        ' With isUltra, only the part above ultraCondition counts. For example, a wall from 0 to
        ' 4500 with ultraCondition 3600 becomes 3600 to 4500. A wall no taller than ultraCondition
        ' is skipped entirely.
        If isUltra Then '墙体超过指定高度
            If upHeight > downHeight + ultraCondition Then
                downHeight = downHeight + ultraCondition
            Else
                Exit Sub
            End If
        End If
        If wallGirderBoardLineParam Is Nothing Then wallGirderBoardLineParam = New Collection

        '2.获取梁、板面图元
        Dim componenLineGraphy As GraphicsBlock = Nothing
        ' A supplied host line is used as is. Otherwise it is read from the host element. Without
        ' either, nothing can be intersected.
        If lineGraphy IsNot Nothing Then
            componenLineGraphy = lineGraphy
        Else
            componenLineGraphy = GetComponentLineGraphy(m_doc, m_app, host)
        End If
        If componenLineGraphy Is Nothing Then
            Return
        End If

        '3.截取墙上封口 
        Dim colFKOrderObjParam As Collection = New Collection '记录纵向封口参数
        ' These keyed collections pass class names to GetOrderObjParamWithoutRepeat as two groups:
        ' the board-like sealing names and the column-end and girder-like names.
        colFKOrderObjParam.Add("纵向封口", "纵向封口")
        colFKOrderObjParam.Add("板", "板")
        colFKOrderObjParam.Add("替换_板", "替换_板")
        colFKOrderObjParam.Add("纵向封口板", "纵向封口板")

        Dim colZXFKOrderObjParam As Collection = New Collection
        colZXFKOrderObjParam.Add("柱尽端", "柱尽端")
        colZXFKOrderObjParam.Add("梁", "梁")
        colZXFKOrderObjParam.Add("替换_梁", "替换_梁")
        colZXFKOrderObjParam.Add("柱尽端梁", "柱尽端梁")

        Dim colBoardOrderObjParam As Collection = New Collection
        colBoardOrderObjParam.Add("BOARD_CLASS_NAME", "BOARD_CLASS_NAME")

        Dim colHoleLevelGraphy As Collection = Nothing
        ' The coefficient argument is 1. colHoleLevelGraphy is filled by the call and used for the
        ' hole deduction at the end.
        Dim colLevelGraphy As Collection = GetWQMLevelLineGraphyWithGirderBoard(host, poleOrWall, 1, mbGirderCondition, componenLineGraphy, wallLineParam, colCrossFloor, isDedGirderEnd, isDedGirder, colCrossGirder, colCrossYP, colTYTGParam, colYXParam, isCalcEdgeOverlay, wallGirderBoardLineParam, colHoleLevelGraphy)
        ' Groups the pieces by elevation. Each element of the result is itself a collection of
        ' LevelLineGraphy for one level.
        Dim colOrderLevelGraphy As Collection = OrderLineGraphysByElevation(colLevelGraphy)
        If colOrderLevelGraphy IsNot Nothing Then
            For Each colSameLevel As Collection In colOrderLevelGraphy
                If colSameLevel.Count = 0 Then Continue For
                ' Flattens each level into consecutive four-value records (line, top, bottom,
                ' element id). The ordered result is read back with the same layout in steps of 4
                ' from index 1.
                Dim colLineParam As New Collection
                For Each llg As LevelLineGraphy In colSameLevel
                    colLineParam.Add(llg.lineGraphy)
                    colLineParam.Add(llg.upheight)
                    colLineParam.Add(llg.downheight)
                    colLineParam.Add(llg.elem.Id.IntegerValue)
                Next

                Dim colOrderParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(componenLineGraphy, colFKOrderObjParam, colZXFKOrderObjParam, colLineParam, colOrderParam)
                If colOrderParam IsNot Nothing AndAlso colOrderParam.Count > 0 Then
                    For i As Integer = 1 To colOrderParam.Count Step 4
                        ' Records whose element id is 0 have no component behind them and are
                        ' skipped.
                        If colOrderParam(i + 3) = 0 Then Continue For
                        Dim className As String = GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colOrderParam(i + 3)))), m_doc, ComponentType.EWP.GetText())
                        Dim crossHeight As Integer = 0
                        ' crossHeight becomes the vertical overlap between the wall range and this
                        ' record's range. Records outside the wall are skipped.
                        If Not BaseGraphy.IsCross(upHeight, downHeight, CInt(colOrderParam(i + 1)), CInt(colOrderParam(i + 2)), crossHeight) Then Continue For

                        If className = "BOARD_CLASS_NAME" Then
                            ' Each area is piece length times overlap height. For example, a 3000
                            ' mm piece with a 120 mm overlap adds 360000. The id is stored once
                            ' per component, keyed by its string form, and the Contains check
                            ' stops a duplicate key from being added.
                            boardArea = boardArea + CType(colOrderParam(i), GraphicsBlock).CalcLen() * crossHeight
                            If Not QM3DCheckIdClass.colBoard.Contains(colOrderParam(i + 3).ToString()) Then
                                QM3DCheckIdClass.colBoard.Add(colOrderParam(i + 3), colOrderParam(i + 3).ToString())
                            End If
                        ElseIf className = "柱尽端" OrElse className = "梁" OrElse className = "替换_梁" OrElse className = "柱尽端梁" OrElse className = "GIRDER_CLASS_NAME" Then
                            girderArea = girderArea + CType(colOrderParam(i), GraphicsBlock).CalcLen() * crossHeight
                            If Not QM3DCheckIdClass.colgirder.Contains(colOrderParam(i + 3).ToString()) Then
                                QM3DCheckIdClass.colgirder.Add(colOrderParam(i + 3), colOrderParam(i + 3).ToString())
                            End If
                        ElseIf className = "TYTG_CLASS_NAME" Then
                            tytgArea = tytgArea + CType(colOrderParam(i), GraphicsBlock).CalcLen() * crossHeight
                            If Not QM3DCheckIdClass.colTYTG.Contains(colOrderParam(i + 3).ToString()) Then
                                QM3DCheckIdClass.colTYTG.Add(colOrderParam(i + 3), colOrderParam(i + 3).ToString())
                            End If
                        ElseIf className = "YX_CLASS_NAME" Then
                            yxArea = yxArea + CType(colOrderParam(i), GraphicsBlock).CalcLen() * crossHeight
                            If Not QM3DCheckIdClass.colYX.Contains(colOrderParam(i + 3).ToString()) Then
                                QM3DCheckIdClass.colYX.Add(colOrderParam(i + 3), colOrderParam(i + 3).ToString())
                            End If
                        ElseIf className = "YP_CLASS_NAME" Then
                            ypArea = ypArea + CType(colOrderParam(i), GraphicsBlock).CalcLen() * crossHeight
                            If Not QM3DCheckIdClass.colYP.Contains(colOrderParam(i + 3).ToString()) Then
                                QM3DCheckIdClass.colYP.Add(colOrderParam(i + 3), colOrderParam(i + 3).ToString())
                            End If
                        End If
                    Next
                End If
            Next
        End If

        '扣减板洞
        Dim colOrderHoleLevelGraphy As Collection = OrderLineGraphysByElevation(colHoleLevelGraphy)
        If colOrderHoleLevelGraphy IsNot Nothing AndAlso colOrderHoleLevelGraphy.Count > 0 Then
            For Each colSameLevel As Collection In colOrderHoleLevelGraphy
                If colSameLevel.Count = 0 Then Continue For
                Dim colHoleLineParam As New Collection
                For Each llg As LevelLineGraphy In colSameLevel
                    colHoleLineParam.Add(llg.lineGraphy)
                    colHoleLineParam.Add(llg.upheight)
                    colHoleLineParam.Add(llg.downheight)
                    colHoleLineParam.Add(llg.elem.Id.IntegerValue)
                Next

                Dim colHoleOrderParam As Collection = Nothing
                GetOrderObjParamWithoutRepeat(componenLineGraphy, colFKOrderObjParam, colZXFKOrderObjParam, colHoleLineParam, colHoleOrderParam)
                If colHoleOrderParam IsNot Nothing AndAlso colHoleOrderParam.Count > 0 Then
                    For i As Integer = 1 To colHoleOrderParam.Count Step 4
                        If colHoleOrderParam(i + 3) <> 0 AndAlso GetComponentClassName(m_doc.GetElement(New ElementId(CInt(colHoleOrderParam(i + 3)))), m_doc, ComponentType.EWP.GetText()) = "BOARD_CLASS_NAME" Then
                            Dim crossHeight As Integer = 0
                            If BaseGraphy.IsCross(upHeight, downHeight, CInt(colHoleOrderParam(i + 1)), CInt(colHoleOrderParam(i + 2)), crossHeight) Then
                                ' When a hole record spans more than 1000 mm vertically, the
                                ' board's type thickness replaces the overlap height. This keeps
                                ' the subtraction near the slab's own thickness.
                                If Math.Abs(colHoleOrderParam(i + 1) - colHoleOrderParam(i + 2)) > 1000 Then
                                    crossHeight = CInt(GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(CInt(colHoleOrderParam(i + 3))))))
                                End If
                                boardArea = boardArea - CType(colHoleOrderParam(i), GraphicsBlock).CalcLen() * crossHeight
                            End If
                        End If
                    Next
                End If
            Next
        End If

    End Sub

End Class
