' Works out how much of a wall's two faces is covered by intersecting columns, T-walls, girders,
' boards and other walls, and adds the covered lengths times a height factor into four running
' totals. For each intersecting element it derives a bottom/top elevation pair and skips the
' element unless IsCross reports that range overlapping the wall's. Otherwise it overlays the
' element's plan area graphic on the wall's left and right side lines. Each resulting piece is
' wrapped in an OverObjClass carrying that range, the element id and an overlay priority, and all
' pieces go into one collection. That collection is grouped by elevation and reduced against the
' wall mid line, and each surviving piece is sorted by component class name into the pole, wall,
' board or girder total. Ids of elements that pass the final overlap check are recorded once in
' col3DCheckId.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports CptLib.BaseGraphy
Imports CptLib.CalcGeometry2D
Imports ElevationLib.MemoryProperDataClass
Imports GraphicsMathLib
Imports GraphicsMathLib.OverlayClass

Partial Public Class WallClass
	Inherits BaoWenDecorateBase


    ''' <summary>
    ''' The four area arguments are only incremented, never reset, so the caller sets their starting
    ''' values. col3DCheckId must be a keyed Collection created by the caller, since Contains and
    ''' Add are called on it directly.
    ''' </summary>
    Private Sub GetWallSubArea1(ByVal elem As Element, ByVal wallInterElem As WallInterElem, _
                                      ByRef poleArea As Double, ByRef wallArea As Double, ByRef girderArea As Double, ByRef boardArea As Double, _
                                      ByRef col3DCheckId As Collection)
        ' Side lines and the mid line come from curEle, while the elevations below are read from
        ' elem. sideLines(0) and sideLines(1) serve as the left and right faces, so the array must
        ' hold at least two blocks.
        Dim sideLines As GraphicsBlock() = GetWallSideParallelMidLine(curEle, False) '获取内、外侧边线
        Dim midLine As GraphicsBlock = GetMidLine(PubModule.m_doc, PubModule.m_app, curEle)
        Dim left As GraphicsBlock = sideLines(0)
        Dim right As GraphicsBlock = sideLines(1)

        Dim wallDownHeight As Double = 0
        Dim wallUpHeight As Double = 0
        ' wallDownHeight and wallUpHeight are filled by reference here and form the range that the
        ' girder, board and final checks test against.
        GetWallAbsoluteUDHeight(m_doc, elem, wallDownHeight, wallUpHeight)

        Dim colObj As New Collection  '用来收集所有收集到的重合构件的显层面积曲线
        ' Each column that IsCross accepts is overlaid on both faces separately, so a column
        ' touching both faces yields pieces for each face, all with the same id and the 柱
        ' priority. The column and T-wall checks pass upheight and downHeight rather than the
        ' locals read above.
        If wallInterElem.colInterPole IsNot Nothing Then
            For Each pole As Element In wallInterElem.colInterPole
                Dim poleBottom As Integer = 0
                Dim poleTop As Integer = 0
                GetPoleAbsoluteUDHeight(m_doc, pole, poleTop, poleBottom)
                Dim k = 0
                If IsCross(upheight, downHeight, poleTop, poleBottom, k) = True Then
                    Dim poleAreaGraphy As GraphicsBlock = Nothing
                    ' A column whose area lookup returns False or gives Nothing is skipped
                    ' entirely.
                    If GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, pole, poleAreaGraphy) AndAlso poleAreaGraphy IsNot Nothing Then   '柱例外面
                        Dim fldOverObjs() As GraphicsBlock = Nothing
                        GetOverObj1Graphy(CadObj, left, poleAreaGraphy, fldOverObjs)
                        If fldOverObjs IsNot Nothing Then
                            For Each obj As GraphicsBlock In fldOverObjs
                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = poleTop
                                overObj.downHeight = poleBottom
                                overObj.id = pole.Id.IntegerValue
                                overObj.priority = AreaOverLayPriority.柱   'add at 2011.11.4
                                colObj.Add(overObj)
                            Next
                        End If
                        ' fldOverObjs is cleared before the second overlay so that a call leaving
                        ' it unassigned cannot re-add the left-face pieces under the right face.
                        fldOverObjs = Nothing
                        GetOverObj1Graphy(CadObj, right, poleAreaGraphy, fldOverObjs)
                        If fldOverObjs IsNot Nothing Then
                            For Each obj As GraphicsBlock In fldOverObjs
                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = poleTop
                                overObj.downHeight = poleBottom
                                overObj.id = pole.Id.IntegerValue
                                overObj.priority = AreaOverLayPriority.柱   'add at 2011.11.4
                                colObj.Add(overObj)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' T-walls follow the same two-face pattern as columns, using the outline from
        ' GetWallGraphy and the 其余构件 priority. The heights stored on each piece are tWallH and
        ' tWallL in the slot order GetWallAbsoluteUDHeight fills them.
        If wallInterElem.colInterTWall IsNot Nothing AndAlso wallInterElem.colInterTWall.Count > 0 Then
            For Each tWall As Element In wallInterElem.colInterTWall
                Dim tWallH As Integer = 0
                Dim tWallL As Integer = 0
                GetWallAbsoluteUDHeight(m_doc, tWall, tWallH, tWallL)
                Dim k = 0
                If IsCross(upheight, downHeight, tWallH, tWallL, k) Then
                    Dim tWallAreaGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(tWall)
                    If Not tWallAreaGraphy Is Nothing Then
                        Dim fldOverObjs() As GraphicsBlock = Nothing
                        GetOverObj1Graphy(CadObj, left, tWallAreaGraphy, fldOverObjs)
                        If fldOverObjs IsNot Nothing Then
                            For Each obj As GraphicsBlock In fldOverObjs
                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = tWallH
                                overObj.downHeight = tWallL
                                overObj.id = tWall.Id.IntegerValue
                                overObj.priority = AreaOverLayPriority.其余构件   'add at 2011.11.4
                                colObj.Add(overObj)
                            Next
                        End If
                        fldOverObjs = Nothing
                        GetOverObj1Graphy(CadObj, right, tWallAreaGraphy, fldOverObjs)
                        If fldOverObjs IsNot Nothing Then
                            For Each obj As GraphicsBlock In fldOverObjs
                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = tWallH
                                overObj.downHeight = tWallL
                                overObj.id = tWall.Id.IntegerValue
                                overObj.priority = AreaOverLayPriority.其余构件  'add at 2011.11.4
                                colObj.Add(overObj)
                            Next
                        End If

                    End If
                End If
            Next
        End If

        If wallInterElem.colInterGirder IsNot Nothing AndAlso wallInterElem.colInterGirder.Count > 0 Then
            ' One GriderClass instance serves every girder, so GetExtendGirderLocation can extend
            ' each girder line with reference to the whole colInterGirder set. A girder whose
            ' extended line comes back Nothing is skipped.
            Dim griderT As New GriderClass
            For Each grider As Element In wallInterElem.colInterGirder
                Dim girderUpHeight = 0
                Dim girderDownHeight = 0
                Dim grline As GraphicsBlock = GriderClass.GetGirderLine(grider)
                grline = griderT.GetExtendGirderLocation(grline, grider, wallInterElem.colInterGirder)
                If grline IsNot Nothing Then
                    ' When GetGirderXS is 1 (within 0.0001), the heights come from
                    ' GetQFAbsoluteUDHeight. Otherwise the range is rebuilt around the centre of
                    ' the girder's bounding box in its owner view.
                    If System.Math.Abs(GriderClass.GetGirderXS(grline, grider) - 1) < 0.0001 Then
                        GetQFAbsoluteUDHeight(m_doc, m_app, grider, girderDownHeight, girderUpHeight)
                    Else
                        Dim grderFullLineBox As BoundingBoxXYZ = grider.get_BoundingBox(m_doc.GetElement(grider.OwnerViewId))
                        ' Bounding-box Z is in feet, and multiplying by 304.8 gives millimetres.
                        Dim girderUP As Double = grderFullLineBox.Max.Z * 304.8
                        Dim girderDown As Double = grderFullLineBox.Min.Z * 304.8
                        Dim midElevationZ As Double = (girderUP + girderDown) / 2
                        Dim grderhight As Integer = 0
                        GetGriderHeight(m_doc, grider, grderhight, 0, m_app)

                        ' The girder height from GetGriderHeight is split evenly above and below
                        ' the box's mid elevation. For example, a box from 0 to 10 feet gives 0
                        ' and 3048 mm with a mid of 1524, and a height of 600 then gives a range
                        ' from 1224 to 1824.
                        girderUpHeight = midElevationZ + grderhight / 2
                        girderDownHeight = midElevationZ - grderhight / 2
                    End If
                    Dim m = 0
                    If IsCross(wallDownHeight, wallUpHeight, girderUpHeight, girderDownHeight, m) = True Then
                        Dim girderUp As Integer = 0
                        Dim girderDown As Integer = 0
                        ' With a mid line, the area is built by GetAreaObj from that line and half
                        ' of the fourth value GetGriderHeight returns. Without one, the
                        ' component's own area graphic is used.
                        Dim girderline As GraphicsBlock = GetMidLine(PubModule.m_doc, PubModule.m_app, grider)
                        GetGriderHeight(m_doc, grider, girderDown, girderUp, m_app) 'Q/2
                        Dim girderAreaGraphy As GraphicsBlock = Nothing
                        If girderline Is Nothing Then
                            GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, grider, girderAreaGraphy)
                        Else
                            girderAreaGraphy = CalcGeometry2D.GetAreaObj(girderline, girderUp / 2)
                        End If

                        If Not girderAreaGraphy Is Nothing Then
                            Dim fldOverObjs() As GraphicsBlock = Nothing
                            GetOverObj1Graphy(CadObj, left, girderAreaGraphy, fldOverObjs)
                            If Not fldOverObjs Is Nothing Then
                                For Each obj As GraphicsBlock In fldOverObjs
                                    m = 0
                                    Dim overObj As New OverObjClass
                                    overObj.obj = obj
                                    overObj.upHeight = girderUpHeight
                                    overObj.downHeight = girderDownHeight
                                    overObj.id = grider.Id.IntegerValue
                                    ' Girder pieces keep the elevation range computed above, not
                                    ' the values from the second GetGriderHeight call. They carry
                                    ' the 梁板 priority shared with boards.
                                    overObj.priority = AreaOverLayPriority.梁板  '//非主梁 add at 2011.04.09
                                    colObj.Add(overObj)
                                Next
                            End If
                            fldOverObjs = Nothing
                            GetOverObj1Graphy(CadObj, right, girderAreaGraphy, fldOverObjs)
                            If fldOverObjs IsNot Nothing Then
                                For Each obj As GraphicsBlock In fldOverObjs
                                    Dim overObj As New OverObjClass
                                    overObj.obj = obj
                                    overObj.upHeight = girderUpHeight
                                    overObj.downHeight = girderDownHeight
                                    overObj.id = grider.Id.IntegerValue
                                    overObj.priority = AreaOverLayPriority.梁板  '//非主梁 add at 2011.04.09
                                    colObj.Add(overObj)
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        If wallInterElem.colInterBoard IsNot Nothing AndAlso wallInterElem.colInterBoard.Count > 0 Then
            For Each board As Element In wallInterElem.colInterBoard
                ' BoardPly starts at 1, so family-instance boards always take the
                ' GetBoardAbsoluteUDHeight path. Other boards take it only when GetBoardXS returns
                ' 1 within 0.0001.
                Dim BoardPly As Double = 1
                If Not TypeOf board Is FamilyInstance Then
                    BoardPly = BoardClass.GetBoardXS(board.Document, m_app, board, False)
                End If

                Dim elevationUP As Integer = 0
                Dim elevationDown As Integer = 0
                If System.Math.Abs(BoardPly - 1) < 0.0001 Then
                    GetBoardAbsoluteUDHeight(m_doc, board, elevationUP, elevationDown)
                Else
                    Dim boardPlyByType As Double = GetBoardPlyByType(PubModule.m_doc, board)
                    Dim boardBox As BoundingBoxXYZ = board.get_BoundingBox(m_doc.GetElement(board.OwnerViewId))
                    Dim boardUp As Double = boardBox.Max.Z() * 304.8
                    Dim boardDown As Double = boardBox.Min.Z() * 304.8
                    ' A zero ply from the type falls back to the full bounding-box span. Otherwise
                    ' the range is the ply centred on the box midpoint: a box from 3000 to 3300 mm
                    ' with ply 120 gives (6300+120)/2 = 3210 and (6300-120)/2 = 3090.
                    If boardPlyByType = 0 Then
                        elevationUP = boardUp
                        elevationDown = boardDown
                    Else
                        elevationUP = (boardUp + boardDown + boardPlyByType) / 2
                        elevationDown = (boardUp + boardDown - boardPlyByType) / 2
                    End If
                End If

                Dim k = 0

                If IsCross(wallDownHeight, wallUpHeight, elevationUP, elevationDown, k) Then
                    ' Boards are overlaid using the bottom area graphic from
                    ' GetBoardBottomAreaObj.
                    Dim boardAreaGraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(board)
                    If boardAreaGraphy IsNot Nothing Then
                        Dim fldOverObjs() As GraphicsBlock = Nothing
                        GetOverObj1Graphy(CadObj, left, boardAreaGraphy, fldOverObjs)
                        If fldOverObjs IsNot Nothing Then
                            k = 0
                            For Each obj As GraphicsBlock In fldOverObjs
                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = elevationUP
                                overObj.downHeight = elevationDown
                                overObj.id = board.Id.IntegerValue
                                overObj.priority = AreaOverLayPriority.梁板 '/add at 2011.04.09
                                colObj.Add(overObj)
                            Next
                        End If
                        fldOverObjs = Nothing
                        GetOverObj1Graphy(CadObj, right, boardAreaGraphy, fldOverObjs)
                        If fldOverObjs IsNot Nothing Then
                            For Each obj As GraphicsBlock In fldOverObjs
                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = elevationUP
                                overObj.downHeight = elevationDown
                                overObj.id = board.Id.IntegerValue
                                overObj.priority = AreaOverLayPriority.梁板 '/add at 2011.04.09
                                colObj.Add(overObj)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        ' Other walls use GetNotOverObj1Line instead of GetOverObj1Graphy. Their pieces are kept
        ' only when both faces return a result; if either face yields Nothing, neither face's
        ' pieces are added.
        If wallInterElem.colInterQWall IsNot Nothing AndAlso wallInterElem.colInterQWall.Count > 0 Then
            For Each wall As Element In wallInterElem.colInterQWall
                Dim elevationUP As Integer = 0
                Dim elevationDown As Integer = 0
                ' The values are read into elevationDown then elevationUP and stored back in that
                ' same order on upHeight and downHeight, so each piece keeps the slot order
                ' GetWallAbsoluteUDHeight uses.
                GetWallAbsoluteUDHeight(m_doc, wall, elevationDown, elevationUP)
                Dim k = 0
                If IsCross(upheight, downHeight, elevationDown, elevationUP, k) Then
                    Dim wallAreaGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
                    Dim wallLine As GraphicsBlock = GetMidLine(PubModule.m_doc, PubModule.m_app, wall)

                    If wallAreaGraphy IsNot Nothing Then
                        Dim fldOverObjs() As GraphicsBlock = Nothing
                        Dim fldOverObjs2() As GraphicsBlock = Nothing
                        GetNotOverObj1Line(CadObj, left, wallAreaGraphy, fldOverObjs)
                        GetNotOverObj1Line(CadObj, right, wallAreaGraphy, fldOverObjs2)

                        If fldOverObjs IsNot Nothing AndAlso fldOverObjs2 IsNot Nothing Then
                            For Each obj As GraphicsBlock In fldOverObjs
                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = elevationDown
                                overObj.downHeight = elevationUP
                                overObj.id = wall.Id.IntegerValue
                                overObj.priority = AreaOverLayPriority.其余墙
                                colObj.Add(overObj)
                            Next

                            For Each obj As GraphicsBlock In fldOverObjs2
                                Dim overObj As New OverObjClass
                                overObj.obj = obj
                                overObj.upHeight = elevationDown
                                overObj.downHeight = elevationUP
                                overObj.id = wall.Id.IntegerValue
                                overObj.priority = AreaOverLayPriority.其余墙
                                colObj.Add(overObj)
                            Next
                        End If
                    End If
                End If
            Next
        End If


        ' OrderAreaGraphysByElevation1 returns a collection of collections. Each inner group is
        ' reduced against the wall mid line by GetOrderObjParamWithoutRepeat1 before any length is
        ' counted, and empty groups or empty reductions are skipped.
        Dim OrderObjList As Collection = OrderAreaGraphysByElevation1(colObj)
        Dim j As New Judgement
        If OrderObjList IsNot Nothing Then '单个面积曲线组

            For Each OrderObj As Collection In OrderObjList
                If OrderObj.Count <> 0 Then
                    Dim OverObjAV As Collection = Nothing
                    GetOrderObjParamWithoutRepeat1(midLine, OrderObj, OverObjAV)
                    If Not OverObjAV Is Nothing AndAlso OverObjAV.Count > 0 Then
                        For Each obj As OverObjClass In OverObjAV
                            ' obj.id is an Integer used as a condition, so a piece with id 0 is
                            ' ignored and any non-zero id passes.
                            If obj.id Then
                                Dim CurElementName As String
                                ' The element's class name, from GetComponentClassName with the
                                ' resource string passed alongside, decides which total the piece
                                ' adds to.
                                CurElementName = GetComponentClassName(m_doc.GetElement(New ElementId(obj.id)), m_doc, Gui_Wall_Wall.Resource.MainString.str_qiangqiang)

                                Dim k As Integer = 0
                                ' IsCross is run again against the wall range and fills k, the
                                ' multiplier applied to each piece's CalcLen. A piece outside the
                                ' wall range adds nothing and its id is not recorded.
                                If IsCross(wallDownHeight, wallUpHeight, obj.upHeight, obj.downHeight, k) = True Then
                                    ' Names are tested in order: column types first, then grid,
                                    ' T-extend, NQ or window as wall area, then board, then main
                                    ' girder via Judgement.IsMainGirder. A name matching none of
                                    ' these adds no area, but its id is still recorded below.
                                    If CurElementName = ComponentName.KZ Or CurElementName = ComponentName.GJZ Or CurElementName = ComponentName.BFDKZ Then
                                        poleArea += obj.obj.CalcLen * k
                                    ElseIf CurElementName = ComponentName.Grid Or CurElementName = ComponentName.T_ExtendWall Or CurElementName = ComponentName.NQ.ToString Or CurElementName = ComponentName.Window Then
                                        wallArea += obj.obj.CalcLen * k
                                    ElseIf CurElementName = ComponentName.BOARD Then
                                        ' When the stored board range spans more than 1000, k is
                                        ' replaced by the board ply from its type. A piece of
                                        ' length 2000 on a board with ply 120 then adds 240000
                                        ' instead of using the IsCross value.
                                        If Math.Abs(obj.upHeight - obj.downHeight) > 1000 Then
                                            k = GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(obj.id)))
                                        End If
                                        boardArea += obj.obj.CalcLen * k
                                    ElseIf j.IsMainGirder(CurElementName) Then '基础暂时列为主梁判断
                                        girderArea += obj.obj.CalcLen * k
                                    End If
                                    ' The id string is the collection key, so an element met
                                    ' through several pieces or groups is added to col3DCheckId
                                    ' only once.
                                    If Not col3DCheckId.Contains(obj.id.ToString) Then col3DCheckId.Add(obj.id, obj.id.ToString)
                                End If
                            End If

                        Next

                    End If
                End If

            Next
        End If

    End Sub

End Class
