' Builds the list of level-line segments for one wall line by clipping lineGraphy against
' everything that crosses the wall. That includes floors and other boards, stair landings,
' split-wall pieces, walls with height changes, spanning lines, parallel girders and virtual
' girder sections. Each kept piece becomes an OverObjClass carrying its own top and bottom height
' in millimetres, the id of the source element and a priority that marks its source. Segments that
' fall inside board openings are returned separately through the ByRef colFloorHoleLevelGraphy.
' GirderCalcInfo supplies the wall's height band and plan area used for the crossing tests.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports CadLib
Imports GraphicsMathLib
Imports CptLib

Partial Public Class CivilAirDefenseWallClass
    Inherits BaseGraphy
    ''' <summary>
    ''' lineGraphy is in millimetres, and xs is a factor compared with 1. colFloorHoleLevelGraphy is
    ''' replaced by a new collection on every call that gets past the empty-input check.
    ''' </summary>
    Private Function GetLevelLineGraphy(girderinfo As GirderCalcInfo, isSpecial As Boolean, xs As Double, lineGraphy As GraphicsBlock, colParallelGirderParam As Collection, poleWallGirderAreaParam As Collection, colCrossFloor As Collection, colCrossStairs As Collection, colTYTGParam As Collection, colYXParam As Collection, colLJYParam As Collection, ByVal colCrossYP As Collection, ByRef colFloorHoleLevelGraphy As Collection, isLL As Boolean) As Collection
        Dim col As New Collection
        ' All sources are checked; when every one is empty the result is empty unless
        ' isSpecial is True.
        If isSpecial = False AndAlso (colCrossFloor Is Nothing OrElse colCrossFloor.Count = 0) AndAlso (colCrossStairs Is Nothing OrElse colCrossStairs.Count = 0) AndAlso (colTYTGParam Is Nothing OrElse colTYTGParam.Count = 0) AndAlso (colYXParam Is Nothing OrElse colYXParam.Count = 0) AndAlso (colParallelGirderParam Is Nothing OrElse colParallelGirderParam.Count = 0) AndAlso (colLJYParam Is Nothing OrElse colLJYParam.Count = 0) AndAlso (colCrossYP Is Nothing OrElse colCrossYP.Count = 0) AndAlso (poleWallGirderAreaParam Is Nothing OrElse poleWallGirderAreaParam.Count = 0) Then
            Return col
        End If

        ' The collection is reset only here, so an early return leaves the caller's collection as
        ' it was. Hole segments from earlier calls never carry over into this result.
        colFloorHoleLevelGraphy = New Collection

        ' upHeight and downHeight are the wall's vertical band, and areaObj is its plan outline.
        ' Each source below is tested against these.
        Dim upHeight As Double = girderinfo.upHeight
        Dim downHeight As Double = girderinfo.downHeight
        Dim areaObj As GraphicsBlock = girderinfo.areaObj

        '穿越楼板,需要计算上下标高,因为扣减后的洞墙需要分上下标高进行表达
        If colCrossFloor IsNot Nothing AndAlso colCrossFloor.Count > 0 Then
            Dim boardELe As Element
            Dim ply As Double
            For Each boardELe In colCrossFloor
                ' Family instances keep a ply of 1. Other boards get their factor from
                ' BoardClass.GetBoardXS.
                ply = 1
                If Not TypeOf boardELe Is FamilyInstance Then ply = BoardClass.GetBoardXS(boardELe.Document, PubModule.m_app, boardELe, False)

                ' When xs is not 1, boards whose ply is 1 are skipped. As a result, family
                ' instances are always skipped in that case.
                If Math.Abs(xs - 1) > 0.0001 AndAlso Math.Abs(ply - 1) < 0.0001 Then Continue For

                Dim boardUpHeight As Integer = 0
                Dim boardDownHeight As Integer = 0

                ' A ply of 1 takes the stored absolute heights. Any other ply works out the
                ' board's band from its actual bottom face, evaluated under this wall line.
                If Math.Abs(ply - 1) < 0.0001 Then
                    ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, boardELe, boardUpHeight, boardDownHeight)
                Else
                    ' Boards whose solid does not intersect curEle are dropped before any face
                    ' work.
                    If Intersect.IsSolidIntersect(curEle, boardELe) = False Then Continue For
                    Dim boardBottomFace As PlanarFace = Nothing
                    ' Floors, ceilings, footprint roofs and extrusion roofs give their bottom face
                    ' directly. Other types get it through the ByRef last argument of
                    ' GetBottomCurveArray, and a Nothing result skips the board.
                    If TypeOf boardELe Is Floor OrElse TypeOf boardELe Is Ceiling OrElse TypeOf boardELe Is FootPrintRoof OrElse TypeOf boardELe Is ExtrusionRoof Then
                        boardBottomFace = CalcGeometry3D.GetHostObjectBottomFace(boardELe)
                    Else
                        CalcGeometry3D.GetBottomCurveArray(boardELe.Document, PubModule.m_app, boardELe, False, boardBottomFace)
                    End If
                    If boardBottomFace Is Nothing Then Continue For

                    Dim lineBegP As PointDouble = Nothing
                    Dim lineEndp As PointDouble = Nothing

                    lineGraphy.GetBegEndPoint(lineBegP, lineEndp)
                    Dim boardPly As Double = ElevationLib.MemoryProperDataClass.GetBoardPlyByType(PubModule.m_doc, boardELe)

                    ' The midpoint of the wall line is divided by 304.8 to turn millimetres into
                    ' feet, the unit of the face's origin.
                    Dim x As Double = (lineBegP.X + lineEndp.X) / 2 / 304.8
                    Dim y As Double = (lineBegP.Y + lineEndp.Y) / 2 / 304.8

                    ' Solves the bottom face's plane for Z at (x, y) and converts feet to
                    ' millimetres. For example, an origin Z of 10 ft, a normal of (0.6, 0, 0.8)
                    ' and x − origin.X = 1 give 10 − 0.75 = 9.25 ft, which is 2819.4 mm. Assigning
                    ' to an Integer rounds this to 2819.
                    boardDownHeight = (boardBottomFace.Origin.Z - (boardBottomFace.FaceNormal.X * (x - boardBottomFace.Origin.X) + boardBottomFace.FaceNormal.Y * (y - boardBottomFace.Origin.Y)) / boardBottomFace.FaceNormal.Z) * 304.8
                    ' The top is the bottom plus the type thickness scaled by ply. For example,
                    ' 2819 + 120 × 1.5 gives 2999.
                    boardUpHeight = boardDownHeight + boardPly * ply
                End If

                ' Boards whose height band IsCross does not accept against the wall's band are
                ' ignored.
                If BaseGraphy.IsCross(upHeight, downHeight, boardUpHeight, boardDownHeight, 0) = False Then Continue For
                Dim boardAreaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(boardELe)
                If boardAreaObj Is Nothing Then Continue For
                Dim intersectLineAry As GraphicsBlock() = Nothing
                ' intersectLineAry receives the pieces of lineGraphy that lie over the board's
                ' bottom outline. Nothing means the line does not reach the board.
                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, boardAreaObj, intersectLineAry)

                If intersectLineAry Is Nothing Then Continue For
                '进行墙范围的判断
                If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaObj, boardAreaObj) Then
                    For Each lineGraphytmp As GraphicsBlock In intersectLineAry
                        If isLL = True AndAlso GraphyMath.IsLineOnAreaGraphyPath(lineGraphytmp, boardAreaObj) Then
                            Continue For
                        End If
                        Dim overobj As New OverObjClass
                        overobj.obj = lineGraphytmp
                        overobj.upHeight = boardUpHeight
                        overobj.downHeight = boardDownHeight
                        overobj.id = boardELe.Id.IntegerValue
                        ' Board pieces carry priority 4.
                        overobj.priority = 4
                        col.Add(overobj)
                    Next
                Else
                    For Each lineGraphytmp As GraphicsBlock In intersectLineAry
                        Dim overobj As New OverObjClass
                        overobj.obj = lineGraphytmp
                        overobj.upHeight = boardUpHeight
                        overobj.downHeight = boardDownHeight
                        overobj.id = boardELe.Id.IntegerValue
                        overobj.priority = 4
                        col.Add(overobj)
                    Next
                End If
                ' Each opening of the board is clipped the same way. The pieces go to
                ' colFloorHoleLevelGraphy with the board's heights, id and priority 4, not into
                ' the result.
                Dim holeObjCol As Collection = GetHoleObj(PubModule.m_doc, PubModule.m_app, boardELe)
                If holeObjCol IsNot Nothing AndAlso holeObjCol.Count > 0 Then
                    For Each holeObj As GraphicsBlock In holeObjCol
                        GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, holeObj, intersectLineAry)
                        ' Opening pieces are kept only when the wall area overlaps the board
                        ' outline, the same test as above. Pieces lying on the opening's boundary
                        ' are always skipped, whatever isLL is.
                        If intersectLineAry IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaObj, boardAreaObj) Then
                            For Each lineGraphyTmp As GraphicsBlock In intersectLineAry
                                If GraphyMath.IsLineOnAreaGraphyPath(lineGraphyTmp, holeObj) Then Continue For
                                Dim overobj As New OverObjClass
                                overobj.obj = lineGraphyTmp
                                overobj.upHeight = boardUpHeight
                                overobj.downHeight = boardDownHeight
                                overobj.id = boardELe.Id.IntegerValue
                                overobj.priority = 4
                                colFloorHoleLevelGraphy.Add(overobj)
                            Next
                        End If
                    Next
                End If
            Next
        End If

        '穿越楼梯
        If colCrossStairs IsNot Nothing AndAlso colCrossStairs.Count <> 0 Then
            Dim stariLandingEle As StairsLanding
            ' Every item in colCrossStairs is read as a StairsLanding.
            For Each stariLandingEle In colCrossStairs
                Dim stairsEle As Stairs = stariLandingEle.GetStairs()
                ' The box is requested for the stairs' owner view. For a model element that id is
                ' invalid, GetElement returns Nothing and the model-space box is returned.
                Dim eleBox As BoundingBoxXYZ = stairsEle.BoundingBox(PubModule.m_doc.GetElement(stairsEle.OwnerViewId))
                Dim actualRunHeight As Double = stariLandingEle.Parameter(CType(-1151501, BuiltInParameter)).AsDouble * 304.8 '单个踏步高度
                Dim landingRunHeight As Double = stariLandingEle.Parameter(CType(-1151507, BuiltInParameter)).AsDouble * 304.8 '休息平台步高

                ' The landing band is measured from the bottom of the stairs box. For example, a
                ' box Min.Z of 10 ft (3048 mm) with readings of 150 and 1500 gives a top of 3198
                ' and a bottom of 1698.
                Dim allHgiehtUp As Double = eleBox.Min.Z * 304.8 + actualRunHeight '相对总高度
                Dim allHgiehtDown = allHgiehtUp - landingRunHeight '相对总高度
                ' Rounded Integer copies are used only for the IsCross test. The stored segments
                ' keep the unrounded Double heights.
                Dim upHeigth As Integer = allHgiehtUp
                Dim downHeigth As Integer = allHgiehtDown

                ' The argument order here is landing band first, wall band second. In the board
                ' loop it is the other way round.
                If BaseGraphy.IsCross(upHeigth, downHeigth, upHeight, downHeight, 0) = True Then
                    Dim landingAreaObj As GraphicsBlock = StairClass.GetStairsLandingAreaGraphy(PubModule.m_doc, PubModule.m_app, stariLandingEle)
                    If landingAreaObj Is Nothing Then Continue For
                    Dim intersectLineAry As GraphicsBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, landingAreaObj, intersectLineAry)

                    If intersectLineAry Is Nothing Then Continue For
                    '进行墙范围的判断
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaObj, landingAreaObj) Then
                        For Each lineGraphytmp As GraphicsBlock In intersectLineAry
                            If isLL = True AndAlso GraphyMath.IsLineOnAreaGraphyPath(lineGraphytmp, landingAreaObj) Then
                                Continue For
                            End If
                            Dim overobj As New OverObjClass
                            overobj.obj = lineGraphytmp
                            overobj.upHeight = allHgiehtUp
                            overobj.downHeight = allHgiehtDown
                            overobj.id = stariLandingEle.Id.IntegerValue
                            ' Landing pieces carry priority 5.
                            overobj.priority = 5
                            col.Add(overobj)
                        Next
                    Else
                        For Each lineGraphytmp As GraphicsBlock In intersectLineAry
                            Dim overobj As New OverObjClass
                            overobj.obj = lineGraphytmp
                            overobj.upHeight = allHgiehtUp
                            overobj.downHeight = allHgiehtDown
                            overobj.id = stariLandingEle.Id.IntegerValue
                            overobj.priority = 5
                            col.Add(overobj)
                        Next
                    End If
                End If
            Next
        End If

        '同一墙体,因为出图要求需做分割.将分割的两面高度重合,故此做法
        If colTYTGParam IsNot Nothing AndAlso colTYTGParam.Count > 0 Then
            Dim obj As OverObjClass
            Dim lineGraphyAry As GraphicsBlock() = Nothing
            For Each obj In colTYTGParam
                ' Entries need a geometry and a non-zero id. Their own heights and id are copied
                ' onto each clipped piece with priority 6.
                If obj.obj IsNot Nothing AndAlso IsDBNull(obj.id) = False AndAlso obj.id <> 0 Then
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, obj.obj, lineGraphyAry)
                    If lineGraphyAry IsNot Nothing Then
                        For Each lineGraphytmp As GraphicsBlock In lineGraphyAry
                            Dim overobj As New OverObjClass
                            overobj.obj = lineGraphytmp
                            overobj.upHeight = obj.upHeight
                            overobj.downHeight = obj.downHeight
                            overobj.id = obj.id
                            overobj.priority = 6
                            col.Add(overobj)
                        Next
                    End If
                End If
            Next
        End If
        '高度突变,壁柱大样
        If colCrossYP IsNot Nothing AndAlso colCrossYP.Count > 0 Then
            Dim wallEle As Element
            For Each wallEle In colCrossYP
                Dim upHeight1 As Integer = 0
                Dim downHeight1 As Integer = 0
                ' Heights come from the same absolute-height helper used for boards whose ply is
                ' 1.
                ElevationLib.MemoryProperDataClass.GetBoardAbsoluteUDHeight(PubModule.m_doc, wallEle, upHeight1, downHeight1)
                If BaseGraphy.IsCross(upHeight, downHeight, upHeight1, downHeight1, 0) = True Then
                    Dim wallAreaObj As GraphicsBlock = BaseGraphy.GetBoardBottomAreaObj(wallEle)
                    If wallAreaObj Is Nothing Then Continue For
                    Dim intersectLineAry As GraphicsBlock() = Nothing
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, wallAreaObj, intersectLineAry)
                    If intersectLineAry Is Nothing Then Continue For
                    '进行墙范围的判断
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(areaObj, wallAreaObj) Then
                        For Each lineGraphytmp As GraphicsBlock In intersectLineAry
                            Dim overobj As New OverObjClass
                            overobj.obj = lineGraphytmp
                            overobj.upHeight = upHeight1
                            overobj.downHeight = downHeight1
                            overobj.id = wallEle.Id.IntegerValue
                            overobj.priority = 7
                            col.Add(overobj)
                        Next
                    Else
                        For Each lineGraphytmp As GraphicsBlock In intersectLineAry
                            Dim overobj As New OverObjClass
                            overobj.obj = lineGraphytmp
                            overobj.upHeight = upHeight1
                            overobj.downHeight = downHeight1
                            overobj.id = wallEle.Id.IntegerValue
                            overobj.priority = 7
                            col.Add(overobj)
                        Next
                    End If
                End If
            Next
        End If
        '判断中跨的跨越交叉线
        If colYXParam IsNot Nothing AndAlso colYXParam.Count > 0 Then
            Dim yxLineGraphy As LevelLineGraphy = Nothing
            ' Each entry is assigned to a LevelLineGraphy. GetCrossPartObj returns at most one
            ' shared part with the wall line, or Nothing.
            For Each obj As Object In colYXParam
                yxLineGraphy = obj
                Dim tmpObj As GraphicsBlock = LayerObjectClass.GetCrossPartObj(yxLineGraphy.lineGraphy, lineGraphy)
                If tmpObj IsNot Nothing Then
                    Dim layerObj As New OverObjClass
                    layerObj.obj = tmpObj
                    layerObj.upHeight = yxLineGraphy.upheight
                    layerObj.downHeight = yxLineGraphy.downheight
                    layerObj.id = yxLineGraphy.elem.Id.IntegerValue
                    ' The shared part carries the spanning line's heights, the id of its element
                    ' and priority 8.
                    layerObj.priority = 8
                    col.Add(layerObj)
                End If
            Next
        End If

        '加腋梁要绘制做为特殊的交叉线处理
        If colParallelGirderParam IsNot Nothing AndAlso colParallelGirderParam.Count > 0 Then
            Dim tmplineobjAry As GraphicsBlock() = Nothing
            Dim girder As OverObjClass
            Dim tmpline As GraphicsBlock
            For Each girder In colParallelGirderParam
                ' As with the split-wall entries, a girder needs geometry and a non-zero id. The
                ' clipped pieces get priority 3, the lowest value assigned in this method.
                If (girder.obj IsNot Nothing) AndAlso (IsDBNull(girder.id) = False) AndAlso (girder.id <> 0) Then
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, girder.obj, tmplineobjAry)
                    If tmplineobjAry IsNot Nothing Then
                        For Each tmpline In tmplineobjAry
                            Dim langtmp As New OverObjClass
                            langtmp.obj = tmpline
                            langtmp.upHeight = girder.upHeight
                            langtmp.downHeight = girder.downHeight
                            langtmp.priority = 3
                            langtmp.id = girder.id
                            col.Add(langtmp)
                        Next
                    End If
                End If
            Next
        End If

        '处理与梁截面对应的虚拟梁的截面线
        If poleWallGirderAreaParam IsNot Nothing AndAlso poleWallGirderAreaParam.Count > 0 Then
            Dim obj1 As OverObjClass
            Dim lineobjAry1 As GraphicsBlock() = Nothing
            For Each obj1 In poleWallGirderAreaParam
                If (obj1.obj IsNot Nothing) AndAlso (IsDBNull(obj1.id) = False) AndAlso (obj1.id <> 0) Then
                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, lineGraphy, obj1.obj, lineobjAry1)
                    If lineobjAry1 IsNot Nothing Then
                        For Each tmpline As GraphicsBlock In lineobjAry1
                            Dim obj2 As New OverObjClass
                            obj2.obj = tmpline
                            obj2.upHeight = obj1.upHeight
                            obj2.downHeight = obj1.downHeight
                            obj2.id = obj1.id
                            ' No priority is set here, so these pieces keep whatever value a new
                            ' OverObjClass starts with.
                            col.Add(obj2)
                        Next
                    End If
                End If
            Next
        End If

        ' The result lists floor, landing, split-wall, height-change, spanning, girder and
        ' virtual-section pieces in that order. It is empty when nothing overlapped.
        Return col
    End Function
End Class
