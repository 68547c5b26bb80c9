' Collects, for one wall, the pieces of a given line graphic that fall under crossing poles, other
' walls, girders and floors, and tags each piece with that component's vertical range, element id
' and a priority number for its kind. The nested classes only carry fields and hold no logic.
' GetLevelLineGraphy handles the four crossing collections in a fixed order: poles, then walls,
' then girders, then floors, so its results are grouped in that order. For each component it first
' tests vertical overlap with IsCross against the wall's absolute top and bottom, then clips
' lineGraphy against the component's plan outline with OverlayClass.GetOverObj1Graphy. Pieces
' clipped by floor openings go to a separate ByRef collection, and the method reads the class
' members m_doc, m_app and curEle.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib
Imports GraphicsMathLib
Partial Public Class LBQHJDClass
    Inherits BaseGraphy
    ''' <summary>
    ''' Field holder pairing a line block with an area block and a thickness value.
    ''' </summary>
    Private Class WallLineAndArea
        Public lineObj As GraphicsBlock
        Public AreaObj As GraphicsBlock
        Public ply As Double
    End Class
    ''' <summary>
    ''' Plain holder for named girder quantities; it and the other *Param classes below only carry
    ''' numbers and compute nothing.
    ''' </summary>
    Private Class GirderVolParam
        Public len As Double
        Public width As Double
        Public height As Double
        Public name As String
        Public poleVol As Double
        Public twallVol As Double
        Public bigger As Double
        Public relater As Double
        Public girderVol As Double
        Public boardVol As Double
    End Class
    ''' <summary>
    ''' Like WallLineAndArea, but it also keeps the OverObjClass entry the line belongs to.
    ''' </summary>
    Private Class GirderLineAndArea
        Public lineObj As GraphicsBlock
        Public AreaObj As GraphicsBlock
        Public ply As Double
        Public OverObjClass As OverObjClass
    End Class
    ''' <summary>
    ''' Holds an overlap result: one line, one area and an array of side lines.
    ''' </summary>
    Private Class GirderOverClass
        Public overLine As GraphicsBlock
        Public overArea As GraphicsBlock
        Public overSideLine() As GraphicsBlock
    End Class
    Private Class GirderAreaParam
        Public len As Double
        Public width As Double
        Public height As Double
        Public name As String
        Public poleArea As Double
        Public twallArea As Double
        Public bigger As Double
        Public relater As Double
        Public girderArea As Double
        Public boardArea As Double
    End Class
    Private Class BoardVolParam
        Public BArea As Double
        Public Ply As Double
        Public DArea As Double
        Public poleVol As Double
        Public twallVol As Double
        Public girderVol As Double
        Public overVol As Double
    End Class
    Private Class BoardAreaParam
        Public BArea As Double
        Public Ply As Double
        Public DArea As Double
        Public poleArea As Double
        Public twallArea As Double
        Public girderArea As Double
        Public overArea As Double
    End Class
    Private Class TWallVolParam
        Public name As String
        Public len As Double
        Public height As Double
        Public ply As Double
        Public poleVol As Double
        Public twallLen As Double
        Public twallVol As Double
        Public girderHeight As Double
        Public girderFormula As String
    End Class
    Private Class WallOverClass
        Public overLine As GraphicsBlock
        Public overArea As GraphicsBlock
        Public overSideLine() As GraphicsBlock
    End Class
    Private Class TWallAreaParam
        Public name As String
        Public len1 As Double
        Public len2 As Double
        Public height As Double
        Public poleArea As Double
        Public twallArea As Double
        Public girderArea As Double
        Public boardArea As Double
    End Class
    Private Class TWallLenParam
        Public name As String
        Public height As Double
        Public poleLen As Double
        Public twallLen As Double
        Public girderLen As Double
        Public boardLen As Double
    End Class
    ''' <summary>
    ''' Returns a Collection of OverObjClass entries, one per clipped piece of lineGraphy, with obj,
    ''' upHeight, downHeight, id and priority filled. xs is the wall's factor and is read only by
    ''' the floor filter. colFloorHoleLevelGraphy receives the pieces cut by floor openings.
    ''' </summary>
    Private Function GetLevelLineGraphy(ByVal wall As Element, ByVal xs As Double, ByVal lineGraphy As GraphicsBlock, ByVal colCrossTWall As Collection,
                                ByVal colCrossPole As Collection, ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection, ByRef colFloorHoleLevelGraphy As Collection)
        Dim colLevelLineGraphy As New Collection
        ' The early exit happens only when all four crossing collections are Nothing or empty. In
        ' that case colFloorHoleLevelGraphy keeps whatever the caller passed in.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
                    If colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0 Then
                        Return colLevelLineGraphy
                    End If
                End If
            End If
        End If
        ' Replaced before any processing, so after this point the caller's hole list holds only
        ' this call's results.
        colFloorHoleLevelGraphy = New Collection
        ' The wall thickness is used only later, in the IsAnGirder test for parallel girders.
        Dim wallPly As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        Dim wallUpHeight As Double = 0, wallDownHeight As Double = 0
        ' The wall's absolute top and bottom are the reference range for every IsCross test below.
        MemoryProperDataClass.GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
        ' The midline endpoints drive the end-joint check and the endpoint containment tests in
        ' the wall loop.
        Dim midLine As GraphicsBlock = GetWallMidlineObj(wall)
        Dim midBasePoint As New PointDouble
        Dim midEndPoint As New PointDouble
        midLine.GetBegEndPoint(midBasePoint, midEndPoint)
        ' The wall's plan outline, used by the IsOverGraphy and IsOverGraphy1 overlap tests
        ' against other components.
        Dim areaObj As GraphicsBlock = GetWallGraphy(wall)
        If colCrossPole IsNot Nothing AndAlso colCrossPole.Count > 0 Then
            For Each cross As Element In colCrossPole
                ' Pole heights are Integer values, while wall heights are Double. The OverObjClass
                ' fields receive whichever type the branch holds.
                Dim upHeight As Integer = 0, downHeight As Integer = 0
                MemoryProperDataClass.GetPoleAbsoluteUDHeight(m_doc, cross, upHeight, downHeight)
                Dim zDis As Double = 0
                ' Here the pole range is passed first and the wall range second. The wall and
                ' girder loops pass the wall first.
                If IsCross(upHeight, downHeight, wallUpHeight, wallDownHeight, zDis) Then
                    Dim poleAreaObj As GraphicsBlock = Nothing
                    ' Gets the pole's plan outline. A pole without one is skipped.
                    MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, cross, poleAreaObj)
                    If poleAreaObj Is Nothing Then
                        Continue For
                    End If
                    Dim colOver() As GraphicsBlock = Nothing
                    ' colOver receives the parts of lineGraphy that lie over the pole outline. It
                    ' stays Nothing when there is no overlap.
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, poleAreaObj, colOver)
                    If colOver Is Nothing Then
                        Continue For
                    End If
                    For Each ge As GraphicsBlock In colOver
                        Dim levelLine As New OverObjClass
                        levelLine.obj = ge
                        levelLine.upHeight = upHeight
                        levelLine.downHeight = downHeight
                        levelLine.id = cross.Id.IntegerValue
                        ' Priority 3 marks pole pieces. Walls use 6, girders 7 and floors 11.
                        levelLine.priority = 3
                        colLevelLineGraphy.Add(levelLine)
                    Next
                End If
            Next
        End If
        If colCrossTWall IsNot Nothing AndAlso colCrossTWall.Count > 0 Then
            For Each cross As Element In colCrossTWall
                ' The wall itself may appear in its own crossing list, so it is skipped by id.
                If cross.Id.IntegerValue = wall.Id.IntegerValue Then
                    Continue For
                End If
                Dim UpHeight As Double = 0, DownHeight As Double = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, cross, UpHeight, DownHeight)
                Dim zDis As Double = 0
                If IsCross(wallUpHeight, wallDownHeight, UpHeight, DownHeight, zDis) Then
                    Dim twallline As GraphicsBlock = GetWallMidlineObj(cross)
                    If twallline Is Nothing Then
                        Continue For
                    End If
                    Dim crossBaseBasePoint As New PointDouble
                    Dim crossBaseEndPoint As New PointDouble
                    twallline.GetBegEndPoint(crossBaseBasePoint, crossBaseEndPoint)
                    Dim crossareaObj As GraphicsBlock = GetWallGraphy(cross)
                    If crossareaObj Is Nothing Then
                        Continue For
                    End If
                    ' A wall that shares a midline endpoint with this wall (an end-to-end joint)
                    ' contributes nothing. Both ends of this wall are checked against both ends of
                    ' the crossing wall.
                    If ComponentMath.IsSamePoint(midBasePoint, crossBaseBasePoint) OrElse ComponentMath.IsSamePoint(midBasePoint, crossBaseEndPoint) Then
                        Continue For
                    End If
                    If ComponentMath.IsSamePoint(midEndPoint, crossBaseBasePoint) OrElse ComponentMath.IsSamePoint(midEndPoint, crossBaseEndPoint) Then
                        Continue For
                    End If
                    Dim OverObj() As GraphicsBlock = Nothing
                    ' The branches below handle crossing walls that are not parallel. Parallel
                    ' ones go to the Else branch further down.
                    If Not LayerObjectClass.IsParallelObj(midLine, twallline) Then
                        ' This branch is taken when either end of this wall's midline lies inside
                        ' the crossing wall's outline.
                        If LayerObjectClass.IsVisible(crossareaObj, midBasePoint) OrElse LayerObjectClass.IsVisible(crossareaObj, midEndPoint) Then
                            ' If neither end lies on the crossing outline's path, the full clip is
                            ' taken and falls through to the shared add loop at the end.
                            If OverlayClass.IsOnObjPath(crossareaObj, midBasePoint) = False AndAlso
                                OverlayClass.IsOnObjPath(crossareaObj, midEndPoint) = False Then
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                            ElseIf OverlayClass.IsOnObjPath(crossareaObj, midBasePoint) OrElse OverlayClass.IsOnObjPath(crossareaObj, midEndPoint) Then
                                ' When the midline overlaps the crossing area, IsBigger decides.
                                ' If it returns True, the full clip is used. Otherwise pieces are
                                ' kept only when lineGraphy does not run along the crossing
                                ' outline, and Continue For bypasses the shared add loop.
                                If OverlayClass.IsLineOverAreaGraphy(midLine, crossareaObj) Then
                                    If IsBigger(wall, cross, False) Then
                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                                    Else
                                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                                        If OverObj Is Nothing Then
                                            Continue For
                                        End If
                                        For Each overAreaItem As GraphicsBlock In OverObj
                                            ' This test does not depend on overAreaItem, so for
                                            ' one crossing wall either every piece is added or
                                            ' none is.
                                            If OverlayClass.IsOnObjPath(crossareaObj, lineGraphy) = False Then
                                                Dim lineItem As New OverObjClass
                                                lineItem.obj = overAreaItem
                                                lineItem.upHeight = UpHeight
                                                lineItem.downHeight = DownHeight
                                                lineItem.id = cross.Id.IntegerValue
                                                lineItem.priority = 6
                                                colLevelLineGraphy.Add(lineItem)
                                            End If
                                        Next
                                        Continue For
                                    End If
                                Else
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                                End If
                            Else
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                                If OverObj Is Nothing Then
                                    Continue For
                                End If
                                For Each overAreaItem As GraphicsBlock In OverObj
                                    ' Pieces are dropped when the two wall outlines overlap and
                                    ' lineGraphy lies along the crossing outline. Every other
                                    ' piece is added here rather than in the shared loop.
                                    If OverlayClass.IsOverGraphy1(areaObj, crossareaObj) AndAlso OverlayClass.IsOnObjPath(crossareaObj, lineGraphy) Then
                                        Continue For
                                    End If
                                    Dim lineItem As New OverObjClass
                                    lineItem.obj = overAreaItem
                                    lineItem.upHeight = UpHeight
                                    lineItem.downHeight = DownHeight
                                    lineItem.id = cross.Id.IntegerValue
                                    lineItem.priority = 6
                                    colLevelLineGraphy.Add(lineItem)
                                Next
                                Continue For
                            End If
                        ElseIf OverlayClass.IsOnObjPath(crossareaObj, midBasePoint) OrElse OverlayClass.IsOnObjPath(crossareaObj, midEndPoint) Then
                            If OverlayClass.IsLineOverAreaGraphy(midLine, crossareaObj) Then
                                If IsBigger(wall, cross, False) Then
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                                Else
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                                    If OverObj Is Nothing Then
                                        Continue For
                                    End If
                                    For Each overAreaItem As GraphicsBlock In OverObj
                                        If OverlayClass.IsOnObjPath(crossareaObj, lineGraphy) = False Then
                                            Dim lineItem As New OverObjClass
                                            lineItem.obj = overAreaItem
                                            lineItem.upHeight = UpHeight
                                            lineItem.downHeight = DownHeight
                                            lineItem.id = cross.Id.IntegerValue
                                            lineItem.priority = 6
                                            colLevelLineGraphy.Add(lineItem)
                                        End If
                                    Next
                                    Continue For
                                End If
                            Else
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                            End If
                        Else
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                            If OverObj Is Nothing Then
                                Continue For
                            End If
                            For Each overAreaItem As GraphicsBlock In OverObj
                                If OverlayClass.IsOverGraphy1(areaObj, crossareaObj) AndAlso OverlayClass.IsOnObjPath(crossareaObj, lineGraphy) Then
                                    Continue For
                                End If
                                Dim lineItem As New OverObjClass
                                lineItem.obj = overAreaItem
                                lineItem.upHeight = UpHeight
                                lineItem.downHeight = DownHeight
                                lineItem.id = cross.Id.IntegerValue
                                lineItem.priority = 6
                                colLevelLineGraphy.Add(lineItem)
                            Next
                            Continue For
                        End If
                    Else
                        ' For overlapping parallel walls, a piece along the crossing outline is
                        ' recorded only when the crossing wall's id is lower than curEle's. For
                        ' example, with curEle id 200, a crossing wall with id 100 is recorded but
                        ' one with id 300 is not, so a shared edge is counted from one side only.
                        If OverlayClass.IsOverGraphy1(areaObj, crossareaObj) Then
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                            If OverObj Is Nothing Then Continue For
                            For Each overAreaItem As GraphicsBlock In OverObj
                                If OverlayClass.IsOnObjPath(crossareaObj, lineGraphy) Then
                                    If (cross.Id < curEle.Id) = False Then Continue For
                                    Dim lineItem As New OverObjClass
                                    lineItem.obj = overAreaItem
                                    lineItem.upHeight = UpHeight
                                    lineItem.downHeight = DownHeight
                                    lineItem.id = cross.Id.IntegerValue
                                    lineItem.priority = 6
                                    colLevelLineGraphy.Add(lineItem)
                                Else
                                    Dim lineItem As New OverObjClass
                                    lineItem.obj = overAreaItem
                                    lineItem.upHeight = UpHeight
                                    lineItem.downHeight = DownHeight
                                    lineItem.id = cross.Id.IntegerValue
                                    lineItem.priority = 6
                                    colLevelLineGraphy.Add(lineItem)
                                End If
                            Next
                            Continue For
                        Else
                            ' A parallel wall whose outline does not overlap this wall's outline
                            ' gets a plain clip and goes to the shared add loop.
                            OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, crossareaObj, OverObj)
                        End If
                    End If
                    ' This shared add loop collects every branch above that did not end with
                    ' Continue For. All pieces here get the crossing wall's range and priority 6.
                    If OverObj Is Nothing Then Continue For
                    For Each overAreaItem As GraphicsBlock In OverObj
                        Dim lineItem As New OverObjClass
                        lineItem.obj = overAreaItem
                        lineItem.upHeight = UpHeight
                        lineItem.downHeight = DownHeight
                        lineItem.id = cross.Id.IntegerValue
                        lineItem.priority = 6
                        colLevelLineGraphy.Add(lineItem)
                    Next
                End If
            Next
        End If
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each cross As Element In colCrossGirder
                Dim girderUpHeight As Integer = 0
                Dim girderDownHeight As Integer = 0
                ' A girder without a plan line is skipped.
                Dim girderLine As GraphicsBlock = GriderClass.GetGirderLine(cross)
                If girderLine Is Nothing Then
                    Continue For
                End If
                ' When the girder factor equals 1 within 0.0001, its stored absolute heights are
                ' used. Note that this call fills bottom before top.
                If Math.Abs(GriderClass.GetGirderXS(girderLine, cross) - 1) < 0.0001 Then
                    MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, cross, girderDownHeight, girderUpHeight)
                Else
                    ' Otherwise the height is derived from the bounding box. The Z values are in
                    ' feet and are multiplied by 304.8 to give millimetres.
                    Dim bPoint1 As BoundingBoxXYZ = cross.BoundingBox(m_doc.GetElement(cross.OwnerViewId))
                    Dim maxZ As Double = bPoint1.Max.Z * 304.8
                    Dim minZ As Double = bPoint1.Min.Z * 304.8
                    Dim zMid = (maxZ + minZ) / 2
                    Dim girderHeight As Integer = 0
                    MemoryProperDataClass.GetGriderHeight(m_doc, cross, girderHeight, 0, m_app)
                    ' The girder's depth is centred on the box midpoint and then shifted so its
                    ' top meets the wall top. For example, midpoint 5000 and depth 600 give
                    ' 5300/4700; with a wall top of 3000, Tsss is -2300 and the result is
                    ' 3000/2400. Assigning to the Integer variables rounds any fractions.
                    girderUpHeight = zMid + girderHeight / 2
                    girderDownHeight = zMid - girderHeight / 2
                    Dim Tsss = wallUpHeight - girderUpHeight
                    girderUpHeight = girderUpHeight + Tsss
                    girderDownHeight = girderDownHeight + Tsss
                End If
                Dim dz As Integer = 0
                ' Girders whose range does not cross the wall's range are skipped. dz is not read
                ' afterwards.
                If IsCross(wallUpHeight, wallDownHeight, girderUpHeight, girderDownHeight, dz) = False Then
                    Continue For
                End If
                Dim girderUpHeight1 As Integer = 0
                Dim girderDownHeight1 As Integer = 0
                ' This second height lookup supplies the value passed to IsAnGirder below.
                MemoryProperDataClass.GetGriderHeight(m_doc, cross, girderDownHeight1, girderUpHeight1, m_app)
                Dim girderAreaObj As GraphicsBlock = ConstructGirderAreaObj(cross)
                If girderAreaObj Is Nothing Then
                    Continue For
                End If
                ' Only girders whose plan outline overlaps the wall outline contribute.
                If OverlayClass.IsOverGraphy(areaObj, girderAreaObj) Then
                    Dim priority As Double = 7
                    ' The Then part is empty, so a parallel girder accepted by IsAnGirder adds no
                    ' pieces. All other overlapping girders add their clipped pieces with priority
                    ' 7.
                    If LayerObjectClass.IsParallelObj(midLine, girderLine) AndAlso IsAnGirder(midLine, wallPly, girderLine, girderUpHeight1) Then
                    Else
                        Dim colOver() As GraphicsBlock = Nothing
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderAreaObj, colOver)
                        If colOver IsNot Nothing Then
                            For Each ge As GraphicsBlock In colOver
                                Dim levelLine As New OverObjClass
                                levelLine.obj = ge
                                levelLine.upHeight = girderUpHeight
                                levelLine.downHeight = girderDownHeight
                                levelLine.id = cross.Id.IntegerValue
                                levelLine.priority = priority
                                colLevelLineGraphy.Add(levelLine)
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' This instance is used only for GetHoleObj in the floor loop.
        Dim girder1 As New GriderClass
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each cross As Element In colCrossFloor
                ' Family-instance floors keep a factor of 1. Other floors get theirs from
                ' BoardClass.GetBoardXS.
                Dim boardXs As Double = 1
                If Not TypeOf cross Is FamilyInstance Then
                    boardXs = BoardClass.GetBoardXS(cross.Document, m_app, cross, False)
                End If
                ' A floor is skipped only when the wall factor differs from 1 and the floor factor
                ' equals 1. For example, xs = 0.5 with boardXs = 1 skips the floor, while xs = 1
                ' processes every floor.
                If Not (Math.Abs(xs - 1) > 0.0001) OrElse Not (Math.Abs(boardXs - 1) < 0.0001) Then
                    Dim boardUpHeight As Integer = 0
                    Dim boardDownHeight As Integer = 0
                    ' A floor factor of 1 uses stored absolute heights. Otherwise the bounding box
                    ' gives the range, converted from feet to millimetres.
                    If Math.Abs(boardXs - 1) < 0.0001 Then
                        MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, cross, boardUpHeight, boardDownHeight)
                    Else
                        Dim boardPly As Double = MemoryProperDataClass.GetBoardPlyByType(m_doc, cross)
                        Dim boxBox As BoundingBoxXYZ = cross.BoundingBox(m_doc.GetElement(cross.OwnerViewId))
                        Dim bsss As Double = boxBox.Max.Z * 304.8
                        Dim bsee As Double = boxBox.Min.Z * 304.8
                        ' A zero thickness uses the box top and bottom directly.
                        If boardPly = 0 Then
                            boardUpHeight = bsss
                            boardDownHeight = bsee
                        Else
                            ' Otherwise a band of the floor's thickness is centred on the box
                            ' midpoint. For example, a box of 2900..3100 with thickness 120 gives
                            ' (6000+120)/2 = 3060 and 2940.
                            boardUpHeight = (bsss + bsee + boardPly) / 2
                            boardDownHeight = (bsss + bsee - boardPly) / 2
                        End If
                    End If
                    Dim dz As Integer = 0
                    If IsCross(wallUpHeight, wallDownHeight, boardUpHeight, boardDownHeight, dz) = False Then
                        Continue For
                    End If
                    ' The floor's bottom-face outline is the area that lineGraphy is clipped
                    ' against. A floor without one is skipped.
                    Dim bottomAreaObj As GraphicsBlock = GetBoardBottomAreaObj(cross)
                    If bottomAreaObj Is Nothing Then
                        Continue For
                    End If
                    Dim colOver() As GraphicsBlock = Nothing
                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, bottomAreaObj, colOver)
                    If colOver IsNot Nothing Then
                        ' The pieces are added with the floor's range and priority 11.
                        If OverlayClass.IsOverGraphy1(areaObj, bottomAreaObj) Then
                            For Each ge As GraphicsBlock In colOver
                                Dim levelLine As New OverObjClass
                                levelLine.obj = ge
                                levelLine.upHeight = boardUpHeight
                                levelLine.downHeight = boardDownHeight
                                levelLine.id = cross.Id.IntegerValue
                                levelLine.priority = 11
                                colLevelLineGraphy.Add(levelLine)
                            Next
                        Else
                            For Each ge As GraphicsBlock In colOver
                                Dim levelLine As New OverObjClass
                                levelLine.obj = ge
                                levelLine.upHeight = boardUpHeight
                                levelLine.downHeight = boardDownHeight
                                levelLine.id = cross.Id.IntegerValue
                                levelLine.priority = 11
                                colLevelLineGraphy.Add(levelLine)
                            Next
                        End If
                        ' The opening outlines of the floor are processed only after the floor
                        ' itself produced pieces. colOver is reused for each opening.
                        Dim cp2 As Collection = girder1.GetHoleObj(m_doc, m_app, cross)
                        If cp2 IsNot Nothing AndAlso cp2.Count > 0 Then
                            For Each grline As GraphicsBlock In cp2
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, grline, colOver)
                                ' An opening counts only when its outline overlaps lineGraphy.
                                If colOver IsNot Nothing AndAlso OverlayClass.IsOverGraphy1(grline, lineGraphy) Then
                                    For Each ge As GraphicsBlock In colOver
                                        ' Pieces lying along the opening's own outline are
                                        ' dropped, so only pieces crossing the opening remain.
                                        If GraphyMath.IsLineOnAreaGraphyPath(ge, grline) Then
                                            Continue For
                                        End If
                                        Dim levelLine As New OverObjClass
                                        levelLine.obj = ge
                                        levelLine.upHeight = boardUpHeight
                                        levelLine.downHeight = boardDownHeight
                                        levelLine.id = cross.Id.IntegerValue
                                        levelLine.priority = 11
                                        ' Opening pieces go to the ByRef collection, not to the
                                        ' returned one, but carry the floor's range, id and
                                        ' priority.
                                        colFloorHoleLevelGraphy.Add(levelLine)
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            Next
        End If
        ' The returned entries are in pole, wall, girder, floor order, following the loops above.
        Return colLevelLineGraphy
    End Function
End Class
