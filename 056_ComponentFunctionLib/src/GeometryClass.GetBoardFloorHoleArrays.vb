' Sorts the boundary loops of a slab into outer outlines, each paired with the loops it encloses
' as holes, working from either Revit edge loops or curve loops. It also builds the curve loops of
' one side face of a wall and turns notches in its bottom edge into closed hole loops. Both floor
' functions convert each loop to a collection of lines and arcs, turn that into a CadLib
' GraphicsBlock, and compare areas and containment for every pair of loops. Each loop that no
' other loop encloses becomes a floor entry whose holes are the loops inside it. The wall function
' moves the full-height loop to the front, then scans its bottom edges for gaps and appends each
' gap, closed by a line or an arc, as a further loop.
Imports CadLib.CompositeGraphy
Imports CadLib.Element
Imports CadLib.Layer
Imports CadLib.Beam
Imports CadLib.Enums
Imports CadLib.ControlSymbol

Imports System.Data.Common
Imports System.Data.OleDb


Imports CXSolidClass
Imports System.IO
Imports System
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports NPOI
Imports RevitCXConversionLib.Function

Imports System.Windows.Forms


Partial Public Class GeometryClass

    ''' <summary>
    ''' 加入Revit命名空间，增加获取板孔洞相关函数
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function GetBoardFloorHoleEdgeArray(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, elem As Element, ByRef isHoleDrawFirst As Boolean) As List(Of FloorHoleEdgeArray)
        '获取所有的EdgeArrayArray组

        Dim edgeArrColl As New Collection
        ' Result list; one entry is added per accepted outer loop, so a single face with several
        ' separate outlines yields several entries.
        Dim EdgeArrayArrayList As New List(Of FloorHoleEdgeArray)            '获取所有EdgeArrayArray组

        Dim EdgeArrCol As Collection = Nothing   '处理单个EdgeArr时暂存值
        Dim edgeArrArr As EdgeArrayArray

        Dim Edgecoll As Collection

        Dim planeArea As Double


        ' Each EdgeArrayArray holds the edge loops of one face, and each is handled on its own.
        Dim faceArr As List(Of EdgeArrayArray) = GetFloorFace(elem, app)
        ' The reset of planeArea below makes the first-loop area local to each face.
        For Each edgeArrArr In faceArr
            '首先判断是否含有洞口
            If edgeArrArr.Size = 1 Then
                ' A face with a single loop cannot have holes, so it is returned alone with an
                ' empty hole array. The early Return also skips any faces that follow in faceArr.
                Dim floorhole As New FloorHoleEdgeArray
                floorhole.floor = edgeArrArr(0)   '只能添加一个或者不添加，不可能同时添加多个，因为在revit中，不能添加上破口
                Dim EA As New EdgeArrayArray
                floorhole.hole = EA
                EdgeArrayArrayList.Add(floorhole)
                Return EdgeArrayArrayList
            End If

            ' planeArea later holds the area of the first loop that converts; a later loop larger
            ' than it sets isHoleDrawFirst.
            planeArea = 0

            If edgeArrArr IsNot Nothing AndAlso edgeArrArr.Size > 0 Then
                Dim ResultGraphy As CadLib.GraphicsBlock = Nothing
                ' Each loop in turn is tried as the outer outline; ResultGraphy is its shape,
                ' compared below against every loop of the same face.
                For Each outerEdgeArray As EdgeArray In edgeArrArr
                    Edgecoll = TransformEdgeArrayToLineArcCollection(outerEdgeArray)
                    If Edgecoll Is Nothing OrElse Edgecoll.Count = 0 Then
                        Continue For
                    End If
                    ' Loops that yield no collection or no graphic (the inner comment says
                    ' self-intersecting loops) are skipped as candidates.
                    Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(Edgecoll, ResultGraphy)

                    If ResultGraphy Is Nothing Then Continue For
                    '获取当前最大面积
                    If planeArea = 0 Then planeArea = ResultGraphy.CalcArea()


                    ' floorList gathers the holes for this candidate; floorhole.floor stays
                    ' Nothing unless at least one other loop reaches the Else branch.
                    Dim floorList As New EdgeArrayArray()
                    Dim floorhole As New FloorHoleEdgeArray
                    ' Inner pass over the same loops, including the candidate itself, which the
                    ' area-and-overlap test below filters out.
                    For Each EA As EdgeArray In edgeArrArr   '按照每个EdgeArray分类处理
                        Dim Edgecoll1 As Collection = TransformEdgeArrayToLineArcCollection(EA)  '按照每个EdgeArray分类处理
                        If Edgecoll1 Is Nothing OrElse Edgecoll1.Count = 0 Then
                            Continue For
                        End If
                        Dim ResultGraphy1 As CadLib.GraphicsBlock = Nothing   '处理单个EdgeArr时暂存值
                        Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(Edgecoll1, ResultGraphy1)

                        If ResultGraphy1 Is Nothing Then    '自相交不计算
                            Continue For
                        End If


                        ' An area difference under 5 together with an overlap is taken as the
                        ' candidate meeting itself, so it is not counted as its own hole or
                        ' container.
                        If Math.Abs(ResultGraphy.CalcArea() - ResultGraphy1.CalcArea()) < 5 AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy(ResultGraphy, ResultGraphy1) Then
                            Continue For
                        End If
                        '判断孔是不是在前面   '当为孔更大时
                        If Math.Abs(planeArea - ResultGraphy1.CalcArea()) > 1 Then
                            ' With a first area of 10 and a loop area of 100, the difference is
                            ' over 1 and 10 < 100, so the flag is set. It is only ever set to True
                            ' here and never cleared, so the caller's starting value otherwise
                            ' stands.
                            If planeArea < ResultGraphy1.CalcArea() Then
                                isHoleDrawFirst = True
                            End If
                        End If

                        ' If some loop fully contains the candidate, the candidate is itself a
                        ' hole, so it yields no floor entry. Exit For stops the scan so no later
                        ' loop can set floor again.
                        If GraphicsMathLib.LayerObjectClass.IsFullContain(ResultGraphy1, ResultGraphy) Then
                            '孔不能含有其他实体，所以Floor也不能添加，并且打断循环
                            floorhole.floor = Nothing
                            floorList.Clear()
                            Exit For
                        Else '只添加大的内孔，其他小的内孔由于没有包含关系，那么就不能作为内孔
                            ' Floor is set on every non-enclosing loop, but only loops the
                            ' candidate fully contains are added as holes; loops beside it are
                            ' ignored.
                            floorhole.floor = outerEdgeArray
                            If GraphicsMathLib.LayerObjectClass.IsFullContain(ResultGraphy, ResultGraphy1) Then
                                floorList.Append(EA)
                            End If
                        End If
                    Next
                    '将孔全部附加到floorhole变量中
                    If floorhole.floor IsNot Nothing Then
                        ' The hole array may be empty when the candidate encloses nothing.
                        floorhole.hole = floorList
                        '最后将该floorhole添加到列表中
                        EdgeArrayArrayList.Add(floorhole)
                    End If

                Next
            End If
        Next
        ' Empty when no face reached the single-loop case and no loop qualified as an outer
        ' outline.
        Return EdgeArrayArrayList
    End Function


    ''' <summary>
    ''' 加入Revit命名空间，根据CurveLoop获取板孔洞曲线
    ''' </summary>
    Public Shared Function GetBoardFloorHoleCurveArray(CurveLoops As IList(Of CurveLoop), ByRef isHoleDrawFirst As Boolean) As List(Of FloorHoleCurveArray)
        '获取所有的EdgeArrayArray组
        Dim edgeArrColl As New Collection
        Dim CurveArrayArrayList As New List(Of FloorHoleCurveArray)            '获取所有CurveArrayArray组

        Dim EdgeArrCol As Collection = Nothing   '处理单个EdgeArr时暂存值
        Dim CurveArrayArray As CurveArrArray

        Dim Edgecoll As Collection
        Dim planeArea As Double

        ' A Nothing input gives an empty list, and an empty loop list also ends with an empty list
        ' because the Size > 0 check fails.
        If CurveLoops Is Nothing Then
            Return CurveArrayArrayList
        End If

        ' The loops are copied into a CurveArrArray so the same floor/hole pairing used for edge
        ' loops can run on curve loops.
        CurveArrayArray = New CurveArrArray
        For Each loopItem As CurveLoop In CurveLoops
            Dim loopCurves = New CurveArray
            For Each crv As Curve In loopItem
                loopCurves.Append(crv)
            Next
            CurveArrayArray.Append(loopCurves)
        Next

        '首先判断是否含有洞口
        If CurveArrayArray.Size = 1 Then
            ' One loop means no holes: it is returned as the only floor with an empty hole array.
            Dim floorhole As New FloorHoleCurveArray
            floorhole.floor = CurveArrayArray(0)   '只能添加一个或者不添加，不可能同时添加多个，因为在revit中，不能添加上破口
            Dim CA As New CurveArrArray
            floorhole.hole = CA
            CurveArrayArrayList.Add(floorhole)
            Return CurveArrayArrayList
        End If

        ' Unlike the edge version there is only one loop set, so planeArea is reset once and keeps
        ' the area of the first loop that converts.
        planeArea = 0
        If CurveArrayArray IsNot Nothing AndAlso CurveArrayArray.Size > 0 Then
            Dim ResultGraphy As CadLib.GraphicsBlock = Nothing
            ' Every loop is tried as the outer outline against all loops, the same pairing as
            ' GetBoardFloorHoleEdgeArray.
            For Each outerCurveArray As CurveArray In CurveArrayArray
                Edgecoll = TransformCurveArrayToLineArcCollection(outerCurveArray)
                If Edgecoll Is Nothing OrElse Edgecoll.Count = 0 Then
                    Continue For
                End If
                Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(Edgecoll, ResultGraphy)

                If ResultGraphy Is Nothing Then Continue For
                '获取当前最大面积
                If planeArea = 0 Then planeArea = ResultGraphy.CalcArea()
                '最后将.hole设为Nothing，.floor设为零个的时候，那这个就不用添加了
                Dim floorhole As New FloorHoleCurveArray
                ' Holes of the current candidate; cleared if the candidate turns out to sit inside
                ' another loop.
                Dim CurveArrArr As New CurveArrArray()
                For Each CurveArr As CurveArray In CurveArrayArray
                    Dim Edgecoll1 As Collection = TransformCurveArrayToLineArcCollection(CurveArr)
                    If Edgecoll1 Is Nothing OrElse Edgecoll1.Count = 0 Then
                        Continue For
                    End If
                    Dim ResultGraphy1 As CadLib.GraphicsBlock = Nothing
                    Call Graphics2DLib.Graphics2D.GetGraphyByObjCol(Edgecoll1, ResultGraphy1)

                    If ResultGraphy1 Is Nothing Then
                        Continue For
                    End If
                    ' Filters out the candidate compared with itself: near-equal area (under 5)
                    ' plus an overlap.
                    If Math.Abs(ResultGraphy.CalcArea() - ResultGraphy1.CalcArea()) < 5 AndAlso GraphicsMathLib.OverlayClass.IsOverGraphy(ResultGraphy, ResultGraphy1) Then
                        Continue For
                    End If
                    '判断孔是不是在前面   '当为孔更大时
                    If Math.Abs(planeArea - ResultGraphy1.CalcArea()) > 1 Then
                        ' Raised when a loop is more than 1 larger than the first measured loop,
                        ' so the first loop was not the largest outline.
                        If planeArea < ResultGraphy1.CalcArea() Then
                            isHoleDrawFirst = True
                        End If
                    End If

                    ' The candidate lies inside this loop, so the candidate is a hole and no floor
                    ' entry is made for it.
                    If GraphicsMathLib.LayerObjectClass.IsFullContain(ResultGraphy1, ResultGraphy) Then '孔不能含有其他实体，所以Floor也不能添加，并且打断循环
                        floorhole.floor = Nothing
                        CurveArrArr.Clear()
                        Exit For
                    Else '只添加大的内孔，其他小的内孔由于没有包含关系，那么就不能作为内孔
                        ' A loop the candidate fully contains is kept as one of its holes; other
                        ' loops only confirm the candidate as a floor.
                        floorhole.floor = outerCurveArray
                        If GraphicsMathLib.LayerObjectClass.IsFullContain(ResultGraphy, ResultGraphy1) Then
                            CurveArrArr.Append(CurveArr)
                        End If

                    End If

                Next

                '将孔全部附加到floorhole变量中
                If floorhole.floor IsNot Nothing Then
                    ' Only candidates with a floor set are added, so hole loops never appear as
                    ' floors.
                    floorhole.hole = CurveArrArr
                    '最后将该floorhole添加到列表中
                    CurveArrayArrayList.Add(floorhole)
                End If
            Next
        End If

        ' Each entry pairs one outline with the loops it encloses.
        Return CurveArrayArrayList
    End Function

    ''' <summary>
    ''' Edges become curves first, so edge loops and curve loops share one line-and-arc filter.
    ''' </summary>
    Private Shared Function TransformEdgeArrayToLineArcCollection(edgeArr As EdgeArray) As Collection
        Dim curveArr As CurveArray = TransformEdgeArrayToCurveArray(edgeArr)
        Return TransformCurveArrayToLineArcCollection(curveArr)
    End Function


    ''' <summary>
    ''' Each Edge is replaced by its AsCurve geometry, in loop order.
    ''' </summary>
    Private Shared Function TransformEdgeArrayToCurveArray(edgeArr As EdgeArray) As CurveArray
        Dim curveArr As CurveArray = New CurveArray()
        ' A Nothing or empty edge loop gives an empty CurveArray rather than Nothing, so callers
        ' see Count = 0 and skip it.
        If edgeArr Is Nothing OrElse edgeArr.Size = 0 Then Return curveArr
        For Each ege As Autodesk.Revit.DB.Edge In edgeArr
            curveArr.Append(ege.AsCurve)
        Next
        Return curveArr
    End Function

    ''' <summary>
    ''' Only Line and Arc curves are kept; any other curve type is dropped silently, so a loop made
    ''' only of other curves yields an empty collection.
    ''' </summary>
    Public Shared Function TransformCurveArrayToLineArcCollection(curveArr As CurveArray) As Collection
        Dim edgeArrColl As Collection = New Collection()
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return edgeArrColl
        Dim li As Autodesk.Revit.DB.Line = Nothing
        Dim arcItem As Autodesk.Revit.DB.Arc = Nothing
        ' Order of the kept curves follows the input loop.
        For Each cur As Curve In curveArr
            If TypeOf cur Is Autodesk.Revit.DB.Line Then
                li = TryCast(cur, Autodesk.Revit.DB.Line)
                edgeArrColl.Add(li)
            ElseIf TypeOf cur Is Autodesk.Revit.DB.Arc Then
                arcItem = TryCast(cur, Autodesk.Revit.DB.Arc)
                edgeArrColl.Add(arcItem)
            End If
        Next
        Return edgeArrColl
    End Function


    ''' <summary>
    ''' 获取墙侧面的曲线组，第一组为侧面外轮廓，其余为洞口轮廓
    ''' </summary>
    Public Shared Function GetWallSideCurveArrArray(doc As Document, app As Autodesk.Revit.ApplicationServices.Application, wall As Wall, ByRef offset As XYZ, Optional index As Integer = 0) As CurveArrArray
        Dim edgeArrArr As New EdgeArrayArray
        Dim curveArrArr As New CurveArrArray
        ' ComputeReferences asks Revit to attach references to the returned geometry objects.
        Dim geoOptions As Options = app.Create.NewGeometryOptions()
        geoOptions.ComputeReferences = True
        Dim geoElem As GeometryElement = wall.Geometry(geoOptions)
        Dim geoEnum As IEnumerator = geoElem.GetEnumerator()
        Dim wallHeight As Double
        Dim baseLevel As Level, topLevel As Level
        Dim baseOffset As Double, topOffset As Double
        Dim foundSide As Boolean
        Dim bottomIndexes As List(Of Integer)

        While geoEnum.MoveNext()
            Dim sol As Solid = TryCast(geoEnum.Current, Solid)
            If sol IsNot Nothing Then
                Dim faceIter As FaceArrayIterator = sol.Faces.ForwardIterator()
                ' For a straight wall the side is a planar face taken by position in the solid's
                ' face list: the first face, or the second when index is 1.
                If RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).GetType() Is GetType(Autodesk.Revit.DB.Line) Then
                    faceIter.MoveNext()
                    If index = 1 Then faceIter.MoveNext()
                    Dim sideFace As PlanarFace = TryCast(faceIter.Current, PlanarFace)
                    If sideFace IsNot Nothing Then
                        ' offset is set only if the caller passed a non-Nothing value: half the
                        ' wall width along the reversed face normal, sampled at UV (0.5, 0.5).
                        If offset IsNot Nothing Then offset = -wall.Width * sideFace.ComputeNormal(New UV(0.5, 0.5)) / 2
                        Dim loopIter As EdgeArrayArrayIterator = sideFace.EdgeLoops.ForwardIterator()
                        While loopIter.MoveNext()
                            Dim loopEdges As EdgeArray = TryCast(loopIter.Current, EdgeArray)
                            If loopEdges IsNot Nothing Then edgeArrArr.Append(loopEdges)
                        End While
                    End If
                ElseIf RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).GetType() Is GetType(Autodesk.Revit.DB.Arc) Then
                    ' For a curved wall all cylindrical faces are gathered and the first, or the
                    ' second when index is 1, is used as the side.
                    Dim cylFaces As New List(Of CylindricalFace)
                    While faceIter.MoveNext()
                        Dim cylFace As CylindricalFace = TryCast(faceIter.Current, CylindricalFace)
                        If cylFace IsNot Nothing Then cylFaces.Add(cylFace)
                    End While
                    Dim sideCylFace As CylindricalFace = cylFaces(0)
                    If index = 1 Then sideCylFace = cylFaces(1)
                    Dim cylLoopIter As EdgeArrayArrayIterator = sideCylFace.EdgeLoops.ForwardIterator()
                    While cylLoopIter.MoveNext()
                        Dim cylLoopEdges As EdgeArray = TryCast(cylLoopIter.Current, EdgeArray)
                        If cylLoopEdges IsNot Nothing Then edgeArrArr.Append(cylLoopEdges)
                    End While
                End If
            End If
        End While

        baseLevel = Nothing
        topLevel = Nothing
        baseOffset = 0
        topOffset = 0
        ' Fills the base and top levels and offsets by reference; wall height is the top elevation
        ' plus offset minus the base elevation plus offset.
        RevitLibIxreVik.RevitClass.GetWallHeightParameter(doc, wall, baseLevel, topLevel, baseOffset, topOffset)
        wallHeight = topLevel.Elevation + topOffset - (baseLevel.Elevation + baseOffset)
        foundSide = False

        '高度等于墙高的边组作为外轮廓放在第一位
        For Each edgeArr As EdgeArray In edgeArrArr
            ' A new CurveArray is built for each loop, so loops never share curves.
            Dim curArr As New CurveArray
            ' The first loop whose tallest edge spans the wall height goes to position 0 as the
            ' outer outline. Later loops, and all loops if none matches, keep their order.
            If Not foundSide Then
                Dim maxHeight As Double = 0
                For Each eg As Autodesk.Revit.DB.Edge In edgeArr
                    Dim edgeHeight As Double = 0
                    edgeHeight = Math.Abs(eg.AsCurve().GetEndPoint(0).Z - eg.AsCurve().GetEndPoint(1).Z)
                    maxHeight = Math.Max(maxHeight, edgeHeight)
                Next
                If GeometryMath.double_equals(maxHeight, wallHeight) Then
                    foundSide = True
                    For Each eg As Autodesk.Revit.DB.Edge In edgeArr
                        curArr.Append(eg.AsCurve())
                    Next
                    ' Insert at 0 places the outline before any loops already appended.
                    curveArrArr.Insert(curArr, 0)
                    Continue For
                End If
            End If
            For Each eg As Autodesk.Revit.DB.Edge In edgeArr
                curArr.Append(eg.AsCurve())
            Next
            curveArrArr.Append(curArr)
        Next

        bottomIndexes = New List(Of Integer)
        ' A loop of four curves has no bottom notch, so it is returned unchanged. Longer outlines
        ' are scanned for curves lying fully at base height.
        If curveArrArr(0).Size > 4 Then
            ' Bottom height uses the base level's ProjectElevation plus the base offset.
            Dim bottomZ As Double = baseLevel.ProjectElevation + baseOffset
            Dim curIndex As Integer = 0
            For Each cur As Curve In curveArrArr(0)
                If GeometryMath.double_equals(cur.GetEndPoint(0).Z, bottomZ) AndAlso GeometryMath.double_equals(cur.GetEndPoint(1).Z, bottomZ) Then bottomIndexes.Add(curIndex)
                curIndex += 1
            Next
            ' At least two bottom curves are needed for a gap to exist between them.
            If bottomIndexes.Count < 2 Then Return curveArrArr

            '底边之间的缺口作为洞口
            For i As Integer = 0 To bottomIndexes.Count - 1
                Dim gapCount As Integer
                Dim j As Integer = i + 1
                ' The last bottom curve pairs with the first, wrapping around the loop. With 8
                ' curves and bottom indexes 0 and 4, the wrap gap is 8 + 0 - 4 = 4.
                If j = bottomIndexes.Count Then
                    j = 0
                    gapCount = curveArrArr(0).Size + bottomIndexes(j) - bottomIndexes(i)
                Else
                    gapCount = bottomIndexes(j) - bottomIndexes(i)
                End If
                ' A gap under 3 leaves at most one curve between the two bottom curves, too few to
                ' form a notch.
                If gapCount < 3 Then Continue For

                ' p1 and p2 are the start and end of the first bottom curve; p3 and p4 are the
                ' start and end of the second.
                Dim p1 As XYZ = curveArrArr(0)(bottomIndexes(i)).GetEndPoint(0)
                Dim p2 As XYZ = curveArrArr(0)(bottomIndexes(i)).GetEndPoint(1)
                Dim p3 As XYZ = curveArrArr(0)(bottomIndexes(j)).GetEndPoint(0)
                Dim p4 As XYZ = curveArrArr(0)(bottomIndexes(j)).GetEndPoint(1)
                Dim holeArr As CurveArray
                Dim startPt As XYZ, endPt As XYZ
                Dim innerDist As Double, outerDist As Double

                ' A real notch has its facing ends (p2 to p3) closer than the far ends (p1 to p4).
                ' With a door cut, the pair going through the door gives inner = door width, below
                ' the full length, and is kept. The wrap pair gives inner = full length and is
                ' skipped.
                If curveArrArr(0)(bottomIndexes(i)).GetType() Is GetType(Autodesk.Revit.DB.Line) Then
                    innerDist = p2.DistanceTo(p3)
                    outerDist = p1.DistanceTo(p4)
                    If innerDist > outerDist Then Continue For
                ElseIf curveArrArr(0)(bottomIndexes(i)).GetType() Is GetType(Autodesk.Revit.DB.Arc) Then
                    ' If the arc's end does not meet the next curve's start, the arc runs against
                    ' the loop, so the inner and outer end pairs are swapped.
                    If curveArrArr(0)(bottomIndexes(i)).GetEndPoint(1).DistanceTo(curveArrArr(0)((bottomIndexes(i) + 1) Mod curveArrArr(0).Size).GetEndPoint(0)) < 0.0001 Then
                        innerDist = p2.DistanceTo(p3)
                        outerDist = p1.DistanceTo(p4)
                    Else
                        innerDist = p1.DistanceTo(p4)
                        outerDist = p2.DistanceTo(p3)
                    End If
                    If innerDist > outerDist Then Continue For
                Else
                    Continue For
                End If

                holeArr = New CurveArray
                ' Copies the curves strictly between the two bottom curves, wrapping indices past
                ' the end back to the start.
                For k As Integer = bottomIndexes(i) + 1 To bottomIndexes(i) + gapCount - 1
                    Dim idx As Integer = k
                    If Not (idx < curveArrArr(0).Size) Then idx = idx - curveArrArr(0).Size
                    holeArr.Append(curveArrArr(0)(idx))
                Next
                ' The closing curve runs from the end of the last copied curve back to the start
                ' of the first, along the missing bottom.
                startPt = holeArr(holeArr.Size - 1).GetEndPoint(1)
                endPt = holeArr(0).GetEndPoint(0)

                '封闭洞口
                If RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).GetType() Is GetType(Autodesk.Revit.DB.Line) Then
                    ' A straight wall closes the gap with a line; it is appended only when
                    ' CreateLine returns one.
                    Dim closeLine As Autodesk.Revit.DB.Line = CreateLine(startPt, endPt)
                    If closeLine IsNot Nothing Then holeArr.Append(closeLine)
                ElseIf RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall).GetType() Is GetType(Autodesk.Revit.DB.Arc) Then
                    Dim locCurve As Curve = RevitGeometryLib.GeometryGraphy.GetLocationCurve(wall)
                    Dim locArc As Autodesk.Revit.DB.Arc = TryCast(locCurve, Autodesk.Revit.DB.Arc)
                    ' The radius is measured from startPt to the location arc's center, and the
                    ' center is lifted to startPt's height so the closing arc lies at the bottom.
                    Dim radius As Double = startPt.DistanceTo(locArc.Center)
                    Dim center As New XYZ(locArc.Center.X, locArc.Center.Y, startPt.Z)
                    Dim startVec As XYZ = startPt - center
                    Dim endVec As XYZ = endPt - center
                    Dim startAngle As Double = locArc.XDirection.AngleTo(startVec)
                    ' AngleTo gives 0 to pi, so a clockwise turn from the arc's X direction moves
                    ' the angle into pi to 2pi to give a full-turn angle.
                    If locArc.XDirection.CrossProduct(startVec).Z < 0 Then startAngle = 2 * Math.PI - startAngle
                    Dim endAngle As Double = locArc.XDirection.AngleTo(endVec)
                    If locArc.XDirection.CrossProduct(endVec).Z < 0 Then endAngle = 2 * Math.PI - endAngle
                    ' A negative Z of X×Y means the arc frame turns the other way, so both angles
                    ' are negated to match it.
                    Dim dirSign As Double = locArc.XDirection.CrossProduct(locArc.YDirection).Z
                    startAngle *= dirSign
                    endAngle *= dirSign
                    Dim temp As Double
                    ' The angles are ordered so that start is less than end.
                    If startAngle > endAngle Then
                        temp = startAngle
                        startAngle = endAngle
                        endAngle = temp
                    End If
                    ' The closing arc must take the shorter way around. For start 0.2 and end 6.0
                    ' the span is 5.8 > pi, so end becomes 6.0 - 2pi ≈ -0.283 and the swap gives
                    ' -0.283 to 0.2.
                    If endAngle - startAngle > Math.PI Then
                        endAngle -= 2 * Math.PI
                        temp = startAngle
                        startAngle = endAngle
                        endAngle = temp
                    End If
                    ' The arc uses the location arc's X and Y directions so the angles above map
                    ' onto it.
                    Dim closeArc As Autodesk.Revit.DB.Arc = Autodesk.Revit.DB.Arc.Create(center, radius, startAngle, endAngle, locArc.XDirection, locArc.YDirection)
                    holeArr.Append(closeArc)
                End If
                ' Each closed notch is appended after the outline, while the outline at index 0
                ' still keeps the notch curves.
                curveArrArr.Append(holeArr)
            Next
        End If
        Return curveArrArr
    End Function


End Class
