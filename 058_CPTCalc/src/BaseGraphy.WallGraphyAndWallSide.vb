' Turns Revit walls and wall-like family instances into 2D CadLib outlines and pulls out their
' side edges. It also holds helpers that compare the directions of two components' lines and test
' how a girder meets a sloped board. A wall outline comes from a midline plus half a thickness,
' both passed to GetAreaObj. The single-argument GetWallGraphy caches that result per element id
' in the shared colComponentAreaGraphy, so later calls return the stored block instead of
' rebuilding it. The side-extraction methods build an outline, break a closed polyline into
' consecutive edges (or take the members of a union block) and keep only the edges parallel to a
' reference line of the component. Several methods read the class-level m_doc and m_app instead of
' taking a document argument.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.ApplicationServices.Application
Imports Autodesk.Revit.Creation.Application
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Architecture
Imports Autodesk.Revit.DB.ExtensibleStorage
Imports Autodesk.Revit.DB.Mechanical
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.UI.Selection
Imports CadLib
Imports CadLib.MathClass
Imports ComponentLib
Imports ElevationLib
Imports Graphics2DLib
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.Graphics2DTransFundation
Imports GraphicsMathLib.MathClass
Imports System.Math

Partial Public Class BaseGraphy

    ''' <summary>
    ''' 获取墙图形
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetWallGraphy(ByVal elem As Element) As CadLib.GraphicsBlock
        ' Outlines are cached per element, keyed by its integer id and read back through the
        ' string form of that id, so each wall is built only once. Nothing here removes or
        ' refreshes an entry if the wall changes afterwards.
        If ElevationLib.MemoryProperDataClass.colComponentAreaGraphy.Contains(elem.Id.IntegerValue) Then
            Dim memoryData As ElevationLib.MemoryProperDataClass.ComponentAreaGraphy = ElevationLib.MemoryProperDataClass.colComponentAreaGraphy(CStr(elem.Id.IntegerValue))
            Return memoryData.areaGraphy
        Else
            ' On a cache miss the outline is built from the wall midline and half the type
            ' thickness, then stored before it is returned. CInt rounds half to even, so a
            ' thickness of 245 gives 122.5 and then 122.
            Dim memoryData As New ElevationLib.MemoryProperDataClass.ComponentAreaGraphy
            Dim gbs As CadLib.GraphicsBlock = BaseGraphy.GetWallMidlineObj(elem)
            Dim ply As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
            memoryData.areaGraphy = BaseGraphy.GetAreaObj(gbs, CInt(CDbl(ply) / 2.0))
            ElevationLib.MemoryProperDataClass.colComponentAreaGraphy.Add(memoryData, elem.Id.IntegerValue)
            Return memoryData.areaGraphy
        End If
    End Function


    ''' <summary>
    ''' 获取墙图形
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetWallGraphy(ByVal elem As Element, ByVal obj As CadLib.GraphicsBlock) As CadLib.GraphicsBlock
        ' Uses a line supplied by the caller but still reads the thickness from the wall type.
        ' Unlike the single-argument overload, it neither reads nor writes the cache.
        Dim ply As Double = ElevationLib.MemoryProperDataClass.GetWallPlyByType(m_doc, elem)
        Return BaseGraphy.GetAreaObj(obj, CInt(CDbl(ply) / 2.0))
    End Function
    ''' <summary>
    ''' 获取墙图形
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetWallGraphy(ByVal elem As Element, ByVal ply As Double) As CadLib.GraphicsBlock
        ' Uses the thickness supplied by the caller with the wall's own midline. The cache is not
        ' touched, so outlines built with other thicknesses never replace the stored one.
        Return BaseGraphy.GetAreaObj(BaseGraphy.GetWallMidlineObj(elem), CInt(CDbl(ply) / 2.0))
    End Function
    ''' <summary>
    ''' 获取墙图形
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    Public Shared Function GetWallGraphy(ByVal elem As Element, ByVal obj As CadLib.GraphicsBlock, ByVal ply As Double) As CadLib.GraphicsBlock
        ' elem is not read here; the outline depends only on obj and ply.
        Return BaseGraphy.GetAreaObj(obj, CInt(CDbl(ply) / 2.0))
    End Function
    '获取实体location边中心直线
    Public Shared Function GetLocationGraphy(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element, ByRef Obj As CadLib.GraphicsBlock) As Boolean
        '获取实体location边中心直线(不含锚固)
        If TypeOf elm.Location Is LocationCurve Then
            ' Walls go through GetDEdgeFromInstanceLocatioin, which shifts the location line
            ' between the two surface layers. Other curve-located elements use the location
            ' graphic from Graphics2D. In both cases the result is handed back through the ByRef
            ' Obj.
            If TypeOf elm Is Wall Then
                Dim edgeCol As Collection = GetDEdgeFromInstanceLocatioin(doc, app, elm)
                If edgeCol Is Nothing Then
                    Return False
                End If
                Graphics2D.GetGraphyByObjCol(edgeCol, Obj)
                Return True
            Else
                Obj = Graphics2D.GetLocationGraphy(m_doc, m_app, elm)
                Return Obj IsNot Nothing
            End If
        Else '如果没有location信息，建立临时location
            ' Without a location curve, the centre line is rebuilt from the element's outline.
            ' Edges whose length is within 2 of the girder height are treated as the ends and
            ' dropped, and then the first remaining side is moved halfway toward the second.
            Dim graphyObj As CadLib.GraphicsBlock = Nothing
            Call Graphics2D.GetGraphy(doc, app, elm, graphyObj)
            If graphyObj Is Nothing Then
                Return False
            End If
            Dim girderHeight As Double = 0
            Call MemoryProperDataClass.GetGriderHeight(doc, elm, 0, girderHeight, app)
            Dim areaObjCol As Collection = TransAreaobjToLineObj(graphyObj)   '返回四条边，取x边
            If areaObjCol Is Nothing OrElse areaObjCol.Count = 0 Then
                Return False
            End If
            Dim newObjCol As New Collection
            Dim curveData As CadLib.GraphicsBlock
            For Each curveData In areaObjCol
                Dim curLen As Double = curveData.CalcLen
                ' Example: a 6000 by 300 outline with girder height 300 gives edges 6000, 300,
                ' 6000, 300. Both 300 edges are skipped, leaving the two long sides. A square of
                ' side 300 would lose all four edges and fail the count check below.
                If Math.Abs(curLen - girderHeight) < 2 Then
                    Continue For
                End If
                newObjCol.Add(curveData)
            Next

            ' Exactly two sides must remain; any other count, such as from a non-rectangular
            ' outline, returns False.
            If newObjCol.Count <> 2 Then
                Return False
            End If
            Dim firLineObj As CadLib.GraphicsBlock = CType(newObjCol.Item(1), CadLib.GraphicsBlock)
            Dim lastLineObj As CadLib.GraphicsBlock = CType(newObjCol.Item(2), CadLib.GraphicsBlock)
            Dim move_pt As New CadLib.PointDouble
            Dim last_pt As New CadLib.PointDouble
            ' Only the start point of the second side is used, as the target toward which the
            ' first side is moved.
            lastLineObj.GetBegEndPoint(move_pt, last_pt)

            ' GetTowObjDist returns -1 for mismatched types and 0 for types it does not handle, so
            ' the check below rejects both, as well as coincident sides. In the 6000 by 300 case,
            ' len is 300 and the first side moves 150 toward the second, landing on the centre
            ' line.
            Dim len As Double = BaseGraphy.GetTowObjDist(firLineObj, lastLineObj)
            If len <= 0 Then
                Return False
            End If
            Obj = GraphicsMathLib.LayerObjectClass.GetMoveObj(firLineObj, len / 2, move_pt)
            If Obj Is Nothing Then
                Return False
            End If
            Return True
        End If
    End Function
    ''' <summary>
    ''' 两平行线距离
    ''' </summary>
    ''' <param name="obj1"></param>
    ''' <param name="obj2"></param>
    ''' <returns></returns>
    Public Shared Function GetTowObjDist(ByVal obj1 As CadLib.GraphicsBlock, ByVal obj2 As CadLib.GraphicsBlock) As Double
        ' Mixed types return -1. A first object that is neither a polyline nor an arc reaches the
        ' end of the function and returns the default Double value 0.
        If TypeOf (obj1) Is CadLib.PolyLineBlock Then
            If TypeOf (obj2) Is CadLib.PolyLineBlock Then
                ' For two polylines, the result is the distance from the first point of obj2 to
                ' the line through the first two points of obj1. This equals the gap between the
                ' lines only when they are parallel, as the summary assumes.
                Dim ps1 As CadLib.PointDouble = CType(obj1, CadLib.PolyLineBlock).ps(0)
                Dim ps2 As CadLib.PointDouble = CType(obj1, CadLib.PolyLineBlock).ps(1)
                Dim ps3 As CadLib.PointDouble = CType(obj2, CadLib.PolyLineBlock).ps(0)
                Dim ps4 As CadLib.PointDouble = CType(obj2, CadLib.PolyLineBlock).ps(1)
                Return GraphicsMathLib.ComponentMath.GetPtToLine(ps1, ps2, ps3)
            Else
                Return -1
            End If
        ElseIf TypeOf (obj1) Is CadLib.ArcBlock Then
            If TypeOf (obj2) Is CadLib.ArcBlock Then
                ' For arcs, each radius is derived from the block's bounding rectangle, so the
                ' result is the radial gap between concentric arcs; for example, radii 5000 and
                ' 4700 give 300.
                Dim arcR1 As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                Dim arcR2 As Double = GraphicsMathLib.ComponentMath.GetRadiusByMbr(obj2.DblMbr)
                Return Math.Abs(arcR1 - arcR2)
            Else
                Return -1
            End If
        End If
    End Function

    ''' <summary>
    ''' Expects elm to be a Wall whose Location is a LocationCurve, as GetLocationGraphy checks
    ''' before calling. The cast to Wall and the use of TryCast's result assume this.
    ''' </summary>
    Public Shared Function GetDEdgeFromInstanceLocatioin(ByVal doc As Document, ByVal app As Autodesk.Revit.ApplicationServices.Application, ByVal elm As Element) As Collection
        Dim colEdges As New Collection
        Dim direVect As XYZ = CType(elm, Wall).Orientation
        Dim outsidPly As Double = 0
        Dim insidPly As Double = 0
        Call MemoryProperDataClass.GetWallUDSurfacePly(doc, elm, outsidPly, insidPly)
        ' The surface plies are treated as millimetres and Revit coordinates are in feet, hence
        ' the division by 304.8. Example: outer 50 and inner 20 give diff 30 and len 15 mm, about
        ' 0.049 ft.
        Dim len As Double = Math.Abs(outsidPly - insidPly) / 2 / 304.8
        Dim diff As Double = outsidPly - insidPly
        If elm.Location Is Nothing Then
            Return Nothing
        End If
        Dim curve As Curve = TryCast(elm.Location, LocationCurve).Curve
        If TypeOf curve Is Line Then
            Dim x As Double = curve.GetEndPoint(0).X
            Dim y As Double = curve.GetEndPoint(0).Y
            Dim z As Double = curve.GetEndPoint(0).Z
            Dim x2 As Double = curve.GetEndPoint(1).X
            Dim y2 As Double = curve.GetEndPoint(1).Y
            Dim z2 As Double = curve.GetEndPoint(1).Z
            ' Wall.Orientation points toward the wall's exterior, so the line moves away from the
            ' thicker surface layer by half the difference; with diff 30 it shifts 15 mm inward.
            ' When diff is zero, len is zero and the else branch gives back the line unchanged.
            If diff > 0 Then
                Dim newPt As New XYZ(x - len * direVect.X, y - len * direVect.Y, z - len * direVect.Z)
                Dim newPt2 As New XYZ(x2 - len * direVect.X, y2 - len * direVect.Y, z2 - len * direVect.Z)
                Dim line As Line = Line.CreateBound(newPt, newPt2)
                Call colEdges.Add(line)
            Else
                Dim newPt As New XYZ(x + len * direVect.X, y + len * direVect.Y, z + len * direVect.Z)
                Dim newPt2 As New XYZ(x2 + len * direVect.X, y2 + len * direVect.Y, z2 + len * direVect.Z)
                Dim line As Line = Line.CreateBound(newPt, newPt2)
                Call colEdges.Add(line)
            End If
            Return colEdges
        ElseIf TypeOf curve Is Arc Then
            ' Arc walls are returned with their location curve as it is, with no offset. Any other
            ' curve type gives Nothing.
            Call colEdges.Add(CType(curve, Arc))
            Return colEdges
        End If


        Return Nothing
    End Function
    ''' <summary>
    ''' 判断斜板是否开洞
    ''' </summary>
    ''' <param name="board"></param>
    ''' <param name="boardXs"></param>
    ''' <param name="crossGirder"></param>
    ''' <returns></returns>
    Public Function IsSlantedBoardSubstractGirder(ByVal board As Element, ByVal boardXs As Double, ByVal crossGirder As Element) As Boolean
        ' A boardXs within PRECISION of 1 leaves isNotSlanted False and returns True at once, with
        ' no geometry test. Only other values go on to the checks below.
        Dim isNotSlanted As Boolean = False
        If Math.Abs(boardXs - 1) >= PRECISION Then
            isNotSlanted = True
        End If
        If isNotSlanted = False Then Return True
        Dim topFace As Face = CalcGeometry3D.GetHostObjectTopFace(board)
        ' A board that the girder's solid does not touch returns False. The top face is fetched
        ' before this test but only used after it.
        If Intersect.IsSolidIntersect(crossGirder, board) = False Then Return False
        ' When the face is not planar, or the girder has no location curve, an intersecting pair
        ' returns True without the angle test.
        If topFace IsNot Nothing AndAlso TypeOf topFace Is PlanarFace AndAlso crossGirder.Location IsNot Nothing AndAlso TypeOf crossGirder.Location Is LocationCurve Then
            Dim curve As Curve = CType(crossGirder.Location, LocationCurve).Curve
            Dim asSub As XYZ = curve.GetEndPoint(1) - curve.GetEndPoint(0)
            ' The normal is sampled at the face's parameter midpoint; for a planar face it is the
            ' same at every point.
            Dim topFaceNormalDir As XYZ = topFace.ComputeNormal(New UV(0.5, 0.5))
            Dim csAngle As Double = asSub.AngleTo(topFaceNormalDir)
            ' AngleTo gives 0 to π. The first test rejects angles of π/2+0.02 and above. The
            ' second test, on the reversed vector (angle π minus a), rejects angles of π/2-0.02
            ' and below. Together they pass only a girder axis within 0.02 rad of perpendicular to
            ' the normal, that is, lying along the face. Example: a = 1.2 passes the first test,
            ' but the reversed angle 1.94 fails the second.
            If Not Math.Abs(csAngle - PI / 2) < 0.02 AndAlso Not csAngle < PI / 2 Then Return False
            asSub = asSub.Negate
            csAngle = asSub.AngleTo(topFaceNormalDir)
            If Not Math.Abs(csAngle - PI / 2) < 0.02 AndAlso Not csAngle < PI / 2 Then Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 判断curElem是否比otherElem大，如果相等就返回False
    ''' </summary>
    ''' <param name="curElem"></param>
    ''' <param name="otherElem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsBigger(ByVal curElem As Element, ByVal otherElem As Element, Optional ByRef isEqual As Boolean = False) As Boolean
        ' Both components must resolve to a line graphic with zero area. A missing graphic or a
        ' closed outline makes the method return False before any angle is measured.
        Dim curLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, curElem)
        If curLineGraphy Is Nothing Then Return False
        If curLineGraphy.CalcArea > 0 Then Return False
        Dim curLineGraphyBegPt As New PointDouble
        Dim curLineGraphyEndPt As New PointDouble
        curLineGraphy.GetBegEndPoint(curLineGraphyBegPt, curLineGraphyEndPt)
        Dim otherLineGraphy As GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, otherElem)
        If otherLineGraphy Is Nothing Then Return False
        If otherLineGraphy.CalcArea > 0 Then Return False
        Dim otherLineGraphyBegPt As New PointDouble
        Dim otherLineGraphyEndPt As New PointDouble
        otherLineGraphy.GetBegEndPoint(otherLineGraphyBegPt, otherLineGraphyEndPt)

        ' Each line's angle is taken between the intersection point and whichever endpoint does
        ' not coincide with it.
        Dim interPt As PointDouble = GetTowLineIntersecPt(curLineGraphyBegPt, curLineGraphyEndPt, otherLineGraphyBegPt, otherLineGraphyEndPt)
        Dim curLineAngle As Double = 0
        If IsSamePoint(curLineGraphyBegPt, interPt) Then
            curLineAngle = GetLineAngle(curLineGraphyEndPt, interPt)
        Else
            curLineAngle = GetLineAngle(curLineGraphyBegPt, interPt)
        End If
        ' Angles are folded into 0 to 180 so that opposite directions compare as the same line;
        ' for example, 270 becomes 90 and 200 becomes 20.
        If curLineAngle >= 360 Then curLineAngle -= 360
        If curLineAngle >= 180 Then curLineAngle -= 180
        Dim otherLineAngle As Double = 0
        If IsSamePoint(otherLineGraphyBegPt, interPt) Then
            otherLineAngle = GetLineAngle(otherLineGraphyEndPt, interPt)
        Else
            otherLineAngle = GetLineAngle(otherLineGraphyBegPt, interPt)
        End If
        If otherLineAngle >= 360 Then otherLineAngle -= 360
        If otherLineAngle >= 180 Then otherLineAngle -= 180
        ' isEqual is only ever set to True here, so callers must pass it in as False. The
        ' comparison below has no tolerance, so a difference under 0.00001 sets isEqual and can
        ' still return True when curLineAngle is the larger.
        If Math.Abs(curLineAngle - otherLineAngle) < 0.00001 Then
            isEqual = True
        End If
        If curLineAngle > otherLineAngle Then
            Return True
        Else
            Return False
        End If
    End Function
