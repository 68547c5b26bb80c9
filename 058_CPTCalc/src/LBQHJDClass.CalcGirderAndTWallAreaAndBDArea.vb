' Computes plan-view areas for a board element (curEle) and assembles volume figures for a girder.
' CalcGirderAndTWallArea gathers walls and girders whose height range and plan outline both
' overlap the board. It drops girders that IsAnGirder matches against a wall, then hands the
' remaining outlines to GetOverObjWithoutRepeat. It sums the returned pieces into a girder total
' and a wall total according to their component class. GetBDArea clips each board edge outline to
' the board, subtracts the OverObjClass outlines it is given, and sums what remains.
' GetGirderParam runs three volume routines in a fixed order, each taking outputs of the one
' before, and packs the results into a GirderVolParam.
Imports CPTCalc.BaseGraphy
Imports CPTCalc.BoardClass
Imports GraphicsMathLib
Imports Autodesk.Revit.DB
Imports ElevationLib
Imports CptLib.PubFunc
Imports CptLib
Imports CadLib
Imports Graphics2DLib
Imports ComponentLib
Imports Autodesk.Revit.DB.Electrical
Imports RevitCXConversionLib

Partial Public Class LBQHJDClass
    Inherits CPTCalc.BaseGraphy

    ''' <summary>
    ''' Both totals are ByRef outputs that start at zero. GirderAndTWallObjParam collects the wall
    ''' outlines, and the girder outlines only when isDedGrider is True. col3DCheckId receives the
    ''' ids of the pieces that are counted, and it must already exist because Contains is called on
    ''' it without a Nothing check.
    ''' </summary>
    Public Sub CalcGirderAndTWallArea(BoardObj As GraphicsBlock, colCrossGirder As Collection, colCrossTWall As Collection, isDedGrider As Boolean, objPoleParam As Collection, xs As Double, colEndCrossGirder As Collection, ByRef GirderArea As Double, ByRef TWallArea As Double, ByRef GirderAndTWallObjParam As Collection, ByRef col3DCheckId As Collection)
        GirderArea = 0
        TWallArea = 0
        ' With no walls and no girders there is nothing to intersect, so both totals stay zero and
        ' GirderAndTWallObjParam is left as it was passed in.
        If (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) And (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
            Exit Sub
        End If
        ' A Nothing collection is replaced so the Add calls below succeed; an existing one is
        ' appended to, not cleared.
        If GirderAndTWallObjParam Is Nothing Then
            GirderAndTWallObjParam = New Collection
        End If
        ' pl, jl and ptKQ are key sets passed to GetOverObjWithoutRepeat. The class-name tests
        ' further down compare against the same keys as ptKQ (girder total) and jl (wall total); a
        ' class name equal to a pl key adds to neither total.
        Dim pl As New Collection
        pl.Add(CStr(6850), CStr(6850), , )
        pl.Add(CStr(3334), CStr(3334), , )
        pl.Add(CStr(6860), CStr(6860), , )
        pl.Add(CStr(6868), CStr(6868), , )
        pl.Add(CStr(2254), CStr(2254), , )
        Dim jl As New Collection
        jl.Add(CStr(4468), CStr(4468), , )
        jl.Add(CStr(4478), CStr(4478), , )
        Dim ptKQ As New Collection
        ptKQ.Add(CStr(3206), CStr(3206), , )
        ptKQ.Add(CStr(6780), CStr(6780), , )
        ptKQ.Add(CStr(6788), CStr(6788), , )
        ptKQ.Add(CStr(6798), CStr(6798), , )
        ptKQ.Add(CStr(6806), CStr(6806), , )
        ' The board's vertical extent comes from its bounding box in its owner view. Revit
        ' coordinates are in feet, so multiplying by 304.8 gives millimetres; for example, a top
        ' at 10 ft becomes 3048 mm.
        Dim ub = curEle.BoundingBox(m_doc.GetElement(curEle.OwnerViewId))
        Dim upHeight As Double = ub.Max.Z * 304.8
        Dim lowerHeight As Double = ub.Min.Z * 304.8
        '修改矩形修改问题 2021.01.04
        Dim fwallObj As New OverObjClass
        fwallObj.obj = BoardObj
        fwallObj.id = curEle.Id.IntegerValue
        fwallObj.upHeight = upHeight
        fwallObj.downHeight = lowerHeight
        '矩形

        Dim collCollision As New Collection '梁 剪力墙 相交 的区域
        ' collWallLine keeps the outline, midline and thickness of each accepted wall, so the
        ' girder loop can test girders against every wall.
        Dim collWallLine As New Collection '剪力墙的中心线及厚度

        If Not (colCrossTWall Is Nothing OrElse colCrossTWall.Count = 0) Then

            ' A wall is accepted only when its height range crosses the board's range and its
            ' outline overlaps the board in plan; a wall with no outline is skipped. Each accepted
            ' wall is stored for the girder test, for the overlap step and in
            ' GirderAndTWallObjParam.
            For Each ele As Autodesk.Revit.DB.Element In colCrossTWall

                Dim wUpHeight As Integer = 0
                Dim wDowHeight As Integer = 0
                MemoryProperDataClass.GetWallAbsoluteUDHeight(m_doc, ele, wUpHeight, wDowHeight)

                If BaseGraphy.IsCross(upHeight, lowerHeight, wUpHeight, wDowHeight, 0) Then
                    Dim BoardGraphy As GraphicsBlock = BaseGraphy.GetWallGraphy(ele)
                    If BoardGraphy Is Nothing Then Continue For
                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(BoardObj, BoardGraphy) = False Then Continue For
                    Dim BoardLineGraphy As GraphicsBlock = BaseGraphy.GetWallMidlineObj(ele)
                    Dim ply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, ele)
                    Dim lineObj As New WallLineAndArea
                    lineObj.AreaObj = BoardGraphy
                    lineObj.lineObj = BoardLineGraphy
                    lineObj.ply = ply
                    collWallLine.Add(lineObj)
                    Dim fwallObj1 As New OverObjClass
                    fwallObj1.obj = BoardGraphy
                    fwallObj1.id = ele.Id.IntegerValue
                    fwallObj1.upHeight = wUpHeight
                    fwallObj1.downHeight = wDowHeight
                    collCollision.Add(fwallObj1)
                    GirderAndTWallObjParam.Add(fwallObj1)
                End If
            Next
        End If
        If Not (colCrossGirder Is Nothing OrElse colCrossGirder.Count = 0) Then
            '梁 求交
            For Each ele As Autodesk.Revit.DB.Element In colCrossGirder
                Dim gAboveUpHeight As Integer = 0
                Dim gAboveDulHeight As Integer = 0
                MemoryProperDataClass.GetQFAbsoluteUDHeight(m_doc, m_app, ele, gAboveDulHeight, gAboveUpHeight)
                If BaseGraphy.IsCross(upHeight, lowerHeight, gAboveUpHeight, gAboveDulHeight, 0) Then
                    ' A girder goes on only if its height range crosses the board's range and
                    ' IsSlantedBoardSubstractGirder accepts it for this board and xs.
                    If IsSlantedBoardSubstractGirder(curEle, xs, ele) = True Then
                        Dim g1Obj As GraphicsBlock = Nothing
                        ' colEndCrossGirder is keyed by the girder id as a string. A girder found
                        ' there gets an extended outline built from its line and its stored entry;
                        ' any other girder gets its plain outline.
                        If Not colEndCrossGirder Is Nothing AndAlso colEndCrossGirder.Count > 0 AndAlso colEndCrossGirder.Contains(CStr(ele.Id.IntegerValue)) Then
                            Dim line As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                            '20191017 修改梁伸出板外侧没有扣除的问题
                            g1Obj = BaseGraphy.ConstructExtensionGirderAreaObj(ele, line, colEndCrossGirder(CStr(ele.Id.IntegerValue)), Nothing)
                        Else
                            g1Obj = BaseGraphy.ConstructGirderAreaObj(ele)
                        End If
                        If Not g1Obj Is Nothing Then


                            Dim elh As Double = 0
                            Dim gs As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, ele)
                            ' The first output of GetGriderHeight is discarded here, so elh keeps
                            ' only the second output, which GetGirderParam stores as the girder
                            ' width.
                            MemoryProperDataClass.GetGriderHeight(m_doc, ele, 0, elh, m_app)
                            ' A girder whose outline overlaps a wall outline, and which IsAnGirder
                            ' matches against that wall's midline and thickness, is dropped. Exit
                            ' For leaves the wall loop, and Continue For then moves on to the next
                            ' girder.
                            If collWallLine.Count <> 0 Then

                                Dim bs As Boolean = False
                                For Each lineObj As WallLineAndArea In collWallLine
                                    If GraphicsMathLib.OverlayClass.IsOverGraphy1(lineObj.AreaObj, g1Obj) = True Then

                                        '增加条件：只要面积被所有墙面积包含（或相当），
                                        '且梁中心线和墙中心线不在一根直线上，
                                        '就要记录跨梁部分
                                        If IsAnGirder(lineObj.lineObj, lineObj.ply, gs, elh) = True Then
                                            bs = True
                                            Exit For
                                        End If
                                    End If
                                Next
                                If bs = True Then
                                    Continue For
                                End If
                            End If
                            ' Only girders that overlap the board in plan reach the overlap step.
                            ' They are shared through GirderAndTWallObjParam only when isDedGrider
                            ' is True, whereas accepted walls always are.
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(BoardObj, g1Obj) = True Then
                                Dim olb As New OverObjClass
                                olb.obj = g1Obj
                                olb.id = ele.Id.IntegerValue
                                olb.upHeight = gAboveUpHeight
                                olb.downHeight = gAboveDulHeight
                                collCollision.Add(olb)
                                If isDedGrider = True Then
                                    GirderAndTWallObjParam.Add(olb)
                                End If
                            End If

                        End If
                    End If
                End If
            Next
        End If
        '求所有梁和墙相交区域的公共部分
        If collCollision.Count <> 0 Then
            ' Pole outlines from objPoleParam are added only when at least one wall or girder was
            ' found. With an empty collCollision they are ignored and both totals stay zero.
            If Not objPoleParam Is Nothing AndAlso objPoleParam.Count > 0 Then
                For Each objPole As OverObjClass In objPoleParam
                    collCollision.Add(objPole)
                Next
            End If

            Dim collectionKQPole As Collection = Nothing
            ' collectionKQPole is filled from the board record, the key sets and collCollision; a
            ' Nothing or empty result leaves both totals at zero.
            GetOverObjWithoutRepeat(fwallObj, pl, ptKQ, jl, Nothing, Nothing, collCollision, collectionKQPole)
            If Not collectionKQPole Is Nothing AndAlso collectionKQPole.Count > 0 Then

                For i As Integer = 1 To collectionKQPole.Count
                    Dim objKQPole As OverObjClass = collectionKQPole.Item(i)
                    ' Pieces with id 0 are not looked up, and they are neither summed nor
                    ' recorded.
                    If Not IsDBNull(objKQPole.id) AndAlso objKQPole.id <> 0 Then
                        Dim classname As String = MemoryProperDataClass.GetComponentClassName(m_doc.GetElement(New ElementId(objKQPole.id)), m_doc, CStr(4326))

                        ' The class name decides which total a piece joins: names matching the
                        ' ptKQ keys add to GirderArea, and names matching the jl keys add to
                        ' TWallArea. In either branch, a piece whose heights do not cross the
                        ' board's range is skipped before it is recorded.
                        If classname = CStr(6798) OrElse classname = CStr(3206) OrElse classname = CStr(6780) OrElse classname = CStr(6788) OrElse classname = CStr(6806) Then
                            If Not IsCross(upHeight, lowerHeight, objKQPole.upHeight, objKQPole.downHeight, 0) Then
                                Continue For
                            End If
                            Dim kqArea As Double = objKQPole.obj.CalcArea
                            GirderArea = GirderArea + kqArea
                        ElseIf classname = CStr(4468) OrElse classname = CStr(4478) Then

                            If Not IsCross(upHeight, lowerHeight, objKQPole.upHeight, objKQPole.downHeight, 0) Then
                                Continue For
                            End If
                            Dim TwArea As Double = objKQPole.obj.CalcArea
                            TWallArea = TWallArea + TwArea
                        End If
                        ' The id string is the key, so an id met twice is recorded once. Pieces of
                        ' any other class name are still recorded here.
                        If Not col3DCheckId.Contains(objKQPole.id.ToString) Then
                            col3DCheckId.Add(objKQPole.id, objKQPole.id.ToString)
                        End If
                    End If
                Next
            End If
        End If


    End Sub

    ''' <summary>
    ''' 获取板周长（板扣除墙、梁、柱、 和墙中心线相交区域）
    ''' </summary>
    Public Function GetBDArea(doc As Autodesk.Revit.DB.Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Autodesk.Revit.DB.Element, boardObj As GraphicsBlock, colPoleWallGirderAreaParam As Collection) As Double
        ' Each item of boardEdge is itself a collection of edge objects; if boardEdge is Nothing,
        ' the function returns 0.
        Dim boardEdge As Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)
        Dim boarderArea As Double = 0 '板周长
        If Not boardEdge Is Nothing Then
            For Each col As Collection In boardEdge
                '将图元周长转换成GraphicsBlock
                Dim E_GraphicsBlock As GraphicsBlock = Nothing
                Graphics2D.GetGraphyByObjCol(col, E_GraphicsBlock)
                '获取周长线和板相交部分
                Dim overGB As UnionBlock() = Nothing
                ' overGB receives the parts of the edge outline that overlap boardObj; when it is
                ' Nothing, that edge contributes nothing.
                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, E_GraphicsBlock, boardObj, overGB)
                '根据周长线和板相交部分获取板周长去掉墙、梁 交点部分
                If (Not overGB Is Nothing) Then
                    ' Without subtraction outlines, the overlapping parts are summed unchanged.
                    If Not colPoleWallGirderAreaParam Is Nothing AndAlso colPoleWallGirderAreaParam.Count > 0 Then
                        Dim listGB As GraphicsBlock() = overGB
                        ' Outlines are applied one after another, each working on the pieces the
                        ' previous one left in listGB. The overlap test uses the whole edge
                        ' outline, not the current pieces.
                        For Each objPole As OverObjClass In colPoleWallGirderAreaParam
                            '求板与墙中心线 梁中心线相交区域
                            If GraphicsMathLib.OverlayClass.IsOverGraphy1(E_GraphicsBlock, objPole.obj) = True Then

                                Dim listGBPolegirder As GraphicsBlock() = Nothing
                                For Each subGb As GraphicsBlock In listGB
                                    Dim gb1 As UnionBlock() = Nothing
                                    ' For each current piece, an empty result keeps the piece
                                    ' whole; otherwise the returned parts replace it. For example,
                                    ' with pieces P1 and P2, an outline that splits P1 into A and
                                    ' B and returns nothing for P2 gives the list A, B, P2.
                                    GraphicsMathLib.OverlayClass.GetNotOverGraphy1(GraphicsMathLib.PubModule.CadObj, subGb, objPole.obj, gb1)
                                    If gb1 Is Nothing OrElse gb1.Length = 0 Then
                                        If listGBPolegirder Is Nothing Then
                                            ' The array grows by one slot per piece, so its last
                                            ' index always holds the newest piece.
                                            ReDim listGBPolegirder(0)
                                        Else
                                            ReDim Preserve listGBPolegirder(listGBPolegirder.Length)
                                        End If
                                        listGBPolegirder(listGBPolegirder.Length - 1) = subGb
                                    Else
                                        For Each blgb As GraphicsBlock In gb1
                                            If listGBPolegirder Is Nothing Then
                                                ReDim listGBPolegirder(0)
                                            Else
                                                ReDim Preserve listGBPolegirder(listGBPolegirder.Length)
                                            End If
                                            listGBPolegirder(listGBPolegirder.Length - 1) = blgb
                                        Next
                                    End If
                                Next
                                ' If no piece was produced, listGB keeps its previous contents
                                ' instead of becoming empty.
                                If Not listGBPolegirder Is Nothing AndAlso listGBPolegirder.Length > 0 Then
                                    listGB = listGBPolegirder
                                End If
                            End If
                        Next
                        ' The result is the sum of CalcArea over the remaining pieces of every
                        ' edge.
                        For Each overGbChild As GraphicsBlock In listGB
                            boarderArea = boarderArea + overGbChild.CalcArea()
                        Next
                    Else
                        For i As Integer = 0 To overGB.Length - 1
                            Dim OverGbChild As GraphicsBlock = overGB(i)
                            boarderArea = boarderArea + OverGbChild.CalcArea
                        Next
                    End If
                End If

            Next
        End If
        Return boarderArea
    End Function

    ''' <summary>
    ''' girderVolParam is always replaced with a new object, and col3DCheckId is passed to each of
    ''' the three steps.
    ''' </summary>
    Private Sub GetGirderParam(colCrossKQPole As Collection, colCrossTwall As Collection, colCrossGirder As Collection, colCrossFloor As Collection, GriderMidLine As GraphicsBlock, girderElem As Autodesk.Revit.DB.Element, ByRef girderVolParam As LBQHJDClass.GirderVolParam, ByRef col3DCheckId As Collection)
        girderVolParam = New GirderVolParam
        Dim Glen As Double = GriderMidLine.CalcLen()
        Dim GWidth As Integer = 0
        Dim GHeight As Integer = 0
        MemoryProperDataClass.GetGriderHeight(m_doc, girderElem, GHeight, GWidth, m_app)
        ' The midline is widened by half the girder width. CInt rounds .5 to even, so a width of
        ' 300 gives 150 and a width of 255 gives 128.
        Dim GMidLineOffset As GraphicsBlock = BaseGraphy.GetAreaObj(GriderMidLine, CInt(GWidth / 2))
        Dim girderTWallObj As New Collection
        '梁-排水沟-墙
        Dim FparaK As Double = 0.0
        Dim fparaQ As Double = 0.0
        Dim objparaQ As GraphicsBlock() = Nothing
        ' Order matters here. SubstractTWallVol fills objparaQ and girderTWallObj, which
        ' GetCrossGirderLength then takes as inputs. girderTWallObj then goes with collCrossGirder
        ' to AddParam before the floor step uses it.
        SubstractTWallVol(girderElem, GriderMidLine, GMidLineOffset, colCrossKQPole, colCrossTwall, FparaK, fparaQ, objparaQ, girderTWallObj, col3DCheckId)
        Dim collCrossGirder As Collection = Nothing
        Dim GirderVol As Double = 0.0 '梁体积
        Dim length4 As Double = 0.0
        Dim length5 As Double = 0.0
        GetCrossGirderLength(girderElem, GriderMidLine, GMidLineOffset, colCrossGirder, objparaQ, length5, length4, girderTWallObj, collCrossGirder, GirderVol, col3DCheckId)
        AddParam(girderTWallObj, collCrossGirder)
        Dim boardVol As Double = 0.0
        ' GirderVol, first set by GetCrossGirderLength, is passed to this call as well, and the
        ' value stored below is the one it holds afterwards.
        GetGirderVolumeBoardAreaByEntity(girderElem, GriderMidLine, GMidLineOffset, 1, colCrossFloor, Nothing, girderTWallObj, boardVol, GirderVol, col3DCheckId)
        girderVolParam.len = Glen
        girderVolParam.width = GWidth
        girderVolParam.height = GHeight
        girderVolParam.name = girderElem.Name
        ' Results are stored under different names: FparaK becomes poleVol, fparaQ becomes
        ' twallVol, length5 becomes bigger and length4 becomes relater.
        girderVolParam.poleVol = FparaK
        girderVolParam.twallVol = fparaQ
        girderVolParam.bigger = length5
        girderVolParam.relater = length4
        girderVolParam.girderVol = GirderVol
        girderVolParam.boardVol = boardVol
    End Sub

End Class
