' Works out how much of a wall's face is covered by crossing girders, floors and in-wall posts,
' layer by elevation, and turns that cover into an area-weighted thickness. The private
' GetLevelAreaGraphy overload collects the footprints of covering elements as OverObjClass items
' tagged with a priority. It also hands back floor holes through a ByRef collection.
' GetWallOverGirderBoardPlyByEntity takes layered areas from a GetLevelAreaGraphy overload, orders
' them by elevation and resolves overlaps with GetOverObjWithoutRepeat. It then sums area times
' thickness for boards and main girders, subtracts door-class holes and divides by the wall area
' left after other covered parts. Both methods read the shared m_doc and m_app, and the second
' also reads colSubVolPole.
Imports CadLib
Imports Autodesk.Revit.DB
Imports CptLib
Imports CptubeCal
Imports GraphicsMathLib
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.OverlayClass
Imports ElevationLib
Imports ElevationLib.MemoryProperDataClass
Imports ComponentLib
Imports Func
Imports System.Math
Imports ReportCommonLib
Imports System.Data.SQLite
Partial Public Class WallClass
    Inherits BaoWenDecorateBase


    ''' <summary>
    ''' 获得梁面以上图形，并记录楼板中的留洞
    ''' 对于立面，楼板^X,如果有梁，则应^X梁，没有梁则^X墙中立柱
    ''' </summary>
    ''' <param name="wall">墙图元</param>
    ''' <param name="isDedParallel1">^X墙体同方向构件（折梁全部切割）</param>
    ''' <param name="isDedParallel2">^X墙体同方向构件,不切割折梁</param>
    ''' <param name="isDedUnparallel">^X墙体不同方向构件</param>
    ''' <param name="xs">墙体系数，立面1，平面按墙面积系数</param>
    ''' <param name="areaGraphy">墙面域</param>
    ''' <param name="poleWallGirderAreaParam">墙中立柱面域，减梁板几何用</param>
    ''' <param name="colFloorHoleLevelGraphy">返回梁板楼板中的孔洞，仅平面使用,立面为空</param>
    ''' <returns>每一项代表一层上面的面域</returns>
    Private Overloads Function GetLevelAreaGraphy(
    ByVal wall As Element, _
    ByVal isDedParallel1 As Boolean, _
    ByVal isDedParallel2 As Boolean, _
    ByVal isDedUnparallel As Boolean, _
    ByVal xs As Double, _
    ByVal areaGraphy As GraphicsBlock, _
    ByVal poleWallGirderAreaParam As Collection, _
    ByVal colCrossGirder As Collection, _
    ByVal colCrossRFQGirder As List(Of GirderInfo), _
    ByVal colCrossFloor As Collection, _
    ByRef colFloorHoleLevelGraphy As Collection _
    ) As Collection
        ' Each item is an OverObjClass carrying a footprint, its top and bottom heights, an
        ' element id and a priority: 1 for in-wall posts, 2 for girders, 3 for rectangular
        ' GirderInfo frames and 4 for floors.
        Dim re As New Collection '每一项为房间中的一层
        ' With no floors, girders or GirderInfo frames, an empty collection comes back even when
        ' posts were given, and colFloorHoleLevelGraphy keeps whatever the caller passed in.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) _
            AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) _
        AndAlso (colCrossRFQGirder Is Nothing OrElse colCrossRFQGirder.Count = 0) Then
            GetLevelAreaGraphy = re
            Exit Function
        End If
        ' The hole collection is reset only after the early exit, so callers of the early-exit
        ' path must not assume it is non-Nothing.
        colFloorHoleLevelGraphy = New Collection

        Dim hHC As Double = 0, dHC As Double = 0    '墙中心线处高程
        GetWallAbsoluteUDHeight(wall.Document, wall, hHC, dHC)
        Dim wallMidline As GraphicsBlock = GetWallMidlineObj(wall)
        Dim areaItem As GraphicsBlock = GetWallGraphy(wall)
        Dim wallWidth As Double = GetWallPlyByType(m_doc, wall)
        ' Wall.Width is in feet, Revit's internal length unit, so it is multiplied by 304.8 to
        ' match the millimetre heights used everywhere else here.
        If wallWidth = 0 Then wallWidth = CType(wall, Wall).Width * 304.8
        ' The hole collection has already been replaced by an empty one at this point, so this
        ' exit returns an empty result together with an empty hole collection.
        If wallMidline Is Nothing _
        OrElse areaItem Is Nothing Then
            GetLevelAreaGraphy = re
            Exit Function
        End If


        ' Whether the wall is a T-wall selects between the two girder filtering branches below.
        Dim isTop As Boolean = IsTWall(wall)
        Dim girdClass As New GriderClass()
        '-----先处理梁(梁与梁同方向只上不下
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each grider As Element In colCrossGirder
                Dim girderUpheight As Integer = 0
                Dim girderDown As Integer = 0
                Dim girderLine As GraphicsBlock = GriderClass.GetGirderLine(grider)
                '对梁线进行处理
                girderLine = girdClass.GetExtendGirderLocation(girderLine, grider, colCrossGirder)
                If Not girderLine Is Nothing Then

                    ' A GetGirderXS value within 0.0001 of 1 marks a girder with absolute heights.
                    ' Any other value takes its vertical centre from the bounding box and its
                    ' height from the girder type.
                    If Abs(GriderClass.GetGirderXS(girderLine, grider) - 1) < 0.0001 Then   '梁是绝对高程
                        GetQFAbsoluteUDHeight(m_doc, m_app, grider, girderDown, girderUpheight)

                    Else
                        ' Bounding box coordinates are in feet and are scaled to millimetres. The
                        ' box centre d becomes the centre of a span of the type's height.
                        Dim bb As BoundingBoxXYZ = grider.BoundingBox(m_doc.GetElement(grider.OwnerViewId))
                        Dim dGirderZUp As Double = bb.Max.Z * 304.8
                        Dim dGirderZDown As Double = bb.Min.Z * 304.8
                        Dim d As Double = (dGirderZUp + dGirderZDown) / 2
                        Dim dGirderHeight As Integer = 0
                        GetGriderHeight(m_doc, grider, dGirderHeight, 0, m_app)
                        girderUpheight = CInt(d + dGirderHeight / 2)
                        girderDown = CInt(d - dGirderHeight / 2)
                        '将梁放在墙的标高上
                        Dim wGirderOffz As Double = hHC - girderUpheight
                        girderUpheight = CInt(girderUpheight + wGirderOffz)
                        girderDown = CInt(girderDown + wGirderOffz)
                    End If

                    Dim nX As Integer = CInt(hHC), nY As Integer = CInt(dHC), _
                    nX1 As Integer = girderUpheight, nY1 As Integer = girderDown
                    Dim isClassical1 As Integer = 0
                    ' Only girders whose height range IsCross accepts against the wall's hHC/dHC
                    ' range go on to be filtered and added.
                    If IsCross(nX, nY, nX1, nY1, isClassical1) Then
                        ' For T-walls, a parallel polyline girder is always taken when
                        ' isDedParallel1 is set. It is skipped when isDedParallel2 is off, or when
                        ' IsAnGirder matches. A non-parallel polyline girder is taken only with
                        ' isDedUnparallel, and a non-polyline girder always passes.
                        If isTop Then
                            If TypeOf girderLine Is PolyLineBlock Then
                                If IsParallelObj(wallMidline, girderLine) Then
                                    If isDedParallel1 Then
                                        ' The jump skips the isDedParallel2 and IsAnGirder tests,
                                        ' so with isDedParallel1 every parallel polyline girder is
                                        ' cut.
                                        GoTo IsDedLoop
                                    End If
                                    If Not isDedParallel2 Then Continue For
                                    Dim dDHeight As Double = 0
                                    GetGriderHeight(m_doc, grider, 0, dDHeight, Nothing)
                                    ' The second value from GetGriderHeight is passed to
                                    ' IsAnGirder in the same position where the GirderInfo loop
                                    ' passes the frame width.
                                    If IsAnGirder(wallMidline, wallWidth, _
                                                  girderLine, dDHeight) Then Continue For '都是折梁，只能任选一个切割的，否则切割不完整
                                Else
                                    If Not isDedUnparallel Then Continue For ' 不遮挡异型隔板
                                End If
                            End If
                        Else
                            ' For other walls, only polyline girders are filtered: without
                            ' isDedUnparallel a non-parallel polyline girder is dropped, and
                            ' everything else passes.
                            If TypeOf girderLine Is PolyLineBlock Then
                                If Not isDedUnparallel Then   '不遮挡异型隔板
                                    If Not IsParallelObj(wallMidline, girderLine) Then Continue For
                                End If
                            End If
                        End If
IsDedLoop:
                        Dim bDownHeight As Integer = 0
                        Dim bUpHeight As Integer = 0
                        ' The second value is read again here and used below as the footprint
                        ' width, and bUpHeight is not used.
                        GetGriderHeight(m_doc, grider, bUpHeight, bDownHeight, m_app)
                        ' Half of that value is given to GetAreaObj as the offset from the girder
                        ' line.
                        Dim objGirderArea As GraphicsBlock = GetAreaObj(girderLine, bDownHeight * 0.5)
                        If Not objGirderArea Is Nothing Then
                            ' Footprints that do not overlap the area being cut are not added, so
                            ' the result only holds items that can affect it.
                            If IsOverGraphy1(areaGraphy, objGirderArea) Then   '只与被切割图形求面域
                                Dim objGirderArea1 As New OverObjClass()
                                objGirderArea1.obj = objGirderArea
                                objGirderArea1.upHeight = girderUpheight
                                objGirderArea1.downHeight = girderDown
                                objGirderArea1.id = grider.Id.IntegerValue
                                objGirderArea1.priority = 2
                                re.Add(objGirderArea1)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        '先切板、相连板面域
        If Not colCrossRFQGirder Is Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            For Each oneItem As GirderInfo In colCrossRFQGirder
                ' Only rectangular frames are used. Heights, line, footprint and width all come
                ' pre-computed on the GirderInfo, and nothing is re-read from the model.
                If oneItem.IsRect = False Then  ' 异形梁的矩形框不处理
                    Continue For
                End If
                Dim nGirderFrameUp As Integer = oneItem.upHeight
                Dim nGirderFrameDown As Integer = oneItem.downHeight
                Dim girderLine As GraphicsBlock = oneItem.lineObj
                If Not girderLine Is Nothing Then
                    Dim nX As Integer = CInt(hHC), nY As Integer = CInt(dHC), _
                    nX1 As Integer = nGirderFrameUp, nY1 As Integer = nGirderFrameDown
                    Dim isClassical1 As Integer = 0
                    If IsCross(nX, nY, nX1, nY1, isClassical1) Then
                        '相交再处理{}
                        If isTop Then
                            ' Unlike the Element girder loop, T-walls here drop every non-parallel
                            ' frame whatever its line type, and isDedUnparallel has no effect.
                            If Not IsParallelObj(wallMidline, girderLine) Then Continue For '仅需要同方向
                            If isDedParallel1 Then GoTo RQFDedLoop
                            If Not isDedParallel2 Then Continue For
                            If IsAnGirder(wallMidline, wallWidth, _
                                          girderLine, oneItem.width) Then Continue For '都是折梁，只能任选一个切割的，否则切割不完整

                        Else
                            If TypeOf girderLine Is PolyLineBlock Then
                                If Not isDedUnparallel Then   '不遮挡用于异型隔板
                                    If Not IsParallelObj(wallMidline, girderLine) Then Continue For
                                End If
                            End If
                        End If
RQFDedLoop:
                        Dim objGirderArea As GraphicsBlock = oneItem.areaObj
                        If Not objGirderArea Is Nothing Then
                            If IsOverGraphy1(areaGraphy, objGirderArea) Then   '只与被切割图形求面域
                                Dim objGirderArea1 As New OverObjClass()
                                objGirderArea1.obj = objGirderArea
                                objGirderArea1.upHeight = nGirderFrameUp
                                objGirderArea1.downHeight = nGirderFrameDown
                                objGirderArea1.id = oneItem.id
                                ' GirderInfo frames get priority 3, between Element girders (2)
                                ' and floors (4).
                                objGirderArea1.priority = 3
                                re.Add(objGirderArea1)
                            End If
                        End If
                    End If
                End If
            Next

        End If

        '切孔洞
        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each floor As Element In colCrossFloor
                ' Family instances are treated as absolute-height boards; any other floor asks
                ' BoardClass for its factor.
                Dim dXS As Double = 1
                If Not TypeOf floor Is FamilyInstance Then
                    dXS = BoardClass.GetBoardXS(floor.Document, m_app, floor, False)
                End If
                ' When the wall factor is not 1, floors whose factor is 1 are left out entirely,
                ' along with their holes.
                If Abs(xs - 1) > 0.0001 AndAlso Abs(dXS - 1) < 0.0001 Then Continue For
                Dim nUp As Integer = 0, dDown As Integer = 0
                If Abs(dXS - 1) < 0.0001 Then '是绝对
                    GetBoardAbsoluteUDHeight(m_doc, floor, nUp, dDown)
                Else
                    ' For relative floors the type thickness is centred on the bounding-box
                    ' midpoint. For example, a box of 2900–3200 with a 120 thickness gives
                    ' 2990–3110, and with no thickness the raw box extents are used.
                    Dim ply As Double = GetBoardPlyByType(m_doc, floor)

                    Dim bb As BoundingBoxXYZ = floor.BoundingBox(m_doc.GetElement(floor.OwnerViewId))
                    Dim upZ As Double = bb.Max.Z * 304.8
                    Dim downZ As Double = bb.Min.Z * 304.8
                    If ply = 0 Then
                        nUp = CInt(upZ)
                        dDown = CInt(downZ)
                    Else
                        nUp = CInt((upZ + downZ + ply) / 2)
                        dDown = CInt((upZ + downZ - ply) / 2)
                    End If
                End If
                Dim nX As Integer = CInt(hHC), nY As Integer = CInt(dHC), _
                nX1 As Integer = nUp, nY1 As Integer = dDown
                Dim isClassical1 As Integer = 0
                If IsCross(nX, nY, nX1, nY1, isClassical1) Then
                    ' The floor's bottom face is the footprint tested against the wall area.
                    Dim objFloorArea As GraphicsBlock = GetBoardBottomAreaObj(floor)
                    If Not objFloorArea Is Nothing Then
                        If IsOverGraphy1(areaGraphy, objFloorArea) Then   '只与被切割图形求面域
                            Dim objFloorArea1 As New OverObjClass()
                            objFloorArea1.obj = objFloorArea
                            objFloorArea1.upHeight = nUp
                            objFloorArea1.downHeight = dDown
                            objFloorArea1.id = floor.Id.IntegerValue
                            objFloorArea1.priority = 4
                            re.Add(objFloorArea1)
                            '----------将孔洞返回-------------
                            Dim floorHoleObjCollection As Collection = girdClass.GetHoleObj(m_doc, m_app, floor)
                            If Not floorHoleObjCollection Is Nothing _
                                AndAlso floorHoleObjCollection.Count > 0 Then
                                For Each hole As GraphicsBlock In floorHoleObjCollection
                                    If IsOverGraphy1(areaGraphy, hole) Then
                                        Dim oneItem2 As New OverObjClass
                                        oneItem2.obj = hole
                                        oneItem2.upHeight = nUp
                                        oneItem2.downHeight = dDown
                                        oneItem2.id = floor.Id.IntegerValue
                                        oneItem2.priority = 4
                                        colFloorHoleLevelGraphy.Add(oneItem2)
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            Next
        End If

        '切墙中立柱
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then '墙中立柱
            ' Post areas supplied by the caller are rebuilt as new items with priority 1 and
            ' appended after girders, frames and floors.
            For Each oneItem As OverObjClass In poleWallGirderAreaParam
                Dim oneItem2 As New OverObjClass
                oneItem2.obj = oneItem.obj
                oneItem2.upHeight = oneItem.upHeight
                oneItem2.downHeight = oneItem.downHeight
                oneItem2.id = oneItem.id
                oneItem2.priority = 1
                re.Add(oneItem2)
            Next
        End If
        ' Items are in insertion order (girders, frames, floors, posts); any ordering by elevation
        ' is left to the caller.
        GetLevelAreaGraphy = re
    End Function
    ''' <summary>
    ''' 获得墙内楼板、梁，的板
    ''' </summary>
    ''' <param name="wall">墙图元</param>
    ''' <param name="isContainVerticalGirder">是否包括垂直梁，用于墙裙、立面</param>
    ''' <param name="isUltra">是否用最上面高程取面域，用于天棚</param>
    ''' <param name="xs">主墙体构件对墙体的遮挡情况，1平面（遮挡墙体面积），主墙体立面为（长度）</param>
    ''' <param name="isHaveGirder">梁是否遮挡墙体，墙裙用</param>
    ''' <param name="colCrossGirder">墙体相交梁集合</param>
    ''' <param name="colCrossFloor">墙体相交楼板集合</param>
    ''' <param name="poleWallGirderAreaParam">墙中立柱的面域，条件触发和梁板同<当墙，墙裙，立面，且是梁板触发时才参与计算></param>
    ''' <param name="girderFormula">仅加梁的体积计算公式</param>
    ''' <remarks>1、需考虑同层标高
    ''' 2、如果存在中空构件，需处理
    ''' 3、计算面域时不计算标高超出，else计算整个面域含标高超出的情况</remarks>
    Public Function GetWallOverGirderBoardPlyByEntity(ByVal wall As Element, _
                                                ByVal isContainVerticalGirder As Boolean, _
                                                ByVal isUltra As Boolean, _
                                                ByVal xs As Double, _
                                                ByRef isHaveGirder As Boolean, _
                                                ByVal colCrossGirder As Collection, _
                                                ByVal colCrossFloor As Collection, _
                                                ByVal poleWallGirderAreaParam As Collection, _
                                                ByRef GirderBoardAreaParam As Collection, _
                                                ByRef col3DCheckId As Collection, _
                                                Optional ByRef girderFormula As String = "") As Double
        ' Returns 0 when the wall has no graphic. Otherwise the result is the summed area ×
        ' thickness of crossing boards and main girders, less door-class holes, divided by the
        ' wall area left after other covered parts.
        Dim wallGraphy As GraphicsBlock = GetWallGraphy(wall)
        If wallGraphy Is Nothing Then
            Return 0
        End If
        Dim dBoardArea As Double = 0, dGirderArea As Double = 0
        Dim dBoardAreaH As Double = 0

        Dim hH As Double = 0, hD As Double = 0
        GetWallAbsoluteUDHeight(wall.Document, wall, hH, hD)
        If isUltra Then
            ' With isUltra, only the part of the wall higher than CGCondition above its bottom
            ' counts. If the wall is not taller than that, the result is 0, otherwise the bottom
            ' is raised by CGCondition.
            If hH <= hD + CGCondition Then '没有高出的不再计算更高的标高
                Return 0
            Else
                hD += CGCondition
            End If
        End If

        '获得需要切割的相交图元
        Dim filterList2 As Collection = New Collection
        ' Each class name is added with itself as key, so the names in one list must be distinct
        ' or Collection.Add throws.
        filterList2.Add(RpcBoardStr13, RpcBoardStr13)
        filterList2.Add(RpcBoardStr33, RpcBoardStr33)
        filterList2.Add(RpcBoardStr45, RpcBoardStr45)
        filterList2.Add(RpcBoardStr35, RpcBoardStr35)
        filterList2.Add(RpcBoardStr1, RpcBoardStr1)
        filterList2.Add(RpcBoardStr59, RpcBoardStr59)
        filterList2.Add(RpcBoardStr60, RpcBoardStr60)
        filterList2.Add(RpcBoardStr17, RpcBoardStr17)
        filterList2.Add(RpcBoardStr18, RpcBoardStr18)
        filterList2.Add(RpcBoardStr26, RpcBoardStr26)
        filterList2.Add(RpcBoardStr27, RpcBoardStr27)
        filterList2.Add(RpcBoardStr28, RpcBoardStr28)
        filterList2.Add(RpcBoardStr29, RpcBoardStr29)
        filterList2.Add(RpcBoardStr30, RpcBoardStr30)
        Dim filterList1 As Collection = New Collection
        filterList1.Add(RpcBoardStr24, RpcBoardStr24)
        filterList1.Add(RpcBoardStr68, RpcBoardStr68)
        filterList1.Add(RpcBoardStr69, RpcBoardStr69)
        filterList1.Add(RpcBoardStr71, RpcBoardStr71)
        '带口构件(仅处理墙体)
        Dim filterList4 As Collection = New Collection
        filterList4.Add(RpcBoardStr11, RpcBoardStr11)

        '获得需要切割的面域,分层结果
        Dim filterHoleArea As Collection = Nothing
        ' filterHoleArea starts as Nothing and is read afterwards as the hole layer set. The hole
        ' pass below runs only when its ordered form is non-empty.
        Dim colLevelAreaGraphy As Collection = GetLevelAreaGraphy(wall, isContainVerticalGirder, xs, wallGraphy, _
                                                                  poleWallGirderAreaParam, colCrossGirder, colCrossFloor, filterHoleArea, GirderBoardAreaParam)
        ' The layered result is regrouped into a collection of collections of LevelAreaGraphy, one
        ' inner collection per elevation layer, which the loop below walks.
        Dim secondColLevelAreaGraphy As Collection = OrderAreaGraphysByElevation(colLevelAreaGraphy)
        '获得顶面的面积，需要剔除面中孔洞面积（顶面或底面单孔洞面积等同于中空构件洞口面积）
        'T型墙没有底面积，求深化面积
        Dim dGirderBoardArea As Double = 0 '处理板、梁的重叠面积(总面域)
        Dim colGirderBoardAreaParam As New Collection   '处理板、梁的重叠面积(二维集合，一维分层存储），用于2D切割
        Dim colGirderBoardAreaParam1 As New Collection    '用于剪力墙生成山墙边,仅第一行
        If Not secondColLevelAreaGraphy Is Nothing AndAlso secondColLevelAreaGraphy.Count > 0 Then

            ' The wall itself, with its possibly raised bottom hD, is the base item that each
            ' layer's areas are cut against.
            Dim baseWallItem As New OverObjClass
            baseWallItem.obj = wallGraphy
            baseWallItem.upHeight = hH
            baseWallItem.downHeight = hD
            baseWallItem.id = wall.Id.IntegerValue
            Dim oJudge As New Judgement

            For Each oneLevelAreas As Collection In secondColLevelAreaGraphy
                If oneLevelAreas.Count = 0 Then Continue For
                Dim colLayerError As New Collection
                For Each levelarea As LevelAreaGraphy In oneLevelAreas
                    Dim oneItemS As New OverObjClass()
                    oneItemS.obj = levelarea.areaGraphy
                    oneItemS.upHeight = levelarea.upHeight
                    oneItemS.downHeight = levelarea.downHeight
                    ' Areas with no element get id 0, so they can still pass through the overlap
                    ' resolution.
                    If levelarea.elem Is Nothing Then
                        oneItemS.id = 0
                    Else
                        oneItemS.id = levelarea.elem.Id.IntegerValue
                    End If
                    colLayerError.Add(oneItemS)
                Next
                Dim colError As Collection = Nothing
                ' GetOverObjWithoutRepeat resolves overlaps within one layer against the wall and
                ' returns the surviving pieces in colError.
                GetOverObjWithoutRepeat(baseWallItem, filterList2, filterList1, filterList4, Nothing, Nothing, colLayerError, colError)
                If Not colError Is Nothing AndAlso colError.Count > 0 Then

                    For i As Integer = 1 To colError.Count
                        Dim oneItem As OverObjClass = colError.Item(i)
                        If IsDBNull(oneItem.id) Then Continue For
                        Dim bCross As Integer = 0
                        ' IsCross both gates the piece against the wall heights and writes bCross,
                        ' which is then used as the thickness multiplier.
                        If Not IsCross(hH, hD, oneItem.upHeight, oneItem.downHeight, bCross) Then Continue For '仅处理交集然后判断面域内的构件
                        Dim sClassname As String = GetComponentClassName(m_doc.GetElement(New ElementId(oneItem.id)), m_doc, RpcStr2)
                        If oJudge.IsXJB(sClassname) Then
                            ' A span over 1000 is taken as unusable, and the board type thickness
                            ' replaces the IsCross value.
                            If Abs(oneItem.upHeight - oneItem.downHeight) > 1000 Then   '超限就改值
                                bCross = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(oneItem.id)))
                            End If
                            ' Board volume-like amounts go into dBoardArea, and a single division
                            ' at the end avoids double counting across layers.
                            Dim dPly As Double = oneItem.obj.CalcArea * bCross
                            dBoardArea += dPly  '对所有面域求和一起减，避免错误叠加
                            dBoardAreaH += dPly
                        ElseIf oJudge.IsMainGirder(sClassname) Then
                            ' Main girders flag isHaveGirder and count toward both the total and
                            ' the girder-only sum used in girderFormula.
                            isHaveGirder = True
                            Dim dPly As Double = oneItem.obj.CalcArea * bCross
                            dBoardArea += dPly  '对所有面域求和一起减，避免错误叠加
                            dGirderArea += dPly '算体积再求和
                        ElseIf Not IsExistAreaGraphy(oneItem.obj, colGirderBoardAreaParam1) Then
                            ' Any other element adds plain area to dGirderBoardArea, which shrinks
                            ' the divisor. A footprint already recorded is not counted twice, and
                            ' ids listed in colSubVolPole are skipped before the record.
                            If colSubVolPole.Contains(oneItem.id) Then Continue For
                            dGirderBoardArea += oneItem.obj.CalcArea
                            colGirderBoardAreaParam1.Add(oneItem.obj)
                        End If
                        ' col3DCheckId must not be Nothing on entry. Each handled id is added
                        ' once, keyed by its string form, while pieces skipped above are never
                        ' added.
                        If Not col3DCheckId.Contains(oneItem.id.ToString) Then
                            col3DCheckId.Add(oneItem.id, oneItem.id.ToString)
                        End If
                    Next
                End If
            Next
        End If
        ' Holes are processed after the cover so that they can take back volume already added.
        Dim thirdSecondColLevelAreaGraphy As Collection = OrderAreaGraphysByElevation(filterHoleArea)
        If Not thirdSecondColLevelAreaGraphy Is Nothing _
        AndAlso thirdSecondColLevelAreaGraphy.Count > 0 Then
            '先处理被遮挡后在处理孔洞的面域
            Dim baseWallItem As New OverObjClass
            baseWallItem.obj = wallGraphy
            baseWallItem.upHeight = hH
            baseWallItem.downHeight = hD
            baseWallItem.id = wall.Id.IntegerValue
            For Each oneLevelAreas As Collection In thirdSecondColLevelAreaGraphy
                If oneLevelAreas.Count = 0 Then Continue For
                Dim colLayerError As New Collection
                For Each levelarea As LevelAreaGraphy In oneLevelAreas
                    Dim oneItemS As New OverObjClass()
                    oneItemS.obj = levelarea.areaGraphy
                    oneItemS.upHeight = levelarea.upheight
                    oneItemS.downHeight = levelarea.downheight
                    ' Every hole layer item must carry an element, since its id is read directly
                    ' with no Nothing check.
                    oneItemS.id = levelarea.elem.Id.IntegerValue
                    colLayerError.Add(oneItemS)
                Next
                Dim colError As Collection = Nothing
                ' This GetOverObjWithoutRepeat call passes only the first two filter lists, so the
                ' hole pass does not use filterList4.
                GetOverObjWithoutRepeat(baseWallItem, filterList2, filterList1, colLayerError, colError)
                If Not colError Is Nothing AndAlso colError.Count > 0 Then
                    For i As Integer = 1 To colError.Count
                        Dim oneItem As OverObjClass = colError.Item(i)
                        If IsDBNull(oneItem.id) Then Continue For
                        ' Pieces with id 0 have no element to classify, so they are skipped.
                        If oneItem.id = 0 Then Continue For
                        Dim sClassname As String = GetComponentClassName(m_doc.GetElement(New ElementId(oneItem.id)), m_doc, RpcStr2)
                        ' Only pieces whose class name equals RpcBoardStr11 are subtracted, using
                        ' the same thickness rule as the board branch.
                        If sClassname = RpcBoardStr11 Then  '判断孔洞是门
                            Dim bCross As Integer = 0
                            If Not IsCross(hH, hD, oneItem.upHeight, oneItem.downHeight, bCross) Then Continue For '仅处理交集然后判断面域内的构件
                            If Abs(oneItem.upHeight - oneItem.downHeight) > 1000 Then
                                bCross = GetBoardPlyByType(m_doc, m_doc.GetElement(New ElementId(oneItem.id)))
                            End If
                            Dim dPly As Double = oneItem.obj.CalcArea * bCross
                            dBoardArea -= dPly
                            dBoardAreaH -= dPly
                        End If
                    Next
                End If
            Next
        End If
        Dim dPIPoleArea As Double = 0, dGirderPIArea As Double = 0
        ' For example, with a wall area of 5000, other covered area 1000, dBoardArea 600000 and
        ' dGirderArea 200000, the divisor is 4000, giving 150 overall and 50 for girders. If the
        ' divisor is not positive, both ratios stay 0.
        Dim allArea As Double = wallGraphy.CalcArea
        If allArea - dGirderBoardArea > 0 Then
            dPIPoleArea = dBoardArea / (allArea - dGirderBoardArea)  '不加梁单梁板 
            If dPIPoleArea < 0 Then dPIPoleArea = 0
            dGirderPIArea = dGirderArea / (allArea - dGirderBoardArea)
        End If

        ' The formula joins the girder share and the non-girder remainder, each divided by 1000
        ' and passed through CTDbl. For example, 50 and 150 give 0.05 and 0.1, while the return
        ' value keeps the girder part included.
        girderFormula = RpcBoardStr14 & CTDbl(dGirderPIArea / 1000) & RpcBoardStr15 & CTDbl((dPIPoleArea - dGirderPIArea) / 1000)
        Return dPIPoleArea

    End Function


End Class
