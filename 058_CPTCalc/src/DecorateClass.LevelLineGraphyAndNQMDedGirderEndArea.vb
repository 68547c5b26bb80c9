' Collects the horizontal line pieces where crossing floors and girders meet a host element, and
' uses them to add a length-based total to a caller's running value.
' GetLevelLineGraphyWithGirderAndBoard checks each crossing floor and girder against the host's
' height range. It clips a given line graphic against that element's bottom area and records each
' kept piece twice: as a LevelLineGraphy object and as four flat entries (graphic, up height, down
' height, element id) in a ByRef collection. GetNQMDedGirderEndArea calls it, groups the pieces by
' elevation, and passes each group through GetOrderObjParamWithoutRepeat. It then adds piece
' length times the IsCross type value to girderArea for elements whose class name is on its list.
' Both methods read the shared m_doc, m_app and CadObj members.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Events
Imports Autodesk.Revit.UI
Imports CadLib
Imports ElevationLib
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass
Partial Public Class DecorateClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' Returns one LevelLineGraphy per kept piece from crossing floors, girders and any passed-in
    ''' poleWallGirderLineParam entries. Floor-hole pieces go to colFloorHoleLevelGraphy instead.
    ''' Every kept piece is also appended to wallGirderBoardLineParam in groups of four, so callers
    ''' can read either form.
    ''' </summary>
    Public Function GetLevelLineGraphyWithGirderAndBoard(ByVal host As Autodesk.Revit.DB.Element,
                                                     ByVal poleOrWallAreaGraphy As GraphicsBlock,
                                                     ByVal xs As Double,
                                                     ByVal mbGirderCondition As Double,
                                                     ByVal lineGraphy As GraphicsBlock,
                                                     ByVal poleWallGirderLineParam As Collection,
                                                     ByVal colCrossFloor As Collection, ByVal colCrossGirder As Collection,
                                                     ByVal isCalcEdgeOverlay As Boolean, ByRef wallGirderBoardLineParam As Collection,
                                                     ByRef colFloorHoleLevelGraphy As Collection) As Collection
        Dim colLevelLineGraphy As New Collection
        ' An existing wallGirderBoardLineParam is appended to rather than cleared, so repeated
        ' calls with the same collection keep growing it.
        If wallGirderBoardLineParam Is Nothing Then wallGirderBoardLineParam = New Collection
        ' The hole collection, unlike the line-param collection, is always replaced with a new
        ' empty one.
        colFloorHoleLevelGraphy = New Collection
        ' The method returns early only when both floor and girder inputs are empty; one non-empty
        ' list is enough to continue.
        If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
            If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
                Return colLevelLineGraphy
            End If
        End If
        Dim hostGraphy As GraphicsBlock = Nothing
        ' Without the host's area graphic nothing can be clipped, so an empty result is returned.
        MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, host, hostGraphy)
        If hostGraphy Is Nothing Then
            Return colLevelLineGraphy
        End If

        Dim height As Double = 0
        Dim uheight As Double = 0
        Dim className As String = MemoryProperDataClass.GetComponentClassName(host, m_doc)

        Dim judge As New Judgement
        ' The host's lower and upper heights come from a different lookup depending on which
        ' class-name test passes. They are the range every floor and girder is tested against
        ' below.
        If judge.IsPole(className) Then
            Call MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, host, height, uheight)
        ElseIf judge.IsWall(className) Then
            Call MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, host, height, uheight)
        Else
            Call MemoryProperDataClass.GetComponentElevation(m_doc, host, height, uheight)
        End If
        Dim ggc As New GriderClass
        Dim typeName As String = String.Empty
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each elem As Autodesk.Revit.DB.Element In colCrossFloor
                Dim boardFlag As Boolean = False
                Dim boardXs As Double = BoardClass.GetBoardXS(m_doc, m_app, elem, boardFlag)
                ' When the caller's xs differs from 1, floors whose own factor is 1 are skipped.
                ' For example, xs 1.2 and boardXs 1.0 skips the floor. With xs 1.0 no floor is
                ' skipped here.
                If Math.Abs(xs - 1.0) > 0.0001 AndAlso Math.Abs(boardXs - 1.0) < 0.0001 Then
                    Continue For
                End If
                Dim downheight As Integer = 0
                Dim upheight As Integer = 0
                ' A factor of 1 uses the stored absolute heights. Any other factor derives them
                ' from the element's bounding box instead.
                If Math.Abs(boardXs - 1.0) < 0.0001 Then
                    Call MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, elem, upheight, downheight)
                Else
                    Dim bbox = elem.BoundingBox(CType(m_doc.GetElement(elem.OwnerViewId), View))
                    ' Revit internal lengths are in feet, so multiplying by 304.8 gives
                    ' millimetres.
                    Dim maxz As Double = bbox.Max.Z * 304.8
                    Dim minz As Double = bbox.Min.Z * 304.8
                    Dim ply As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, elem)
                    If ply = 0 Then
                        upheight = maxz
                        downheight = minz
                    Else
                        ' The range is centred on the box midpoint with a span of ply times
                        ' boardXs. For example, maxz 3000, minz 2800, ply 120, boardXs 1.5 gives
                        ' up (5800+180)/2 = 2990 and down (5800-180)/2 = 2810.
                        upheight = CInt((maxz + minz + ply * boardXs) / 2)
                        downheight = CInt((maxz + minz - ply * boardXs) / 2)
                    End If
                End If
                Dim typAs As Integer = 0

                ' The host range is passed first and the floor range second. The girder check
                ' later passes them in the opposite order.
                If BaseGraphy.IsCross(CInt(height), CInt(uheight),
                                      upheight, downheight, typAs) Then
                    Dim elemBottomGraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(elem)
                    If elemBottomGraphy Is Nothing Then
                        Continue For
                    End If
                    Dim cross() As GraphicsBlock = Nothing

                    ' Clips the line graphic against the floor's bottom area. A floor with no
                    ' overlap yields Nothing and is skipped.
                    Call GetOverObj1Graphy(CadObj, lineGraphy, elemBottomGraphy, cross)
                    If cross Is Nothing Then
                        Continue For
                    End If
                    If poleOrWallAreaGraphy IsNot Nothing Then
                        ' Once replaced, hostGraphy stays as the passed area for all later floors
                        ' and for the girder loop.
                        hostGraphy = poleOrWallAreaGraphy
                    End If
                    Dim exnotCrossArea() As GraphicsBlock = Nothing
                    ' Fills exnotCrossArea with the parts of the floor's bottom area that lie
                    ' outside the host graphic. These are used only in the branch below.
                    Call GetNotOverGraphy1(CadObj, elemBottomGraphy, hostGraphy, exnotCrossArea)
                    If IsOverGraphy1(hostGraphy, elemBottomGraphy) Then
                        '如果柱边线相交则计算边线交均要计入梁边线信息
                        For Each cc In cross
                            ' When isCalcEdgeOverlay is set, nothing is recorded for this piece in
                            ' this branch.
                            If isCalcEdgeOverlay Then
                            Else
                                ' With a passed host area, each crossing piece is clipped again
                                ' against the floor parts outside the host, and only those
                                ' sub-pieces are kept. Without it, the whole piece is kept.
                                If poleOrWallAreaGraphy IsNot Nothing AndAlso exnotCrossArea IsNot Nothing Then
                                    For Each nca In exnotCrossArea
                                        Dim overObj() As GraphicsBlock = Nothing
                                        Call GetOverObj1Graphy(CadObj, cc, nca, overObj)
                                        If overObj IsNot Nothing Then
                                            For Each ss In overObj
                                                Dim levelLG As New LevelLineGraphy
                                                levelLG.lineGraphy = ss
                                                levelLG.upheight = upheight
                                                levelLG.downheight = downheight
                                                levelLG.elem = elem
                                                colLevelLineGraphy.Add(levelLG)

                                                ' The four-entry order (graphic, up, down, element
                                                ' id) must match the Step 4 readers at the end of
                                                ' this method and in GetNQMDedGirderEndArea.
                                                wallGirderBoardLineParam.Add(ss)
                                                wallGirderBoardLineParam.Add(upheight)
                                                wallGirderBoardLineParam.Add(downheight)
                                                wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                                            Next
                                        End If
                                    Next
                                Else
                                    Dim levelLG As New LevelLineGraphy
                                    levelLG.lineGraphy = cc
                                    levelLG.upheight = upheight
                                    levelLG.downheight = downheight
                                    levelLG.elem = elem
                                    colLevelLineGraphy.Add(levelLG)
                                    wallGirderBoardLineParam.Add(cc)
                                    wallGirderBoardLineParam.Add(upheight)
                                    wallGirderBoardLineParam.Add(downheight)
                                    wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                                End If
                            End If
                        Next
                    Else
                        For Each cc In cross
                            Dim levelLG As New LevelLineGraphy
                            levelLG.lineGraphy = cc
                            levelLG.upheight = upheight
                            levelLG.downheight = downheight
                            levelLG.elem = elem
                            colLevelLineGraphy.Add(levelLG)
                            wallGirderBoardLineParam.Add(cc)
                            wallGirderBoardLineParam.Add(upheight)
                            wallGirderBoardLineParam.Add(downheight)
                            wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                        Next
                    End If

                    ' Hole outlines of a crossed floor are clipped against the same line graphic.
                    ' Their pieces go to colFloorHoleLevelGraphy instead of the main result, but
                    ' still into the flat param collection.
                    Dim colHole As Collection = ggc.GetHoleObj(m_doc, m_app, elem)
                    If colHole IsNot Nothing AndAlso colHole.Count > 0 Then
                        For Each ss As GraphicsBlock In colHole
                            ' cross is reused here, so each hole overwrites the floor pieces
                            ' already recorded above.
                            Call GetOverObj1Graphy(CadObj, lineGraphy, ss, cross)
                            If cross Is Nothing Then
                                Continue For
                            End If
                            ' This test uses the floor's bottom area, not the hole, so every hole
                            ' of one floor takes the same branch.
                            If IsOverGraphy1(hostGraphy, elemBottomGraphy) Then
                                For Each cc In cross
                                    If isCalcEdgeOverlay Then
                                    Else
                                        ' A hole piece is dropped only when it lies on the floor's
                                        ' bottom path and the host class passes IsWQM. Every other
                                        ' piece is kept.
                                        If Not IsOnObjPath(elemBottomGraphy, cc) OrElse Not judge.IsWQM(className) Then
                                            Dim levelLG As New LevelLineGraphy
                                            levelLG.lineGraphy = cc
                                            levelLG.upheight = upheight
                                            levelLG.downheight = downheight
                                            levelLG.elem = elem
                                            colFloorHoleLevelGraphy.Add(levelLG)
                                            wallGirderBoardLineParam.Add(cc)
                                            wallGirderBoardLineParam.Add(upheight)
                                            wallGirderBoardLineParam.Add(downheight)
                                            wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                                        End If
                                    End If
                                Next
                            Else
                                For Each cc In cross
                                    Dim levelLG As New LevelLineGraphy
                                    levelLG.lineGraphy = cc
                                    levelLG.upheight = upheight
                                    levelLG.downheight = downheight
                                    levelLG.elem = elem
                                    colFloorHoleLevelGraphy.Add(levelLG)
                                    wallGirderBoardLineParam.Add(cc)
                                    wallGirderBoardLineParam.Add(upheight)
                                    wallGirderBoardLineParam.Add(downheight)
                                    wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                                Next
                            End If
                        Next
                    End If
                End If
            Next
        End If
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each elem As Autodesk.Revit.DB.Element In colCrossGirder
                Dim gXS As Double = 1
                ' Only curve-located girders get the parallel test and their own factor. Any other
                ' girder keeps gXS at 1.
                If TypeOf elem.Location Is LocationCurve Then
                    '-----获取梁路径坐标，判断是否平行-----
                    Dim girderGraphy As GraphicsBlock = Graphics2DLib.Graphics2D.GetLocationGraphy(m_doc, m_app, elem)
                    ' For hosts passing IsNQM or IsWQM, a girder whose location path is parallel
                    ' to the line graphic contributes nothing.
                    If (judge.IsNQM(className) OrElse judge.IsWQM(className)) AndAlso
                        LayerObjectClass.IsParallelObj(girderGraphy, lineGraphy) Then
                        Continue For
                    End If
                    gXS = GriderClass.GetGirderXS(girderGraphy, elem)
                End If
                ' This is the same factor rule as for floors: with xs other than 1, girders whose
                ' factor is 1 are skipped.
                If Math.Abs(xs - 1.0) > 0.0001 AndAlso Math.Abs(gXS - 1.0) < 0.0001 Then
                    Continue For
                End If
                Dim girderHeight As Double = 0 : Dim girderThk As Double = 0
                Call MemoryProperDataClass.GetGriderHeight(m_doc, elem, girderThk, girderHeight)
                ' Girders whose thickness times height does not exceed mbGirderCondition are
                ' ignored. For example, 200 × 400 = 80000 against a condition of 100000 skips the
                ' girder.
                If girderThk * girderHeight <= mbGirderCondition Then
                    Continue For
                End If
                Dim downheight As Integer = 0
                Dim upheight As Integer = 0
                If Math.Abs(gXS - 1.0) < 0.0001 Then
                    ' Down height is the third argument here and up height the fourth, the reverse
                    ' of the board height call.
                    Call MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, elem, downheight, upheight)
                Else
                    Dim ttt As Double = 0
                    ' A second call reads only the thickness value into ttt, which sets the span
                    ' used below.
                    Call MemoryProperDataClass.GetGriderHeight(m_doc, elem, ttt, 0)
                    Dim bbox = elem.BoundingBox(CType(m_doc.GetElement(elem.OwnerViewId), View))
                    Dim maxz As Double = bbox.Max.Z * 304.8
                    Dim minz As Double = bbox.Min.Z * 304.8
                    If ttt = 0 Then
                        upheight = maxz
                        downheight = minz
                    Else
                        ' Same midpoint rule as for floors, without a factor. For example, maxz
                        ' 3000, minz 2400, ttt 300 gives up 2850 and down 2550.
                        upheight = CInt((maxz + minz + ttt) / 2)
                        downheight = CInt((maxz + minz - ttt) / 2)
                    End If
                End If

                Dim typAs As Integer = 0
                ' The girder range comes first here, then the host range truncated to Integer.
                If BaseGraphy.IsCross(upheight, downheight, CInt(height), CInt(uheight), typAs) Then
                    ' The girder's area graphic is built from the element, and the line graphic is
                    ' clipped against it.
                    Dim elemBottomGraphy As GraphicsBlock = BaseGraphy.ConstructGirderAreaObj(elem)
                    If elemBottomGraphy Is Nothing Then
                        Continue For
                    End If
                    Dim cross() As GraphicsBlock = Nothing

                    Call GetOverObj1Graphy(CadObj, lineGraphy, elemBottomGraphy, cross)
                    If cross Is Nothing Then
                        Continue For
                    End If
                    If poleOrWallAreaGraphy IsNot Nothing Then
                        hostGraphy = poleOrWallAreaGraphy
                    End If
                    If IsOverGraphy1(hostGraphy, elemBottomGraphy) Then
                        '如果柱边线相交则计算边线交均要计入梁边线信息
                        For Each cc In cross
                            ' When the host overlaps the girder area, a piece is kept if edge
                            ' overlap is requested or the piece is not on the girder area's path.
                            If isCalcEdgeOverlay OrElse Not IsOnObjPath(elemBottomGraphy, cc) Then
                                Dim levelLG As New LevelLineGraphy
                                levelLG.lineGraphy = cc
                                levelLG.upheight = upheight
                                levelLG.downheight = downheight
                                levelLG.elem = elem
                                colLevelLineGraphy.Add(levelLG)
                                wallGirderBoardLineParam.Add(cc)
                                wallGirderBoardLineParam.Add(upheight)
                                wallGirderBoardLineParam.Add(downheight)
                                wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                            End If
                        Next
                    Else
                        For Each cc In cross
                            Dim levelLG As New LevelLineGraphy
                            levelLG.lineGraphy = cc
                            levelLG.upheight = upheight
                            levelLG.downheight = downheight
                            levelLG.elem = elem
                            colLevelLineGraphy.Add(levelLG)
                            wallGirderBoardLineParam.Add(cc)
                            wallGirderBoardLineParam.Add(upheight)
                            wallGirderBoardLineParam.Add(downheight)
                            wallGirderBoardLineParam.Add(elem.Id.IntegerValue)
                        Next
                    End If
                End If

            Next
        End If
        ' Entries already found for poles or walls are merged in after floors and girders, so they
        ' appear last in both outputs.
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' The loop reads four entries per step, so the collection's count must be a multiple
            ' of four or the last step reads past its end.
            For n As Integer = 1 To poleWallGirderLineParam.Count Step 4
                ' Entries with no graphic, a DBNull id or an id of 0 are skipped.
                If poleWallGirderLineParam(n) IsNot Nothing AndAlso Not IsDBNull(poleWallGirderLineParam(n + 3)) AndAlso
                    Not poleWallGirderLineParam(n + 3) = 0 Then
                    Dim levelLG As New LevelLineGraphy
                    levelLG.lineGraphy = poleWallGirderLineParam(n)
                    levelLG.upheight = poleWallGirderLineParam(n + 1)
                    levelLG.downheight = poleWallGirderLineParam(n + 2)
                    ' The element is looked up again from the stored integer id, so it resolves
                    ' only if it still exists in m_doc.
                    levelLG.elem = m_doc.GetElement(New ElementId(CInt(poleWallGirderLineParam(n + 3))))
                    colLevelLineGraphy.Add(levelLG)
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(n))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(n + 1))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(n + 2))
                    wallGirderBoardLineParam.Add(poleWallGirderLineParam(n + 3))
                End If
            Next

        End If

        Return colLevelLineGraphy
    End Function

    ''' <summary>
    ''' Adds to girderArea, for one decoration element, the lengths of line pieces from crossing
    ''' floors and girders that lie within its height range. It also records each contributing
    ''' element id once in col3DCheckId.
    ''' </summary>
    Private Sub GetNQMDedGirderEndArea(ByVal poleDecorate As Autodesk.Revit.DB.Element, ByVal wlist As List(Of Wall),
                                       ByVal lineGraphy As GraphicsBlock,
                                       ByVal mbGirderCondition As Double,
                                       ByVal colCrossPole As Collection,
                                       ByVal colCrossFloor As Collection, ByVal isDedGirderEnd As Boolean,
                                       ByVal girderCondition As Double, ByVal isDedGirder As Boolean,
                                       ByVal colCrossGirder As Collection,
                                       ByVal isCalcEdgeOverlay As Boolean,
                                       ByVal isUltra As Boolean,
                                       ByVal ultraCondition As Double,
                                       ByRef girderArea As Double, ByRef col3DCheckId As Collection)
        ' With no crossing floors and no crossing girders there is nothing to measure, and
        ' girderArea is left unchanged.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso
            (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
            Exit Sub
        End If
        '处理构件
        Dim height As Integer = 0
        Dim uheight As Integer = 0
        ' Wall height lookup is used for this element whatever its class.
        Call MemoryProperDataClass.GetWallAbsoluteUDHeight(
            m_doc, poleDecorate, height, uheight)
        If isUltra Then
            ' In ultra mode the lower bound is lifted above the top. For example, uheight 3000 and
            ' ultraCondition 500 give height 3500.
            height = uheight + ultraCondition
        End If
        Dim gb As GraphicsBlock = Nothing
        If lineGraphy IsNot Nothing Then
            ' A supplied line graphic takes priority. Otherwise the element's own line graphic is
            ' read, and without one the method stops.
            gb = lineGraphy
        Else
            gb = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app,
                                                           poleDecorate)
        End If

        If gb Is Nothing Then Exit Sub
        '过滤柱族
        Dim colPoleFilter As New Collection
        ' Collection keys must be distinct, so these six resource values have to differ or Add
        ' throws.
        colPoleFilter.Add(rst.brick_Bottom, rst.brick_Bottom)
        colPoleFilter.Add(rst.brick_Top, rst.brick_Top)
        colPoleFilter.Add(rst.tile_Bottom, rst.tile_Bottom)
        colPoleFilter.Add(rst.tile_Top, rst.tile_Top)
        colPoleFilter.Add(rst.stucco_Lower, rst.stucco_Lower)
        colPoleFilter.Add(rst.stucco_Upper, rst.stucco_Upper)

        '过滤楼层
        Dim colFloorFilter As New Collection
        colFloorFilter.Add(rst.dd_Floor, rst.dd_Floor)

        '获取楼板与柱子的相交信息，只计算柱子底以下的面积
        Dim colCrossFloorGraphy As Collection = Nothing
        Dim colLevelLinegraphy = GetLevelLineGraphyWithGirderAndBoard(
            poleDecorate, wlist, 1, mbGirderCondition, gb, colCrossPole, colCrossFloor, isDedGirderEnd, girderCondition, isDedGirder, colCrossGirder, isCalcEdgeOverlay, colCrossFloorGraphy)

        ' The pieces come back grouped by elevation. Each group is handled separately below, and a
        ' Nothing result ends the method.
        Dim colLevelLG As Collection = OrderLineGraphysByElevation(colLevelLinegraphy)
        If colLevelLG Is Nothing Then Exit Sub
        For Each ss As Collection In colLevelLG
            If ss.Count = 0 Then Continue For
            ' Each group is flattened into the same four-entry layout that
            ' GetOrderObjParamWithoutRepeat reads.
            Dim colTemplat As New Collection
            For Each v In ss
                Dim levelLG As LevelLineGraphy = v
                colTemplat.Add(levelLG.lineGraphy)
                colTemplat.Add(levelLG.upheight)
                colTemplat.Add(levelLG.downheight)
                colTemplat.Add(levelLG.elem.Id.IntegerValue)
            Next
            Dim colOrderLineGraphy As Collection = Nothing
            Call GetOrderObjParamWithoutRepeat(gb, colPoleFilter,
                                               colFloorFilter, colTemplat, colOrderLineGraphy)
            If colOrderLineGraphy Is Nothing OrElse colOrderLineGraphy.Count <= 0 Then Continue For
            ' The ordered output uses the same four-entry stride: graphic, up height, down height,
            ' element id.
            For m As Integer = 1 To colOrderLineGraphy.Count Step 4
                ' Entries with element id 0 contribute nothing to the area.
                If colOrderLineGraphy(m + 3) = 0 Then

                Else
                    Dim ddd As String = MemoryProperDataClass.GetComponentClassName(
                    m_doc.GetElement(New ElementId(CInt(colOrderLineGraphy(m + 3)))), m_doc)

                    Dim xtyp As Integer = 0
                    ' Each piece's own range is tested against this element's range. xtyp, set by
                    ' IsCross, is then the multiplier on the piece length.
                    If Not BaseGraphy.IsCross(height, uheight,
                                          colOrderLineGraphy(m + 1), colOrderLineGraphy(m + 2), xtyp) Then
                    Else

                        ' Only pieces whose source element has one of these five class names are
                        ' counted.
                        If ddd = "砖" OrElse ddd = "石" OrElse ddd = "抹灰" OrElse
                        ddd = "幕墙" OrElse ddd = "涂料" Then
                            ' Adds length times xtyp. For example, a 1200 length with xtyp 1 adds
                            ' 1200, and with xtyp 0 adds nothing.
                            girderArea += CType(
                                             colOrderLineGraphy(m), GraphicsBlock).CalcLen * xtyp
                            ' Ids are keyed by their string form, and the Contains check prevents
                            ' a duplicate-key error when one element gives several pieces.
                            If Not col3DCheckId.Contains(colOrderLineGraphy(m + 3).ToString) Then
                                col3DCheckId.Add(colOrderLineGraphy(m + 3),
                                                 colOrderLineGraphy(m + 3).ToString)
                            End If
                        End If
                    End If
                End If
            Next
        Next

    End Sub

End Class
