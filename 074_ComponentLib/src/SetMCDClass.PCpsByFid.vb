' Computes outline points for openings and components set into walls, returning them through the
' ByRef ps array. On straight walls the points are first laid out in an axis-aligned frame around
' the insertion point pt. They are placed toward +X or −X depending on whether MixPointToPoint
' reports linept1, then rotated about pt into the direction of the wall line. On arc walls the
' opening's length becomes a sweep angle, and pairs of arc end points are taken at four radii
' offset from the arc by a half and a quarter of the wall thickness. Sizes come from
' GetMapInfoById on a pub id or from GetMCDWidth, and thickness comes from GetWallPlyByFid(fno,
' fid) or the wallWidth argument; every method runs its checks before resizing ps, so an early
' exit leaves the caller's array unchanged.
Imports CadLib
Imports Func

Partial Public Class SetMCDClass
    Inherits DoorClass


    ''' <summary>
    ''' 获取弧孔洞轮廓点和洞口轮廓点
    ''' </summary>
    Private Sub GetArcDps(ByVal pt As PointDouble, _
                       ByVal Arc As ArcShape, _
                       ByVal fno As Integer, _
                       ByVal fid As Integer, _
                       ByRef ps() As CadLib.PointDouble, _
                       ByVal type As Integer)
        ' A type of -1 means there is no component to outline, so the method returns before ps is
        ' resized and the caller keeps whatever array it passed in.
        If type = -1 Then
            Exit Sub
        End If
        ' Despite their names, len1 and len2 hold angles from GetTowLinesAngle, not lengths; ang
        ' is the sweep of the opening.
        Dim len1, len2, ang As Double
        Dim Arcps() As PointDouble
        Dim alen As Integer
        Dim arcinfo() As Integer = Nothing
        ' GetMapInfoById fills arcinfo, or leaves it Nothing when there is no record for the pub
        ' id; only its first entry is used, as the opening length along the arc.
        GetMapInfoById(GetPubId(type), arcinfo)
        If arcinfo Is Nothing Then
            Exit Sub
        End If
        alen = arcinfo(0)
        ' A ply of -1 from GetWallPlyByFid means the wall (fno, fid) gave no thickness, and
        ' nothing is produced.
        Dim b As Integer = GetWallPlyByFid(fno, fid)
        If b = -1 Then Exit Sub
        ' Halving into an Integer rounds half to even, so a 240 ply gives b = 120 and a 250 ply
        ' gives 125; CInt(b / 2) below then gives 60 and 62 (62.5 rounds to even).
        b = b / 2
        ' The sweep angle is computed once at the arc's own radius and reused at all four offset
        ' radii, so every pair of points spans the same angle rather than the same length.
        ang = ComponentMath.GetArcAngleByLength(Arc.Radius, alen)
        ReDim Arcps(1)
        ' Arcps is reused: first it receives the two end points of the whole arc, and later each
        ' offset arc overwrites it before its points are copied into ps.
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, Arcps)
        ' len1 is the angle at the centre between the arc's first end point and pt; len2 is the
        ' angle between the two end points, i.e. the whole arc's sweep.
        len1 = ComponentMath.GetTowLinesAngle(Arcps(0), pt, Arc.OriginPt)
        len2 = ComponentMath.GetTowLinesAngle(Arcps(0), Arcps(1), Arc.OriginPt)
        Dim ang2 As Double
        ' ang2 is the angle of pt about the arc centre and is the fixed end of the opening's span
        ' in both branches.
        ang2 = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ' ps gets four pairs: (0,1) at Radius + b/2, (2,3) at Radius + b, (4,5) at Radius − b/2
        ' and (6,7) at Radius − b. With b being half the ply, these lie a half and a quarter of
        ' the wall thickness either side of the arc.
        ReDim ps(7)
        ' The test asks whether pt lies past the middle of the arc measured from its first end
        ' point. For example, on a 90° arc with pt 60° in, 60 > 45, so the span runs from ang2 −
        ' ang up to pt; with pt 30° in, it runs from pt to ang2 + ang.
        If len1 > len2 / 2 Then
            '逆时针
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(b / 2), ang2 - ang, ang2, Arcps)
            ps(0) = Arcps(0)
            ps(1) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + b, ang2 - ang, ang2, Arcps)
            ps(2) = Arcps(0)
            ps(3) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(b / 2), ang2 - ang, ang2, Arcps)
            ps(4) = Arcps(0)
            ps(5) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - b, ang2 - ang, ang2, Arcps)
            ps(6) = Arcps(0)
            ps(7) = Arcps(1)
        Else
            ' In this branch pt is at or before the arc's midpoint, so each pair covers the sweep
            ' lying on the ang2 + ang side of pt.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(b / 2), ang2, ang2 + ang, Arcps)
            ps(0) = Arcps(0)
            ps(1) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + b, ang2 + ang, ang2, Arcps)
            ps(2) = Arcps(0)
            ps(3) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(b / 2), ang2 + ang, ang2, Arcps)
            ps(4) = Arcps(0)
            ps(5) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - b, ang2 + ang, ang2, Arcps)
            ps(6) = Arcps(0)
            ps(7) = Arcps(1)
        End If
    End Sub
    ''' <summary>
    ''' 获取砖异类构件轮廓点集合
    ''' </summary>
    Private Sub GetCps(ByVal pt As PointDouble, _
                          ByVal linept1 As PointDouble, _
                          ByVal linept2 As PointDouble, _
                          ByVal wallWidth As Integer, _
                          ByRef ps() As CadLib.PointDouble)
        ' GetCurType() of -1 means no current component type; ps is left as passed in.
        If GetCurType() = -1 Then
            Exit Sub
        End If
        ' mcdWidth is the component's extent along the wall, taken from the current type rather
        ' than from a parameter.
        Dim mcdWidth As Integer = GetMCDWidth(GetCurType())
        ' wallWidth becomes half the thickness, so ±wallWidth are the wall faces and
        ' ±CInt(wallWidth / 2) the quarter lines; e.g. 240 gives offsets of 120 and 60.
        wallWidth = wallWidth / 2
        ' Ten points form five pairs at Y offsets −w, −w/2, +w/2, +w and 0 from pt (w the halved
        ' width). In each pair the even index is the end with the larger X and the odd index the
        ' smaller.
        ReDim ps(9)
        ' If MixPointToPoint returns linept1, the component runs from pt toward +X; otherwise it
        ' runs toward −X and ends at pt. With pt = (0,0), mcdWidth = 200 and w = 120, the first
        ' case gives ps(0) = (200,−120) and ps(1) = (0,−120), and the second gives (0,−120) and
        ' (−200,−120).
        If ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
            ps(0).X = pt.X + mcdWidth
            ps(0).Y = pt.Y - wallWidth
            ps(1).X = pt.X
            ps(1).Y = pt.Y - wallWidth
            ps(2).X = ps(0).X
            ps(2).Y = pt.Y - CInt(wallWidth / 2)
            ps(3).X = ps(1).X
            ps(3).Y = ps(2).Y
            ps(4).X = ps(0).X
            ps(4).Y = pt.Y + CInt(wallWidth / 2)
            ps(5).X = pt.X
            ps(5).Y = ps(4).Y
            ps(6).X = pt.X + mcdWidth
            ps(6).Y = pt.Y + wallWidth
            ps(7).X = ps(1).X
            ps(7).Y = ps(6).Y
            ps(8).X = pt.X + mcdWidth
            ps(8).Y = pt.Y
            ps(9).X = pt.X
            ps(9).Y = pt.Y
        Else
            ps(0).X = pt.X
            ps(0).Y = pt.Y - wallWidth
            ps(1).X = pt.X - mcdWidth
            ps(1).Y = pt.Y - wallWidth
            ps(2).X = ps(0).X
            ps(2).Y = pt.Y - CInt(wallWidth / 2)
            ps(3).X = pt.X - mcdWidth
            ps(3).Y = pt.Y - CInt(wallWidth / 2)
            ps(4).X = pt.X
            ps(4).Y = pt.Y + CInt(wallWidth / 2)
            ps(5).X = pt.X - mcdWidth
            ps(5).Y = pt.Y + CInt(wallWidth / 2)
            ps(6).X = pt.X
            ps(6).Y = pt.Y + wallWidth
            ps(7).X = pt.X - mcdWidth
            ps(7).Y = pt.Y + wallWidth
            ps(8).X = pt.X
            ps(8).Y = pt.Y
            ps(9).X = pt.X - mcdWidth
            ps(9).Y = pt.Y
        End If
        ' All points are rotated about pt by the angle of the wall line, taking them from the
        ' axis-aligned frame into the wall's direction. pt itself does not move, so ps(9) (first
        ' case) or ps(8) (second case) stays equal to pt.
        Dim ang As Double
        ang = ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), ang, pt)
        Next
    End Sub

    ''' <summary>
    ''' 获取拱形智能门窗的轮廓点集合
    ''' </summary>
    Private Sub GetArcCPs(ByVal pt As PointDouble, _
                          ByVal Arc As ArcShape, _
                          ByVal fno As Integer, _
                          ByVal fid As Integer, _
                          ByRef ps() As CadLib.PointDouble)
        ' The component type comes from GetCurType() instead of a type parameter; -1 leaves ps
        ' untouched.
        If GetCurType() = -1 Then
            Exit Sub
        End If
        Dim len1, len2, ang As Double
        Dim Arcps() As PointDouble
        Dim alen As Integer
        Dim arcinfo() As Integer = Nothing
        ' The pub id is fetched through the fully qualified Func.DBOperationClass.GetPubId; only
        ' arcinfo(0), the opening length along the arc, is used afterwards.
        GetMapInfoById(Func.DBOperationClass.GetPubId(GetCurType()), arcinfo)
        If arcinfo Is Nothing Then
            Exit Sub
        End If
        alen = arcinfo(0)
        ' Half the wall ply, rounded half to even on assignment to Integer (250 gives 125).
        Dim b As Integer = GetWallPlyByFid(fno, fid) / 2
        ang = ComponentMath.GetArcAngleByLength(Arc.Radius, alen)
        ReDim Arcps(1)
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, Arcps)
        len1 = ComponentMath.GetTowLinesAngle(Arcps(0), pt, Arc.OriginPt)
        ' Here the arc's sweep is taken directly as EndAngle − StartAngle rather than measured
        ' between the computed end points.
        len2 = Arc.EndAngle - Arc.StartAngle
        Dim ang2 As Double
        ang2 = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(7)
        ' pt past the midpoint of the arc puts the span on the ang2 − ang side of pt; otherwise it
        ' goes on the ang2 + ang side. The four radii match those in GetArcDps.
        If len1 > len2 / 2 Then
            '逆时针
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(b / 2), ang2 - ang, ang2, Arcps)
            ps(0) = Arcps(0)
            ps(1) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + b, ang2 - ang, ang2, Arcps)
            ps(2) = Arcps(0)
            ps(3) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(b / 2), ang2 - ang, ang2, Arcps)
            ps(4) = Arcps(0)
            ps(5) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - b, ang2 - ang, ang2, Arcps)
            ps(6) = Arcps(0)
            ps(7) = Arcps(1)
        Else
            ' Each of the four calls in this branch passes the span in the same order, ang2 then
            ' ang2 + ang, so all pairs are taken with matching start and end.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + CInt(b / 2), ang2, ang2 + ang, Arcps)
            ps(0) = Arcps(0)
            ps(1) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + b, ang2, ang2 + ang, Arcps)
            ps(2) = Arcps(0)
            ps(3) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - CInt(b / 2), ang2, ang2 + ang, Arcps)
            ps(4) = Arcps(0)
            ps(5) = Arcps(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - b, ang2, ang2 + ang, Arcps)
            ps(6) = Arcps(0)
            ps(7) = Arcps(1)

        End If

    End Sub
    ''' <summary>
    ''' 获取平次的轮廓点集合
    ''' </summary>
    Private Sub GetPCpsByAngle(ByVal pt As PointDouble, _
                          ByVal linept1 As PointDouble, _
                          ByVal linept2 As PointDouble, _
                          ByVal fno As Integer, _
                          ByVal fid As Integer, _
                          ByVal flag As Integer, _
                          ByRef ps() As CadLib.PointDouble, _
                          ByVal type As Integer)
        ' type is the caller's component type; -1 returns before anything is resized.
        If type = -1 Then
            Exit Sub
        End If
        Dim hinfo() As Integer = Nothing

        ' hinfo supplies the dimensions read below by index; Nothing means no record for this
        ' type's pub id.
        GetMapInfoById(GetPubId(type), hinfo)
        If hinfo Is Nothing Then
            Exit Sub
        End If

        ' -1 from GetWallPlyByFid means no thickness is known for the wall (fno, fid).
        Dim b As Integer = GetWallPlyByFid(fno, fid)
        If b = -1 Then
            Exit Sub
        End If
        b = b / 2
        ' len1 (hinfo(0)) is the inner width along the wall and len2 (hinfo(2)) the wider width
        ' centred on it. len3 and len4 (hinfo(1), hinfo(3)) extend further on either side. len6 is
        ' hinfo(5), and len7 adds hinfo(4) to it.
        Dim len1 As Integer = hinfo(0)
        Dim len2 As Integer = hinfo(2)
        Dim len3 As Integer = hinfo(1)
        Dim len4 As Integer = hinfo(3)
        ' The overhang on each side: with len1 = 1000 and len2 = 1200 it is 100; an odd difference
        ' such as 201 gives 100.5, which rounds to 100.
        Dim len5 As Integer = (len2 - len1) / 2
        Dim len6 As Integer = hinfo(5)
        Dim len7 As Integer = hinfo(4) + hinfo(5)


        ' Fourteen points: (0..5) are three pairs across the wall at −b, 0 and +b; (6,7) widen the
        ' +b line by len5 per side. (8,9) sit len6 beyond (6,7), (10,11) extend the +b line by
        ' len3/len4, and (12,13) sit len7 beyond (10,11).
        ReDim ps(13)
        Dim cps() As PointDouble
        ReDim cps(1)
        cps(0) = linept1
        cps(1) = linept2

        ' MinPointToX may reorder the two wall endpoints. When it does, flag is negated to make up
        ' for the endpoints having been swapped, since the later rotation angle is taken from the
        ' reordered pair.
        ComponentMath.MinPointToX(cps)
        If Not ComponentMath.IsSamePoint(cps(0), linept1) Then
            flag = -flag
        End If

        ' Multiplying by flag mirrors every Y offset (b, len6, len7) to the other side of the wall
        ' line, while X offsets keep their sign. With b = 120 and flag = −1, ps(0).Y becomes pt.Y
        ' + 120.
        b = b * flag
        len6 = len6 * flag
        len7 = len7 * flag

        linept1 = cps(0)
        linept2 = cps(1)

        ' The two flag branches differ only in which side gets len3 and which gets len4. Any flag
        ' other than 1 takes the second branch.
        If flag = 1 Then


            ' As in GetCps, when MixPointToPoint returns linept1 the inner width len1 runs from pt
            ' toward +X. With pt = (0,0), b = 120, len1 = 1000, len5 = 100, len6 = 50, len3 = 300,
            ' len4 = 200 and len7 = 130, this gives ps(6) = (1100,120), ps(7) = (−100,120), ps(8)
            ' = (1100,170), ps(10) = (1400,120), ps(11) = (−300,120) and ps(12) = (1400,250).
            If ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + len1
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len3
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len4
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else

                ' Here the inner width ends at pt and runs toward −X: the even points sit at pt.X
                ' and the odd ones at pt.X − len1, so the same widening and extensions are applied
                ' around that span.
                ps(0).X = pt.X
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X - len1
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - len1
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len3
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len4
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        Else

            ' With flag not 1 the extensions trade sides: len4 goes on the +X end (ps(10)) and
            ' len3 on the −X end (ps(11)). The Y offsets are already negated by the sign applied
            ' to b, len6 and len7.
            If ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + len1
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len4
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len3
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else

                ' Same −X placement of the inner width as in the flag = 1 case, again with len4
                ' and len3 swapped for ps(10) and ps(11).
                ps(0).X = pt.X
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X - len1
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - len1
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len4
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len3
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        End If

        ' The rotation angle is taken from the reordered endpoints, and all fourteen points turn
        ' about pt into the wall's direction.
        Dim ang As Double
        ang = ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), ang, pt)
        Next
    End Sub
    ''' <summary>
    ''' 获取平次的轮廓点集合
    ''' </summary>
    Private Sub GetPCpsT(ByVal pt As PointDouble, _
                          ByVal linept1 As PointDouble, _
                          ByVal linept2 As PointDouble, _
                          ByVal fno As Integer, _
                          ByVal fid As Integer, _
                          ByVal flag As Integer, _
                          ByRef ps() As CadLib.PointDouble, _
                          ByVal type As Integer)
        ' This method uses the same lookups and the same point formulas as GetPCpsByAngle; len7
        ' sums the same two entries in the other order, so both return identical ps for identical
        ' arguments.
        If type = -1 Then
            Exit Sub
        End If
        Dim hinfo() As Integer = Nothing

        GetMapInfoById(GetPubId(type), hinfo)
        If hinfo Is Nothing Then
            Exit Sub
        End If

        ' A ply of -1 means no wall thickness, and ps stays as passed in.
        Dim b As Integer = GetWallPlyByFid(fno, fid)
        If b = -1 Then
            Exit Sub
        End If
        ' Half the ply rounds half to even on assignment, so 250 gives 125.
        b = b / 2
        Dim len1 As Integer = hinfo(0)
        Dim len2 As Integer = hinfo(2)
        Dim len3 As Integer = hinfo(1)
        Dim len4 As Integer = hinfo(3)
        ' Overhang per side of the wider span: (hinfo(2) − hinfo(0)) / 2, rounded on assignment to
        ' Integer.
        Dim len5 As Integer = (len2 - len1) / 2
        Dim len6 As Integer = hinfo(5)
        Dim len7 As Integer = hinfo(5) + hinfo(4)


        ReDim ps(13)
        Dim cps() As PointDouble
        ReDim cps(1)
        cps(0) = linept1
        cps(1) = linept2

        ' If MinPointToX swaps the endpoints, flag is negated to compensate, since the rotation
        ' angle is taken from the swapped pair.
        ComponentMath.MinPointToX(cps)
        If Not ComponentMath.IsSamePoint(cps(0), linept1) Then
            flag = -flag
        End If

        ' The sign of flag chooses which side of the wall line receives the Y offsets b, len6 and
        ' len7.
        b = b * flag
        len6 = len6 * flag
        len7 = len7 * flag

        linept1 = cps(0)
        linept2 = cps(1)

        ' flag = 1 puts len3 on the +X end and len4 on the −X end; any other value swaps them.
        If flag = 1 Then


            If ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + len1
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len3
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len4
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else

                ps(0).X = pt.X
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X - len1
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - len1
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len3
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len4
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        Else

            ' Mirrored-flag case: ps(10) is extended by len4 and ps(11) by len3.
            If ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + len1
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len4
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len3
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else

                ps(0).X = pt.X
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X - len1
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - len1
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len4
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len3
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        End If

        ' Points are rotated about pt by the angle of the reordered wall line.
        Dim ang As Double
        ang = ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), ang, pt)
        Next
    End Sub

    ''' <summary>
    ''' 获取矩形梁孔局轮廓点集合
    ''' </summary>
    Private Sub GetRectLPCps(ByVal pt As PointDouble, _
                          ByVal linept1 As PointDouble, _
                          ByVal linept2 As PointDouble, _
                          ByVal fno As Integer, _
                          ByVal fid As Integer, _
                          ByVal flag As Integer, _
                          ByRef ps() As CadLib.PointDouble, _
                          ByVal type As Integer)
        ' type -1 means nothing to outline; ps is left as passed in.
        If type = -1 Then
            Exit Sub
        End If
        Dim hinfo() As Integer = Nothing

        ' hinfo is read with a different index mapping from the two methods above, so the same
        ' record layout gives different dimensions here.
        GetMapInfoById(GetPubId(type), hinfo)
        If hinfo Is Nothing Then
            Exit Sub
        End If

        Dim b As Integer = GetWallPlyByFid(fno, fid)
        If b = -1 Then
            Exit Sub
        End If
        b = b / 2
        ' len1 = hinfo(0) is the inner width, len2 = hinfo(4) the wider width, len3 = hinfo(5) and
        ' len4 = hinfo(3) the side extensions. len6 = hinfo(1) and len7 = hinfo(1) + hinfo(2) are
        ' the offsets away from the wall line.
        Dim len1 As Integer = hinfo(0)
        Dim len2 As Integer = hinfo(4)
        Dim len3 As Integer = hinfo(5)
        Dim len4 As Integer = hinfo(3)
        ' For example, hinfo(0) = 800 and hinfo(4) = 1000 give 100 of widening per side.
        Dim len5 As Integer = (len2 - len1) / 2
        Dim len6 As Integer = hinfo(1)
        Dim len7 As Integer = hinfo(1) + hinfo(2)


        ReDim ps(13)
        Dim cps() As PointDouble
        ReDim cps(1)
        cps(0) = linept1
        cps(1) = linept2

        ' Endpoints are reordered by MinPointToX, and flag flips when they were swapped, so the
        ' rotation taken from the new order is matched by mirrored Y offsets.
        ComponentMath.MinPointToX(cps)
        If Not ComponentMath.IsSamePoint(cps(0), linept1) Then
            flag = -flag
        End If

        b = b * flag
        len6 = len6 * flag
        len7 = len7 * flag

        linept1 = cps(0)
        linept2 = cps(1)

        ' Opposite to the two methods above: here flag = 1 puts len4 on the +X end (ps(10)) and
        ' len3 on the −X end (ps(11)).
        If flag = 1 Then


            If ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + len1
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len4
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len3
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else

                ps(0).X = pt.X
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X - len1
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - len1
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len4
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len3
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        Else

            ' With flag not 1 the extensions go the other way: len3 on +X and len4 on −X, while
            ' the Y offsets are already mirrored by the sign applied to b, len6 and len7.
            If ComponentMath.IsSamePoint(MixPointToPoint(pt, linept1, linept2), linept1) Then
                ps(0).X = pt.X + len1
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = pt.X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len3
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len4
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            Else

                ' Inner width runs toward −X, ending at pt, with len3 and len4 placed as in the
                ' case above.
                ps(0).X = pt.X
                ps(0).Y = pt.Y - b
                ps(1).X = pt.X - len1
                ps(1).Y = pt.Y - b
                ps(2).X = ps(0).X
                ps(2).Y = pt.Y
                ps(3).X = pt.X - len1
                ps(3).Y = pt.Y
                ps(4).X = ps(0).X
                ps(4).Y = pt.Y + b
                ps(5).X = ps(3).X
                ps(5).Y = ps(4).Y
                ps(6).X = ps(4).X + len5
                ps(6).Y = ps(4).Y
                ps(7).X = ps(5).X - len5
                ps(7).Y = ps(6).Y
                ps(8).X = ps(6).X
                ps(8).Y = ps(6).Y + len6
                ps(9).X = ps(7).X
                ps(9).Y = ps(8).Y

                ps(10).X = ps(6).X + len3
                ps(10).Y = ps(6).Y
                ps(11).X = ps(7).X - len4
                ps(11).Y = ps(7).Y
                ps(12).X = ps(10).X
                ps(12).Y = ps(10).Y + len7
                ps(13).X = ps(11).X
                ps(13).Y = ps(12).Y
            End If
        End If

        ' Final rotation about pt into the direction of the reordered wall line, as in the other
        ' straight-wall methods.
        Dim ang As Double
        ang = ComponentMath.GetLineAngle(linept2, linept1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), ang, pt)
        Next
    End Sub
End Class
