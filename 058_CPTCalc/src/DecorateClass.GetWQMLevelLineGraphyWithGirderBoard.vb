' Collects, for one host element, the pieces of a level line (lineGraphy) that fall under crossing
' floors, girders and YP boards, plus pieces for supplied TYTG and YX parameter sets. Each piece
' is tagged with a top and bottom height and its source element. The host's height band is read
' first, and a crossing element is kept only when IsCross accepts its band against the host's.
' lineGraphy is then cut against the element's area through OverlayClass, and every resulting
' piece becomes a LevelLineGraphy. Floor, girder, YP and carried-over pieces are also appended to
' wallGirderBoardLineParam as flat four-item groups, the same layout the final loop reads from
' poleWallGirderLineParam. Pieces cut by floor holes go to colFloorHoleLevelGraphy instead of the
' returned collection.
Imports System.Windows
Imports Autodesk.Revit.DB
Imports CadLib.DxExtension
Imports CptLib.DxExtension
Imports System.Windows.Forms.PropertyGrid
Imports CptLib
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports Graphics2DLib

Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' 获取墙柱上的楼层线对象集及其参数集合(可用于班温图生成)
    ''' </summary>
    ''' <param name="mbGirderCondition">梁在主板上最小高度</param>
    Public Function GetWQMLevelLineGraphyWithGirderBoard(ByVal host As Element, ByVal poleOrWall As Element, ByVal xs As Double,
                                                         ByVal mbGirderCondition As Double,
                                                         ByVal lineGraphy As GraphicsBlock, ByVal poleWallGirderLineParam As Collection,
                                                         ByVal colCrossFloor As Collection, ByVal isDedGirderEnd As Boolean,
                                                         ByVal isDedGirder As Boolean, ByVal colCrossGirder As Collection,
                                                         ByVal colCrossYP As Collection, ByVal colTYTGParam As Collection,
                                                         ByVal colYXParam As Collection, ByVal isCalcEdgeOverlay As Boolean,
                                                         ByRef wallGirderBoardLineParam As Collection,
                                                         ByRef colFloorHoleLevelGraphy As Collection) As Collection
        ' Pieces for floors, girders, YP boards, TYTG and YX parameters and carried-over groups
        ' all land here; floor-hole pieces do not.
        Dim result As New Collection
        ' An existing wallGirderBoardLineParam keeps its entries and is appended to; only a
        ' missing one is created.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New Collection
        End If
        ' colFloorHoleLevelGraphy is always replaced, so anything the caller held in it is
        ' dropped, even on the early returns below.
        colFloorHoleLevelGraphy = New Collection
        ' Returns an empty result when all five crossing inputs are empty or Nothing.
        ' poleWallGirderLineParam is not part of this check, so its groups are not carried over in
        ' that case.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                If colTYTGParam Is Nothing OrElse colTYTGParam.Count = 0 Then
                    If colYXParam Is Nothing OrElse colYXParam.Count = 0 Then
                        If colCrossYP Is Nothing OrElse colCrossYP.Count = 0 Then Return result
                    End If
                End If
            End If
        End If

        ' bottomObj starts as the host's area graphic and is later swapped for vertObj when
        ' poleOrWall supplies one. It decides which filtering branch each crossing element uses.
        Dim bottomObj As GraphicsBlock = Nothing
        Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, host, bottomObj)
        ' Without a host area no overlap test can be made, so nothing is returned.
        If bottomObj Is Nothing Then Return result
        Dim hostUpHeight As Double = 0
        Dim hostDownHeight As Double = 0
        Dim pcname As String = MemoryProperDataClass.GetComponentClassName(host, m_doc)
        ' The host's absolute top and bottom come from the pole, wall or generic elevation reader,
        ' chosen by its class name. These two values are the band every floor, girder and YP board
        ' is compared against.
        Dim j As New Judgement
        If j.IsPole(pcname) Then
            Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, hostUpHeight, hostDownHeight)
        ElseIf j.IsWall(pcname) Then
            Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, hostUpHeight, hostDownHeight)
        Else
            Call MemoryProperDataClass.GetComponentElevation(m_doc, host, hostUpHeight, hostDownHeight)
        End If

        ' vertObj is filled only when poleOrWall is given and classed as a pole or wall. A real
        ' Wall uses ConstructWallAreaObj, and other wall-classed elements use the component area
        ' graphic.
        Dim vertObj As GraphicsBlock = Nothing
        If Not poleOrWall Is Nothing Then
            If j.IsPole(m_doc, poleOrWall) Then
                Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleOrWall, vertObj)
            ElseIf j.IsWall(m_doc, poleOrWall) Then
                If TypeOf poleOrWall Is Wall Then
                    vertObj = BaseGraphy.ConstructWallAreaObj(poleOrWall)
                Else
                    Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, poleOrWall, vertObj)
                End If
            End If
        End If
        ' Used only to read the hole outlines of each crossing floor.
        Dim griderClass As New GriderClass
        Dim strBoardHeightKey As String = String.Empty
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each ele As Element In colCrossFloor
                Dim floorscale As Double = 1
                ' floorscale is fixed at 1, so the second half of this test is False. A floor is
                ' therefore processed only when xs is within 0.0001 of 1: xs = 1.00005 passes,
                ' while xs = 0.9 skips every floor.
                If Not Math.Abs(xs - 1.0) > 0.0001 OrElse Not Math.Abs(floorscale - 1) < 0.0001 Then
                    Dim topHeight As Integer = 0
                    Dim bottomHeight As Integer = 0
                    ' topHeight and bottomHeight are Integer, so any fractional height is rounded
                    ' to a whole number before it is stored.
                    If Math.Abs(floorscale - 1) < 0.0001 Then
                        Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ele, topHeight, bottomHeight)
                    Else
                        Dim bounding As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                        Dim boardUpHeight As Double = bounding.Max.Z * 304.8
                        Dim boardDownHeight As Double = bounding.Min.Z * 304.8
                        Dim plyHeight As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, ele)
                        If plyHeight = 0 Then
                            topHeight = boardUpHeight
                            bottomHeight = boardDownHeight
                        Else
                            topHeight = (boardUpHeight + boardDownHeight + plyHeight) / 2
                            bottomHeight = (boardUpHeight + boardDownHeight - plyHeight) / 2
                        End If
                    End If
                    ' Only floors whose band passes IsCross against the host band are projected;
                    ' the others add nothing.
                    If IsCross(hostUpHeight, hostDownHeight, topHeight, bottomHeight) Then

                        Dim boardObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(ele)
                        If boardObj Is Nothing Then Continue For
                        Dim crossObjs() As GraphicsBlock = Nothing
                        ' crossObjs receives the pieces GetOverObj1Graphy returns for lineGraphy
                        ' against the floor's bottom area. Nothing means the floor adds no pieces,
                        ' and its holes are not examined either.
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, boardObj, crossObjs)
                        If crossObjs Is Nothing Then Continue For
                        ' Once set to vertObj, bottomObj stays that way for every later floor,
                        ' girder, board and parameter in this call.
                        If Not vertObj Is Nothing Then bottomObj = vertObj

                        ' When the host area overlaps the floor area, pieces are filtered;
                        ' otherwise every piece is kept. In the filtered branch, isCalcEdgeOverlay
                        ' = True keeps nothing. With it False, a piece is kept when it does not
                        ' lie on the floor outline or when the host class is not WQM.
                        If OverlayClass.IsOverGraphy1(bottomObj, boardObj) Then
                            For Each curobj As GraphicsBlock In crossObjs
                                '20201110 藏板管道减去需要预留 
                                If isCalcEdgeOverlay Then
                                ElseIf Not OverlayClass.IsOnObjPath(boardObj, curobj) OrElse Not j.IsWQM(pcname) Then '20201105 判断与梁相交的藏板是否处于墙类上在木板类上不添加对象
                                    '需要带上藏板距离墙梁柱的边数据
                                    Dim levelGraphy As New LevelLineGraphy
                                    ' Each kept piece records the floor's band and the floor
                                    ' element itself.
                                    levelGraphy.lineGraphy = curobj
                                    levelGraphy.upheight = topHeight
                                    levelGraphy.downheight = bottomHeight
                                    levelGraphy.elem = ele
                                    result.Add(levelGraphy)
                                    ' Flat group of four: piece, top, bottom, element id as
                                    ' Integer. The last loop of this method reads groups in this
                                    ' same order.
                                    wallGirderBoardLineParam.Add(curobj)
                                    wallGirderBoardLineParam.Add(topHeight)
                                    wallGirderBoardLineParam.Add(bottomHeight)
                                    wallGirderBoardLineParam.Add(ele.Id.IntegerValue)
                                End If
                            Next
                        Else
                            ' Without host/floor overlap, every piece is kept regardless of
                            ' isCalcEdgeOverlay.
                            For Each curobj As GraphicsBlock In crossObjs
                                Dim levelGraphy As New LevelLineGraphy
                                levelGraphy.lineGraphy = curobj
                                levelGraphy.upheight = topHeight
                                levelGraphy.downheight = bottomHeight
                                levelGraphy.elem = ele
                                result.Add(levelGraphy)
                                wallGirderBoardLineParam.Add(curobj)
                                wallGirderBoardLineParam.Add(topHeight)
                                wallGirderBoardLineParam.Add(bottomHeight)
                                wallGirderBoardLineParam.Add(ele.Id.IntegerValue)
                            Next
                        End If

                        ' Holes are read for every crossing floor that reached this point,
                        ' whichever branch above ran.
                        Dim colHoleGraphy As Collection = griderClass.GetHoleObj(m_doc, m_app, ele)
                        If Not colHoleGraphy Is Nothing AndAlso colHoleGraphy.Count > 0 Then
                            For Each curHolegraphy As GraphicsBlock In colHoleGraphy
                                ' crossObjs is reused: each hole replaces it with the pieces of
                                ' lineGraphy for that hole, and a hole with none is skipped.
                                Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, curHolegraphy, crossObjs)
                                If crossObjs Is Nothing Then Continue For
                                ' This repeats the floor-area test rather than testing the hole,
                                ' so all holes of one floor take the same branch as the floor's
                                ' own pieces.
                                If OverlayClass.IsOverGraphy1(bottomObj, boardObj) Then
                                    For Each curobj As GraphicsBlock In crossObjs
                                        '20201110 藏板管道减去需要预留 
                                        If isCalcEdgeOverlay Then
                                        Else
                                            If Not OverlayClass.IsOnObjPath(boardObj, curobj) OrElse Not j.IsWQM(pcname) Then '20201105 判断与梁相交的藏板是否处于墙类上在木板类上不添加对象
                                                '需要带上藏板距离墙梁柱的边数据
                                                Dim levelGraphy As New LevelLineGraphy
                                                levelGraphy.lineGraphy = curobj
                                                levelGraphy.upheight = topHeight
                                                levelGraphy.downheight = bottomHeight
                                                levelGraphy.elem = ele
                                                ' Hole pieces go to colFloorHoleLevelGraphy, not
                                                ' result. They still append their four-item group,
                                                ' with the floor's band, to
                                                ' wallGirderBoardLineParam.
                                                colFloorHoleLevelGraphy.Add(levelGraphy)
                                                wallGirderBoardLineParam.Add(curobj)
                                                wallGirderBoardLineParam.Add(topHeight)
                                                wallGirderBoardLineParam.Add(bottomHeight)
                                                wallGirderBoardLineParam.Add(ele.Id.IntegerValue)
                                            End If
                                        End If
                                    Next
                                Else
                                    For Each curobj As GraphicsBlock In crossObjs
                                        Dim levelGraphy As New LevelLineGraphy
                                        levelGraphy.lineGraphy = curobj
                                        levelGraphy.upheight = topHeight
                                        levelGraphy.downheight = bottomHeight
                                        levelGraphy.elem = ele
                                        colFloorHoleLevelGraphy.Add(levelGraphy)
                                        wallGirderBoardLineParam.Add(curobj)
                                        wallGirderBoardLineParam.Add(topHeight)
                                        wallGirderBoardLineParam.Add(bottomHeight)
                                        wallGirderBoardLineParam.Add(ele.Id.IntegerValue)
                                    Next
                                End If
                            Next
                        End If

                    End If
                End If
            Next
        End If


        ' Girders are handled like floors but with their own scale, size threshold and height
        ' source, and their holes are not read.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each ele As Element In colCrossGirder
                Dim girderscale As Double = 1
                ' Only girders with a curve location get a centreline graphic, a parallel check
                ' and a scale from GetGirderXS; others keep girderscale = 1.
                If TypeOf ele.Location Is LocationCurve Then
                    Dim girderGraphy As GraphicsBlock = Graphics2D.GetLocationGraphy(m_doc, m_app, ele)
                    If j.IsNQM(pcname) OrElse j.IsWQM(pcname) Then
                        '20210127 梁中线与墙中线平行不生成桥墩柱开
                        If (LayerObjectClass.IsParallelObj(girderGraphy, lineGraphy) = True AndAlso isDedGirder = False) Then
                            ' For NQM or WQM hosts, a girder whose centreline is parallel to
                            ' lineGraphy is skipped unless isDedGirder is True.
                            Continue For
                        End If
                    End If
                    girderscale = GriderClass.GetGirderXS(girderGraphy, ele)
                End If
                ' With girderscale near 1, this passes only when xs is within 0.0001 of 1; with
                ' any other girderscale it passes for any xs. Example: xs = 0.5 and girderscale =
                ' 1 skips, while xs = 0.5 and girderscale = 0.8 proceeds.
                If Not Math.Abs(xs - 1.0) > 0.0001 OrElse Not Math.Abs(girderscale - 1) < 0.0001 Then
                    Dim girderHeight As Double = 0
                    Dim girderThick As Double = 0
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, ele, girderThick, girderHeight)
                    ' Girders whose thickness times height does not exceed mbGirderCondition are
                    ' ignored. For example, 200 by 500 gives 100000, which is skipped when the
                    ' threshold is 100000 or more.
                    If girderThick * girderHeight <= mbGirderCondition Then Continue For
                    Dim girderUpHeight As Integer = 0
                    Dim girderDownHeight As Integer = 0
                    If Math.Abs(girderscale - 1) < 0.0001 Then
                        ' This reader receives the bottom variable before the top one.
                        Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, girderDownHeight, girderUpHeight)
                    Else
                        Dim girderPly As Double = 0
                        Call MemoryProperDataClass.GetGriderHeight(m_doc, ele, girderPly)
                        ' For a scaled girder, the band comes from the bounding box in the
                        ' element's owner view, converted from feet to millimetres with 304.8.
                        Dim bounding As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                        Dim boardUpHeight As Double = bounding.Max.Z * 304.8
                        Dim boardDownHeight As Double = bounding.Min.Z * 304.8
                        If girderPly = 0 Then
                            girderUpHeight = boardUpHeight
                            girderDownHeight = boardDownHeight
                        Else
                            ' With a known depth, the band is centred on the box's mid-height.
                            ' Max.Z = 1 ft and Min.Z = 0 give 304.8 and 0; depth 200 then gives
                            ' (304.8 + 200) / 2 = 252.4 and (304.8 - 200) / 2 = 52.4, stored as
                            ' 252 and 52 in the Integer variables. A depth of 0 uses the box
                            ' limits directly.
                            girderUpHeight = (boardUpHeight + boardDownHeight + girderPly) / 2
                            girderDownHeight = (boardUpHeight + boardDownHeight - girderPly) / 2
                        End If
                    End If
                    ' The girder band is tested against the host band through IsCross; only
                    ' crossing girders are cut.
                    If IsCross(girderUpHeight, girderDownHeight, hostUpHeight, hostDownHeight) Then

                        ' A Nothing girder area, or no returned pieces, skips the girder.
                        Dim girderObj As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(ele)
                        If girderObj Is Nothing Then Continue For
                        Dim crossObjs() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderObj, crossObjs)
                        If crossObjs Is Nothing Then Continue For
                        If Not vertObj Is Nothing Then bottomObj = vertObj

                        ' In the overlapping branch, the isCalcEdgeOverlay rule differs from
                        ' floors. True keeps every piece; False keeps only pieces that do not lie
                        ' on the girder outline, with no host-class test.
                        If OverlayClass.IsOverGraphy1(bottomObj, girderObj) Then
                            For Each curobj As GraphicsBlock In crossObjs
                                '藏板  '20201110  相交的梁中线
                                If isCalcEdgeOverlay OrElse Not OverlayClass.IsOnObjPath(girderObj, curobj) Then '相交的梁中线取消
                                    Dim levelGraphy As New LevelLineGraphy
                                    levelGraphy.lineGraphy = curobj
                                    levelGraphy.upheight = girderUpHeight
                                    levelGraphy.downheight = girderDownHeight
                                    levelGraphy.elem = ele
                                    result.Add(levelGraphy)
                                    wallGirderBoardLineParam.Add(curobj)
                                    wallGirderBoardLineParam.Add(girderUpHeight)
                                    wallGirderBoardLineParam.Add(girderDownHeight)
                                    wallGirderBoardLineParam.Add(ele.Id.IntegerValue)
                                End If
                            Next
                        Else
                            ' Without host/girder overlap, all pieces are kept.
                            For Each curobj As GraphicsBlock In crossObjs
                                Dim levelGraphy As New LevelLineGraphy
                                levelGraphy.lineGraphy = curobj
                                levelGraphy.upheight = girderUpHeight
                                levelGraphy.downheight = girderDownHeight
                                levelGraphy.elem = ele
                                result.Add(levelGraphy)
                                wallGirderBoardLineParam.Add(curobj)
                                wallGirderBoardLineParam.Add(girderUpHeight)
                                wallGirderBoardLineParam.Add(girderDownHeight)
                                wallGirderBoardLineParam.Add(ele.Id.IntegerValue)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' YP boards follow the floor path, except that their holes are not examined.
        If Not colCrossYP Is Nothing AndAlso colCrossYP.Count > 0 Then
            For Each ele As Element In colCrossYP
                Dim topHeight As Integer = 0
                Dim bottomHeight As Integer = 0
                Dim floorscale As Double = 1
                ' As for floors, floorscale is 1, so YP boards are processed only when xs is
                ' within 0.0001 of 1.
                If Not Math.Abs(xs - 1.0) > 0.0001 OrElse Not Math.Abs(floorscale - 1) < 0.0001 Then

                    If Math.Abs(floorscale - 1) < 0.0001 Then
                        Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, ele, topHeight, bottomHeight)
                    Else
                        Dim bounding As BoundingBoxXYZ = ele.BoundingBox(m_doc.GetElement(ele.OwnerViewId))
                        Dim boardUpHeight As Double = bounding.Max.Z * 304.8
                        Dim boardDownHeight As Double = bounding.Min.Z * 304.8
                        Dim plyHeight As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, ele)
                        If plyHeight = 0 Then
                            topHeight = boardUpHeight
                            bottomHeight = boardDownHeight
                        Else
                            topHeight = (boardUpHeight + boardDownHeight + plyHeight) / 2
                            bottomHeight = (boardUpHeight + boardDownHeight - plyHeight) / 2
                        End If
                    End If

                    If IsCross(hostUpHeight, hostDownHeight, topHeight, bottomHeight) Then

                        Dim boardObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(ele)
                        If boardObj Is Nothing Then Continue For
                        Dim crossObjs() As GraphicsBlock = Nothing
                        Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, boardObj, crossObjs)
                        If crossObjs Is Nothing Then Continue For
                        If Not vertObj Is Nothing Then bottomObj = vertObj

                        ' Same filter as floors. With overlap, isCalcEdgeOverlay = True adds
                        ' nothing; otherwise a piece is kept when it is off the board outline or
                        ' when the host is not WQM class.
                        If OverlayClass.IsOverGraphy1(bottomObj, boardObj) Then
                            For Each curobj As GraphicsBlock In crossObjs
                                '藏板，墙类在木板类上的边上生成层高线问题，
                                If isCalcEdgeOverlay Then
                                ElseIf Not OverlayClass.IsOnObjPath(boardObj, curobj) OrElse Not j.IsWQM(pcname) Then '20201105 判断与梁相交的藏板是否处于墙类上在木板类上不添加对象
                                    '需要带上藏板距离墙梁柱的边数据
                                    Dim levelGraphy As New LevelLineGraphy
                                    levelGraphy.lineGraphy = curobj
                                    levelGraphy.upheight = topHeight
                                    levelGraphy.downheight = bottomHeight
                                    levelGraphy.elem = ele
                                    result.Add(levelGraphy)
                                    wallGirderBoardLineParam.Add(curobj)
                                    wallGirderBoardLineParam.Add(topHeight)
                                    wallGirderBoardLineParam.Add(bottomHeight)
                                    wallGirderBoardLineParam.Add(ele.Id.IntegerValue)
                                End If
                            Next
                        Else
                            For Each curobj As GraphicsBlock In crossObjs
                                Dim levelGraphy As New LevelLineGraphy
                                levelGraphy.lineGraphy = curobj
                                levelGraphy.upheight = topHeight
                                levelGraphy.downheight = bottomHeight
                                levelGraphy.elem = ele
                                result.Add(levelGraphy)
                                wallGirderBoardLineParam.Add(curobj)
                                wallGirderBoardLineParam.Add(topHeight)
                                wallGirderBoardLineParam.Add(bottomHeight)
                                wallGirderBoardLineParam.Add(ele.Id.IntegerValue)
                            Next
                        End If

                    End If
                End If
            Next
        End If

        ' TYTG and YX parameter sets carry ready area objects with their own bands. They are cut
        ' against lineGraphy but not tested with IsCross, and they are not appended to
        ' wallGirderBoardLineParam.
        If Not colTYTGParam Is Nothing AndAlso colTYTGParam.Count > 0 Then
            Dim holeObjs() As GraphicsBlock = Nothing
            For Each curparam As OverObjClass In colTYTGParam
                ' Entries without an area object, or whose id is DBNull or 0, are skipped because
                ' the id is needed to resolve the source element.
                If curparam.obj Is Nothing OrElse IsDBNull(curparam.id) OrElse curparam.id = 0 Then Continue For
                Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, curparam.obj, holeObjs)
                If holeObjs Is Nothing Then Continue For
                If Not vertObj Is Nothing Then bottomObj = vertObj
                For Each curobj As GraphicsBlock In holeObjs
                    Dim levelGraphy As New LevelLineGraphy
                    levelGraphy.lineGraphy = curobj
                    ' Heights come straight from the parameter object, not from the element.
                    levelGraphy.upheight = curparam.upHeight
                    levelGraphy.downheight = curparam.downHeight
                    ' The stored integer id is turned back into the document element.
                    levelGraphy.elem = m_doc.GetElement(New ElementId(curparam.id))
                    result.Add(levelGraphy)
                Next
            Next
        End If

        ' YX parameters are processed exactly like the TYTG set above.
        If Not colYXParam Is Nothing AndAlso colYXParam.Count > 0 Then
            Dim holeObjs() As GraphicsBlock = Nothing
            For Each curparam As OverObjClass In colYXParam
                If curparam.obj Is Nothing OrElse IsDBNull(curparam.id) OrElse
                curparam.id = 0 Then Continue For
                Call OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, curparam.obj, holeObjs)
                If holeObjs Is Nothing Then Continue For
                If Not vertObj Is Nothing Then bottomObj = vertObj
                For Each curobj As GraphicsBlock In holeObjs
                    Dim levelGraphy As New LevelLineGraphy
                    levelGraphy.lineGraphy = curobj
                    levelGraphy.upheight = curparam.upHeight
                    levelGraphy.downheight = curparam.downHeight
                    levelGraphy.elem = m_doc.GetElement(New ElementId(curparam.id))
                    result.Add(levelGraphy)
                Next
            Next
        End If
        ' Carries over previously built groups in the four-item layout used for
        ' wallGirderBoardLineParam.
        If Not poleWallGirderLineParam Is Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' The Collection is 1-based, so i visits 1, 5, 9 and so on, and i to i + 3 hold piece,
            ' top, bottom and id. For example, with 8 items the groups start at 1 and 5.
            For i As Integer = 1 To poleWallGirderLineParam.Count Step 4
                ' A group with no piece, or with a DBNull or 0 id, is skipped.
                If poleWallGirderLineParam(i) Is Nothing OrElse IsDBNull(poleWallGirderLineParam(i + 3)) OrElse
                 poleWallGirderLineParam(i + 3) = 0 Then Continue For
                Dim levelGraphy As New LevelLineGraphy
                levelGraphy.lineGraphy = poleWallGirderLineParam(i)
                levelGraphy.upheight = poleWallGirderLineParam(i + 1)
                levelGraphy.downheight = poleWallGirderLineParam(i + 2)
                levelGraphy.elem = m_doc.GetElement(New ElementId(CInt(poleWallGirderLineParam(i + 3))))
                result.Add(levelGraphy)
                ' Accepted groups are copied unchanged into wallGirderBoardLineParam, after the
                ' groups this call built itself.
                wallGirderBoardLineParam.Add(poleWallGirderLineParam(i))
                wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 1))
                wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 2))
                wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 3))
            Next
        End If


        ' Result order is floor pieces, girder pieces, YP pieces, TYTG, YX, then carried-over
        ' groups.
        Return result
    End Function


End Class
