' Computes outline points for placing a wall pier against walls drawn as CAD polylines, and writes
' them into a caller-supplied point array. GetTXDPCps handles a pier on one wall. It reads pier
' and wall sizes from the integer arrays GetMapInfoById fills, builds 14 points in a wall-aligned
' frame around a point taken from the wall, and then rotates them to the wall's angle. GetZJPCps
' handles the corner where two walls meet. It builds 19 points from perpendicular offsets and line
' intersections, and picks sides by the angle between the walls and by a flag it also returns.
Imports CADLib
Imports CADLib.CADOperationClass
Imports Func.ComponentMath
Imports Func.DBOperationClass
Imports System.Math
Imports Cad3DLib
Imports ComponentLib.DecimalOperationClass
Imports Func
Partial Public Class DoorClass
    Inherits BaseComponet


    ''' <summary>
    ''' 获取墙垛,特殊墙差 （只适用于半墙）
    ''' </summary>
    Private Sub GetTXDPCps(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, ByVal type As Integer, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        Dim angle As Double
        Dim hearthig As Integer
        Dim wallThick As Integer
        Dim l2 As Integer
        Dim maps() As Integer = Nothing
        ' maps holds the pier sizes by index. If the lookup fails the method returns at once, so
        ' the ByRef ps array stays as the caller passed it.
        GetMapInfoById(GetPubId(type), maps) '墙垛 墙洞
        If IsNothing(maps) Then Exit Sub

        Dim wallObj As CADLib.GraphicsBlock
        wallObj = CADObj.GetObjValue(wallfno, wallfid)
        Dim record As New GraphyRec
        ' The wall's own record type selects a second size array, and only its element 0 is used,
        ' halved, as the wall half thickness.
        CADObj.GetRecByfid(wallfno, wallfid, record)
        Dim maps2() As Integer = Nothing
        GetMapInfoById(GetPubId(record.type), maps2) '墙
        If IsNothing(maps2) Then Exit Sub
        ' Assigning a Double to an Integer rounds half to even, so an odd thickness of 245 gives
        ' 122, not 123.
        Dim wallpThickHalf As Integer = maps2(0) / 2
        Dim wallMiddleP As New PointDouble
        wallMiddleP.X = CInt((PointDouble.X + PointDouble1.X) / 2)
        wallMiddleP.Y = CInt((PointDouble.Y + PointDouble1.Y) / 2)
        ' The wall object must be a PolyLineBlock with at least two points, or the cast or the
        ' indexing throws. Only the first segment sets the wall direction.
        Dim wbeg As PointDouble = CType(wallObj, PolyLineBlock).ps(0)
        Dim [wend] As PointDouble = CType(wallObj, PolyLineBlock).ps(1)
        Dim MinPs(1) As PointDouble
        MinPs(0) = wbeg
        MinPs(1) = [wend]
        ' The two wall ends are reordered before use, so wbeg and wend no longer keep the drawing
        ' order. The rotation angle below depends on this order.
        Func.ComponentMath.MinPointToX(MinPs)
        wbeg = MinPs(0)
        [wend] = MinPs(1)
        ' Every point below is built around this reference point and is later rotated about it.
        Dim PWallCritialP As PointDouble = EnsurCritical(wallMiddleP, wbeg, [wend])

        Dim pthickHalf As Integer = maps(1) / 2    '墙垛的厚度的一半
        Dim phigth As Integer
        Dim alignW As Integer
        Dim alignH As Integer
        Dim w As Integer
        phigth = maps(0)
        alignW = maps(3)
        alignH = maps(6)
        w = maps(5)
        ' For example, maps(0)=240 and maps(1)=120 give a pier half thickness of 60 and wallThick
        ' = |(240-120)/2| = 60 on each side.
        wallThick = Math.Abs(CInt((phigth - maps(1)) / 2))
        hearthig = maps(2)
        l2 = maps(2) + maps(4)

        ' Only these three offsets take the sign of flag. With flag = -1 they mirror the Y offsets
        ' across the wall axis, while every X offset stays the same.
        wallpThickHalf = wallpThickHalf * flag '墙体的厚度的一半
        hearthig = hearthig * flag
        l2 = l2 * flag

        ' PointDouble must be a value type, because the elements are set field by field right
        ' after ReDim without New.
        ReDim ps(13)
        ' Points are built axis-aligned, with the wall along X. Pairs (0,1), (2,3) and (4,5) are
        ' the pier corners at the wall's two faces and its centre line, and (6,7) widen the (4,5)
        ' pair by wallThick on each side.
        If flag = 1 Then '下半墙
            '右上角起,逆时针
            ps(0).X = PWallCritialP.X + pthickHalf
            ps(0).Y = PWallCritialP.Y - wallpThickHalf

            ps(1).X = PWallCritialP.X - pthickHalf
            ps(1).Y = PWallCritialP.Y - wallpThickHalf

            ps(2).X = ps(0).X
            ps(2).Y = PWallCritialP.Y

            ps(3).X = PWallCritialP.X - pthickHalf
            ps(3).Y = PWallCritialP.Y

            ps(4).X = ps(0).X
            ps(4).Y = PWallCritialP.Y + wallpThickHalf

            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y

            ps(6).X = ps(4).X + wallThick
            ps(6).Y = ps(4).Y

            ps(7).X = ps(5).X - wallThick
            ps(7).Y = ps(6).Y

            ' Points 8 and 9 span width w centred on the reference X. They are raised by hearthig,
            ' which already has flag's sign.
            ps(8).X = PWallCritialP.X + w / 2
            ps(8).Y = ps(6).Y + hearthig

            ps(9).X = PWallCritialP.X - w / 2
            ps(9).Y = ps(8).Y

            ' In this branch the right side is shifted by alignW and the left side by alignH.
            ps(10).X = ps(6).X + alignW
            ps(10).Y = ps(6).Y

            ps(11).X = ps(7).X - alignH
            ps(11).Y = ps(7).Y

            ps(12).X = ps(8).X
            ' Points 12 and 13 reuse the X values of 8 and 9, one l2 step (maps(2)+maps(4),
            ' signed) from the row of point 10.
            ps(12).Y = ps(10).Y + l2

            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y
        Else '上半墙
            ps(0).X = PWallCritialP.X + pthickHalf
            ps(0).Y = PWallCritialP.Y - wallpThickHalf

            ps(1).X = PWallCritialP.X - pthickHalf
            ps(1).Y = PWallCritialP.Y - wallpThickHalf

            ps(2).X = ps(0).X
            ps(2).Y = PWallCritialP.Y

            ps(3).X = PWallCritialP.X - pthickHalf
            ps(3).Y = PWallCritialP.Y

            ps(4).X = ps(0).X
            ps(4).Y = PWallCritialP.Y + wallpThickHalf

            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y

            ps(6).X = ps(4).X + wallThick
            ps(6).Y = ps(4).Y

            ps(7).X = ps(5).X - wallThick
            ps(7).Y = ps(6).Y

            ps(8).X = PWallCritialP.X + w / 2
            ps(8).Y = ps(6).Y + hearthig

            ps(9).X = PWallCritialP.X - w / 2
            ps(9).Y = ps(8).Y

            ps(10).X = ps(6).X + alignH
            ps(10).Y = ps(6).Y

            ps(11).X = ps(7).X - alignW
            ps(11).Y = ps(7).Y

            ps(12).X = ps(8).X
            ps(12).Y = ps(10).Y + l2

            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y
        End If

        ' All 14 points turn about the reference point by the angle of the ordered wall line,
        ' which moves the local frame onto the wall.
        angle = GetLineAngle([wend], wbeg)
        For i = 0 To ps.Length - 1
            RotatePoint(ps(i), angle, PWallCritialP)
        Next
    End Sub

    ''' <summary>
    ''' 获取柱角处放置节点
    ''' </summary>
    Private Sub GetZJPCps(ByVal pt As PointDouble, ByVal fno As Integer, ByVal fid1 As Integer, ByVal fid2 As Integer, ByVal len1 As Double, ByVal len2 As Double, _
                          ByRef ps() As PointDouble, ByRef wallAngle As Double, ByRef ZJflag As Integer, ByVal type As Integer)

        Dim angle1 As Double
        Dim angle2 As Double
        Dim maps() As Integer = Nothing
        ' On any early exit, ps, wallAngle and ZJflag keep the values the caller passed in.
        GetMapInfoById(GetPubId(type), maps)
        If IsNothing(maps) Then Exit Sub

        ' A wall thickness of -1 means no thickness was found for that wall, so nothing is
        ' computed.
        Dim fPly1 As Integer = GetWallPlyByFid(fno, fid1)
        Dim fPly2 As Integer = GetWallPlyByFid(fno, fid2)
        If fPly1 = -1 Then Exit Sub
        If fPly2 = -1 Then Exit Sub

        ' Halving stores into an Integer, so it rounds half to even. A 240 wall gives 120.
        fPly1 = fPly1 / 2
        fPly2 = fPly2 / 2 'wall线的横截面的厚度的一半

        Dim w1pt1 As New PointDouble
        Dim w1pt2 As New PointDouble
        Dim w2pt1 As New PointDouble
        Dim w2pt2 As New PointDouble

        Dim b1, b2 As Boolean
        b1 = False
        b2 = False

        Dim wobj1 As CADLib.GraphicsBlock = CADObj.GetObjValue(fno, fid1)
        wobj1.GetBegEndPoint(w1pt1, w1pt2)
        ' Whichever end of the wall matches the corner point, the angle runs toward the other end,
        ' and GetExtendPt then walks away from the corner along the wall. If the start point does
        ' not match, the end point is assumed to lie at the corner.
        If IsSamePoint(w1pt1, pt) Then
            b1 = True
            angle1 = GetLineAngle(w1pt2, pt)
        Else
            angle1 = GetLineAngle(w1pt1, pt)
        End If

        Dim wobj2 As CADLib.GraphicsBlock = CADObj.GetObjValue(fno, fid2)
        wobj2.GetBegEndPoint(w2pt1, w2pt2)
        If IsSamePoint(w2pt1, pt) Then
            b2 = True
            angle2 = GetLineAngle(w2pt2, pt)
        Else
            angle2 = GetLineAngle(w2pt1, pt)
        End If

        Dim p() As PointDouble
        ReDim p(1)
        Dim Oldp() As PointDouble
        ReDim Oldp(1)

        ' p collects the far end of each wall, with wall 1 first.
        If b1 Then
            If b2 Then
                p(0) = w1pt2
                p(1) = w2pt2
            Else
                p(0) = w1pt2
                p(1) = w2pt1
            End If
        Else
            If b2 Then
                p(0) = w1pt1
                p(1) = w2pt2
            Else
                p(0) = w1pt1
                p(1) = w2pt1
            End If
        End If
        Oldp = p
        ' ZJflag is 1 when the first far end is still first after MinPointToX reorders p, and -1
        ' otherwise. It later decides which wall takes the pier height and which takes the base
        ' level.
        MinPointToX(p)
        ZJflag = -1 '表示负 布置墙垛  1表示上半墙布置墙垛
        If IsSamePoint(Oldp(0), p(0)) Then
            ZJflag = 1
        End If
        Dim wPThick As Integer = maps(1) '墙垛的宽度
        Dim wPHigth As Integer = maps(0) '墙垛的高度
        Dim wPAlignW As Integer = maps(3) '墙垛的对齐宽度
        Dim wPAlignH As Integer = maps(4) '墙垛的对齐高度
        Dim wPHearth As Integer = maps(2) '墙垛的底标高
        ' The corner angle is measured between points pulled back from len1 and len2 by the other
        ' wall's half thickness. Angles are in degrees, as the ±90 offsets and the 180 test show.
        ' wallAngle is also returned to the caller.
        wallAngle = GetTowLinesAngle(GetExtendPt(pt, angle1, len1 - fPly2), GetExtendPt(pt, angle2, len2 - fPly1), pt)
        ' Only points 0 to 2 are certain to be set. When wallAngle equals exactly 180, neither
        ' branch runs and points 3 to 18 keep default values.
        ReDim ps(18)

        ps(0) = pt

        ' Points 1 and 2 lie len1 and len2 from the corner along each wall's centre line.
        ps(1) = GetExtendPt(pt, angle1, len1)
        ps(2) = GetExtendPt(pt, angle2, len2)

        If wallAngle < 180 Then
            If ZJflag = 1 Then
                ' Points 3 and 4 are offset half a wall thickness to one face of each wall. Their
                ' intersection, point 5, is where those two faces meet. Points 6 to 8 do the same
                ' on the other face.
                ps(3) = GetExtendPt(ps(1), angle1 + 90, fPly1)
                ps(4) = GetExtendPt(ps(2), angle2 - 90, fPly2)
                ' Each intersection uses lines through a point and a second point 1000 units along
                ' the wall direction, so only the direction matters.
                ps(5) = GetTowLineIntersecPt(ps(3), GetExtendPt(ps(3), angle1, 1000), ps(4), GetExtendPt(ps(4), angle2, 1000))

                ps(6) = GetExtendPt(ps(1), angle1 - 90, fPly1)
                ps(7) = GetExtendPt(ps(2), angle2 + 90, fPly2)
                ps(8) = GetTowLineIntersecPt(ps(6), GetExtendPt(ps(6), angle1, 1000), ps(7), GetExtendPt(ps(7), angle2, 1000))

                ' Starting from the inner-face points, 9 and 11 step the pier thickness along each
                ' wall. 10 and 12 step wPAlignH outward, and 13 is where those two offset lines
                ' meet.
                ps(9) = GetExtendPt(ps(6), angle1, wPThick)
                ps(10) = GetExtendPt(ps(9), angle1 - 90, wPAlignH)
                ps(11) = GetExtendPt(ps(7), angle2, wPThick)
                ps(12) = GetExtendPt(ps(11), angle2 + 90, wPAlignH)

                ps(13) = GetTowLineIntersecPt(ps(10), GetExtendPt(ps(10), angle1, 1000), ps(12), GetExtendPt(ps(12), angle2, 1000))

                ' With ZJflag = 1 wall 1 takes the pier height and wall 2 the base level. The Else
                ' branch swaps them.
                ps(14) = GetExtendPt(ps(9), angle1, wPHigth) '墙垛在墙上的对齐宽度的第三个点
                ps(15) = GetExtendPt(ps(14), angle1 - 90, wPAlignW + wPAlignH) '墙垛在墙上的对齐宽度的第四个点
                ps(16) = GetExtendPt(ps(11), angle2, wPHearth) '墙垛在墙上的高度的第三个点
                ps(17) = GetExtendPt(ps(16), angle2 + 90, wPAlignW + wPAlignH) '墙垛在墙上的高度的第四个点

                ps(18) = GetTowLineIntersecPt(ps(15), GetExtendPt(ps(15), angle1, 1000), ps(17), GetExtendPt(ps(17), angle2, 1000))
            Else
                ps(3) = GetExtendPt(ps(1), angle1 + 90, fPly1)
                ps(4) = GetExtendPt(ps(2), angle2 - 90, fPly2)
                ps(5) = GetTowLineIntersecPt(ps(3), GetExtendPt(ps(3), angle1, 1000), ps(4), GetExtendPt(ps(4), angle2, 1000))

                ps(6) = GetExtendPt(ps(1), angle1 - 90, fPly1)
                ps(7) = GetExtendPt(ps(2), angle2 + 90, fPly2)
                ps(8) = GetTowLineIntersecPt(ps(6), GetExtendPt(ps(6), angle1, 1000), ps(7), GetExtendPt(ps(7), angle2, 1000))

                ps(9) = GetExtendPt(ps(6), angle1, wPThick)
                ps(10) = GetExtendPt(ps(9), angle1 - 90, wPAlignH)
                ps(11) = GetExtendPt(ps(7), angle2, wPThick)
                ps(12) = GetExtendPt(ps(11), angle2 + 90, wPAlignH)

                ps(13) = GetTowLineIntersecPt(ps(10), GetExtendPt(ps(10), angle1, 1000), ps(12), GetExtendPt(ps(12), angle2, 1000))

                ps(14) = GetExtendPt(ps(9), angle1, wPHearth) '墙垛在墙上的对齐宽度的第三个点
                ps(15) = GetExtendPt(ps(14), angle1 - 90, wPAlignW + wPAlignH) '墙垛在墙上的对齐宽度的第四个点
                ps(16) = GetExtendPt(ps(11), angle2, wPHigth) '墙垛在墙上的高度的第三个点
                ps(17) = GetExtendPt(ps(16), angle2 + 90, wPAlignW + wPAlignH) '墙垛在墙上的高度的第四个点

                ps(18) = GetTowLineIntersecPt(ps(15), GetExtendPt(ps(15), angle1, 1000), ps(17), GetExtendPt(ps(17), angle2, 1000))
            End If
        ElseIf wallAngle > 180 Then
            If ZJflag = 1 Then
                ps(3) = GetExtendPt(ps(1), angle1 - 90, fPly1)
                ps(4) = GetExtendPt(ps(2), angle2 + 90, fPly2)
                ps(5) = GetTowLineIntersecPt(ps(3), GetExtendPt(ps(3), angle1, 1000), ps(4), GetExtendPt(ps(4), angle2, 1000))

                ps(6) = GetExtendPt(ps(1), angle1 + 90, fPly1)
                ps(7) = GetExtendPt(ps(2), angle2 - 90, fPly2)
                ps(8) = GetTowLineIntersecPt(ps(6), GetExtendPt(ps(6), angle1, 1000), ps(7), GetExtendPt(ps(7), angle2, 1000))

                ps(9) = GetExtendPt(ps(6), angle1, wPThick)
                ps(10) = GetExtendPt(ps(9), angle1 + 90, wPAlignH)
                ps(11) = GetExtendPt(ps(7), angle2, wPThick)
                ps(12) = GetExtendPt(ps(11), angle2 - 90, wPAlignH)

                ps(13) = GetTowLineIntersecPt(ps(10), GetExtendPt(ps(10), angle1, 1000), ps(12), GetExtendPt(ps(12), angle2, 1000))

                ' Here ZJflag = 1 gives wall 1 the base level and wall 2 the height, the reverse
                ' of the acute case.
                ps(14) = GetExtendPt(ps(9), angle1, wPHearth) '墙垛在墙上的对齐宽度的第三个点
                ps(15) = GetExtendPt(ps(14), angle1 + 90, wPAlignW + wPAlignH) '墙垛在墙上的对齐宽度的第四个点
                ps(16) = GetExtendPt(ps(11), angle2, wPHigth) '墙垛在墙上的高度的第三个点
                ps(17) = GetExtendPt(ps(16), angle2 - 90, wPAlignW + wPAlignH) '墙垛在墙上的高度的第四个点

                ps(18) = GetTowLineIntersecPt(ps(15), GetExtendPt(ps(15), angle1, 1000), ps(17), GetExtendPt(ps(17), angle2, 1000))
            Else
                ps(3) = GetExtendPt(ps(1), angle1 - 90, fPly1)
                ps(4) = GetExtendPt(ps(2), angle2 + 90, fPly2)
                ps(5) = GetTowLineIntersecPt(ps(3), GetExtendPt(ps(3), angle1, 1000), ps(4), GetExtendPt(ps(4), angle2, 1000))

                ps(6) = GetExtendPt(ps(1), angle1 + 90, fPly1)
                ps(7) = GetExtendPt(ps(2), angle2 - 90, fPly2)
                ps(8) = GetTowLineIntersecPt(ps(6), GetExtendPt(ps(6), angle1, 1000), ps(7), GetExtendPt(ps(7), angle2, 1000))

                ps(9) = GetExtendPt(ps(6), angle1, wPThick)
                ps(10) = GetExtendPt(ps(9), angle1 + 90, wPAlignH)
                ps(11) = GetExtendPt(ps(7), angle2, wPThick)
                ps(12) = GetExtendPt(ps(11), angle2 - 90, wPAlignH)

                ps(13) = GetTowLineIntersecPt(ps(10), GetExtendPt(ps(10), angle1, 1000), ps(12), GetExtendPt(ps(12), angle2, 1000))

                ps(14) = GetExtendPt(ps(9), angle1, wPHigth) '墙垛在墙上的对齐宽度的第三个点
                ps(15) = GetExtendPt(ps(14), angle1 + 90, wPAlignW + wPAlignH) '墙垛在墙上的对齐宽度的第四个点
                ps(16) = GetExtendPt(ps(11), angle2, wPHearth) '墙垛在墙上的高度的第三个点
                ps(17) = GetExtendPt(ps(16), angle2 - 90, wPAlignW + wPAlignH) '墙垛在墙上的高度的第四个点

                ps(18) = GetTowLineIntersecPt(ps(15), GetExtendPt(ps(15), angle1, 1000), ps(17), GetExtendPt(ps(17), angle2, 1000))
            End If

        End If
    End Sub
End Class
