' Computes fourteen reference points for placing door or window trim on one side of a wall
' opening, for five trim variants. Each routine reads integer dimensions from a record found
' through GetPubId(type) and GetMapInfoById, and reads the wall thickness through
' GetWallPlyByFid(fno, fid). It then lays the points out in an axis-aligned frame around the
' insertion point pt, and passes every point to RotatePoint with the wall line's angle and pt.
' Results return through the ByRef ps array, which is resized to 14 entries only after both
' lookups succeed; on any early return the caller's array is left as it was. Four routines first
' reorder the wall endpoints with MinPointToX and negate flag when the order changes, while
' GetTXPCps uses the endpoints and flag exactly as given.
Imports CADImport
Imports System.Math
Imports CadLib
Imports Func
Imports Cad3DLib

Partial Public Class SetMCDClass
    Inherits DoorClass
    '墙门一侧插入控制
#Region "窗套线-插入坐标"
    ''' <summary>
    ''' Builds the rectangular variant. ds(0) is the run along the wall from pt. Half of ds(4) minus
    ''' ds(0) is the extension width past that run. ds(3) and ds(5) are the outer side offsets.
    ''' ds(1) is the first offset away from the wall face, and ds(1)+ds(2) is the outer height. ds
    ''' must hold at least six values or indexing throws. In the resulting layout, points 0 to 5
    ''' straddle the wall, 6 to 9 extend past it, and 10 to 13 form the outermost pair.
    ''' </summary>
    Private Sub GetRectRPCps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal fno As Integer, ByVal fid As Integer, _
       ByVal flag As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        ' Returning here, before ReDim, leaves ps exactly as the caller passed it, so callers
        ' cannot tell this exit from the others by the array alone.
        If type = -1 Then Return
        Dim TopDis As Integer  '顶部偏移距离 
        Dim BottomDis As Integer '底部偏移距离
        Dim LeftDis As Integer  '左侧偏移距离 
        Dim RightDis As Integer '右侧偏移距离

        Dim ds() As Integer = Nothing

        ' ds is filled ByRef by GetMapInfoById from the id that GetPubId derives from type; if it
        ' stays Nothing, the next line ends the method.
        GetMapInfoById(GetPubId(type), ds) '获取封面数据


        If ds Is Nothing Then Return

        Dim wallWidth As Integer '墙宽 
        Dim width As Integer
        Dim wallThickness As Integer
        Dim height As Integer

        '添加顶部偏移距离 
        TopDis = ds(0)

        ' BottomY is used only to derive width below; it is not a coordinate in this routine.
        Dim BottomY As Integer = ds(4)
        RightDis = ds(3)
        LeftDis = ds(5)

        ' CInt rounds halves to even, so (265-60)/2 = 102.5 gives 102 while 103.5 gives 104; no
        ' Abs is applied here, so a ds(4) smaller than ds(0) yields a negative width.
        width = CInt((BottomY - TopDis) / 2)

        BottomDis = ds(1)


        ' The wall thickness is looked up by fno and fid; -1 stops the method before ps is
        ' touched.
        wallWidth = GetWallPlyByFid(fno, fid)

        If wallWidth = -1 Then Return '未发现墙，或墙为0 

        ' Half the wall thickness, rounded with CInt (241 gives 120, 243 gives 122); points 0-1
        ' and 4-5 sit this far either side of pt.Y, so together they span the full wall.
        wallThickness = CInt(wallWidth / 2)

        ' The outer height is the first offset ds(1) plus ds(2), so points 12-13 end up ds(2)
        ' beyond points 8-9 in the same direction.
        height = ds(1) + ds(2)

        ' ReDim without Preserve gives 14 fresh elements, indexes 0 to 13, discarding anything the
        ' caller's array held.
        ReDim ps(13)

        '''' 计算坐标

        Dim ptarr(1) As PointDouble
        ' The endpoints are copied into a two-element array so MinPointToX can reorder them
        ' without touching the parameters until the comparison below is done.
        ptarr(0) = linept1
        ptarr(1) = linept2
        MinPointToX(ptarr)
        ' If the reorder swapped the endpoints, the line now runs the other way and its angle
        ' differs by 180 degrees, so flag is negated to keep the trim on the same physical side
        ' after rotation.
        If Not IsSamePoint(ptarr(0), linept1) Then
            flag = 0 - flag
        End If
        ' Only quantities measured across the wall take the sign; the offsets along the wall
        ' (TopDis, width, RightDis, LeftDis) keep theirs, so flag mirrors the layout across the
        ' wall line, not along it.
        wallThickness = wallThickness * flag
        BottomDis = BottomDis * flag
        height = height * flag

        ' From here on, linept1 and linept2 are the reordered endpoints, and both the helper test
        ' and the rotation angle use this order.
        linept1 = ptarr(0)
        linept2 = ptarr(1)


        '上为内 1 下为外 -1

        If flag = 1 Then

            ' When MixPointToPoint returns linept1, the run goes toward +X from pt: ps(0), ps(2)
            ' and ps(4) sit at pt.X+TopDis, and ps(1), ps(3) and ps(5) sit at pt.X. Otherwise the
            ' run is placed toward -X, ending at pt.
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X + TopDis
                ' Worked case with flag 1, pt (0,0), a 240 wall and ds = 60,20,30,40,260,50: width
                ' 100 and thickness 120 give ps(0) (60,-120), ps(5) (0,120), ps(6) (160,120),
                ' ps(7) (-100,120), ps(8) (160,140), ps(10) (200,120), ps(11) (-150,120), ps(12)
                ' (200,170) and ps(13) (-150,170).
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = pt.X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = ps(6).X
                ' BottomDis already carries the sign of flag, so points 8-9 move away from the
                ' wall face on whichever side flag selected.
                ps(8).Y = ps(6).Y + BottomDis

                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ''内外侧
                '10 11
                ps(10).X = ps(6).X + RightDis
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - LeftDis
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y

            Else

                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X
                ' This is the mirror of the branch above: the run now ends at pt and extends
                ' TopDis toward -X, and every later point is derived from ps(0) to ps(5) exactly
                ' as before.
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X - TopDis
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X - TopDis
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + BottomDis

                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ''内外侧
                '10 11
                ps(10).X = ps(6).X + RightDis
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - LeftDis
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y

            End If
        Else
            '门位置为下
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X + TopDis
                ' This branch handles any flag other than 1 after normalisation. It matches the
                ' flag = 1 geometry except that LeftDis and RightDis trade sides at points 10 and
                ' 11.
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = pt.X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + BottomDis 

                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ''内外侧
                '10 11
                ps(10).X = ps(6).X + LeftDis
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - RightDis
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y

            Else
                '门位置为下

                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X
                ' This is the -X run for the other side of the wall; only the base X of points 0
                ' to 5 differs from the branch above.
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X - TopDis
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X - TopDis
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + BottomDis

                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ''内外侧
                '10 11
                ps(10).X = ps(6).X + LeftDis
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - RightDis
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y


            End If

        End If

        '旋转坐标
        '首先 获取墙的角度
        Dim ang As Double = GetLineAngle(linept2, linept1)
        ' The angle comes from the normalised endpoints, which matches the flag flip above; each
        ' point is handed to RotatePoint with pt as the centre, so pt itself stays fixed.
        For i As Integer = 0 To ps.Length - 1
            RotatePoint(ps(i), ang, pt)
        Next

    End Sub

    ''' <summary>
    ''' Builds the basic TX variant. ds(0) and ds(1) give the run along the wall (ds(1)) and the
    ''' extension width, which is half their absolute difference. ds(2) is the spacing between
    ''' points 8 and 9, ds(4) is the first offset across the wall, and ds(3)+ds(4) is the outer
    ''' height. Points 10-11 extend a fixed 100 outward. ds needs at least five values. The endpoint
    ''' order and flag are used as given, so both must already agree with the intended side.
    ''' </summary>
    Private Sub GetTXPCps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal fno As Integer, ByVal fid As Integer, _
      ByVal flag As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        If type = -1 Then Return
        Dim TopDis As Integer  '顶部偏移距离 
        Dim LeftDis As Integer  '左侧偏移距离 
        Dim RightDis As Integer '右侧偏移距离


        Dim ds() As Integer = Nothing

        GetMapInfoById(GetPubId(type), ds) '获取封面数据

        If ds Is Nothing Then Return

        Dim wallWidth As Integer '墙宽
        Dim width As Integer
        Dim TXdistance As Integer  '线条与线条之间的间距
        Dim wallThickness As Integer
        Dim height As Integer

        Dim leftX As Integer = ds(1)
        TopDis = ds(0)
        ' Here the outward X offset for points 10 and 11 is a fixed 100 rather than a value read
        ' from ds.
        Dim BottomY As Integer = 100

        ' Abs makes the width independent of which of ds(0) and ds(1) is larger: 200 and 80 give
        ' 60 either way, and an odd difference such as 61 rounds 30.5 to 30.
        width = Abs(CInt((TopDis - leftX) / 2))

        TXdistance = ds(2)

        LeftDis = CInt(ds(4))
        RightDis = CInt(ds(3))

        wallWidth = GetWallPlyByFid(fno, fid)

        If wallWidth = -1 Then Return '未发现墙，或墙为0 

        wallThickness = CInt(wallWidth / 2)

        ' The outer height is ds(4) plus ds(3); it is signed by flag on the next lines together
        ' with the thickness and the first offset.
        height = LeftDis + RightDis

        ' flag multiplies directly with no check for 1 or -1, so its magnitude scales these three
        ' values as well as choosing their side.
        wallThickness = wallThickness * flag
        LeftDis = LeftDis * flag
        height = height * flag

        ReDim ps(13)

        '''' 计算坐标

        If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
            ''1--2  68---9   11--12
            ''|  |  |  |   |   |
            ''4--3  57---6   10--13
            ''2  1  4   3   6   5
            ''7  6  9   8   11  10
            '上边矩形
            ps(0).X = pt.X + leftX
            ' Unlike the rectangular variant, the run along the wall here is leftX (ds(1)), not
            ' TopDis.
            ps(0).Y = pt.Y - wallThickness

            ps(1).X = pt.X
            ps(1).Y = pt.Y - wallThickness


            ps(2).X = ps(0).X
            ps(2).Y = pt.Y

            ps(3).X = pt.X
            ps(3).Y = pt.Y


            '下边矩形
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + wallThickness

            ps(5).X = pt.X
            ps(5).Y = ps(4).Y

            ''6-7
            ps(6).X = ps(4).X + width
            ps(6).Y = ps(4).Y

            ps(7).X = ps(5).X - width
            ps(7).Y = ps(6).Y


            ''内外测偏移点
            '8 9
            ps(8).X = pt.X + leftX / 2 + TXdistance / 2
            ps(8).Y = ps(6).Y + LeftDis
            ps(9).X = pt.X + leftX / 2 - TXdistance / 2
            ps(9).Y = ps(8).Y

            ''内外侧
            '10 11
            ps(10).X = ps(6).X + BottomY
            ps(10).Y = ps(6).Y

            ps(11).X = ps(7).X - BottomY
            ps(11).Y = ps(7).Y

            '内外侧外
            '12 13
            ps(12).X = ps(8).X
            ' Points 12-13 reuse the X of points 8-9, not 10-11, so the outer pair lines up with
            ' the inner pair. Their Y is ps(6).Y plus the signed height.
            ps(12).Y = ps(10).Y + height

            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y

        Else

            ''1--2  68---9   11--12
            ''|  |  |  |   |   |
            ''4--3  57---6   10--13
            ''2  1  4   3   6   5
            ''7  6  9   8   11  10
            '上边矩形
            ps(0).X = pt.X
            ps(0).Y = pt.Y - wallThickness

            ps(1).X = pt.X - leftX
            ps(1).Y = pt.Y - wallThickness


            ps(2).X = ps(0).X
            ps(2).Y = pt.Y

            ps(3).X = pt.X - leftX
            ps(3).Y = pt.Y


            '下边矩形
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + wallThickness

            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y

            ''6-7
            ps(6).X = ps(4).X + width
            ps(6).Y = ps(4).Y

            ps(7).X = ps(5).X - width
            ps(7).Y = ps(6).Y


            ''内外测偏移点
            '8 9
            ps(8).X = pt.X - leftX / 2 + TXdistance / 2
            ps(8).Y = ps(6).Y + LeftDis
            ps(9).X = pt.X - leftX / 2 - TXdistance / 2
            ps(9).Y = ps(8).Y


            ''内外侧
            '10 11
            ps(10).X = ps(6).X + BottomY
            ps(10).Y = ps(6).Y

            ps(11).X = ps(7).X - BottomY
            ps(11).Y = ps(7).Y

            '内外侧外
            '12 13
            ps(12).X = ps(8).X
            ps(12).Y = ps(10).Y + height

            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y

        End If
        '旋转坐标
        '首先 获取墙的角度
        Dim ang As Double = GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            RotatePoint(ps(i), ang, pt)
        Next

    End Sub

    ''' <summary>
    ''' Builds the TX left variant. ds(1) is the run along the wall, and ds(0) with ds(1) sets the
    ''' width. ds(2) is the first offset across the wall, ds(2)+ds(3) the outer height, ds(4) the
    ''' spacing of points 8-9, and ds(5) the outward offset on one side. The other side uses a fixed
    ''' 100, and which side gets ds(5) depends on flag after endpoint normalisation. ds needs at
    ''' least six values.
    ''' </summary>
    Private Sub GetTXLPCps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal fno As Integer, ByVal fid As Integer, _
      ByVal flag As Integer, ByRef ps() As PointDouble, ByVal type As Integer)

        If type = -1 Then Return
        Dim TopDis As Integer  '顶部偏移距离 
        Dim LeftDis As Integer  '左侧偏移距离 
        Dim RightDis As Integer '右侧偏移距离

        Dim ds() As Integer = Nothing

        GetMapInfoById(GetPubId(type), ds) '获取封面数据

        If ds Is Nothing Then Return

        Dim wallWidth As Integer '墙宽
        Dim width As Integer
        Dim TXdistance As Integer  '线条与线条之间的间距
        Dim wallThickness As Integer
        Dim height As Integer

        Dim leftX As Integer = ds(1)
        TopDis = ds(0)
        Dim BottomY As Integer = ds(5)


        width = Abs(CInt((TopDis - leftX) / 2))

        TXdistance = ds(4)

        LeftDis = CInt(ds(2))
        RightDis = CInt(ds(3))


        wallWidth = GetWallPlyByFid(fno, fid)

        If wallWidth = -1 Then Return '未发现墙，或墙为0 

        wallThickness = CInt(wallWidth / 2)

        height = LeftDis + RightDis

        ReDim ps(13)

        '''' 计算坐标

        Dim ptarr(1) As PointDouble
        ptarr(0) = linept1
        ptarr(1) = linept2
        ' Same normalisation as the rectangular variant: the endpoints are put in MinPointToX
        ' order, and flag is negated if that swapped them.
        MinPointToX(ptarr)
        If Not IsSamePoint(ptarr(0), linept1) Then
            flag = 0 - flag
        End If
        wallThickness = wallThickness * flag
        LeftDis = LeftDis * flag
        height = height * flag

        linept1 = ptarr(0)
        linept2 = ptarr(1)

        ' After normalisation, flag = 1 takes this branch; every other value, including -1, falls
        ' to the Else branch.
        If flag = 1 Then

            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X + leftX
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = pt.X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X + leftX / 2 + TXdistance / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X + leftX / 2 - TXdistance / 2
                ps(9).Y = ps(8).Y

                ''内外侧
                '10 11
                ps(10).X = ps(6).X + 100
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - BottomY
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            Else

                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X - leftX
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X - leftX
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X - leftX / 2 + TXdistance / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X - leftX / 2 - TXdistance / 2
                ps(9).Y = ps(8).Y


                ''内外侧
                '10 11
                ps(10).X = ps(6).X + 100
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - BottomY
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            End If
        Else
            '门位置为下
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X + leftX
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = pt.X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X + leftX / 2 + TXdistance / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X + leftX / 2 - TXdistance / 2
                ps(9).Y = ps(8).Y

                ''内外侧
                '10 11
                ps(10).X = ps(6).X + BottomY
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - 100
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            Else

                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X - leftX
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X - leftX
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X - leftX / 2 + TXdistance / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X - leftX / 2 - TXdistance / 2
                ps(9).Y = ps(8).Y


                ''内外侧
                '10 11
                ps(10).X = ps(6).X + BottomY
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - 100
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y


            End If

        End If

        '旋转坐标
        '首先 获取墙的角度
        Dim ang As Double = GetLineAngle(linept2, linept1)
        ' The rotation uses the normalised endpoint order, which is consistent with the possibly
        ' negated flag.
        For i As Integer = 0 To ps.Length - 1
            RotatePoint(ps(i), ang, pt)
        Next

    End Sub

    ''' <summary>
    ''' Builds the TX right variant. ds(1) is the run along the wall, and ds(0) with ds(1) sets the
    ''' width. ds(2) is the first offset across the wall and ds(2)+ds(4) the outer height. ds(3) is
    ''' an outward offset on one side, with a fixed 100 on the other, and ds(5) is the spacing
    ''' between points 8 and 9. ds needs at least six values. Endpoints and flag are normalised as
    ''' in the left variant.
    ''' </summary>
    Private Sub GetTXRPCps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal fno As Integer, ByVal fid As Integer, _
       ByVal flag As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        If type = -1 Then Return
        Dim TopDis As Integer  '顶部偏移距离 
        Dim LeftDis As Integer  '左侧偏移距离 
        Dim RightDis As Integer '右侧偏移距离

        Dim ds() As Integer = Nothing

        GetMapInfoById(GetPubId(type), ds) '获取封面数据

        If ds Is Nothing Then Return

        Dim wallWidth As Integer '墙宽
        Dim width As Integer
        Dim TXdistance As Integer  '线条与线条之间的间距
        Dim wallThickness As Integer
        Dim height As Integer

        Dim leftX As Integer = ds(1)
        TopDis = ds(0)
        ' ds(3) serves only as an outward X offset for point 10 or point 11, depending on the flag
        ' branch, and is never signed by flag.
        Dim RightInDis As Integer = ds(3)

        width = Abs(CInt((TopDis - leftX) / 2))

        TXdistance = ds(5)


        LeftDis = CInt(ds(2))
        RightDis = CInt(ds(4))

        wallWidth = GetWallPlyByFid(fno, fid)

        If wallWidth = -1 Then Return '未发现墙，或墙为0 

        wallThickness = CInt(wallWidth / 2)

        height = LeftDis + RightDis

        ReDim ps(13)

        '''' 计算坐标

        Dim ptarr(1) As PointDouble
        ptarr(0) = linept1
        ptarr(1) = linept2
        MinPointToX(ptarr)
        ' A swapped endpoint order reverses the line direction, so flag is negated to keep the
        ' offsets across the wall on the same physical side.
        If Not IsSamePoint(ptarr(0), linept1) Then
            flag = 0 - flag
        End If
        wallThickness = wallThickness * flag
        LeftDis = LeftDis * flag
        height = height * flag

        linept1 = ptarr(0)
        linept2 = ptarr(1)


        '上为内 1 下为外 -1

        If flag = 1 Then

            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X + leftX
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = pt.X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X + leftX / 2 + TXdistance / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X + leftX / 2 - TXdistance / 2
                ps(9).Y = ps(8).Y


                '内外测
                ps(10).X = ps(6).X + RightInDis
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - 100
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            Else

                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X - leftX
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X - leftX
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X - leftX / 2 + TXdistance / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X - leftX / 2 - TXdistance / 2
                ps(9).Y = ps(8).Y


                '内外测
                ps(10).X = ps(6).X + RightInDis
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - 100
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            End If
        Else
            '门位置为下
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X + leftX
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = pt.X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X + leftX / 2 + TXdistance / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X + leftX / 2 - TXdistance / 2
                ps(9).Y = ps(8).Y


                '内外测
                ps(10).X = ps(6).X + 100
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - RightInDis
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            Else

                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X - leftX
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X - leftX
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X - leftX / 2 + TXdistance / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X - leftX / 2 - TXdistance / 2
                ps(9).Y = ps(8).Y


                '内外测
                ps(10).X = ps(6).X + 100
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - RightInDis
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y


            End If

        End If

        '旋转坐标
        '首先 获取墙的角度
        Dim ang As Double = GetLineAngle(linept2, linept1)
        ' The rotation is about pt using the normalised endpoints, matching the branch chosen
        ' above.
        For i As Integer = 0 To ps.Length - 1
            RotatePoint(ps(i), ang, pt)
        Next

    End Sub

    ''' <summary>
    ''' Builds the TX double-sided variant. ds(1) is the run along the wall, and ds(0) with ds(1)
    ''' sets the width. ds(2) is the first offset across the wall and ds(2)+ds(4) the outer height.
    ''' ds(5) is the spacing between points 8 and 9. ds(3) and ds(6) are the outward offsets for the
    ''' two ends, and flag chooses which end gets which. ds needs at least seven values or indexing
    ''' throws.
    ''' </summary>
    Private Sub GetTXDPCps(ByVal pt As PointDouble, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble, ByVal fno As Integer, ByVal fid As Integer, _
     ByVal flag As Integer, ByRef ps() As PointDouble, ByVal type As Integer)

        If type = -1 Then Return
        Dim TopDis As Integer  '顶部偏移距离 
        Dim LeftDis As Integer  '左侧偏移距离 
        Dim RightDis As Integer '右侧偏移距离


        Dim ds() As Integer = Nothing

        GetMapInfoById(GetPubId(type), ds) '获取封面数据

        If ds Is Nothing Then Return

        Dim wallWidth As Integer '墙宽
        Dim width As Integer
        Dim wallThickness As Integer
        Dim height As Integer

        Dim leftX As Integer = ds(1)
        TopDis = ds(0)
        ' ds(6) and ds(3) are the two outward X offsets for points 10 and 11; there is no fixed
        ' 100 in this variant.
        Dim BottomY As Integer = ds(6)
        ' ds(5) plays the role of the spacing between points 8 and 9 here, as TXdistance does in
        ' the other TX routines.
        Dim TXrightY As Integer = ds(5)
        Dim RightInDis As Integer = ds(3)


        width = Abs(CInt((TopDis - leftX) / 2))


        LeftDis = CInt(ds(2))
        RightDis = CInt(ds(4))


        wallWidth = GetWallPlyByFid(fno, fid)

        If wallWidth = -1 Then Return '未发现墙，或墙为0 

        wallThickness = CInt(wallWidth / 2)

        height = LeftDis + RightDis

        ReDim ps(13)

        '''' 计算坐标

        Dim ptarr(1) As PointDouble
        ptarr(0) = linept1
        ptarr(1) = linept2
        MinPointToX(ptarr)
        ' This reorders the endpoints and flips flag on a swap, as in the other normalising
        ' routines, so that rotation by the reordered line's angle still lands the trim on the
        ' requested side.
        If Not IsSamePoint(ptarr(0), linept1) Then
            flag = 0 - flag
        End If
        wallThickness = wallThickness * flag
        LeftDis = LeftDis * flag
        height = height * flag

        linept1 = ptarr(0)
        linept2 = ptarr(1)

        '上为内 1 下为外 -1

        If flag = 1 Then


            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X + leftX
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = pt.X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X + leftX / 2 + TXrightY / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X + leftX / 2 - TXrightY / 2
                ps(9).Y = ps(8).Y


                '内外测  
                ps(10).X = ps(6).X + RightInDis
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - BottomY
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            Else

                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X - leftX
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X - leftX
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9

                ps(8).X = pt.X - leftX / 2 + TXrightY / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X - leftX / 2 - TXrightY / 2
                ps(9).Y = ps(8).Y


                '内外测  
                ps(10).X = ps(6).X + RightInDis
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - BottomY
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y

            End If

        Else
            '门位置为下
            If IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X + leftX
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = pt.X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X + leftX / 2 + TXrightY / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X + leftX / 2 - TXrightY / 2
                ps(9).Y = ps(8).Y


                '内外测
                ps(10).X = ps(6).X + BottomY
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - RightInDis
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y


            Else

                ''1--2  68---9   11--12
                ''|  |  |  |   |   |
                ''4--3  57---6   10--13
                ''2  1  4   3   6   5
                ''7  6  9   8   11  10
                '上边矩形
                ps(0).X = pt.X
                ps(0).Y = pt.Y - wallThickness

                ps(1).X = pt.X - leftX
                ps(1).Y = pt.Y - wallThickness


                ps(2).X = ps(0).X
                ps(2).Y = pt.Y

                ps(3).X = pt.X - leftX
                ps(3).Y = pt.Y


                '下边矩形
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + wallThickness

                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y

                ''6-7
                ps(6).X = ps(4).X + width
                ps(6).Y = ps(4).Y

                ps(7).X = ps(5).X - width
                ps(7).Y = ps(6).Y


                ''内外测偏移点
                '8 9
                ps(8).X = pt.X - leftX / 2 + TXrightY / 2
                ps(8).Y = ps(6).Y + LeftDis
                ps(9).X = pt.X - leftX / 2 - TXrightY / 2
                ps(9).Y = ps(8).Y


                '内外侧
                ps(10).X = ps(6).X + BottomY
                ps(10).Y = ps(6).Y

                ps(11).X = ps(7).X - RightInDis
                ps(11).Y = ps(7).Y

                '内外侧外
                '12 13
                ps(12).X = ps(8).X
                ps(12).Y = ps(10).Y + height

                ps(13).X = ps(9).X
                ps(13).Y = ps(12).Y


            End If

        End If

        '旋转坐标
        '首先 获取墙的角度
        Dim ang As Double = GetLineAngle(linept2, linept1)
        ' Every one of the 14 points is rotated about pt by the normalised wall angle, so pt
        ' itself stays where it was.
        For i As Integer = 0 To ps.Length - 1
            RotatePoint(ps(i), ang, pt)
        Next

    End Sub
#End Region

End Class
