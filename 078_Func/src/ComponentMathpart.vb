' Plane-geometry helpers for CadLib.PointDouble values: direction angles, rotating and extending
' points, perpendicular feet, line/line and circle/circle intersections, and tests against
' segments, rectangles, pies, wall arcs and lines. All angles are in degrees and are turned into
' radians only inside the trig calls. GetLineAngle gives the direction from its second point to
' its first, in [0, 360), and rotation, extension, label placement, circle fitting and
' intersection all build on it. Most tests use fixed absolute tolerances (1, 0.5, 0.1, 2 units),
' so they expect coordinates of drawing size. Intersection routines signal "no point" with the
' default PointDouble, which IsPtDblNothing detects as (0,0).
Partial Public Class ComponentMath
    '-----------------------------------------------函数--------------------------------------

    ''' <summary>
    ''' 输入:目标点，线段两点坐标,输出：true 在线上，false 不在线上
    ''' </summary>
    Public Shared Function IsOnSect(ByVal target As CadLib.PointDouble, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Boolean


        ' IsOnLine decides collinearity. The branches below only check that the target lies
        ' between the ends, with 1 unit of slack at each end, so a point on the line more than 1
        ' unit past an end gives False.
        If IsOnLine(target, pt1, pt2) Then
            ' A near-vertical segment (X difference under 1) has no usable X range, so its Y range
            ' is tested instead.
            If Math.Abs(pt1.X - pt2.X) < 1 Then

                ' And binds tighter than Or, so this reads (between, with pt1 as the lower end) Or
                ' (between, with pt2 as the lower end), and the ends may come in either order. For
                ' pt1 (0,0) and pt2 (0,10), a target at Y 10.5 passes and one at Y 11.5 fails.
                If target.Y >= pt1.Y - 1 And target.Y <= pt2.Y + 1 Or target.Y + 1 >= pt2.Y And target.Y <= pt1.Y + 1 Then

                    Return True
                Else

                    Return False
                End If
            Else

                ' The same two-order test on X. Writing target.X + 1 >= pt1.X is the same 1-unit
                ' slack as target.X >= pt1.X - 1.
                If target.X + 1 >= pt1.X And target.X <= pt2.X + 1 Or target.X + 1 >= pt2.X And target.X <= pt1.X + 1 Then

                    Return True
                Else

                    Return False
                End If

            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 旋转Angle度后一个点,Angle 为旋转的度数,pt 为圆点
    ''' </summary>
    Public Shared Sub RotatePoint(ByRef Rpt As CadLib.PointDouble, ByVal Angle As Double, ByVal pt As CadLib.PointDouble)

        Dim t_Angle As Double = 0
        Dim t_Distance As Double = 0

        ' Rotates Rpt in place about pt. It takes Rpt's current direction from pt, adds Angle, and
        ' keeps the same distance, so a positive Angle turns from +X toward +Y. Example: Rpt
        ' (10,0) about (0,0) by 90 starts at angle 0 and distance 10 and ends at (0,10), up to
        ' floating rounding. GetLineAngle snaps any X or Y difference under 1 to an axis, so a
        ' point within 1 unit of pt's axes is rotated from the snapped angle.
        t_Angle = GetLineAngle(Rpt, pt)

        t_Distance = CalcDistance(Rpt, pt)
        Rpt.X = Math.Cos((t_Angle + Angle) * Math.PI / 180) * t_Distance + pt.X
        Rpt.Y = Math.Sin((t_Angle + Angle) * Math.PI / 180) * t_Distance + pt.Y
    End Sub
    ''' <summary>
    ''' 旋转Angle度后一个点,Angle 为旋转的度数,pt 为圆点
    ''' </summary>
    Public Shared Sub HightRotatePoint(ByRef Rpt As CadLib.PointDouble, ByVal Angle As Double, ByVal pt As CadLib.PointDouble)

        Dim t_Angle As Double = 0
        Dim t_Distance As Double = 0

        ' The same rotation, but HightGetLineAngle only snaps to an axis below 0.0001, so small
        ' coordinates keep their true angle.
        t_Angle = HightGetLineAngle(Rpt, pt)

        t_Distance = CalcDistance(Rpt, pt)
        Rpt.X = Math.Cos((t_Angle + Angle) * Math.PI / 180) * t_Distance + pt.X
        Rpt.Y = Math.Sin((t_Angle + Angle) * Math.PI / 180) * t_Distance + pt.Y
    End Sub
    ''' <summary>
    ''' 判断一个多边形是否在一条直线的同一侧
    ''' </summary>
    ''' <param name="linept1">直线的一个点</param>
    ''' <param name="linept2">直线的一个点</param>
    ''' <param name="ps">多边形的点集，注意首尾点相同，多边形以逆时针顺序给出</param>
    ''' <returns>所有点都在直线同一侧返回True，否则返回False</returns>
    Public Shared Function IsSameSideToLine(ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble, ByVal ps() As CadLib.PointDouble) As Boolean

        Try

            'ps点为空，返回不相交，跟此点同一边
            Dim sum As Double = 0
            ' Two passes. The first finds the side (+1 or -1) of the first vertex not on the line;
            ' the second stops at any vertex on the opposite side. Vertices on the line match
            ' either side, so a polygon lying wholly on the line, or an empty array, returns True.
            ' A Nothing array throws on ps.Length and ends in the Catch with False.
            Dim j As Integer = 0
            For j = 0 To ps.Length - 1

                ' This is the cross product of (linept1 - linept2) with (ps(j) - linept1): it is 0
                ' on the line and its sign gives the side. Example: line (0,0)-(10,0) and vertex
                ' (5,3) give (3-0)*(0-10) - 0 = -30, which is side -1.
                sum = (ps(j).Y - linept1.Y) * (linept1.X - linept2.X) - (linept1.Y - linept2.Y) * (ps(j).X - linept1.X)

                If sum > 0 Then
                    sum = 1
                    Exit For
                ElseIf sum < 0 Then
                    sum = -1
                    Exit For
                End If

            Next

            For j = 0 To ps.Length - 1


                ' CLng rounds the cross product to a whole number before the sign test, so a
                ' vertex whose value rounds to 0 counts as on the line. A value beyond Long range
                ' throws and is answered by the Catch.
                If sum * CLng((ps(j).Y - linept1.Y) * (linept1.X - linept2.X) - CLng((linept1.Y - linept2.Y) * (ps(j).X - linept1.X))) < 0 Then
                    Exit For
                End If
            Next

            ' j reaches ps.Length only when the second loop ran to the end without Exit For, that
            ' is, when no vertex lay on the opposite side.
            If j >= ps.Length Then
                IsSameSideToLine = True
            Else
                IsSameSideToLine = False
            End If

        Catch ex As Exception
            ' Any exception is shown in a message box and answered as not on the same side.
            MsgBox(ex.Message)
            IsSameSideToLine = False
        End Try
    End Function

    ''' <summary>
    ''' 判断一个对象是否在一条线的同一侧
    ''' </summary>
    ''' <param name="Graphy">对象</param>
    ''' <param name="pt1">直线点1</param>
    ''' <param name="pt2">直线点2</param>
    Public Shared Function IsSameSideToLine(ByVal Graphy As CadLib.GraphicsBlock, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Boolean

        ' Only a two-point polyline or an arc gets a real answer; every other block type, and
        ' Nothing, gives False.
        If Graphy Is Nothing Then Return False

        Try

            If TypeOf (Graphy) Is CadLib.PolyLineBlock Then
                Dim t_Poly As CadLib.PolyLineBlock = Graphy

                ' The polyline must have exactly two points, and those two points define the line.
                If t_Poly.ps Is Nothing OrElse t_Poly.ps.Length <> 2 Then
                    Return False
                Else
                    Dim tt_PS() As CadLib.PointDouble = New CadLib.PointDouble(1) {}
                    tt_PS(0) = pt1
                    tt_PS(1) = pt2
                    ' The roles are swapped relative to the array overload: the polyline supplies
                    ' the line and pt1, pt2 are the points tested. True means both points are on
                    ' one side of the segment's infinite line, or on it.
                    If ComponentMath.IsSameSideToLine(t_Poly.ps(0), t_Poly.ps(1), tt_PS) Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            ElseIf TypeOf (Graphy) Is CadLib.ArcBlock Then
                ' For an arc, centre and radius come from its bounding rectangle, and "side" means
                ' inside or outside that whole circle. The arc's angles play no part.
                Dim OriginPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(Graphy.DblMbr)
                Dim Radius As Double = ComponentMath.GetRadiusByMbr(Graphy.DblMbr)
                Dim dis1 As Double = 0
                Dim dis2 As Double = 0
                dis1 = CalcDistance(OriginPt, pt1)
                dis2 = CalcDistance(OriginPt, pt2)
                ' Both points strictly outside, or both strictly inside, give True. A point at
                ' exactly the radius, or one point in and one out, gives False.
                If dis1 > Radius AndAlso dis2 > Radius Then
                    Return True
                ElseIf dis1 < Radius AndAlso dis2 < Radius Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 在一个线上延长Length,返回延长后的点。
    ''' </summary>
    Public Shared Function GetExtendPt(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal Length As Double) As CadLib.PointDouble

        ' GetLineAngle(pt2, pt1) is the direction from pt1 toward pt2, so pt2 moves Length further
        ' beyond itself. Example: pt1 (0,0), pt2 (10,0), Length 5 gives (15,0). A negative Length
        ' pulls back toward pt1.
        Dim Angle As Double = GetLineAngle(pt2, pt1)

        pt2.X = pt2.X + Length * Math.Cos(Angle * Math.PI / 180)
        pt2.Y = pt2.Y + Length * Math.Sin(Angle * Math.PI / 180)

        Return pt2
    End Function

    ''' <summary>
    ''' 进行弧延长
    ''' </summary>
    ''' <param name="Angle">角度</param>
    ''' <param name="Radius">半径</param>
    ''' <param name="OriginPt">圆心</param>
    Public Shared Function GetExtendPt(ByVal pt As CadLib.PointDouble, ByVal Angle As Double, ByVal Radius As Double, ByVal OriginPt As CadLib.PointDouble) As CadLib.PointDouble
        Try

            ' Places a point on the circle about OriginPt, at Angle degrees and Radius away; the
            ' incoming pt coordinates are overwritten. Example: OriginPt (0,0), Angle 90, Radius
            ' 10 gives (0,10), up to rounding.
            pt.X = OriginPt.X + Math.Cos(Angle * Math.PI / 180) * Radius
            pt.Y = OriginPt.Y + Math.Sin(Angle * Math.PI / 180) * Radius
            Return pt


        Catch ex As Exception
            MsgBox(ex.Message)
            Return (New CadLib.PointDouble)
        End Try
    End Function

    ''' <summary>
    ''' 进行直线延长
    ''' </summary>
    ''' <param name="pt">起始点</param>
    ''' <param name="Angle">延长的角度</param>
    ''' <param name="Length">延长线长度</param>
    Public Shared Function GetExtendPt(ByVal pt As CadLib.PointDouble, ByVal Angle As Double, ByVal Length As Double) As CadLib.PointDouble
        Try
            ' Moves pt by Length in direction Angle. Example: pt (0,0), Angle 180, Length 5 gives
            ' (-5,0).
            pt.X = pt.X + Length * Math.Cos(Angle * Math.PI / 180)
            pt.Y = pt.Y + Length * Math.Sin(Angle * Math.PI / 180)
            Return pt
        Catch ex As Exception
            MsgBox(ex.Message)
            Return New CadLib.PointDouble
        End Try
    End Function

    ''' <summary>
    ''' 判断点是否在四点围成的矩形内
    ''' </summary>
    Public Shared Function IsVisibeInRect(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt3 As CadLib.PointDouble, ByVal pt4 As CadLib.PointDouble, ByVal pt As CadLib.PointDouble) As Boolean

        ' The result starts as True and becomes False only when a pair of edge tests agree. The
        ' pt1-pt2 result is paired with pt3-pt4, and pt1-pt3 with pt2-pt4.
        IsVisibeInRect = True

        Dim sum1, sum2, sum3, sum4 As Integer
        sum1 = GetDirection(pt1, pt2, pt)
        sum2 = GetDirection(pt3, pt4, pt)

        sum3 = GetDirection(pt1, pt3, pt)
        sum4 = GetDirection(pt2, pt4, pt)


        ' A product of exactly 1 needs both GetDirection values to be 1, or both to be -1. A 0
        ' from either edge never rejects the point.
        If (sum1 * sum2) = 1 Then
            Return False
        ElseIf (sum3 * sum4) = 1 Then
            Return False
        End If


    End Function



    ''' <summary>
    ''' 判断点是否在圆弧内
    ''' </summary>
    ''' <param name="OriginPt">圆心</param>
    ''' <param name="Radius">半径</param>
    ''' <param name="StartAngle">圆弧开始角度</param>
    ''' <param name="EndAngle">圆弧结束角度</param>
    ''' <param name="WallPly">墙的厚度</param>
    ''' <param name="TestPt">需要判断的点</param>
    Public Shared Function IsVisibeInArc(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal WallPly As Integer, ByVal TestPt As CadLib.PointDouble) As Boolean

        ' The wall band is the pie of radius Radius + WallPly minus the pie of radius Radius -
        ' WallPly, over the same angles. Example: Radius 100 and WallPly 10 accept points about 90
        ' to 110 from the centre inside the span. If WallPly exceeds Radius, the inner radius is
        ' negative, that pie returns False, and the whole outer pie counts.
        If ComponentMath.IsVisibelInPie(OriginPt, Radius + WallPly, StartAngle, EndAngle, TestPt) And Not ComponentMath.IsVisibelInPie(OriginPt, Radius - WallPly, StartAngle, EndAngle, TestPt) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' 计算点是否在扇形内
    ''' </summary>
    ''' <param name="OriginPt">圆心</param>
    ''' <param name="Radius">半径</param>
    ''' <param name="StartAngle">起始角度</param>
    ''' <param name="EndAngle">终止角度</param>
    ''' <param name="TestPt">需要判断的点</param>
    Public Shared Function IsVisibelInPie(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal TestPt As CadLib.PointDouble) As Boolean

        ' A negative radius is treated as an empty pie, which is what IsVisibeInArc depends on
        ' when its inner radius drops below zero.
        If Radius < 0 Then Return False

        Using GraphyPath As New System.Drawing.Drawing2D.GraphicsPath

        ' AddPie takes the bounding square of the full circle, a start angle and a sweep, so
        ' EndAngle - StartAngle is the sweep. GDI+ sweeps from +X toward +Y, the same sense as the
        ' cos/sin angles in this class. Every value is narrowed to Single.
        GraphyPath.AddPie(CSng(OriginPt.X - CSng(Radius)), CSng(OriginPt.Y - CSng(Radius)), 2 * CSng(Radius), 2 * CSng(Radius), CSng(StartAngle), CSng(EndAngle - StartAngle))

        ' The test point becomes an integer Point first, so its coordinates are rounded to whole
        ' units before the hit test.
        Return GraphyPath.IsVisible(PointDblToPoint(TestPt))
        End Using
    End Function

    Public Shared Sub CalcLabPos(ByRef obj As CadLib.TextObjectBlock, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal FontSize As Integer, ByVal Hight As Integer)

        ' Folds the segment direction into a readable text angle in (-90, 90]. A direction above
        ' 180 first loses 180; then a value under 90 is negated and any other becomes 180 minus
        ' itself. Horizontal segments (0 or 180) give 0 and vertical ones (90 or 270) give 90. For
        ' pt1 (0,0), pt2 (10,10) the direction 225 becomes 45 and then -45.
        obj.Angle = GetLineAngle(pt1, pt2)

        If obj.Angle > 180 AndAlso obj.Angle < 360 Then obj.Angle = obj.Angle - 180

        If obj.Angle < 90 Then
            obj.Angle = 0 - obj.Angle
        Else
            obj.Angle = 180 - obj.Angle
        End If

        Dim l_Angle As Double = Math.Abs(obj.Angle) * Math.PI / 180

        ' The text width is estimated as character count times FontSize, and the label sits Hight
        ' plus a fixed 450 units off the segment.
        Dim l_Width As Integer = obj.TextStr.Length * FontSize

        Dim l_Hight As Integer = Hight + 450

        ' Both branches start at the segment midpoint, step back half the text width along the
        ' text direction to centre the label, and step the offset across it. With angle 0 this
        ' gives X = midX - width/2 and Y = midY + offset. The branches differ only in the sign of
        ' the sine terms, because l_Angle is the absolute angle.
        If obj.Angle <= 0 Then
            obj.X = pt1.X + (pt2.X - pt1.X) / 2 - l_Width * Math.Cos(l_Angle) / 2 - l_Hight * Math.Sin(l_Angle)
            obj.Y = pt1.Y + (pt2.Y - pt1.Y) / 2 + l_Hight * Math.Cos(l_Angle) - l_Width * Math.Sin(l_Angle) / 2
        Else
            obj.X = pt1.X + (pt2.X - pt1.X) / 2 + l_Hight * Math.Sin(l_Angle) - l_Width * Math.Cos(l_Angle) / 2
            obj.Y = pt1.Y + (pt2.Y - pt1.Y) / 2 + l_Width * Math.Sin(l_Angle) / 2 + l_Hight * Math.Cos(l_Angle)
        End If
    End Sub

    ''' <summary>
    ''' 判断2点中角度小的角度
    ''' </summary>
    ''' <param name="pt1">开始点</param>
    ''' <param name="pt2">终止点</param>
    Public Shared Function GetMixAngle(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Double

        ' The two calls give the two opposite directions of the segment, normally 180 apart, and
        ' the smaller is kept. Example: (0,0) and (10,10) give 225 and 45, so the result is 45.
        ' Identical points give 0.
        Dim tempangle1 As Double = GetLineAngle(pt1, pt2)
        Dim tempangle2 As Double = GetLineAngle(pt2, pt1)

        If tempangle1 > tempangle2 Then
            GetMixAngle = tempangle2
        Else
            GetMixAngle = tempangle1
        End If
    End Function

    ''' <summary>
    ''' 判断2点中角度大的角度
    ''' </summary>
    ''' <param name="pt1">开始点</param>
    ''' <param name="pt2">终止点</param>
    Public Shared Function GetMaxAngle(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble) As Double

        ' Keeps the larger of the two opposite directions, so (0,0) and (10,10) give 225.
        Dim tempangle1 As Double = GetLineAngle(pt1, pt2)
        Dim tempangle2 As Double = GetLineAngle(pt2, pt1)

        If tempangle1 < tempangle2 Then
            GetMaxAngle = tempangle2
        Else
            GetMaxAngle = tempangle1
        End If
    End Function

    ''' <summary>
    ''' 将双精度的点，转换为PointF数据类型
    ''' </summary>
    Public Shared Function PointDblToPointF(ByVal pt As CadLib.PointDouble) As System.Drawing.PointF

        Dim ptf As New System.Drawing.PointF
        ' The Double to Single conversion is implicit here, so coordinates lose digits beyond
        ' Single precision.
        ptf.X = pt.X
        ptf.Y = pt.Y

        Return ptf
    End Function

    ''' <summary>
    ''' 将双精度的点，转换为Point数据类型
    ''' </summary>
    Public Shared Function PointDblToPoint(ByVal pt As CadLib.PointDouble) As System.Drawing.Point

        Dim ptint As New System.Drawing.Point
        ' The implicit Double to Integer conversion rounds to the nearest whole number, with
        ' halves going to the even neighbour (2.5 becomes 2, 3.5 becomes 4). Values outside
        ' Integer range throw.
        ptint.X = pt.X
        ptint.Y = pt.Y
        Return ptint
    End Function

    ''' <summary>
    ''' 将Point 数据类型的值转换为双精度点
    ''' </summary>
    Public Shared Function PointToPointDbl(ByVal Pt As System.Drawing.Point) As CadLib.PointDouble

        Dim t_PtDbl As New CadLib.PointDouble

        t_PtDbl.X = Pt.X
        t_PtDbl.Y = Pt.Y

        Return t_PtDbl
    End Function


    Public Shared Function GetLineAngle(ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble) As Double

        ' Returns the direction, in degrees, of the vector from linept2 to linept1, measured from
        ' +X toward +Y and in [0, 360). Identical points give 0. Example: linept1 (10,10) and
        ' linept2 (0,0) give 45; swapped, they give 225.
        If IsSamePoint(linept1, linept2) Then Return 0

        ' Any X difference under 1 snaps to 90 or 270. This also keeps the slope below from
        ' dividing by a near-zero X difference.
        If Math.Abs(linept1.X - linept2.X) < 1 Then '斜率不存在
            If linept1.Y > linept2.Y Then
                Return 90
            Else
                Return 270
            End If
        End If

        ' Likewise, a Y difference under 1 snaps to 0 or 180; linept1 to the left of linept2
        ' points along -X, which gives 180.
        If Math.Abs(linept1.Y - linept2.Y) < 1 Then '判断斜率是否为0 
            If linept1.X < linept2.X Then
                Return 180
            Else
                Return 0
            End If
        End If

        Dim k As Double = 0
        Dim angle As Double = 0

        k = (linept2.Y - linept1.Y) / (linept2.X - linept1.X)

        ' Atan only returns -90 to 90 degrees, so the quadrant of linept1 - linept2 chooses the
        ' offset: none for +X+Y, 180 for both -X quadrants, and 360 for +X-Y. Example: linept1
        ' (10,-10) and linept2 (0,0) give atan(-1) = -45, plus 360, which is 315.
        angle = Math.Atan(k)

        angle = angle * 180 / Math.PI

        Dim pt As CadLib.PointDouble

        pt.X = linept1.X - linept2.X

        pt.Y = linept1.Y - linept2.Y

        If pt.X > 0 And pt.Y > 0 Then '第一象限

            If angle > 359.999 Then
                Return 0
            Else
                Return angle
            End If
        ElseIf pt.X < 0 And pt.Y > 0 Then

            If angle + 180 > 359.999 Then
                Return 0
            Else
                Return angle + 180
            End If

        ElseIf pt.X < 0 And pt.Y < 0 Then '第三象限

            If angle + 180 > 359.999 Then
                Return 0
            Else
                Return angle + 180
            End If
        End If

        ' This is the +X-Y quadrant. A result within 0.001 of 360 is folded to 0 so the range
        ' stays below 360.
        If angle + 360 > 359.999 Then
            Return 0
        Else
            Return angle + 360
        End If
    End Function

    Public Shared Function HightGetLineAngle(ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble) As Double

        ' Uses the same direction convention and quadrant offsets as GetLineAngle, but snaps to an
        ' axis only below 0.0001 and checks coincidence with HightIsSamePoint.
        If HightIsSamePoint(linept1, linept2) Then Return 0

        If Math.Abs(linept1.X - linept2.X) < 0.0001 Then '斜率不存在
            If linept1.Y > linept2.Y Then
                Return 90
            Else
                Return 270
            End If
        End If

        If Math.Abs(linept1.Y - linept2.Y) < 0.0001 Then '判断斜率是否为0 
            If linept1.X < linept2.X Then
                Return 180
            Else
                Return 0
            End If
        End If

        Dim k As Double = 0
        Dim angle As Double = 0

        k = (linept2.Y - linept1.Y) / (linept2.X - linept1.X)

        angle = Math.Atan(k)

        angle = angle * 180 / Math.PI

        Dim pt As CadLib.PointDouble

        pt.X = linept1.X - linept2.X

        pt.Y = linept1.Y - linept2.Y

        If pt.X > 0 And pt.Y > 0 Then '第一象限

            If angle > 359.999 Then
                Return 0
            Else
                Return angle
            End If
        ElseIf pt.X < 0 And pt.Y > 0 Then

            If angle + 180 > 359.999 Then
                Return 0
            Else
                Return angle + 180
            End If

        ElseIf pt.X < 0 And pt.Y < 0 Then '第三象限

            If angle + 180 > 359.999 Then
                Return 0
            Else
                Return angle + 180
            End If
        End If

        If angle + 360 > 359.999 Then
            Return 0
        Else
            Return angle + 360
        End If
    End Function

    ''' <summary>
    ''' 求出pt到线上的垂点
    ''' </summary>
    ''' <param name="pt">目标点</param>
    ''' <param name="linept1">线上点1</param>
    ''' <param name="linept2">线上点2</param>
    Public Shared Function NormalLineInterSect(ByVal pt As CadLib.PointDouble, ByVal linept1 As CadLib.PointDouble, ByVal linept2 As CadLib.PointDouble) As CadLib.PointDouble

        NormalLineInterSect = New CadLib.PointDouble


        ' Coincident line points define no line, so the result stays the default (0,0) point.
        If IsSamePoint(linept1, linept2) Then Return NormalLineInterSect

        '分情况:

        If Math.Abs(linept1.Y - linept2.Y) < 0.5 Then '水平线
            ' A line within 0.5 of horizontal or vertical is solved directly: the foot keeps the
            ' point's X (or Y) and takes the line's other coordinate.
            NormalLineInterSect.X = pt.X
            NormalLineInterSect.Y = linept1.Y
        ElseIf Math.Abs(linept1.X - linept2.X) < 0.5 Then '竖线
            NormalLineInterSect.X = linept1.X
            NormalLineInterSect.Y = pt.Y
        Else '一般线
            Dim k As Double

            k = (linept1.Y - linept2.Y) / (linept1.X - linept2.X) 'linept1为基准点
            Dim k2 As Double

            ' The perpendicular slope is -1/k. Example: line (0,0)-(10,10) with pt (10,0) gives k
            ' 1 and k2 -1, and GetIntersection returns (5,5).
            k2 = -1 / k

            NormalLineInterSect = GetIntersection(linept1, k, pt, k2)
        End If


    End Function

    ''' <summary>
    ''' 通过三个点算出一个圆
    ''' </summary>
    Public Shared Sub EnsureCircle(ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal pt3 As CadLib.PointDouble, ByRef OriginPt As CadLib.PointDouble, ByRef Radius As Double)

        ' The outputs start as the (0,0) point and radius 0, and stay so for coincident inputs or
        ' when no centre is found.
        OriginPt = New CadLib.PointDouble
        Radius = 0

        If IsSamePoint(pt1, pt2) Or IsSamePoint(pt2, pt3) Or IsSamePoint(pt1, pt3) Then Exit Sub

        Dim circleangle As Double

        circleangle = GetTowLinesAngle(pt1, pt2, pt3)

        Dim tempPt_1, tempPt_2 As CadLib.PointDouble '连线中点

        tempPt_1 = New CadLib.PointDouble

        tempPt_1.X = (pt1.X + pt2.X) / 2
        tempPt_1.Y = (pt1.Y + pt2.Y) / 2

        Dim tempPt_3 As CadLib.PointDouble

        tempPt_3 = New CadLib.PointDouble

        ' The centre is where the perpendicular bisectors of pt1-pt2 and pt2-pt3 meet. Each
        ' bisector is given by its chord midpoint and a second point 50000 away at the chord
        ' direction plus 90 degrees, and GetTowLineIntersecPt treats both as infinite lines.
        tempPt_3 = GetExtendPt(tempPt_1, GetLineAngle(pt1, pt2) + 90, 50000)

        tempPt_2 = New CadLib.PointDouble

        tempPt_2.X = (pt2.X + pt3.X) / 2
        tempPt_2.Y = (pt2.Y + pt3.Y) / 2

        Dim tempPt_4 As CadLib.PointDouble

        tempPt_4 = GetExtendPt(tempPt_2, GetLineAngle(pt2, pt3) + 90, 50000)

        Dim tempResPt As CadLib.PointDouble

        tempResPt = GetTowLineIntersecPt(tempPt_1, tempPt_3, tempPt_2, tempPt_4) '进行线性延长的目的就是为了确保直线相交

        ' A (0,0) result, such as the one produced by the parallel bisectors of collinear points,
        ' leaves the outputs at their defaults; a centre exactly at the origin is treated the same
        ' way.
        If IsPtDblNothing(tempResPt) Then Exit Sub

        OriginPt = tempResPt
        ' Example: pt1 (10,0), pt2 (20,10), pt3 (30,0) give midpoints (15,5) and (25,5), bisector
        ' slopes -1 and 1, centre (20,0) and radius 10.
        Radius = CalcDistance(tempResPt, pt1)

    End Sub

    ''' <summary>
    ''' 两个圆之间的相交点不能大于2
    ''' </summary>
    ''' <param name="Ps">相交点数组，有可能只有1个，有可能有2个，有可能没相交点</param>
    Public Shared Sub GetTowArcIntersectPt(ByVal OriginPt1 As CadLib.PointDouble, ByVal Radius1 As Double, ByVal OriginPt2 As CadLib.PointDouble, ByVal Radius2 As Double, ByRef Ps() As CadLib.PointDouble)

        '两个圆没相交
        '1，相交的时候，圆心距小于两半径之差
        '2，相离的时候，圆心距大于两半径之和
        Ps = Nothing

        ' Concentric circles, with equal radii or not, give no points.
        If IsSamePoint(OriginPt1, OriginPt2) Then

            Exit Sub
        End If

        Dim Distance As Double = 0

        Distance = CalcDistance(OriginPt1, OriginPt2)

        ' The checks run in order: apart by more than 0.1, then one circle inside the other, then
        ' tangent within 0.1, and finally crossing.
        If Distance - Radius1 - Radius2 > 0.1 Then Exit Sub '两个圆相离
        If Math.Abs(Radius1 - Radius2) > Distance Then Exit Sub '一个圆包含另一个圆
        If Math.Abs(Distance - Radius1 - Radius2) < 0.1 OrElse Math.Abs(Distance - Math.Abs(Radius1 - Radius2)) < 0.1 Then  '两圆相切

            Ps = New CadLib.PointDouble(0) {}

            If Math.Abs(Distance - Radius1 - Radius2) < 0.1 Then

                ' For external tangency, the point lies on the centre line at the fraction
                ' R1/(R1+R2) from OriginPt1, with the offset rounded by CInt. Example: centres
                ' (0,0) and (10,0) with radii 4 and 6 give (4,0).
                Ps(0).X = OriginPt1.X + CInt((OriginPt2.X - OriginPt1.X) * (Radius1 / (Radius1 + Radius2)))

                Ps(0).Y = OriginPt1.Y + CInt((OriginPt2.Y - OriginPt1.Y) * (Radius1 / (Radius1 + Radius2)))

                Return
            Else '两圆内切
                Dim TempAngle As Double = 0
                If Radius1 > Radius2 Then
                    ' For internal tangency, the contact point lies on the larger circle, along
                    ' the ray from its centre through the smaller centre. Example: (0,0) radius 10
                    ' and (4,0) radius 6 give angle 0, so the point is (10,0).
                    TempAngle = GetLineAngle(OriginPt2, OriginPt1)

                    Ps(0) = GetExtendPt(OriginPt1, TempAngle, Radius1)

                Else
                    TempAngle = GetLineAngle(OriginPt1, OriginPt2)

                    Ps(0) = GetExtendPt(OriginPt2, TempAngle, Radius2)
                End If
            End If
            Return
        End If
        If Distance - Radius1 - Radius2 < -0.1 Then '两圆相交
            Dim t As Double
            Dim d As Double
            d = CalcDistance(OriginPt1, OriginPt2)
            ' t is the distance along the centre line from OriginPt1 to the chord midpoint, (d^2 +
            ' R1^2 - R2^2) / 2d. After this, d becomes the remaining distance from OriginPt2.
            t = (d * d + Radius1 * Radius1 - Radius2 * Radius2) / d / 2
            d = d - t
            Dim angle As Double = 0
            angle = GetLineAngle(OriginPt1, OriginPt2)
            Dim pt As CadLib.PointDouble
            pt = New CadLib.PointDouble
            ' angle points from OriginPt2 back toward OriginPt1, so stepping d from OriginPt2
            ' lands on the chord midpoint.
            pt = GetExtendPt(OriginPt2, angle, d)

            ' Half the chord is sqrt(R1^2 - t^2), and the two points lie that far either side of
            ' the midpoint, at right angles to the centre line. Example: (0,0) r 5 and (8,0) r 5
            ' give t 4, midpoint (4,0), half chord 3, and points (4,-3) then (4,3).
            t = Math.Sqrt(Radius1 * Radius1 - t * t)
            ReDim Ps(1)
            Ps(0) = GetExtendPt(pt, angle + 90, t)
            Ps(1) = GetExtendPt(pt, angle + 270, t)
            Return

        End If
    End Sub


    ''' <summary>
    ''' 两个圆弧之间获取相交点
    ''' </summary>
    ''' <param name="Ps">相交的点不为空的时候，表示有相交点，相交点集中所有的点都是有效的</param>
    Public Shared Sub GetTowArcIntersectPt(ByVal OriginPt1 As CadLib.PointDouble, ByVal Radius1 As Double, ByVal StartAngle1 As Double, ByVal EndAngle1 As Double, ByVal OriginPt2 As CadLib.PointDouble, ByVal Radius2 As Double, ByVal StartAngle2 As Double, ByVal EndAngle2 As Double, ByRef Ps() As CadLib.PointDouble)

        '两个圆没相交
        '1，相交的时候，圆心距小于两半径之差
        '2，相离的时候，圆心距大于两半径之和
        Ps = Nothing

        ' Concentric arcs whose radii are within 1 of each other yield one point only when arc 1's
        ' start meets arc 2's end, or else arc 1's end meets arc 2's start. Every other concentric
        ' case gives no points.
        If IsSamePoint(OriginPt1, OriginPt2) Then

            If Math.Abs(Radius1 - Radius2) < 1 Then
                Dim pt1, pt2 As CadLib.PointDouble
                pt1 = GetExtendPt(OriginPt1, StartAngle1, Radius1)
                pt2 = GetExtendPt(OriginPt2, EndAngle2, Radius2)
                If IsSamePoint(pt1, pt2) Then
                    ReDim Ps(0)
                    Ps(0) = pt1
                    Exit Sub
                Else
                    pt1 = GetExtendPt(OriginPt1, EndAngle1, Radius1)
                    pt2 = GetExtendPt(OriginPt2, StartAngle2, Radius2)
                    If IsSamePoint(pt1, pt2) Then
                        ReDim Ps(0)
                        Ps(0) = pt1
                        Exit Sub
                    End If

                End If
            End If

            Exit Sub
        End If

        Dim Distance As Double = 0

        Distance = CalcDistance(OriginPt1, OriginPt2)

        ' From here the steps and tolerances match the circle overload above.
        If Distance - Radius1 - Radius2 > 0.1 Then Exit Sub '两个圆相离

        If Math.Abs(Radius1 - Radius2) > Distance Then Exit Sub '一个圆包含另一个圆

        If Math.Abs(Distance - Radius1 - Radius2) < 0.1 OrElse Math.Abs(Distance - Math.Abs(Radius1 - Radius2)) < 0.1 Then  '两圆相切

            ReDim Ps(0)

            If Math.Abs(Distance - Radius1 - Radius2) < 0.1 Then

                Ps(0).X = OriginPt1.X + CInt((OriginPt2.X - OriginPt1.X) * (Radius1 / (Radius1 + Radius2)))

                Ps(0).Y = OriginPt1.Y + CInt((OriginPt2.Y - OriginPt1.Y) * (Radius1 / (Radius1 + Radius2)))

                Return
            Else '两圆内切
                Dim TempAngle As Double = 0
                If Radius1 > Radius2 Then
                    TempAngle = GetLineAngle(OriginPt2, OriginPt1)
                    Ps(0) = GetExtendPt(OriginPt1, TempAngle, Radius1)

                Else
                    TempAngle = GetLineAngle(OriginPt1, OriginPt2)
                    Ps(0) = GetExtendPt(OriginPt2, TempAngle, Radius2)
                End If
            End If
            Return
        End If

        If Distance - Radius1 - Radius2 < -0.1 Then '两圆相交

            Dim t As Double

            Dim d As Double


            d = CalcDistance(OriginPt1, OriginPt2)

            t = (d * d + Radius1 * Radius1 - Radius2 * Radius2) / d / 2

            d = d - t

            Dim angle As Double = 0
            angle = GetLineAngle(OriginPt1, OriginPt2)

            Dim pt As CadLib.PointDouble
            pt = New CadLib.PointDouble
            pt = GetExtendPt(OriginPt2, angle, d)

            t = Math.Sqrt(Radius1 * Radius1 - t * t)
            ReDim Ps(1)

            Ps(0) = GetExtendPt(pt, angle + 90, t)
            Ps(1) = GetExtendPt(pt, angle + 270, t)
            Return


        End If

    End Sub


    ''' <summary>
    ''' 判断当前点是否为0，如果是返回TRUE，不是返回FALSE
    ''' </summary>
    Public Shared Function IsPtDblNothing(ByVal pt As CadLib.PointDouble) As Boolean

        ' The comparison with 0 is exact; (0,0) is the "no point" value that the default
        ' PointDouble results in this class produce.
        If pt.X = 0 AndAlso pt.Y = 0 Then Return True

        Return False
    End Function
    ''' <summary>
    ''' 求两条已知斜率的直线的交点
    ''' </summary>
    ''' <param name="line1pt">一条直线上的一点</param>
    ''' <param name="k1">该直线的斜率</param>
    ''' <param name="line2pt">另外一条直线上的一点</param>
    ''' <param name="k2">另外一条直线的斜率</param>
    Public Shared Function GetIntersection(ByVal line1pt As CadLib.PointDouble, ByVal k1 As Double, ByVal line2pt As CadLib.PointDouble, ByVal k2 As Double) As CadLib.PointDouble

        GetIntersection = New CadLib.PointDouble

        ' If the two given points coincide, the lines meet there, whatever their slopes.
        If IsSamePoint(line1pt, line2pt) Then Return line1pt

        ' A slope equal to Double.MaxValue is taken as vertical. Two vertical lines give the
        ' default point; so does one vertical line whose X is not within 0.05 of the other line's
        ' point.
        If k1 = Double.MaxValue And k2 = Double.MaxValue Then Return Nothing '两个都不存在

        If k1 = Double.MaxValue Then '1的斜率不存在

            If Math.Abs(line1pt.X - line2pt.X) < 0.05 Then Return line2pt

            Return Nothing
        End If

        If k2 = Double.MaxValue Then '2的斜率不存在

            If Math.Abs(line1pt.X - line2pt.X) < 0.05 Then Return line1pt

            Return Nothing
        End If

        ' Slopes within 0.001 of each other count as parallel or identical and give the default
        ' point.
        If Math.Abs(k1 - k2) < 0.001 Then Return Nothing '平行或者重合

        ' Solves k1(x - x1) + y1 = k2(x - x2) + y2 for x and the matching y, with line1pt as (x1,
        ' y1) and line2pt as (x2, y2).
        GetIntersection.X = (k2 * line2pt.X - k1 * line1pt.X + line1pt.Y - line2pt.Y) / (k2 - k1)

        GetIntersection.Y = ((line1pt.X - line2pt.X) * k1 * k2 + k1 * line2pt.Y - k2 * line1pt.Y) / (k1 - k2)

    End Function
    ''' <summary>
    ''' 求线线交点
    ''' </summary>
    ''' <param name="line1pt1">线1上的点1</param>
    ''' <param name="line1pt2">线1上的点2</param>
    ''' <param name="line2pt1">线2上的点1</param>
    ''' <param name="line2pt2">线2上的点2</param>
    Public Shared Function GetTowLineIntersecPt(ByVal line1pt1 As CadLib.PointDouble, ByVal line1pt2 As CadLib.PointDouble, ByVal line2pt1 As CadLib.PointDouble, ByVal line2pt2 As CadLib.PointDouble) As CadLib.PointDouble

        GetTowLineIntersecPt = New CadLib.PointDouble

        ' Both inputs are treated as infinite lines through their two points; the result is not
        ' checked against either segment's extent. A degenerate line gives the default point.
        If IsSamePoint(line1pt1, line1pt2) Or IsSamePoint(line2pt1, line2pt2) Then Return Nothing

        ' A shared endpoint is returned at once, before any slope work.
        If IsSamePoint(line1pt1, line2pt1) Or IsSamePoint(line1pt1, line2pt2) Then
            Return line1pt1
        End If

        If IsSamePoint(line1pt2, line2pt1) Or IsSamePoint(line1pt2, line2pt2) Then
            Return line1pt2
        End If

        '分情况:
        Dim k1 As Double
        Dim k2 As Double
        Dim ptResult As CadLib.PointDouble

        ' X differences under 1 count as vertical, and two vertical lines return the default (0,0)
        ' point.
        If Math.Abs(line1pt1.X - line1pt2.X) < 1 AndAlso Math.Abs(line2pt1.X - line2pt2.X) < 1 Then Return ptResult '竖线与竖线 no cross

        If Math.Abs(line1pt1.X - line1pt2.X) < 1 Then
            '线1是竖线，线2不是竖线
            '可以求出线2的斜率k2
            GetTowLineIntersecPt.X = line1pt1.X
            GetTowLineIntersecPt.Y = ((line2pt1.Y - line2pt2.Y) / (line2pt1.X - line2pt2.X)) * (line1pt1.X - line2pt1.X) + line2pt1.Y
            Return GetTowLineIntersecPt
        Else
            If Math.Abs(line2pt1.X - line2pt2.X) < 1 Then '线2是竖线，线1不是竖线
                '可以求出线1的斜率k1
                GetTowLineIntersecPt.X = line2pt1.X
                GetTowLineIntersecPt.Y = ((line1pt1.Y - line1pt2.Y) / (line1pt1.X - line1pt2.X)) * (line2pt1.X - line1pt1.X) + line1pt1.Y
                Return GetTowLineIntersecPt
            End If
        End If

        k1 = (line1pt1.Y - line1pt2.Y) / (line1pt1.X - line1pt2.X)

        k2 = (line2pt1.Y - line2pt2.Y) / (line2pt1.X - line2pt2.X)

        ' The closed-form point needs slopes that differ by more than 0.01; closer slopes fall
        ' through to the parallel checks below.
        If Math.Abs(k1 - k2) > 0.01 Then

            GetTowLineIntersecPt.X = (k2 * line2pt1.X - k1 * line1pt1.X + line1pt1.Y - line2pt1.Y) / (k2 - k1)

            GetTowLineIntersecPt.Y = ((line1pt1.X - line2pt1.X) * k1 * k2 + k1 * line2pt1.Y - k2 * line1pt1.Y) / (k1 - k2)

            Return GetTowLineIntersecPt

        End If

        If IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) Then '平行

            If IsSamePoint(line1pt1, line2pt1) Then

                If Math.Abs(ComponentMath.GetLineAngle(line1pt2, line1pt1) - ComponentMath.GetLineAngle(line2pt2, line2pt1)) < 0.1 Then
                    GetTowLineIntersecPt = Nothing
                Else
                    GetTowLineIntersecPt = line1pt1
                End If

                Exit Function

            ElseIf IsSamePoint(line1pt1, line2pt2) Then

                If Math.Abs(ComponentMath.GetLineAngle(line1pt2, line1pt1) - ComponentMath.GetLineAngle(line2pt1, line2pt2)) < 0.1 Then
                    GetTowLineIntersecPt = Nothing
                Else
                    GetTowLineIntersecPt = line1pt1
                End If


                Exit Function
            ElseIf IsSamePoint(line1pt2, line2pt1) Then
                If Math.Abs(ComponentMath.GetLineAngle(line1pt1, line1pt2) - ComponentMath.GetLineAngle(line2pt2, line2pt1)) < 0.1 Then
                    GetTowLineIntersecPt = Nothing
                Else
                    GetTowLineIntersecPt = line1pt2
                End If


                Exit Function
            ElseIf IsSamePoint(line1pt2, line2pt2) Then
                If Math.Abs(ComponentMath.GetLineAngle(line1pt1, line1pt2) - ComponentMath.GetLineAngle(line2pt1, line2pt2)) < 0.1 Then
                    GetTowLineIntersecPt = Nothing
                Else
                    GetTowLineIntersecPt = line1pt2
                End If
                Exit Function
            Else
                GetTowLineIntersecPt = Nothing
                Exit Function
            End If

        End If

        ' ptResult was never assigned, so this is the default (0,0) point.
        Return ptResult

    End Function

    ''' <summary>
    ''' 判断一个点是否在线段上
    ''' </summary>
    ''' <param name="Linept1">线的起始点</param>
    ''' <param name="LinePt2">线的终止点</param>
    ''' <param name="CrossPt">需要判断的点</param>
    Public Shared Function IsBreakLine(ByVal Linept1 As CadLib.PointDouble, ByVal LinePt2 As CadLib.PointDouble, ByVal CrossPt As CadLib.PointDouble) As Boolean

        ' Uses the triangle inequality: a point on the segment makes the two end distances add up
        ' to the length. Example with ends (0,0) and (10,0): (11,0) gives 11 + 1 - 10 = 2 and
        ' passes, (5,1) gives about 0.2 and passes, and (12,0) gives 4 and fails.
        Dim Subdis1 As Double = CalcDistance(Linept1, LinePt2)
        Dim Dis1 As Double = CalcDistance(Linept1, CrossPt)
        Dim Dis2 As Double = CalcDistance(LinePt2, CrossPt)

        If Math.Abs(Subdis1 - Dis1 - Dis2) <= 2 Then Return True ' 误差在2个像素内为相交

        Return False

    End Function

    Public Shared Function GetArcLen(ByVal orig As CadLib.PointDouble, ByVal R As Double, ByVal sAng As Double, ByVal eAng As Double) As Double

        ' Arc length is the circumference times sweep/360, with no wrap-around. R 10 from 0 to 90
        ' gives about 15.71, and an end angle below the start gives a negative length.
        Dim l As Double = 2 * Math.PI * R * (eAng - sAng) / 360


        Return l

    End Function

    ''' <summary>
    ''' 判断一个点是否在圆弧上
    ''' </summary>
    Public Shared Function IsBreakArc(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal CrossPt As CadLib.PointDouble) As Boolean

        ' Passes the point first, then the arc, with a final argument of 0 to IsOnArc, whose rules
        ' decide the answer.
        Return IsOnArc(CrossPt, OriginPt, Radius, StartAngle, EndAngle, 0)

    End Function

    ''' <summary>
    ''' 判断线与线之间是否相交
    ''' </summary>
    Public Shared Function IsLineLineBreak(ByVal Line1Pt1 As CadLib.PointDouble, ByVal Line1Pt2 As CadLib.PointDouble, ByVal Line2Pt1 As CadLib.PointDouble, ByVal Line2Pt2 As CadLib.PointDouble, ByVal CrossPt As CadLib.PointDouble) As Boolean

        ' CrossPt is supplied by the caller; this only confirms that it lies on both segments
        ' within IsBreakLine's 2-unit slack.
        If IsBreakLine(Line1Pt1, Line1Pt2, CrossPt) AndAlso IsBreakLine(Line2Pt1, Line2Pt2, CrossPt) Then Return True

        Return False

    End Function

    ''' <summary>
    ''' 判断弧与线之间是否相交
    ''' </summary>
    Public Shared Function IsArcLineBreak(ByVal OriginPt As CadLib.PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal pt1 As CadLib.PointDouble, ByVal pt2 As CadLib.PointDouble, ByVal CrossPt As CadLib.PointDouble) As Boolean

        ' And, unlike AndAlso, evaluates both tests every time; the result is True only when
        ' CrossPt is on both the arc and the segment.
        If ComponentMath.IsBreakArc(OriginPt, Radius, StartAngle, EndAngle, CrossPt) And ComponentMath.IsBreakLine(pt1, pt2, CrossPt) Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' 两个圆弧之间是否有相交
    ''' </summary>
    Public Shared Function IsArcArcBreak(ByVal OriginPt1 As CadLib.PointDouble, ByVal Radius1 As Double, ByVal StartAngle1 As Double, ByVal EndAngle1 As Double, ByVal OriginPt2 As CadLib.PointDouble, ByVal Radius2 As Double, ByVal StartAngle2 As Double, ByVal EndAngle2 As Double, ByVal CrossPt As CadLib.PointDouble) As Boolean

        ' Both arc tests run every time, and the result is True only when CrossPt lies on both
        ' arcs.
        If ComponentMath.IsBreakArc(OriginPt1, Radius1, StartAngle1, EndAngle1, CrossPt) And ComponentMath.IsBreakArc(OriginPt2, Radius2, StartAngle2, EndAngle2, CrossPt) Then
            Return True
        End If

        Return False

    End Function

    Public Shared Function GetOriginPtByMbr(ByVal mbr As CadLib.MBRDoubleVar) As CadLib.PointDouble

        Dim pt As New CadLib.PointDouble

        ' The centre of the bounding rectangle.
        pt.X = (mbr.XMax + mbr.XMin) / 2
        pt.Y = (mbr.YMax + mbr.YMin) / 2

        Return pt
    End Function

    Public Shared Function GetRadiusByMbr(ByVal mbr As CadLib.MBRDoubleVar) As Double

        Dim Radius As Double = 0

        ' Half the rectangle's width; the Y extent is not consulted.
        Radius = (mbr.XMax - mbr.XMin) / 2

        Return Radius
    End Function

    ''' <summary>
    ''' 获取重叠区域的分割点
    ''' </summary>
    Public Shared Function GetOverObj(ByVal cadObj As CadLib.CadCore, ByVal AreaObj As CadLib.GraphicsBlock, ByVal LineObj As CadLib.GraphicsBlock, ByRef rePt As Collection) As Boolean

        Dim OverObj() As CadLib.GraphicsBlock = Nothing

        ' LineObj is passed before AreaObj. If OverObj comes back Nothing, the method returns
        ' False and leaves rePt untouched.
        OverlayClass.GetOverObj1Graphy(cadObj, LineObj, AreaObj, OverObj)

        If OverObj Is Nothing Then Return False

        rePt = New Collection

        Dim t_POint1 As CadLib.PointDouble, t_Point2 As CadLib.PointDouble

        ' Only the first overlap object is used. Its begin and end points go into rePt as four
        ' values in the order X1, Y1, X2, Y2, and Collection indexes start at 1 when read back.
        OverObj(0).GetBegEndPoint(t_POint1, t_Point2)
        rePt.Add(t_POint1.X)
        rePt.Add(t_POint1.Y)
        rePt.Add(t_Point2.X)
        rePt.Add(t_Point2.Y)

        Return True
    End Function
End Class
