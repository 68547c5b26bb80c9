' Turns Revit elements into 2D graphics blocks used as plan outlines. It handles decorative detail
' curves inside groups, the top and bottom outlines of boards, wall location lines, and wall and
' girder plan areas built from a location line and half a thickness. Most builders read the shared
' document and application fields, so those must be set before any call. Board bottom outlines,
' wall midlines and wall and girder areas are memoized in MemoryProperDataClass collections keyed
' by the element id as a string, and whatever is built, Nothing included, is cached. Board
' outlines go through UnionAreaGraphyCollinearLines, which merges runs of parallel neighbouring
' segments and then rebuilds the outline.
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports CadLib
Imports Graphics2DLib
Imports ComponentLib
Imports ProjectXmlAndImge

Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.ApplicationServices
Imports RevitGeometryLib
Imports ElevationLib
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports CptLib
Imports CptLib.ComponentClass

Partial Public Class BaseGraphy
#Region "获取层顶部和标高底部边界"
    ''' <summary>
    ''' Finds the highest and the lowest of the edge loops that GetTopDownFaceEdges returns, using
    ''' the Z of the first edge's start point as the height of a loop. If edges is Nothing, or the
    ''' first array is Nothing, the ByRef arguments are left as the caller passed them.
    ''' </summary>
    Public Shared Sub GetTopestLowestFaceEdge(ByVal elem As Element, ByRef maxHeightEdgeArr As EdgeArray, ByRef maxZ As Double, _
                                              ByRef minHeightEdgeArr As EdgeArray, ByRef minZ As Double)
        Dim edges As Collection = GetTopDownFaceEdges(m_doc, m_app, elem, False)
        If Not (edges Is Nothing) Then
            ' edges is a Collection of Collections of EdgeArray, indexed from 1. The first array
            ' seeds both extremes, so a single loop comes back as both the top and the bottom.
            maxHeightEdgeArr = edges.Item(1).Item(1)
            If (Not (maxHeightEdgeArr Is Nothing)) Then
                maxZ = maxHeightEdgeArr(0).AsCurve.GetEndPoint(0).Z
                minHeightEdgeArr = edges.Item(1).Item(1)
                If (Not (minHeightEdgeArr Is Nothing)) Then
                    minZ = minHeightEdgeArr(0).AsCurve.GetEndPoint(0).Z
                    Dim cur As Curve = Nothing
                    For Each coll As Collection In edges
                        Dim edgeArr As EdgeArray = Nothing
                        If coll.Count = 1 Then
                            edgeArr = coll(1)
                        Else
                            ' With several loops in one group, the first loop is kept unless a
                            ' later loop encloses more area than coll(1). The comparison is always
                            ' against coll(1), so the last such loop is kept. For example, areas
                            ' 10, 30, 20 keep the 20 loop, and if no loop exceeds 10 the first one
                            ' stays.
                            edgeArr = coll(1)
                            Dim lLineArcCol As Collection = CalcTransform.TransformEdgeArrayToLineArcCollection(coll(1))
                            Dim graph As CadLib.GraphicsBlock = Nothing
                            Graphics2D.GetGraphyByObjCol(lLineArcCol, graph)
                            For Each edgearr1 As EdgeArray In coll
                                Dim preLineArcCol As Collection = CalcTransform.TransformEdgeArrayToLineArcCollection(edgearr1)
                                Dim graph1 As CadLib.GraphicsBlock = Nothing
                                Graphics2D.GetGraphyByObjCol(preLineArcCol, graph1)
                                If graph.CalcArea < graph1.CalcArea Then
                                    edgeArr = edgearr1
                                End If
                            Next
                        End If

                        ' The comparisons are strict, so on a tie the earlier loop is kept. A loop
                        ' whose first edge yields no curve is skipped.
                        cur = edgeArr(0).AsCurve
                        If Not (cur Is Nothing) Then
                            If maxZ < cur.GetEndPoint(0).Z Then
                                maxZ = cur.GetEndPoint(0).Z
                                maxHeightEdgeArr = edgeArr
                            End If
                            If minZ > cur.GetEndPoint(0).Z Then
                                minZ = cur.GetEndPoint(0).Z
                                minHeightEdgeArr = edgeArr
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub
#End Region
#Region "装饰条和装饰线边"
    ''' <summary>
    ''' Wraps the group's detail curves into one graphics block through Graphics2D.GetGraphyByObjCol
    ''' and returns whatever that call fills into lineObjs.
    ''' </summary>
    Public Function GetDecorateObj(ByVal doc As Document, _
                                 ByVal app As Autodesk.Revit.ApplicationServices.Application, _
                                 ByVal elem As Element) As GraphicsBlock
        Dim lineObjs As GraphicsBlock = Nothing
        Graphics2D.GetGraphyByObjCol(GetDecorateEdge(doc, elem), lineObjs)
        Return lineObjs
    End Function
    ''' <summary>
    ''' Collects the Line and Arc geometry of the DetailLine and DetailArc members of a Group, in
    ''' member order; other member types and other curve kinds are skipped. A non-group element, or
    ''' a group without such curves, gives Nothing rather than an empty collection, so callers must
    ''' test for Nothing.
    ''' </summary>
    Public Function GetDecorateEdge(ByVal doc As Document, ByVal elm As Element) As Collection
        Dim tempCol As New Collection
        If TypeOf elm Is Group Then
            Dim ids As List(Of ElementId) = CType(elm, Group).GetMemberIds
            For Each idItem As ElementId In ids
                If TypeOf doc.GetElement(idItem) Is DetailLine Then
                    Dim detailLineElem As DetailLine = doc.GetElement(idItem)
                    ' Only members located by a LocationCurve contribute, and only their Line or
                    ' Arc geometry is added.
                    If TypeOf detailLineElem.Location Is LocationCurve Then
                        Dim cur As Curve = CType(detailLineElem.Location, LocationCurve).Curve
                        If TypeOf cur Is Line Then
                            tempCol.Add(CType(cur, Line))
                        ElseIf TypeOf cur Is Arc Then
                            tempCol.Add(CType(cur, Arc))
                        End If
                    End If
                ElseIf TypeOf doc.GetElement(idItem) Is DetailArc Then
                    Dim detailArcElem As DetailArc = doc.GetElement(idItem)
                    If TypeOf detailArcElem.Location Is LocationCurve Then
                        Dim cur As Curve = CType(detailArcElem.Location, LocationCurve).Curve
                        If TypeOf cur Is Line Then
                            tempCol.Add(CType(cur, Line))
                        ElseIf TypeOf cur Is Arc Then
                            tempCol.Add(CType(cur, Arc))
                        End If
                    End If
                End If
            Next
            If tempCol.Count <> 0 Then
                Return tempCol
            Else : Return Nothing
            End If

        End If
        Return Nothing
    End Function
#End Region
#Region "获取板层底部的面域"
    ''' <summary>
    ''' Returns a board's bottom outline, built once per element and then served from
    ''' colComponentAreaGraphy. The integer id is turned into its decimal string as the Collection
    ''' key, so Contains, the CStr lookup and Add all reach the same entry.
    ''' </summary>
    Public Shared Function GetBoardBottomAreaObj(ByVal boardElem As Element) As CadLib.GraphicsBlock
        If MemoryProperDataClass.colComponentAreaGraphy.Contains(boardElem.Id.IntegerValue) Then
            Return CType(MemoryProperDataClass.colComponentAreaGraphy(CStr(boardElem.Id.IntegerValue)), MemoryProperDataClass.ComponentAreaGraphy).areaGraphy
        Else
            Dim isExist As Boolean = False
            Dim areaObj As CadLib.GraphicsBlock = Nothing
            Dim bottomFace As Face = CalcGeometry3D.GetHostObjectBottomFace(boardElem)
            ' A planar bottom face is converted directly, and only the outer outline (areaObj) of
            ' the face-with-holes result is kept. A missing or non-planar face falls back to the
            ' first edge group from GetBoardEdgeColl1.
            If Not (bottomFace Is Nothing) AndAlso TypeOf bottomFace Is PlanarFace Then
                Dim graphHole As CptLib.GraphicsWithHole = CalcTransform.TransformFaceToAreaGraphy(bottomFace)
                If (Not (graphHole Is Nothing)) Then
                    areaObj = graphHole.areaObj
                    isExist = True
                End If
            Else
                Dim edgeCol As Collection = GetBoardEdgeColl1(PubModule.m_doc, PubModule.m_app, boardElem)
                Dim edgeArrayCol As Collection = Nothing
                If Not edgeCol Is Nothing AndAlso edgeCol.Count > 0 Then
                    edgeArrayCol = CType(edgeCol(1), Collection)
                End If
                ' isExist records whether the fallback conversion succeeded. When there are no
                ' edges, edgeArrayCol stays Nothing and is still passed on.
                isExist = Graphics2D.GetGraphyByObjCol(edgeArrayCol, areaObj)
            End If
            ' Collinear segments are merged before caching, so cached outlines are already
            ' simplified. A Nothing outline is cached with IsExist False, so later calls for this
            ' element do not retry.
            UnionAreaGraphyCollinearLines(areaObj)
            Dim tempComponentAreaGraphy As New MemoryProperDataClass.ComponentAreaGraphy
            tempComponentAreaGraphy.IsExist = isExist
            tempComponentAreaGraphy.areaGraphy = areaObj
            MemoryProperDataClass.colComponentAreaGraphy.Add(tempComponentAreaGraphy, boardElem.Id.IntegerValue)
            Return areaObj
        End If
    End Function
