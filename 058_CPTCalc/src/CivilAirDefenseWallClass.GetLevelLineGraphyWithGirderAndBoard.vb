' Collects, for one pole outline and its base line lineGraphy, the pieces of that line that are
' covered by crossing boards, board holes, girders, prebuilt girder records, stair landings, other
' poles and platform lines. Each piece is tagged with an up and down height in millimetres, the id
' of the element that covers it, and a priority. Every source follows the same path: build or
' fetch a plan area, cut lineGraphy against it, filter the pieces by edge and height tests, then
' add an OverObjClass to the returned collection and a group of four values (line, up, down, id)
' to wallGirderBoardLineParam. Board-hole pieces go to colFloorHoleLevelGraphy instead of the
' returned collection. The groups in poleWallGirderLineParam are added last with priority 1, and
' only when wallGirderBoardLineParam is not empty by then. Heights come from the pole record,
' element properties, bounding boxes or vertical probes through element faces, and 304.8 converts
' between Revit feet and millimetres.
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports CadLib.CadCore
Imports CadLib.Element
Imports CadLib.Geometry
Imports CadLib.Layer
Imports CadLib.Model
Imports CadLib.PublicDrawCommand.SmartFrame
Imports CadLib.Template
Imports CadLib.UnionBlockModule
Imports CPTCalc.PubModule
Imports CPTCalc.StrPubModule
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports GraphicsMathLib
Imports CptLib
Imports Graphics2DLib
Imports ComponentLib
Imports CPTCalc.CalcQuantities
Imports CPTCalc.StructCalcQuantities
Imports ElevationLib
Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy
    ''' <summary>
    ''' 获取标高基线
    ''' </summary>
    ''' <param name="poleinfo"></param>
    ''' <param name="xs"></param>
    ''' <param name="mbGirderCondition">梁的最大尺寸条件</param>
    ''' <param name="lineGraphy">标高处的基础轴线</param>
    ''' <param name="poleWallGirderLineParam">柱梁基线参数获取：线 上标高 下标高 图元ID</param>
    ''' <param name="colPoleParam">标高处的柱 LevelAreaGraphy集合</param>
    ''' <param name="colLJYParam">标高基础平台 LevelLineGraphy集合</param>
    ''' <param name="colCrossFloor">穿过墙边上的板集合</param>
    ''' <param name="colCrossGirder"></param>
    ''' <param name="colCrossStairs">楼梯梯段集合</param>
    ''' <param name="isCalcBoardEdgeOverlay">是否计算板边处被构件遮挡</param>
    ''' <param name="isCalcGirderEdgeOverlay">是否计算梁边处被构件遮挡</param>
    ''' <returns></returns>
    Private Function GetLevelLineGraphyWithGirderAndBoard(poleinfo As PoleCalcInfo, xs As Double, mbGirderCondition As Double,
                                                        lineGraphy As GraphicsBlock,
                                                        poleWallGirderLineParam As Collection,
                                                        colPoleParam As Collection,
                                                        colLJYParam As Collection,
                                                        colCrossFloor As Collection,
                                                         colCrossGirder As Collection,
                                                         colCrossRFQGirder As Collection,
                                                        colCrossStairs As Collection,
                                                        isCalcBoardEdgeOverlay As Boolean, isCalcGirderEdgeOverlay As Boolean,
                                                       ByRef wallGirderBoardLineParam As Collection, ByRef colFloorHoleLevelGraphy As Collection) As Collection


        ' Every accepted piece except board-hole pieces ends up here as an OverObjClass. The same
        ' collection is returned on every exit, so the early returns before the first loop hand
        ' back an empty collection.
        Dim OverLayLst As New Collection '要处理的需要扣减的对象集合


        ' The caller may pass an existing collection by reference. It is then appended to rather
        ' than cleared, so its earlier groups of four stay in front and also count for the
        ' emptiness test near the end.
        If wallGirderBoardLineParam Is Nothing Then
            wallGirderBoardLineParam = New Collection '柱边缘梁板线参数
        End If

        ' Unlike wallGirderBoardLineParam, this output is always replaced, even on an early
        ' return, so the caller never gets hole pieces left over from an earlier call.
        colFloorHoleLevelGraphy = New Collection

        ' Returns early only when all six collections are empty. poleWallGirderLineParam is not
        ' checked here, so in that case its lines are not returned.
        If (colCrossFloor Is Nothing OrElse (colCrossFloor.Count = 0)) AndAlso (colCrossRFQGirder Is Nothing OrElse (colCrossRFQGirder.Count = 0)) Then
            If colCrossGirder Is Nothing OrElse (colCrossGirder.Count = 0) Then
                If colCrossStairs Is Nothing OrElse (colCrossStairs.Count = 0) Then
                    '柱错台
                    If colLJYParam Is Nothing OrElse (colLJYParam.Count = 0) Then
                        '柱合并
                        If colPoleParam Is Nothing OrElse (colPoleParam.Count = 0) Then
                            Return OverLayLst
                        End If
                    End If
                End If
            End If
        End If

        ' A pole without an area outline cannot be tested for overlap, so the method stops with an
        ' empty result.
        Dim poleObj As GraphicsBlock = poleinfo.areaObj '柱
        If poleObj Is Nothing Then Return OverLayLst
        ' mdDownHeight and mdUpHeight form the pole's range. Every IsCross test below compares a
        ' candidate's range against it after rounding with CInt.
        Dim mdDownHeight As Double = poleinfo.downHeight '柱下标高
        Dim mdUpHeight As Double = poleinfo.upHeight '柱上标高


        ' One helper serves the whole call: it supplies board hole outlines and extends girder
        ' location lines against the other crossing girders.
        Dim lxAreaClass As New GriderClass()
        Dim sid As String = ""

        If Not colCrossFloor Is Nothing AndAlso colCrossFloor.Count > 0 Then '处理边上有板的情况
            '增加板洞扣减
            For Each itemFloor As Autodesk.Revit.DB.Element In colCrossFloor
                '板符合计算要求
                Dim mdHB0 As Double = BoardClass.GetBoardXS(m_doc, m_app, itemFloor, False)

                '板子底面与墙体交线
                Dim curfacewallBottom As Autodesk.Revit.DB.Face = CalcGeometry3D.GetHostObjectBottomFace(itemFloor)
                ' The bottom and top faces of the board are only read when the board coefficient
                ' is not 1. In that case a vertical probe line is cut through both faces.
                Dim curfacewallTop As Autodesk.Revit.DB.Face = CalcGeometry3D.GetHostObjectTopFace(itemFloor)
                ' A board is processed when xs is 1 within 0.0001, or when its solid intersects
                ' curEle and its own coefficient mdHB0 differs from 1. Example: with xs 0.5 and
                ' mdHB0 1, the board is skipped even if it touches curEle.
                If Math.Abs(xs - 1) <= 0.0001 OrElse
               (IsSolidIntersect(itemFloor, curEle, True) AndAlso Math.Abs(mdHB0 - 1) >= 0.0001) Then

                    '获取构件相交的板子的标高
                    Dim poleheight As Integer = 0 '柱上标高
                    ' The board's own heights are fetched into these two variables and then
                    ' overwritten by the pole range. So unless the face probe below succeeds,
                    ' board pieces carry the pole's up and down heights.
                    Dim poleheight1 As Integer = 0 '柱下标高
                    '获取板子的上标高和下标高
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(m_doc, itemFloor,
                                                                                 poleheight, poleheight1)
                    '柱上标高
                    poleheight = poleinfo.upHeight
                    '柱下标高
                    poleheight1 = poleinfo.downHeight
                    '得到板子的下表面区域，用于计算被遮挡的面积 但没必要计算，只需要取一部分就可以了，先保证打通，算法到底用哪种再讨论
                    Dim mbotObjs As GraphicsBlock = GetBoardBottomAreaObj(itemFloor)
                    ' A board is skipped when it has no bottom area. It is also skipped when its
                    ' area leaves no piece of lineGraphy, and in that case its holes are not
                    ' processed either.
                    If mbotObjs Is Nothing Then Continue For
                    Dim mOverObjArray() As GraphicsBlock = Nothing
                    ' GetOverObj1Graphy fills mOverObjArray with the pieces of lineGraphy found
                    ' over the board's bottom area. Nothing means the board does not reach the
                    ' line.
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, mbotObjs, mOverObjArray)
                    If mOverObjArray Is Nothing Then Continue For
                    ' There are two paths. When the pole outline overlaps the board area, pieces
                    ' can be filtered by the board's uncovered parts. Otherwise each piece goes
                    ' straight to the height step.
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(poleObj, mbotObjs) Then
                        Dim mNotoverObjArray() As GraphicsBlock = Nothing
                        ' Only when board edge overlay is not calculated does mNotoverObjArray
                        ' receive the parts of the board area that the pole does not cover.
                        ' Otherwise it stays Nothing.
                        If Not isCalcBoardEdgeOverlay Then
                            GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, mbotObjs, poleObj, mNotoverObjArray)
                        End If


                        ' When uncovered parts exist and edge overlay is not calculated, a piece
                        ' is kept only if it overlaps at least one uncovered part. A piece lying
                        ' wholly under the pole is skipped. When mNotoverObjArray is Nothing, no
                        ' piece is filtered out.
                        For Each itemGraphy As GraphicsBlock In mOverObjArray


                            '边缘没被遮挡
                            If (Not isCalcBoardEdgeOverlay) AndAlso Not mNotoverObjArray Is Nothing Then

                                '暗梁边扣减
                                Dim flaga1 As Boolean = True
                                For Each mitem As GraphicsBlock In mNotoverObjArray
                                    '判断不在线上重叠
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy(mitem, itemGraphy) Then
                                        flaga1 = False
                                        Exit For
                                    End If
                                Next
                                If flaga1 Then Continue For
                            End If

                            '处理顶面不重的种情况
                            If Math.Abs(mdHB0 - 1) > 0.0001 Then


                                ' For a board whose coefficient is not 1, the heights are measured
                                ' at this piece instead of being taken from the pole.
                                Dim pbegin As New PointDouble, pend As New PointDouble
                                itemGraphy.GetBegEndPoint(pbegin, pend)

                                '取线的一个中点 求边上被板子遮挡的线
                                Dim mx As Double = (pbegin.X + pend.X) / 2 / 304.8
                                ' The piece's midpoint is divided by 304.8 to turn millimetre plan
                                ' coordinates into Revit feet. Example: ends at X 0 and 6096 give
                                ' mx = 3048 / 304.8 = 10.
                                Dim my As Double = (pbegin.Y + pend.Y) / 2 / 304.8

                                '获取墙的上下表面，用于作线
                                Dim myz As Double = curfacewallBottom.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z

                                ' The reference height is the bottom face evaluated at the middle
                                ' of its parameter range. The probe line runs 40 feet above and
                                ' below it, so it crosses both faces whenever they lie within that
                                ' span at the midpoint.
                                Dim top As New Autodesk.Revit.DB.XYZ(mx, my, myz + 40)
                                Dim btm As New Autodesk.Revit.DB.XYZ(mx, my, myz - 40)
                                Dim crossline As Autodesk.Revit.DB.Line = ComponentLib.GeometryClass.CreateLine(top, btm)
                                '查找墙的上下表面与交线的具体交点处的标高，用于输出上下标高
                                Dim __resultBot As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                                Dim __resultTop As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                                ' The heights are replaced only when both faces are hit. The first
                                ' hit of each is converted back to whole millimetres; for example,
                                ' a top hit at Z 10 gives 3048. If either face is missed, the
                                ' previous values remain.
                                curfacewallBottom.Intersect(crossline, __resultBot)
                                curfacewallTop.Intersect(crossline, __resultTop)
                                If __resultBot IsNot Nothing AndAlso __resultBot.Size > 0 AndAlso __resultTop IsNot Nothing AndAlso __resultTop.Size > 0 Then
                                    poleheight1 = CInt(__resultBot.Item(0).XYZPoint.Z * 304.8)
                                    poleheight = CInt(__resultTop.Item(0).XYZPoint.Z * 304.8)
                                End If
                                ' The piece is dropped when IsCross rejects the pole range against
                                ' the measured board range. Boards with coefficient 1 skip this
                                ' test.
                                If Not IsCross(CInt(mdUpHeight), CInt(mdDownHeight), poleheight, poleheight1) Then
                                    Continue For
                                End If
                            End If


                            ' Each accepted board piece yields one OverObjClass with priority 2.
                            ' That sits between the pole-wall lines (1) and the girders (3).
                            Dim LevelOverObj As New OverObjClass

                            LevelOverObj.obj = itemGraphy
                            LevelOverObj.upHeight = poleheight
                            LevelOverObj.downHeight = poleheight1
                            LevelOverObj.id = itemFloor.Id.IntegerValue '扣减的id值

                            LevelOverObj.priority = 2 '级别低
                            OverLayLst.Add(LevelOverObj)


                            ' The same data is stored as a flat group of four: line, up height,
                            ' down height, element id. poleWallGirderLineParam is read back in
                            ' this layout at the end, using Step 4.
                            wallGirderBoardLineParam.Add(itemGraphy)
                            wallGirderBoardLineParam.Add(poleheight)
                            wallGirderBoardLineParam.Add(poleheight1)
                            wallGirderBoardLineParam.Add(itemFloor.Id.IntegerValue)
                        Next
                    Else

                        '如果实体不相交，那么这时候是不是不应该把板区域所在的区域做成打断线
                        For Each itemGraphy As GraphicsBlock In mOverObjArray
                            '处理顶面不重的种情况
                            If Math.Abs(mdHB0 - 1) > 0.0001 Then


                                ' In this branch the pole outline does not overlap the board area,
                                ' so no uncovered-edge filter runs. Only the midpoint probe and
                                ' the IsCross test decide which pieces are kept.
                                Dim pbegin As New PointDouble, pend As New PointDouble
                                itemGraphy.GetBegEndPoint(pbegin, pend)

                                '取线的一个中点 求边上被板子遮挡的线
                                Dim mx As Double = (pbegin.X + pend.X) / 2 / 304.8
                                Dim my As Double = (pbegin.Y + pend.Y) / 2 / 304.8

                                '获取墙的上下表面，用于作线
                                Dim myz As Double = curfacewallBottom.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z

                                Dim top As New Autodesk.Revit.DB.XYZ(mx, my, myz + 40)
                                Dim btm As New Autodesk.Revit.DB.XYZ(mx, my, myz - 40)
                                Dim crossline As Autodesk.Revit.DB.Line = ComponentLib.GeometryClass.CreateLine(top, btm)
                                '查找墙的上下表面与交线的具体交点处的标高，用于输出上下标高
                                Dim __resultBot As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                                Dim __resultTop As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                                curfacewallBottom.Intersect(crossline, __resultBot)
                                curfacewallTop.Intersect(crossline, __resultTop)
                                If __resultBot IsNot Nothing AndAlso __resultBot.Size > 0 AndAlso __resultTop IsNot Nothing AndAlso __resultTop.Size > 0 Then
                                    poleheight1 = CInt(__resultBot.Item(0).XYZPoint.Z * 304.8)
                                    poleheight = CInt(__resultTop.Item(0).XYZPoint.Z * 304.8)
                                End If
                                If Not IsCross(CInt(mdUpHeight), CInt(mdDownHeight), poleheight, poleheight1) Then
                                    Continue For
                                End If
                            End If


                            Dim LevelOverObj As New OverObjClass

                            LevelOverObj.obj = itemGraphy
                            LevelOverObj.upHeight = poleheight
                            LevelOverObj.downHeight = poleheight1
                            LevelOverObj.id = itemFloor.Id.IntegerValue '扣减的id值

                            LevelOverObj.priority = 2 '级别低
                            OverLayLst.Add(LevelOverObj)


                            wallGirderBoardLineParam.Add(itemGraphy)
                            wallGirderBoardLineParam.Add(poleheight)
                            wallGirderBoardLineParam.Add(poleheight1)
                            wallGirderBoardLineParam.Add(itemFloor.Id.IntegerValue)
                        Next
                    End If

                    '扣减板洞
                    Dim mcolLineInfo As Collection = lxAreaClass.GetHoleObj(PubModule.m_doc, PubModule.m_app, itemFloor)
                    ' GetHoleObj returns the board's hole outlines. Each outline is cut against
                    ' lineGraphy the same way as the board, reusing and overwriting mOverObjArray.
                    If mcolLineInfo IsNot Nothing AndAlso mcolLineInfo.Count > 0 Then
                        For Each itemHoleGraph As GraphicsBlock In mcolLineInfo
                            GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, itemHoleGraph, mOverObjArray)
                            ' Hole pieces are taken only when the pole outline overlaps the hole.
                            ' Unlike the board area, holes have no path for the non-overlapping
                            ' case.
                            If mOverObjArray IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(poleObj, itemHoleGraph) Then
                                '增加到返回集合中
                                For Each itemGraphy As GraphicsBlock In mOverObjArray
                                    ' Pieces lying on the hole outline path are left out. The
                                    ' others go to colFloorHoleLevelGraphy instead of the returned
                                    ' collection, but they are still appended to
                                    ' wallGirderBoardLineParam.
                                    If (Not GraphicsMathLib.OverlayClass.IsOnObjPath(itemHoleGraph, itemGraphy)) Then
                                        Dim LevelOverObj As New OverObjClass
                                        LevelOverObj.obj = itemGraphy
                                        ' The heights are whatever poleheight and poleheight1 hold
                                        ' after the board's edge loop: either the pole range or
                                        ' the result of the last successful probe.
                                        LevelOverObj.upHeight = poleheight
                                        LevelOverObj.downHeight = poleheight1
                                        LevelOverObj.id = itemFloor.Id.IntegerValue
                                        LevelOverObj.priority = 2 '级别低
                                        colFloorHoleLevelGraphy.Add(LevelOverObj)
                                        wallGirderBoardLineParam.Add(itemGraphy)
                                        wallGirderBoardLineParam.Add(poleheight)
                                        wallGirderBoardLineParam.Add(poleheight1)
                                        wallGirderBoardLineParam.Add(itemFloor.Id.IntegerValue)
                                    End If
                                Next
                            End If
                        Next
                    End If

                End If
            Next
        End If


        ' Revit girders come next, each checked by coefficient, size and height band before its
        ' plan area is built.
        If Not colCrossGirder Is Nothing AndAlso colCrossGirder.Count > 0 Then
            '处理边上有梁的情况
            '增加梁边缘线处理
            For Each itemGirder As Autodesk.Revit.DB.Element In colCrossGirder
                '梁符合计梁要求
                Dim mdXS As Double = 1
                '构件交线
                Dim curfacewallBottom As Autodesk.Revit.DB.Face = CalcGeometry3D.GetBottomFace(itemGirder, True)

                ' Either face may be Nothing. The probe below is attempted only when both faces
                ' were found.
                Dim curfacewallTop As Autodesk.Revit.DB.Face = CalcGeometry3D.GetTopFace(itemGirder, True)
                ' mdXS stays 1 unless the girder's location is a curve, in which case GetGirderXS
                ' computes it from the location graphic.
                If TypeOf itemGirder.Location Is LocationCurve Then
                    Dim itemBeamCurve = Graphics2D.GetLocationGraphy(m_doc, m_app, itemGirder)
                    mdXS = GriderClass.GetGirderXS(itemBeamCurve, itemGirder)
                End If
                ' A girder is processed when xs is 1 within 0.0001 or when the girder's own
                ' coefficient differs from 1.
                If Math.Abs(xs - 1) <= 0.0001 OrElse Math.Abs(mdXS - 1) >= 0.0001 Then

                    '判断梁的尺寸符合要求不 
                    Dim mBeamHeight As Double = 0
                    Dim mBeamWidth As Double = 0
                    ' Size filter: the product of the two dimensions returned must exceed
                    ' mbGirderCondition. Example: 300 × 600 = 180000 passes a condition of 100000,
                    ' while 200 × 400 = 80000 does not.
                    ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, itemGirder, mBeamWidth, mBeamHeight, Nothing)
                    If mBeamWidth * mBeamHeight > mbGirderCondition Then

                        Dim poleheight1 As Integer = 0 '构件下标高
                        Dim poleheight As Integer = 0 '构件上标高
                        ' With coefficient 1 the heights come from GetQFAbsoluteUDHeight.
                        ' Otherwise they are derived from the girder's bounding box.
                        If Math.Abs(mdXS - 1) < 0.0001 Then
                            ElevationLib.MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, itemGirder, poleheight, poleheight1)
                        Else

                            Dim mdGriderHeight As Double = 0
                            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, itemGirder, mdGriderHeight, 0, Nothing)
                            '获取梁的顶标高
                            Dim mbbox As Autodesk.Revit.DB.BoundingBoxXYZ = itemGirder.BoundingBox(m_doc.GetElement(itemGirder.OwnerViewId))
                            Dim mdUp, mdDown As Double
                            ' The box extremes are taken relative to the girder's owner view, in
                            ' feet, and scaled to millimetres.
                            mdUp = mbbox.Max.Z * 304.8
                            mdDown = mbbox.Min.Z * 304.8 '底

                            ' A zero value uses the full box. Otherwise the heights form a band of
                            ' mdGriderHeight centred on the box's mid height, and assigning to the
                            ' Integer variables rounds the result. Example: a box from 2800 to
                            ' 3600 with 600 gives up (3600 + 2800 + 600) / 2 = 3500 and down 2900.
                            If mdGriderHeight = 0 Then
                                poleheight = mdUp
                                poleheight1 = mdDown
                            Else
                                poleheight = (mdUp + mdDown + mdGriderHeight) / 2
                                poleheight1 = (mdUp + mdDown - mdGriderHeight) / 2
                            End If
                        End If

                        ' A plan outline is built only for girders whose height band IsCross
                        ' accepts against the pole range.
                        If IsCross(CInt(poleheight), CInt(poleheight1), CInt(mdUpHeight), CInt(mdDownHeight)) Then
                            Dim beamGraphy As GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, itemGirder)
                            '扩展梁
                            beamGraphy = lxAreaClass.GetExtendGirderLocation(beamGraphy, itemGirder, colCrossGirder)
                            ' The girder's line graphic has first been extended by
                            ' GetExtendGirderLocation with reference to the other girders in
                            ' colCrossGirder. If that call returns Nothing, the girder is skipped.
                            If beamGraphy IsNot Nothing Then
                                Dim xxx As Integer = 0
                                ' GetGriderHeight fills xxx through its fourth argument. Half of
                                ' that value goes to GetAreaObj together with the line to build
                                ' the girder's plan area; for example, 300 passes 150. A Nothing
                                ' area skips the girder.
                                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, itemGirder, 0, xxx, m_app)
                                Dim abegObjs As GraphicsBlock = GetAreaObj(beamGraphy, xxx / 2)
                                If abegObjs Is Nothing Then Continue For
                                Dim mOverObjArray() As GraphicsBlock = Nothing
                                ' This is the same cut as for boards: the pieces of lineGraphy
                                ' over the girder area. No pieces means the next girder is tried.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, abegObjs, mOverObjArray)
                                If mOverObjArray Is Nothing Then Continue For
                                If GraphicsMathLib.OverlayClass.IsOverGraphy1(poleObj, abegObjs) Then
                                    For Each itemGraphy As GraphicsBlock In mOverObjArray

                                        '计算边缘没被遮挡

                                        If (Not isCalcGirderEdgeOverlay) Then
                                            '有重叠部分
                                            If poleinfo.areaType = "角柱" Then
                                                '得到角柱的所有边缘集合进行判断
                                                '角柱
                                                Dim mvalueArray1() As GraphicsBlock = Nothing
                                                ' Edge filter when girder edge overlay is not
                                                ' calculated, for a pole whose areaType is "角柱". A
                                                ' piece is kept only if it lies on an edge that
                                                ' GetOverGraphy finds between the pole and the
                                                ' girder area, and also on the girder area path.
                                                ' With no such edges, every piece of this girder is
                                                ' skipped.
                                                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, poleObj, abegObjs, mvalueArray1)
                                                '角柱没有重叠
                                                If mvalueArray1 Is Nothing OrElse mvalueArray1.Length = 0 Then Continue For
                                                '得到重叠的边
                                                Dim flagrret As Boolean = False
                                                For Each litem As GraphicsBlock In mvalueArray1
                                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(litem, itemGraphy) Then
                                                        flagrret = True
                                                        Exit For
                                                    End If
                                                Next
                                                '不是角柱上的梁时候不是角柱被扣减的面 则继续
                                                If Not flagrret OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(abegObjs, itemGraphy) Then Continue For
                                            Else
                                                ' For any other pole the rule is reversed: pieces on
                                                ' the girder area path are skipped and the rest are
                                                ' kept.
                                                If GraphicsMathLib.OverlayClass.IsOnObjPath(abegObjs, itemGraphy) Then
                                                    Continue For
                                                End If
                                            End If
                                        End If


                                        '如果上表面下表面不为空 ，这里说明处心征文的面在走向上是交叉的，则要看处理位置
                                        If curfacewallBottom IsNot Nothing AndAlso curfacewallTop IsNot Nothing Then

                                            '处理顶面不重的种情况
                                            '取线的一个中点 求边上被板子遮挡的线
                                            Dim pbegin As New PointDouble, pend As New PointDouble
                                            ' Heights are refined only when both girder faces
                                            ' exist. Otherwise the property or bounding-box
                                            ' heights stand, and no IsCross test is made for the
                                            ' piece.
                                            itemGraphy.GetBegEndPoint(pbegin, pend)

                                            Dim mx As Double = (pbegin.X + pend.X) / 2 / 304.8
                                            Dim my As Double = (pbegin.Y + pend.Y) / 2 / 304.8

                                            '获取梁的上下表面，用于作线
                                            Dim myz As Double = curfacewallBottom.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z

                                            ' This is the same probe as for boards: 40 feet either
                                            ' side of the bottom face's mid-parameter point, at
                                            ' the piece midpoint, with each hit converted back to
                                            ' millimetres.
                                            Dim top As New Autodesk.Revit.DB.XYZ(mx, my, myz + 40)
                                            Dim btm As New Autodesk.Revit.DB.XYZ(mx, my, myz - 40)
                                            Dim crossline As Autodesk.Revit.DB.Line = ComponentLib.GeometryClass.CreateLine(top, btm)
                                            '查找梁的上下表面与交线的具体交点处的标高，用于输出上下标高
                                            Dim __resultBot As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                                            Dim __resultTop As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                                            curfacewallBottom.Intersect(crossline, __resultBot)
                                            curfacewallTop.Intersect(crossline, __resultTop)
                                            If __resultBot IsNot Nothing AndAlso __resultBot.Size > 0 AndAlso __resultTop IsNot Nothing AndAlso __resultTop.Size > 0 Then
                                                poleheight1 = CInt(__resultBot.Item(0).XYZPoint.Z * 304.8)
                                                poleheight = CInt(__resultTop.Item(0).XYZPoint.Z * 304.8)
                                            End If

                                            '处理顶面不重的种情况

                                            If Not IsCross(CInt(mdUpHeight), CInt(mdDownHeight), poleheight, poleheight1) Then
                                                ' After a probe, the piece is dropped when IsCross
                                                ' rejects the pole range against the girder's
                                                ' measured range.
                                                Continue For
                                            End If
                                        End If
                                        ' Revit girder pieces get priority 3 and the girder's own
                                        ' id.
                                        Dim LevelOverObj As New OverObjClass

                                        LevelOverObj.obj = itemGraphy
                                        LevelOverObj.upHeight = poleheight
                                        LevelOverObj.downHeight = poleheight1
                                        LevelOverObj.id = itemGirder.Id.IntegerValue '扣减的id值

                                        LevelOverObj.priority = 3 '级别低

                                        OverLayLst.Add(LevelOverObj)


                                        wallGirderBoardLineParam.Add(itemGraphy)
                                        wallGirderBoardLineParam.Add(poleheight)
                                        wallGirderBoardLineParam.Add(poleheight1)
                                        wallGirderBoardLineParam.Add(itemGirder.Id.IntegerValue)
                                    Next
                                Else
                                    ' When the pole outline does not overlap the girder area, no
                                    ' edge filter applies. Only the optional probe and height test
                                    ' run before recording.
                                    For Each itemGraphy As GraphicsBlock In mOverObjArray
                                        If curfacewallBottom IsNot Nothing AndAlso curfacewallTop IsNot Nothing Then

                                            '处理顶面不重的种情况
                                            '取线的一个中点 求边上被板子遮挡的线
                                            Dim pbegin As New PointDouble, pend As New PointDouble
                                            itemGraphy.GetBegEndPoint(pbegin, pend)

                                            Dim mx As Double = (pbegin.X + pend.X) / 2 / 304.8
                                            Dim my As Double = (pbegin.Y + pend.Y) / 2 / 304.8

                                            '获取梁的上下表面，用于作线
                                            Dim myz As Double = curfacewallBottom.Evaluate(New Autodesk.Revit.DB.UV(0.5, 0.5)).Z

                                            Dim top As New Autodesk.Revit.DB.XYZ(mx, my, myz + 40)
                                            Dim btm As New Autodesk.Revit.DB.XYZ(mx, my, myz - 40)
                                            Dim crossline As Autodesk.Revit.DB.Line = ComponentLib.GeometryClass.CreateLine(top, btm)
                                            '查找梁的上下表面与交线的具体交点处的标高，用于输出上下标高
                                            Dim __resultBot As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                                            Dim __resultTop As Autodesk.Revit.DB.IntersectionResultArray = Nothing
                                            curfacewallBottom.Intersect(crossline, __resultBot)
                                            curfacewallTop.Intersect(crossline, __resultTop)
                                            If __resultBot IsNot Nothing AndAlso __resultBot.Size > 0 AndAlso __resultTop IsNot Nothing AndAlso __resultTop.Size > 0 Then
                                                poleheight1 = CInt(__resultBot.Item(0).XYZPoint.Z * 304.8)
                                                poleheight = CInt(__resultTop.Item(0).XYZPoint.Z * 304.8)
                                            End If

                                            '处理顶面不重的种情况

                                            If Not IsCross(CInt(mdUpHeight), CInt(mdDownHeight), poleheight, poleheight1) Then
                                                Continue For
                                            End If
                                        End If
                                        Dim LevelOverObj As New OverObjClass

                                        LevelOverObj.obj = itemGraphy
                                        LevelOverObj.upHeight = poleheight
                                        LevelOverObj.downHeight = poleheight1
                                        LevelOverObj.id = itemGirder.Id.IntegerValue '扣减的id值

                                        LevelOverObj.priority = 3 '级别低
                                        OverLayLst.Add(LevelOverObj)


                                        wallGirderBoardLineParam.Add(itemGraphy)
                                        wallGirderBoardLineParam.Add(poleheight)
                                        wallGirderBoardLineParam.Add(poleheight1)
                                        wallGirderBoardLineParam.Add(itemGirder.Id.IntegerValue)
                                    Next
                                End If
                            End If

                        End If


                    End If


                End If
            Next
        End If

        ' Prebuilt girder records (GirderCalcInfo) carry their own sizes, heights and area, so no
        ' Revit geometry is read for them.
        If Not colCrossRFQGirder Is Nothing AndAlso colCrossRFQGirder.Count > 0 Then
            '处理边上有梁的情况
            '增加梁边缘线处理
            For Each itemGirder As GirderCalcInfo In colCrossRFQGirder
                '梁符合计梁要求
                Dim mdXS As Double = 1

                ' mdXS is fixed at 1 here, so this test passes only when xs is 1 within 0.0001.
                If Math.Abs(xs - 1) <= 0.0001 OrElse Math.Abs(mdXS - 1) >= 0.0001 Then

                    '判断梁的尺寸符合要求不 
                    Dim mdHeight As Double = itemGirder.height
                    Dim mdWidth As Double = itemGirder.width
                    ' Same size filter as for Revit girders, using width × height from the record.
                    If mdWidth * mdHeight > mbGirderCondition Then

                        '下上标高
                        Dim pb As Integer = CInt(itemGirder.upHeight)
                        Dim pb1 As Integer = CInt(itemGirder.downHeight)
                        ' The record's heights are rounded with CInt, and the record is dropped
                        ' when IsCross rejects its range against the pole range.
                        If IsCross(pb, pb1, CInt(mdUpHeight), CInt(mdDownHeight)) Then


                            ' A record must have lineObj set, but the overlap is computed from its
                            ' areaObj. A record with no area is skipped.
                            If itemGirder.lineObj IsNot Nothing Then

                                '梁宽取整
                                Dim gw As Integer = CInt(itemGirder.width)


                                Dim abegObjs As GraphicsBlock = itemGirder.areaObj

                                If abegObjs IsNot Nothing Then '让梁区域与含间距距离的整个梁区域
                                    Dim mOverObjArray() As GraphicsBlock = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, abegObjs, mOverObjArray)
                                    If mOverObjArray Is Nothing Then Continue For
                                    ' Edge filtering follows the Revit girder branch, including
                                    ' the "角柱" case. There is no face probe, so the record's
                                    ' rounded heights are used as they are.
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(poleObj, abegObjs) Then
                                        For Each itemGraphy As GraphicsBlock In mOverObjArray
                                            '计算边缘没被遮挡

                                            If (Not isCalcGirderEdgeOverlay) Then
                                                '有重叠部分
                                                If poleinfo.areaType = "角柱" Then
                                                    '得到角柱的所有边缘集合进行判断
                                                    '角柱
                                                    Dim mvalueArray1() As GraphicsBlock = Nothing
                                                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, poleObj, abegObjs, mvalueArray1)
                                                    '角柱没有重叠
                                                    If mvalueArray1 Is Nothing OrElse mvalueArray1.Length = 0 Then Continue For
                                                    '得到重叠的边
                                                    Dim flagrret As Boolean = False
                                                    For Each litem As GraphicsBlock In mvalueArray1
                                                        If GraphicsMathLib.OverlayClass.IsOnObjPath(litem, itemGraphy) Then
                                                            flagrret = True
                                                            Exit For
                                                        End If
                                                    Next
                                                    '不是角柱上的梁时候不是角柱被扣减的面 则继续
                                                    If Not flagrret OrElse Not GraphicsMathLib.OverlayClass.IsOnObjPath(abegObjs, itemGraphy) Then Continue For
                                                Else
                                                    If GraphicsMathLib.OverlayClass.IsOnObjPath(abegObjs, itemGraphy) Then
                                                        Continue For
                                                    End If
                                                End If
                                            End If

                                            Dim LevelOverObj As New OverObjClass

                                            LevelOverObj.obj = itemGraphy
                                            LevelOverObj.upHeight = pb
                                            LevelOverObj.downHeight = pb1
                                            ' Entries from records carry curEle's id and priority
                                            ' 3.
                                            LevelOverObj.id = curEle.Id.IntegerValue '扣减的id值

                                            LevelOverObj.priority = 3 '级别低

                                            OverLayLst.Add(LevelOverObj)


                                            wallGirderBoardLineParam.Add(itemGraphy)
                                            wallGirderBoardLineParam.Add(pb)
                                            wallGirderBoardLineParam.Add(pb1)
                                            wallGirderBoardLineParam.Add(curEle.Id.IntegerValue)
                                        Next
                                    Else
                                        ' When the pole outline does not overlap the record's
                                        ' area, every piece is recorded without filtering.
                                        For Each itemGraphy As GraphicsBlock In mOverObjArray
                                            Dim LevelOverObj As New OverObjClass

                                            LevelOverObj.obj = itemGraphy
                                            LevelOverObj.upHeight = pb
                                            LevelOverObj.downHeight = pb1
                                            LevelOverObj.id = curEle.Id.IntegerValue '扣减的id值

                                            LevelOverObj.priority = 3 '级别低

                                            OverLayLst.Add(LevelOverObj)


                                            wallGirderBoardLineParam.Add(itemGraphy)
                                            wallGirderBoardLineParam.Add(pb)
                                            wallGirderBoardLineParam.Add(pb1)
                                            wallGirderBoardLineParam.Add(curEle.Id.IntegerValue)
                                        Next
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If

        ' Stair landings: heights are built from the parent stairs' bounding box and two built-in
        ' parameters read by numeric id, all converted from feet to millimetres.
        If Not colCrossStairs Is Nothing AndAlso colCrossStairs.Count <> 0 Then

            '处理边上有楼梯的情况
            For Each itemStair As StairsLanding In colCrossStairs

                '先判断是否与楼梯有交线
                Dim mbox As BoundingBoxXYZ = itemStair.GetStairs.BoundingBox(m_doc.GetElement(itemStair.GetStairs.OwnerViewId))
                Dim mdHt As Double = itemStair.Parameter(CType(-1151507, BuiltInParameter)).AsDouble * 304.8
                Dim mdAbsolute As Double = itemStair.Parameter(CType(-1151501, BuiltInParameter)).AsDouble * 304.8
                ' Example: a box bottom of 10 feet gives 3048, and a parameter value of 1200 added
                ' to it gives an up height of 4248. A height value of 300 then gives a down height
                ' of 3948.
                Dim mUpHeight As Double = mbox.Min.Z * 304.8 + mdAbsolute  ''梯段的上标高
                Dim mDownHeight As Double = mUpHeight - mdHt
                ' A landing is skipped when IsCross rejects its range against the pole range, or
                ' when it has no area graphic.
                If IsCross(CInt(mUpHeight), CInt(mDownHeight), CInt(mdUpHeight), CInt(mdDownHeight)) Then
                    Dim abegObjs As GraphicsBlock = StairClass.GetStairsLandingAreaGraphy(m_doc, m_app, itemStair)
                    If abegObjs IsNot Nothing Then
                        Dim mOverObjArray() As GraphicsBlock = Nothing

                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, abegObjs, mOverObjArray)
                        If mOverObjArray IsNot Nothing Then
                            '处理底面不重的情况

                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(poleObj, abegObjs) Then
                                ' Both branches record every piece with priority 4. The
                                ' OverObjClass gets the rounded heights, while the flat collection
                                ' receives the unrounded Double values.
                                For Each itemGraphy As GraphicsBlock In mOverObjArray

                                    Dim LevelOverObj As New OverObjClass
                                    LevelOverObj.obj = itemGraphy
                                    LevelOverObj.upHeight = CInt(mUpHeight)
                                    LevelOverObj.downHeight = CInt(mDownHeight)
                                    LevelOverObj.id = itemStair.Id.IntegerValue
                                    LevelOverObj.priority = 4
                                    OverLayLst.Add(LevelOverObj)
                                    wallGirderBoardLineParam.Add(itemGraphy)
                                    wallGirderBoardLineParam.Add(mUpHeight)
                                    wallGirderBoardLineParam.Add(mDownHeight)
                                    wallGirderBoardLineParam.Add(itemStair.Id.IntegerValue)
                                Next
                            Else
                                For Each itemGraphy As GraphicsBlock In mOverObjArray

                                    Dim LevelOverObj As New OverObjClass
                                    LevelOverObj.obj = itemGraphy
                                    LevelOverObj.upHeight = CInt(mUpHeight)
                                    LevelOverObj.downHeight = CInt(mDownHeight)
                                    LevelOverObj.id = itemStair.Id.IntegerValue
                                    LevelOverObj.priority = 4
                                    OverLayLst.Add(LevelOverObj)
                                    wallGirderBoardLineParam.Add(itemGraphy)
                                    wallGirderBoardLineParam.Add(mUpHeight)
                                    wallGirderBoardLineParam.Add(mDownHeight)
                                    wallGirderBoardLineParam.Add(itemStair.Id.IntegerValue)
                                Next
                            End If

                        End If
                    End If
                End If
            Next
        End If

        ' Other poles at this level, each a LevelAreaGraphy with its own heights, area and
        ' element. A missing or empty collection adds nothing.
        If colPoleParam Is Nothing OrElse (colPoleParam.Count = 0) Then

        Else
            For Each itemLevelAreaGraphy As LevelAreaGraphy In colPoleParam
                If IsCross(CInt(mdUpHeight), CInt(mdDownHeight), CInt(itemLevelAreaGraphy.upheight), _
                    CInt(itemLevelAreaGraphy.downheight)) Then

                    Dim value() As GraphicsBlock = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, itemLevelAreaGraphy.areaGraphy,
                                                    value)
                    ' value.Length is used as the condition. Any nonzero length counts as True, so
                    ' an empty array adds nothing.
                    If value IsNot Nothing AndAlso value.Length Then
                        If GraphicsMathLib.OverlayClass.IsOverGraphy1(poleObj, itemLevelAreaGraphy.areaGraphy) Then
                            ' When the two poles overlap, a piece is deducted only if curEle's id
                            ' is larger than the other pole's id. Example: curEle 500 keeps pieces
                            ' from pole 480 but not from pole 520, so only one of two overlapping
                            ' poles deducts the shared line.
                            For Each itemline As GraphicsBlock In value
                                '如果更大的id值 这重叠时候的边不算被扣减的柱类型
                                If curEle.Id.IntegerValue <= itemLevelAreaGraphy.elem.Id.IntegerValue Then Continue For
                                '处理柱与柱相交的地方
                                If GraphicsMathLib.OverlayClass.IsOnObjPath(itemLevelAreaGraphy.areaGraphy, itemline) Then
                                    Continue For
                                End If


                                ' No priority is assigned to pole entries, so OverObjClass keeps
                                ' its own initial value.
                                Dim LevelOverObj As New OverObjClass

                                LevelOverObj.obj = itemline
                                LevelOverObj.upHeight = CInt(itemLevelAreaGraphy.upheight)
                                LevelOverObj.downHeight = CInt(itemLevelAreaGraphy.downheight)
                                LevelOverObj.id = itemLevelAreaGraphy.elem.Id.IntegerValue '扣减的id值
                                OverLayLst.Add(LevelOverObj)
                                wallGirderBoardLineParam.Add(itemline)
                                wallGirderBoardLineParam.Add(itemLevelAreaGraphy.upheight)
                                wallGirderBoardLineParam.Add(itemLevelAreaGraphy.downheight)
                                wallGirderBoardLineParam.Add(itemLevelAreaGraphy.elem.Id.IntegerValue)
                            Next
                        Else
                            '如果没有都扣减
                            For Each itemline As GraphicsBlock In value


                                ' When the two poles do not overlap, every piece is deducted,
                                ' whatever the ids.
                                Dim LevelOverObj As New OverObjClass

                                LevelOverObj.obj = itemline
                                LevelOverObj.upHeight = CInt(itemLevelAreaGraphy.upheight)
                                LevelOverObj.downHeight = CInt(itemLevelAreaGraphy.downheight)
                                LevelOverObj.id = itemLevelAreaGraphy.elem.Id.IntegerValue '扣减的id值
                                OverLayLst.Add(LevelOverObj)
                                wallGirderBoardLineParam.Add(itemline)
                                wallGirderBoardLineParam.Add(itemLevelAreaGraphy.upheight)
                                wallGirderBoardLineParam.Add(itemLevelAreaGraphy.downheight)
                                wallGirderBoardLineParam.Add(itemLevelAreaGraphy.elem.Id.IntegerValue)
                            Next
                        End If
                    End If
                End If
            Next
        End If

        If colLJYParam Is Nothing OrElse (colLJYParam.Count = 0) Then

        Else
            For Each itemLevelAreaGraphy As LevelLineGraphy In colLJYParam

                ' Platform lines: only the part of each line that GetCrossPartObj finds crossing
                ' lineGraphy is taken, with no height test. Nothing means there is no crossing.
                Dim maa As GraphicsBlock = GraphicsMathLib.LayerObjectClass.GetCrossPartObj(itemLevelAreaGraphy.lineGraphy, lineGraphy)
                If maa IsNot Nothing Then
                    Dim LevelOverObj As New OverObjClass

                    LevelOverObj.obj = maa
                    LevelOverObj.upHeight = CInt(itemLevelAreaGraphy.upheight)
                    LevelOverObj.downHeight = CInt(itemLevelAreaGraphy.downheight)
                    LevelOverObj.id = itemLevelAreaGraphy.elem.Id.IntegerValue '扣减的id值
                    '如果更大的id值 优先级别高
                    LevelOverObj.priority = 5
                    OverLayLst.Add(LevelOverObj)
                    wallGirderBoardLineParam.Add(maa)
                    wallGirderBoardLineParam.Add(itemLevelAreaGraphy.upheight)
                    wallGirderBoardLineParam.Add(itemLevelAreaGraphy.downheight)
                    wallGirderBoardLineParam.Add(itemLevelAreaGraphy.elem.Id.IntegerValue)
                End If
            Next
        End If

        ' If no source added anything and the caller passed no groups, the method ends here. The
        ' pole-wall lines are therefore added only on top of other findings.
        If wallGirderBoardLineParam Is Nothing OrElse wallGirderBoardLineParam.Count = 0 Then Return OverLayLst

        If Not poleWallGirderLineParam Is Nothing AndAlso poleWallGirderLineParam.Count > 0 Then
            ' poleWallGirderLineParam is read as flat groups of four, starting at index 1 of the
            ' one-based Collection; a count of 8 gives i = 1 and 5. Groups with a Nothing line, a
            ' DBNull id or an id of 0 are skipped. The count must be a multiple of four, or i + 3
            ' runs past the end.
            For i As Integer = 1 To poleWallGirderLineParam.Count Step 4
                If poleWallGirderLineParam(i) IsNot Nothing Then
                    If Not IsDBNull(poleWallGirderLineParam(i + 3)) Then
                        If poleWallGirderLineParam(i + 3) <> 0 Then
                            Dim LevelOverObj As New OverObjClass
                            LevelOverObj.obj = poleWallGirderLineParam(i)
                            LevelOverObj.upHeight = poleWallGirderLineParam(i + 1)
                            LevelOverObj.downHeight = poleWallGirderLineParam(i + 2)
                            LevelOverObj.id = poleWallGirderLineParam(i + 3)
                            ' Priority 1 is the lowest number used here. These groups are also
                            ' copied unchanged into wallGirderBoardLineParam.
                            LevelOverObj.priority = 1 '优先级
                            OverLayLst.Add(LevelOverObj)
                            wallGirderBoardLineParam.Add(poleWallGirderLineParam(i))
                            wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 1))
                            wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 2))
                            wallGirderBoardLineParam.Add(poleWallGirderLineParam(i + 3))
                        End If
                    End If
                End If
            Next
        End If

        ' Entries are in source order: boards, girders, records, stairs, poles, platform lines,
        ' then pole-wall lines. Board-hole pieces appear only in colFloorHoleLevelGraphy.
        Return OverLayLst

    End Function

End Class
