' Collects the height-limited pieces of a wall's usable line that meet crossing girders, floors
' and other members, and sums what a wall face shares with neighbouring members.
' GetLevelLineGraphy walks each source collection in turn. It keeps only members whose height band
' meets the wall's band. It then crops the member's plan shape against lineGraphy and wraps each
' piece in an OverObjClass with up/down heights, element id and a per-source priority.
' GetWQMAreaBoardLineByEntity gets area lines through GetLineGraphy and groups them by elevation.
' It then adds top/bottom line lengths, areas, side areas and volumes per member class into the
' caller's ByRef totals.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CADLib
Imports CPTUiAPI
Imports ElevationLib

Imports GraphicsMathLib
Imports CptLib
Partial Public Class WallClass
    Inherits BaoWenDecorateBase

#Region "计算工艺面积"

#End Region

#Region "工艺处理"

    ''' <summary>
    ''' 获取构件可用标高线（与所有梁交叉的空间）
    ''' </summary>
    Private Function GetLevelLineGraphy(ByVal wall As Element, isContainVerticalGirder As Boolean, isSubAnGirder As Boolean, ByVal xs As Double, lineGraphy As GraphicsBlock, ByVal poleWallGirderLineParam As Collection, colCrossGirder As Collection, colCrossRFQGirder As List(Of GirderInfo), ByVal colCrossFloor As Collection _
, ByVal colYXParam As Collection, ByVal colLJYParam As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection

        Dim colLevelLineGraphy As New Collection
        ' The nested checks return an empty collection only when all five of these inputs are null
        ' or empty. poleWallGirderLineParam is not consulted here. On this early return
        ' colFloorHoleLevelGraphy is not reassigned and keeps what the caller passed.
        If colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0 Then
            If colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0 Then
                If colYXParam Is Nothing OrElse colYXParam.Count = 0 Then
                    If colLJYParam Is Nothing OrElse colLJYParam.Count = 0 Then
                        If colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0 Then
                            Return colLevelLineGraphy
                        End If
                    End If
                End If
            End If
        End If
        ' From here on the ByRef output is always a fresh collection. It receives hole-limited
        ' pieces from floors and the pole-wall-girder entries at the end.
        colFloorHoleLevelGraphy = New Collection ''板孔限制的高度
        Dim wallPly As Double = GetWallPlyByType(PubModule.m_doc, wall)
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0
        ' The wall's absolute top and bottom fill wallUpHeight and wallDownHeight. Every member
        ' below is tested against this band with IsCross.
        GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
        Dim wallMidlineGra As GraphicsBlock = GetWallMidlineObj(wall) ''获取墙中心线

        ' The wall's plan shape is the reference for the IsOverGraphy and IsOverGraphy1 overlap
        ' tests in every branch.
        Dim curWallGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(wall)
        '梁工艺获取
        Dim girderClass As New GriderClass
        If colCrossGirder IsNot Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girder As Element In colCrossGirder
                Dim girderUpHeight As Integer = 0
                Dim girderDownHeight As Integer = 0
                ''通过拆分工艺获取
                Dim girderGraphy As GraphicsBlock = GriderClass.GetGirderLine(girder) ''获取梁中心线
                ' The centerline is first adjusted by GetExtendGirderLocation against all crossing
                ' girders. A Nothing result drops the girder.
                girderGraphy = girderClass.GetExtendGirderLocation(girderGraphy, girder, colCrossGirder) ''外伸处理
                If girderGraphy Is Nothing Then Continue For
                ' A factor of about 1 (within 0.0001) takes heights from GetQFAbsoluteUDHeight.
                ' Any other factor takes heights from the girder's bounding box in its owner view.
                If Math.Abs(GriderClass.GetGirderXS(girderGraphy, girder) - 1) < 0.0001 Then
                    GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girder, girderDownHeight, girderUpHeight) ''获取绝对高度
                Else
                    ''通过梁生成的位置来
                    Dim bbox As BoundingBoxXYZ = girder.BoundingBox(PubModule.m_doc.GetElement(girder.OwnerViewId)) ''获取高度
                    ' Bounding-box Z is in Revit internal feet; multiplying by 304.8 gives
                    ' millimetres.
                    Dim curUp As Double = bbox.Max.Z * 304.8
                    Dim curDown As Double = bbox.Min.Z * 304.8
                    ' Heights are centred on the bounding-box midpoint with the girder's section
                    ' height. Example: box 2700..3300 and height 600 gives mid 3000, up 3300, down
                    ' 2700. The results are stored in Integer variables, so fractions are rounded.
                    Dim girderAbsoluteHeight = (curUp + curDown) / 2
                    Dim girderHeight As Integer = 0
                    GetGriderHeight(PubModule.m_doc, girder, girderHeight, 0, PubModule.m_app)
                    girderUpHeight = girderAbsoluteHeight + girderHeight / 2
                    girderDownHeight = girderAbsoluteHeight - girderHeight / 2
                    ' The girder band is shifted so its top equals the wall top. Example: wall top
                    ' 3000 and girder up 3300 give dis -300, so the band becomes 2400..3000.
                    Dim dis As Double = wallUpHeight - girderUpHeight
                    girderUpHeight += dis
                    girderDownHeight += dis
                End If
                If IsCross(wallUpHeight, wallDownHeight, girderUpHeight, girderDownHeight, 0) = True Then
                    ' Unless isContainVerticalGirder is set, a polyline girder that is not
                    ' parallel to the wall midline is skipped.
                    If TypeOf (girderGraphy) Is PolyLineBlock AndAlso isContainVerticalGirder = False Then
                        If LayerObjectClass.IsParallelObj(wallMidlineGra, girderGraphy) = False Then
                            Continue For
                        End If
                    End If
                    Dim girderWidth As Integer = 0 ''梁宽度
                    Dim girderPly As Integer = 0 ''梁厚度
                    ' GetGriderHeight is called again, now to get both ply and width. Only the
                    ' width is used, to turn the centerline into an area.
                    GetGriderHeight(PubModule.m_doc, girder, girderPly, girderWidth, PubModule.m_app)
                    ' The area is built around the centerline with half the girder width. Example:
                    ' width 300 gives 150 to each side.
                    Dim girderAreaGraphy As GraphicsBlock = BaseGraphy.GetAreaObj(girderGraphy, girderWidth / 2)
                    If girderAreaGraphy IsNot Nothing Then
                        If OverlayClass.IsOverGraphy(curWallGraphy, girderAreaGraphy) = True Then
                            ' With isSubAnGirder False, a girder that BaseGraphy.IsAnGirder
                            ' reports for this wall midline, wall ply and girder width is left
                            ' out.
                            If isSubAnGirder = True OrElse BaseGraphy.IsAnGirder(wallMidlineGra, wallPly, girderGraphy, girderWidth) = False Then
                                Dim overGraphy() As GraphicsBlock = Nothing
                                ' overGraphy is filled from lineGraphy and the girder area. When
                                ' it comes back Nothing, this girder adds nothing.
                                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderAreaGraphy, overGraphy)
                                If overGraphy Is Nothing Then Continue For
                                ' Both branches add identical records tagged with priority 2 and
                                ' the girder's element id.
                                If OverlayClass.IsOverGraphy1(curWallGraphy, girderAreaGraphy) = True Then
                                    For Each curObj As GraphicsBlock In overGraphy
                                        Dim levelLineGraphy1 As New CptLib.OverObjClass
                                        levelLineGraphy1.obj = curObj
                                        levelLineGraphy1.upHeight = girderUpHeight
                                        levelLineGraphy1.downHeight = girderDownHeight
                                        levelLineGraphy1.id = girder.Id.IntegerValue
                                        levelLineGraphy1.priority = 2
                                        colLevelLineGraphy.Add(levelLineGraphy1)
                                    Next
                                Else
                                    For Each curObj As GraphicsBlock In overGraphy
                                        Dim levelLineGraphy1 As New CptLib.OverObjClass
                                        levelLineGraphy1.obj = curObj
                                        levelLineGraphy1.upHeight = girderUpHeight
                                        levelLineGraphy1.downHeight = girderDownHeight
                                        levelLineGraphy1.id = girder.Id.IntegerValue
                                        levelLineGraphy1.priority = 2
                                        colLevelLineGraphy.Add(levelLineGraphy1)
                                    Next
                                End If
                            End If
                        End If

                    End If
                End If

            Next
        End If

        '瓜米梁工艺获取
        If colCrossRFQGirder IsNot Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            ' These girders arrive already resolved in GirderInfo, with heights, line, area and
            ' width. No model lookups are needed, unlike the element loop above.
            For Each rfqGirder As GirderInfo In colCrossRFQGirder
                ' Non-rectangular entries are ignored.
                If rfqGirder.IsRect = True Then ''只处理矩形梁
                    Dim girderUpHeight As Integer = rfqGirder.upHeight
                    Dim girderDownHeight As Integer = rfqGirder.downHeight
                    Dim girderGraphy As GraphicsBlock = rfqGirder.lineObj
                    If girderGraphy Is Nothing Then Continue For
                    ' The same band, parallel and overlap filters as for model girders apply here.
                    ' The records carry priority 3 and the GirderInfo id.
                    If IsCross(wallUpHeight, wallDownHeight, girderUpHeight, girderDownHeight, 0) = True Then
                        If TypeOf (girderGraphy) Is PolyLineBlock AndAlso isContainVerticalGirder = False Then
                            If LayerObjectClass.IsParallelObj(wallMidlineGra, girderGraphy) = False Then
                                Continue For
                            End If
                        End If
                        Dim girderAreaGraphy As GraphicsBlock = rfqGirder.areaObj
                        If girderAreaGraphy IsNot Nothing Then
                            If OverlayClass.IsOverGraphy(curWallGraphy, girderAreaGraphy) = True Then
                                ' The width used for the IsAnGirder test is rfqGirder.width rather
                                ' than a value read from the model.
                                If isSubAnGirder = True OrElse BaseGraphy.IsAnGirder(wallMidlineGra, wallPly, girderGraphy, rfqGirder.width) = False Then ''暗梁不扣梁工艺
                                    Dim overGraphy() As GraphicsBlock = Nothing
                                    OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girderAreaGraphy, overGraphy)
                                    If overGraphy Is Nothing Then Continue For
                                    If OverlayClass.IsOverGraphy1(curWallGraphy, girderAreaGraphy) = True Then
                                        For Each curObj As GraphicsBlock In overGraphy
                                            Dim levelLineGraphy1 As New CptLib.OverObjClass
                                            levelLineGraphy1.obj = curObj
                                            levelLineGraphy1.upHeight = girderUpHeight
                                            levelLineGraphy1.downHeight = girderDownHeight
                                            levelLineGraphy1.id = rfqGirder.id
                                            levelLineGraphy1.priority = 3
                                            colLevelLineGraphy.Add(levelLineGraphy1)
                                        Next
                                    Else
                                        For Each curObj As GraphicsBlock In overGraphy
                                            Dim levelLineGraphy1 As New CptLib.OverObjClass
                                            levelLineGraphy1.obj = curObj
                                            levelLineGraphy1.upHeight = girderUpHeight
                                            levelLineGraphy1.downHeight = girderDownHeight
                                            levelLineGraphy1.id = rfqGirder.id
                                            levelLineGraphy1.priority = 3
                                            colLevelLineGraphy.Add(levelLineGraphy1)

                                        Next
                                    End If
                                End If


                            End If

                        End If
                    End If
                End If
            Next
        End If

        '楼板工艺获取
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            ' Floors produce priority 4 records. Their hole outlines also feed
            ' colFloorHoleLevelGraphy.
            For Each floor As Element In colCrossFloor
                '考虑构件边面
                Dim floorXS As Double = 1
                ' A FamilyInstance keeps factor 1. Other floors get their factor from
                ' BoardClass.GetBoardXS.
                If TypeOf (floor) Is FamilyInstance Then
                Else
                    floorXS = BoardClass.GetBoardXS(floor.Document, PubModule.m_app, floor, False)
                End If
                ''不考虑与楼板侧面的墙面积
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(floorXS - 1) < 0.0001 Then
                    Continue For
                End If
                Dim floorUpHeight As Integer = 0
                Dim floorDownHeight As Integer = 0
                ' A factor of 1 reads heights from level parameters. Any other factor uses the
                ' generated geometry.
                If Math.Abs(floorXS - 1) < 0.0001 Then
                    '通过标高参数来
                    GetBoardAbsoluteUDHeight(PubModule.m_doc, floor, floorUpHeight, floorDownHeight)
                Else
                    '通过实际生成位置
                    Dim floorPly As Double = GetBoardPlyByType(PubModule.m_doc, floor) ''板厚度
                    Dim bbox As BoundingBoxXYZ = floor.BoundingBox(PubModule.m_doc.GetElement(floor.OwnerViewId)) ''获取高度
                    Dim curUp As Double = bbox.Max.Z * 304.8
                    Dim curDown As Double = bbox.Min.Z * 304.8
                    ' With zero ply the full bounding box is used. Otherwise the band is centred
                    ' on the box midpoint with the ply as thickness. Example: box 2900..3100 and
                    ' ply 120 give up 3060 and down 2940.
                    If floorPly = 0 Then
                        floorUpHeight = curUp
                        floorDownHeight = curDown
                    Else
                        floorUpHeight = (curUp + curDown + floorPly) / 2
                        floorDownHeight = (curUp + curDown - floorPly) / 2
                    End If
                End If

                ' Floors whose height band does not meet the wall band are skipped before any plan
                ' geometry is built.
                If IsCross(wallUpHeight, wallDownHeight, floorUpHeight, floorDownHeight, 0) = False Then Continue For

                ' The floor's bottom area is the shape cropped against lineGraphy.
                Dim floorAreaGraphy As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(floor)
                If floorAreaGraphy Is Nothing Then Continue For
                Dim overGraphy() As GraphicsBlock = Nothing
                OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, floorAreaGraphy, overGraphy)
                If overGraphy Is Nothing Then Continue For
                If OverlayClass.IsOverGraphy1(curWallGraphy, floorAreaGraphy) = True Then
                    For Each curObj As GraphicsBlock In overGraphy
                        Dim levelLineGraphy1 As New CptLib.OverObjClass
                        levelLineGraphy1.obj = curObj
                        levelLineGraphy1.upHeight = floorUpHeight
                        levelLineGraphy1.downHeight = floorDownHeight
                        levelLineGraphy1.id = floor.Id.IntegerValue
                        levelLineGraphy1.priority = 4
                        colLevelLineGraphy.Add(levelLineGraphy1)
                    Next
                Else
                    For Each curObj As GraphicsBlock In overGraphy
                        Dim levelLineGraphy1 As New CptLib.OverObjClass
                        levelLineGraphy1.obj = curObj
                        levelLineGraphy1.upHeight = floorUpHeight
                        levelLineGraphy1.downHeight = floorDownHeight
                        levelLineGraphy1.id = floor.Id.IntegerValue
                        levelLineGraphy1.priority = 4
                        colLevelLineGraphy.Add(levelLineGraphy1)
                    Next
                End If
                '获取墙体上板工艺扣除的板孔限制
                Dim collayer1 As Collection = girderClass.GetHoleObj(PubModule.m_doc, PubModule.m_app, floor)
                If collayer1 IsNot Nothing AndAlso collayer1.Count > 0 Then
                    For Each aocObj As GraphicsBlock In collayer1
                        OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, aocObj, overGraphy)
                        If overGraphy Is Nothing Then Continue For
                        ' Hole pieces are only taken when IsOverGraphy1 holds for the hole and
                        ' lineGraphy.
                        If OverlayClass.IsOverGraphy1(aocObj, lineGraphy) = True Then
                            For Each curObj As GraphicsBlock In overGraphy
                                ' Pieces that lie on the hole outline path are dropped. The rest
                                ' go only into colFloorHoleLevelGraphy, with the floor's heights
                                ' and id.
                                If GraphyMath.IsLineOnAreaGraphyPath(curObj, aocObj) = False Then
                                    '求板上所有的边线
                                    Dim levelLineGraphy1 As New CptLib.OverObjClass
                                    levelLineGraphy1.obj = curObj
                                    levelLineGraphy1.upHeight = floorUpHeight
                                    levelLineGraphy1.downHeight = floorDownHeight
                                    levelLineGraphy1.id = floor.Id.IntegerValue
                                    levelLineGraphy1.priority = 4
                                    colFloorHoleLevelGraphy.Add(levelLineGraphy1)
                                End If
                            Next
                        End If
                    Next
                End If
            Next
        End If
        ' Each entry must be a LevelLineGraphy; DirectCast throws otherwise. Only the part it
        ' shares with lineGraphy is kept, with the entry's own heights and element id, at priority
        ' 5.
        If colYXParam IsNot Nothing AndAlso colYXParam.Count > 0 Then
            Dim curLevelLine As LevelLineGraphy
            For Each yxParam In colYXParam
                curLevelLine = DirectCast(yxParam, LevelLineGraphy)
                Dim bothLineObj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(curLevelLine.lineGraphy, lineGraphy)
                If bothLineObj IsNot Nothing Then
                    Dim tempOverObjMaxWallClass As New CptLib.OverObjClass
                    tempOverObjMaxWallClass.obj = bothLineObj
                    tempOverObjMaxWallClass.upHeight = curLevelLine.upheight
                    tempOverObjMaxWallClass.downHeight = curLevelLine.downheight
                    tempOverObjMaxWallClass.id = curLevelLine.elem.Id.IntegerValue
                    tempOverObjMaxWallClass.priority = 5
                    ''根据级判断
                    colLevelLineGraphy.Add(tempOverObjMaxWallClass)
                End If
            Next
        End If
        ' Same handling as the previous loop, tagged with priority 6.
        If colLJYParam IsNot Nothing AndAlso colLJYParam.Count > 0 Then
            Dim curLevelLine As LevelLineGraphy
            For Each yxParam In colLJYParam
                curLevelLine = DirectCast(yxParam, LevelLineGraphy)
                Dim bothLineObj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(curLevelLine.lineGraphy, lineGraphy)
                If bothLineObj IsNot Nothing Then
                    Dim tempOverObjMaxWallClass As New CptLib.OverObjClass
                    tempOverObjMaxWallClass.obj = bothLineObj
                    tempOverObjMaxWallClass.upHeight = curLevelLine.upheight
                    tempOverObjMaxWallClass.downHeight = curLevelLine.downheight
                    tempOverObjMaxWallClass.id = curLevelLine.elem.Id.IntegerValue
                    tempOverObjMaxWallClass.priority = 6
                    ''根据级判断
                    colLevelLineGraphy.Add(tempOverObjMaxWallClass)
                End If
            Next
        End If
        If poleWallGirderLineParam IsNot Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' Entries come in groups of four in the 1-based Collection: geometry, up height, down
            ' height, id. A count that is not a multiple of four makes the i + 3 index run past
            ' the end.
            For i As Integer = 1 To poleWallGirderLineParam.Count Step 4
                ' Groups whose id is DBNull or 0 are skipped, as are groups with no geometry.
                If IsDBNull(poleWallGirderLineParam(i + 3)) OrElse poleWallGirderLineParam(i + 3) = 0 Then Continue For
                If poleWallGirderLineParam(i) Is Nothing Then Continue For
                ' A group counts only when its geometry shares a positive length with lineGraphy.
                ' The full stored geometry is kept, not just the shared part.
                If LayerObjectClass.GetCrossPartLen(lineGraphy, poleWallGirderLineParam(i)) <= 0 Then Continue For
                Dim levelLineGraphy1 As New CptLib.OverObjClass
                levelLineGraphy1.obj = poleWallGirderLineParam(i)
                levelLineGraphy1.upHeight = poleWallGirderLineParam(i + 1)
                levelLineGraphy1.downHeight = poleWallGirderLineParam(i + 2)
                levelLineGraphy1.id = poleWallGirderLineParam(i + 3)
                levelLineGraphy1.priority = 1
                colLevelLineGraphy.Add(levelLineGraphy1)
                ' The same priority 1 record goes into both outputs, so it also limits the
                ' floor-hole results.
                colFloorHoleLevelGraphy.Add(levelLineGraphy1)
            Next
        End If
        Return colLevelLineGraphy
    End Function

    ''' <summary>
    ''' 判断是否已存在区域线
    ''' </summary>
    Private Function IsExistAreaGraphy(ByVal curAreaGraphy As GraphicsBlock, ByVal colExistAreaGraphy As Collection) As Boolean
        ' A null or empty list gives False. Otherwise the answer is True on the first stored shape
        ' that IsOverGraphy1 reports against curAreaGraphy.
        If colExistAreaGraphy Is Nothing OrElse colExistAreaGraphy.Count = 0 Then Return False
        For Each obj As GraphicsBlock In colExistAreaGraphy
            If OverlayClass.IsOverGraphy1(curAreaGraphy, obj) = True Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' 获取墙面上板工艺及其宽度厚度
    ''' </summary>
    Public Sub GetWQMAreaBoardLineByEntity(ByVal wall As Element, ByVal wallSideLineObj As GraphicsBlock, ByVal xs As Double _
, ByVal colCrossPole As Collection, ByVal colCrossWall As Collection, ByVal colCrossWQM As Collection, colCrossFloor As Collection, colCrossLB As Collection, ByRef wallpoleLineParam As List(Of Integer) _
, ByRef WallVol As Double, ByRef PoleVol As Double, ByRef wqmVol As Double, ByRef boardVol As Double, ByRef LBVol As Double, ByRef WallTopArea As Double, ByRef PoleTopArea As Double, ByRef wqmTopArea As Double, ByRef boardTopArea As Double, ByRef LBTopArea As Double _
, ByRef WalllSideArea As Double, ByRef PoleSideArea As Double, ByRef wqmSideArea As Double, ByRef boardSideArea As Double, ByRef LBSideArea As Double _
, ByRef topWallline As Double, ByRef topPoleline As Double, ByRef topwqmline As Double, ByRef topboardline As Double, ByRef topLBline As Double _
, ByRef downWallline As Double, ByRef downPoleline As Double, ByRef downwqmline As Double, ByRef downboardline As Double, ByRef downLBline As Double, ByRef col3DCheckId As Collection _
, ByRef colGirder3DCheckId As Collection)
        ' Nothing is computed unless at least one of the five cross collections has items. All
        ' ByRef totals are only added to, never reset, so the caller must zero them before the
        ' call or they keep accumulating.
        If (colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count <> 0) OrElse (colCrossPole IsNot Nothing AndAlso colCrossPole.Count <> 0) OrElse (colCrossWall IsNot Nothing AndAlso colCrossWall.Count <> 0) OrElse (colCrossLB IsNot Nothing AndAlso colCrossLB.Count <> 0) OrElse (colCrossWQM IsNot Nothing AndAlso colCrossWQM.Count <> 0) Then

            Dim wallUpHeight As Double = 0
            Dim wallDownHeight As Double = 0
            GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
            Dim colGroupAreaGraphy As Collection = Nothing
            ' GetLineGraphy gets the area lines of the wall face from the crossing poles, walls,
            ' WQM, floors and LB. It also receives wallpoleLineParam and colGroupAreaGraphy.
            Dim colAreaGraphy As Collection = GetLineGraphy(wall, xs, wallSideLineObj, wallpoleLineParam, colCrossPole, colCrossWall, colCrossWQM, colCrossFloor, colCrossLB, colGroupAreaGraphy) ''获取墙面可用线
            ' Lines are grouped by elevation. Each group is then ordered along the wall side line
            ' with repeats removed before summing.
            Dim colOrderArea As Collection = OrderAreaGraphysByElevation1(colAreaGraphy) ''按标高对墙可用线进行分组
            If colOrderArea IsNot Nothing Then
                For Each areaGraphy As Collection In colOrderArea
                    If areaGraphy.Count = 0 Then Continue For
                    Dim colObjectParam As Collection = Nothing
                    GetOrderObjParamWithoutRepeat(wallSideLineObj, areaGraphy, colObjectParam) ''对区域线排序
                    If colObjectParam IsNot Nothing AndAlso colObjectParam.Count > 0 Then
                        For Each wallObj As CptLib.OverObjClass In colObjectParam
                            ' Entries with id 0 have no model element and are skipped before the
                            ' class-name lookup.
                            If wallObj.id = 0 Then Continue For
                            ' The class name read from the element's component parameter chooses
                            ' which set of totals the entry adds to. Entries whose class matches
                            ' no branch add nothing.
                            Dim className As String = GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(wallObj.id)), PubModule.m_doc, PubModule.m_sys_Component_ClassName_Param)
                            ' crossRang starts at 0 and is passed to IsCross. The value it holds
                            ' afterwards scales lengths into side areas and areas into volumes.
                            Dim crossRang As Integer = 0
                            If IsCross(wallUpHeight, wallDownHeight, wallObj.upHeight, wallObj.downHeight, crossRang) = True Then
                                If className = PubModule.m_sys_pub_class_WQM Then
                                    ' Top line and top area count when the wall top lies strictly
                                    ' inside the member's band or equals its top. Example: wall
                                    ' 0..3000 against a member 2800..3200 adds to the top totals
                                    ' only.
                                    If (wallUpHeight < wallObj.upHeight AndAlso wallUpHeight > wallObj.downHeight) OrElse wallUpHeight = wallObj.upHeight Then
                                        topwqmline = topwqmline + wallObj.obj.CalcLen()
                                        wqmTopArea = wqmTopArea + wallObj.obj.CalcArea()
                                    End If

                                    ' AndAlso binds tighter than OrElse. The bottom line counts
                                    ' when the wall bottom lies strictly inside the band or equals
                                    ' the member's bottom. Example: a member 0..3000 under a wall
                                    ' 0..3000 adds to both top and bottom totals.
                                    If wallDownHeight > wallObj.downHeight AndAlso wallDownHeight < wallObj.upHeight OrElse wallDownHeight = wallObj.downHeight Then
                                        downwqmline = downwqmline + wallObj.obj.CalcLen()
                                    End If
                                    wqmSideArea += wallObj.obj.CalcLen * crossRang
                                    wqmVol += wallObj.obj.CalcArea * crossRang
                                ElseIf className = PubModule.m_sys_pub_class_Pole OrElse className = PubModule.m_sys_structure_component_class_GJZ OrElse className = PubModule.m_sys_pub_class_JG OrElse className = PubModule.m_sys_Reverse_DIJIU_Param Then
                                    If (wallUpHeight < wallObj.upHeight AndAlso wallUpHeight > wallObj.downHeight) OrElse wallUpHeight = wallObj.upHeight Then
                                        topPoleline = topPoleline + wallObj.obj.CalcLen()
                                        PoleTopArea = PoleTopArea + wallObj.obj.CalcArea()
                                    End If

                                    If wallDownHeight > wallObj.downHeight AndAlso wallDownHeight < wallObj.upHeight OrElse wallDownHeight = wallObj.downHeight Then
                                        downPoleline = downPoleline + wallObj.obj.CalcLen()
                                    End If
                                    PoleSideArea += wallObj.obj.CalcLen * crossRang
                                    PoleVol += wallObj.obj.CalcArea * crossRang
                                ElseIf className = PubModule.m_sys_Component_LB_ClassNAme Then
                                    If (wallUpHeight < wallObj.upHeight AndAlso wallUpHeight > wallObj.downHeight) OrElse wallUpHeight = wallObj.upHeight Then
                                        topLBline = topLBline + wallObj.obj.CalcLen()
                                        LBTopArea = LBTopArea + wallObj.obj.CalcArea()
                                    End If

                                    If wallDownHeight > wallObj.downHeight AndAlso wallDownHeight < wallObj.upHeight OrElse wallDownHeight = wallObj.downHeight Then
                                        downLBline = downLBline + wallObj.obj.CalcLen()
                                    End If
                                    LBSideArea += wallObj.obj.CalcLen * crossRang
                                    LBVol += wallObj.obj.CalcArea * crossRang
                                ElseIf className = PubModule.m_sys_structure_component_class_Qiang OrElse className = PubModule.m_sys_street_component_class_Liang OrElse className = PubModule.m_sys_street_component_class_NonLoadBearingWall OrElse className = PubModule.m_sys_pub_class_LoadWall Then
                                    If (wallUpHeight < wallObj.upHeight AndAlso wallUpHeight > wallObj.downHeight) OrElse wallUpHeight = wallObj.upHeight Then
                                        topWallline = topWallline + wallObj.obj.CalcLen()
                                        WallTopArea = WallTopArea + wallObj.obj.CalcArea()
                                    End If

                                    If wallDownHeight > wallObj.downHeight AndAlso wallDownHeight < wallObj.upHeight OrElse wallDownHeight = wallObj.downHeight Then
                                        downWallline = downWallline + wallObj.obj.CalcLen()
                                    End If
                                    WalllSideArea += wallObj.obj.CalcLen * crossRang
                                    WallVol += wallObj.obj.CalcArea * crossRang
                                ElseIf className = PubModule.m_sys_structure_component_class_load_board Then
                                    ' For a load board whose band spans more than 1000, crossRang
                                    ' is replaced with the board's ply. Example: band 0..3000 with
                                    ' ply 200 makes side area length × 200 and volume area × 200.
                                    If Math.Abs(wallObj.upHeight - wallObj.downHeight) > 1000 Then ''承重板计算墙工艺需获取墙厚
                                        crossRang = GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(wallObj.id)))
                                    End If
                                    If (wallUpHeight < wallObj.upHeight AndAlso wallUpHeight > wallObj.downHeight) OrElse wallUpHeight = wallObj.upHeight Then


                                        topboardline = topboardline + wallObj.obj.CalcLen()
                                        boardTopArea = boardTopArea + wallObj.obj.CalcArea()
                                    End If

                                    If wallDownHeight > wallObj.downHeight AndAlso wallDownHeight < wallObj.upHeight OrElse wallDownHeight = wallObj.downHeight Then
                                        downboardline = downboardline + wallObj.obj.CalcLen()
                                    End If

                                    boardSideArea += wallObj.obj.CalcLen * crossRang
                                    boardVol += wallObj.obj.CalcArea * crossRang
                                    ' Collection.Add with an existing key raises an error, so the
                                    ' Contains check keeps each board id once in col3DCheckId.
                                    If col3DCheckId.Contains(wallObj.id.ToString) = False Then
                                        col3DCheckId.Add(wallObj.id, wallObj.id.ToString)
                                    End If

                                End If
                            End If
                        Next
                    End If
                Next '循环分组
            End If
        End If
    End Sub

#End Region

End Class