#Region "获取墙面"
    ''' <summary>
    ''' Returns a Collection of the outline edges parallel to the component's line graphic. It
    ''' returns Nothing when no outline can be built or when the outline is neither a polyline nor a
    ''' union block.
    ''' </summary>
    Public Function GetWallSideObj(ByVal wall As Element, ByVal IsDeco As Boolean) As Collection
        Dim wallObj As CadLib.GraphicsBlock = Nothing
        If TypeOf wall Is Wall Then
            ' IsDeco builds the outline through ConstructWallAreaObj; otherwise the cached outline
            ' from GetWallGraphy is used.
            If IsDeco Then
                wallObj = ConstructWallAreaObj(wall)
            Else
                wallObj = GetWallGraphy(wall)
            End If

        ElseIf TypeOf wall Is FamilyInstance Then
            Dim girderHeight As Integer = 0
            ' Family instances are widened by half the girder height around their line graphic.
            ' The halving goes through CInt, so 250 gives 125 and 25 gives 12.
            Call MemoryProperDataClass.GetGriderHeight(m_doc, wall, 0, girderHeight, m_app)
            wallObj = GetAreaObj(MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall), CInt(girderHeight / 2))
        End If

        If wallObj Is Nothing Then Return Nothing

        Dim lineObj As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        If TypeOf wallObj Is CadLib.PolyLineBlock Then
            Dim areaObj As CadLib.PolyLineBlock = CType(wallObj, CadLib.PolyLineBlock)
            Dim retCol As New Collection
            ' The loop reads ps as a closed ring whose last point repeats the first. With points
            ' p0, p1, p2, p3, p0 it builds p0p1, p1p2, p2p3 and, on the final pass, p3p0, so
            ' ps(Length-1) itself is never read.
            For i As Integer = 0 To areaObj.ps.Length - 2
                Dim tempObj As CadLib.GraphicsBlock
                If i < areaObj.ps.Length - 2 Then
                    tempObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaObj.ps(i), areaObj.ps(i + 1))
                Else
                    tempObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaObj.ps(i), areaObj.ps(0))
                End If

                ' Only edges parallel to the line graphic are kept, which drops the end edges of a
                ' wall outline.
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempObj, lineObj) Then
                    Call retCol.Add(tempObj)
                End If
            Next
            Return retCol
        ElseIf TypeOf wallObj Is CadLib.UnionBlock Then
            Dim unionObj As CadLib.UnionBlock = CType(wallObj, CadLib.UnionBlock)
            Dim retCol As New Collection
            ' A union outline is already split into members, which are filtered directly.
            For Each obj As CadLib.GraphicsBlock In unionObj.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(obj, lineObj) Then
                    Call retCol.Add(obj)
                End If
            Next
            Return retCol
        Else
            Return Nothing
        End If

    End Function

    ''' <summary>
    ''' Uses the same edge extraction as GetWallSideObj, with three differences. Family instances
    ''' use their stored area graphic, parallelism is tested against GetMidLine, and the result is
    ''' an array grown one slot at a time. With no parallel edge it returns Nothing, not an empty
    ''' array.
    ''' </summary>
    Public Function GetWallSideParallelMidLine(ByVal wall As Element, ByVal IsDeco As Boolean) As CadLib.GraphicsBlock()
        Dim wallObj As CadLib.GraphicsBlock = Nothing
        If TypeOf wall Is Wall Then
            If IsDeco Then '装饰面以结构面为准
                wallObj = ConstructWallAreaObj(wall)
            Else
                wallObj = GetWallGraphy(wall)
            End If
        ElseIf TypeOf wall Is FamilyInstance Then
            Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, wall, wallObj)
        End If
        If wallObj Is Nothing Then Return Nothing
        Dim retObjArys As CadLib.GraphicsBlock() = Nothing
        Dim lineObj As CadLib.GraphicsBlock = GetMidLine(m_doc, m_app, wall)
        If TypeOf wallObj Is CadLib.PolyLineBlock Then
            Dim areaObj As CadLib.PolyLineBlock = CType(wallObj, CadLib.PolyLineBlock)
            For i As Integer = 0 To areaObj.ps.Length - 2
                Dim tempObj As CadLib.GraphicsBlock
                If i < areaObj.ps.Length - 2 Then
                    tempObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaObj.ps(i), areaObj.ps(i + 1))
                Else
                    tempObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaObj.ps(i), areaObj.ps(0))
                End If
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempObj, lineObj) Then
                    If retObjArys Is Nothing Then
                        ' ReDim Preserve to the current Length adds exactly one slot, so each new
                        ' edge goes in the last index.
                        ReDim retObjArys(0)
                    Else
                        ReDim Preserve retObjArys(retObjArys.Length)
                    End If
                    retObjArys(retObjArys.Length - 1) = tempObj
                End If
            Next
            Return retObjArys
        ElseIf TypeOf wallObj Is CadLib.UnionBlock Then
            Dim unionObj As CadLib.UnionBlock = CType(wallObj, CadLib.UnionBlock)
            Dim retCol As New Collection
            For Each obj As CadLib.GraphicsBlock In unionObj.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(obj, lineObj) Then
                    If retObjArys Is Nothing Then
                        ReDim retObjArys(0)
                    Else
                        ReDim Preserve retObjArys(retObjArys.Length)
                    End If
                    retObjArys(retObjArys.Length - 1) = obj
                End If
            Next
            Return retObjArys
        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Takes the wall thickness from the caller. ply is used only for non-decorative walls, through
    ''' the uncached GetWallGraphy overload. Edges are compared against the component line graphic
    ''' instead of GetMidLine.
    ''' </summary>
    Public Function GetWallSideParallelMidLine(ByVal wall As Element, ByVal ply As Double, ByVal IsDeco As Boolean) As CadLib.GraphicsBlock()
        Dim wallObj As CadLib.GraphicsBlock = Nothing
        If TypeOf wall Is Wall Then
            If IsDeco Then '装饰面以结构面为准
                wallObj = ConstructWallAreaObj(wall)
            Else
                wallObj = GetWallGraphy(wall, ply)
            End If
        ElseIf TypeOf wall Is FamilyInstance Then
            Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, wall, wallObj)
        End If
        If wallObj Is Nothing Then Return Nothing
        Dim retObjArys As CadLib.GraphicsBlock() = Nothing
        Dim lineObj As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        If TypeOf wallObj Is CadLib.PolyLineBlock Then
            Dim areaObj As CadLib.PolyLineBlock = CType(wallObj, CadLib.PolyLineBlock)
            For i As Integer = 0 To areaObj.ps.Length - 2
                Dim tempObj As CadLib.GraphicsBlock
                If i < areaObj.ps.Length - 2 Then
                    tempObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaObj.ps(i), areaObj.ps(i + 1))
                Else
                    tempObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaObj.ps(i), areaObj.ps(0))
                End If
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempObj, lineObj) Then
                    If retObjArys Is Nothing Then
                        ReDim retObjArys(0)
                    Else
                        ReDim Preserve retObjArys(retObjArys.Length)
                    End If
                    retObjArys(retObjArys.Length - 1) = tempObj
                End If
            Next
            Return retObjArys
        ElseIf TypeOf wallObj Is CadLib.UnionBlock Then
            Dim unionObj As CadLib.UnionBlock = CType(wallObj, CadLib.UnionBlock)
            Dim retCol As New Collection
            For Each obj As CadLib.GraphicsBlock In unionObj.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(obj, lineObj) Then
                    If retObjArys Is Nothing Then
                        ReDim retObjArys(0)
                    Else
                        ReDim Preserve retObjArys(retObjArys.Length)
                    End If
                    retObjArys(retObjArys.Length - 1) = obj
                End If
            Next
            Return retObjArys
        Else
            Return Nothing
        End If


    End Function
    ''' <summary>
    ''' For walls, extends the midline with GetExtendWallLocation using colCrossTWall, then rebuilds
    ''' the outline from that extended line instead of using the cached one.
    ''' </summary>
    Public Function GetWallSideParallelMidLine(ByVal wall As Element, ByVal IsDeco As Boolean, ByVal colCrossTWall As Collection) As CadLib.GraphicsBlock()
        Dim wallObj As CadLib.GraphicsBlock = Nothing
        Dim lineObj As CadLib.GraphicsBlock = MemoryProperDataClass.GetComponentLineGraphy(m_doc, m_app, wall)
        If TypeOf wall Is Wall Then
            Dim ply As Double = 0
            If IsDeco Then '装饰面以结构面为准
                ' For decorative faces the thickness is the wall's Width converted from feet to
                ' millimetres and rounded. For example, 0.656 ft gives 199.95 and then 200, so the
                ' outline is offset 100 to each side.
                ply = CInt(CType(wall, Wall).Width * 304.8)
            Else
                ply = MemoryProperDataClass.GetWallPlyByType(m_doc, wall)
            End If
            ' For walls, lineObj is replaced by the extended midline, so the parallel test uses
            ' the same line the outline was built from. Family instances keep the component line
            ' graphic read above.
            lineObj = BaseGraphy.GetWallMidlineObj(wall)
            lineObj = BaseGraphy.GetExtendWallLocation(lineObj, wall, colCrossTWall)
            wallObj = GetAreaObj(lineObj, CInt(ply / 2))
        ElseIf TypeOf wall Is FamilyInstance Then
            Call MemoryProperDataClass.GetComponentAreaGraphy(m_doc, m_app, wall, wallObj)
        End If
        If wallObj Is Nothing Then Return Nothing
        Dim retObjArys As CadLib.GraphicsBlock() = Nothing
        If TypeOf wallObj Is CadLib.PolyLineBlock Then
            Dim areaObj As CadLib.PolyLineBlock = CType(wallObj, CadLib.PolyLineBlock)
            For i As Integer = 0 To areaObj.ps.Length - 2
                Dim tempObj As CadLib.GraphicsBlock
                If i < areaObj.ps.Length - 2 Then
                    tempObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaObj.ps(i), areaObj.ps(i + 1))
                Else
                    tempObj = GraphicsMathLib.LayerObjectClass.ConstructGraphy(areaObj.ps(i), areaObj.ps(0))
                End If
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(tempObj, lineObj) Then
                    If retObjArys Is Nothing Then
                        ReDim retObjArys(0)
                    Else
                        ReDim Preserve retObjArys(retObjArys.Length)
                    End If
                    retObjArys(retObjArys.Length - 1) = tempObj
                End If
            Next
            Return retObjArys
        ElseIf TypeOf wallObj Is CadLib.UnionBlock Then
            Dim unionObj As CadLib.UnionBlock = CType(wallObj, CadLib.UnionBlock)
            Dim retCol As New Collection
            For Each obj As CadLib.GraphicsBlock In unionObj.data
                If GraphicsMathLib.LayerObjectClass.IsParallelObj(obj, lineObj) Then
                    If retObjArys Is Nothing Then
                        ReDim retObjArys(0)
                    Else
                        ReDim Preserve retObjArys(retObjArys.Length)
                    End If
                    retObjArys(retObjArys.Length - 1) = obj
                End If
            Next
            Return retObjArys
        Else
            Return Nothing
        End If
    End Function
#End Region

End Class
