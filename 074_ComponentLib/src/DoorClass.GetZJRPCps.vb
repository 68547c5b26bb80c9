' Builds a set of 19 outline points for a corner where two wall lines meet at a shared point, for
' DoorClass. GetZJRPCps loads five integer dimensions for the given type and reads half the
' thickness of each wall. It then finds each wall's direction away from the corner and measures
' the angle between the walls. Depending on whether that angle is below or above 180 and on a flag
' derived from the walls' far endpoints, it offsets lines parallel to the walls and intersects
' them. The points, the angle and the flag all go back through ByRef parameters.
Imports CadLib
Imports CadLib.CADCommonLib
Imports CadLib.CADDataStruct
Imports CadLib.Draw
Imports Func.ComponentMath
Imports Func.DBOperationClass
Imports Func.Setting
Imports Func.CADCommonLib

Partial Public Class DoorClass
    Inherits BaseComponet


    ''' <summary>
    '''     获取转角阳台的相关参数
    ''' </summary>
    Private Sub GetZJRPCps(pt As PointDouble, fno As Integer, fid1 As Integer, fid2 As Integer, len1 As Double,
                           len2 As Double, ByRef ps() As PointDouble, ByRef wallAngle As Double, ByRef ZJflag As Integer,
                           ByVal type As Integer)
        ' allNum receives the dimension set for this type; if no set is found, the method ends
        ' with ps, wallAngle and ZJflag untouched. Indices 0 to 4 are read below, so the set needs
        ' at least five entries.
        Dim allNum As Integer() = Nothing
        GetMapInfoById(GetPubId(type), allNum)
        If allNum Is Nothing Then Exit Sub

        Dim b1 = GetWallPlyByFid(fno, fid1)
        Dim b2 = GetWallPlyByFid(fno, fid2)
        ' A result of -1 for either wall is treated as failure and also leaves the outputs
        ' unchanged. Each thickness is halved so that every sideways offset below covers half the
        ' wall, e.g. 200 becomes 100.
        If b1 = -1 Then Exit Sub
        If b2 = -1 Then Exit Sub
        b1 = b1 / 2
        b2 = b2 / 2

        Dim p1, p2, p3, p4 As New PointDouble

        Dim l1isp1 As Boolean = False
        Dim l2isp3 As Boolean = False
        Dim l1 = CadObj.GetObjValue(fno, fid1)
        l1.GetBegEndPoint(p1, p2)
        Dim angle1 As Double
        ' The endpoint that is not at pt is the far one, and angle1 comes from it and pt. angle1
        ' is then used as the direction for stepping away from pt along this wall.
        If IsSamePoint(p1, pt) Then
            l1isp1 = True
            angle1 = GetLineAngle(p2, pt)
        Else
            angle1 = GetLineAngle(p1, pt)
        End If
        Dim l2 = CadObj.GetObjValue(fno, fid2)
        l2.GetBegEndPoint(p3, p4)
        Dim angle2 As Double
        ' Same test for the second wall; l1isp1 and l2isp3 record which endpoint touched pt so the
        ' far endpoints can be collected next.
        If IsSamePoint(p3, pt) Then
            l2isp3 = True
            angle2 = GetLineAngle(p4, pt)
        Else
            angle2 = GetLineAngle(p3, pt)
        End If

        Dim ps0(1), ps1(1) As PointDouble
        ' Across all four endpoint combinations, ps0 ends up with wall 1's far endpoint in slot 0
        ' and wall 2's in slot 1.
        If l1isp1 Then
            If l2isp3 Then
                ps0(0) = p2
                ps0(1) = p4
            Else
                ps0(0) = p2
                ps0(1) = p3
            End If
        Else
            If l2isp3 Then
                ps0(0) = p1
                ps0(1) = p4
            Else
                ps0(0) = p1
                ps0(1) = p3
            End If
        End If

        ps1 = ps0
        MinPointToX(ps0)

        ' ZJflag stays -1 unless the first point of ps1 matches the first point of ps0 after
        ' MinPointToX. The flag later decides which wall is stepped by xin_nei and which by
        ' xin_xin.
        ZJflag = -1
        If IsSamePoint(ps1(0), ps0(0)) Then ZJflag = 1

        ' allNum is read out of index order: 0 is xin_nei, 1 ylen, 2 xin_xin, 3 xin_ylen, 4
        ' hwz_LTB.
        Dim ylen As Integer = allNum(1)
        Dim xin_xin As Integer = allNum(2)
        Dim hwz_LTB As Integer = allNum(4)
        Dim xin_ylen As Integer = allNum(3)
        Dim xin_nei As Integer = allNum(0)

        ' Each test point is pulled back by the other wall's half thickness, e.g. len1 1500 with
        ' b2 100 gives a point 1400 along wall 1. The angle at pt between the two test points
        ' picks the branch below.
        wallAngle = GetTowLinesAngle(GetExtendPt(pt, angle1, len1 - b2),
                                          GetExtendPt(pt, angle2, len2 - b1), pt)


        ' Slots 0 to 2 are always set. Slots 3 to 18 are filled only when wallAngle is not exactly
        ' 180; otherwise they keep their default value.
        ReDim ps(18)
        ps(0) = pt
        ps(1) = GetExtendPt(pt, angle1, len1)
        ps(2) = GetExtendPt(pt, angle2, len2)
        If wallAngle < 180.0 Then
            If ZJflag = 1 Then
                ' ps(3) and ps(4) sit half a wall to one side of each wall's end point. Lines from
                ' them, running 1000 units along each wall, are intersected to give ps(5). ps(6)
                ' to ps(8) repeat this on the opposite side.
                ps(3) = GetExtendPt(ps(1), angle1 + 90, b1)
                ps(4) = GetExtendPt(ps(2), angle2 - 90, b2)
                Dim tmp1 = GetExtendPt(ps(3), angle1, 1000)
                Dim tmp2 = GetExtendPt(ps(4), angle2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), tmp1, ps(4), tmp2) '窗左棱


                ps(6) = GetExtendPt(ps(1), angle1 - 90, b1)
                ps(7) = GetExtendPt(ps(2), angle2 + 90, b2)
                tmp1 = GetExtendPt(ps(6), angle1, 1000)
                tmp2 = GetExtendPt(ps(7), angle2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), tmp1, ps(7), tmp2) '窗外棱


                ' ps(9) and ps(11) step ylen along each wall from ps(6) and ps(7). ps(10) and
                ' ps(12) then shift xin_ylen further to that side, and their parallel lines meet
                ' at ps(13).
                ps(9) = GetExtendPt(ps(6), angle1, ylen)
                ps(10) = GetExtendPt(ps(9), angle1 - 90, xin_ylen)
                ps(11) = GetExtendPt(ps(7), angle2, ylen)
                ps(12) = GetExtendPt(ps(11), angle2 + 90, xin_ylen)
                tmp1 = GetExtendPt(ps(10), angle1, 1000)
                tmp2 = GetExtendPt(ps(12), angle2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), tmp1, ps(12), tmp2) '窗内棱

                '==================
                ps(14) = GetExtendPt(ps(9), angle1, xin_nei)
                ' The beam lines are offset hwz_LTB + xin_ylen from the lines through ps(9) and
                ' ps(11), e.g. 120 + 50 = 170. They therefore lie hwz_LTB beyond the lines through
                ' ps(10) and ps(12).
                ps(15) = GetExtendPt(ps(14), angle1 - 90, hwz_LTB + xin_ylen)

                ' With ZJflag = 1 and an angle below 180, wall 1 is stepped by xin_nei and wall 2
                ' by xin_xin.
                ps(16) = GetExtendPt(ps(11), angle2, xin_xin)
                ps(17) = GetExtendPt(ps(16), angle2 + 90, hwz_LTB + xin_ylen)

                tmp1 = GetExtendPt(ps(15), angle1, 1000)
                tmp2 = GetExtendPt(ps(17), angle2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), tmp1, ps(17), tmp2) '梁内棱
            Else
                ' Matches the branch above point for point through ps(13); only the steps for
                ' ps(14) and ps(16) differ.
                ps(3) = GetExtendPt(ps(1), angle1 + 90, b1)
                ps(4) = GetExtendPt(ps(2), angle2 - 90, b2)
                Dim tmp1 = GetExtendPt(ps(3), angle1, 1000)
                Dim tmp2 = GetExtendPt(ps(4), angle2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), tmp1, ps(4), tmp2)

                ps(6) = GetExtendPt(ps(1), angle1 - 90, b1)
                ps(7) = GetExtendPt(ps(2), angle2 + 90, b2)
                tmp1 = GetExtendPt(ps(6), angle1, 1000)
                tmp2 = GetExtendPt(ps(7), angle2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), tmp1, ps(7), tmp2)

                ps(9) = GetExtendPt(ps(6), angle1, ylen)
                ps(10) = GetExtendPt(ps(9), angle1 - 90, xin_ylen)
                ps(11) = GetExtendPt(ps(7), angle2, ylen)
                ps(12) = GetExtendPt(ps(11), angle2 + 90, xin_ylen)
                tmp1 = GetExtendPt(ps(10), angle1, 1000)
                tmp2 = GetExtendPt(ps(12), angle2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), tmp1, ps(12), tmp2) '内棱

                ' Here wall 1 takes xin_xin and wall 2 takes xin_nei, the reverse of the ZJflag =
                ' 1 case.
                ps(14) = GetExtendPt(ps(9), angle1, xin_xin)
                ps(15) = GetExtendPt(ps(14), angle1 - 90, hwz_LTB + xin_ylen)

                ps(16) = GetExtendPt(ps(11), angle2, xin_nei)
                ps(17) = GetExtendPt(ps(16), angle2 + 90, hwz_LTB + xin_ylen)

                tmp1 = GetExtendPt(ps(15), angle1, 1000)
                tmp2 = GetExtendPt(ps(17), angle2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), tmp1, ps(17), tmp2) '梁内棱
            End If

        ElseIf wallAngle > 180.0 Then
            If ZJflag = 1 Then
                ' For an angle above 180, every +90 and -90 offset is swapped relative to the
                ' branch below 180, while the step lengths stay the same.
                ps(3) = GetExtendPt(ps(1), angle1 - 90, b1)
                ps(4) = GetExtendPt(ps(2), angle2 + 90, b2)
                Dim tmp1 = GetExtendPt(ps(3), angle1, 1000)
                Dim tmp2 = GetExtendPt(ps(4), angle2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), tmp1, ps(4), tmp2) '窗左棱

                ps(6) = GetExtendPt(ps(1), angle1 + 90, b1)
                ps(7) = GetExtendPt(ps(2), angle2 - 90, b2)
                tmp1 = GetExtendPt(ps(6), angle1, 1000)
                tmp2 = GetExtendPt(ps(7), angle2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), tmp1, ps(7), tmp2) '窗外棱

                ps(9) = GetExtendPt(ps(6), angle1, ylen)
                ps(10) = GetExtendPt(ps(9), angle1 + 90, xin_ylen)
                ps(11) = GetExtendPt(ps(7), angle2, ylen)
                ps(12) = GetExtendPt(ps(11), angle2 - 90, xin_ylen)
                tmp1 = GetExtendPt(ps(10), angle1, 1000)
                tmp2 = GetExtendPt(ps(12), angle2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), tmp1, ps(12), tmp2) '窗内棱

                ' With ZJflag = 1 and an angle above 180, wall 1 takes xin_xin and wall 2 takes
                ' xin_nei. The pairing therefore depends on both the flag and the angle branch.
                ps(14) = GetExtendPt(ps(9), angle1, xin_xin)
                ps(15) = GetExtendPt(ps(14), angle1 + 90, hwz_LTB + xin_ylen)
                ps(16) = GetExtendPt(ps(11), angle2, xin_nei)
                ps(17) = GetExtendPt(ps(16), angle2 - 90, hwz_LTB + xin_ylen)
                tmp1 = GetExtendPt(ps(15), angle1, 1000)
                tmp2 = GetExtendPt(ps(17), angle2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), tmp1, ps(17), tmp2) '梁内棱
            Else
                ps(3) = GetExtendPt(ps(1), angle1 - 90, b1)
                ps(4) = GetExtendPt(ps(2), angle2 + 90, b2)
                Dim tmp1 = GetExtendPt(ps(3), angle1, 1000)
                Dim tmp2 = GetExtendPt(ps(4), angle2, 1000)
                ps(5) = GetTowLineIntersecPt(ps(3), tmp1, ps(4), tmp2)

                ps(6) = GetExtendPt(ps(1), angle1 + 90, b1)
                ps(7) = GetExtendPt(ps(2), angle2 - 90, b2)
                tmp1 = GetExtendPt(ps(6), angle1, 1000)
                tmp2 = GetExtendPt(ps(7), angle2, 1000)
                ps(8) = GetTowLineIntersecPt(ps(6), tmp1, ps(7), tmp2)

                ps(9) = GetExtendPt(ps(6), angle1, ylen)
                ps(10) = GetExtendPt(ps(9), angle1 + 90, xin_ylen)
                ps(11) = GetExtendPt(ps(7), angle2, ylen)
                ps(12) = GetExtendPt(ps(11), angle2 - 90, xin_ylen)
                tmp1 = GetExtendPt(ps(10), angle1, 1000)
                tmp2 = GetExtendPt(ps(12), angle2, 1000)
                ps(13) = GetTowLineIntersecPt(ps(10), tmp1, ps(12), tmp2) '内棱

                ' In this last case wall 1 takes xin_nei and wall 2 takes xin_xin. ps(18) again
                ' comes from the beam lines through ps(15) and ps(17).
                ps(14) = GetExtendPt(ps(9), angle1, xin_nei)
                ps(15) = GetExtendPt(ps(14), angle1 + 90, hwz_LTB + xin_ylen)
                ps(16) = GetExtendPt(ps(11), angle2, xin_xin)
                ps(17) = GetExtendPt(ps(16), angle2 - 90, hwz_LTB + xin_ylen)
                tmp1 = GetExtendPt(ps(15), angle1, 1000)
                tmp2 = GetExtendPt(ps(17), angle2, 1000)
                ps(18) = GetTowLineIntersecPt(ps(15), tmp1, ps(17), tmp2) '梁内棱
            End If

        End If
    End Sub


End Class
