' Computes the outline points for fitting a component into the corner where two wall lines meet at
' pt. It reads five dimensions for the component type from the database, halves each wall's
' thickness, and finds each wall's angle from its far endpoint to pt. It sets ZJflag from the
' order of the two far endpoints after MinPointToX. The 19 points in ps come from stepping along
' each wall direction, stepping sideways at ±90 degrees, and intersecting matching pairs of lines.
' The sideways signs flip depending on whether the corner angle is below or above 180 degrees.
Imports CadLib
Imports CadLib.ArrayListEx
Imports CadLib.geometry
Imports Func

Partial Public Class DoorClass
    Inherits BaseComponet

    '将部件布到墙内得到点集
    'fno, fid1, fid2,墙的图层号，id1,id2
    'len1，len2,沿着线的方向扩展长度
    'ps公共点集，wallAngle返回墙角，ZJflag1为正角，-1为反角
    Private Sub GetZJLPCps(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fid1 As Integer, ByVal fid2 As Integer, ByVal len1 As Double, ByVal len2 As Double, ByRef ps() As PointDouble, ByRef wallAngle As Double, ByRef ZJflag As Integer, ByVal type As Integer)
        Dim ang1 As Double
        Dim ang2 As Double

        Dim gb1 As GraphicsBlock
        Dim gb2 As GraphicsBlock
        Dim TempPointArray() As PointDouble
        Dim TempPointArray1() As PointDouble

        Dim PointInf As PointDouble
        Dim PointInf1 As PointDouble
        Dim Point1 As PointDouble
        Dim Point2 As PointDouble

        ' If the dimension row for this type cannot be read, the Sub returns at once and leaves
        ' ps, wallAngle and ZJflag as the caller passed them. The two wall-thickness checks below
        ' exit the same way.
        Dim DTPInf() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), DTPInf)
        If DTPInf Is Nothing Then
            Exit Sub
        End If

        Dim wallply1 As Integer
        Dim wallply2 As Integer
        wallply1 = GetWallPlyByFid(fno, fid1)
        wallply2 = GetWallPlyByFid(fno, fid2)

        If wallply1 = -1 Then
            Exit Sub
        End If
        If wallply2 = -1 Then
            Exit Sub
        End If

        ' "/" yields a Double, and storing it back into an Integer rounds half to even. A
        ' thickness of 240 becomes 120, but 125 becomes 62 (62.5 rounded down to even), while 115
        ' becomes 58.
        wallply1 = wallply1 / 2
        wallply2 = wallply2 / 2


        PointInf = New PointDouble
        PointInf1 = New PointDouble
        Point1 = New PointDouble
        Point2 = New PointDouble

        Dim flag1 As Boolean = False
        Dim flag2 As Boolean = False

        ' This assumes one endpoint of each wall coincides with pt. The other endpoint is the far
        ' end, and the angle is taken from it to pt. If the begin point is not pt, the begin point
        ' is treated as the far end.
        gb1 = CadObj.GetObjValue(fno, fid1)
        gb1.GetBegEndPoint(PointInf, PointInf1)
        If IsSamePoint(PointInf, pt) Then
            flag1 = True
            ang1 = GetLineAngle(PointInf1, pt)
        Else
            ang1 = GetLineAngle(PointInf, pt)
        End If

        ' Same far-end test for the second wall. flag2 records whether its begin point was the one
        ' at pt.
        gb2 = CadObj.GetObjValue(fno, fid2)
        gb2.GetBegEndPoint(Point1, Point2)
        If IsSamePoint(Point1, pt) Then
            flag2 = True
            ang2 = GetLineAngle(Point2, pt)
        Else
            ang2 = GetLineAngle(Point1, pt)
        End If

        ' Whichever branch is taken, index 0 gets the far end of wall 1 and index 1 gets the far
        ' end of wall 2.
        ReDim TempPointArray(1)
        ReDim TempPointArray1(1)

        If flag1 = True Then 'id1和壁柱相交
            If flag2 = True Then
                TempPointArray(0) = PointInf1
                TempPointArray(1) = Point2
            Else
                TempPointArray(0) = PointInf1
                TempPointArray(1) = Point1
            End If
        Else 'id2和壁柱相交
            If flag2 = True Then
                TempPointArray(0) = PointInf
                TempPointArray(1) = Point2
            Else
                TempPointArray(0) = PointInf
                TempPointArray(1) = Point1
            End If
        End If

        ' ZJflag is 1 when the point at index 0 still matches after MinPointToX has run, and -1
        ' otherwise. It only selects which dimension pattern is used below.
        TempPointArray1 = TempPointArray
        MinPointToX(TempPointArray)
        ZJflag = -1
        If IsSamePoint(TempPointArray1(0), TempPointArray(0)) Then
            ZJflag = 1
        End If

        ' Dimension row layout as used here: index 0 → H1, 1 → V1, 3 → H2, 4 → V2. Index 2 is read
        ' into DependsPanel but not used further in this method.
        Dim V1 As Integer = DTPInf(1)
        Dim H1 As Integer = DTPInf(0)
        Dim V2 As Integer = DTPInf(4)
        Dim H2 As Integer = DTPInf(3)
        Dim DependsPanel As Integer = DTPInf(2)

        ' The arms are shortened by the other wall's half-thickness before measuring the angle at
        ' pt. Only the comparison with 180 is used. At exactly 180, neither branch runs and ps is
        ' not resized or filled.
        wallAngle = GetTowLinesAngle(GetExtendPt(pt, ang1, len1 - wallply2), GetExtendPt(pt, ang2, len2 - wallply1), pt)

        ' ps(0) is the corner, and ps(1)/ps(2) lie len1 and len2 along each wall. Every later
        ' point is derived from these two points and the wall directions.
        If wallAngle < 180 Then
            ReDim ps(18)
            ps(0) = pt
            ps(1) = GetExtendPt(pt, ang1, len1)
            ps(2) = GetExtendPt(pt, ang2, len2)

            ' ps(3)/ps(4) are offset by half-thickness to one side of each wall, and ps(5) is
            ' where lines through them parallel to the walls cross. ps(6)–ps(8) repeat this on the
            ' opposite side. For a 240 wall, ps(3) sits 120 away from ps(1).
            If ZJflag = 1 Then
                ps(3) = GetExtendPt(ps(1), ang1 + 90, wallply1)
                ps(4) = GetExtendPt(ps(2), ang2 - 90, wallply2)

                ' The 1000 step only supplies a second point so that each offset line has a
                ' direction for the intersection call.
                Point1 = GetExtendPt(ps(3), ang1, 1000)
                Point2 = GetExtendPt(ps(4), ang2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), Point1, ps(4), Point2)

                ps(6) = GetExtendPt(ps(1), ang1 - 90, wallply1)
                ps(7) = GetExtendPt(ps(2), ang2 + 90, wallply2)

                Point1 = GetExtendPt(ps(6), ang1, 1000)
                Point2 = GetExtendPt(ps(7), ang2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), Point1, ps(7), Point2)

                ' With ZJflag = 1, the first step away from the inner face is V1 along each wall,
                ' with H2 sideways. ps(13) closes the corner of that step.
                ps(9) = GetExtendPt(ps(6), ang1, V1)
                ps(10) = GetExtendPt(ps(9), ang1 - 90, H2)

                ps(11) = GetExtendPt(ps(7), ang2, V1)
                ps(12) = GetExtendPt(ps(11), ang2 + 90, H2)

                Point1 = GetExtendPt(ps(10), ang1, 1000)
                Point2 = GetExtendPt(ps(12), ang2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), Point1, ps(12), Point2)

                ' The second step uses H1 along wall 1 and V2 along wall 2, each pushed V2 + H2
                ' sideways. ps(18) is the outermost corner point.
                ps(14) = GetExtendPt(ps(9), ang1, H1)
                ps(15) = GetExtendPt(ps(14), ang1 - 90, V2 + H2)

                ps(16) = GetExtendPt(ps(11), ang2, V2)
                ps(17) = GetExtendPt(ps(16), ang2 + 90, V2 + H2)

                Point1 = GetExtendPt(ps(15), ang1, 1000)
                Point2 = GetExtendPt(ps(17), ang2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), Point1, ps(17), Point2)
            Else

                ' ps(3)–ps(8) are identical to the ZJflag = 1 case; only the later steps swap
                ' which dimensions are used.
                ps(3) = GetExtendPt(ps(1), ang1 + 90, wallply1)
                ps(4) = GetExtendPt(ps(2), ang2 - 90, wallply2)

                Point1 = GetExtendPt(ps(3), ang1, 1000)
                Point2 = GetExtendPt(ps(4), ang2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), Point1, ps(4), Point2)

                ps(6) = GetExtendPt(ps(1), ang1 - 90, wallply1)
                ps(7) = GetExtendPt(ps(2), ang2 + 90, wallply2)

                Point1 = GetExtendPt(ps(6), ang1, 1000)
                Point2 = GetExtendPt(ps(7), ang2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), Point1, ps(7), Point2)

                ' With ZJflag = -1, the first step is H1 along each wall with V2 sideways, instead
                ' of V1 and H2.
                ps(9) = GetExtendPt(ps(6), ang1, H1)
                ps(10) = GetExtendPt(ps(9), ang1 - 90, V2)

                ps(11) = GetExtendPt(ps(7), ang2, H1)
                ps(12) = GetExtendPt(ps(11), ang2 + 90, V2)

                Point1 = GetExtendPt(ps(10), ang1, 1000)
                Point2 = GetExtendPt(ps(12), ang2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), Point1, ps(12), Point2)

                ' Here V1 goes along wall 1 and H2 along wall 2, both offset by V2 + H2. This
                ' mirrors the H1/V2 pairing used in the other branch.
                ps(14) = GetExtendPt(ps(9), ang1, V1)
                ps(15) = GetExtendPt(ps(14), ang1 - 90, V2 + H2)

                ps(16) = GetExtendPt(ps(11), ang2, H2)
                ps(17) = GetExtendPt(ps(16), ang2 + 90, V2 + H2)

                Point1 = GetExtendPt(ps(15), ang1, 1000)
                Point2 = GetExtendPt(ps(17), ang2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), Point1, ps(17), Point2)
            End If
        ElseIf wallAngle > 180 Then
            ReDim ps(18)
            ps(0) = pt
            ps(1) = GetExtendPt(pt, ang1, len1)
            ps(2) = GetExtendPt(pt, ang2, len2)
            If ZJflag = 1 Then
                ' ps(3)/ps(4) now use -90 and +90, the opposite sides from those used when the
                ' angle is below 180.
                ps(3) = GetExtendPt(ps(1), ang1 - 90, wallply1)
                ps(4) = GetExtendPt(ps(2), ang2 + 90, wallply2)

                Point1 = GetExtendPt(ps(3), ang1, 1000)
                Point2 = GetExtendPt(ps(4), ang2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), Point1, ps(4), Point2)

                ps(6) = GetExtendPt(ps(1), ang1 + 90, wallply1)
                ps(7) = GetExtendPt(ps(2), ang2 - 90, wallply2)

                Point1 = GetExtendPt(ps(6), ang1, 1000)
                Point2 = GetExtendPt(ps(7), ang2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), Point1, ps(7), Point2)

                ' Same V1-then-H2 pattern as the convex ZJflag = 1 case, with the sideways
                ' direction flipped.
                ps(9) = GetExtendPt(ps(6), ang1, V1)
                ps(10) = GetExtendPt(ps(9), ang1 + 90, H2)

                ps(11) = GetExtendPt(ps(7), ang2, V1)
                ps(12) = GetExtendPt(ps(11), ang2 - 90, H2)

                Point1 = GetExtendPt(ps(10), ang1, 1000)
                Point2 = GetExtendPt(ps(12), ang2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), Point1, ps(12), Point2)

                ps(14) = GetExtendPt(ps(9), ang1, H1)
                ps(15) = GetExtendPt(ps(14), ang1 + 90, V2 + H2)

                ps(16) = GetExtendPt(ps(11), ang2, V2)
                ps(17) = GetExtendPt(ps(16), ang2 - 90, V2 + H2)

                Point1 = GetExtendPt(ps(15), ang1, 1000)
                Point2 = GetExtendPt(ps(17), ang2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), Point1, ps(17), Point2)
            Else
                ps(3) = GetExtendPt(ps(1), ang1 - 90, wallply1)
                ps(4) = GetExtendPt(ps(2), ang2 + 90, wallply2)

                Point1 = GetExtendPt(ps(3), ang1, 1000)
                Point2 = GetExtendPt(ps(4), ang2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), Point1, ps(4), Point2)

                ps(6) = GetExtendPt(ps(1), ang1 + 90, wallply1)
                ps(7) = GetExtendPt(ps(2), ang2 - 90, wallply2)

                Point1 = GetExtendPt(ps(6), ang1, 1000)
                Point2 = GetExtendPt(ps(7), ang2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), Point1, ps(7), Point2)

                ' Same H1-then-V2 pattern as the convex ZJflag = -1 case, with the sideways
                ' direction flipped.
                ps(9) = GetExtendPt(ps(6), ang1, H1)
                ps(10) = GetExtendPt(ps(9), ang1 + 90, V2)

                ps(11) = GetExtendPt(ps(7), ang2, H1)
                ps(12) = GetExtendPt(ps(11), ang2 - 90, V2)

                Point1 = GetExtendPt(ps(10), ang1, 1000)
                Point2 = GetExtendPt(ps(12), ang2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), Point1, ps(12), Point2)

                ps(14) = GetExtendPt(ps(9), ang1, V1)
                ps(15) = GetExtendPt(ps(14), ang1 + 90, V2 + H2)

                ps(16) = GetExtendPt(ps(11), ang2, H2)
                ps(17) = GetExtendPt(ps(16), ang2 - 90, V2 + H2)

                ' ps(18) closes the outer step. The Sub returns with all 19 entries set whenever
                ' wallAngle is not exactly 180.
                Point1 = GetExtendPt(ps(15), ang1, 1000)
                Point2 = GetExtendPt(ps(17), ang2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), Point1, ps(17), Point2)
            End If
        End If
    End Sub

End Class
