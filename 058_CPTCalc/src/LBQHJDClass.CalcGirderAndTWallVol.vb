' Measures how crossing columns, walls, beams and floors overlap the plan outline of a board or
' member, and turns those overlaps into areas and area-times-height volumes. GetBoardParam drives
' the board case: it calls CalcGirderAndTWallVol for column, beam and wall volumes and for the
' list of overlapping outlines, then passes that list to GetBDArea and GetBoardOverVolByEntity.
' GetGirderBottomSubArea handles the member case by gathering floors whose thickness holds the
' member's bottom. Both paths send their candidate outlines through GetOverObjWithoutRepeat,
' classify each surviving piece with GetComponentClassName, and read the shared fields curEle,
' m_doc and m_app. Each surviving piece with a nonzero id adds that id once to the caller's
' col3DCheckId, keyed by the id text.
Imports System.Math
Imports System.Collections.ObjectModel
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Electrical

Imports Autodesk.Revit.UI
Imports System.Windows.Forms
Imports System.Windows.Controls
Imports System.Windows
Imports CadLib
Imports GraphicsMathLib
Imports CptLib
Imports ElevationLib
Imports RevitLib
Imports BaseControlLib

Imports DevExpress.Utils

Partial Public Class LBQHJDClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Returns the summed plan area of wall-class pieces left after de-duplicating the current
    ''' element's outline against qualifying floors and the extra outlines in poleWallGirderParam.
    ''' The elem argument is not read; heights come from curEle and the midpoint from CurGraphy. The
    ''' method returns 0 without touching col3DCheckId when no floor qualifies, so
    ''' poleWallGirderParam on its own never produces area.
    ''' </summary>
    Private Function GetGirderBottomSubArea(elem As Element, curAreaObj As GraphicsBlock, colCrossFloor As Collection, poleWallGirderParam As Collection, ByRef col3DCheckId As Collection) As Double
        ' These class names are compared with GetComponentClassName results. colGirder, colClass
        ' and colWall group them for GetOverObjWithoutRepeat, together with bian, kong, girderBian
        ' and girderTakou from the class's fields, and each name is also its own key.
        Dim girderZhu As String = "主梁"
        Dim girderCi As String = "次梁"
        Dim girderZhuan As String = "转换梁"
        Dim girderAn As String = "暗梁"
        Dim pole As String = "柱"
        Dim wallName As String = "墙"
        Dim colGirder As New Collection
        colGirder.Add(pole, pole)
        colGirder.Add(girderZhu, girderZhu)
        colGirder.Add(girderAn, girderAn)
        colGirder.Add(bian, bian)
        colGirder.Add(kong, kong)
        Dim colClass As New Collection
        colClass.Add(girderCi, girderCi)
        colClass.Add(girderZhuan, girderZhuan)
        colClass.Add(girderBian, girderBian)
        colClass.Add(girderTakou, girderTakou)
        Dim colWall As New Collection
        colWall.Add(wallName, wallName)
        Dim colFloor As New Collection
        Dim upHeight As Integer = 0
        Dim downHeight As Integer = 0
        ' Fills downHeight and upHeight with the absolute bottom and top of curEle; the bottom is
        ' the value tested against each floor below.
        Call GetQFAbsoluteUDHeight(m_doc, m_app, curEle, downHeight, upHeight)
        ' The element's own outline, wrapped with its height range, is the subject that the
        ' de-duplication compares every other outline against.
        Dim curOb As New OverObjClass
        curOb.obj = curAreaObj
        curOb.id = curEle.Id.IntegerValue
        curOb.upHeight = upHeight
        curOb.downHeight = downHeight
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each floorElem As Element In colCrossFloor
                ' ply is a factor from GetBoardXS, and family instances keep 1. A factor of 1
                ' reads the board's heights directly; any other value switches to measuring the
                ' board's bottom face under the element.
                Dim ply As Double = 1
                If Not TypeOf floorElem Is FamilyInstance Then
                    ply = GetBoardXS(floorElem.Document, m_app, floorElem)
                End If
                Dim sHeightUP As Integer = 0
                Dim sHeightDown As Integer = 0
                If Abs(ply - 1) < 0.0001 Then
                    Call GetBoardAbsoluteUDHeight(m_doc, floorElem, sHeightUP, sHeightDown)
                Else
                    ' In this branch, only floors whose solid actually meets curEle are measured.
                    If IsSolidIntersect(curEle, floorElem) = False Then Continue For
                    Dim bottomFace As PlanarFace = Nothing
                    ' Host floors, ceilings and roofs give their bottom face directly; other
                    ' elements get it from GetBottomCurveArray through the ByRef argument. A
                    ' missing face skips the floor.
                    If TypeOf floorElem Is Floor OrElse TypeOf floorElem Is Ceiling _
                        OrElse TypeOf floorElem Is FootPrintRoof OrElse TypeOf floorElem Is ExtrusionRoof Then
                        bottomFace = GetHostObjectBottomFace(floorElem)
                    Else
                        GetBottomCurveArray(floorElem.Document, m_app, floorElem, False, bottomFace)
                    End If
                    If bottomFace Is Nothing Then Continue For
                    Dim pBegPoint As PointDouble, pEndPoint As PointDouble
                    CurGraphy.GetBegEndPoint(pBegPoint, pEndPoint)
                    Dim boardHeight As Double = GetBoardPlyByType(m_doc, floorElem)
                    ' This is the midpoint of the element's start and end points, divided by 304.8
                    ' to convert millimetres to Revit's internal feet.
                    Dim midMidX As Double = (pBegPoint.X + pEndPoint.X) / 2 / 304.8
                    Dim midMidy As Double = (pBegPoint.Y + pEndPoint.Y) / 2 / 304.8
                    ' Solves the bottom plane n·(p − origin) = 0 for z at the midpoint, then
                    ' scales the result back to millimetres and stores it as an Integer. Example:
                    ' with origin Z of 10 ft and normal (0, 0, 1), z is 10 ft, so sHeightDown =
                    ' 3048. A sloped normal shifts z by the XY offsets times nx/nz and ny/nz.
                    sHeightDown = (bottomFace.Origin.Z - (bottomFace.FaceNormal.X * (midMidX - bottomFace.Origin.X) + bottomFace.FaceNormal.Y * (midMidy - bottomFace.Origin.Y)) / bottomFace.FaceNormal.Z) * 304.8
                    ' The top is the bottom plus the type thickness scaled by ply. With thickness
                    ' 120 and ply 1.5, a bottom of 3048 gives a top of 3228.
                    sHeightUP = sHeightDown + boardHeight * ply
                End If
                ' The floor qualifies only when the element's bottom lies inside the floor's
                ' thickness. The bottom must be above the floor's bottom (strictly, with a 0.0001
                ' margin) and at or below its top. Example: for a floor spanning 3000 to 3120, an
                ' element bottom of 3100 qualifies, but a bottom of 3000 does not.
                If downHeight <= sHeightUP AndAlso downHeight > sHeightDown AndAlso Not Abs(downHeight - sHeightDown) < 0.0001 Then
                    ' Before the floor is kept, its bottom outline must also overlap the element's
                    ' outline in plan.
                    Dim girderBottomObj As GraphicsBlock = GetBoardBottomAreaObj(floorElem)
                    If Not girderBottomObj Is Nothing Then
                        If IsOverGraphy1(curAreaObj, girderBottomObj) Then
                            Dim tempObj As New OverObjClass
                            tempObj.obj = girderBottomObj
                            tempObj.id = floorElem.Id.IntegerValue
                            tempObj.upHeight = sHeightUP
                            tempObj.downHeight = sHeightDown
                            colFloor.Add(tempObj)
                        End If
                    End If
                End If
            Next
        End If
        ' No qualifying floor means no sub-area. The column, wall and beam outlines are merged
        ' only when at least one floor is present.
        If colFloor.Count = 0 Then
            Return 0
        Else
            If Not poleWallGirderParam Is Nothing AndAlso poleWallGirderParam.Count > 0 Then
                For Each obj As OverObjClass In poleWallGirderParam
                    colFloor.Add(obj)
                Next
            End If
            Dim rtnOverArea As Double = 0
            Dim colResult As Collection = Nothing
            ' GetOverObjWithoutRepeat compares curOb with the gathered outlines, grouped by
            ' colGirder, colClass and colWall. It returns the surviving pieces in colResult, a
            ' 1-based Collection.
            GetOverObjWithoutRepeat(curOb, colGirder, colClass, colWall, Nothing, Nothing, colFloor, colResult)
            If Not colResult Is Nothing AndAlso colResult.Count > 0 Then
                Dim card As Integer = colResult.Count
                For index As Integer = 1 To card
                    Dim tempOverObj As OverObjClass = colResult.Item(index)
                    If Not IsDBNull(tempOverObj.id) AndAlso tempOverObj.id <> 0 Then
                        Dim familyType As String = GetComponentClassName(m_doc.GetElement(New ElementId(tempOverObj.id)), m_doc, elemName)
                        ' Only pieces whose element classifies as wall add their area; floors and
                        ' other pieces contribute just their ids.
                        If familyType = wallName Then
                            rtnOverArea = rtnOverArea + tempOverObj.obj.CalcArea
                        End If
                        ' The Contains check keeps each id once, because Collection.Add throws on
                        ' a duplicate key.
                        If col3DCheckId.Contains(tempOverObj.id.ToString) = False Then
                            col3DCheckId.Add(tempOverObj.id, tempOverObj.id.ToString)
                        End If
                    End If
                Next
            End If
            Return rtnOverArea
        End If
    End Function
    ''' <summary>
    ''' Rebuilds BoardVolParam from scratch for one board. Column, beam and wall volumes are always
    ''' filled; the full area, net area, thickness and overlap volume are filled only when the two
    ''' areas differ.
    ''' </summary>
    Private Sub GetBoardParam(colCrossPole As Collection, colCrossTwall As Collection, colCrossGirder As Collection, colCrossFloor As Collection,
                              BoardObj As GraphicsBlock, boardElem As Element, ByRef BoardVolParam As BoardVolParam, ByRef col3DCheckId As Collection)
        BoardVolParam = New BoardVolParam
        Dim doubleBoardArea As Double = 0
        Dim singleBoardArea As Double = 0
        Dim penetrationVol As New Collection
        Dim collectionUpDown As Collection = Nothing
        ' Beams are always deducted here (isDedGrider True), with an empty extra-column
        ' collection, factor 1 and no extended beam ends. collectionUpDown comes back holding the
        ' column, wall and beam outlines that overlap the board.
        Call CalcGirderAndTWallVol(boardElem, BoardObj, colCrossPole, colCrossGirder, colCrossTwall, True, penetrationVol, 1, Nothing,
                                   BoardVolParam.poleVol, BoardVolParam.girderVol, BoardVolParam.twallVol, collectionUpDown, col3DCheckId)
        ' singleBoardArea is the board area that GetBDArea computes from the overlapping outlines;
        ' doubleBoardArea is the raw outline area.
        singleBoardArea = GetBDArea(m_doc, m_app, boardElem, BoardObj, collectionUpDown)
        doubleBoardArea = BoardObj.CalcArea
        '计算板的重叠面积
        If doubleBoardArea <> singleBoardArea Then
            ' This is reached only when the areas differ; otherwise BArea, DArea, Ply and overVol
            ' keep the defaults of the new BoardVolParam.
            BoardVolParam.BArea = doubleBoardArea
            BoardVolParam.DArea = singleBoardArea
            BoardVolParam.Ply = GetBoardPlyByType(boardElem.Document, boardElem)
            ' The overlap volume is measured against the crossing floors, reusing the same outline
            ' list, and any newly met ids are added to col3DCheckId.
            BoardVolParam.overVol = GetBoardOverVolByEntity(boardElem, BoardObj, colCrossFloor, collectionUpDown, col3DCheckId)
        End If
    End Sub
    ''' <summary>
    ''' Collects the plan outlines of columns, walls and beams that cross the board in height and
    ''' plan, and de-duplicates them against the board outline. Each surviving piece's area times
    ''' its height overlap is added to PoleVol, GirderVol or TWallVol by class name. The three
    ''' totals are added to, not reset, so callers pass starting values. GirderAndTWallObjParam
    ''' always receives column and wall outlines, but beam outlines only when isDedGrider is True.
    ''' Nothing happens when all three crossing collections are empty or Nothing.
    ''' </summary>
    Private Sub CalcGirderAndTWallVol(board As Element, BoardObj As GraphicsBlock, colCrossPole As Collection, colCrossGirder As Collection, colCrossTWall As Collection,
                                      isDedGrider As Boolean, objPoleParam As Collection, xs As Double, colEndCrossGirder As Collection,
                                      ByRef PoleVol As Double, ByRef GirderVol As Double, ByRef TWallVol As Double, ByRef GirderAndTWallObjParam As Collection, ByRef col3DCheckId As Collection)
        If (Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0) OrElse
        (Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0) OrElse
        (Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0) Then
            ' A new collection is created only when the caller passed Nothing; an existing one is
            ' extended.
            If GirderAndTWallObjParam Is Nothing Then GirderAndTWallObjParam = New Collection
            ' Name groups for GetOverObjWithoutRepeat: editTypeColumn holds column-like classes,
            ' colType holds girderZhu and girderAn, and colClass holds the other beam classes.
            Dim editTypeColumn As New Collection
            '需要增加编辑类型的
            editTypeColumn.Add(pole, pole)
            editTypeColumn.Add(zhu, zhu)
            editTypeColumn.Add(bian, bian)
            editTypeColumn.Add(takou, takou)
            editTypeColumn.Add(kong, kong)
            Dim colType As New Collection
            colType.Add(girderZhu, girderZhu)
            colType.Add(girderAn, girderAn)
            Dim colClass As New Collection
            colClass.Add(girderCi, girderCi)
            colClass.Add(girderZhuan, girderZhuan)
            colClass.Add(girderBian, girderBian)
            colClass.Add(girderTakou, girderTakou)
            colClass.Add(girderKong, girderKong)
            Dim minHeight As Double = 0
            Dim maxHeight As Double = 0
            ' minHeight and maxHeight receive the board's absolute heights and form the range that
            ' every candidate must cross.
            Call GetBoardAbsoluteUDHeight(m_doc, board, minHeight, maxHeight)
            Dim detailedboardFloor As New OverObjClass
            detailedboardFloor.obj = BoardObj
            ' The board's record takes the id of curEle, not of board, and stores minHeight as
            ' upHeight and maxHeight as downHeight.
            detailedboardFloor.id = curEle.Id.IntegerValue
            detailedboardFloor.upHeight = minHeight
            detailedboardFloor.downHeight = maxHeight
            Dim colGirderPole As New Collection
            Dim colNA As New Collection
            If Not colCrossPole Is Nothing AndAlso colCrossPole.Count <> 0 Then
                For Each polegirder As Element In colCrossPole
                    Dim tempMinHeight As Integer = 0
                    Dim tempMaxHeight As Integer = 0
                    Call GetPoleAbsoluteUDHeight(m_doc, polegirder, tempMinHeight, tempMaxHeight)
                    ' A column is kept only when its height range crosses the board's and its
                    ' outline overlaps the board in plan. The outline comes from
                    ' GetComponentAreaGraphy, or from GetUpGraphy when that gives nothing.
                    If IsCross(minHeight, maxHeight, tempMinHeight, tempMaxHeight) Then
                        Dim poleAreaObj As GraphicsBlock = Nothing
                        Call GetComponentAreaGraphy(m_doc, m_app, polegirder, poleAreaObj)
                        If poleAreaObj Is Nothing Then
                            poleAreaObj = GetUpGraphy(m_doc, m_app, polegirder)
                        End If
                        If Not poleAreaObj Is Nothing Then
                            If IsOverGraphy1(BoardObj, poleAreaObj) Then
                                Dim girderPoleObj As New OverObjClass
                                girderPoleObj.obj = poleAreaObj
                                girderPoleObj.id = polegirder.Id.IntegerValue
                                girderPoleObj.upHeight = tempMinHeight
                                girderPoleObj.downHeight = tempMaxHeight
                                ' Column outlines go both to the caller's list and to the local
                                ' candidate list.
                                GirderAndTWallObjParam.Add(girderPoleObj)
                                colGirderPole.Add(girderPoleObj)
                            End If
                        End If
                    End If
                Next
            End If
            '墙、梁确定周边的主次梁
            If Not colCrossTWall Is Nothing AndAlso colCrossTWall.Count <> 0 Then
                For Each tWallElem As Element In colCrossTWall
                    ' Real walls also record their area, midline and thickness in colNA, so that
                    ' beams running inside them can be dropped later.
                    If TypeOf tWallElem Is Wall Then
                        Dim tempMinHeight As Integer = 0
                        Dim tempMaxHeight As Integer = 0
                        Call GetWallAbsoluteUDHeight(m_doc, tWallElem, tempMinHeight, tempMaxHeight)
                        If IsCross(minHeight, maxHeight, tempMinHeight, tempMaxHeight) Then
                            Dim tWallAreaObj As GraphicsBlock = GetWallGraphy(tWallElem)
                            If Not tWallAreaObj Is Nothing Then
                                If IsOverGraphy1(BoardObj, tWallAreaObj) Then
                                    Dim tWallMidlineObj As GraphicsBlock = GetWallMidlineObj(tWallElem)
                                    Dim ply As Double = GetWallPlyByType(m_doc, tWallElem)
                                    Dim tempWallLineAndArea As New WallLineAndArea
                                    tempWallLineAndArea.AreaObj = tWallAreaObj
                                    tempWallLineAndArea.lineObj = tWallMidlineObj
                                    tempWallLineAndArea.ply = ply
                                    colNA.Add(tempWallLineAndArea)
                                    Dim girderfloor As New OverObjClass
                                    girderfloor.obj = tWallAreaObj
                                    girderfloor.id = tWallElem.Id.IntegerValue
                                    girderfloor.upHeight = tempMinHeight
                                    girderfloor.downHeight = tempMaxHeight
                                    colGirderPole.Add(girderfloor)
                                    GirderAndTWallObjParam.Add(girderfloor)
                                End If
                            End If
                        End If
                    Else
                        ' Non-wall elements in the wall list are measured like columns. They are
                        ' kept whenever their heights cross and an outline exists, without the
                        ' plan overlap test.
                        Dim tempMinHeight As Integer = 0
                        Dim tempMaxHeight As Integer = 0
                        Call GetPoleAbsoluteUDHeight(m_doc, tWallElem, tempMinHeight, tempMaxHeight)
                        If IsCross(minHeight, maxHeight, tempMinHeight, tempMaxHeight) Then
                            Dim tWallAreaObj As GraphicsBlock = Nothing
                            Call GetComponentAreaGraphy(m_doc, m_app, tWallElem, tWallAreaObj)
                            If tWallAreaObj Is Nothing Then
                                tWallAreaObj = GetUpGraphy(m_doc, m_app, tWallElem)
                            End If
                            If Not tWallAreaObj Is Nothing Then
                                Dim girderfloor As New OverObjClass
                                girderfloor.obj = tWallAreaObj
                                girderfloor.id = tWallElem.Id.IntegerValue
                                girderfloor.upHeight = tempMinHeight
                                girderfloor.downHeight = tempMaxHeight
                                colGirderPole.Add(girderfloor)
                                GirderAndTWallObjParam.Add(girderfloor)
                            End If
                        End If
                    End If
                Next
            End If
            '梁可直接对板进行扣减
            If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count <> 0 Then
                For Each girder As Element In colCrossGirder
                    Dim tempMinHeight As Integer = 0
                    Dim tempMaxHeight As Integer = 0
                    ' Beam heights come from GetQFAbsoluteUDHeight, with tempMaxHeight and
                    ' tempMinHeight passed in that argument order.
                    Call GetQFAbsoluteUDHeight(m_doc, m_app, girder, tempMaxHeight, tempMinHeight)
                    ' Besides crossing heights, the beam must pass IsSlantedBoardSubstractGirder
                    ' with factor xs, which decides whether it is deducted from curEle.
                    If IsCross(minHeight, maxHeight, tempMinHeight, tempMaxHeight) AndAlso
                            IsSlantedBoardSubstractGirder(curEle, xs, girder) Then
                        Dim girderAreaObj As GraphicsBlock = Nothing
                        ' Beams listed in colEndCrossGirder by id text get an extended outline
                        ' built from their line graphic and the stored entry; all other beams use
                        ' their plain outline.
                        If Not colEndCrossGirder Is Nothing AndAlso
                            colEndCrossGirder.Count > 0 AndAlso colEndCrossGirder.Contains(CStr(girder.Id.IntegerValue)) Then
                            Dim girderLineObj As GraphicsBlock = GetComponentLineGraphy(m_doc, m_app, girder)
                            girderAreaObj = ConstructExtensionGirderAreaObj(girder, girderLineObj, colEndCrossGirder(CStr(girder.Id.IntegerValue)), Nothing)
                        Else
                            girderAreaObj = ConstructGirderAreaObj(girder)
                        End If
                        If Not girderAreaObj Is Nothing Then
                            ' A beam is skipped entirely if its outline overlaps a recorded wall
                            ' and it passes IsAnGirder against that wall's midline, thickness and
                            ' the beam's top elevation. Its volume is then not counted on top of
                            ' the wall's.
                            If colNA.Count <> 0 Then
                                Dim maxGirderElevation As Double = 0
                                Dim lineObjPoints As GraphicsBlock = ElevationLib.GetComponentLineGraphy(m_doc, m_app, girder)
                                GetGriderHeight(m_doc, girder, 0, maxGirderElevation, m_app)
                                Dim ifEXist As Boolean = False
                                For Each startEndNaTwall As WallLineAndArea In colNA
                                    If IsOverGraphy1(startEndNaTwall.AreaObj, girderAreaObj) AndAlso IsAnGirder(startEndNaTwall.lineObj,
                                        startEndNaTwall.ply, lineObjPoints, maxGirderElevation) Then
                                        ifEXist = True
                                        Exit For
                                    End If
                                Next
                                If ifEXist Then
                                    Continue For
                                End If
                            End If
                            If IsOverGraphy1(BoardObj, girderAreaObj) Then
                                Dim girderfloor As New OverObjClass
                                girderfloor.obj = girderAreaObj
                                girderfloor.id = girder.Id.IntegerValue
                                girderfloor.upHeight = tempMinHeight
                                girderfloor.downHeight = tempMaxHeight
                                colGirderPole.Add(girderfloor)
                                ' Beam outlines always join the local candidates, but reach the
                                ' caller's list only when isDedGrider is True.
                                If isDedGrider Then
                                    GirderAndTWallObjParam.Add(girderfloor)
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            ' objPoleParam pieces are merged only when at least one local candidate was found.
            If colGirderPole.Count <> 0 Then
                If Not objPoleParam Is Nothing AndAlso objPoleParam.Count > 0 Then
                    For Each objPole As OverObjClass In objPoleParam
                        colGirderPole.Add(objPole)
                    Next
                End If
                Dim collectionUpDown As Collection = Nothing
                ' The de-duplicated pieces come back in collectionUpDown, a local collection
                ' separate from the ByRef GirderAndTWallObjParam.
                Call GetOverObjWithoutRepeat(detailedboardFloor, editTypeColumn, colClass, colType, Nothing, Nothing, colGirderPole, collectionUpDown)
                If Not collectionUpDown Is Nothing AndAlso collectionUpDown.Count > 0 Then
                    Dim num As Integer = collectionUpDown.Count
                    For i As Integer = 1 To num
                        Dim floorColOverlay As OverObjClass = collectionUpDown(i)
                        Dim upDown As Integer = 0
                        ' IsCross also returns upDown, the height used as each piece's thickness,
                        ' and a piece whose range no longer crosses the board adds nothing.
                        ' Example: a piece of area 0.4 with upDown 150 adds 60 to its total.
                        If IsCross(minHeight, maxHeight, floorColOverlay.upHeight, floorColOverlay.downHeight, upDown) Then
                            If Not IsDBNull(floorColOverlay.id) AndAlso floorColOverlay.id <> 0 Then
                                Dim floorName As String = GetComponentClassName(m_doc.GetElement(New ElementId(floorColOverlay.id)), m_doc, elemName)
                                ' Class names route the volume: column-like names and an empty
                                ' name go to PoleVol, the secondary beam names to GirderVol, and
                                ' girderZhu and girderAn to TWallVol. Any other name, such as kong
                                ' or girderKong, adds to no total, but its id is still recorded.
                                If floorName = pole OrElse floorName = zhu OrElse
                                    floorName = bian OrElse floorName = takou OrElse floorName = "" Then
                                    PoleVol = PoleVol + floorColOverlay.obj.CalcArea * upDown
                                ElseIf floorName = girderTakou OrElse floorName = girderCi OrElse
                                    floorName = girderZhuan OrElse floorName = girderBian Then
                                    GirderVol = GirderVol + floorColOverlay.obj.CalcArea * upDown
                                ElseIf floorName = girderZhu OrElse floorName = girderAn Then
                                    TWallVol = TWallVol + floorColOverlay.obj.CalcArea * upDown
                                End If
                                ' The same once-per-id rule applies here as in
                                ' GetGirderBottomSubArea, so a repeated id never reaches
                                ' Collection.Add.
                                If col3DCheckId.Contains(floorColOverlay.id.ToString) = False Then
                                    col3DCheckId.Add(floorColOverlay.id, floorColOverlay.id.ToString)
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
End Class
