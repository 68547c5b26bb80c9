' Shared plane-geometry helpers for CAD entities: coincidence tests with fixed tolerances, arc and
' angle arithmetic, circles built from points, segment and polygon crossing and distance tests,
' height interpolation, and drawing onto the Graphics held by a CadCore. Angles are in degrees,
' and an arc's span runs from its start angle to its end angle through GetArcAngle, with negative
' differences wrapped by adding 360. Most tests rest on IsSamePoint's tolerance of one unit per
' axis, so coordinates are compared at whole-unit scale. CalcSubLen and DrawArc pass an arc on as
' 360 minus its end angle to 360 minus its start angle, which mirrors the arc and swaps its ends
' before it reaches the intersection helpers or GDI+. The methods keep no state of their own, so
' they can be called in any order.
Partial Public Class ComponentMath

    ''' <summary>
    ''' 判断弧1是否与弧2部分重合
    ''' </summary>
    ''' <param name="orig1">弧1圆心</param>
    ''' <param name="r1">弧1半径</param>
    ''' <param name="starang1">弧1起始角度</param>
    ''' <param name="endang1">弧1终止角度</param>
    ''' <param name="orig2">弧2圆心</param>
    ''' <param name="r2">弧2半径</param>
    ''' <param name="starang2">弧2起始角度</param>
    ''' <param name="endang2">弧2终止角度</param>
    Public Shared Function IsPartArcAtArc(ByVal orig1 As CadLib.PointDouble, ByVal r1 As Double, ByVal starang1 As Double, ByVal endang1 As Double, ByVal orig2 As CadLib.PointDouble, ByVal r2 As Double, ByVal starang2 As Double, ByVal endang2 As Double) As Boolean
        Dim ang1, ang2 As Double
        Dim ps1(), ps2() As CadLib.PointDouble

        ' Each span is the counter-clockwise sweep from start to end, so an arc from 350 to 10
        ' spans 20 degrees.
        ang1 = GetArcAngle(starang1, endang1)
        ang2 = GetArcAngle(starang2, endang2)
        ps1 = Nothing
        ps2 = Nothing
        ' The arcs must share a centre within IsSamePoint's tolerance and have radii less than
        ' half a unit apart; anything else is reported as no overlap.
        If IsSamePoint(orig1, orig2) = True AndAlso Math.Abs(r1 - r2) < 0.5 Then
            GetArcTowPs(orig1, r1, starang1, endang1, ps1)
            GetArcTowPs(orig2, r2, starang2, endang2, ps2)

            ' GetArcTowPs fills both arrays, and a match on both their first and second entries
            ' counts as overlap without any angle test.
            If IsSamePoint(ps1(0), ps2(0)) = True AndAlso IsSamePoint(ps1(1), ps2(1)) = True Then
                Return True
            End If

            ' Both angles of arc 2 fall inside arc 1's sweep when measured from starang1, so arc 2
            ' lies within arc 1.
            If ang1 > GetArcAngle(starang1, starang2) AndAlso ang1 > GetArcAngle(starang1, endang2) Then
                Return True
            ElseIf ang1 > GetArcAngle(starang1, starang2) Then
                If GetArcAngle(starang2, endang1) > ang2 / 2 Then
                    Return True
                Else
                    Return False
                End If
            ElseIf ang1 > GetArcAngle(starang1, endang2) Then
                If GetArcAngle(starang1, endang2) > ang2 / 2 Then
                    Return True
                Else
                    Return False
                End If
            ElseIf ang2 > GetArcAngle(starang2, starang1) AndAlso ang1 > GetArcAngle(starang2, endang1) Then
                Return True
            ElseIf ang2 > GetArcAngle(starang2, starang1) Then
                If GetArcAngle(starang1, endang2) > ang1 / 2 Then
                    Return True
                Else
                    Return False
                End If
            ElseIf ang2 > GetArcAngle(starang2, endang1) Then
                If GetArcAngle(starang2, endang1) > ang1 / 2 Then
                    Return True
                Else
                    Return False
                End If
            Else
                ' Neither arc has an end inside the other, so the arcs are treated as disjoint.
                Return False
            End If

        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' 计算要素与区域的重合长度
    ''' </summary>
    Public Shared Function CalcSubLen(ByVal Baseobj As CadLib.GraphicsBlock, ByVal srcObj As CadLib.GraphicsBlock, ByVal destObj As CadLib.GraphicsBlock) As Integer
        Dim p As CadLib.PointDouble
        Dim len As Double = 0
        Dim i, j As Integer


        ' The result is 0 when there is no destination, when it is an ellipse, or when the
        ' bounding rectangles of source and destination do not meet. Otherwise destObj is used as
        ' a polyline.
        If destObj Is Nothing Then Return 0
        If TypeOf destObj Is CadLib.EllipseBlock Then Return 0
        If srcObj.DblMbr.InterSectWith(destObj.DblMbr) = False Then Return 0
        Dim poly2 As CadLib.PolyLineBlock = destObj
        Dim pcount As Integer = 0
        ' Each destination segment is intersected with the source. Every accepted hit adds the
        ' distance from the hit to the segment endpoint that IsSameSideToLine accepts against
        ' Baseobj, or else to the other endpoint.
        For i = 0 To poly2.ps.Length - 2
            If TypeOf srcObj Is CadLib.PolyLineBlock Then
                Dim poly1 As CadLib.PolyLineBlock = srcObj
                ' For a polyline source, only its first segment, ps(0) to ps(1), is used.
                p = GetTowLineIntersecPt(poly1.ps(0), poly1.ps(1), poly2.ps(i), poly2.ps(i + 1))
                If IsLineLineBreak(poly1.ps(0), poly1.ps(1), poly2.ps(i), poly2.ps(i + 1), p) = True Then
                    If IsSameSideToLine(Baseobj, p, poly2.ps(i)) Then
                        len += CalcDistance(p, poly2.ps(i))
                    Else
                        len += CalcDistance(p, poly2.ps(i + 1))
                    End If
                    pcount += 1
                End If
            Else
                Dim arc1 As CadLib.ArcBlock = srcObj
                Dim ps() As CadLib.PointDouble = Nothing
                ' The arc's angles are passed mirrored and swapped, so GetArcLineIntersectPt and
                ' IsArcLineBreak see the arc in their own angle convention. Centre and radius come
                ' from the arc's bounding rectangle.
                GetArcLineIntersectPt(poly2.ps(i), poly2.ps(i + 1), GetOriginPtByMbr(arc1.DblMbr), GetRadiusByMbr(arc1.DblMbr), 360 - arc1.EndAng, 360 - arc1.StartAng, ps)
                If ps Is Nothing = False Then
                    For j = 0 To ps.Length - 1
                        If IsArcLineBreak(GetOriginPtByMbr(arc1.DblMbr), GetRadiusByMbr(arc1.DblMbr), 360 - arc1.EndAng, 360 - arc1.StartAng, poly2.ps(i), poly2.ps(i + 1), ps(j)) = True Then
                            p = ps(j)
                            If IsSameSideToLine(Baseobj, p, poly2.ps(i)) Then
                                len += CalcDistance(p, poly2.ps(i))
                            Else
                                len += CalcDistance(p, poly2.ps(i + 1))
                            End If
                            pcount += 1
                        End If

                    Next

                End If
            End If

            ' The loop stops once two hits are counted. An arc can add two hits in one segment, so
            ' the count can pass 2; for example, one earlier hit plus two more gives 3, and the
            ' result is then 0.
            If pcount >= 2 Then
                Exit For
            End If
        Next
        ' A length is returned only for exactly two hits. CInt rounds to the nearest integer, with
        ' halves going to the even value.
        If pcount = 2 Then
            Return CInt(len)
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' 判断点是否整数坐标相同
    ''' </summary>
    Shared Function IsSamePoint(ByVal pt1 As Point, ByVal pt2 As Point) As Boolean
        ' The tolerance is an inclusive square box of one unit per axis, not a radius, so (0,0)
        ' and (1,1) match while (0,0) and (1.01,0) do not.
        If Math.Abs(pt1.X - pt2.X) <= 1 And Math.Abs(pt1.Y - pt2.Y) <= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 判断点是否整数坐标相同
    ''' </summary>
    Shared Function IsSamePoint(ByVal pt1 As PointF, ByVal pt2 As PointF) As Boolean
        If Math.Abs(pt1.X - pt2.X) <= 1 And Math.Abs(pt1.Y - pt2.Y) <= 1 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' 判断点是否相同
    ''' </summary>
    Shared Function IsSamePoint(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Boolean
        If Math.Abs(pt1.X - pt2.X) <= 1 And Math.Abs(pt1.Y - pt2.Y) <= 1 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 高精度判断点的小数点是否相同
    ''' </summary>
    Shared Function HightIsSamePoint(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Boolean
        ' Same box test as IsSamePoint, with a half-width of 0.0001 for callers that need fine
        ' comparison.
        If Math.Abs(pt1.X - pt2.X) <= 0.0001 And Math.Abs(pt1.Y - pt2.Y) <= 0.0001 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 画弧
    ''' </summary>
    Shared Sub DrawArc(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal cadobj As CadLib.CadCore, Optional ByVal redPen As Boolean = False)
        ' Both branches map the stored angles into GDI+ form: the new start is 360 minus EndAngle,
        ' and the sweep equals EndAngle minus StartAngle. For example, 30 to 120 becomes a start
        ' of 240 with a sweep of 90. The rectangle is the circle's bounding square.
        If redPen = False Then
            If Radius = 0D Then Exit Sub
            Dim tempAng As Double = 0
            tempAng = 360 - EndAngle
            EndAngle = 360 - StartAngle
            StartAngle = tempAng
            tempAng = EndAngle - StartAngle
            cadobj.g.DrawArc(Pens.White, CSng(OriginPt.X - Radius), CSng(OriginPt.Y - Radius), CSng(Radius * 2), CSng(Radius * 2), CSng(StartAngle), CSng(tempAng))
        Else
            If Radius = 0D Then Exit Sub
            Dim tempAng As Double = 0
            tempAng = 360 - EndAngle
            EndAngle = 360 - StartAngle
            StartAngle = tempAng
            tempAng = EndAngle - StartAngle
            ' The red pen is 5 units wide and created per call, so Using disposes it. The white
            ' branch uses the shared system pen, which must not be disposed.
            Using tPen As New Pen(Color.Red, 5)
                cadobj.g.DrawArc(tPen, CSng(OriginPt.X - Radius), CSng(OriginPt.Y - Radius), CSng(Radius * 2), CSng(Radius * 2), CSng(StartAngle), CSng(tempAng))
            End Using
        End If
    End Sub

    ''' <summary>
    ''' 画一条线
    ''' </summary>
    Shared Sub DrawLine(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal CadObj As CadLib.CadCore, Optional ByVal redPen As Boolean = False)
        If redPen = False Then
            ' PointDblToPoint converts the double points to Point before GDI+ draws them.
            CadObj.g.DrawLine(Pens.White, PointDblToPoint(pt1), PointDblToPoint(pt2))
        Else
            Using tPen As New Pen(Color.Red, 5)
                CadObj.g.DrawLine(tPen, PointDblToPoint(pt1), PointDblToPoint(pt2))
            End Using
        End If
    End Sub

    ''' <summary>
    ''' 画折线
    ''' </summary>
    Shared Sub DrawLines(ByVal ps() As CadLib.PointDouble, ByVal CadObj As CadLib.CadCore, Optional ByVal redPen As Boolean = False)
        If redPen = False Then
            Dim p() As Point = Nothing
            ' PsDblToPs fills p from ps before the whole polyline is drawn in one call.
            PsDblToPs(ps, p)
            CadObj.g.DrawLines(Pens.White, p)
        Else
            Dim p() As Point = Nothing
            PsDblToPs(ps, p)
            Using tPen As New Pen(Color.Red, 5)
                CadObj.g.DrawLines(tPen, p)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' 通过三个点求出圆心、求出确定了角度的圆信息
    ''' </summary>
    Shared Function ThreeEnsureCircle(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt3 As CadLib.PointDouble, ByRef OriginPt As CadLib.PointDouble, ByRef Radius As Double, ByRef StartAngle As Double, ByRef EndAngle As Double) As Boolean
        Dim tangle As Double

        ' Any two points that coincide within tolerance cannot define a circle, so the method
        ' returns False and leaves the outputs untouched.
        If IsSamePoint(pt1, pt2) = True Or IsSamePoint(pt1, pt3) = True Or IsSamePoint(pt2, pt3) = True Then
            Return False
        End If
        EnsureCircle(pt1, pt2, pt3, OriginPt, Radius)
        ' The method gives up when EnsureCircle leaves OriginPt as a point that IsPtDblNothing
        ' accepts.
        If IsPtDblNothing(OriginPt) = True Then
            Return False
        End If
        StartAngle = GetLineAngle(pt1, OriginPt)
        EndAngle = GetLineAngle(pt3, OriginPt)
        ' The angle at the centre from pt1 to pt3 is compared with the angle from pt1 to pt2. This
        ' decides whether the arc runs from pt1 to pt3 or is swapped to run from pt3 to pt1, and
        ' 360 is added to the end angle where needed so it ends above the start.
        tangle = GetTowLinesAngle(pt1, pt3, OriginPt)
        Dim tangle2 As Double = GetTowLinesAngle(pt1, pt2, OriginPt)
        If tangle > tangle2 Then
            If StartAngle > EndAngle Then
                EndAngle = EndAngle + 360
            End If
        Else
            If EndAngle > StartAngle Then
                Dim temp As Double = EndAngle
                EndAngle = StartAngle + 360
                StartAngle = temp

            Else
                Dim temp As Double = EndAngle
                EndAngle = StartAngle
                StartAngle = temp
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' 给定圆上两点与半径求圆心
    ''' </summary>
    Shared Function CalOriginPt(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal radius As Double, ByVal pt As CadLib.PointDouble) As CadLib.PointDouble
        Dim ang, len, len2 As Double
        Dim tempPt As New CadLib.PointDouble

        ' For coincident chord ends, the result is a newly constructed PointDouble, not a computed
        ' centre.
        If IsSamePoint(pt1, pt2) = True Then Return tempPt
        ' The chord direction chosen by EnsurEddyAngle depends on which side pt is on. Adding 90
        ' turns it into the perpendicular on which the centre is placed.
        ang = EnsurEddyAngle(pt1, pt2, pt)
        ang += 90
        Dim tPt3 As New CadLib.PointDouble((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
        len2 = CalcDistance(pt1, pt2)
        ' A chord within one unit of the diameter puts the centre at its midpoint. A chord longer
        ' than the diameter gives Nothing.
        If Math.Abs(len2 - radius * 2) < 1 Then
            Return tPt3
        ElseIf len2 > radius * 2 Then
            Return Nothing
        End If
        ' The distance from the midpoint to the centre is the square root of r squared minus half
        ' the chord squared. For example, a chord of 6 and a radius of 5 give 4.
        len = Math.Sqrt(radius * radius - (len2 / 2) * (len2 / 2))

        tempPt = GetExtendPt(tPt3, ang, len)

        Return tempPt

    End Function

    ''' <summary>
    ''' 给定圆上两点与圆外一点求圆半径
    ''' </summary>
    Shared Function CalRadius(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt As CadLib.PointDouble) As Double
        Dim radius As Double = 0
        Dim tPt3 As New CadLib.PointDouble((pt1.X + pt2.X) / 2, (pt1.Y + pt2.Y) / 2)
        Dim tInterSectPt As CadLib.PointDouble


        Dim tempPt As CadLib.PointDouble = pt1
        ' Rotating pt1 by 90 degrees about the chord midpoint gives a second point on the
        ' perpendicular bisector. NormalLineInterSect then drops pt onto that bisector, and the
        ' foot is taken as the centre, so the radius is its distance to pt1.
        RotatePoint(tempPt, 90, tPt3)
        tInterSectPt = NormalLineInterSect(pt, tPt3, tempPt)
        radius = CalcDistance(tInterSectPt, pt1)

        Return radius

    End Function


    ''' <summary>
    ''' 求出三角内角角度
    ''' </summary>
    Shared Function EnsurEddyAngle(ByVal linePt1 As CadLib.PointDouble, ByVal linePt2 As CadLib.PointDouble, ByVal lineOut As CadLib.PointDouble) As Double
        ' Comparing the angle at the midpoint to linePt2 with the angle to lineOut selects which
        ' of the two chord directions is returned. lineOut is the only input that can switch the
        ' result.
        Dim midPt As CadLib.PointDouble = New CadLib.PointDouble((linePt1.X + linePt2.X) / 2, (linePt1.Y + linePt2.Y) / 2)
        Dim Out1 As Double = GetTowLinesAngle(linePt1, linePt2, midPt)
        Dim Out2 As Double = GetTowLinesAngle(linePt1, lineOut, midPt)
        If Out1 > Out2 Then
            Return GetLineAngle(linePt1, linePt2)
        Else
            Return GetLineAngle(linePt2, linePt1)
        End If
    End Function


    Shared Function EnsurDirectAngle(ByVal linePt1 As CadLib.PointDouble, ByVal linePt2 As CadLib.PointDouble, ByVal lineOut As CadLib.PointDouble) As Double
        ' lineOut is dropped perpendicularly onto the line. When it already lies on the line, the
        ' chord direction plus 90 is returned. Otherwise, the direction between lineOut and its
        ' foot is returned.
        Dim midPt As CadLib.PointDouble = NormalLineInterSect(lineOut, linePt1, linePt2)
        If IsSamePoint(midPt, lineOut) = True Then
            Return GetLineAngle(linePt1, linePt2) + 90
        Else
            Return GetLineAngle(midPt, lineOut)
        End If
    End Function

    ''' <summary>
    ''' 获得一段弧的弧度
    ''' 如果开始角度大于结束角度的话，结果将大于360度
    ''' </summary>
    Shared Function GetArcAngle(ByVal StarAngle As Double, ByVal EndAngle As Double) As Double
        Dim Angle As Double = 0
        ' For example, 350 to 10 gives -340, which is wrapped to 20.
        Angle = EndAngle - StarAngle
        If Angle < 0 Then
            Return Angle + 360
        Else
            Return Angle
        End If
    End Function


    Shared Function GetArcBegEndAngle(ByVal StarAngle As Double, ByVal EndAngle As Double) As Double
        Dim Angle As Double = 0
        ' This is the same wrap as GetArcAngle.
        Angle = EndAngle - StarAngle
        If Angle < 0 Then
            Return Angle + 360
        Else
            Return Angle
        End If
    End Function

    ''' <summary>
    ''' 获得截面的实际高度
    ''' </summary>
    Shared Function GetCPTHeightByTipboard(ByVal curPt As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble, _
                                           ByVal pt2 As CadLib.PointDouble, _
                                           ByVal angle As Double, ByVal height As Double) As Double
        ' The angle is in degrees. A flat slope returns the height unchanged, as does a point
        ' whose foot lands on pt1.
        If angle = 0 Then Return height

        Dim pt3 As CadLib.PointDouble = NormalLineInterSect(curPt, pt1, pt2)

        If IsSamePoint(pt1, pt3) Then Return height
        Dim len As Double = CalcDistance(pt3, pt1)
        ' When the foot of curPt lies on pt2's side of pt1, the height rises by the distance times
        ' tan(angle). Otherwise it falls by the same amount. For example, at 45 degrees and a
        ' distance of 10, the change is 10.
        If IsSameAngle1(GetLineAngle(pt3, pt1), GetLineAngle(pt2, pt1)) Then

            Dim deltaheight As Double = len * Math.Tan(angle / 180 * Math.PI)
            Return deltaheight + height
        Else

            Dim deltaheight As Double = len * Math.Tan(angle / 180 * Math.PI)
            Return height - deltaheight
        End If

    End Function


    ''' <summary>
    ''' 从一个ID列中剔除重复的ID
    ''' </summary>
    Public Shared Sub PickdIstinct(ByVal fids() As Integer, ByRef outfids() As Integer)
        Dim i, j As Integer

        ' A Nothing or empty input leaves outfids as the caller passed it.
        If fids Is Nothing OrElse fids.Length = 0 Then Exit Sub
        ' The first occurrence of each value is kept in input order, and the array grows by one
        ' for each new value. For example, {3,1,3,2} gives {3,1,2}.
        ReDim outfids(0)
        outfids(0) = fids(0)

        For i = 1 To fids.Length - 1
            For j = 0 To outfids.Length - 1
                If fids(i) = outfids(j) Then Exit For
            Next
            ' After a full run without a match, the For loop leaves j equal to outfids.Length,
            ' which marks the value as new.
            If j >= outfids.Length Then
                ReDim Preserve outfids(outfids.Length)
                outfids(outfids.Length - 1) = fids(i)
            End If
        Next
    End Sub


    ''' <summary>
    ''' 根据二点的高程和分割点，分析分割点的高程
    ''' </summary>
    Shared Function CalHeight(ByVal pt1 As CadLib.PointDouble, ByVal height1 As Integer, ByVal pt2 As CadLib.PointDouble, ByVal height2 As Integer, ByVal pt As CadLib.PointDouble) As Integer
        Dim dheight As Integer
        Dim len1, len2 As Double

        ' Equal heights return at once. A missing split point gives the rounded average of the two
        ' heights.
        dheight = height2 - height1
        If dheight = 0 Then Return height2
        If IsPtDblNothing(pt) Then
            Return CInt((height1 + height2) / 2)
        Else

            len1 = CalcDistance(pt1, pt2)
            len2 = CalcDistance(pt1, pt)
            ' Linear interpolation by the distance from pt1. For example, heights 100 and 200 over
            ' a length of 10 with pt at 4 give CInt(0.4 * 100) + 100 = 140. The distance has no
            ' sign, and a point beyond pt2 extrapolates.
            Dim valheight2 As Integer = CInt(len2 / len1 * dheight)
            Return valheight2 + height1

        End If
    End Function

    ''' <summary>
    ''' 根据二点的高程和分割点，分析分割点的高程
    ''' </summary>
    Shared Function CalHeight(ByVal bpt As CadLib.PointDouble, ByVal height1 As Integer, _
                              ByVal ept As CadLib.PointDouble, ByVal height2 As Integer, _
                              ByVal pt As CadLib.PointDouble, ByVal orig As CadLib.PointDouble) As Integer
        Dim a1 As Double = GetLineAngle(bpt, orig)
        Dim a2 As Double = GetLineAngle(ept, orig)
        Dim a3 As Double = GetLineAngle(pt, orig)
        Dim dangle1, dangle2 As Double
        Dim dheight As Integer
        ' Interpolation uses each point's angle about orig in place of distance. For example,
        ' angles of 0, 90 and 30 with heights 100 and 160 give CInt(30 / 90 * 60) + 100 = 120.
        dangle1 = a2 - a1
        dangle2 = a3 - a1
        dheight = height2 - height1
        ' When bpt and ept sit at the same angle about orig, the result is 0, not either height.
        If dangle1 = 0 Then Return 0
        Dim valheight2 As Integer = CInt(dangle2 / dangle1 * dheight)
        Return valheight2 + height1
    End Function

    ''' <summary>
    ''' 交换二个点的值
    ''' </summary>
    Shared Sub SwapValue(ByRef Pt1 As CadLib.PointDouble, ByRef Pt2 As CadLib.PointDouble)
        Dim pt As CadLib.PointDouble
        pt = Pt1
        Pt1 = Pt2
        Pt2 = pt

    End Sub

    ''' <summary>
    ''' 求一个点关于一条线的对称点
    ''' </summary>
    Shared Function GetJXPt(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt As CadLib.PointDouble) As CadLib.PointDouble
        Dim ipt As CadLib.PointDouble
        Dim rpt As CadLib.PointDouble
        ' ipt is the foot of the perpendicular from pt to the line, and the mirror image is 2 *
        ' ipt - pt. For example, pt (3,4) across the x-axis gives (3,-4).
        ipt = NormalLineInterSect(pt, pt1, pt2)
        rpt.X = ipt.X * 2 - pt.X
        rpt.Y = ipt.Y * 2 - pt.Y
        Return rpt
    End Function

    Shared Function IsArcRectBreak(ByVal pt As CadLib.PointDouble, ByVal r As Double, ByVal starteng As Double, ByVal endeng As Double, ByRef pts() As CadLib.PointDouble) As Boolean

    End Function


    ''' <summary>
    ''' 求线与线的角度,返回小于360度的角度，顺时针为正方向
    ''' </summary>
    Shared Function LineLineAngle(ByVal pt0 As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble, ByVal linept0 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble) As Double
        ' p0 is where the two lines meet. On each line, an endpoint that is not at p0 is picked so
        ' that a direction from p0 is defined.
        Dim p0 As CadLib.PointDouble = GetTowLineIntersecPt(pt0, pt1, linept0, linept1)
        Dim ppt0, ppt1 As CadLib.PointDouble
        If IsSamePoint(pt0, p0) = False Then
            ppt0 = pt0
        Else
            ppt0 = pt1
        End If
        If IsSamePoint(linept0, p0) = False Then
            ppt1 = linept0
        Else
            ppt1 = linept1
        End If
        Dim lineangle1 As Double = GetLineAngle(ppt0, p0)
        Dim lineangle2 As Double = GetLineAngle(ppt1, p0)
        ' The difference of the two directions is wrapped once into positive range. For example,
        ' 300 and 30 give -270, which becomes 90.
        Dim angle As Double = lineangle2 - lineangle1
        If angle < 0 Then
            Return angle + 360
        Else
            Return angle
        End If
    End Function

    ''' <summary>
    ''' 求三角形的第四点
    ''' </summary>
    Shared Function GetTrianglePt(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt3 As CadLib.PointDouble) As CadLib.PointDouble
        Dim tpt1 As CadLib.PointDouble
        Dim tpt2 As CadLib.PointDouble
        Dim angle As Double = 0
        ' At pt1 and at pt2, a ray is cast from the direction toward the other base vertex, turned
        ' by half the angle that vertex makes with pt3. Its length of 3000 only supplies a second
        ' point, and the result is where the two rays' lines meet.
        Dim angle2 As Double = GetTowLinesAngle(pt2, pt3, pt1)
        angle = GetLineAngle(pt2, pt1) + angle2 / 2
        tpt1 = GetExtendPt(pt1, angle, 3000)
        angle2 = GetTowLinesAngle(pt1, pt3, pt2)
        angle = GetLineAngle(pt1, pt2) + angle2 / 2
        tpt2 = GetExtendPt(pt2, angle, 3000)
        Return GetTowLineIntersecPt(pt1, tpt1, pt2, tpt2)

    End Function

    Shared Function GetArcAngleByLength(ByVal Radius As Double, ByVal Length As Integer) As Double
        ' The degree span is the arc length over the circumference times 360. For example, a
        ' length of 157 on a radius of 100 gives about 90 degrees.
        Return Length * 360 / (2 * Radius * Math.PI)
    End Function


    ''' <summary>
    ''' 判断线段是否与矩形相交
    ''' </summary>
    Shared Function IsSectRectBreak(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pts() As CadLib.PointDouble) As Boolean
        Dim i As Integer
        If pts Is Nothing Then Return False
        If pts.Length = 0 Then Return False
        ' An open ring is closed by appending its first point. ReDim Preserve allocates a new
        ' array for the local parameter, so the caller's array is not changed.
        If IsSamePoint(pts(0), pts(pts.Length - 1)) = False Then
            ReDim Preserve pts(pts.Length)
            pts(pts.Length - 1) = pts(0)
        End If
        For i = 0 To pts.Length - 2
            ' Zero-length edges are skipped. The first edge that crosses the segment ends the
            ' search, so any closed polygon works, not only a rectangle.
            If IsSamePoint(pts(i), pts(i + 1)) Then Continue For
            If IsSectSectBreak(pt1, pt2, pts(i), pts(i + 1)) = True Then
                Return True
            End If

        Next
        Return False

    End Function

    ''' <summary>
    ''' 判断一条直线是否与矩型相交
    ''' </summary>
    Shared Function IsLineRectBreak(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pts() As CadLib.PointDouble) As Boolean
        Dim i As Integer
        Dim p As CadLib.PointDouble
        If pts Is Nothing Then Return False
        If pts.Length = 0 Then Return False
        If IsSamePoint(pts(0), pts(pts.Length - 1)) = False Then
            ReDim Preserve pts(pts.Length)
            pts(pts.Length - 1) = pts(0)
        End If
        For i = 0 To pts.Length - 2
            If IsSamePoint(pts(i), pts(i + 1)) Then Continue For
            ' The line is treated as unbounded. Parallel edges are skipped, and the crossing point
            ' of the two lines must then fall on the edge by IsBreakLine.
            If IsParallel(pt1, pt2, pts(i), pts(i + 1)) Then Continue For
            p = GetTowLineIntersecPt(pt1, pt2, pts(i), pts(i + 1))
            If IsBreakLine(pts(i), pts(i + 1), p) = True Then
                Return True
            End If

        Next
        Return False

    End Function


    ''' <summary>
    ''' 判断线段与线段是否相交
    ''' </summary>
    Shared Function IsSectSectBreak(ByVal linept0 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal pt0 As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble) As Boolean
        ' A segment that collapses to a point turns the test into whether that point lies on the
        ' other segment.
        If IsSamePoint(linept0, linept1) = True Then
            Return IsOnSect(linept0, pt0, pt1)
        End If
        If IsSamePoint(pt0, pt1) = True Then
            Return IsOnSect(pt0, linept0, linept1)
        End If

        ' Any pair that IsParallel reports is treated as not crossing, before the intersection is
        ' computed.
        If IsParallel(linept0, linept1, pt0, pt1) Then
            Return False
        End If
        Dim p As CadLib.PointDouble = GetTowLineIntersecPt(linept0, linept1, pt0, pt1)
        ' The crossing point of the two lines must lie on both segments.
        If IsOnSect(p, linept0, linept1) = True AndAlso IsOnSect(p, pt0, pt1) = True Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 计算线段与线段的最短距离
    ''' </summary>
    Shared Function GetSectToSectMinLen(ByVal pt0 As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble, ByVal linept0 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble) As Double
        Dim dist1, dist2 As Double
        Dim flg As Boolean = False
        Dim p As CadLib.PointDouble

        ' Degenerate inputs are handled first: two points give their distance, and one point gives
        ' its distance to the other segment's line.
        If IsSamePoint(pt0, pt1) = True AndAlso IsSamePoint(linept0, linept1) = True Then
            Return CalcDistance(pt0, linept0)
        End If
        If IsSamePoint(pt0, pt1) Then
            Return GetPtToLine(linept0, linept1, pt0)
        End If
        If IsSamePoint(linept0, linept1) = True Then
            Return GetPtToLine(pt0, pt1, linept0)
        End If

        ' Each endpoint is dropped onto the other segment. Where the foot lands inside that
        ' segment, the perpendicular distance is a candidate, and flg records that one was found.
        ' For example, (0,0)-(10,0) against (5,3)-(5,8) gives 3.
        p = NormalLineInterSect(pt0, linept0, linept1)
        If IsOnSect(p, linept0, linept1) = True Then
            dist1 = GetPtToLine(linept0, linept1, pt0)
            If flg = False Then
                flg = True
                dist2 = dist1
            Else
                If dist1 < dist2 Then dist2 = dist1
            End If
        End If
        p = NormalLineInterSect(pt1, linept0, linept1)
        If IsOnSect(p, linept0, linept1) = True Then
            dist1 = GetPtToLine(linept0, linept1, pt1)
            If flg = False Then
                flg = True
                dist2 = dist1
            Else
                If dist1 < dist2 Then dist2 = dist1
            End If
        End If
        p = NormalLineInterSect(linept0, pt0, pt1)
        If IsOnSect(p, pt0, pt1) = True Then
            dist1 = GetPtToLine(pt0, pt1, linept0)
            If flg = False Then
                flg = True
                dist2 = dist1
            Else
                If dist1 < dist2 Then dist2 = dist1
            End If
        End If
        p = NormalLineInterSect(linept1, pt0, pt1)
        If IsOnSect(p, pt0, pt1) = True Then
            dist1 = GetPtToLine(pt0, pt1, linept1)
            If flg = False Then
                flg = True
                dist2 = dist1
            Else
                If dist1 < dist2 Then dist2 = dist1
            End If
        End If
        If flg = True Then
            Return dist2
        End If

        ' When no foot lands inside a segment, the answer is the smallest of the four
        ' endpoint-to-endpoint distances.
        dist2 = CalcDistance(pt0, linept0)
        dist1 = CalcDistance(pt0, linept1)
        If dist1 < dist2 Then dist2 = dist1
        dist1 = CalcDistance(pt1, linept0)
        If dist1 < dist2 Then dist2 = dist1
        dist1 = CalcDistance(pt1, linept1)
        If dist1 < dist2 Then dist2 = dist1
        Return dist2


    End Function

    ''' <summary>
    ''' 判断一条线是否垂直于另一条线
    ''' </summary>
    Shared Function IsLineChLine(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble) As Boolean
        Dim angle1 As Double = GetLineAngle(pt1, pt2)
        Dim angle2 As Double = GetLineAngle(linept1, linept2)
        ' The raw difference of the two directions is tested against both 90 and 270 within 2
        ' degrees. For example, 10 and 280 differ by 270 and count as perpendicular.
        Dim angle = Math.Abs(angle1 - angle2)
        If Math.Abs(angle - 90) < 2 Or Math.Abs(angle - 270) < 2 Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' 判断二个点的角度是否垂直
    ''' </summary>
    Shared Function IsCh(ByVal angle1 As Double, ByVal angle2 As Double) As Boolean
        ' Negative angles are shifted up by 360 once. The tolerance here is 0.5 degrees, so -90
        ' against 0 becomes 270 against 0 and passes.
        If angle1 < 0 Then
            angle1 += 360
        End If
        If angle2 < 0 Then
            angle2 += 360
        End If
        If System.Math.Abs(System.Math.Abs(angle1 - angle2) - 90) < 0.5 OrElse _
           System.Math.Abs(System.Math.Abs(angle1 - angle2) - 270) < 0.5 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' 求点到线的最小距离
    ''' </summary>
    Shared Function GetMinPtToLine(ByVal pt As CadLib.PointDouble, ByVal linept0 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble) As Double

        ' A point on the segment scores 0. A perpendicular foot inside the segment gives the
        ' perpendicular distance. Otherwise, the nearer endpoint is used.
        If IsBreakLine(linept0, linept1, pt) = True Then
            Return 0
        End If
        Dim ipt As CadLib.PointDouble = NormalLineInterSect(pt, linept0, linept1)
        If IsBreakLine(linept0, linept1, ipt) = True Then
            Return GetPtToLine(linept0, linept1, pt)
        End If
        Dim len1 As Double = 0
        len1 = CalcDistance(pt, linept0)
        Dim len2 As Double = CalcDistance(pt, linept1)
        Return IIf(len1 <= len2, len1, len2)
    End Function

    ''' <summary>
    ''' 按序列输出一串按公式价格的面
    ''' </summary>
    Shared Sub GetUnionOrderPS(ByRef section As CadLib.UnionBlock, ByRef points() As CadLib.PointDouble)
        Dim ps() As CadLib.PointDouble
        Dim len1, len2 As Double
        Dim i, j As Integer
        Dim x, y As Single
        ' Segments are sorted and repeated points removed before ordering, and fewer than three
        ' segments leave points as passed in.
        section.SortSegment()

        section.RemoveRepeatPt()

        If section.data.Count < 3 Then Exit Sub

        ' ps holds each segment's begin and end as consecutive pairs, with data read at indices 1
        ' to Count. points gets one start point plus one point per segment.
        ReDim ps(section.data.Count * 2 - 1)
        ReDim points(section.data.Count)
        For i = 1 To section.data.Count
            section.data(i).GetBegEndPoint(ps(i * 2 - 2), ps(i * 2 - 1))

        Next
        ' len1 and len2 are Manhattan distances from each end of segment 1 to the nearer end of
        ' segment 2. The start is whichever end of segment 1 lies farther from segment 2.
        len1 = Math.Min(Math.Abs(ps(0).X - ps(2).X) + Math.Abs(ps(0).Y - ps(2).Y), Math.Abs(ps(0).X - ps(3).X) + Math.Abs(ps(0).Y - ps(3).Y))
        len2 = Math.Min(Math.Abs(ps(1).X - ps(2).X) + Math.Abs(ps(1).Y - ps(2).Y), Math.Abs(ps(1).X - ps(3).X) + Math.Abs(ps(1).Y - ps(3).Y))

        If len1 < len2 Then
            i = 1
        Else
            i = 0
        End If
        x = CSng(ps(i).X)
        y = CSng(ps(i).Y)
        points(0) = ps(i)
        j = 0
        For i = 1 To section.data.Count
            ' For each segment, the endpoint farther from the current point is kept, and ties take
            ' the second endpoint. For example, (0,0)-(10,0) then (10,0)-(10,5) gives (0,0),
            ' (10,0), (10,5).
            If Math.Abs(ps(j).X - x) + Math.Abs(ps(j).Y - y) <= Math.Abs(ps(j + 1).X - x) + Math.Abs(ps(j + 1).Y - y) Then
                ' The current point is held as Single, so later comparisons use single-precision
                ' coordinates.
                x = CSng(ps(j + 1).X)
                y = CSng(ps(j + 1).Y)
                points(i) = ps(j + 1)
            Else
                x = CSng(ps(j).X)
                y = CSng(ps(j).Y)
                points(i) = ps(j)
            End If

            j += 2
        Next

    End Sub

    ''' <summary>
    ''' 求一条线段与一组点的最小距离
    ''' </summary>
    Shared Function GetLineToPsMinlen(ByVal linept0 As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal ps() As CadLib.PointDouble) As Double
        Dim minlen, len1 As Double
        minlen = 0
        ' ps is read as a polyline, and fewer than two points give 0. Each consecutive pair is
        ' scored with GetSectToSectMinLen, and the smallest score is kept.
        If ps Is Nothing OrElse ps.Length < 2 Then Return 0
        minlen = GetSectToSectMinLen(linept0, linept1, ps(0), ps(1))
        Dim i As Integer
        For i = 1 To ps.Length - 2
            len1 = GetSectToSectMinLen(linept0, linept1, ps(i), ps(i + 1))
            If len1 < minlen Then minlen = len1
        Next
        Return minlen
    End Function

End Class
