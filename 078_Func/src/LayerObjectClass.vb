' Shared geometry helpers for CAD graphics blocks: matching block types, testing whether a line or
' arc crosses an area, testing whether one object lies inside an area, and building offset, moved
' or rotated copies. IsIntersection checks the runtime types of both arguments and hands off to a
' pairwise helper. Each helper asks ComponentMath for candidate intersection points and then
' confirms each one with a range check on the segment or arc. Before every ComponentMath arc call,
' an arc's stored angles are converted, using 360 - EndAng as the start and 360 - StartAng as the
' end, so any new arc path must do the same. GetRotateObj and the Sub form of GetMoveObj copy
' PenCode and PatternCode onto the result, but text blocks are changed in place and returned as
' the same instance.
Imports CadLib
Imports System.Drawing.Drawing2D

Partial Public Class LayerObjectClass
#Region "要素边界-对象类型之间的关系"

    ''' <summary>
    ''' True only when both arguments are non-null and are both PolyLineBlock, both ArcBlock, both
    ''' UnionBlock or both EllipseBlock; any other pair, such as two TextObjectBlocks, gives False.
    ''' </summary>
    Public Shared Function IsSameType(ByVal obj1 As GraphicsBlock, ByVal obj2 As GraphicsBlock) As Boolean
        If obj1 Is Nothing Or obj2 Is Nothing Then
            Return False
        End If
        If TypeOf obj1 Is PolyLineBlock Then
            If TypeOf obj2 Is PolyLineBlock Then
                Return True
            Else
                Return False
            End If
        ElseIf TypeOf obj1 Is ArcBlock Then
            If TypeOf obj2 Is ArcBlock Then
                Return True
            Else
                Return False
            End If
        ElseIf TypeOf obj1 Is UnionBlock Then
            If TypeOf obj2 Is UnionBlock Then
                Return True
            Else
                Return False
            End If
        ElseIf TypeOf obj1 Is EllipseBlock Then
            If TypeOf obj2 Is EllipseBlock Then
                Return True
            Else
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 判断区域对象于线是否有相交
    ''' </summary>
    Public Shared Function IsIntersection(ByVal lineObj As GraphicsBlock, ByVal areaobj As GraphicsBlock) As Boolean
        If lineObj Is Nothing OrElse areaobj Is Nothing Then
            Return False
        End If
        ' A polyline line can be tested against polyline, arc, ellipse and union areas; an arc
        ' line has no ellipse case, so arc against ellipse falls through to False.
        If TypeOf lineObj Is PolyLineBlock Then
            Dim obj As PolyLineBlock = lineObj
            If TypeOf areaobj Is PolyLineBlock Then
                Return LinePolyArea(obj, areaobj)
            ElseIf TypeOf areaobj Is ArcBlock Then
                Return LineArcArea(obj, areaobj)
            ElseIf TypeOf areaobj Is EllipseBlock Then
                Return LineEllipArea(obj, areaobj)
            ElseIf TypeOf areaobj Is UnionBlock Then
                ' Union members that are arcs are tested as arcs; other non-polyline members are skipped.
                For Each g As GraphicsBlock In CType(areaobj, UnionBlock).data
                    If TypeOf g Is PolyLineBlock Then
                        If LinePolyArea(obj, g) Then
                            Return True
                        End If
                    ElseIf TypeOf g Is ArcBlock Then
                        If LineArcArea(obj, g) Then
                            Return True
                        End If
                    End If
                Next
            End If
        ElseIf TypeOf lineObj Is ArcBlock Then
            Dim obj As ArcBlock = lineObj
            If TypeOf areaobj Is PolyLineBlock Then
                Return ArcPolyArea(obj, areaobj)
            ElseIf TypeOf areaobj Is ArcBlock Then
                Return ArcArcArea(obj, areaobj)
            ElseIf TypeOf areaobj Is UnionBlock Then
                For Each g As GraphicsBlock In CType(areaobj, UnionBlock).data
                    If TypeOf g Is PolyLineBlock Then
                        If ArcPolyArea(obj, g) Then
                            Return True
                        End If
                    ElseIf TypeOf g Is ArcBlock Then
                        If ArcArcArea(obj, g) Then
                            Return True
                        End If
                    End If
                Next
            End If
        End If
        ' Every type pair not handled above ends here, including an ellipse or union passed as
        ' lineObj.
        Return False
    End Function

    ''' <summary>
    ''' Only the first two vertices of lineObj are used, as one segment. The loop tests each
    ''' consecutive edge of polyObj: with 4 points it tests edges 0-1, 1-2 and 2-3, so a closing
    ''' edge from the last point back to the first is tested only if that point is repeated at the
    ''' end.
    ''' </summary>
    Public Shared Function LinePolyArea(ByVal lineObj As PolyLineBlock, ByVal polyObj As PolyLineBlock) As Boolean
        Dim end1 As PointDouble = lineObj.ps(0)
        Dim end2 As PointDouble = lineObj.ps(1)
        For index1 As Integer = 0 To polyObj.ps.Length - 2 Step 1
            ' An edge that IsLineOnLine accepts counts as a hit at once, without computing an
            ' intersection point.
            If ComponentMath.IsLineOnLine(end1, end2, polyObj.ps(index1), polyObj.ps(index1 + 1)) Then
                Return True
            Else
                ' The candidate point is counted only if IsPtDblNothing rejects it as invalid and
                ' IsLineLineBreak then accepts it against both segments' endpoints.
                Dim ptMiddle As PointDouble = ComponentMath.GetTowLineIntersecPt(lineObj.ps(0), lineObj.ps(1), polyObj.ps(index1), polyObj.ps(index1 + 1))
                If Not ComponentMath.IsPtDblNothing(ptMiddle) Then
                    '非无效点
                    If ComponentMath.IsLineLineBreak(lineObj.ps(0), lineObj.ps(1), polyObj.ps(index1), polyObj.ps(index1 + 1), ptMiddle) Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The arc's center and radius come from its bounding rectangle DblMbr. GetArcLineIntersectPt
    ''' fills points only with candidates, leaving it Nothing when there are none, and
    ''' IsArcLineBreak must confirm each candidate.
    ''' </summary>
    Public Shared Function LineArcArea(ByVal lineObj As PolyLineBlock, ByVal arcObj As ArcBlock) As Boolean
        Dim points() As PointDouble = Nothing
        ' Angle conversion example: StartAng 30 and EndAng 90 are passed as the range 270 to 330.
        ComponentMath.GetArcLineIntersectPt(lineObj.ps(0), lineObj.ps(1), ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - arcObj.EndAng, 360 - arcObj.StartAng, points)
        If points Is Nothing Then
            Return False
        End If
        For index As Integer = 0 To points.Length - 1
            If ComponentMath.IsArcLineBreak(ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - arcObj.EndAng, 360 - arcObj.StartAng, lineObj.ps(0), lineObj.ps(1), points(index)) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Works like LineArcArea once for each consecutive edge of polyObj; an edge with no candidate
    ''' points moves on to the next edge instead of ending the test.
    ''' </summary>
    Public Shared Function ArcPolyArea(ByVal arcObj As ArcBlock, ByVal polyObj As PolyLineBlock) As Boolean
        For index1 As Integer = 0 To polyObj.ps.Length - 2

            Dim points() As PointDouble = Nothing
            ComponentMath.GetArcLineIntersectPt(polyObj.ps(index1), polyObj.ps(index1 + 1), ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - arcObj.EndAng, 360 - arcObj.StartAng, points)
            If points Is Nothing Then
                ' A Nothing result only means this edge has no candidates, so the remaining edges
                ' are still tested.
                Continue For
            End If
            For index As Integer = 0 To points.Length - 1
                If ComponentMath.IsArcLineBreak(ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - arcObj.EndAng, 360 - arcObj.StartAng, polyObj.ps(index1), polyObj.ps(index1 + 1), points(index)) Then
                    Return True
                End If
            Next

        Next
        Return False
    End Function

    ''' <summary>
    ''' The ellipse is tested as a full circle (range 0 to 360), using the single radius that
    ''' GetRadiusByMbr gives for its bounding rectangle.
    ''' </summary>
    Public Shared Function LineEllipArea(ByVal lineObj As PolyLineBlock, ByVal arcObj As EllipseBlock) As Boolean
        Dim points() As PointDouble = Nothing
        ComponentMath.GetArcLineIntersectPt(lineObj.ps(0), lineObj.ps(1), ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 0, 360, points)
        If points Is Nothing Then
            Return False
        End If
        For index As Integer = 0 To points.Length - 1
            If ComponentMath.IsArcLineBreak(ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 0, 360, lineObj.ps(0), lineObj.ps(1), points(index)) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' GetTowArcIntersectPt receives only centers and radii, so its candidates come from the two
    ''' full circles. IsArcArcBreak then keeps only points that fall inside both arcs' converted
    ''' angle ranges.
    ''' </summary>
    Public Shared Function ArcArcArea(ByVal arcObj As ArcBlock, ByVal arcArea As ArcBlock) As Boolean
        Dim points() As PointDouble = Nothing
        ComponentMath.GetTowArcIntersectPt(ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), ComponentMath.GetOriginPtByMbr(arcArea.DblMbr), ComponentMath.GetRadiusByMbr(arcArea.DblMbr), points)
        If points Is Nothing Then
            Return False
        End If
        For index As Integer = 0 To points.Length - 1
            If ComponentMath.IsArcArcBreak(ComponentMath.GetOriginPtByMbr(arcObj.DblMbr), ComponentMath.GetRadiusByMbr(arcObj.DblMbr), 360 - arcObj.EndAng, 360 - arcObj.StartAng, ComponentMath.GetOriginPtByMbr(arcArea.DblMbr), ComponentMath.GetRadiusByMbr(arcArea.DblMbr), 360 - arcArea.EndAng, 360 - arcArea.StartAng, points(index)) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 判断一个有序面能否包含一个有序对象
    ''' </summary>
    ''' <param name="srcObj">区域对象</param>
    ''' <param name="destObj">有序空间对象[判断一个对象上的点是否都在区域对象之内]</param>
    Public Shared Function IsFullContain(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        ' srcObj is turned into a GraphicsPath, and the points of destObj are gathered with
        ' GetObjPs. A point that IsOnArea rejects marks IsOut, and if that point is also outside
        ' the filled path the loop stops early.
        If destObj Is Nothing Then
            Return False
        End If
        Dim path As New GraphicsPath
        GraphyTransPath(srcObj, path)
        Dim IsOut As Boolean = False
        Dim index As Integer = 0
        If path Is Nothing Then
            Return False
        End If
        Dim points() As PointDouble = Nothing
        ComponentMath.GetObjPs(destObj, points)
        For index = 0 To points.Length - 1
            ' A point that IsOnArea accepts is never checked against the path.
            If Not ComponentMath.IsOnArea(points(index), srcObj) Then
                IsOut = True
                ' GraphicsPath.IsVisible tests whether the point lies inside the filled interior
                ' of the path, so it needs the point converted to PointF.
                If Not path.IsVisible(ComponentMath.PointDblToPointF(points(index))) Then
                    Exit For
                End If
            End If
        Next

        ' If IsOnArea accepted every point, the points alone do not settle the answer, so the
        ' center of destObj's bounding rectangle decides it through the path.
        If Not IsOut Then
            Dim pt As PointDouble = ComponentMath.GetOriginPtByMbr(destObj.DblMbr)
            If path.IsVisible(ComponentMath.PointDblToPointF(pt)) Then
                path.Dispose()
                path = Nothing
                Return True
            Else
                path.Dispose()
                path = Nothing
                Return False
            End If
        End If
        path.Dispose()
        path = Nothing
        ' In VB, a For loop that finishes leaves its counter one past the upper bound. With 3
        ' points, a loop that runs to the end leaves index at 3 and returns True. If the second
        ' point is rejected and lies outside the path, Exit For leaves index at 1, which is below
        ' 3, so the result is False.
        If index < points.Length Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Makes an offset copy that lies Ply away from obj, on the side toward outPt. A polyline is
    ''' reduced to its first two points and comes back as a two-point line. An arc keeps its center
    ''' and angles and only changes its radius. Every other type returns Nothing, and pen and
    ''' pattern codes are not copied here.
    ''' </summary>
    Public Shared Function GetMoveObj(ByVal obj As GraphicsBlock, ByVal Ply As Double, ByVal outPt As PointDouble) As GraphicsBlock
        If obj Is Nothing Then
            Return Nothing
        End If
        If TypeOf obj Is PolyLineBlock Then
            Dim pt1 As PointDouble = CType(obj, PolyLineBlock).ps(0)
            Dim pt2 As PointDouble = CType(obj, PolyLineBlock).ps(1)
            ' Both endpoints are shifted along the angle from EnsurEddyAngle plus 90 degrees, so
            ' the segment moves sideways while keeping its direction and length.
            Dim dDirectionAngle As Double = ComponentMath.EnsurEddyAngle(pt1, pt2, outPt) + 90
            pt1 = ComponentMath.GetExtendPt(pt1, dDirectionAngle, Ply)
            pt2 = ComponentMath.GetExtendPt(pt2, dDirectionAngle, Ply)
            Return ConstructGraphy(pt1, pt2)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim MoveRadius As Double = ComponentMath.CalcDistance(Origin, outPt)
            Dim lAng As Double = 360 - CType(obj, ArcBlock).EndAng
            Dim rAng As Double = 360 - CType(obj, ArcBlock).StartAng
            ' Example with radius 10 and Ply 2: if outPt is 15 from the center the new radius is
            ' 12, and if it is 5 from the center the new radius is 8.
            If MoveRadius > Radius Then
                MoveRadius = Radius + Ply
            Else
                MoveRadius = Radius - Ply
            End If

            Return ConstructGraphy(Origin, MoveRadius, lAng, rAng)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the length of the first part of areaObj that is not parallel to lineObj: a union
    ''' member's CalcLen, or a polyline edge's length. The result is 0 when every part is parallel
    ''' or areaObj is of another type.
    ''' </summary>
    Public Shared Function GetGraphyWidth(ByVal areaObj As GraphicsBlock,
                                          ByVal lineObj As GraphicsBlock) As Integer
        If TypeOf areaObj Is UnionBlock Then
            Dim obj As GraphicsBlock
            ' Members are read by index from 1 to Count, the same way the union loops in the
            ' transform methods below read data.
            For index As Integer = 1 To CType(areaObj, UnionBlock).data.Count Step 1
                obj = CType(areaObj, UnionBlock).data(index)
                If IsParallelObj(lineObj, obj) Then
                    Continue For
                End If
                ' The value goes through VB's implicit conversion to Integer, which rounds halves
                ' to even, so 12.5 becomes 12 and 13.5 becomes 14.
                Return obj.CalcLen()
            Next
        ElseIf TypeOf areaObj Is PolyLineBlock Then
            Dim ps() As PointDouble = CType(areaObj, PolyLineBlock).ps
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            ' Only the begin and end points of lineObj are compared, so a multi-segment lineObj is
            ' treated as its chord.
            lineObj.GetBegEndPoint(pt1, pt2)
            For index As Integer = 0 To ps.Length - 2 Step 1
                If ComponentMath.IsParallel(ps(index), ps(index + 1), pt1, pt2) Then
                    Continue For
                End If
                Return ComponentMath.CalcDistance(ps(index), ps(index + 1))
            Next
        Else
            Return 0
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Moves obj onto the position of distObj. Two polylines give a copy of obj's first segment
    ''' shifted sideways by the distance from distObj's first point to obj's line. An arc keeps its
    ''' own center and angles and takes the radius of distObj's bounding rectangle.
    ''' </summary>
    Public Shared Function GetMoveObj(ByVal obj As GraphicsBlock,
                                      ByVal distObj As GraphicsBlock) As GraphicsBlock
        If obj Is Nothing Then
            Return Nothing
        End If
        ' Both sides of And are always evaluated. A polyline obj with a non-polyline distObj fails
        ' this test and also the arc test, so the method returns Nothing.
        If TypeOf obj Is PolyLineBlock And TypeOf distObj Is PolyLineBlock Then
            Dim pt1 As PointDouble = CType(obj, PolyLineBlock).ps(0)
            Dim pt2 As PointDouble = CType(obj, PolyLineBlock).ps(1)
            Dim distLpt1 As PointDouble = CType(distObj, PolyLineBlock).ps(0)
            Dim distLpt2 As PointDouble = CType(distObj, PolyLineBlock).ps(1)
            Dim dDirectionAngle As Double = ComponentMath.EnsurEddyAngle(pt1, pt2, distLpt1) + 90
            Dim dDirectionDist As Double = ComponentMath.GetPtToLine(pt1, pt2, distLpt1)
            pt1 = ComponentMath.GetExtendPt(pt1, dDirectionAngle, dDirectionDist)
            pt2 = ComponentMath.GetExtendPt(pt2, dDirectionAngle, dDirectionDist)
            Return ConstructGraphy(pt1, pt2)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim lAng As Double = 360 - CType(obj, ArcBlock).EndAng
            Dim rAng As Double = 360 - CType(obj, ArcBlock).StartAng
            ' distObj's type is not checked here, and its center is not used, only the radius
            ' taken from its DblMbr.
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(distObj.DblMbr)
            Return ConstructGraphy(Origin, Radius, lAng, rAng)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取一个对象
    ''' </summary>
    Public Shared Function GetRotateObj(ByVal obj As GraphicsBlock, ByVal Rotate As Double, ByVal pt As PointDouble) As GraphicsBlock
        ' Rotates obj by Rotate about pt. Polylines, arcs, ellipses and unions are rebuilt through
        ' ConstructGraphy, while a text block is changed in place and returned as the same object.
        If obj Is Nothing Then
            Return Nothing
        End If
        Dim pObj As GraphicsBlock = Nothing
        If TypeOf obj Is PolyLineBlock Then
            ' A new array is filled vertex by vertex, and each vertex is rotated with RotatePoint
            ' before the new polyline is built.
            Dim ps(CType(obj, PolyLineBlock).ps.Length - 1) As PointDouble
            For index As Integer = 0 To ps.Length - 1 Step 1
                ps(index) = CType(obj, PolyLineBlock).ps(index)
                ComponentMath.RotatePoint(ps(index), Rotate, pt)
            Next
            pObj = ConstructGraphy(ps)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            ' The radius is kept. The new start and end angles are measured from the rotated
            ' center to the rotated arc endpoints, so the arc turns with its center.
            ComponentMath.RotatePoint(Origin, Rotate, pt)
            Dim begPt As New PointDouble
            Dim endPt As New PointDouble
            ComponentMath.GetBegEndPt(obj, begPt, endPt)
            ComponentMath.RotatePoint(begPt, Rotate, pt)
            ComponentMath.RotatePoint(endPt, Rotate, pt)
            Dim lAng As Double = ComponentMath.GetLineAngle(begPt, Origin)
            Dim rAng As Double = ComponentMath.GetLineAngle(endPt, Origin)
            pObj = ConstructGraphy(Origin, Radius, lAng, rAng)
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim pto As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim RX As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            ' Only the center is rotated; the single radius from GetRadiusByMbr is reused.
            ComponentMath.RotatePoint(pto, Rotate, pt)
            pObj = ConstructGraphy(pto, RX)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim obj1 As GraphicsBlock = Nothing
            Dim uObj As New UnionBlock
            For index As Integer = 1 To CType(obj, UnionBlock).data.Count Step 1
                obj1 = CType(obj, UnionBlock).data(index)
                ' Only polyline and arc members are rebuilt into the new union; ellipse, text and
                ' any other members are left out of it.
                If TypeOf obj1 Is PolyLineBlock Then
                    Dim ps(CType(obj1, PolyLineBlock).ps.Length - 1) As PointDouble
                    For index1 = 0 To CType(obj1, PolyLineBlock).ps.Length - 1 Step 1
                        ps(index1) = CType(obj1, PolyLineBlock).ps(index1)
                        ComponentMath.RotatePoint(ps(index1), Rotate, pt)
                    Next
                    obj1 = ConstructGraphy(ps)
                    uObj.data.Add(obj1)
                ElseIf TypeOf obj1 Is ArcBlock Then
                    Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(obj1.DblMbr)
                    ComponentMath.RotatePoint(Origin, Rotate, pt)
                    Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj1.DblMbr)
                    Dim begPt As New PointDouble
                    Dim endPt As New PointDouble
                    ComponentMath.GetBegEndPt(obj1, begPt, endPt)
                    ComponentMath.RotatePoint(begPt, Rotate, pt)
                    ComponentMath.RotatePoint(endPt, Rotate, pt)
                    Dim lAng As Double = ComponentMath.GetLineAngle(begPt, Origin)
                    Dim rAng As Double = ComponentMath.GetLineAngle(endPt, Origin)
                    obj1 = ConstructGraphy(Origin, Radius, lAng, rAng)
                    uObj.data.Add(obj1)
                End If
            Next
            pObj = uObj
        ElseIf TypeOf obj Is TextObjectBlock Then
            Dim newPt As New PointDouble
            newPt.X = CType(obj, TextObjectBlock).X
            newPt.Y = CType(obj, TextObjectBlock).Y
            ComponentMath.RotatePoint(newPt, Rotate, pt)
            CType(obj, TextObjectBlock).X = newPt.X
            CType(obj, TextObjectBlock).Y = newPt.Y
            ' CInt rounds the rotation, so rotating by 30.6 lowers Angle by 31.
            CType(obj, TextObjectBlock).Angle -= CInt(Rotate)
            pObj = obj
        End If
        If pObj Is Nothing Then
            Return Nothing
        End If
        ' Copies styling onto the result; for a text block this is the same object, so the values
        ' do not change.
        pObj.PenCode = obj.PenCode
        pObj.PatternCode = obj.PatternCode
        Return pObj
    End Function

    ''' <summary>
    ''' Translates obj by Movedist along MoveAngle and hands back the result through MoveObj. If obj
    ''' is Nothing or of an unhandled type, MoveObj keeps whatever value the caller passed in.
    ''' </summary>
    Public Shared Sub GetMoveObj(ByVal obj As GraphicsBlock,
                                     ByVal Movedist As Double,
                                     ByVal MoveAngle As Double,
                                     ByRef MoveObj As GraphicsBlock)
        If obj Is Nothing Then
            Return
        End If

        Dim index As Integer = 0
        If TypeOf obj Is PolyLineBlock Then
            Dim Ps((CType(obj, PolyLineBlock).ps.Length - 1)) As PointDouble
            For index = 0 To CType(obj, PolyLineBlock).ps.Length - 1 Step 1
                ' Every vertex is moved with GetExtendPt, so polylines keep all their points here,
                ' unlike the offset form of GetMoveObj.
                Ps(index) = ComponentMath.GetExtendPt(CType(obj, PolyLineBlock).ps(index), MoveAngle, Movedist)
            Next
            MoveObj = ConstructGraphy(Ps)
        ElseIf TypeOf obj Is ArcBlock Then
            Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Dim lAng As Double = 360 - CType(obj, ArcBlock).EndAng
            Dim rAng As Double = 360 - CType(obj, ArcBlock).StartAng
            ' For arcs and ellipses only the center moves; the radius and the converted angles are
            ' kept.
            Origin = ComponentMath.GetExtendPt(Origin, MoveAngle, Movedist)
            MoveObj = ConstructGraphy(Origin, Radius, lAng, rAng)
        ElseIf TypeOf obj Is EllipseBlock Then
            Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(obj.DblMbr)
            Dim Radius As Double = ComponentMath.GetRadiusByMbr(obj.DblMbr)
            Origin = ComponentMath.GetExtendPt(Origin, MoveAngle, Movedist)
            MoveObj = ConstructGraphy(Origin, Radius)
        ElseIf TypeOf obj Is UnionBlock Then
            Dim nObj As GraphicsBlock = Nothing
            Dim uObj As New UnionBlock
            For index = 1 To CType(obj, UnionBlock).data.Count Step 1
                nObj = CType(obj, UnionBlock).data(index)
                If TypeOf nObj Is PolyLineBlock Then
                    Dim ps((CType(nObj, PolyLineBlock).ps.Length - 1)) As PointDouble
                    For index1 = 0 To CType(nObj, PolyLineBlock).ps.Length - 1 Step 1
                        ps(index1) = ComponentMath.GetExtendPt(CType(nObj, PolyLineBlock).ps(index1), MoveAngle, Movedist)
                    Next
                    nObj = ConstructGraphy(ps)
                    uObj.data.Add(nObj)
                ElseIf TypeOf nObj Is ArcBlock Then
                    Dim Origin As PointDouble = ComponentMath.GetOriginPtByMbr(nObj.DblMbr)
                    Dim Radius As Double = ComponentMath.GetRadiusByMbr(nObj.DblMbr)
                    Dim lAng As Double = 360 - CType(nObj, ArcBlock).EndAng
                    Dim rAng As Double = 360 - CType(nObj, ArcBlock).StartAng
                    Origin = ComponentMath.GetExtendPt(Origin, MoveAngle, Movedist)
                    nObj = ConstructGraphy(Origin, Radius, lAng, rAng)
                    ' An arc member that ConstructGraphy cannot rebuild is left out of the new
                    ' union instead of being added as Nothing.
                    If nObj Is Nothing Then
                        Continue For
                    End If
                    uObj.data.Add(nObj)
                ElseIf TypeOf nObj Is TextObjectBlock Then
                    Dim newPt As New PointDouble
                    newPt.X = CType(nObj, TextObjectBlock).X
                    newPt.Y = CType(nObj, TextObjectBlock).Y
                    newPt = ComponentMath.GetExtendPt(newPt, MoveAngle, Movedist)
                    CType(nObj, TextObjectBlock).X = newPt.X
                    CType(nObj, TextObjectBlock).Y = newPt.Y
                    uObj.data.Add(nObj)
                End If
            Next
            MoveObj = uObj
        ElseIf TypeOf obj Is TextObjectBlock Then
            Dim pt As PointDouble
            pt.X = CType(obj, TextObjectBlock).X
            pt.Y = CType(obj, TextObjectBlock).Y
            pt = ComponentMath.GetExtendPt(pt, MoveAngle, Movedist)
            CType(obj, TextObjectBlock).X = pt.X
            CType(obj, TextObjectBlock).Y = pt.Y
            MoveObj = obj
        End If
        ' Covers the case where ConstructGraphy returned Nothing, or where the type was unhandled
        ' and the caller passed Nothing.
        If MoveObj Is Nothing Then
            Return
        End If
        MoveObj.PenCode = obj.PenCode
        MoveObj.PatternCode = obj.PatternCode
    End Sub
#End Region

End Class
