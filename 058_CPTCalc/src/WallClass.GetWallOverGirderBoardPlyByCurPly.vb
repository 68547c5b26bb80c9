' Computes, for one wall, an equivalent thickness of the girders and floor slabs that overlap it,
' and returns it with a text formula that splits the girder share from the rest.
' GetWallOverGirderBoardPlyByEntity takes the wall outline and its absolute top and bottom
' elevations and asks a level-area helper for the overlapping girder, board and pole regions. It
' groups those regions by elevation and, through GetOverObjWithoutRepeat, sums area times height
' for each kind, then subtracts board holes in a second pass. GetLevelAreaGraphy builds such
' regions from crossing girders, crossing floors and pole parameters, and keeps board holes in a
' separate ByRef collection.
Imports Autodesk.Revit.DB
Imports CadLib
Imports CptLib
Imports ElevationLib.MemoryProperDataClass

Partial Public Class WallClass
    Inherits BaoWenDecorateBase

    '获取实体相对于楼板的板面上返结果
    Public Function GetWallOverGirderBoardPlyByEntity(ByVal wall As Element, ByVal curPly As Double, ByVal isContainVerticalGirder As Boolean, ByVal isUltra As Boolean, ByVal xs As Double, ByRef isHaveGirder As Boolean, ByVal colCrossGirder As Collection _
                                    , ByVal colCrossFloor As Collection _
                                    , ByRef PoleObjs() As GraphicsBlock _
                                    , ByVal poleWallGirderAreaParam As Collection _
                                    , ByRef GirderBoardAreaParam As Collection _
                                    , ByRef col3DCheckId As Collection _
                                    , Optional ByRef girderFormula As String = "") As Double
        ' The wall outline at the current ply is the base shape that every region is overlapped
        ' against, and its area is the divisor of the result; without it there is nothing to
        ' measure, so the function returns 0.
        Dim wallGraphy As GraphicsBlock
        wallGraphy = GetWallGraphy(wall, CurGraphy, curPly)

        If wallGraphy Is Nothing Then
            GetWallOverGirderBoardPlyByEntity = 0
            Exit Function
        End If

        ' DeductionArea sums area times height for girders and boards, and deductionGirderArea
        ' holds only the girder part. DeductionJZArea, declared below, sums plain areas that are
        ' taken out of the divisor instead. Example: a 10 m² wall with 2 m² of such areas divides
        ' by 8.
        Dim DeductionArea As Double
        Dim deductionGirderArea As Double
        Dim deductionFloorArea As Double
        Dim graphyArea As Double

        DeductionArea = 0
        deductionGirderArea = 0
        deductionFloorArea = 0
        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0

        ' Both elevations are filled ByRef and bound every IsCross test below. They are the same
        ' values that become the Integer heights of the wall's OverObjClass.
        GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)

        If isUltra Then
            '描述:超高处理\\墙体超高的处理,如果构件的上下标高和墙体高度一样的话必然不会进入到计算中，
            '***************************************************************************************************修改超高的计算方式————2015-09-02
            '降板处理\\以后在高度上增加1mm。及墙底标高小于等于梁底标高1mm的时候需要对墙体高度做非自动大的处理
            If wallUpHeight <= wallDownHeight + CGCondition Then
                GetWallOverGirderBoardPlyByEntity = 0
                Exit Function
            Else
                wallDownHeight = wallDownHeight + CGCondition
            End If
        End If

        '描述:获取上下梁时，对楼板的扣减处理
        Dim colCrossGirderFltInsS As New Collection
        colCrossGirderFltInsS.Add(g_str_JB, g_str_JB)
        colCrossGirderFltInsS.Add(g_stru_BanHoleKJ, g_stru_BanHoleKJ)
        colCrossGirderFltInsS.Add(g_str_KJ, g_str_KJ)
        colCrossGirderFltInsS.Add(g_str_XJ, g_str_XJ)
        colCrossGirderFltInsS.Add(g_stru_ThroughHoleKJ, g_stru_ThroughHoleKJ)
        colCrossGirderFltInsS.Add(g_stru_NotchKJ, g_stru_NotchKJ)
        colCrossGirderFltInsS.Add(g_str_XinXJB, g_str_XinXJB)
        colCrossGirderFltInsS.Add(g_str_WDH, g_str_WDH)
        colCrossGirderFltInsS.Add(g_str_WJZ, g_str_WJZ)
        colCrossGirderFltInsS.Add(g_str_WGandZF, g_str_WGandZF)
        colCrossGirderFltInsS.Add(g_str_DBDGJS, g_str_DBDGJS)'450250000185，450250000188，450250000190
        colCrossGirderFltInsS.Add(g_str_DBDGZ, g_str_DBDGZ)'450250000185，450250000188，450250000190
        colCrossGirderFltInsS.Add(g_str_Ceiling, g_str_Ceiling)  ''20150129 梁与局部吊顶相交时，梁与吊顶相交部分梁体积
        colCrossGirderFltInsS.Add(g_str_ThroughWallHole, g_str_ThroughWallHole)
        '检索过滤板洞
        Dim colCrossGirderPlateHole As New Collection
        colCrossGirderPlateHole.Add(g_str_Board, g_str_Board)

        '假如墙中有构件既不是上构件也不是洞口的话则跳出
        '梁扣减
        Dim colCrossFiltGirder As New Collection
        colCrossFiltGirder.Add(g_str_Window, g_str_Window)
        colCrossFiltGirder.Add("FilterItem2", "FilterItem2")
        colCrossFiltGirder.Add("FilterItem3", "FilterItem3")
        colCrossFiltGirder.Add("FilterItem4", "FilterItem4")

        '*****************************************************************************************************************绘图区要充分考虑的地方
        Dim colFloorHoleLevelGraphy As Collection = Nothing
        ' colFloorHoleLevelGraphy is filled ByRef with board-hole regions for the second pass, and
        ' GirderBoardAreaParam is rebuilt by the callee. The result is then split into groups by
        ' elevation, each group a Collection of LevelAreaGraphy.
        Dim colAreaGraphy As Collection = GetLevelAreaGraphy(wall, curPly, isContainVerticalGirder, xs, wallGraphy, poleWallGirderAreaParam, colCrossGirder, colCrossFloor, colFloorHoleLevelGraphy, GirderBoardAreaParam)
        Dim AreaOrderGraphys As Collection = OrderAreaGraphysByElevation(colAreaGraphy)

        Dim jzCol As New Collection

        Dim overJZ As OverObjClass
        Dim DeductionJZArea As Double = 0
        Dim jz As New Collection
        Dim overForGirCheck As Collection
        Dim forGirDeductionDeductionJZArea As Collection
        Dim gche As Double
        Dim gxee As Double
        If Not AreaOrderGraphys Is Nothing AndAlso AreaOrderGraphys.Count > 0 Then

            ' The wall is wrapped once as the reference object for every group. Its Double
            ' elevations are narrowed to Integer here.
            overJZ = New OverObjClass
            overJZ.obj = wallGraphy
            overJZ.upheight = CType(wallUpHeight, Integer)
            overJZ.downHeight = CType(wallDownHeight, Integer)
            overJZ.id = wall.Id.IntegerValue

            Dim Judgement As Judgement
            Judgement = New Judgement
            ' Each elevation group is checked on its own, so overForGirCheck is rebuilt per group
            ' and only that group's regions are compared with the wall.
            For Each col As Collection In AreaOrderGraphys
                If col.Count = 0 Then Continue For
                overForGirCheck = New Collection
                For Each areaGra As LevelAreaGraphy In col
                    Dim overJzTemp As OverObjClass
                    overJzTemp = New OverObjClass
                    overJzTemp.obj = areaGra.areaGraphy

                    overJzTemp.upheight = areaGra.upheight
                    overJzTemp.downHeight = areaGra.downheight
                    ' Pole-style regions may carry no element, and these get id 0 so they can
                    ' still be passed in.
                    If areaGra.elem Is Nothing Then
                        overJzTemp.id = 0
                    Else
                        overJzTemp.id = areaGra.elem.Id.IntegerValue
                    End If

                    overForGirCheck.Add(overJzTemp, )

                    '*****************************************************************************************************************绘图区要充分考虑的地方*实体修成，每个洞口都需要剪洞口
                    If PoleObjs Is Nothing Then
                        ReDim PoleObjs(0)
                    Else
                        ReDim Preserve PoleObjs(PoleObjs.Length)
                    End If
                    PoleObjs(PoleObjs.Length - 1) = areaGra.areaGraphy
                Next

                forGirDeductionDeductionJZArea = Nothing

                ' The eight-argument overload returns its matches through
                ' forGirDeductionDeductionJZArea. That variable is reset to Nothing first, so a
                ' group with no match leaves it empty instead of reusing the previous group's
                ' list.
                GetOverObjWithoutRepeat(overJZ, colCrossGirderFltInsS, colCrossFiltGirder, colCrossGirderPlateHole, Nothing, Nothing, overForGirCheck, forGirDeductionDeductionJZArea)

                If Not forGirDeductionDeductionJZArea Is Nothing AndAlso forGirDeductionDeductionJZArea.Count > 0 Then
                    For forGirDeductionDeductionJZAreaIndex As Integer = 1 To forGirDeductionDeductionJZArea.Count
                        Dim deductionObj As OverObjClass = CType(forGirDeductionDeductionJZArea.Item(forGirDeductionDeductionJZAreaIndex), OverObjClass)
                        If IsDBNull(deductionObj.id) Then
                            '此处可能存在洞口的索引
                            Continue For
                        End If

                        Dim upFlag As Integer = 0
                        ' IsCross also sets upFlag ByRef, and that value is the height that
                        ' multiplies each area below. An object outside the wall's elevation range
                        ' adds nothing.
                        If Not IsCross(wallUpHeight, wallDownHeight, deductionObj.upHeight, deductionObj.downHeight, upFlag) Then
                            Continue For
                        End If

                        Dim DeductionClassName As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(deductionObj.id)), PubModule.m_doc, g_str_GKDSuanliangmingcheng)
                        If Judgement.IsXJB(DeductionClassName) Then '如果是悬挑板的话
                            ' When the object's recorded vertical extent is over 1000, the
                            ' crossing height is replaced by the thickness read from the element's
                            ' type. Example: a 1500-high extent on a 120-thick type adds area ×
                            ' 120 instead of area × upFlag.
                            If Math.Abs(deductionObj.upHeight - deductionObj.downHeight) > 1000 Then
                                upFlag = GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(deductionObj.id)))
                            End If

                            Dim jzForGirAreaNew1 As Double = deductionObj.obj.CalcArea * upFlag
                            deductionFloorArea = deductionFloorArea + jzForGirAreaNew1
                            DeductionArea = DeductionArea + jzForGirAreaNew1
                        ElseIf Judgement.IsMainGirder(DeductionClassName) Then
                            isHaveGirder = True
                            Dim ytj As Double
                            '描述:主、次梁相交，合并计算
                            ytj = deductionObj.obj.CalcArea * upFlag
                            deductionGirderArea = deductionGirderArea + ytj
                            DeductionArea = DeductionArea + ytj
                        Else

                            ' Every other object is counted once per distinct shape through jzCol,
                            ' and ids already in colSubVolPole are skipped. Its plain area shrinks
                            ' the divisor rather than adding thickness.
                            If Not IsExistAreaGraphy(deductionObj.obj, jzCol) Then
                                If colSubVolPole.Contains(deductionObj.id) Then
                                    Continue For
                                End If

                                DeductionJZArea = DeductionJZArea + deductionObj.obj.CalcArea
                                jzCol.Add(deductionObj.obj)
                            End If
                        End If
                        ' col3DCheckId is a ByRef record of each deduction id, keyed by its string
                        ' form. The Contains test keeps Collection.Add from throwing on an id
                        ' already recorded in this call or an earlier one.
                        If col3DCheckId.Contains(deductionObj.id.ToString) Then
                            Continue For
                        Else
                            col3DCheckId.Add(deductionObj.id, deductionObj.id.ToString)
                        End If
                    Next
                End If
            Next
        End If


        ' Second pass: board holes that overlap the wall are taken back out of the board total, so
        ' a hole region is not charged as slab thickness.
        Dim AreaOrderGraphysFloorHole As Collection = OrderAreaGraphysByElevation(colFloorHoleLevelGraphy)
        If Not AreaOrderGraphysFloorHole Is Nothing AndAlso AreaOrderGraphysFloorHole.Count > 0 Then

            overJZ = New OverObjClass
            overJZ.obj = wallGraphy
            overJZ.upheight = CType(wallUpHeight, Integer)
            overJZ.downHeight = CType(wallDownHeight, Integer)
            overJZ.id = wall.Id.IntegerValue


            For Each col As Collection In AreaOrderGraphysFloorHole
                If col.Count = 0 Then Continue For
                Dim overForGirCheckFloorHole As Collection
                overForGirCheckFloorHole = New Collection
                For Each areaGra As LevelAreaGraphy In col
                    Dim overJzTemp As OverObjClass
                    overJzTemp = New OverObjClass
                    overJzTemp.obj = areaGra.areaGraphy

                    overJzTemp.upheight = areaGra.upheight
                    overJzTemp.downHeight = areaGra.downheight
                    ' Every hole region was stored with its board element, so elem is expected to
                    ' be set here. A stored id of 0 is still skipped by the test below.
                    overJzTemp.id = areaGra.elem.Id.IntegerValue
                    overForGirCheckFloorHole.Add(overJzTemp, )
                Next
                forGirDeductionDeductionJZArea = Nothing

                '排除上层空心地板的处理
                GetOverObjWithoutRepeat(overJZ, colCrossGirderFltInsS, colCrossFiltGirder, overForGirCheckFloorHole, forGirDeductionDeductionJZArea)

                If Not forGirDeductionDeductionJZArea Is Nothing AndAlso forGirDeductionDeductionJZArea.Count > 0 Then
                    For forGirDeductionDeductionJZAreaIndex As Integer = 1 To forGirDeductionDeductionJZArea.Count
                        Dim deductionObj As OverObjClass = CType(forGirDeductionDeductionJZArea.Item(forGirDeductionDeductionJZAreaIndex), OverObjClass)
                        If IsDBNull(deductionObj.id) OrElse deductionObj.id = 0 Then
                            Continue For
                        End If
                        ' Only matches whose class name equals g_str_Board are subtracted, so
                        ' other matching objects in this pass are ignored.
                        If ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(deductionObj.id)), PubModule.m_doc, g_str_GKDSuanliangmingcheng) <> g_str_Board Then
                            Continue For
                        End If
                        Dim upFlag As Integer = 0
                        If Not IsCross(wallUpHeight, wallDownHeight, deductionObj.upHeight, deductionObj.downHeight, upFlag) Then
                            Continue For
                        End If
                        ' The thickness rule matches the first pass, so a hole removes exactly the
                        ' area × height that the board added. Example: a 0.5 m² hole in a
                        ' 120-thick board removes 60.
                        If Math.Abs(deductionObj.upHeight - deductionObj.downHeight) > 1000 Then
                            upFlag = GetBoardPlyByType(PubModule.m_doc, PubModule.m_doc.GetElement(New ElementId(deductionObj.id)))
                        End If
                        Dim hdAreaClass As Double = deductionObj.obj.CalcArea * upFlag
                        deductionFloorArea = deductionFloorArea - hdAreaClass
                        DeductionArea = DeductionArea - hdAreaClass

                    Next

                End If
            Next
        End If
        gche = 0
        gxee = 0

        ' gche is the deduction volume divided by the remaining wall area, clamped at 0 in case
        ' hole subtraction makes it negative. gxee is the girder-only share. Both stay 0 when the
        ' remaining area is not positive.
        graphyArea = wallGraphy.CalcArea
        If graphyArea - DeductionJZArea > 0 Then
            gche = DeductionArea / (graphyArea - DeductionJZArea)
            If gche < 0 Then
                gche = 0
            End If
            gxee = deductionGirderArea / (graphyArea - DeductionJZArea)
        End If

        ' The formula is the girder part plus the remainder, each divided by 1000. Example: a 10
        ' m² wall with 2 m² excluded, girder area × height 600 and board 400, gives gche = 1000/8
        ' = 125, gxee = 600/8 = 75, and terms 0.075 + 0.05.
        girderFormula = g_str_DeducFormulaAll & CTDbl(gxee / 1000) & " + " & CTDbl((gche - gxee) / 1000)
        GetWallOverGirderBoardPlyByEntity = gche

    End Function

    ''' <summary>
    ''' 获取墙体的所有层区域（描述：1、如果文字有穿墙洞，那么墙体剪去穿墙洞范围，在后续处理时，梁板扣减时需要判断是否有洞口存在，便不需要顾虑到重复扣减情况）
    ''' </summary>
    ''' <param name="wall"></param>
    ''' <param name="isContainVerticalGirder"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Overloads Function GetLevelAreaGraphy(ByVal wall As Element, ByVal isContainVerticalGirder As Boolean, ByVal xs As Double, ByVal areaGraphy As GraphicsBlock, _
                                      ByVal poleWallGirderAreaParam As Collection, ByVal colCrossGirder As Collection,
                                    ByVal colCrossFloor As Collection, ByRef colFloorHoleLevelGraphy As Collection, ByRef GirderBoardAreaParam As Collection) As Collection
        ' Girder and board regions go into both the returned collection and GirderBoardAreaParam.
        ' Pole regions go only into the returned collection, and board holes only into
        ' colFloorHoleLevelGraphy.
        Dim colAreaGraphy As New Collection
        '+集合中每个元素的是与图形相交绘图区坐标集合-----------关于柱段的坐标再好好考虑

        GirderBoardAreaParam = New Collection

        ' With no crossing girders or floors, the function returns an empty collection before
        ' colFloorHoleLevelGraphy is created, so the caller may still hold Nothing there.
        If (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
            GetLevelAreaGraphy = colAreaGraphy
            Exit Function
        End If

        colFloorHoleLevelGraphy = New Collection

        Dim wallUpHeight As Double = 0
        Dim wallDownHeight As Double = 0

        GetWallAbsoluteUDHeight(wall.Document, wall, wallUpHeight, wallDownHeight)
        Dim midObj As GraphicsBlock = GetWallMidlineObj(wall)
        Dim wallGraphy As GraphicsBlock = GetWallGraphy(wall)
        ' The type thickness is used first. If it is 0, the width of the cast Wall is used
        ' instead, converted from Revit's internal feet to millimetres by the 304.8 factor.
        Dim wallWidth As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wall)
        If wallWidth = 0 Then
            wallWidth = CType(wall, Wall).Width * 304.8
        End If
        If midObj Is Nothing OrElse wallGraphy Is Nothing Then
            GetLevelAreaGraphy = colAreaGraphy
            Exit Function
        End If
        ' The T-wall flag selects the stricter girder filter inside the loop.
        Dim TWallFlag As Boolean = IsTWall(wall)
        Dim gridClass As New GriderClass

        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            For Each girderEntity As Element In colCrossGirder
                Dim upHeight As Integer = 0
                Dim downHeight As Integer = 0
                Dim girderLineObj As GraphicsBlock = GriderClass.GetGirderLine(girderEntity)

                ' The girder line may be replaced by an extended version that takes the other
                ' crossing girders into account. A girder with no usable line is skipped.
                girderLineObj = gridClass.GetExtendGirderLocation(girderLineObj, girderEntity, colCrossGirder)
                If girderLineObj Is Nothing Then Continue For

                ' A factor of 1 within 1e-4 means the absolute heights are taken directly, with
                ' bottom and top filled ByRef in that order.
                If Math.Abs(GriderClass.GetGirderXS(girderLineObj, girderEntity) - 1) < 10 ^ -4 Then
                    GetQFAbsoluteUDHeight(PubModule.m_doc, PubModule.m_app, girderEntity, downHeight, upHeight)
                Else
                    ' Otherwise the height comes from the bounding box in the owner view,
                    ' converted from feet to millimetres. A band of girder thickness is centred on
                    ' the box middle and then moved so its top meets the wall top. Example: box
                    ' 2800–3200 and thickness 400 give 3200/2800, and a wall top of 3000 shifts
                    ' this to 3000/2800.
                    Dim bdBox As BoundingBoxXYZ = girderEntity.BoundingBox(CType(PubModule.m_doc.GetElement(girderEntity.OwnerViewId), View))
                    Dim girderUpHeight As Double = bdBox.Max.Z * 304.8
                    Dim girderDnHeight As Double = bdBox.Min.Z * 304.8
                    Dim girderMidHeight As Double = (girderUpHeight + girderDnHeight) / 2
                    Dim girderThickness As Integer = 0
                    GetGriderHeight(PubModule.m_doc, girderEntity, girderThickness, 0, PubModule.m_app)
                    upHeight = girderMidHeight + girderThickness / 2
                    downHeight = girderMidHeight - girderThickness / 2
                    Dim dY As Double = wallUpHeight - upHeight
                    upHeight = upHeight + dY
                    downHeight = downHeight + dY

                End If

                Dim upFlag As Integer = 0

                '1、获取板相交的关键区域
                If IsCross(wallUpHeight, wallDownHeight, upHeight, downHeight, upFlag) Then

                    '2、剪梁-区域与墙相交，且剪区域-梁-区域

                    If TWallFlag Then
                        '排除平行梁内及此部分魔字梁内的剪墙体情况

                        If Not TypeOf girderLineObj Is PolyLineBlock Then '如果不是线类型的对象（线类型的包括柱段，句柄类等）
                        ElseIf GraphicsMathLib.LayerObjectClass.IsParallelObj(midObj, girderLineObj) Then
                            Dim areaHeightObj As Double = 0
                            GetGriderHeight(PubModule.m_doc, girderEntity, 0, areaHeightObj)
                            If Not IsAnGirder(midObj, wallWidth, girderLineObj, areaHeightObj) Then

                            Else
                                Continue For
                            End If
                        Else
                            Continue For
                        End If

                    ElseIf TypeOf girderLineObj Is PolyLineBlock AndAlso Not isContainVerticalGirder AndAlso Not GraphicsMathLib.LayerObjectClass.IsParallelObj(midObj, girderLineObj) Then
                        Continue For
                    End If

                    Dim girderOffsetWallHeight As Integer = 0
                    Dim girderWhidth As Integer = 0


                    ' The second value filled by GetGriderHeight, halved, is passed to GetAreaObj
                    ' as the offset used to turn the girder line into a region.
                    GetGriderHeight(PubModule.m_doc, girderEntity, girderWhidth, girderOffsetWallHeight, PubModule.m_app)
                    '获取大材的中线区域的面积
                    Dim areaO As GraphicsBlock = GetAreaObj(girderLineObj, girderOffsetWallHeight / 2)

                    ' A region is recorded only if it overlaps the wall shape. Its elevations are
                    ' those worked out above, and it is linked to the girder element.
                    If Not areaO Is Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, areaO) Then

                        Dim areaGraphyIns As LevelAreaGraphy
                        areaGraphyIns = New LevelAreaGraphy
                        areaGraphyIns.areaGraphy = areaO
                        areaGraphyIns.upheight = upHeight
                        areaGraphyIns.downheight = downHeight
                        areaGraphyIns.elem = girderEntity
                        colAreaGraphy.Add(areaGraphyIns)
                        GirderBoardAreaParam.Add(areaGraphyIns)
                    Else

                    End If
                End If
            Next
        End If

        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then
            For Each entity As Element In colCrossFloor
                Dim boardThickness As Double = 1
                ' Family instances keep a factor of 1, and other floors read theirs from
                ' BoardClass.GetBoardXS. A factor-1 board is skipped whenever the wall factor xs
                ' is not 1.
                If TypeOf entity Is FamilyInstance Then

                Else
                    boardThickness = BoardClass.GetBoardXS(entity.Document, PubModule.m_app, entity, False)
                End If
                If Math.Abs(xs - 1) > 10 ^ -4 AndAlso Math.Abs(boardThickness - 1) < 10 ^ -4 Then
                    Continue For
                End If

                Dim boardUpHeight As Integer = 0
                Dim boardDnHeight As Integer = 0

                If Math.Abs(boardThickness - 1) < 10 ^ -4 Then
                    GetBoardAbsoluteUDHeight(PubModule.m_doc, entity, boardUpHeight, boardDnHeight)
                Else
                    Dim ply As Double = GetBoardPlyByType(PubModule.m_doc, entity)
                    Dim bdBox As BoundingBoxXYZ = entity.BoundingBox(CType(PubModule.m_doc.GetElement(entity.OwnerViewId), View))
                    Dim boardUpLevel As Double = bdBox.Max.Z * 304.8
                    Dim boardDnLevel As Double = bdBox.Min.Z * 304.8
                    ' With no type thickness, the box extents are used as they are. Otherwise a
                    ' band of the type thickness is centred in the box. Example: box 2900–3100
                    ' with ply 120 gives top (2900+3100+120)/2 = 3060 and bottom 2940.
                    If ply = 0 Then
                        boardUpHeight = boardUpLevel
                        boardDnHeight = boardDnLevel
                    Else
                        boardUpHeight = (boardUpLevel + boardDnLevel + ply) / 2
                        boardDnHeight = (boardUpLevel + boardDnLevel - ply) / 2
                    End If
                End If

                Dim upFlag As Integer = 0
                '1、获取板相交的关键区域
                If IsCross(wallUpHeight, wallDownHeight, boardUpHeight, boardDnHeight, upFlag) Then

                    ' The board's bottom outline is the region tested against the wall, and only
                    ' boards that overlap it have their holes examined.
                    Dim boardBottomAreaObj As GraphicsBlock = GetBoardBottomAreaObj(entity)
                    If Not boardBottomAreaObj Is Nothing Then
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, boardBottomAreaObj) Then
                            Dim areaGraphyIns As LevelAreaGraphy
                            areaGraphyIns = New LevelAreaGraphy
                            areaGraphyIns.areaGraphy = boardBottomAreaObj
                            areaGraphyIns.upheight = boardUpHeight
                            areaGraphyIns.downheight = boardDnHeight
                            areaGraphyIns.elem = entity
                            colAreaGraphy.Add(areaGraphyIns)
                            GirderBoardAreaParam.Add(areaGraphyIns)
                            ' Each hole that overlaps the wall is stored with its board's
                            ' elevations and element, so the second pass can undo that board's
                            ' deduction over the hole.
                            Dim colHoleobj As Collection = gridClass.GetHoleObj(PubModule.m_doc, PubModule.m_app, entity)

                            If Not colHoleobj Is Nothing AndAlso colHoleobj.Count > 0 Then
                                For Each holeObj As GraphicsBlock In colHoleobj
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, holeObj) Then
                                        Dim holeAreaGraphyIns2 As LevelAreaGraphy
                                        holeAreaGraphyIns2 = New LevelAreaGraphy
                                        holeAreaGraphyIns2.areaGraphy = holeObj
                                        holeAreaGraphyIns2.upheight = boardUpHeight
                                        holeAreaGraphyIns2.downheight = boardDnHeight
                                        holeAreaGraphyIns2.elem = entity
                                        colFloorHoleLevelGraphy.Add(holeAreaGraphyIns2)
                                    End If
                                Next
                            End If
                        End If
                    End If

                End If
            Next
        End If

        '3、获取立柱相交的关键区域
        If Not poleWallGirderAreaParam Is Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            ' Pole regions are copied from the given parameters without any overlap or elevation
            ' test. The element for each is looked up from its stored id.
            For Each polePara As OverObjClass In poleWallGirderAreaParam
                Dim areaGraphyIns As LevelAreaGraphy
                areaGraphyIns = New LevelAreaGraphy
                areaGraphyIns.areaGraphy = polePara.obj
                areaGraphyIns.upheight = polePara.upHeight
                areaGraphyIns.downheight = polePara.downHeight
                areaGraphyIns.elem = PubModule.m_doc.GetElement(New ElementId(polePara.id))
                colAreaGraphy.Add(areaGraphyIns)
            Next

        End If

        GetLevelAreaGraphy = colAreaGraphy

    End Function
End Class
