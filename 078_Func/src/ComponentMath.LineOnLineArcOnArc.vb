' Compares CAD drawing elements geometrically. It turns a block into a set of sample points, and
' it tests pairs of straight segments or circular arcs for equality, collinearity, containment and
' overlap. GetObjPs feeds IsFullContain, which checks those points against the filled outline of
' another block. The segment and arc routines take raw endpoints, centres, radii and angles, and
' keep nothing between calls. Point equality goes through IsSamePoint, and several routines treat
' a point as lying on a line when GetPtToLine gives less than 2 drawing units. Every member here
' is Shared, so callers need no instance and no particular call order.
Imports CadLib.Cad
Imports CadLib.Element

Imports System.Math
Imports CadLib.Dao
Imports CadLib.Type
Imports CadLib

Partial Public Class ComponentMath

#Region "根据物体获取所有坐标点GetObjPs(物体，坐标点集)"
    '******************************************************************************************
    '描述：根据物体获取所有坐标点
    '参数：
    '      Obj：物体
    '      PS：坐标点集
    '返回：
    '      无
    '******************************************************************************************
    Public Shared Sub GetObjPs(ByVal obj As GraphicsBlock, ByRef PS() As PointDouble)
        ' Scratch values for the arc cases: cos holds half the chord length, L2 the arc's height
        ' above its chord, r the radius and ang the direction perpendicular to the chord. Visual
        ' Basic ignores case, so L2 and the l2 used further down are the same variable.
        Dim i As Integer
        Dim cos As Double
        Dim L2 As Double
        Dim r As Double
        Dim ang As Double

        ' PS starts as Nothing, so a null object, a text block or an empty union returns Nothing.
        ' The union branch also uses Nothing to tell that it is writing its first entry.
        PS = Nothing

        If obj Is Nothing Then
            Exit Sub
        End If

        ' Text blocks contribute no points.
        If TypeOf obj Is TextObjectBlock Then
            Exit Sub
        ElseIf TypeOf obj Is PolyLineBlock Then
            ' PS ends up referring to the polyline's own ps array, so every vertex comes back in
            ' stored order, and writes into PS reach the polyline.
            ReDim PS(UBound(CType(obj, PolyLineBlock).ps))
            PS = CType(obj, PolyLineBlock).ps
        ElseIf TypeOf obj Is ArcBlock Then
            Dim TwoPs(1) As PointDouble
            ' The endpoints are taken with the angles mirrored as 360 minus end and 360 minus
            ' start. This turns the stored angles round to the opposite angular direction while
            ' keeping start before end, before GetArcTowPs places the two endpoints.
            GetArcTowPs(GetOriginPtByMbr(CType(obj, ArcBlock).dblMbr), GetRadiusByMbr(CType(obj, ArcBlock).dblMbr), 360 - CType(obj, ArcBlock).EndAng, 360 - CType(obj, ArcBlock).StartAng, TwoPs)

            ' Four points are produced: the two arc endpoints, and each endpoint pushed off the
            ' chord by the arc's height, giving a quadrilateral over the arc's bulge.
            ReDim PS(3)
            PS(0) = TwoPs(0)
            PS(1) = TwoPs(1)

            ' From half-chord c and radius r, the arc's height above its chord is r minus sqrt(r²
            ' − c²). For r 10 and a chord of 16, c is 8, sqrt(100 − 64) is 6 and the height is 4.
            cos = CalcDistance(PS(0), PS(1)) / 2
            L2 = Sqrt(GetRadiusByMbr(obj.dblMbr) * GetRadiusByMbr(obj.dblMbr) - cos * cos)
            L2 = GetRadiusByMbr(obj.dblMbr) - L2

            ' The offset runs at 90 degrees to the direction from PS(0) to PS(1). Both endpoints
            ' move by the same height, so the line from PS(2) to PS(3) stays parallel to the
            ' chord.
            ang = GetLineAngle(PS(0), PS(1)) + 90                        '计算角度
            PS(2) = GetExtendPt(PS(0), ang, L2)     '延伸一定长度
            PS(3) = GetExtendPt(PS(1), ang, L2)     '延伸一定长度
        ElseIf TypeOf obj Is EllipseBlock Then
            ' Ellipses are sampled as the four corners of a square centred on the origin taken
            ' from the bounding rectangle.
            ReDim PS(3)

            Dim p As PointDouble = GetOriginPtByMbr(obj.dblMbr)
            ' Declared Integer, so the radius is rounded to a whole number before the corners are
            ' placed; a radius of 7.6 becomes 8.
            Dim r1 As Integer = GetRadiusByMbr(obj.dblMbr)

            ' Corners are written in the order (x−r, y+r), (x−r, y−r), (x+r, y−r), (x+r, y+r).
            PS(0).X = p.X - r1
            PS(0).Y = p.Y + r1

            PS(1).X = p.X - r1
            PS(1).Y = p.Y - r1

            PS(2).X = p.X + r1
            PS(2).Y = p.Y - r1

            PS(3).X = p.X + r1
            PS(3).Y = p.Y + r1
        Else
            If obj Is Nothing Then
                Exit Sub
            End If

            ' Any other block is handled as a UnionBlock, whose data collection is indexed from 1.
            ' An empty union leaves PS as Nothing.
            With CType(obj, UnionBlock)
                If .data.Count = 0 Then
                    Exit Sub
                End If

                '可能是笔画也可能是线
                '笔画为闭合的，与线一样处理。
                Dim ps1(1) As PointDouble
                ' Each child appends to the end of PS: a polyline child adds two points, and any
                ' other child adds four.
                For i = 1 To .data.Count
                    ' Only the first two vertices of a polyline child are taken, so a child with
                    ' more vertices contributes just its first segment.
                    If TypeOf .data(i) Is PolyLineBlock Then
                        If PS Is Nothing Then
                            ReDim PS(1)
                            PS(0) = CType(.data(i), PolyLineBlock).ps(0)
                            PS(1) = CType(.data(i), PolyLineBlock).ps(1)
                        Else
                            ' Grows PS by two slots while keeping earlier entries, then writes the
                            ' new pair into the last two slots.
                            ReDim Preserve PS(UBound(PS) + 2)
                            PS(UBound(PS) - 1) = CType(.data(i), PolyLineBlock).ps(0)
                            PS(UBound(PS)) = CType(.data(i), PolyLineBlock).ps(1)
                        End If
                    Else
                        ReDim ps1(1)
                        Dim tobj As GraphicsBlock = .data(i)
                        ' Other children report their start and end points through GetBegEndPoint.
                        ' They are then treated as arcs, using the radius from their own bounding
                        ' rectangle.
                        tobj.GetBegEndPoint(ps1(0), ps1(1))
                        If PS Is Nothing Then
                            ' UBound(ps1) is 1, so this sizes PS to four slots, indices 0 to 3.
                            ReDim PS(UBound(ps1) + 2)

                            '记录圆弧两个端点
                            PS(0) = ps1(0)
                            PS(1) = ps1(1)

                            '记录圆弧两个端点别的端点的坐标
                            l2 = CalcDistance(PS(0), PS(1)) / 2
                            r = GetRadiusByMbr(tobj.dblMbr)
                            ' When the half-chord is within 1 unit of the radius, the chord is
                            ' close to a diameter and the height is taken as the full radius. This
                            ' also avoids taking Sqrt of a negative number when the half-chord
                            ' slightly exceeds the radius.
                            If Abs(r - l2) < 1 Then
                                l2 = r
                            Else
                                l2 = Sqrt(r * r - l2 * l2)
                                l2 = GetRadiusByMbr(tobj.dblMbr) - l2
                            End If
                            ang = GetLineAngle(PS(0), PS(1)) + 90                        '计算角度
                            PS(2) = GetExtendPt(PS(0), ang, l2)     '延伸一定长度
                            PS(3) = GetExtendPt(PS(1), ang, l2)     '延伸一定长度
                        Else
                            ' Adds four slots. With PS at indices 0 to 3, UBound(PS) becomes 3 + 1
                            ' + 3 = 7. The endpoints then go to 4 and 5 (UBound − 3 and UBound −
                            ' 2), and the offset points go to 6 and 7.
                            ReDim Preserve PS(UBound(PS) + UBound(ps1) + 3)

                            '记录圆弧两个端点
                            PS(UBound(PS) - UBound(ps1) - 2) = ps1(0)
                            PS(UBound(PS) - UBound(ps1) - 1) = ps1(1)

                            '记录圆弧两个端点别的端点的坐标
                            l2 = CalcDistance(PS(UBound(PS) - UBound(ps1) - 2), PS(UBound(PS) - UBound(ps1) - 1)) / 2
                            r = GetRadiusByMbr(tobj.dblMbr)
                            If Abs(r - l2) < 1 Then
                                l2 = r
                            Else
                                l2 = Sqrt(r * r - l2 * l2)
                                l2 = GetRadiusByMbr(tobj.dblMbr) - l2
                            End If

                            ' Offsets are perpendicular to this child's own chord, not to any
                            ' earlier child's chord.
                            ang = GetLineAngle(PS(UBound(PS) - UBound(ps1) - 2), PS(UBound(PS) - UBound(ps1) - 1)) + 90                        '计算角度
                            PS(UBound(PS) - 1) = GetExtendPt(PS(UBound(PS) - UBound(ps1) - 2), ang, l2)     '延伸一定长度
                            PS(UBound(PS)) = GetExtendPt(PS(UBound(PS) - UBound(ps1) - 1), ang, l2)     '延伸一定长度
                        End If
                    End If
                Next
            End With
        End If
    End Sub
#End Region

#Region "数学运算"
    ''' <summary>
    ''' 判断物体是否包含物体
    ''' </summary>
    Public Shared Function IsFullContain(ByVal srcObj As GraphicsBlock, ByVal destObj As GraphicsBlock) As Boolean
        ' The source block's outline is built into a GDI+ path. The destination passes only if
        ' every sample point from GetObjPs falls inside that path.
        Dim p As New Drawing.Drawing2D.GraphicsPath
        LayerObjectClass.GraphyTransPath(srcObj, p)
        If p Is Nothing Then
            ' Leaving here returns the Boolean default, False.
            Exit Function
        End If
        Dim ps As PointDouble() = Nothing

        GetObjPs(destObj, ps)

        Dim i As Integer
        For i = 0 To ps.Length - 1
            ' IsVisible tests each point, after conversion by PointDblToPoint, against the path's
            ' filled interior. The first point outside ends the check with False.
            If p.IsVisible(PointDblToPoint(ps(i))) = False Then
                ' The path is disposed on both exits so its GDI+ resources are released.
                p.Dispose()
                Return False
            End If
        Next
        p.Dispose()
        Return True
    End Function

    ''' <summary>
    ''' 两线段是否重合
    ''' </summary>
    Public Shared Function IsSameLine(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal pt3 As PointDouble, ByVal pt4 As PointDouble) As Boolean
        ' Endpoints are matched in either order, so a segment and its reverse count as the same.
        ' Both pairs must match through IsSamePoint.
        If IsSamePoint(pt1, pt3) = True AndAlso IsSamePoint(pt2, pt4) = True Then
            Return True
        End If
        If IsSamePoint(pt1, pt4) = True AndAlso IsSamePoint(pt2, pt3) = True Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 判断是否是相同的圆弧
    ''' </summary>
    Public Shared Function IsSameArc(ByVal orig1 As PointDouble, ByVal r1 As Double, ByVal startAng1 As Double, ByVal endAng1 As Double, ByVal orig2 As PointDouble, ByVal r2 As Double, ByVal startAng2 As Double, ByVal endAng2 As Double) As Boolean
        ' Centres must match and radii must differ by under 0.1. Start and end points are then
        ' rebuilt from each arc's angles and compared start-to-start and end-to-end, so an arc
        ' whose start and end angles are exchanged does not match.
        If IsSamePoint(orig1, orig2) = True AndAlso Abs(r1 - r2) < 0.1 Then
            Dim ptS1 As PointDouble = GetExtendPt(orig1, startAng1, r1)
            Dim ptE1 As PointDouble = GetExtendPt(orig1, endAng1, r1)
            Dim ptS2 As PointDouble = GetExtendPt(orig2, startAng2, r2)
            Dim ptE2 As PointDouble = GetExtendPt(orig2, endAng2, r2)
            If IsSamePoint(ptS1, ptS2) = True AndAlso IsSamePoint(ptE1, ptE2) = True Then
                Return True
            End If
            Return False
        End If
        Return False
    End Function

    ''' <summary>
    ''' 判断两直线是否重合,也就是平行且无偏差
    ''' </summary>
    Public Shared Function IsOnSameLine(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean
        If IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then
            Return False
        End If
        If GetPtToLine(line1pt1, line1pt2, line2pt1) < 2 Then
            Return True
        ElseIf GetPtToLine(line1pt1, line1pt2, line2pt2) < 2 Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 是否重叠
    ''' </summary>
    Public Shared Function IsLineOnLine(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean
        ' Returns True when the shorter segment lies wholly within the longer one. The longer
        ' segment is the reference, one of the shorter's endpoints must be within 2 units of its
        ' line, and then both of the shorter's endpoints must pass IsOnSect against the reference
        ' segment.
        If IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then
            Return False
        End If

        Dim l1, l2 As Double
        l1 = CalcDistance(line1pt1, line1pt2)
        l2 = CalcDistance(line2pt1, line2pt2)
        If l1 > l2 Then
            If GetPtToLine(line1pt1, line1pt2, line2pt1) < 2 Then
                If IsOnSect(line2pt1, line1pt1, line1pt2) AndAlso IsOnSect(line2pt2, line1pt1, line1pt2) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf GetPtToLine(line1pt1, line1pt2, line2pt2) < 2 Then
                If IsOnSect(line2pt1, line1pt1, line1pt2) AndAlso IsOnSect(line2pt2, line1pt1, line1pt2) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            If GetPtToLine(line2pt1, line2pt2, line1pt1) < 2 Then
                If IsOnSect(line1pt1, line2pt1, line2pt2) AndAlso IsOnSect(line1pt2, line2pt1, line2pt2) Then
                    Return True
                Else
                    Return False
                End If
            ElseIf GetPtToLine(line2pt1, line2pt2, line1pt2) < 2 Then
                If IsOnSect(line1pt1, line2pt1, line2pt2) AndAlso IsOnSect(line1pt2, line2pt1, line2pt2) Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End If
    End Function


#Region "判断直线是否共线(IsLineCantionLine)"
    ''' <summary>
    ''' Returns True when two parallel segments lie on one line and touch or overlap. Endpoints
    ''' matching in either order give True at once. With IsOnlyPt False, a shared endpoint alone is
    ''' not enough: a free end of one segment must also pass IsBreakLine against the other. With
    ''' IsOnlyPt True, any shared endpoint is enough.
    ''' </summary>
    Public Shared Function IsLineCantionLine(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, Optional ByVal IsOnlyPt As Boolean = False) As Boolean
        If IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then
            Return False
        ElseIf (IsSamePoint(line1pt1, line2pt1) Or IsSamePoint(line1pt1, line2pt2)) AndAlso (IsSamePoint(line1pt2, line2pt1) Or IsSamePoint(line1pt2, line2pt2)) Then
            Return True
        ElseIf GetPtToLine(line1pt1, line1pt2, line2pt1) < 2 Then
            If IsOnlyPt = False Then
                If IsSamePoint(line1pt1, line2pt1) = True Then
                    If IsBreakLine(line1pt1, line1pt2, line2pt2) = True Or IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf IsSamePoint(line1pt1, line2pt2) = True Then
                    If IsBreakLine(line1pt1, line1pt2, line2pt1) = True Or IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf IsSamePoint(line1pt2, line2pt1) = True Then
                    If IsBreakLine(line1pt1, line1pt2, line2pt2) = True Or IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                        Return True
                    Else
                        Return False
                    End If
                ElseIf IsSamePoint(line1pt2, line2pt2) = True Then
                    If IsBreakLine(line1pt1, line1pt2, line2pt1) = True Or IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    ' No shared endpoint: any of the four endpoints passing IsBreakLine against
                    ' the other segment gives True.
                    If IsBreakLine(line1pt1, line1pt2, line2pt1) = True Or IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                        Return True
                    End If

                    If IsBreakLine(line2pt1, line2pt2, line1pt1) = True Or IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            Else
                ' With IsOnlyPt True, segments touching at any endpoint count without further
                ' tests.
                If IsSamePoint(line1pt1, line2pt1) = True Then
                    Return True
                ElseIf IsSamePoint(line1pt1, line2pt2) = True Then
                    Return True
                ElseIf IsSamePoint(line1pt2, line2pt1) = True Then
                    Return True
                ElseIf IsSamePoint(line1pt2, line2pt2) = True Then
                    Return True
                Else
                    If IsBreakLine(line1pt1, line1pt2, line2pt1) = True Or IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                        Return True
                    End If

                    If IsBreakLine(line2pt1, line2pt2, line1pt1) = True Or IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Else
            Return False
        End If
    End Function
#End Region

#Region "获取直线的重叠长度"
    ''' <summary>
    ''' Returns the length two collinear segments share. It returns 0 when they are not parallel,
    ''' are 2 units or more apart, or do not overlap. The branches follow IsLineCantionLine, but
    ''' each one returns the distance between the two points that bound the overlap.
    ''' </summary>
    Public Shared Function GetOverLineLen(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Double

        If IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then
            Return 0
        ElseIf (IsSamePoint(line1pt1, line2pt1) Or IsSamePoint(line1pt1, line2pt2)) AndAlso (IsSamePoint(line1pt2, line2pt1) Or IsSamePoint(line1pt2, line2pt2)) Then
            Return CalcDistance(line1pt1, line1pt2)
        ElseIf GetPtToLine(line1pt1, line1pt2, line2pt1) < 2 Then
            If IsSamePoint(line1pt1, line2pt1) = True Then
                If IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                    Return CalcDistance(line1pt1, line2pt2)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                    Return CalcDistance(line1pt1, line1pt2)
                Else
                    Return 0
                End If
            ElseIf IsSamePoint(line1pt1, line2pt2) = True Then
                If IsBreakLine(line1pt1, line1pt2, line2pt1) = True Then
                    Return CalcDistance(line1pt1, line2pt1)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                    Return CalcDistance(line1pt1, line1pt2)
                Else
                    Return 0
                End If
            ElseIf IsSamePoint(line1pt2, line2pt1) = True Then
                If IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                    Return CalcDistance(line1pt2, line2pt2)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                    Return CalcDistance(line1pt2, line1pt1)
                Else
                    Return 0
                End If
            ElseIf IsSamePoint(line1pt2, line2pt2) = True Then
                If IsBreakLine(line1pt1, line1pt2, line2pt1) = True Then
                    Return CalcDistance(line1pt2, line2pt1)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                    Return CalcDistance(line1pt2, line1pt1)
                Else
                    Return 0
                End If
            Else
                If IsBreakLine(line1pt1, line1pt2, line2pt1) = True AndAlso IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                    Return CalcDistance(line2pt1, line2pt2)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt1) = True AndAlso IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                    Return CalcDistance(line1pt1, line1pt2)
                ElseIf IsBreakLine(line1pt1, line1pt2, line2pt1) = True Then
                    If IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                        Return CalcDistance(line2pt1, line1pt1)
                    Else
                        Return CalcDistance(line2pt1, line1pt2)
                    End If
                ElseIf IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                    If IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                        Return CalcDistance(line2pt2, line1pt1)
                    Else
                        Return CalcDistance(line2pt2, line1pt2)
                    End If
                Else
                    Return 0
                End If
            End If
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Makes the same decisions as the overload above, but Ret also receives the overlap's bounding
    ''' points as four numbers, X1, Y1, X2, Y2, in that order. Ret is replaced by a new, empty
    ''' Collection on every call and stays empty whenever 0 is returned. Its items are read back
    ''' from index 1.
    ''' </summary>
    Public Shared Function GetOverLineLen(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByRef Ret As Collection) As Double
        Ret = New Collection
        If IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then
            Return 0
        ElseIf (IsSamePoint(line1pt1, line2pt1) Or IsSamePoint(line1pt1, line2pt2)) AndAlso (IsSamePoint(line1pt2, line2pt1) Or IsSamePoint(line1pt2, line2pt2)) Then
            Ret.Add(line1pt1.X)
            Ret.Add(line1pt1.Y)
            Ret.Add(line1pt2.X)
            Ret.Add(line1pt2.Y)
            Return CalcDistance(line1pt1, line1pt2)
        ElseIf GetPtToLine(line1pt1, line1pt2, line2pt1) < 2 Then
            If IsSamePoint(line1pt1, line2pt1) = True Then
                If IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                    Ret.Add(line1pt1.X)
                    Ret.Add(line1pt1.Y)
                    Ret.Add(line2pt2.X)
                    Ret.Add(line2pt2.Y)
                    Return CalcDistance(line1pt1, line2pt2)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                    Ret.Add(line1pt1.X)
                    Ret.Add(line1pt1.Y)
                    Ret.Add(line1pt2.X)
                    Ret.Add(line1pt2.Y)
                    Return CalcDistance(line1pt1, line1pt2)
                Else
                    Return 0
                End If
            ElseIf IsSamePoint(line1pt1, line2pt2) = True Then
                If IsBreakLine(line1pt1, line1pt2, line2pt1) = True Then
                    Ret.Add(line1pt1.X)
                    Ret.Add(line1pt1.Y)
                    Ret.Add(line2pt1.X)
                    Ret.Add(line2pt1.Y)
                    Return CalcDistance(line1pt1, line2pt1)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                    Ret.Add(line1pt1.X)
                    Ret.Add(line1pt1.Y)
                    Ret.Add(line1pt2.X)
                    Ret.Add(line1pt2.Y)
                    Return CalcDistance(line1pt1, line1pt2)
                Else
                    Return 0
                End If
            ElseIf IsSamePoint(line1pt2, line2pt1) = True Then
                If IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                    Ret.Add(line1pt2.X)
                    Ret.Add(line1pt2.Y)
                    Ret.Add(line2pt2.X)
                    Ret.Add(line2pt2.Y)
                    Return CalcDistance(line1pt2, line2pt2)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                    Ret.Add(line1pt2.X)
                    Ret.Add(line1pt2.Y)
                    Ret.Add(line1pt1.X)
                    Ret.Add(line1pt1.Y)
                    Return CalcDistance(line1pt2, line1pt1)
                Else
                    Return 0
                End If
            ElseIf IsSamePoint(line1pt2, line2pt2) = True Then
                If IsBreakLine(line1pt1, line1pt2, line2pt1) = True Then
                    Ret.Add(line1pt2.X)
                    Ret.Add(line1pt2.Y)
                    Ret.Add(line2pt1.X)
                    Ret.Add(line2pt1.Y)
                    Return CalcDistance(line1pt2, line2pt1)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                    Ret.Add(line1pt1.X)
                    Ret.Add(line1pt1.Y)
                    Ret.Add(line1pt2.X)
                    Ret.Add(line1pt2.Y)
                    Return CalcDistance(line1pt2, line1pt1)
                Else
                    Return 0
                End If
            Else
                If IsBreakLine(line1pt1, line1pt2, line2pt1) = True AndAlso IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                    Ret.Add(line2pt1.X)
                    Ret.Add(line2pt1.Y)
                    Ret.Add(line2pt2.X)
                    Ret.Add(line2pt2.Y)
                    Return CalcDistance(line2pt1, line2pt2)
                ElseIf IsBreakLine(line2pt1, line2pt2, line1pt1) = True AndAlso IsBreakLine(line2pt1, line2pt2, line1pt2) = True Then
                    Ret.Add(line1pt1.X)
                    Ret.Add(line1pt1.Y)
                    Ret.Add(line1pt2.X)
                    Ret.Add(line1pt2.Y)
                    Return CalcDistance(line1pt1, line1pt2)
                ElseIf IsBreakLine(line1pt1, line1pt2, line2pt1) = True Then
                    If IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                        Ret.Add(line2pt1.X)
                        Ret.Add(line2pt1.Y)
                        Ret.Add(line1pt1.X)
                        Ret.Add(line1pt1.Y)
                        Return CalcDistance(line2pt1, line1pt1)
                    Else
                        Ret.Add(line2pt1.X)
                        Ret.Add(line2pt1.Y)
                        Ret.Add(line1pt2.X)
                        Ret.Add(line1pt2.Y)
                        Return CalcDistance(line2pt1, line1pt2)
                    End If
                ElseIf IsBreakLine(line1pt1, line1pt2, line2pt2) = True Then
                    If IsBreakLine(line2pt1, line2pt2, line1pt1) = True Then
                        Ret.Add(line2pt2.X)
                        Ret.Add(line2pt2.Y)
                        Ret.Add(line1pt1.X)
                        Ret.Add(line1pt1.Y)
                        Return CalcDistance(line2pt2, line1pt1)
                    Else
                        Ret.Add(line1pt2.X)
                        Ret.Add(line1pt2.Y)
                        Ret.Add(line2pt2.X)
                        Ret.Add(line2pt2.Y)
                        Return CalcDistance(line2pt2, line1pt2)
                    End If
                Else
                    Return 0
                End If
            End If
        Else
            Return 0
        End If
    End Function
#End Region

#Region "判断直线是否完全在另外一直线上"
    Public Shared Function IsLineAtLine(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean
        If IsOnLine(line2pt1, line1pt1, line1pt2) And IsOnLine(line2pt2, line1pt1, line1pt2) Then
            If IsOnSect(line2pt1, line1pt1, line1pt2) And IsOnSect(line2pt2, line1pt1, line1pt2) Then
                Return True
            ElseIf IsOnSect(line1pt1, line2pt1, line2pt2) And IsOnSect(line1pt2, line2pt1, line2pt2) Then
                Return True
            Else
                If IsOnSect(line2pt1, line1pt1, line1pt2) Then
                    If IsSamePoint(line1pt1, line2pt1) Or IsSamePoint(line1pt2, line2pt1) Then
                        Return False
                    Else
                        Return True
                    End If
                ElseIf IsOnSect(line2pt2, line1pt1, line1pt2) Then
                    If IsSamePoint(line2pt2, line1pt1) Or IsSamePoint(line2pt2, line1pt2) Then
                        Return False
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function
#End Region

#Region "判断直线是否至少在另外一直线一段上"
    Public Shared Function IsPartLineAtLine(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble) As Boolean
        Dim d1, d2 As Double

        If IsOnLine(line2pt1, line1pt1, line1pt2) And IsOnLine(line2pt2, line1pt1, line1pt2) Then
            If IsOnSect(line2pt1, line1pt1, line1pt2) And IsOnSect(line2pt2, line1pt1, line1pt2) Then
                Return True
            ElseIf IsOnSect(line1pt1, line2pt1, line2pt2) And IsOnSect(line1pt2, line2pt1, line2pt2) Then
                Return True
            Else
                If IsOnSect(line2pt1, line1pt1, line1pt2) Then
                    If IsSamePoint(line1pt1, line2pt1) Or IsSamePoint(line1pt2, line2pt1) Then
                        Return False
                    Else
                        If IsOnSect(line1pt1, line2pt1, line2pt2) Then
                            d1 = CalcDistance(line2pt1, line1pt1)
                            d2 = CalcDistance(line2pt1, line2pt2)
                            If d1 > d2 / 2 Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            d1 = CalcDistance(line2pt1, line1pt2)
                            d2 = CalcDistance(line2pt1, line2pt2)
                            If d1 > d2 / 2 Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                ElseIf IsOnSect(line2pt2, line1pt1, line1pt2) Then
                    If IsSamePoint(line2pt2, line1pt1) Or IsSamePoint(line2pt2, line1pt2) Then
                        Return False
                    Else
                        If IsOnSect(line1pt1, line2pt1, line2pt2) Then
                            d1 = CalcDistance(line2pt2, line1pt1)
                            d2 = CalcDistance(line2pt2, line2pt1)
                            If d1 > d2 / 2 Then
                                Return True
                            Else
                                Return False
                            End If
                        Else
                            d1 = CalcDistance(line2pt2, line1pt2)
                            d2 = CalcDistance(line2pt2, line2pt1)
                            If d1 > d2 / 2 Then
                                Return True
                            Else
                                Return False
                            End If
                        End If
                    End If
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function
#End Region

#Region "判断圆弧是否完全在另外一圆弧上"
    ''' <summary>
    ''' Returns True when arc 1 passes IsArcParallel against arc 2, with 0 as the last argument, and
    ''' at least one of three points of arc 1 passes IsINArc for arc 2. The three points are the two
    ''' endpoints and the point at the average of the start and end angles.
    ''' </summary>
    Public Shared Function IsArcContainArc(ByVal orig1 As PointDouble, ByVal r1 As Double, ByVal starang1 As Double, ByVal endang1 As Double, ByVal orig2 As PointDouble, ByVal r2 As Double, ByVal starang2 As Double, ByVal endang2 As Double) As Boolean
        Dim cp As PointDouble, Ret1 As Integer
        Dim tPS() As PointDouble = Nothing

        If IsArcParallel(orig1, r1, starang1, endang1, orig2, r2, 0) = False Then
            Return False
        Else
            GetArcTowPs(orig1, r1, starang1, endang1, tPS)
            ' cp is placed at the plain average of the two angles, at radius r1.
            cp = GetExtendPt(orig1, (starang1 + endang1) / 2, r1)
            If IsINArc(tPS(0), orig2, r2, starang2, endang2, 0) = False AndAlso IsINArc(tPS(1), orig2, r2, starang2, endang2, 0) = False Then
                Ret1 = 0
            Else
                Ret1 = 1
            End If
            ' Ret1 is an Integer holding 0 or 1. Or with the Boolean from IsINArc, where True
            ' converts to −1, is a bitwise Or, and any nonzero result converts to True, so one
            ' qualifying point is enough.
            If Ret1 Or IsINArc(cp, orig2, r2, starang2, endang2, 0) Then
                Return True
            Else
                Return False
            End If
        End If
    End Function
#End Region

#Region "判断圆弧是否一部分在另外一圆弧上"
    ''' <summary>
    ''' After IsArcParallel passes, the arcs count as overlapping in two cases: their first
    ''' endpoints coincide, or both the start and end angles of the narrower arc fall within the
    ''' wider arc's sweep. That sweep is measured by GetArcAngle from the wider arc's start.
    ''' </summary>
    Public Shared Function IsArcOnArc(ByVal orig1 As PointDouble, ByVal r1 As Double, ByVal starang1 As Double, ByVal endang1 As Double, ByVal orig2 As PointDouble, ByVal r2 As Double, ByVal starang2 As Double, ByVal endang2 As Double) As Boolean
        Dim ang1, ang2 As Double
        If IsArcParallel(orig1, r1, starang1, endang1, orig2, r2) = False Then
            Return False
        Else
            ' ang1 and ang2 are each arc's sweep, taken from GetArcAngle(start, end).
            ang1 = GetArcAngle(starang1, endang1)
            ang2 = GetArcAngle(starang2, endang2)

            Dim tps1() As PointDouble = Nothing
            Dim tps2() As PointDouble = Nothing

            GetArcTowPs(orig1, r1, starang1, endang1, tps1)
            GetArcTowPs(orig2, r2, starang2, endang2, tps2)
            If IsSamePoint(tps1(0), tps2(0)) = True Then
                Return True
            Else
                ' Example, if GetArcAngle returns the sweep from its first angle to its second:
                ' arc 1 from 0 to 90 and arc 2 from 30 to 60 give sweeps of 90 and 30. The sweeps
                ' from 0 to 30 and from 0 to 60 are both under 90, so the result is True. Equal
                ' sweeps go to the Else branch, with arc 2 as the reference.
                If ang1 > ang2 Then
                    If ang1 > GetArcAngle(starang1, starang2) And ang1 > GetArcAngle(starang1, endang2) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    If ang2 > GetArcAngle(starang2, starang1) And ang2 > GetArcAngle(starang2, endang1) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        End If
    End Function
#End Region

#Region "判断圆弧是否完全相同"
    Public Shared Function IsArcAtArc(ByVal orig1 As PointDouble, ByVal r1 As Double, ByVal starang1 As Double, ByVal endang1 As Double, ByVal orig2 As PointDouble, ByVal r2 As Double, ByVal starang2 As Double, ByVal endang2 As Double) As Boolean
        Dim ang1, ang2, ang3 As Double
        ' Needs the same centre and radii within 0.5. Identical endpoints give True. So does
        ' either arc's start lying inside the other's sweep, or either arc's end lying inside the
        ' other's sweep measured from that other arc's start.
        If IsSamePoint(orig1, orig2) = True AndAlso Abs(r1 - r2) < (0.5) Then
            ang1 = GetArcAngle(starang1, endang1)
            ang2 = GetArcAngle(starang2, endang2)

            Dim tps1() As PointDouble = Nothing
            Dim tps2() As PointDouble = Nothing
            GetArcTowPs(orig1, r1, starang1, endang1, tps1)
            GetArcTowPs(orig2, r2, starang2, endang2, tps2)
            If IsSamePoint(tps1(0), tps2(0)) = True AndAlso IsSamePoint(tps1(1), tps2(1)) = True Then
                Return True
            Else
                If ang1 > GetArcAngle(starang1, starang2) Or ang2 > GetArcAngle(starang2, starang1) Then
                    Return True
                Else
                    ang3 = GetArcAngle(starang1, endang2)
                    ' A sweep under 0.1 means arc 2 ends where arc 1 starts. Exit Function then
                    ' returns the default False, so arcs that only touch are rejected without
                    ' trying the mirror test.
                    If System.Math.Abs(ang3) < 0.1 Then
                        Exit Function
                    End If
                    If ang1 > ang3 Then
                        Return True
                    End If
                    ' Mirror test: arc 1's end checked against arc 2's sweep from its start.
                    ang3 = GetArcAngle(starang2, endang1)
                    If System.Math.Abs(ang3) < 0.1 Then
                        Exit Function
                    End If
                    If ang2 > ang3 Then
                        Return True
                    End If
                End If
            End If
        End If
        ' Reached when centres or radii differ, or when none of the tests above found an overlap.
        Return False
    End Function
#End Region

#End Region

End Class