#End Region
#Region "合并用梁线和梁Id"
    ''' <summary>
    ''' Simplifies an outline in place: each run of consecutive segments that IsParallel reports as
    ''' parallel becomes one segment spanning the run, the area is rebuilt with ConstructAreaGraphy,
    ''' and the result passes through UionObjToUnion. A rebuild replaces areaObj only when it yields
    ''' something, so a failed step keeps the earlier shape. Shapes with two or fewer points or
    ''' members skip merging but still reach the final union step.
    ''' </summary>
    Public Shared Sub UnionAreaGraphyCollinearLines(ByRef areaObj As CadLib.GraphicsBlock)
        If areaObj Is Nothing Then Exit Sub
        If TypeOf areaObj Is CadLib.PolyLineBlock Then
            If CType(areaObj, CadLib.PolyLineBlock).ps.Length > 2 Then
                Dim lines As CadLib.PolyLineBlock() = Nothing
                Dim ptsArr As CadLib.PointDouble() = Nothing
                Dim ptLst As New CadLib.PointDouble
                Dim ptLast As New CadLib.PointDouble
                Dim i As Integer = 0
                Dim pts As CadLib.PointDouble() = CType(areaObj, CadLib.PolyLineBlock).ps
                For ii As Integer = 0 To pts.Length - 2
                    If ii + 1 > pts.Length - 1 Then
                        Exit For
                    End If
                    ' i is the index of the point that ends the last merged run, so segments
                    ' starting before it were already absorbed and are skipped. For example, with
                    ' points P0..P4 where P1-P2 is parallel to P0-P1 but P2-P3 is not, ii=0 merges
                    ' through i=2, ii=1 is skipped, and ii=2 starts a new run.
                    If i <> 0 AndAlso ii < i Then
                        Continue For
                    End If
                    ptLst = pts(ii)
                    ptLast = pts(ii + 1)
                    ' ptsArr collects both endpoints of every segment in the run, two slots per
                    ' segment, with the later endpoint in the lower slot.
                    If ptsArr Is Nothing Then
                        ReDim ptsArr(1)
                    Else
                        ReDim Preserve ptsArr(ptsArr.Length + 1)
                    End If
                    ptsArr(ptsArr.Length - 1) = ptLst
                    ptsArr(ptsArr.Length - 2) = ptLast
                    Dim hasParallel As Boolean = False
                    For nn As Integer = ii + 1 To pts.Length - 2
                        If nn + 1 > pts.Length - 1 Then
                            Exit For
                        End If
                        ' Each following segment is compared with the segment merged last, not the
                        ' first one, so a chain of pairwise-parallel segments merges as one run.
                        ' The first non-parallel segment ends the look-ahead.
                        If IsParallel(ptLst, ptLast, pts(nn), pts(nn + 1)) Then
                            hasParallel = True
                            ptLst = pts(nn)
                            ptLast = pts(nn + 1)
                            i = nn + 1
                            ReDim Preserve ptsArr(ptsArr.Length + 1)
                            ptsArr(ptsArr.Length - 1) = ptLst
                            ptsArr(ptsArr.Length - 2) = ptLast
                        Else
                            Exit For
                        End If
                    Next
                    ' A lone segment is kept as drawn. A merged run is handed to OrderLineArc
                    ' together with the run's first segment, and the new segment joins the first
                    ' and last entries of ptsArr as that call leaves them.
                    If hasParallel = False Then
                        If lines Is Nothing Then
                            ReDim lines(0)
                        Else
                            ReDim Preserve lines(lines.Length)
                        End If
                        lines(lines.Length - 1) = ConstructGraphy(ptLst, ptLast)
                    Else
                        OrderLineArc(ptsArr, ConstructGraphy(pts(ii), pts(ii + 1)))
                        If Not (ptsArr Is Nothing) AndAlso ptsArr.Length >= 2 Then
                            If lines Is Nothing Then
                                ReDim lines(0)
                            Else
                                ReDim Preserve lines(lines.Length)
                            End If
                            lines(lines.Length - 1) = ConstructGraphy(ptsArr(0), ptsArr(ptsArr.Length - 1))
                        End If
                    End If
                    ptsArr = Nothing
                Next
                If Not (lines Is Nothing) Then
                    ' This branch only holds straight segments, so no arcs are passed.
                    Dim areaObj2 As CadLib.GraphicsBlock = ConstructAreaGraphy(lines, Nothing)
                    If Not (areaObj2 Is Nothing) Then
                        areaObj = areaObj2
                    End If
                End If
            End If
        ElseIf TypeOf areaObj Is CadLib.UnionBlock Then
            ' For a UnionBlock, members are indexed from 1. Arcs are collected unchanged and never
            ' merged; line members are merged like the polyline segments above, using each
            ' member's begin and end points.
            If CType(areaObj, CadLib.UnionBlock).data.Count > 2 Then
                Dim lines As CadLib.PolyLineBlock() = Nothing
                Dim arcs As CadLib.ArcBlock() = Nothing
                Dim ptsArr As CadLib.PointDouble() = Nothing
                Dim ptLst As New CadLib.PointDouble
                Dim ptLast As New CadLib.PointDouble
                Dim i As Integer = 0
                Dim tempColl As Collection = CType(areaObj, CadLib.UnionBlock).data
                If Not (tempColl Is Nothing) AndAlso tempColl.Count > 0 Then
                    For ii As Integer = 1 To tempColl.Count
                        If TypeOf (tempColl(ii)) Is CadLib.ArcBlock Then
                            If arcs Is Nothing Then
                                ReDim arcs(0)
                            Else
                                ReDim Preserve arcs(arcs.Length)
                            End If
                            arcs(arcs.Length - 1) = CType(tempColl(ii), ArcBlock)
                            Continue For
                        End If
                        ' Here i is the index of the last member absorbed, so members up to and
                        ' including it are skipped.
                        If i <> 0 AndAlso ii <= i Then
                            Continue For
                        End If
                        CType(tempColl(ii), CadLib.GraphicsBlock).GetBegEndPoint(ptLst, ptLast)
                        If ptsArr Is Nothing Then
                            ReDim ptsArr(1)
                        Else
                            ReDim Preserve ptsArr(ptsArr.Length + 1)
                        End If
                        ptsArr(ptsArr.Length - 1) = ptLst
                        ptsArr(ptsArr.Length - 2) = ptLast
                        Dim hasParallel As Boolean = False
                        For nn As Integer = ii + 1 To tempColl.Count
                            If nn > tempColl.Count Then
                                Exit For
                            End If
                            Dim ptLst1 As CadLib.PointDouble = New CadLib.PointDouble
                            Dim ptLast1 As CadLib.PointDouble = New CadLib.PointDouble
                            CType(tempColl(nn), CadLib.GraphicsBlock).GetBegEndPoint(ptLst1, ptLast1)
                            ' An arc, or any non-parallel member, ends the run, so a merge never
                            ' spans an arc.
                            If Not GraphicsMathLib.ComponentMath.IsParallel(ptLst, ptLast, ptLst1, ptLast1) OrElse TypeOf tempColl(nn) Is CadLib.ArcBlock Then
                                Exit For
                            End If
                            hasParallel = True
                            ptLst = ptLst1
                            ptLast = ptLast1
                            i = nn
                            ReDim Preserve ptsArr(ptsArr.Length + 1)
                            ptsArr(ptsArr.Length - 1) = ptLst
                            ptsArr(ptsArr.Length - 2) = ptLast

                        Next
                        ' An unmerged line member is kept as the original block rather than
                        ' rebuilt from its points.
                        If hasParallel = False Then
                            If TypeOf tempColl(ii) Is PolyLineBlock Then
                                If lines Is Nothing Then
                                    ReDim lines(0)
                                Else
                                    ReDim Preserve lines(lines.Length)
                                End If
                                lines(lines.Length - 1) = CType(tempColl(ii), PolyLineBlock)
                            ElseIf TypeOf tempColl(ii) Is ArcBlock Then
                                If arcs Is Nothing Then
                                    ReDim arcs(0)
                                Else
                                    ReDim Preserve arcs(arcs.Length)
                                End If
                                arcs(arcs.Length - 1) = CType(tempColl(ii), ArcBlock)
                            End If
                        Else
                            OrderLineArc(ptsArr, CType(tempColl(ii), CadLib.GraphicsBlock))
                            If Not (ptsArr Is Nothing) AndAlso ptsArr.Length >= 2 Then
                                If lines Is Nothing Then
                                    ReDim lines(0)
                                Else
                                    ReDim Preserve lines(lines.Length)
                                End If
                                lines(lines.Length - 1) = ConstructGraphy(ptsArr(0), ptsArr(ptsArr.Length - 1))
                            End If
                        End If
                        ptsArr = Nothing
                    Next
                End If
                If Not (lines Is Nothing) Then
                    ' The rebuilt area combines the merged lines with the collected arcs. When
                    ' there are no line members, the original union is kept.
                    Dim areaObj2 As CadLib.GraphicsBlock = ConstructAreaGraphy(lines, arcs)
                    If Not (areaObj2 Is Nothing) Then
                        areaObj = areaObj2
                    End If
                End If
            End If
        End If
        Dim outArea As CadLib.GraphicsBlock = Nothing
        ' Runs for both shape kinds, whether or not anything was merged, and replaces areaObj only
        ' with a non-Nothing result.
        UionObjToUnion(areaObj, outArea)
        If Not (outArea Is Nothing) Then
            areaObj = outArea
        End If
    End Sub
#End Region
#Region "获取板层顶部的面域"

    ''' <summary>
    ''' Builds a board's top outline from the first edge group of GetBoardTopEdgeCol and merges
    ''' collinear segments. Unlike the bottom outline, it is recomputed on every call and never
    ''' cached. When there are no edges the result is Nothing.
    ''' </summary>
    Public Function GetBoardTopAreaObj(ByVal boardElem As Element) As CadLib.GraphicsBlock
        Dim edgeCol As Collection = GetBoardTopEdgeCol(PubModule.m_doc, PubModule.m_app, boardElem)
        If (edgeCol Is Nothing OrElse edgeCol.Count = 0) Then
            Return Nothing
        End If
        Dim coll As Collection = CType(edgeCol(1), Collection)
        Dim areaObj As CadLib.GraphicsBlock = Nothing
        Graphics2D.GetGraphyByObjCol(coll, areaObj)
        UnionAreaGraphyCollinearLines(areaObj)
        Return areaObj
    End Function
