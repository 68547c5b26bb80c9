' Computes plan measurements for girders and boards from 2D graphics of model elements, and
' returns them as ordered Collections. For a girder, GetGirderParam collects the section size, the
' average slab thickness, and the lengths along the girder midline taken by poles, walls,
' secondary girders and T-walls. The pole outlines found first feed every later length step. For a
' board, GetBoardParam collects its area, the areas taken by holes, poles and T-walls, its
' thickness and an equivalent T-wall length. col3DCheckId is passed through the girder steps, and
' CalcTWallLen adds the ids of the walls it counts at full length.
Imports System.Math
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System.Text
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB.Visual
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports CptLib

Partial Public Class LBQHJDClass
    Inherits CPTCalc.BaseGraphy

    ''' <summary>
    ''' Adds into TWallLen the length of girder midline that crosses T-walls. Each wall's crossing
    ''' span is trimmed or skipped where a pole covers it, and the crossing-wall length from
    ''' GetWallCrossWallLen is subtracted. TWallLen is reset to 0 first, so it does not carry over
    ''' between calls.
    ''' </summary>
    Public Sub CalcTWallLen(ByVal colCrossTwall As Collection, ByVal girderElem As Element, ByVal GriderMidLine As CadLib.GraphicsBlock, ByRef TWallLen As Integer, ByVal Poleobjs() As CadLib.GraphicsBlock, ByRef col3DCheckId As Collection)
        TWallLen = 0
        Dim girderWidth As Integer = 0
        Dim girderHeight As Integer = 0
        Dim crossPts As Collection
        ' Only girderWidth is used below, as the band passed to IsAnGirder.
        ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderElem, girderHeight, girderWidth, PubModule.m_app)
        crossPts = New Collection
        Dim wallElem As Element
        ' A Nothing or empty collection leaves TWallLen at 0.
        If colCrossTwall IsNot Nothing AndAlso colCrossTwall.Count <> 0 AndAlso colCrossTwall IsNot Nothing Then
            For Each wallElem In colCrossTwall
                If IsTWall(wallElem) Then
                    Dim wallObj As CadLib.GraphicsBlock = Nothing
                    GetLocationGraphy(PubModule.m_doc, PubModule.m_app, wallElem, wallObj)
                    ' The midline replaces the result of GetLocationGraphy, so the parallel tests
                    ' below use the wall's midline.
                    wallObj = GetWallMidlineObj(wallElem)
                    ' crossLen stays 0 for a wall that is not parallel to the girder, so only
                    ' parallel walls have crossing-wall stretches subtracted.
                    Dim crossLen As Integer = 0
                    If TypeOf GriderMidLine Is CadLib.PolyLineBlock Then
                        ' Parallelism is judged from the first two points of each polyline, which
                        ' is the direction of its first segment.
                        If TypeOf wallObj Is CadLib.PolyLineBlock AndAlso GraphicsMathLib.ComponentMath.IsParallel(CType(GriderMidLine, CadLib.PolyLineBlock).ps(0), CType(GriderMidLine, CadLib.PolyLineBlock).ps(1), CType(wallObj, CadLib.PolyLineBlock).ps(0), CType(wallObj, CadLib.PolyLineBlock).ps(1)) Then
                            Dim wallPly As Integer = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wallElem))
                            ' A parallel wall that IsAnGirder accepts, judged with the wall
                            ' thickness and the girder width, is skipped entirely and adds
                            ' nothing.
                            If IsAnGirder(wallObj, wallPly, GriderMidLine, girderWidth) Then
                                Continue For
                            End If
                            crossLen = GetWallCrossWallLen(wallElem, Poleobjs)
                        End If
                    ElseIf TypeOf wallObj Is CadLib.ArcBlock AndAlso GraphicsMathLib.ComponentMath.IsArcParallel(CType(GriderMidLine, CadLib.ArcBlock), CType(wallObj, CadLib.ArcBlock)) Then
                        Dim arcWallPly As Integer = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, wallElem))
                        If IsAnGirder(wallObj, arcWallPly, GriderMidLine, girderWidth) Then
                            Continue For
                        End If
                        crossLen = GetWallCrossWallLen(wallElem, Poleobjs)
                    End If
                    ' The intersection uses the wall's outline graphic instead of its midline, so
                    ' the span is the part of the girder line inside the wall.
                    wallObj = GetWallGraphy(wallElem)
                    If wallObj IsNot Nothing Then
                        ' crossPts is shared by all walls and must be cleared so that items 1 to 4
                        ' hold only this wall's points.
                        crossPts.Clear()
                        ' LineArea fills crossPts with flat coordinates. Collection is 1-based, so
                        ' items 1 and 2 are x and y of one end and items 3 and 4 are the other
                        ' end. Fewer than four values means there is no usable span.
                        If GraphicsMathLib.ComponentMath.LineArea(GriderMidLine, wallObj, crossPts) > 0 AndAlso crossPts.Count >= 4 Then
                            Dim overLine As CadLib.GraphicsBlock = Nothing
                            Dim i As Integer
                            If TypeOf GriderMidLine Is CadLib.PolyLineBlock Then
                                ' For a straight girder, the overlapping piece is the segment
                                ' between the two crossing points.
                                overLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy(New CadLib.PointDouble(CDbl(crossPts(1)), CDbl(crossPts(2))), New CadLib.PointDouble(CDbl(crossPts(3)), CDbl(crossPts(4))))
                            ElseIf TypeOf GriderMidLine Is CadLib.ArcBlock Then
                                ' For an arc girder, the piece is an arc on the girder's circle.
                                ' Its center and radius come from the bounding rectangle, and it
                                ' spans the angles of the two crossing points.
                                Dim centerPt As CadLib.PointDouble = GraphicsMathLib.ComponentMath.GetOriginPtByMbr(GriderMidLine.DblMbr)
                                Dim radius As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(GriderMidLine.DblMbr)
                                Dim begAngle As Double = 0
                                Dim endAngle As Double = 0
                                GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(New CadLib.PointDouble(CDbl(crossPts(1)), CDbl(crossPts(2))), New CadLib.PointDouble(CDbl(crossPts(3)), CDbl(crossPts(4))), GriderMidLine, begAngle, endAngle)
                                overLine = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(centerPt, radius, begAngle, endAngle)
                            End If
                            i = 0
                            ' There are three outcomes. A pole whose outline, grown by 10, fully
                            ' contains the piece ends the loop, and the wall adds nothing. A pole
                            ' that overlaps the piece adds the span minus the pole overlap and
                            ' minus crossLen, then ends the loop. If no pole matches, the loop
                            ' finishes with i = Poleobjs.Length.
                            If Poleobjs IsNot Nothing Then
                                For i = 0 To Poleobjs.Length - 1
                                    Dim extenObj As CadLib.GraphicsBlock = Nothing
                                    GetExtenGraphy(Poleobjs(i), 10, extenObj)
                                    If GraphicsMathLib.LayerObjectClass.IsFullContain(extenObj, overLine) Then
                                        Exit For
                                    End If
                                    Dim polePts As New Collection
                                    If GraphicsMathLib.ComponentMath.LineArea(overLine, Poleobjs(i), polePts) > 0 Then
                                        ' Example: a span of 3000, a pole overlap of 500 and a
                                        ' crossLen of 200 add 3000 - 500 - 200 = 2300. Each
                                        ' distance is rounded by CInt separately before
                                        ' subtracting.
                                        TWallLen = TWallLen + (CInt(GraphicsMathLib.ComponentMath.CalcDistance(CDbl(crossPts(1)), CDbl(crossPts(2)), CDbl(crossPts(3)), CDbl(crossPts(4)))) - CInt(GraphicsMathLib.ComponentMath.CalcDistance(CDbl(polePts(1)), CDbl(polePts(2)), CDbl(polePts(3)), CDbl(polePts(4)))))
                                        TWallLen = TWallLen - crossLen
                                        Exit For
                                    End If
                                Next
                                ' An i below Length means Exit For was taken, so the wall was
                                ' already handled by a pole. It skips the full-length addition and
                                ' the id registration below. An empty Poleobjs leaves i at 0 and
                                ' falls through.
                                If i < Poleobjs.Length Then
                                    Continue For
                                End If
                            End If
                            ' No pole touched the piece, so the whole span counts.
                            TWallLen = TWallLen + CInt(GraphicsMathLib.ComponentMath.CalcDistance(CDbl(crossPts(1)), CDbl(crossPts(2)), CDbl(crossPts(3)), CDbl(crossPts(4))))
                            ' The id string is the Collection key, so a wall met again from
                            ' another girder is registered once. Add with an existing key would
                            ' raise an error, which is why Contains is checked first.
                            If Not col3DCheckId.Contains(wallElem.Id.IntegerValue.ToString()) Then
                                col3DCheckId.Add(wallElem.Id.IntegerValue, wallElem.Id.IntegerValue.ToString())
                            End If
                            TWallLen = TWallLen - crossLen
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the length of this wall's midline that lies inside T-walls linked to it and not
    ''' parallel to it. With poles, overlaps fully inside a pole are skipped. Returns 0 for a
    ''' Nothing wall or when no linked walls are found.
    ''' </summary>
    Private Function GetWallCrossWallLen(ByVal wall As Element, ByVal poleObjs() As CadLib.GraphicsBlock) As Integer
        Dim midLine, wallGraphy As CadLib.GraphicsBlock
        Dim linkIds As IList
        Dim crossWalls As List(Of Element)
        Dim totalLen As Integer
        If wall Is Nothing Then
            Return 0
        End If
        midLine = GetWallMidlineObj(wall)
        wallGraphy = GetWallGraphy(wall)
        linkIds = Nothing
        ' linkIds is passed as Nothing, and only the returned element list is used here.
        crossWalls = GetAllLinkElement(PubModule.m_doc, GetType(Wall), BuiltInCategory.OST_Walls, wall, linkIds, False)
        If crossWalls Is Nothing OrElse crossWalls.Count = 0 Then
            Return 0
        End If
        totalLen = 0
        For Each crossWall As Element In crossWalls
            If IsTWall(crossWall) Then
                Dim crossMidLine As CadLib.GraphicsBlock = GetWallMidlineObj(crossWall)
                ' Parallel linked walls are ignored, so only walls meeting this one at an angle
                ' count.
                If Not GraphicsMathLib.LayerObjectClass.IsParallelObj(midLine, crossMidLine) Then
                    Dim crossGraphy As CadLib.GraphicsBlock = GetWallGraphy(crossWall)
                    Dim overObjs() As CadLib.GraphicsBlock = Nothing
                    ' overObjs holds the regions where the crossing wall's outline overlaps this
                    ' wall's outline. Nothing means they don't touch, and that wall adds nothing.
                    GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, crossGraphy, wallGraphy, overObjs)
                    If overObjs IsNot Nothing Then
                        ' Without poles, every overlap piece counts. With poles, an overlap
                        ' piece counts once, and only when no pole fully contains it.
                        If poleObjs Is Nothing Then
                            For Each overObj As CadLib.GraphicsBlock In overObjs
                                Dim lineObjs() As CadLib.GraphicsBlock = Nothing
                                ' Measures the pieces of this wall's midline that fall inside the
                                ' crossing wall's outline.
                                GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, midLine, crossGraphy, lineObjs)
                                For Each lineObj As CadLib.GraphicsBlock In lineObjs
                                    ' CInt rounds after every addition, so each piece's fraction
                                    ' is rounded into the running total.
                                    totalLen = CInt(totalLen + lineObj.CalcLen())
                                Next
                            Next
                        Else
                            For Each overObj As CadLib.GraphicsBlock In overObjs
                                Dim inPole As Boolean = False
                                For Each poleObj As CadLib.GraphicsBlock In poleObjs
                                    If GraphicsMathLib.LayerObjectClass.IsFullContain(poleObj, overObj) Then
                                        inPole = True
                                        Exit For
                                    End If
                                Next
                                If Not inPole Then
                                    Dim lineObjs() As CadLib.GraphicsBlock = Nothing
                                    GraphicsMathLib.OverlayClass.GetOverObj1Graphy(GraphicsMathLib.PubModule.CadObj, midLine, crossGraphy, lineObjs)
                                    For Each lineObj As CadLib.GraphicsBlock In lineObjs
                                        totalLen = CInt(totalLen + lineObj.CalcLen())
                                    Next
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        Next
        Return totalLen
    End Function

    ''' <summary>
    ''' Fills ParamCol for one girder. The steps must run in this order: CalcPoleLen fills poleObjs,
    ''' and the wall, secondary girder and T-wall steps then use it to exclude stretches covered by
    ''' poles.
    ''' </summary>
    Private Sub GetGirderParam(ByVal colCrossKQPole As Collection, ByVal colCrossTwall As Collection, ByVal colCrossGirder As Collection, ByVal colCrossFloor As Collection, ByVal GriderMidLine As CadLib.GraphicsBlock, ByVal girderElem As Element, ByRef ParamCol As Collection, ByRef col3DCheckId As Collection)
        ParamCol = New Collection
        Dim girderLen As Double = GriderMidLine.CalcLen()
        Dim girderWidth As Integer = 0
        Dim girderHeight As Integer = 0
        Dim areaObj As CadLib.GraphicsBlock
        Dim boardPly As Double
        Dim poleCol As Collection
        Dim poleObjs() As CadLib.GraphicsBlock
        Dim poleLen As Integer
        Dim wallLen As Double
        Dim subLen1, subLen2, tWallLen As Integer
        Dim girderName As String
        ElevationLib.MemoryProperDataClass.GetGriderHeight(PubModule.m_doc, girderElem, girderHeight, girderWidth, PubModule.m_app)
        ' The area for slab thickness is built from the midline with half the girder width. CInt
        ' rounds halves to even, so a width of 301 gives 150.5, which becomes 150.
        areaObj = GetAreaObj(GriderMidLine, CInt(girderWidth / 2))
        boardPly = GetGirderAverBoardPly(areaObj, girderElem, False, colCrossFloor, col3DCheckId)
        poleCol = New Collection
        poleObjs = Nothing
        poleLen = CalcPoleLen(colCrossKQPole, girderElem, GriderMidLine, poleObjs, poleCol, col3DCheckId)
        wallLen = CalcWallLen(colCrossTwall, girderElem, GriderMidLine, poleObjs, col3DCheckId)
        CalcSubLen(colCrossGirder, GriderMidLine, girderElem, subLen1, subLen2, poleObjs, col3DCheckId, Nothing)
        tWallLen = 0
        CalcTWallLen(colCrossTwall, girderElem, GriderMidLine, tWallLen, poleObjs, col3DCheckId)
        girderName = girderElem.Name
        ' ParamCol has no keys and is read by position, so this append order fixes the layout.
        ' Wall length is computed earlier but stored last, at position 10.
        ParamCol.Add(girderLen)
        ParamCol.Add(girderWidth)
        ParamCol.Add(girderHeight)
        ParamCol.Add(boardPly)
        ParamCol.Add(poleLen)
        ParamCol.Add(subLen1)
        ParamCol.Add(subLen2)
        ParamCol.Add(tWallLen)
        ParamCol.Add(girderName)
        ParamCol.Add(wallLen)
    End Sub

    ''' <summary>
    ''' Fills ParamCol for one board and returns, through holeObjs, the hole outlines that overlap
    ''' it.
    ''' </summary>
    Private Sub GetBoardParam(ByVal colCrossPole As Collection, ByVal colCrossTwall As Collection, ByVal BoardObj As CadLib.GraphicsBlock, ByVal boardElem As Element, ByRef ParamCol As Collection, ByRef holeObjs() As CadLib.GraphicsBlock)
        ParamCol = New Collection
        Dim boardArea As Double = BoardObj.CalcArea()
        Dim poleArea As Double = GetPoleArea(colCrossPole, boardElem, BoardObj)
        Dim holeArea As Double = GetBDArea(PubModule.m_doc, PubModule.m_app, boardElem, BoardObj, holeObjs)
        Dim otherArea As Double = 0
        Dim tWallArea As Double = GetOverTWallArea(colCrossTwall, boardElem, BoardObj)
        Dim boardPly As Integer = CInt(ElevationLib.MemoryProperDataClass.GetBoardPlyByType(boardElem.Document, boardElem))
        Dim tWallLen As Double = GetOverTWallLen(colCrossTwall, boardElem, BoardObj)
        ' Layout by 1-based position: 1 area, 2 hole area, 3 other area (always 0 here), 4 T-wall
        ' overlap area, 5 thickness, 6 T-wall length, 7 pole area. Pole area is computed first but
        ' stored last.
        ParamCol.Add(boardArea)
        ParamCol.Add(holeArea)
        ParamCol.Add(otherArea)
        ParamCol.Add(tWallArea)
        ParamCol.Add(boardPly)
        ParamCol.Add(tWallLen)
        ParamCol.Add(poleArea)
    End Sub

    ''' <summary>
    ''' Sums the plan areas of poles that overlap the board both in height and in plan, after
    ''' GetOverObj resolves the overlaps. Returns 0 when there are no poles.
    ''' </summary>
    Private Function GetPoleArea(ByVal colCrossPole As Collection, ByVal boardElem As Element, ByVal areaGraphy As CadLib.GraphicsBlock) As Double
        Dim poleArea As Double
        Dim overCol As Collection
        Dim boardUp, boardDown As Integer
        Dim boardOverObj As OverObjClass
        Dim resultCol As Collection
        If colCrossPole Is Nothing OrElse colCrossPole.Count = 0 Then
            Return 0
        End If
        poleArea = 0
        overCol = New Collection
        boardUp = 0
        boardDown = 0
        ' The board's absolute top and bottom heights are needed for the vertical overlap test
        ' with each pole.
        ElevationLib.MemoryProperDataClass.GetWallAbsoluteUDHeight(PubModule.m_doc, boardElem, boardUp, boardDown)
        Dim poleElem As Element
        Dim poleUp, poleDown As Integer
        Dim poleGraphy As CadLib.GraphicsBlock
        Dim overObj As OverObjClass
        Dim crossHeight As Integer
        For Each poleElem In colCrossPole
            poleUp = 0
            poleDown = 0
            ElevationLib.MemoryProperDataClass.GetPoleAbsoluteUDHeight(PubModule.m_doc, poleElem, poleUp, poleDown)
            crossHeight = 0
            ' IsCross checks whether the two height ranges overlap, so poles entirely above or
            ' below the board are ignored.
            If IsCross(boardUp, boardDown, poleUp, poleDown, crossHeight) Then
                poleGraphy = Nothing
                ElevationLib.MemoryProperDataClass.GetComponentAreaGraphy(PubModule.m_doc, PubModule.m_app, poleElem, poleGraphy)
                If poleGraphy Is Nothing Then
                    ' When no area graphic is available, the pole's upper graphic is used instead.
                    ' A pole with neither graphic is skipped.
                    poleGraphy = GetUpGraphy(PubModule.m_doc, PubModule.m_app, poleElem)
                End If
                If poleGraphy IsNot Nothing AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy1(areaGraphy, poleGraphy) Then
                    overObj = New OverObjClass
                    overObj.obj = poleGraphy
                    overObj.id = poleElem.Id.IntegerValue
                    overObj.upHeight = poleUp
                    overObj.downHeight = poleDown
                    overCol.Add(overObj)
                End If
            End If
        Next
        ' The board is wrapped with its area graphic and height range, with its id taken from
        ' curEle. It is passed with the collected poles to GetOverObj, which returns its pieces in
        ' resultCol.
        boardOverObj = New OverObjClass
        boardOverObj.obj = areaGraphy
        boardOverObj.id = curEle.Id.IntegerValue
        boardOverObj.upHeight = boardUp
        boardOverObj.downHeight = boardDown
        resultCol = Nothing
        GetOverObj(boardOverObj, overCol, resultCol)
        If resultCol IsNot Nothing AndAlso resultCol.Count > 0 Then
            For i As Integer = 1 To resultCol.Count
                Dim resultObj As OverObjClass = CType(resultCol(i), OverObjClass)
                ' Results with id 0 are skipped, since they cannot be looked up as an element to
                ' classify.
                If Not IsDBNull(resultObj.id) AndAlso resultObj.id <> 0 Then
                    Dim className As String = ElevationLib.MemoryProperDataClass.GetComponentClassName(PubModule.m_doc.GetElement(New ElementId(resultObj.id)), PubModule.m_doc, StringEncoding.EncodedStrings.GetString(4326))
                    ' Only results whose component class matches one of the listed names, or whose
                    ' class name is empty, add their area.
                    If className = StringEncoding.EncodedStrings.GetString(2254) OrElse className = StringEncoding.EncodedStrings.GetString(6850) OrElse className = StringEncoding.EncodedStrings.GetString(3334) OrElse className = StringEncoding.EncodedStrings.GetString(6860) OrElse className = StringEncoding.EncodedStrings.GetString(6868) OrElse className = "" Then
                        poleArea += resultObj.obj.CalcArea()
                    End If
                End If
            Next
        End If
        Return poleArea
    End Function

    ''' <summary>
    ''' Sums the area where each edge loop of the board overlaps boardObj, and appends each
    ''' overlapping loop graphic to holeObjs.
    ''' </summary>
    Public Function GetBDArea(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elem As Element, ByVal boardObj As CadLib.GraphicsBlock, ByRef holeObjs() As CadLib.GraphicsBlock) As Double
        Dim edgeColl As Collection = BoardClass.GetBoardEdgeColl(doc, app, elem)
        Dim holeArea As Double = 0
        If edgeColl IsNot Nothing Then
            ' Each item of edgeColl is itself a Collection of edges forming one loop, which is
            ' turned into a single graphic.
            For Each edgeCol As Collection In edgeColl
                Dim holeObj As CadLib.GraphicsBlock = Nothing
                Graphics2DLib.Graphics2D.GetGraphyByObjCol(edgeCol, holeObj)
                Dim overObjs() As CadLib.UnionBlock = Nothing
                GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, holeObj, boardObj, overObjs)
                If overObjs IsNot Nothing Then
                    For i As Integer = 0 To overObjs.Length - 1
                        holeArea += overObjs(i).CalcArea()
                    Next
                    ' holeObjs grows by one for each overlapping loop. It is not cleared first, so
                    ' entries go after any the caller passed in. The whole loop graphic is stored,
                    ' not the clipped overlap.
                    If holeObjs Is Nothing Then
                        ReDim holeObjs(0)
                    Else
                        ReDim Preserve holeObjs(holeObjs.Length)
                    End If
                    holeObjs(holeObjs.Length - 1) = holeObj
                End If
            Next
        End If
        Return holeArea
    End Function

    ''' <summary>
    ''' Sums, over every wall in the collection, the area where the wall outline overlaps the board
    ''' graphic. Returns 0 for a Nothing or empty collection.
    ''' </summary>
    Private Function GetOverTWallArea(ByVal colCrossTwall As Collection, ByVal boardElem As Element, ByVal BoardObj As CadLib.GraphicsBlock) As Double
        Dim overArea As Double = 0
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            Return 0
        End If
        For Each wallObj As Object In colCrossTwall
            Dim wallGraphy As CadLib.GraphicsBlock = GetWallGraphy(CType(wallObj, Element))
            Dim overObjs() As CadLib.UnionBlock = Nothing
            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, wallGraphy, BoardObj, overObjs)
            If overObjs IsNot Nothing Then
                For i As Integer = 0 To overObjs.Length - 1
                    overArea += overObjs(i).CalcArea()
                Next
            End If
        Next
        Return overArea
    End Function

    ''' <summary>
    ''' Turns each wall's overlap with the board into a length by dividing the overlap area by that
    ''' wall's thickness, then sums these lengths.
    ''' </summary>
    Private Function GetOverTWallLen(ByVal colCrossTwall As Collection, ByVal boardElem As Element, ByVal BoardObj As CadLib.GraphicsBlock) As Double
        Dim overArea As Double = 0
        Dim overLen As Double = 0
        If colCrossTwall Is Nothing OrElse colCrossTwall.Count = 0 Then
            Return 0
        End If
        For Each wallObj As Object In colCrossTwall
            Dim wallGraphy As CadLib.GraphicsBlock = GetWallGraphy(CType(wallObj, Element))
            Dim overObjs() As CadLib.UnionBlock = Nothing
            GraphicsMathLib.OverlayClass.GetOverGraphy(GraphicsMathLib.PubModule.CadObj, wallGraphy, BoardObj, overObjs)
            If overObjs IsNot Nothing Then
                Dim wallPly As Integer
                For i As Integer = 0 To overObjs.Length - 1
                    overArea += overObjs(i).CalcArea()
                Next
                wallPly = CInt(ElevationLib.MemoryProperDataClass.GetWallPlyByType(PubModule.m_doc, CType(wallObj, Element)))
                ' Example: an overlap of 720000 with a thickness of 240 gives 3000. overArea is
                ' reset after each wall, so each division uses only that wall's own area.
                overLen += overArea / wallPly
                overArea = 0
            End If
        Next
        Return overLen
    End Function

End Class
