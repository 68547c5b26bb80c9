' Builds and draws the outlines of the MCD-type wall openings handled by SetMCDClass, on straight
' walls and on arc walls. The Get methods take a picked point pt, the wall (two line points, or an
' ArcShape), a side flag and a type. They read a width from GetMCDWidth or the database and, for
' the CD-style layouts, a thickness from GetWallPlyByFid, then fill the ByRef ps array;
' straight-wall layouts are built along the X axis from pt and then rotated about pt to the wall's
' direction. The Draw methods draw such arrays on CadObj.g by fixed indices: the M drawings need
' exactly 3 points or at least 5, the CD drawings 8 and the Pc drawings 14. The DrawArc variants
' also centre the wall-following arcs on LockArc.OriginPt, passed through CadObj.RealToSrc. A Get
' call must fill ps before the matching Draw call, and every Get method returns with ps unchanged
' when type is -1.
Imports CadLib
Imports Func

Partial Public Class SetMCDClass
    Inherits DoorClass
    ''' <summary>
    ''' Draws the straight-wall M outline from points used as given, without RealToSrc. Three points
    ''' take the narrow layout: two legs meeting at ps(0) and a 90-degree arc centred on ps(0); any
    ''' other length takes the five-point branch.
    ''' </summary>
    Private Sub DrawM(ByVal ps() As PointDouble, ByVal srcpen As Pen)
        If ps.Length = 3 Then
            CadObj.g.DrawLine(srcpen, ComponentMath.PointDblToPoint(ps(0)), ComponentMath.PointDblToPoint(ps(1)))
            CadObj.g.DrawLine(srcpen, ComponentMath.PointDblToPoint(ps(2)), ComponentMath.PointDblToPoint(ps(0)))

            Dim r As Integer
            ' r is an Integer, so the distance is rounded when it is stored, e.g. 899.6 becomes
            ' 900; the arc's bounding box is 2r wide and centred on ps(0).
            r = ComponentMath.CalcDistance(ps(0), ps(1))
            Dim angle As Double = 0
            Dim tempangle As Double = ComponentMath.GetTowLinesAngle(ps(1), ps(2), ps(0))
            ' The GetTowLinesAngle result picks the leg the arc starts from: below 180 it is the
            ' GetLineAngle of ps(1) and ps(0), otherwise that of ps(2) and ps(0); the Graphics arc
            ' then sweeps 90 degrees clockwise from there.
            If tempangle < 180 Then
                angle = ComponentMath.GetLineAngle(ps(1), ps(0))
            Else
                angle = ComponentMath.GetLineAngle(ps(2), ps(0))
            End If
            CadObj.g.DrawArc(srcpen, ps(0).X - r, ps(0).Y - r, 2 * r, 2 * r, angle, 90)

        Else
            ' Five-point layout: a polyline ps(0)..ps(4) whose middle run from ps(1) to ps(3) lies
            ' on the wall, with two 45-degree arcs centred on ps(1) and ps(3).
            CadObj.g.DrawLine(srcpen, ComponentMath.PointDblToPoint(ps(0)), ComponentMath.PointDblToPoint(ps(1)))
            CadObj.g.DrawLine(srcpen, ComponentMath.PointDblToPoint(ps(1)), ComponentMath.PointDblToPoint(ps(2)))
            CadObj.g.DrawLine(srcpen, ComponentMath.PointDblToPoint(ps(2)), ComponentMath.PointDblToPoint(ps(3)))
            CadObj.g.DrawLine(srcpen, ComponentMath.PointDblToPoint(ps(3)), ComponentMath.PointDblToPoint(ps(4)))
            Dim r As Integer
            ' Both arcs reuse the length of the first leg as their radius, which matches GetMps,
            ' where both end legs are gatewidth long; e.g. width 1800 gives r = 900 at ps(1) and
            ' at ps(3).
            r = ComponentMath.CalcDistance(ps(0), ps(1))
            Dim angle As Double = 0
            Dim tempangle As Double = ComponentMath.GetTowLinesAngle(ps(0), ps(2), ps(1))
            If tempangle < 180 Then
                angle = ComponentMath.GetLineAngle(ps(0), ps(1))
            Else
                angle = ComponentMath.GetLineAngle(ps(2), ps(1))
            End If
            CadObj.g.DrawArc(srcpen, ps(1).X - r, ps(1).Y - r, 2 * r, 2 * r, angle, 45)
            ' The second arc uses the same start-leg choice, with ps(4) and ps(2) around ps(3).
            tempangle = ComponentMath.GetTowLinesAngle(ps(4), ps(2), ps(3))
            If tempangle < 180 Then
                angle = ComponentMath.GetLineAngle(ps(4), ps(3))
            Else
                angle = ComponentMath.GetLineAngle(ps(2), ps(3))
            End If
            CadObj.g.DrawArc(srcpen, ps(3).X - r, ps(3).Y - r, 2 * r, 2 * r, angle, 45)
        End If
    End Sub
    ''' <summary>
    ''' Arc-wall counterpart of DrawM. Pieces that follow the wall are drawn as arcs about
    ''' LockArc.OriginPt converted by CadObj.RealToSrc, with the radius measured to a point of ps;
    ''' the swing arcs are centred on points of ps.
    ''' </summary>
    Private Sub DrawArcM(ByVal ps() As PointDouble, ByVal srcPen As Pen)
        If ps.Length = 3 Then


            Dim r As Double = ComponentMath.CalcDistance(ps(0), ps(1))
            Dim startangle As Double
            Dim sweepangle As Double = 0
            Dim tempangle As Double = ComponentMath.GetTowLinesAngle(ps(1), ps(2), ps(0))
            If tempangle < 180 Then
                startangle = ComponentMath.GetLineAngle(ps(1), ps(0))
            Else
                startangle = ComponentMath.GetLineAngle(ps(2), ps(0))
            End If

            ' Folds a reflex value into a sweep of at most 180, e.g. 270 becomes 90 and 200
            ' becomes 160; in that case the start angle chosen above comes from the other leg.
            If tempangle > 180 Then tempangle = 360 - tempangle
            CadObj.g.DrawArc(srcPen, ps(0).X - r, ps(0).Y - r, 2 * r, 2 * r, startangle, tempangle)
            Dim pt As PointDouble = New PointDouble
            Dim r2 As Double = 0
            pt = CadObj.RealToSrc(LockArc.OriginPt)
            ' r2 is the wall radius measured to ps(0), so the next arc follows the wall between
            ' ps(0) and ps(1).
            r2 = ComponentMath.CalcDistance(pt, ps(0))

            tempangle = ComponentMath.GetTowLinesAngle(ps(0), ps(1), pt)
            If tempangle < 180 Then
                startangle = ComponentMath.GetLineAngle(ps(0), pt)
            Else
                startangle = ComponentMath.GetLineAngle(ps(1), pt)
            End If

            If tempangle > 180 Then tempangle = 360 - tempangle
            CadObj.g.DrawArc(srcPen, pt.X - r2, pt.Y - r2, 2 * r2, 2 * r2, startangle, tempangle)

            CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(0)), ComponentMath.PointDblToPoint(ps(2)))
        Else
            ' Wide layout: both 45-degree swing arcs use the length from ps(0) to ps(1) as radius.
            ' A single GetTowLinesAngle test at ps(1) sets both start angles: the pairs
            ' (ps(0),ps(1)) and (ps(2),ps(3)) when it is below 180, otherwise (ps(2),ps(1)) and
            ' (ps(4),ps(3)).
            Dim r As Double = ComponentMath.CalcDistance(ps(0), ps(1))
            Dim startangle1, startangle2, sweepangle As Double
            startangle1 = 0 : startangle2 = 0 : sweepangle = 0
            Dim tempangle As Double = ComponentMath.GetTowLinesAngle(ps(0), ps(2), ps(1))
            If tempangle < 180 Then
                startangle1 = ComponentMath.GetLineAngle(ps(0), ps(1))
                startangle2 = ComponentMath.GetLineAngle(ps(2), ps(3))
            Else
                startangle1 = ComponentMath.GetLineAngle(ps(2), ps(1))
                startangle2 = ComponentMath.GetLineAngle(ps(4), ps(3))
            End If
            If tempangle > 180 Then tempangle = 360 - tempangle
            CadObj.g.DrawArc(srcPen, ps(1).X - r, ps(1).Y - r, 2 * r, 2 * r, startangle1, 45)
            CadObj.g.DrawArc(srcPen, ps(3).X - r, ps(3).Y - r, 2 * r, 2 * r, startangle2, 45)

            Dim pt As PointDouble = New PointDouble
            Dim r2 As Double = 0

            pt = CadObj.RealToSrc(LockArc.OriginPt)
            r2 = ComponentMath.CalcDistance(pt, ps(1))

            ' The wall arc runs between ps(1) and ps(3); sweepangle here holds its start angle,
            ' and tempangle, once folded, holds its sweep.
            tempangle = ComponentMath.GetTowLinesAngle(ps(1), ps(3), pt)
            sweepangle = 0
            If tempangle < 180 Then
                sweepangle = ComponentMath.GetLineAngle(ps(1), pt)
            Else
                sweepangle = ComponentMath.GetLineAngle(ps(3), pt)
            End If
            If tempangle > 180 Then tempangle = 360 - tempangle
            CadObj.g.DrawArc(srcPen, pt.X - r2, pt.Y - r2, 2 * r2, 2 * r2, sweepangle, tempangle)
            ' The two outer legs are straight lines; the wall run between ps(1) and ps(3) is the
            ' arc just drawn.
            CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(0)), ComponentMath.PointDblToPoint(ps(1)))
            CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(4)), ComponentMath.PointDblToPoint(ps(3)))
        End If
    End Sub
    '绘制异墙链接门垭
    Private Sub DrawCD(ByVal tempps() As PointDouble, ByVal srcPen As Pen)
        ' Converts the points to integer Points, then draws four parallel edges (pairs 0-1, 2-3,
        ' 4-5, 6-7) and closes the ends with ps(0)-ps(6) and ps(1)-ps(7). Points past index 7,
        ' such as the centre pair GetCps adds, are not drawn, and fewer than 8 points makes the
        ' indexing fail.
        Dim ps() As Point = Nothing
        ComponentMath.PsDblToPs(tempps, ps)
        CadObj.g.DrawLine(srcPen, ps(0), ps(1))
        CadObj.g.DrawLine(srcPen, ps(2), ps(3))
        CadObj.g.DrawLine(srcPen, ps(4), ps(5))
        CadObj.g.DrawLine(srcPen, ps(6), ps(7))
        CadObj.g.DrawLine(srcPen, ps(0), ps(6))
        CadObj.g.DrawLine(srcPen, ps(1), ps(7))
    End Sub
    ''' <summary>
    ''' Measures angles against the unconverted LockArc.OriginPt first, then overwrites every
    ''' element of ps with CadObj.RealToSrc. The caller's array therefore holds converted points
    ''' afterwards, and passing it in again would convert it twice.
    ''' </summary>
    Private Sub DrawArcCD(ByVal ps() As PointDouble, ByVal srcpen As Pen)
        '绘制门垛第一根线角度弧
        Dim tempangle1, startangle, r As Double
        Dim pt2 As PointDouble

        Dim tempangle As Double = ComponentMath.GetTowLinesAngle(ps(0), ps(1), LockArc.OriginPt)
        startangle = ComponentMath.GetLineAngle(ps(0), LockArc.OriginPt)
        tempangle1 = startangle + tempangle
        ' Traced: if GetLineAngle gives 30 and the span tempangle is 20, then tempangle1 is 50,
        ' and the arcs start at 310 and sweep 20.
        startangle = 360 - tempangle1
        For counter As Integer = 0 To ps.Length - 1
            ps(counter) = CadObj.RealToSrc(ps(counter))
        Next
        pt2 = New PointDouble
        r = 0
        pt2 = CadObj.RealToSrc(LockArc.OriginPt)
        ' Four concentric arcs share one start and sweep, one through each of ps(0), ps(2), ps(4)
        ' and ps(6), which GetArcCPs places at radii R+w/2, R+w, R-w/2 and R-w.
        r = ComponentMath.CalcDistance(pt2, ps(0))
        CadObj.g.DrawArc(srcpen, pt2.X - r, pt2.Y - r, 2 * r, 2 * r, startangle, tempangle)
        r = ComponentMath.CalcDistance(pt2, ps(2))
        CadObj.g.DrawArc(srcpen, pt2.X - r, pt2.Y - r, 2 * r, 2 * r, startangle, tempangle)
        r = ComponentMath.CalcDistance(pt2, ps(4))
        CadObj.g.DrawArc(srcpen, pt2.X - r, pt2.Y - r, 2 * r, 2 * r, startangle, tempangle)
        r = ComponentMath.CalcDistance(pt2, ps(6))
        CadObj.g.DrawArc(srcpen, pt2.X - r, pt2.Y - r, 2 * r, 2 * r, startangle, tempangle)
        ' The end caps join the outermost ring (ps(2)/ps(3)) to the innermost ring (ps(6)/ps(7)).
        CadObj.g.DrawLine(srcpen, ComponentMath.PointDblToPoint(ps(2)), ComponentMath.PointDblToPoint(ps(6)))
        CadObj.g.DrawLine(srcpen, ComponentMath.PointDblToPoint(ps(3)), ComponentMath.PointDblToPoint(ps(7)))

    End Sub
    ''' <summary>
    ''' Straight-wall drawing over 14 points: edges 0-1 and 2-3 with sides 0-4 and 1-5, a closed
    ''' four-sided figure 10-11-13-12, and an open chain 6-8-9-7.
    ''' </summary>
    Private Sub DrawPc(ByVal tempps() As PointDouble, ByVal srcPen As Pen)
        Dim ps() As Point = Nothing

        ComponentMath.PsDblToPs(tempps, ps)
        CadObj.g.DrawLine(srcPen, ps(0), ps(1))
        CadObj.g.DrawLine(srcPen, ps(2), ps(3))
        CadObj.g.DrawLine(srcPen, ps(0), ps(4))
        CadObj.g.DrawLine(srcPen, ps(1), ps(5))

        CadObj.g.DrawLine(srcPen, ps(10), ps(11))
        CadObj.g.DrawLine(srcPen, ps(12), ps(13))
        CadObj.g.DrawLine(srcPen, ps(10), ps(12))
        CadObj.g.DrawLine(srcPen, ps(11), ps(13))


        CadObj.g.DrawLine(srcPen, ps(6), ps(8))
        CadObj.g.DrawLine(srcPen, ps(8), ps(9))
        CadObj.g.DrawLine(srcPen, ps(7), ps(9))
    End Sub
    ''' <summary>
    ''' Arc-wall version of DrawPc. Each pair of points that follows the wall becomes an arc about
    ''' the converted LockArc.OriginPt, with its own start angle and folded sweep, and the joining
    ''' pieces stay straight lines.
    ''' </summary>
    Private Sub DrawArcPc(ByVal ps() As PointDouble, ByVal srcPen As Pen)

        Dim tempangle1 As Double = 0
        Dim pt As PointDouble = New PointDouble
        Dim r As Double = 0
        pt = CadObj.RealToSrc(LockArc.OriginPt)

        ' The span of ps(0)-ps(1) is reused for the arc through ps(2), so ps(2) has to lie in the
        ' same angular range at another radius.
        Dim tempangle As Double = ComponentMath.GetTowLinesAngle(ps(0), ps(1), pt)
        If tempangle < 180 Then
            tempangle1 = ComponentMath.GetLineAngle(ps(0), pt)
        Else
            tempangle1 = ComponentMath.GetLineAngle(ps(1), pt)
        End If
        If tempangle > 180 Then tempangle = 360 - tempangle
        r = ComponentMath.CalcDistance(pt, ps(0))
        CadObj.g.DrawArc(srcPen, pt.X - r, pt.Y - r, 2 * r, 2 * r, tempangle1, tempangle)
        r = ComponentMath.CalcDistance(pt, ps(2))
        CadObj.g.DrawArc(srcPen, pt.X - r, pt.Y - r, 2 * r, 2 * r, tempangle1, tempangle)

        '绘制第一道门垛的角度弧
        tempangle = ComponentMath.GetTowLinesAngle(ps(8), ps(9), pt)
        ' The pair ps(8)/ps(9) gets the same start and sweep choice, drawn at the radius of ps(8).
        Dim tempangle2 As Double = 0
        If tempangle < 180 Then
            tempangle2 = ComponentMath.GetLineAngle(ps(8), pt)
        Else
            tempangle2 = ComponentMath.GetLineAngle(ps(9), pt)
        End If
        If tempangle > 180 Then tempangle = 360 - tempangle
        r = ComponentMath.CalcDistance(pt, ps(8))
        CadObj.g.DrawArc(srcPen, pt.X - r, pt.Y - r, 2 * r, 2 * r, tempangle2, tempangle)
        '绘制第二道门垛的角度弧
        tempangle = ComponentMath.GetTowLinesAngle(ps(10), ps(11), pt)
        ' The pair ps(10)/ps(11), and below it ps(12)/ps(13), repeat this with their own radii.
        Dim tempangle3 As Double = 0
        If tempangle < 180 Then
            tempangle3 = ComponentMath.GetLineAngle(ps(10), pt)
        Else
            tempangle3 = ComponentMath.GetLineAngle(ps(11), pt)
        End If
        If tempangle > 180 Then tempangle = 360 - tempangle
        r = ComponentMath.CalcDistance(pt, ps(10))
        CadObj.g.DrawArc(srcPen, pt.X - r, pt.Y - r, 2 * r, 2 * r, tempangle3, tempangle)


        '绘制第三道门垛的角度弧
        tempangle = ComponentMath.GetTowLinesAngle(ps(12), ps(13), pt)
        Dim tempangle4 As Double = 0
        If tempangle < 180 Then
            tempangle4 = ComponentMath.GetLineAngle(ps(12), pt)
        Else
            tempangle4 = ComponentMath.GetLineAngle(ps(13), pt)
        End If
        If tempangle > 180 Then tempangle = 360 - tempangle
        r = ComponentMath.CalcDistance(pt, ps(12))
        CadObj.g.DrawArc(srcPen, pt.X - r, pt.Y - r, 2 * r, 2 * r, tempangle4, tempangle)


        ' The straight pieces join the arc pairs: 0-4, 1-5, 6-8, 7-9, 10-12 and 11-13.
        CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(0)), ComponentMath.PointDblToPoint(ps(4)))
        CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(1)), ComponentMath.PointDblToPoint(ps(5)))


        CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(6)), ComponentMath.PointDblToPoint(ps(8)))
        CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(7)), ComponentMath.PointDblToPoint(ps(9)))
        CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(10)), ComponentMath.PointDblToPoint(ps(12)))
        CadObj.g.DrawLine(srcPen, ComponentMath.PointDblToPoint(ps(11)), ComponentMath.PointDblToPoint(ps(13)))

    End Sub
    '获得玛尔斯拜的安全有效位置
    Private Sub GetMps(ByVal pt As PointDouble, ByVal linePt1 As PointDouble, ByVal linept2 As PointDouble, ByVal flag As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        ' Past this check ps is ReDim'd, so any earlier contents are discarded.
        If type = -1 Then Return
        Dim strwidth As Integer = GetMCDWidth(type)
        ' Under 1500 the layout has three points. E.g. pt (0,0), width 900, flag 1 and the first
        ' branch give ps(0)=(900,0), ps(1)=(0,0) and ps(2)=(900,900); flag -1 moves ps(2) to
        ' (900,-900).
        If strwidth < 1500 Then
            ReDim ps(2)
            ' When MixPointToPoint yields linePt1, the layout extends toward +X from pt; otherwise
            ' it extends toward -X, before the rotation below.
            If ComponentMath.IsSamePoint(MixPointToPoint(pt, linePt1, linept2), linePt1) Then
                ps(0).X = pt.X + strwidth : ps(0).Y = pt.Y
                ps(1).X = pt.X : ps(1).Y = pt.Y
                ps(2).X = pt.X + strwidth : ps(2).Y = pt.Y + strwidth * flag
            Else
                ps(0).X = pt.X : ps(0).Y = pt.Y
                ps(1).X = pt.X - strwidth : ps(1).Y = pt.Y
                ps(2).X = pt.X : ps(2).Y = pt.Y + strwidth * flag
            End If
        Else
            ReDim ps(4)
            ' Wide layout with two half-width leaves. E.g. width 1800 gives gatewidth 900:
            ' ps(1)=pt, ps(2) is 900 along, ps(3) is 1800 along, and ps(0) and ps(4) lie 900 out
            ' from the ends at 45*flag and 135*flag (swapped in the other branch).
            Dim gatewidth As Double = strwidth / 2
            If ComponentMath.IsSamePoint(MixPointToPoint(pt, linePt1, linept2), linePt1) Then
                ps(0) = ComponentMath.GetExtendPt(pt, (45 * flag), gatewidth)
                ps(1) = pt
                ' CInt rounds the midpoint X, e.g. pt.X 100.4 with gatewidth 900 gives 1000.
                ps(2).X = CInt(pt.X + gatewidth) : ps(2).Y = pt.Y
                ps(3).X = pt.X + strwidth : ps(3).Y = pt.Y
                ps(4) = ComponentMath.GetExtendPt(ps(3), (135 * flag), gatewidth)
            Else
                ps(0) = ComponentMath.GetExtendPt(pt, (135 * flag), gatewidth)
                ps(1) = pt
                ps(2).X = CInt(pt.X - gatewidth) : ps(2).Y = pt.Y
                ps(3).X = pt.X - strwidth : ps(3).Y = pt.Y
                ps(4) = ComponentMath.GetExtendPt(ps(3), (45 * flag), gatewidth)
            End If
        End If

        ' All points were built in an X-aligned frame. Rotating each about pt by the GetLineAngle
        ' of linept2 and linePt1 lays them along the wall, and points equal to pt keep their
        ' position.
        Dim tempangle As Double = ComponentMath.GetLineAngle(linept2, linePt1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), tempangle, pt)
        Next
    End Sub
    '获得圆弧墙上安装的玛尔斯拜位置
    Private Sub GetArcMPs(ByVal pt As PointDouble, ByVal arc As ArcShape, ByVal flag As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        ' GetArcAngleByLength turns doorwidth into an angular span on the arc. The opening is then
        ' placed on one side of pt's angle lineangle, depending on which half of the arc pt lies
        ' in.
        If type = -1 Then Return
        Dim doorwidth As Integer = GetMCDWidth(type)
        Dim gatevec As Integer() = Nothing
        If doorwidth < 1500 Then

            Dim tempangle As Double = ComponentMath.GetArcAngleByLength(arc.Radius, doorwidth)
            '获得圆弧的起点和终点
            Dim arcsandepts(1) As PointDouble
            ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, arcsandepts)
            '判断选择点处于圆弧的前半段还是后半段
            Dim tempangle1 As Double = ComponentMath.GetTowLinesAngle(arcsandepts(0), pt, arc.OriginPt)
            Dim arcangle As Double = arc.EndAngle - arc.StartAngle
            '分段求玛尔斯拜位置
            Dim lineangle As Double = ComponentMath.GetLineAngle(pt, arc.OriginPt)
            ReDim ps(2) : Dim gatewidth As Double = 0 : Dim gatewidth2 As Double = 0
            ' Past half the arc's span, the opening covers lineangle - tempangle to lineangle;
            ' otherwise it covers lineangle to lineangle + tempangle. E.g. an arc from 0 to 90
            ' gives arcangle 90, so a tempangle1 of 60 takes the first branch.
            If tempangle1 > arcangle / 2 Then
                ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, lineangle - tempangle, lineangle, arcsandepts)
                ps(0) = arcsandepts(0) : ps(1) = arcsandepts(1)
                gatewidth = ComponentMath.CalcDistance(arcsandepts(0), arcsandepts(1))
                ' ps(2) is pushed from ps(0) at ps(0)'s angle on the arc, by the chord length
                ' times flag.
                ps(2) = ComponentMath.GetExtendPt(arcsandepts(0), lineangle - tempangle, flag * gatewidth)
            Else
                ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, lineangle, lineangle + tempangle, arcsandepts)
                ps(0) = arcsandepts(0) : ps(1) = arcsandepts(1)
                gatewidth2 = ComponentMath.CalcDistance(arcsandepts(0), arcsandepts(1))
                ps(2) = ComponentMath.GetExtendPt(arcsandepts(0), lineangle, flag * gatewidth2)
            End If

        Else
            Dim tempangle As Double = ComponentMath.GetArcAngleByLength(arc.Radius, doorwidth)
            '获得圆弧的起点和终点
            Dim arcsandepts(1) As PointDouble
            ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, arcsandepts)
            '判断选择点处于圆弧的前半段还是后半段
            Dim tempangle1 As Double = ComponentMath.GetTowLinesAngle(arcsandepts(0), pt, arc.OriginPt)
            Dim arcangle As Double = arc.EndAngle - arc.StartAngle
            '分段求玛尔斯拜位置
            Dim lineangle As Double = ComponentMath.GetLineAngle(pt, arc.OriginPt)
            ReDim ps(4)
            Dim distance As Double
            If tempangle1 > arcangle / 2 Then
                ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, lineangle - tempangle, lineangle, arcsandepts)
                ps(1) = arcsandepts(0) : ps(3) = arcsandepts(1)
                ' ps(2) is the arc point at the middle angle, e.g. lineangle 30 and span 10 give
                ' (20 + 30) / 2 = 25 at arc.Radius. distance is the chord from ps(2) to ps(1), and
                ' the leaves ps(0) and ps(4) have that length, turned 45*flag off the GetLineAngle
                ' of ps(2) with each end.
                ps(2) = ComponentMath.GetExtendPt(arc.OriginPt, (lineangle - tempangle + lineangle) / 2, arc.Radius)
                distance = ComponentMath.CalcDistance(ps(2), ps(1))
                ps(0) = ComponentMath.GetExtendPt(ps(1), ComponentMath.GetLineAngle(ps(2), ps(1)) - (45 * flag), distance)
                ps(4) = ComponentMath.GetExtendPt(ps(3), ComponentMath.GetLineAngle(ps(2), ps(3)) + (45 * flag), distance)
            Else
                ComponentMath.GetArcTowPs(arc.OriginPt, arc.Radius, lineangle, lineangle + tempangle, arcsandepts)
                ps(1) = arcsandepts(0) : ps(3) = arcsandepts(1)
                ps(2) = ComponentMath.GetExtendPt(arc.OriginPt, (lineangle + tempangle + lineangle) / 2, arc.Radius)
                distance = ComponentMath.CalcDistance(ps(2), ps(1))
                ps(0) = ComponentMath.GetExtendPt(ps(1), ComponentMath.GetLineAngle(ps(2), ps(1)) - (45 * flag), distance)
                ps(4) = ComponentMath.GetExtendPt(ps(3), ComponentMath.GetLineAngle(ps(2), ps(3)) + (45 * flag), distance)
            End If
        End If
    End Sub
    '获得异墙链接门垭的安全有效位置
    Private Sub GetCps(ByVal pt As PointDouble, ByVal linePt1 As PointDouble, ByVal linept2 As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        ' type -1, or a thickness of -1 from GetWallPlyByFid, returns with ps unchanged.
        If type = -1 Then Return
        Dim strwidth As Integer = GetMCDWidth(type)
        Dim wallply As Integer = GetWallPlyByFid(fno, fid)
        If wallply = -1 Then Return
        ' wallply becomes half the thickness. The Integer assignment rounds the Double quotient,
        ' e.g. 240 gives 120 and 125 gives 62 (62.5 rounds to even).
        wallply = wallply / 2
        ReDim ps(9)
        ' Ten points: four rows across the wall at -wallply, -wallply/2, +wallply/2 and +wallply
        ' (pairs 0/1, 2/3, 4/5, 6/7), plus the centre pair 8/9 on pt's line. E.g. thickness 240,
        ' width 900, pt (0,0) and the first branch give ps(0)=(900,-120), ps(2)=(900,-60) and
        ' ps(6)=(900,120).
        If ComponentMath.IsSamePoint(MixPointToPoint(pt, linePt1, linept2), linePt1) Then
            '求解门垛第一条边
            ps(0).X = pt.X + strwidth : ps(0).Y = pt.Y - wallply
            ps(1).X = pt.X : ps(1).Y = pt.Y - wallply
            ps(2).X = ps(0).X : ps(2).Y = pt.Y - CInt(wallply / 2)
            ps(3).X = ps(1).X : ps(3).Y = ps(2).Y
            ps(4).X = ps(0).X : ps(4).Y = pt.Y + CInt(wallply / 2)
            ps(5).X = pt.X : ps(5).Y = ps(4).Y

            ps(6).X = pt.X + strwidth : ps(6).Y = pt.Y + wallply
            ps(7).X = ps(1).X : ps(7).Y = ps(6).Y

            ps(8).X = pt.X + strwidth : ps(8).Y = pt.Y
            ps(9).X = pt.X : ps(9).Y = pt.Y
        Else
            ps(0).X = pt.X : ps(0).Y = pt.Y - wallply
            ps(1).X = pt.X - strwidth : ps(1).Y = pt.Y - wallply
            ps(2).X = ps(0).X : ps(2).Y = pt.Y - CInt(wallply / 2)
            ps(3).X = pt.X - strwidth : ps(3).Y = pt.Y - CInt(wallply / 2)
            ps(4).X = pt.X : ps(4).Y = pt.Y + CInt(wallply / 2)
            ps(5).X = pt.X - strwidth : ps(5).Y = pt.Y + CInt(wallply / 2)

            ps(6).X = pt.X : ps(6).Y = pt.Y + wallply
            ps(7).X = pt.X - strwidth : ps(7).Y = pt.Y + wallply

            ps(8).X = pt.X : ps(8).Y = pt.Y
            ps(9).X = pt.X - strwidth : ps(9).Y = pt.Y
        End If

        ' Rotates the points onto the wall about pt, as in GetMps.
        Dim tempangle As Double = ComponentMath.GetLineAngle(linept2, linePt1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), tempangle, pt)
        Next
    End Sub
    '获得在弧墙上的异墙链接门垛的安全有效位置
    Private Sub GetArcCPs(ByVal pt As PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        ' Fills eight points on four concentric arcs around Arc.OriginPt: R+w/2 for ps(0)/ps(1),
        ' R+w for ps(2)/ps(3), R-w/2 for ps(4)/ps(5) and R-w for ps(6)/ps(7), where w is the
        ' halved thickness. There is no centre pair and no rotation, because the arc angles place
        ' the points directly.
        If type = -1 Then Return
        Dim strwidth As Integer = GetMCDWidth(type)
        Dim wallply As Integer = GetWallPlyByFid(fno, fid)
        If wallply = -1 Then Return
        wallply = wallply / 2
        ' gatewidth holds an angle, the span strwidth covers at the wall's radius, and is added to
        ' or subtracted from lineangle.
        Dim gatewidth As Double = ComponentMath.GetArcAngleByLength(Arc.Radius, strwidth)
        Dim arcsandepts(1) As PointDouble
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, arcsandepts)

        '判断点位于弧段的前半段还是后半段
        Dim tempangle1 As Double = ComponentMath.GetTowLinesAngle(arcsandepts(0), pt, Arc.OriginPt)
        Dim arcangle As Double = Arc.EndAngle - Arc.StartAngle
        '获得划分点位于弧段的那个位置
        Dim lineangle As Double = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(7)
        ' The same half-of-arc test as in GetArcMPs decides whether the span ends or starts at
        ' lineangle.
        If tempangle1 > arcangle / 2 Then
            '求两条边
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(wallply / 2), lineangle - gatewidth, lineangle, arcsandepts)
            ps(0) = arcsandepts(0) : ps(1) = arcsandepts(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle - gatewidth, lineangle, arcsandepts)
            ps(2) = arcsandepts(0) : ps(3) = arcsandepts(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(wallply / 2), lineangle - gatewidth, lineangle, arcsandepts)
            ps(4) = arcsandepts(0) : ps(5) = arcsandepts(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - wallply, lineangle - gatewidth, lineangle, arcsandepts)
            ps(6) = arcsandepts(0) : ps(7) = arcsandepts(1)
        Else
            '求两条边
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(wallply / 2), lineangle, lineangle + gatewidth, arcsandepts)
            ps(0) = arcsandepts(0) : ps(1) = arcsandepts(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + wallply, lineangle, lineangle + gatewidth, arcsandepts)
            ps(2) = arcsandepts(0) : ps(3) = arcsandepts(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(wallply / 2), lineangle, lineangle + gatewidth, arcsandepts)
            ps(4) = arcsandepts(0) : ps(5) = arcsandepts(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - wallply, lineangle, lineangle + gatewidth, arcsandepts)
            ps(6) = arcsandepts(0) : ps(7) = arcsandepts(1)
        End If
    End Sub
    '获得异型墙上的玛尔斯拜的安全有效位置
    Private Sub GetDps(ByVal pt As PointDouble, ByVal linePt1 As PointDouble, ByVal linept2 As PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        ' Builds the same ten-point layout as GetCps, but the width is plies(0) from the record
        ' found through DBOperationClass.GetPubId(type) rather than GetMCDWidth; when plies stays
        ' Nothing, ps is left unchanged.
        If type = -1 Then Return
        Dim strwidth As Integer
        Dim plies() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), plies)
        If plies Is Nothing Then Return
        strwidth = plies(0)
        Dim wallply As Integer = GetWallPlyByFid(fno, fid)
        If wallply = -1 Then Return
        wallply = wallply / 2
        ReDim ps(9)
        If ComponentMath.IsSamePoint(MixPointToPoint(pt, linePt1, linept2), linePt1) Then
            '求解门垛第一条边
            ps(0).X = pt.X + strwidth : ps(0).Y = pt.Y - wallply
            ps(1).X = pt.X : ps(1).Y = pt.Y - wallply
            ps(2).X = ps(0).X : ps(2).Y = pt.Y - wallply / 2
            ps(3).X = ps(1).X : ps(3).Y = ps(2).Y
            ps(4).X = ps(0).X : ps(4).Y = pt.Y + wallply / 2
            ps(5).X = pt.X : ps(5).Y = ps(4).Y

            ps(6).X = pt.X + strwidth : ps(6).Y = pt.Y + wallply
            ps(7).X = ps(1).X : ps(7).Y = ps(6).Y

            ps(8).X = pt.X + strwidth : ps(8).Y = pt.Y
            ps(9).X = pt.X : ps(9).Y = pt.Y
        Else
            ps(0).X = pt.X : ps(0).Y = pt.Y - wallply
            ps(1).X = pt.X - strwidth : ps(1).Y = pt.Y - wallply
            ps(2).X = ps(0).X : ps(2).Y = pt.Y - CInt(wallply / 2)
            ps(3).X = pt.X - strwidth : ps(3).Y = pt.Y - CInt(wallply / 2)
            ps(4).X = pt.X : ps(4).Y = pt.Y + CInt(wallply / 2)
            ps(5).X = pt.X - strwidth : ps(5).Y = pt.Y + CInt(wallply / 2)

            ps(6).X = pt.X : ps(6).Y = pt.Y + wallply
            ps(7).X = pt.X - strwidth : ps(7).Y = pt.Y + wallply

            ps(8).X = pt.X : ps(8).Y = pt.Y
            ps(9).X = pt.X - strwidth : ps(9).Y = pt.Y
        End If

        ' Rotates the points onto the wall about pt, as in GetMps.
        Dim tempangle As Double = ComponentMath.GetLineAngle(linept2, linePt1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), tempangle, pt)
        Next
    End Sub
End Class