#End Region
#Region "获取墙面中线"
    ''' <summary>
    ''' Returns a wall's location graphic from GetLocationGraphy, cached in colComponentLineGraphy
    ''' under the element id string; a Nothing result is cached too.
    ''' </summary>
    Public Shared Function GetWallMidlineObj(ByVal elem As Element) As CadLib.GraphicsBlock
        If MemoryProperDataClass.colComponentLineGraphy.Contains(elem.Id.IntegerValue) Then
            Return CType(MemoryProperDataClass.colComponentLineGraphy(CStr(elem.Id.IntegerValue)), MemoryProperDataClass.ComponentLineGraphy).lineGraphy

        Else
            Dim itComponentLineGraphy As New MemoryProperDataClass.ComponentLineGraphy
            Dim lineObjs As CadLib.GraphicsBlock = Nothing
            GetLocationGraphy(PubModule.m_doc, PubModule.m_app, elem, lineObjs)
            itComponentLineGraphy.lineGraphy = lineObjs
            MemoryProperDataClass.colComponentLineGraphy.Add(itComponentLineGraphy, elem.Id.IntegerValue)
            Return itComponentLineGraphy.lineGraphy
        End If
    End Function
#End Region
#Region "构建墙层平面图"
    ''' <summary>
    ''' Builds a wall's plan area from its component location line and caches it in
    ''' colDecorateWallAreaGraphy, a collection separate from the board and girder cache. The
    ''' element must be a Wall, or the cast throws.
    ''' </summary>
    Public Shared Function ConstructWallAreaObj(ByVal elem As Element) As CadLib.GraphicsBlock
        If MemoryProperDataClass.colDecorateWallAreaGraphy.Contains(elem.Id.IntegerValue) Then
            Return CType(MemoryProperDataClass.colDecorateWallAreaGraphy(CStr(elem.Id.IntegerValue)), MemoryProperDataClass.ComponentAreaGraphy).areaGraphy
        Else
            Dim itComponentAreaGraphy As New MemoryProperDataClass.ComponentAreaGraphy
            Dim graphLine As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, elem)
            ' Wall.Width is in Revit's internal feet. Multiplying by 304.8 gives millimetres, the
            ' value is halved, and the Integer assignment rounds it: 0.65617 ft becomes 200.0 mm,
            ' then 100.
            Dim offset As Integer = CType(elem, Wall).Width * 304.8 / 2
            itComponentAreaGraphy.areaGraphy = GetAreaObj(graphLine, offset)
            MemoryProperDataClass.colDecorateWallAreaGraphy.Add(itComponentAreaGraphy, elem.Id.IntegerValue)
            Return itComponentAreaGraphy.areaGraphy
        End If
    End Function
#End Region

#Region "构建梁平面图"
    ''' <summary>
    ''' Builds a girder's plan area from its component location line, using half the value
    ''' GetGriderHeight writes into zB1 as the offset. The area is cached in colComponentAreaGraphy,
    ''' which also holds board bottom outlines; entries stay apart because element ids differ.
    ''' </summary>
    Public Shared Function ConstructGirderAreaObj(ByVal girder As Element) As CadLib.GraphicsBlock
        If MemoryProperDataClass.colComponentAreaGraphy.Contains(girder.Id.IntegerValue) Then
            Return CType(MemoryProperDataClass.colComponentAreaGraphy(CStr(girder.Id.IntegerValue)), MemoryProperDataClass.ComponentAreaGraphy).areaGraphy
        Else
            Dim itComponentAreaGraphy As New MemoryProperDataClass.ComponentAreaGraphy
            Dim graphLine As CadLib.GraphicsBlock = ElevationLib.MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, girder)
            Dim zB1 As Integer = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girder, 0.0, zB1, m_app)
            ' zB1 / 2 is a Double, and CType rounds halves to even: 301 gives 150 and 303 gives
            ' 152.
            Dim offset As Integer = CType(zB1 / 2, Integer)
            itComponentAreaGraphy.areaGraphy = GetAreaObj(graphLine, offset)
            MemoryProperDataClass.colComponentAreaGraphy.Add(itComponentAreaGraphy, girder.Id.IntegerValue)
            Return itComponentAreaGraphy.areaGraphy
        End If
    End Function

    ''' <summary>
    ''' Takes the location line from the caller. On a cache hit with isRemove True, the area is
    ''' rebuilt from location and replaces the cached entry; with isRemove False the cached area is
    ''' returned and location is ignored. On a miss the area is built from location and cached,
    ''' whatever isRemove is.
    ''' </summary>
    Public Shared Function ConstructGirderAreaObj(ByVal girder As Element, ByVal location As CadLib.GraphicsBlock, ByVal isRemove As Boolean) As CadLib.GraphicsBlock
        If MemoryProperDataClass.colComponentAreaGraphy.Contains(girder.Id.IntegerValue) Then
            Dim itComponentAreaGraphy As New MemoryProperDataClass.ComponentAreaGraphy
            If isRemove Then
                itComponentAreaGraphy = New MemoryProperDataClass.ComponentAreaGraphy
                Dim zB1 As Integer = 0
                ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girder, 0.0, zB1, m_app)
                Dim offset As Integer = CType(zB1 / 2, Integer)
                itComponentAreaGraphy.areaGraphy = GetAreaObj(location, offset)
                ' Remove must come before Add, because Collection.Add throws when the key already
                ' exists.
                MemoryProperDataClass.colComponentAreaGraphy.Remove(CStr(girder.Id.IntegerValue))
                MemoryProperDataClass.colComponentAreaGraphy.Add(itComponentAreaGraphy, girder.Id.IntegerValue)
            Else
                itComponentAreaGraphy = CType(MemoryProperDataClass.colComponentAreaGraphy(CStr(girder.Id.IntegerValue)), MemoryProperDataClass.ComponentAreaGraphy)
            End If
            Return itComponentAreaGraphy.areaGraphy
        Else
            Dim itComponentAreaGraphy As New MemoryProperDataClass.ComponentAreaGraphy
            Dim zB1 As Integer = 0
            ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girder, 0.0, zB1, m_app)
            Dim offset As Integer = CType(zB1 / 2, Integer)
            itComponentAreaGraphy.areaGraphy = GetAreaObj(location, offset)
            MemoryProperDataClass.colComponentAreaGraphy.Add(itComponentAreaGraphy, girder.Id.IntegerValue)
            Return itComponentAreaGraphy.areaGraphy
        End If
    End Function
    ''' <summary>
    ''' Builds a girder area from a location first extended by
    ''' GirderBase.ConstructBigGirderLocationGraphy against crossing girders and poles. The result
    ''' is neither read from nor stored in any cache. The height is held as a Double, so halving
    ''' here does no Integer rounding: 301 gives 150.5.
    ''' </summary>
    Public Shared Function ConstructExtensionGirderAreaObj(ByVal girder As Element, ByVal location As CadLib.GraphicsBlock, _
                                                           ByVal colCrossGirder As Collection, _
                                                           ByVal poleObjs As CadLib.GraphicsBlock()) As CadLib.GraphicsBlock
        Dim locationObj As CadLib.GraphicsBlock = GirderBase.ConstructBigGirderLocationGraphy(girder, location, colCrossGirder, poleObjs, True)
        Dim heightZ As Double = 0
        ElevationLib.MemoryProperDataClass.GetGriderHeight(m_doc, girder, 0, heightZ, m_app)
        Return GetAreaObj(locationObj, heightZ / 2)
    End Function

    ''' <summary>
    ''' The wall counterpart: extends the location with
    ''' WallBase.ConstructWallExtensionLocationGraphy, then uses half the thickness from
    ''' GetWallPlyByType as the offset. It is not cached either.
    ''' </summary>
    Public Shared Function ConstructExtensionWallAreaObj(ByVal wall As Element, ByVal location As CadLib.GraphicsBlock, _
                                                           ByVal colCrossWall As Collection, _
                                                           ByVal poleObjs As CadLib.GraphicsBlock()) As CadLib.GraphicsBlock

        Dim locationObj As CadLib.GraphicsBlock = WallBase.ConstructWallExtensionLocationGraphy(wall, location, colCrossWall, poleObjs)
        Dim ply As Double = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
        Return GetAreaObj(locationObj, ply / 2)
    End Function
#End Region
End Class
