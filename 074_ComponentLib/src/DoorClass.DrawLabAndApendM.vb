' Works out corner layout points between two wall lines and builds dimension labels, angle labels,
' and a door outline made of a line, a polyline, an arc and a caption. GetZJDPCps reads sizes from
' GetMapInfoById and wall thicknesses, then fills a 19-point array around the corner.
' GetRealLabByAngle and GetRealArcLab fill the shared LabPs and ArcLabPs arrays in real
' coordinates, and DrawLab and DrawArcLab convert those arrays in place with CadObj.RealToSrc
' before drawing on CadObj.g. The Ensur* functions choose sides, nearer end points and start
' points from angles and distances. ApendM records one door outline under a single new fid.
Imports System.Drawing
Imports CadLib
Imports Func.ComponentMath
Imports Func.DBOperationClass
Imports Func.LayParamClass

Partial Public Class DoorClass
    Inherits BaseComponet

    '--------------------------------------------------------------
    '获取接地点布点尺寸信息
    '--------------------------------------------------------------
    'Inputs:   pt――中心点信息，fno，fid1，fid2――线编号,ZJflag――转角测量标志（-1，内侧，其他外侧;type――设备类型
    'Outputs:  wallAngle――墙夹角,ps――点位信息
    '--------------------------------------------------------------
    Private Sub GetZJDPCps(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fid1 As Integer, ByVal fid2 As Integer, ByVal len1 As Double, ByVal len2 As Double, ByRef ps() As PointDouble, ByRef wallAngle As Double, ByRef ZJflag As Integer, ByVal type As Integer)
        Dim angle1 As Double, angle2 As Double
        Dim l1s(), l2s() As PointDouble
        Dim lineObj1, lineObj2 As GraphicsBlock
        Dim l1p1, l1p2, l2p1, l2p2 As PointDouble
        Dim IsSame1, IsSame2 As Boolean
        '取图层尺寸
        Dim dims(), dimValue As Integer
        ' dims starts as Nothing so that the exit below runs when GetMapInfoById supplies no sizes
        ' for this type.
        dims = Nothing
        GetMapInfoById(GetPubId(type), dims)
        If dims Is Nothing Then Exit Sub
        '偏移距离
        Dim offset1, offset2, offsetltos1, offsetltos2 As Integer
        ' A thickness of -1 from GetWallPlyByFid for either wall ends the sub with ps, wallAngle
        ' and ZJflag left unset.
        offset1 = GetWallPlyByFid(fno, fid1)
        offset2 = GetWallPlyByFid(fno, fid2)
        If offset1 = -1 Then Exit Sub
        If offset2 = -1 Then Exit Sub

        ' Assigning the Double quotient to an Integer rounds it: a thickness of 25 gives 12.5,
        ' which becomes 12, and 15 gives 7.5, which becomes 8, because VB rounds halves to even.
        offset1 = offset1 / 2 '取厚度的一半
        offset2 = offset2 / 2

        l1p1 = New PointDouble
        l1p2 = New PointDouble
        l2p1 = New PointDouble
        l2p2 = New PointDouble
        IsSame1 = False
        IsSame2 = False
        ' For each wall, when its begin point coincides with pt the angle is taken toward its end
        ' point, and otherwise toward its begin point, so pt is expected to be one end of each
        ' wall line.
        lineObj1 = CadObj.GetObjValue(fno, fid1)
        lineObj1.GetBegEndPoint(l1p1, l1p2)
        If IsSamePoint(l1p1, pt) Then
            IsSame1 = True
            angle1 = GetLineAngle(l1p2, pt)
        Else
            angle1 = GetLineAngle(l1p1, pt)
        End If
        lineObj2 = CadObj.GetObjValue(fno, fid2)
        lineObj2.GetBegEndPoint(l2p1, l2p2)
        If IsSamePoint(l2p1, pt) Then
            IsSame2 = True
            angle2 = GetLineAngle(l2p2, pt)
        Else
            angle2 = GetLineAngle(l2p1, pt)
        End If

        ' l1s holds the opposite end of wall 1 and then the opposite end of wall 2, whichever of
        ' each line's two points is not pt.
        ReDim l1s(1), l2s(1)
        If IsSame1 Then
            If IsSame2 Then
                l1s(0) = l1p2
                l1s(1) = l2p2
            Else
                l1s(0) = l1p2
                l1s(1) = l2p1
            End If
        Else
            If IsSame2 Then
                l1s(0) = l1p1
                l1s(1) = l2p2
            Else
                l1s(0) = l1p1
                l1s(1) = l2p1
            End If
        End If
        l2s = l1s
        '获取相对左上角的交点  相同为内测 不同为外侧
        MinPointToX(l1s)
        ' ZJflag stays -1 unless, after MinPointToX has run, the first entry of l2s matches the
        ' first entry of l1s.
        ZJflag = -1
        If IsSamePoint(l2s(0), l1s(0)) Then ZJflag = 1
        ' The dims array must have at least five entries: 0 is the dimension length, 1 and 3 are
        ' offsets along and across the wall, 2 and 4 are row distances.
        dimValue = dims(0)
        offsetltos1 = dims(1)
        offsetltos2 = dims(3)
        Dim LToRow1 As Integer = dims(2)
        Dim LToRow2 As Integer = dims(4)


        ' The angle at pt is measured between points on each wall that are cut back by the other
        ' wall's half thickness (len1 - offset2, len2 - offset1). A value of exactly 180 matches
        ' neither branch below, so ps(3) to ps(18) keep their default values.
        wallAngle = GetTowLinesAngle(GetExtendPt(pt, angle1, len1 - offset2), GetExtendPt(pt, angle2, len2 - offset1), pt)
        ' ps gets 19 slots, 0 to 18: pt, the two wall points at len1 and len2, then 16 derived
        ' points.
        ReDim ps(18)
        ps(0) = pt
        ps(1) = GetExtendPt(pt, angle1, len1)
        ps(2) = GetExtendPt(pt, angle2, len2)
        '=========计算内侧线============ 
        If wallAngle < 180 Then
            If ZJflag = 1 Then
                ps(3) = GetExtendPt(ps(1), angle1 + 90, offset1)
                ps(4) = GetExtendPt(ps(2), angle2 - 90, offset2)
                Dim ptouta, ptoutb As PointDouble
                ' Each ptout point lies 1000 units further along its wall direction, so every
                ' shifted line is passed to GetTowLineIntersecPt as two points.
                ptouta = GetExtendPt(ps(3), angle1, 1000)
                ptoutb = GetExtendPt(ps(4), angle2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), ptouta, ps(4), ptoutb)

                ps(6) = GetExtendPt(ps(1), angle1 - 90, offset1)
                ps(7) = GetExtendPt(ps(2), angle2 + 90, offset2)

                ptouta = GetExtendPt(ps(6), angle1, 1000)
                ptoutb = GetExtendPt(ps(7), angle2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), ptouta, ps(7), ptoutb)

                ' ps(9) steps offsetltos1 along wall 1 from the shifted point ps(6), and ps(10)
                ' then steps offsetltos2 across the wall; ps(11) and ps(12) do the same on wall 2.
                ps(9) = GetExtendPt(ps(6), angle1, offsetltos1)
                ps(10) = GetExtendPt(ps(9), angle1 - 90, offsetltos2)

                ps(11) = GetExtendPt(ps(7), angle2, offsetltos1)
                ps(12) = GetExtendPt(ps(11), angle2 + 90, offsetltos2)

                ptouta = GetExtendPt(ps(10), angle1, 1000)
                ptoutb = GetExtendPt(ps(12), angle2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), ptouta, ps(12), ptoutb)

                ' For an angle under 180 with ZJflag = 1, wall 1 is stepped by dimValue and wall 2
                ' by LToRow1. Both walls are then moved across by offsetltos2 + LToRow2 before
                ' being intersected into ps(18).
                ps(14) = GetExtendPt(ps(9), angle1, dimValue)
                ps(15) = GetExtendPt(ps(14), angle1 - 90, offsetltos2 + LToRow2)

                ps(16) = GetExtendPt(ps(11), angle2, LToRow1)
                ps(17) = GetExtendPt(ps(16), angle2 + 90, offsetltos2 + LToRow2)
                ptouta = GetExtendPt(ps(15), angle1, 1000)
                ptoutb = GetExtendPt(ps(17), angle2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), ptouta, ps(17), ptoutb)
            Else
                ps(3) = GetExtendPt(ps(1), angle1 + 90, offset1)
                ps(4) = GetExtendPt(ps(2), angle2 - 90, offset2)
                Dim ptouta, ptoutb As PointDouble
                ptouta = GetExtendPt(ps(3), angle1, 1000)
                ptoutb = GetExtendPt(ps(4), angle2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), ptouta, ps(4), ptoutb)

                ps(6) = GetExtendPt(ps(1), angle1 - 90, offset1)
                ps(7) = GetExtendPt(ps(2), angle2 + 90, offset2)

                ptouta = GetExtendPt(ps(6), angle1, 1000)
                ptoutb = GetExtendPt(ps(7), angle2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), ptouta, ps(7), ptoutb)

                ps(9) = GetExtendPt(ps(6), angle1, offsetltos1)
                ps(10) = GetExtendPt(ps(9), angle1 - 90, offsetltos2)

                ps(11) = GetExtendPt(ps(7), angle2, offsetltos1)
                ps(12) = GetExtendPt(ps(11), angle2 + 90, offsetltos2)

                ptouta = GetExtendPt(ps(10), angle1, 1000)
                ptoutb = GetExtendPt(ps(12), angle2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), ptouta, ps(12), ptoutb)

                ' With ZJflag = -1 the assignment is swapped: wall 1 takes LToRow1 and wall 2
                ' takes dimValue.
                ps(14) = GetExtendPt(ps(9), angle1, LToRow1)
                ps(15) = GetExtendPt(ps(14), angle1 - 90, offsetltos2 + LToRow2)

                ps(16) = GetExtendPt(ps(11), angle2, dimValue)
                ps(17) = GetExtendPt(ps(16), angle2 + 90, offsetltos2 + LToRow2)
                ptouta = GetExtendPt(ps(15), angle1, 1000)
                ptoutb = GetExtendPt(ps(17), angle2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), ptouta, ps(17), ptoutb)
            End If

        ElseIf wallAngle > 180 Then
            ' For an angle over 180, every ±90 turn is reversed compared with the branch above, so
            ' ps(3) and ps(6) trade sides.
            If ZJflag = 1 Then
                ps(3) = GetExtendPt(ps(1), angle1 - 90, offset1)
                ps(4) = GetExtendPt(ps(2), angle2 + 90, offset2)
                Dim ptouta, ptoutb As PointDouble
                ptouta = GetExtendPt(ps(3), angle1, 1000)
                ptoutb = GetExtendPt(ps(4), angle2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), ptouta, ps(4), ptoutb)

                ps(6) = GetExtendPt(ps(1), angle1 + 90, offset1)
                ps(7) = GetExtendPt(ps(2), angle2 - 90, offset2)

                ptouta = GetExtendPt(ps(6), angle1, 1000)
                ptoutb = GetExtendPt(ps(7), angle2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), ptouta, ps(7), ptoutb)

                ps(9) = GetExtendPt(ps(6), angle1, offsetltos1)
                ps(10) = GetExtendPt(ps(9), angle1 + 90, offsetltos2)

                ps(11) = GetExtendPt(ps(7), angle2, offsetltos1)
                ps(12) = GetExtendPt(ps(11), angle2 - 90, offsetltos2)

                ptouta = GetExtendPt(ps(10), angle1, 1000)
                ptoutb = GetExtendPt(ps(12), angle2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), ptouta, ps(12), ptoutb)

                ' For the reflex case with ZJflag = 1, wall 1 takes LToRow1 and wall 2 takes
                ' dimValue, the opposite of the under-180 case with the same flag.
                ps(14) = GetExtendPt(ps(9), angle1, LToRow1)
                ps(15) = GetExtendPt(ps(14), angle1 + 90, offsetltos2 + LToRow2)

                ps(16) = GetExtendPt(ps(11), angle2, dimValue)
                ps(17) = GetExtendPt(ps(16), angle2 - 90, offsetltos2 + LToRow2)
                ptouta = GetExtendPt(ps(15), angle1, 1000)
                ptoutb = GetExtendPt(ps(17), angle2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), ptouta, ps(17), ptoutb)
            Else
                ps(3) = GetExtendPt(ps(1), angle1 - 90, offset1)
                ps(4) = GetExtendPt(ps(2), angle2 + 90, offset2)
                Dim ptouta, ptoutb As PointDouble
                ptouta = GetExtendPt(ps(3), angle1, 1000)
                ptoutb = GetExtendPt(ps(4), angle2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), ptouta, ps(4), ptoutb)

                ps(6) = GetExtendPt(ps(1), angle1 + 90, offset1)
                ps(7) = GetExtendPt(ps(2), angle2 - 90, offset2)

                ptouta = GetExtendPt(ps(6), angle1, 1000)
                ptoutb = GetExtendPt(ps(7), angle2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), ptouta, ps(7), ptoutb)

                ps(9) = GetExtendPt(ps(6), angle1, offsetltos1)
                ps(10) = GetExtendPt(ps(9), angle1 + 90, offsetltos2)

                ps(11) = GetExtendPt(ps(7), angle2, offsetltos1)
                ps(12) = GetExtendPt(ps(11), angle2 - 90, offsetltos2)

                ptouta = GetExtendPt(ps(10), angle1, 1000)
                ptoutb = GetExtendPt(ps(12), angle2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), ptouta, ps(12), ptoutb)

                ' For the reflex case with ZJflag = -1, wall 1 takes dimValue and wall 2 takes
                ' LToRow1.
                ps(14) = GetExtendPt(ps(9), angle1, dimValue)
                ps(15) = GetExtendPt(ps(14), angle1 + 90, offsetltos2 + LToRow2)

                ps(16) = GetExtendPt(ps(11), angle2, LToRow1)
                ps(17) = GetExtendPt(ps(16), angle2 - 90, offsetltos2 + LToRow2)

                ptouta = GetExtendPt(ps(15), angle1, 1000)
                ptoutb = GetExtendPt(ps(17), angle2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), ptouta, ps(17), ptoutb)
            End If
        End If
    End Sub
    '--------------------------------------------------------------
    '给标注赋值根据角度在标注的两个端点位置
    '--------------------------------------------------------------
    '//////////////////////////////////////////////////////////////////////////////////////////////
    Public Sub GetRealLabByAngle(ByVal LineOutPt As PointDouble, ByVal pt As PointDouble, ByVal EndAxes As PointDouble)
        ' Slots 0 to 2 start at pt and slots 3 to 5 at EndAxes. DrawLab draws 0–1 and 3–4 as the
        ' extension lines and 2–5 as the measured line.
        LabPs(0) = pt
        LabPs(1) = pt
        LabPs(2) = pt
        LabPs(3) = EndAxes
        LabPs(4) = EndAxes
        LabPs(5) = EndAxes

        ' The 2–5 pair, whose length DrawLab prints, is passed with 300, and the 1–4 pair with
        ' 450, both using LineOutPt.
        GetLinePoint(LabPs(2), LabPs(5), 300, LineOutPt)
        GetLinePoint(LabPs(1), LabPs(4), 450, LineOutPt)
    End Sub
    '--------------------------------------------------------------
    '给标注赋值根据角度在圆弧的另一侧
    '--------------------------------------------------------------
    Public Sub GetRealArcLab(ByVal pt As PointDouble, ByVal EndAxes As PointDouble, ByVal arc As ArcShape, ByVal Flag As Integer)
        Dim Angle As Double
        ' The radial angle is taken between EndAxes and the arc origin; the same kind of angle is
        ' recomputed for pt further down.
        Angle = GetLineAngle(EndAxes, arc.OriginPt)

        ArcLabPs(0) = arc.OriginPt

        ' Flag = 1 matches EnsurDirection(arc, outPt) for a point beyond the radius. In that case
        ' the line ends ArcLabPs(1)/(2) are placed at 500 and the arc points ArcLabPs(3)/(4) at
        ' 300. Any other flag uses -300 for the line ends and -500 for the arc points.
        If Flag = 1 Then

            ArcLabPs(1) = GetExtendPt(EndAxes, Angle, 500)
            ArcLabPs(3) = GetExtendPt(EndAxes, Angle, 300)
            Angle = GetLineAngle(pt, arc.OriginPt)

            ArcLabPs(2) = GetExtendPt(pt, Angle, 500)
            ArcLabPs(4) = GetExtendPt(pt, Angle, 300)
        Else

            ArcLabPs(1) = GetExtendPt(EndAxes, Angle, -300)
            ArcLabPs(3) = GetExtendPt(EndAxes, Angle, -500)
            Angle = GetLineAngle(pt, arc.OriginPt)

            ArcLabPs(2) = GetExtendPt(pt, Angle, -300)
            ArcLabPs(4) = GetExtendPt(pt, Angle, -500)
        End If

    End Sub
    '--------------------------------------------------------------
    '把区域的角度根据区域边线和区域外线的位置改变
    '--------------------------------------------------------------
    'Inputs:   linePt1,linePt2区域的边线两个端点; lineOut 区域的外线上的点
    'Returns:  返回区域的角度
    '--------------------------------------------------------------
    Public Function EnsurEddyAngle(ByVal linePt1 As PointDouble, ByVal linePt2 As PointDouble, ByVal lineOut As PointDouble) As Double
        Dim angle1, angle2, lineOutAngle As Double
        Dim eddyPt As PointDouble
        ' angle1 and angle2 are the two opposite directions of the same edge. Example: angle1 = 30
        ' and angle2 = 210. An outer angle of 250 exceeds both and returns 210, 100 returns 30,
        ' and 10 returns 210.
        angle1 = GetLineAngle(linePt1, linePt2)
        angle2 = GetLineAngle(linePt2, linePt1)
        ' The midpoint is rounded to whole units with CInt before the outer point's angle is
        ' measured from it.
        eddyPt = New PointDouble(CInt((linePt1.X + linePt2.X) / 2), CInt((linePt1.Y + linePt2.Y) / 2))
        lineOutAngle = GetLineAngle(lineOut, eddyPt)
        If lineOutAngle > angle1 And lineOutAngle > angle2 Then
            If angle1 > angle2 Then
                Return angle1
            Else
                Return angle2
            End If
        ElseIf angle1 < lineOutAngle Then
            Return angle1
        Else
            Return angle2
        End If
    End Function
    '--------------------------------------------------------------
    '确定把区域外线的点在边线的哪个方向
    '--------------------------------------------------------------
    Public Function EnsurDirection(ByVal linePt1 As PointDouble, ByVal linePt2 As PointDouble, ByVal lineOut As PointDouble) As Integer
        Dim angle1, angle2, lineOutAngle As Double
        ' The result depends on whether lineOutAngle lies strictly between the two edge
        ' directions. With angle1 = 200 and angle2 = 20, an angle of 90 gives 1 and 300 gives -1.
        ' Swapping the edge ends to give 20 and 200 still gives 1 for 300 and -1 for 90. A value
        ' equal to a bound counts as outside.
        angle1 = GetLineAngle(linePt1, linePt2)
        angle2 = GetLineAngle(linePt2, linePt1)
        lineOutAngle = GetLineAngle(lineOut, linePt1)
        If angle2 < angle1 Then
            If lineOutAngle > angle2 And lineOutAngle < angle1 Then '角度
                Return 1
            Else
                Return -1
            End If
        Else
            If lineOutAngle > angle1 And lineOutAngle < angle2 Then
                Return -1
            Else
                Return 1
            End If
        End If
    End Function
    '--------------------------------------------------------------
    '确定把区域外线的点在边线的哪个方向
    '--------------------------------------------------------------
    Public Function EnsurDirection(ByVal arc As ArcShape, ByVal outPt As PointDouble) As Integer
        ' A point exactly on the radius counts as inside and gives -1.
        If CalcDistance(outPt, arc.OriginPt) > arc.Radius Then
            Return 1
        Else
            Return -1
        End If
    End Function
    '--------------------------------------------------------------
    '确定给标注赋值根据角度标注的靠近的端口点
    '--------------------------------------------------------------
    Public Sub EnsurLabEndAxes(ByVal InputPt As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByRef EndAxes As PointDouble)
        ' Equal X means a vertical edge compared by Y. Every other edge is compared by X, even a
        ' sloped one.
        If pt1.X = pt2.X Then '平行于Y轴
            ' At or below the midpoint, the endpoint with the smaller coordinate is chosen; above
            ' it, the larger one. Example: pt1 = (0,0), pt2 = (0,100) and InputPt.Y = 40 give pt1.
            If InputPt.Y <= (pt1.Y + pt2.Y) / 2 Then
                If pt1.Y < pt2.Y Then
                    EndAxes = pt1
                Else
                    EndAxes = pt2
                End If
            Else
                If pt1.Y > pt2.Y Then
                    EndAxes = pt1
                Else
                    EndAxes = pt2
                End If
            End If
        Else '平行于X轴
            If InputPt.X <= (pt1.X + pt2.X) / 2 Then
                If pt1.X < pt2.X Then
                    EndAxes = pt1
                Else
                    EndAxes = pt2
                End If
            Else
                If pt1.X > pt2.X Then
                    EndAxes = pt1
                Else
                    EndAxes = pt2
                End If
            End If
        End If
    End Sub
    '--------------------------------------------------------------
    '确定给标注赋值根据角度标注的靠近的端口点
    '--------------------------------------------------------------
    Public Sub EnsurLabEndAxes(ByVal InputPt As PointDouble, ByVal arc As ArcShape, ByRef EndAxes As PointDouble)
        Dim lineangle As Double, angle As Double
        Dim arcPs(1) As PointDouble
        ' arcPs receives the arc's two end points from the origin, radius, start angle and end
        ' angle.
        GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, arcPs)
        lineangle = GetTowLinesAngle(arcPs(0), InputPt, arc.OriginPt)
        angle = GetTowLinesAngle(arcPs(0), arcPs(1), arc.OriginPt)
        ' The nearer end is chosen by half the arc's sweep. Example: a 90° arc and an input 60°
        ' from arcPs(0) give arcPs(1); an input at exactly 45° gives arcPs(0).
        If lineangle > angle / 2 Then
            EndAxes = arcPs(1)
        Else
            EndAxes = arcPs(0)
        End If
    End Sub
    Public Function MixPointToPoint(ByVal Input As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble) As PointDouble

        ' When the distances are equal, pt2 is returned.
        If CalcDistance(Input, pt1) < CalcDistance(Input, pt2) Then
            Return pt1
        Else
            Return pt2
        End If
    End Function
    '--------------------------------------------------------------
    '获取起弧点
    '--------------------------------------------------------------
    Public Function EnsurCritical(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble) As PointDouble
        ' pt is replaced by the result of MathClass.NormalLineInterSect, and the distances below
        ' are measured from that point.
        pt = MathClass.NormalLineInterSect(pt.X, pt.Y, linept1.X, linept1.Y, linept2.X, linept2.Y)
        Dim dis1, dis2 As Double
        dis1 = CalcDistance(pt, linept1)
        dis2 = CalcDistance(pt, linept2)
        ' dis1 + dis2 matches the segment length within 0.1 only when the point lies between the
        ' two ends. Example: ends (0,0) and (100,0) with a point at (150,0) give 150 + 50, which
        ' is not 100, so the nearer end linept2 is returned.
        If (System.Math.Abs(dis1 + dis2 - CalcDistance(linept1, linept2)) > 0.1) Then
            If (dis1 > dis2) Then
                Return linept2
            Else
                Return linept1
            End If
        Else
            Return NormalLineInterSect(pt, linept1, linept2)
        End If
    End Function
    '--------------------------------------------------------------
    '获取起弧点
    '--------------------------------------------------------------
    'Inputs:   pt――鼠标点击点,arcPt――圆弧点
    '--------------------------------------------------------------
    Public Function EnsurCritical(ByVal pt As PointDouble, ByVal Arc As ArcShape) As PointDouble
        Dim Ps() As PointDouble
        Dim arcPs(1) As PointDouble
        Dim lineangle1, lineangle2, arcangle As Double
        Dim startPt As PointDouble
        startPt = New PointDouble
        Ps = Nothing
        '求出法线与弧的交点
        GetArcLineIntersectPt(pt, Arc.OriginPt, Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, Ps)
        '求弧长端点 判断两个交点与端点距离
        GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, arcPs)
        ' Each intersection's angle is measured from the arc's first end, arcPs(0), and is within
        ' the arc when it is below the sweep EndAngle - StartAngle.
        lineangle1 = GetTowLinesAngle(arcPs(0), Ps(0), Arc.OriginPt)
        lineangle2 = GetTowLinesAngle(arcPs(0), Ps(1), Arc.OriginPt)
        arcangle = Arc.EndAngle - Arc.StartAngle
        If lineangle1 < arcangle And lineangle2 < arcangle Then
            '在弧上 两端里那个点近用哪个
            Dim dis1, dis2 As Integer
            ' The distances are stored as Integers, so they are rounded. For example, 10.4 and
            ' 10.2 both become 10, and the tie returns Ps(0).
            dis1 = CalcDistance(Ps(0), pt)
            dis2 = CalcDistance(Ps(1), pt)
            If dis1 > dis2 Then
                Return Ps(1)
            Else
                Return Ps(0)
            End If
        ElseIf lineangle1 < arcangle Then
            Return Ps(0)
        ElseIf lineangle2 < arcangle Then
            Return Ps(1)
        Else '不在弧上   点的角度在那个边就用哪个
            Dim angle As Double
            ' When neither intersection lies on the arc, a click direction beyond EndAngle picks
            ' the end arcPs(1), and anything else picks arcPs(0).
            angle = MathClass.GetLineAngle(pt, Arc.OriginPt)
            If angle > Arc.EndAngle Then
                Return arcPs(1)
            Else
                Return arcPs(0)
            End If
        End If

    End Function
    Public Sub DrawLab()
        Dim i As Integer
        ' The length is taken in real coordinates before the conversion below, so the printed text
        ' shows the real distance and not screen pixels.
        length = CalcDistance(LabPs(2), LabPs(5))
        For i = 0 To LabPs.Length - 1
            ' LabPs is overwritten in place with screen coordinates, so GetRealLabByAngle has to
            ' fill it again before the next DrawLab call.
            LabPs(i) = CadObj.RealToSrc(LabPs(i))
        Next
        CadObj.g.DrawLine(Pens.White, PointDblToPoint(LabPs(0)), PointDblToPoint(LabPs(1)))
        CadObj.g.DrawLine(Pens.White, PointDblToPoint(LabPs(3)), PointDblToPoint(LabPs(4)))
        CadObj.g.DrawLine(Pens.White, PointDblToPoint(LabPs(2)), PointDblToPoint(LabPs(5)))
        Dim drawFont As Font = New Drawing.Font("arial", 15)
        Dim pt As PointDouble
        pt.X = (LabPs(2).X + LabPs(5).X) / 2.0
        pt.Y = (LabPs(2).Y + LabPs(5).Y) / 2.0
        CadObj.g.DrawString(length, drawFont, Brushes.White, PointDblToPoint(pt))
        drawFont.Dispose()
    End Sub
    Public Sub DrawArcLab()
        Dim i As Integer
        Dim arc As ArcShape
        For i = 0 To ArcLabPs.Length - 1
            ' ArcLabPs is converted in place like LabPs, so GetRealArcLab must run again before
            ' each call.
            ArcLabPs(i) = CadObj.RealToSrc(ArcLabPs(i))
        Next
        ' The arc's radius comes from ArcLabPs(0) to ArcLabPs(3), and its span from the angle
        ' between ArcLabPs(3) and ArcLabPs(4).
        GetArcInfoByPt(ArcLabPs(0), ArcLabPs(3), ArcLabPs(4), arc)

        ' A zero radius skips drawing, but ArcLabPs has already been converted to screen
        ' coordinates.
        If arc.Radius = 0 Then Exit Sub
        CadObj.g.DrawLine(Pens.Red, PointDblToPoint(ArcLabPs(0)), PointDblToPoint(ArcLabPs(1)))
        CadObj.g.DrawLine(Pens.Red, PointDblToPoint(ArcLabPs(0)), PointDblToPoint(ArcLabPs(2)))

        ' DrawArc takes the bounding square of the circle, the start angle and the sweep, in
        ' degrees.
        CadObj.g.DrawArc(Pens.Red, CSng(arc.OriginPt.X - arc.Radius), CSng(arc.OriginPt.Y - arc.Radius), CSng(arc.Radius * 2), CSng(arc.Radius * 2), CSng(arc.StartAngle), CSng(arc.EndAngle - arc.StartAngle))
        Dim drawFont As Font = New Drawing.Font("arial", 10)
        Dim pt As PointDouble
        ' The label sits on the arc at the middle angle. Example: start 30 and end 120 put it at
        ' 75°, and the text shown is the sweep, 90.
        pt.X = arc.OriginPt.X + System.Math.Cos((arc.StartAngle + arc.EndAngle) / 2 / 180 * Math.PI) * arc.Radius
        pt.Y = arc.OriginPt.Y + System.Math.Sin((arc.StartAngle + arc.EndAngle) / 2 / 180 * Math.PI) * arc.Radius
        CadObj.g.DrawString(arc.EndAngle - arc.StartAngle, drawFont, Brushes.Blue, PointDblToPoint(pt))
        drawFont.Dispose()
    End Sub
    '--------------------------------------------------------------
    '获取圆弧信息从三个点
    '--------------------------------------------------------------
    Public Sub GetArcInfoByPt(ByVal Orig As PointDouble, ByVal StartPt As PointDouble, ByVal EndPt As PointDouble, ByRef Arc As ArcShape)
        Arc.OriginPt = Orig
        ' Only StartPt sets the radius; the distance from EndPt to the origin is ignored.
        Arc.Radius = CalcDistance(Orig, StartPt)
        Dim angle As Double
        angle = GetTowLinesAngle(StartPt, EndPt, Orig)
        ' The stored sweep never exceeds 180°. An angle of 270 starts from EndPt's direction and
        ' ends 90° later.
        If angle > 180 Then
            Arc.StartAngle = GetLineAngle(EndPt, Orig)
            Arc.EndAngle = Arc.StartAngle + 360 - angle

        Else
            Arc.StartAngle = GetLineAngle(StartPt, Orig)
            Arc.EndAngle = Arc.StartAngle + angle
        End If
    End Sub
    Public Sub ApendM(ByVal type As Integer, ByVal ps() As PointDouble)
        Dim distance As Integer '距离
        Dim angle1, angle2 As Double
        ' The distance is stored as an Integer, so the arc radius is the rounded distance from
        ' ps(0) to ps(1).
        distance = CalcDistance(ps(0), ps(1))
        angle1 = GetLineAngle(ps(2), ps(0))
        angle2 = GetLineAngle(ps(1), ps(0))
        Dim iniAngle As Double = 0
        ' The arc starts at the smaller of the two wall directions when they differ by less than
        ' 93°, and otherwise at the larger one. Example: 100 and 10 give 10, so the arc runs
        ' 10→100. 10 and 280 give 280, so it runs 280→370.
        If angle1 > angle2 Then
            If angle1 - angle2 < 93 Then
                iniAngle = angle2
            Else
                iniAngle = angle1
            End If
        Else
            If angle2 - angle1 < 93 Then
                iniAngle = angle1
            Else
                iniAngle = angle2
            End If
        End If

        Dim arc(0) As ArcBlock
        Dim polyLine(0) As PolyLineBlock
        ' The arc always sweeps 90° around ps(0). The polyline runs ps(1)→ps(0)→ps(2).
        arc(0) = ArcObj(ps(0), distance, iniAngle, iniAngle + 90)
        Dim polys(2) As PointDouble
        polys(0) = ps(1)
        polys(1) = ps(0)
        polys(2) = ps(2)
        polyLine(0) = LineObj(polys)

        '设置图层
        Dim layerNo, pencod As Integer
        layerNo = ApendLayParam()
        Dim compData As GraphyRec = New GraphyRec
        ' A single GraphyRec with a new fid from ProjFid.NextVal is shared by the line, the union
        ' and the caption added below, so all three are recorded under that one fid and layer.
        compData.fid = ProjFid.NextVal()
        compData.type = type
        compData.caption = GetNameByType(type)
        compData.status = layerNo
        pencod = GetLayPenCode(type)

        ' The line is added from ps(0) to ps(1), the polyline and arc are added together as one
        ' union, and the type name from GetNameByType goes midway between ps(1) and ps(2); ps must
        ' therefore hold at least three points.
        AddLine(RealMCNO, compData, ps(0), ps(1), pencod)
        AddUnion(RealMCNO1, compData, CadObj, polyLine, arc, pencod, 0)
        Dim Pt As PointDouble
        Pt.X = (ps(2).X + ps(1).X) / 2
        Pt.Y = (ps(2).Y + ps(1).Y) / 2
        AddFont(RealMFCNO, compData, CadObj, Pt, Pt, pencod)
    End Sub
End Class
