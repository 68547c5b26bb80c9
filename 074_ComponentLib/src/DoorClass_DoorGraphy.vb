' Builds the 14 outline points of a door component set into a wall, either on an arc wall or on a
' straight wall segment. Each builder looks up the component's integer dimension array through
' DBOperationClass by its type and finds half the wall thickness. It then lays the points out in
' pairs, one point for each side of the opening, working from the inner wall face outward. Arc
' builders put each pair on a concentric arc centred on the middle of the given angle span.
' Straight builders place points in a local frame around an anchor on the wall line, then rotate
' them all onto the wall's direction. Every builder returns through ByRef ps and exits with ps
' unchanged when a lookup fails.
Imports CadLib
Imports Func

Partial Public Class DoorClass
    Inherits BaseComponet

#Region "Arc"

    ''' <summary>
    ''' Arc-wall layout. Each pair comes from one GetArcTowPs call at one radius, over an angle
    ''' range centred on midAngle.
    ''' </summary>
    Private Sub GetArcTXRPCps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        Dim bayLen As Integer
        Dim rear_arch_len As Integer
        Dim sill_arch_len As Integer
        Dim arcAngle As Double
        Dim step_angle As Double
        Dim sill_len, sill_len_right As Double
        Dim ZCangle As Double
        Dim midAngle As Double
        Dim halfAngle As Double
        Dim tmpps() As PointDouble

        ' map is the dimension array for the component type. A missing record ends the call before
        ' ps is resized, so callers cannot rely on ps having 14 entries.
        Dim map() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), map)
        If map Is Nothing Then Exit Sub
        ' -1 marks a wall whose thickness could not be found. The halving uses CInt, which rounds
        ' half to even, so 245 gives 122 while 247 gives 124.
        Dim wallply As Integer = GetWallPlyByFid(wallfno, wallfid)
        If wallply = -1 Then Exit Sub
        wallply = CInt(wallply / 2)
        bayLen = map(1)
        rear_arch_len = map(2)
        sill_arch_len = map(4) + map(2)
        ' arcAngle is the angle covered by the opening length map(1) at this radius. Every side
        ' extension below becomes an angle by scaling a length with arcAngle/map(1), so map(1)
        ' must be non-zero.
        arcAngle = ComponentMath.GetArcAngleByLength(radius, bayLen)
        ' step_angle adds half of map(0)-map(1) on each side, so pair 6/7 spans
        ' arcAngle*map(0)/map(1). With map(0)=1200 and map(1)=1000 that is 1.2 times the opening's
        ' angle, whichever radius the pair is placed on.
        step_angle = (map(0) - map(1)) / 2 / map(1) * arcAngle
        ' The left extension reaches map(3) past the step. The right one uses the fixed 100
        ' instead, so pair 10/11 is asymmetric unless map(3) equals 100.
        sill_len = ((map(0) - map(1)) / 2 + map(3)) / map(1) * arcAngle
        sill_len_right = ((map(0) - map(1)) / 2 + 100) / map(1) * arcAngle
        ' ZCangle makes pairs 8/9 and 12/13 span a length of map(5) in proportion to map(1). If
        ' map(5) is smaller than map(1), the value is negative and those pairs are narrower than
        ' the opening.
        ZCangle = (map(5) - map(1)) / 2 / map(1) * arcAngle
        ' Only the middle of the span is used, so the opening width comes from map(1), not from
        ' endAngle-startAngle. The angles are averaged as given: 0.2 and 0.6 centre at 0.4, and a
        ' span written as 6.0 to 0.4 centres at 3.2.
        midAngle = (endAngle + startAngle) / 2
        halfAngle = arcAngle / 2

        ' Slots are filled outward: 0/1 inner face, 2/3 wall centre, 4/5 outer face, 6/7 outer
        ' face widened, 8/9 map(2) beyond the outer face, 10/11 outer face with unequal ends,
        ' 12/13 map(2)+map(4) beyond the outer face.
        ReDim ps(13)
        ReDim tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius - wallply, midAngle - halfAngle, midAngle + halfAngle, tmpps)
        ps(0) = tmpps(0)
        ps(1) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius, midAngle - halfAngle, midAngle + halfAngle, tmpps)
        ps(2) = tmpps(0)
        ps(3) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply, midAngle - halfAngle, midAngle + halfAngle, tmpps)
        ps(4) = tmpps(0)
        ps(5) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply, midAngle - halfAngle - step_angle, midAngle + halfAngle + step_angle, tmpps)
        ps(6) = tmpps(0)
        ps(7) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply + rear_arch_len, midAngle - halfAngle - ZCangle, midAngle + halfAngle + ZCangle, tmpps)
        ps(8) = tmpps(0)
        ps(9) = tmpps(1)
        ' This is the only pair whose two ends are extended by different angles.
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply, midAngle - halfAngle - sill_len, midAngle + halfAngle + sill_len_right, tmpps)
        ps(10) = tmpps(0)
        ps(11) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply + sill_arch_len, midAngle - halfAngle - ZCangle, midAngle + halfAngle + ZCangle, tmpps)
        ps(12) = tmpps(0)
        ps(13) = tmpps(1)

    End Sub

    ''' <summary>
    ''' Same arc layout as GetArcTXRPCps, except that the right end of pair 10/11 extends by map(6)
    ''' instead of a fixed 100. map therefore needs at least seven entries.
    ''' </summary>
    Private Sub GetArcTXDPCps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        Dim bayLen As Integer
        Dim rear_arch_len As Integer
        Dim sill_arch_len As Integer
        Dim arcAngle As Double
        Dim step_angle As Double
        Dim sill_len, sill_len_right As Double
        Dim ZCangle As Double
        Dim midAngle As Double
        Dim halfAngle As Double
        Dim tmpps() As PointDouble

        Dim map() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), map)
        If map Is Nothing Then Exit Sub
        Dim wallply As Integer = GetWallPlyByFid(wallfno, wallfid)
        If wallply = -1 Then Exit Sub
        ' Same rounding as above: the wall thickness is halved and rounded half to even.
        wallply = CInt(wallply / 2)
        bayLen = map(1)
        rear_arch_len = map(2)
        sill_arch_len = map(2) + map(4)
        arcAngle = ComponentMath.GetArcAngleByLength(radius, bayLen)
        step_angle = (map(0) - map(1)) / 2 / map(1) * arcAngle
        sill_len = ((map(0) - map(1)) / 2 + map(3)) / map(1) * arcAngle
        ' map(6) replaces the constant 100. With map(0)=1200, map(1)=1000 and map(6)=150, the
        ' right extension is (100+150)/1000 = 0.25 of arcAngle.
        sill_len_right = ((map(0) - map(1)) / 2 + map(6)) / map(1) * arcAngle
        ZCangle = (map(5) - map(1)) / 2 / map(1) * arcAngle
        midAngle = (endAngle + startAngle) / 2
        halfAngle = arcAngle / 2

        ReDim ps(13)
        ReDim tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius - wallply, midAngle - halfAngle, midAngle + halfAngle, tmpps)
        ps(0) = tmpps(0)
        ps(1) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius, midAngle - halfAngle, midAngle + halfAngle, tmpps)
        ps(2) = tmpps(0)
        ps(3) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply, midAngle - halfAngle, midAngle + halfAngle, tmpps)
        ps(4) = tmpps(0)
        ps(5) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply, midAngle - halfAngle - step_angle, midAngle + halfAngle + step_angle, tmpps)
        ps(6) = tmpps(0)
        ps(7) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply + rear_arch_len, midAngle - halfAngle - ZCangle, midAngle + halfAngle + ZCangle, tmpps)
        ps(8) = tmpps(0)
        ps(9) = tmpps(1)
        ' The left end uses the map(3) reach and the right end the map(6) reach.
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply, midAngle - halfAngle - sill_len, midAngle + halfAngle + sill_len_right, tmpps)
        ps(10) = tmpps(0)
        ps(11) = tmpps(1)
        ComponentMath.GetArcTowPs(OriginPt, radius + wallply + sill_arch_len, midAngle - halfAngle - ZCangle, midAngle + halfAngle + ZCangle, tmpps)
        ps(12) = tmpps(0)
        ps(13) = tmpps(1)

    End Sub

#End Region

#Region "GetLPPs"
    ''' <summary>
    ''' Straight-wall layout with unequal ends. EnsurCritical turns the midpoint of the two given
    ''' points into an anchor on the wall's first segment. Points are placed in a frame where the
    ''' wall runs along X, with +Y outward for flag = 1, and are then rotated about the anchor.
    ''' </summary>
    Private Sub GetLPCps(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, ByVal type As Integer, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        Dim rotangle As Double
        Dim bayLen As Integer
        Dim sillLen As Integer
        Dim wexps_tmp As GraphicsBlock
        Dim pstmp As PointDouble = Nothing
        Dim wexpsFar As PointDouble
        Dim lp As GraphyRec
        Dim map() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), map)
        If map Is Nothing Then Exit Sub
        ' The wall object must be a PolyLineBlock with at least two points, or the CType and
        ' indexing below throw. Only its first segment is used.
        wexps_tmp = CadObj.GetObjValue(wallfno, wallfid)
        lp = New GraphyRec
        ' lp supplies the wall's own type, whose map1(0) is the full thickness. Unlike the arc
        ' builders, thickness here comes from the wall type's dimension array, not from
        ' GetWallPlyByFid.
        CadObj.GetRecByfid(wallfno, wallfid, lp)
        Dim map1() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(lp.type), map1)
        If map1 Is Nothing Then Exit Sub
        Dim wallply As Integer = CInt(map1(0) / 2) '获取墙厚
        wexpsFar = New PointDouble
        ' The midpoint is rounded to whole units with CInt, half to even. CInt throws
        ' OverflowException for values outside the Integer range.
        wexpsFar.X = CInt((PointDouble.X + PointDouble1.X) / 2)
        wexpsFar.Y = CInt((PointDouble.Y + PointDouble1.Y) / 2)
        Dim ed1, ed2 As PointDouble
        ed1 = CType(wexps_tmp, PolyLineBlock).ps(0)
        ed2 = CType(wexps_tmp, PolyLineBlock).ps(1)

        '目标直线垂直于Y轴 那么排序点集
        Dim epsss(1) As PointDouble
        ' Sorting the two ends fixes which one becomes ed1, so the final rotation does not depend
        ' on the order in which the polyline stores them.
        epsss(0) = ed1
        epsss(1) = ed2
        ComponentMath.MinPointToX(epsss)
        ed1 = epsss(0)
        ed2 = epsss(1)
        ' pstmp is both the origin of the local layout and the centre of the final rotation.
        pstmp = EnsurCritical(wexpsFar, ed1, ed2)
        Dim window_len, bay_len, rear_arch_len, sill_len, bayWid As Integer

        ' Example: map = {1500, 300, 100, 200, 1800, 150}, wall thickness 240, pstmp (0,0), flag =
        ' 1. Then window_len is 750 and rear_arch_len is 150, giving ps(0) = (750,-120), ps(4) =
        ' (750,120), ps(6) = (900,120), ps(8) = (900,420), ps(10) = (1100,120), ps(11) =
        ' (-1050,120) and ps(12) = (1100,520).
        window_len = CInt(map(0) / 2)
        bay_len = map(4)
        sill_len = map(5)
        bayWid = map(3)
        ' Half of map(4)-map(0), without Math.Abs, so a map(4) smaller than map(0) moves pair 6/7
        ' inward instead of outward.
        rear_arch_len = CInt((bay_len - map(0)) / 2)
        bayLen = map(1)
        sillLen = map(1) + map(2)

        ' Multiplying by flag moves every offset across the wall, so with flag = -1 the outer
        ' pairs land on the -Y side of the anchor. Any other value would also scale those offsets.
        wallply *= flag
        bayLen *= flag
        sillLen *= flag
        ReDim ps(13)
        ' The branches differ only in which end of pair 10/11 gets bayWid (map(3)) and which gets
        ' sill_len (map(5)). The swap makes the flag = -1 outline a half-turn of the flag = 1
        ' outline about pstmp rather than a reflection.
        If flag = 1 Then
            ps(0).x = pstmp.x + window_len
            ps(0).y = pstmp.y - wallply
            ps(1).x = pstmp.x - window_len
            ps(1).y = pstmp.y - wallply
            ps(2).x = ps(0).x
            ps(2).y = pstmp.y
            ps(3).x = pstmp.x - window_len
            ps(3).y = pstmp.y
            ps(4).x = ps(0).x
            ps(4).y = pstmp.y + wallply
            ps(5).x = ps(3).x
            ps(5).y = ps(4).y
            ' Pairs 6/7 and 10/11 lie on the outer face line. Pairs 8/9 and 12/13 stand straight
            ' out from them by bayLen and sillLen.
            ps(6).x = ps(4).x + rear_arch_len
            ps(6).y = ps(4).y
            ps(7).x = ps(5).x - rear_arch_len
            ps(7).y = ps(6).y
            ps(8).x = ps(6).x
            ps(8).y = ps(6).y + bayLen
            ps(9).x = ps(7).x
            ps(9).y = ps(8).y
            ps(10).x = ps(6).x + bayWid
            ps(10).y = ps(6).y
            ps(11).x = ps(7).x - sill_len
            ps(11).y = ps(7).y
            ps(12).x = ps(10).x
            ps(12).y = ps(10).y + sillLen
            ps(13).x = ps(11).x
            ps(13).y = ps(12).y
        Else
            ps(0).x = pstmp.x + window_len
            ps(0).y = pstmp.y - wallply
            ps(1).x = pstmp.x - window_len
            ps(1).y = pstmp.y - wallply
            ps(2).x = ps(0).x
            ps(2).y = pstmp.y
            ps(3).x = pstmp.x - window_len
            ps(3).y = pstmp.y
            ps(4).x = ps(0).x
            ps(4).y = pstmp.y + wallply
            ps(5).x = ps(3).x
            ps(5).y = ps(4).y
            ps(6).x = ps(4).x + rear_arch_len
            ps(6).y = ps(4).y
            ps(7).x = ps(5).x - rear_arch_len
            ps(7).y = ps(6).y
            ps(8).x = ps(6).x
            ps(8).y = ps(6).y + bayLen
            ps(9).x = ps(7).x
            ps(9).y = ps(8).y
            ps(10).x = ps(6).x + sill_len
            ps(10).y = ps(6).y
            ps(11).x = ps(7).x - bayWid
            ps(11).y = ps(7).y
            ps(12).x = ps(10).x
            ps(12).y = ps(10).y + sillLen
            ps(13).x = ps(11).x
            ps(13).y = ps(12).y
        End If

        ' The layout was built as if the wall ran along X. Rotating each point about pstmp by the
        ' angle GetLineAngle gives for the sorted ends lays it onto the actual wall.
        rotangle = ComponentMath.GetLineAngle(ed2, ed1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), rotangle, pstmp)
        Next
    End Sub
    ''' <summary>
    ''' Gives the same points as GetLPCps for the same map and wall. bayWid is map(3), the other end
    ''' reaches map(5), and the outer pair sits map(1)+map(2) out. Only the local names differ.
    ''' </summary>
    Private Sub GetRPCps(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, ByVal type As Integer, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        Dim rotangle As Double
        Dim bayLen As Integer
        Dim rightArchLen As Integer
        Dim wexps_tmp As GraphicsBlock
        Dim pstmp As PointDouble = Nothing
        Dim wexpsFar As PointDouble
        Dim lp As GraphyRec
        Dim map() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), map)
        If map Is Nothing Then Exit Sub
        wexps_tmp = CadObj.GetObjValue(wallfno, wallfid)
        lp = New GraphyRec
        CadObj.GetRecByfid(wallfno, wallfid, lp)
        Dim map1() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(lp.type), map1)
        If map1 Is Nothing Then Exit Sub
        ' Full thickness from the wall type's first dimension, halved with CInt.
        Dim wallply As Integer = CInt(map1(0) / 2) '获取墙厚
        wexpsFar = New PointDouble
        wexpsFar.X = CInt((PointDouble.X + PointDouble1.X) / 2)
        wexpsFar.Y = CInt((PointDouble.Y + PointDouble1.Y) / 2)
        Dim ed1, ed2 As PointDouble
        ed1 = CType(wexps_tmp, PolyLineBlock).ps(0)
        ed2 = CType(wexps_tmp, PolyLineBlock).ps(1)

        '目标直线垂直于Y轴 那么排序点集
        Dim epsss(1) As PointDouble
        epsss(0) = ed1
        epsss(1) = ed2
        ComponentMath.MinPointToX(epsss)
        ed1 = epsss(0)
        ed2 = epsss(1)
        ' Anchor and rotation centre, as in GetLPCps.
        pstmp = EnsurCritical(wexpsFar, ed1, ed2)
        Dim window_len, bay_len, rear_arch_len, bayWid, sillLen As Integer

        window_len = CInt(map(0) / 2)
        bay_len = map(4)
        bayWid = map(3)
        sillLen = map(5)
        ' Not absolute: with map(4)=1800 and map(0)=1500 each side steps 150 out, but a smaller
        ' map(4) steps in.
        rear_arch_len = CInt((bay_len - map(0)) / 2)
        bayLen = map(1)
        rightArchLen = map(1) + map(2)
        ' Negating these with flag = -1 mirrors every offset across the wall line.
        wallply *= flag
        bayLen *= flag
        rightArchLen *= flag
        ReDim ps(13)

        ' As in GetLPCps, the branches only swap which end of pair 10/11 gets map(3) and which
        ' gets map(5), keeping the flagged outline a half-turn of the other.
        If flag = 1 Then
            ps(0).x = pstmp.x + window_len
            ps(0).y = pstmp.y - wallply
            ps(1).x = pstmp.x - window_len
            ps(1).y = pstmp.y - wallply
            ps(2).x = ps(0).x
            ps(2).y = pstmp.y
            ps(3).x = pstmp.x - window_len
            ps(3).y = pstmp.y
            ps(4).x = ps(0).x
            ps(4).y = pstmp.y + wallply
            ps(5).x = ps(3).x
            ps(5).y = ps(4).y
            ps(6).x = ps(4).x + rear_arch_len
            ps(6).y = ps(4).y
            ps(7).x = ps(5).x - rear_arch_len
            ps(7).y = ps(6).y
            ps(8).x = ps(6).x
            ps(8).y = ps(6).y + bayLen
            ps(9).x = ps(7).x
            ps(9).y = ps(8).y
            ps(10).x = ps(6).x + bayWid
            ps(10).y = ps(6).y
            ps(11).x = ps(7).x - sillLen
            ps(11).y = ps(7).y
            ps(12).x = ps(10).x
            ps(12).y = ps(10).y + rightArchLen
            ps(13).x = ps(11).x
            ps(13).y = ps(12).y
        Else
            ps(0).x = pstmp.x + window_len
            ps(0).y = pstmp.y - wallply
            ps(1).x = pstmp.x - window_len
            ps(1).y = pstmp.y - wallply
            ps(2).x = ps(0).x
            ps(2).y = pstmp.y
            ps(3).x = pstmp.x - window_len
            ps(3).y = pstmp.y
            ps(4).x = ps(0).x
            ps(4).y = pstmp.y + wallply
            ps(5).x = ps(3).x
            ps(5).y = ps(4).y
            ps(6).x = ps(4).x + rear_arch_len
            ps(6).y = ps(4).y
            ps(7).x = ps(5).x - rear_arch_len
            ps(7).y = ps(6).y
            ps(8).x = ps(6).x
            ps(8).y = ps(6).y + bayLen
            ps(9).x = ps(7).x
            ps(9).y = ps(8).y
            ps(10).x = ps(6).x + sillLen
            ps(10).y = ps(6).y
            ps(11).x = ps(7).x - bayWid
            ps(11).y = ps(7).y
            ps(12).x = ps(10).x
            ps(12).y = ps(10).y + rightArchLen
            ps(13).x = ps(11).x
            ps(13).y = ps(12).y
        End If

        ' Each point is turned about the anchor onto the wall's direction.
        rotangle = ComponentMath.GetLineAngle(ed2, ed1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), rotangle, pstmp)
        Next
    End Sub
#End Region

#Region "GetTXP"
    ''' <summary>
    ''' Symmetric straight-wall layout. It needs no flag branch because both ends extend equally, so
    ''' negating the Y offsets alone mirrors it. The opening width comes from map(1) here, not
    ''' map(0).
    ''' </summary>
    Private Sub GetTXPCps(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, ByVal type As Integer, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        Dim rotangle As Double
        Dim bayLen As Integer
        Dim bayWid As Integer
        Dim wexps_tmp As GraphicsBlock
        Dim pstmp As PointDouble = Nothing
        Dim wexpsFar As PointDouble
        Dim lp As GraphyRec
        Dim map() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), map)
        If map Is Nothing Then Exit Sub
        wexps_tmp = CadObj.GetObjValue(wallfno, wallfid)
        lp = New GraphyRec
        CadObj.GetRecByfid(wallfno, wallfid, lp)
        Dim map1() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(lp.type), map1)
        If map1 Is Nothing Then Exit Sub
        ' Half the wall type's full thickness, rounded half to even.
        Dim wallply As Integer = CInt(map1(0) / 2) '获取墙厚
        wexpsFar = New PointDouble
        wexpsFar.X = CInt((PointDouble.X + PointDouble1.X) / 2)
        wexpsFar.Y = CInt((PointDouble.Y + PointDouble1.Y) / 2)
        Dim ed1, ed2 As PointDouble
        ed1 = CType(wexps_tmp, PolyLineBlock).ps(0)
        ed2 = CType(wexps_tmp, PolyLineBlock).ps(1)

        '目标直线垂直于Y轴 那么排序点集
        Dim epsss(1) As PointDouble
        epsss(0) = ed1
        epsss(1) = ed2
        ComponentMath.MinPointToX(epsss)
        ed1 = epsss(0)
        ed2 = epsss(1)
        ' Anchor and rotation centre for all 14 points.
        pstmp = EnsurCritical(wexpsFar, ed1, ed2)
        Dim window_len, bay_len, rear_arch_len, sill_len As Integer

        window_len = CInt(map(1) / 2)
        bay_len = map(0)
        sill_len = map(2)
        ' Math.Abs keeps the step outward whichever of map(0) and map(1) is larger. map(0)=1200
        ' and map(1)=1500 give CInt(-150) = -150, then 150.
        rear_arch_len = Math.Abs(CInt((bay_len - map(1)) / 2))
        ' Pair 8/9 sits map(4) out and pair 12/13 sits map(3)+map(4) out from the outer face. flag
        ' negates both along with the wall offset.
        bayLen = map(4)
        bayWid = map(3) + map(4)
        wallply *= flag
        bayLen *= flag
        bayWid *= flag
        ReDim ps(13)
        ps(0).X = pstmp.X + window_len
        ps(0).Y = pstmp.Y - wallply
        ps(1).X = pstmp.X - window_len
        ps(1).Y = pstmp.Y - wallply
        ps(2).X = ps(0).X
        ps(2).Y = pstmp.Y
        ps(3).X = pstmp.X - window_len
        ps(3).Y = pstmp.Y
        ps(4).X = ps(0).X
        ps(4).Y = pstmp.Y + wallply
        ps(5).X = ps(3).X
        ps(5).Y = ps(4).Y
        ps(6).X = ps(4).X + rear_arch_len
        ps(6).Y = ps(4).Y
        ps(7).X = ps(5).X - rear_arch_len
        ps(7).Y = ps(6).Y
        ' Pairs 8/9 and 12/13 are centred on the anchor, half of map(2) to each side, not measured
        ' from pairs 6/7.
        ps(8).X = pstmp.X + sill_len / 2
        ps(8).Y = ps(6).Y + bayLen
        ps(9).X = pstmp.X - sill_len / 2
        ps(9).Y = ps(8).Y
        ' Pair 10/11 always reaches a fixed 100 beyond pairs 6/7 on both ends.
        ps(10).X = ps(6).X + 100
        ps(10).Y = ps(6).Y
        ps(11).X = ps(7).X - 100
        ps(11).Y = ps(7).Y
        ps(12).X = ps(8).X
        ps(12).Y = ps(10).Y + bayWid
        ps(13).X = ps(9).X
        ps(13).Y = ps(12).Y
        ' The frame is rotated about the anchor by the wall's angle, as in the other straight
        ' builders.
        rotangle = ComponentMath.GetLineAngle(ed2, ed1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), rotangle, pstmp)
        Next
    End Sub
    ''' <summary>
    ''' Like GetTXPCps but with one long end: pair 10/11 gets map(5) at one end and 100 at the
    ''' other. Pair 8/9 is map(2) out and pair 12/13 is map(2)+map(3) out, both centred on the
    ''' anchor with total width map(4).
    ''' </summary>
    Private Sub GetTXLPCps(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, ByVal type As Integer, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        Dim rotangle As Double
        Dim bayLen As Integer
        Dim sillLen As Integer
        Dim wexps_tmp As GraphicsBlock
        Dim pstmp As PointDouble = Nothing
        Dim wexpsFar As PointDouble
        Dim lp As GraphyRec
        Dim map() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), map)
        If map Is Nothing Then Exit Sub
        wexps_tmp = CadObj.GetObjValue(wallfno, wallfid)
        lp = New GraphyRec
        CadObj.GetRecByfid(wallfno, wallfid, lp)
        Dim map1() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(lp.type), map1)
        If map1 Is Nothing Then Exit Sub
        Dim wallply As Integer = CInt(map1(0) / 2) '获取墙厚
        wexpsFar = New PointDouble
        wexpsFar.X = CInt((PointDouble.X + PointDouble1.X) / 2)
        wexpsFar.Y = CInt((PointDouble.Y + PointDouble1.Y) / 2)
        Dim ed1, ed2 As PointDouble
        ed1 = CType(wexps_tmp, PolyLineBlock).ps(0)
        ed2 = CType(wexps_tmp, PolyLineBlock).ps(1)

        '目标直线垂直于Y轴 那么排序点集
        Dim epsss(1) As PointDouble
        epsss(0) = ed1
        epsss(1) = ed2
        ComponentMath.MinPointToX(epsss)
        ed1 = epsss(0)
        ed2 = epsss(1)
        pstmp = EnsurCritical(wexpsFar, ed1, ed2)
        Dim window_len, bay_len, rear_arch_len, sill_len, bayWid As Integer

        window_len = CInt(map(1) / 2)
        bay_len = map(0)
        bayWid = map(5)
        sill_len = map(4)
        ' Made non-negative, so the step is outward for either ordering of map(0) and map(1).
        rear_arch_len = Math.Abs(CInt((bay_len - map(1)) / 2))
        bayLen = map(2)
        sillLen = map(2) + map(3)
        ' Negates the wall and outer offsets for flag = -1, putting the outer pairs on the other
        ' face.
        wallply *= flag
        bayLen *= flag
        sillLen *= flag
        ReDim ps(13)
        ' For flag = 1 the map(5) extension is on the -X end (ps(11)). For other flag values it
        ' moves to ps(10), so the mirrored outline keeps the same handedness.
        If flag = 1 Then
            ps(0).X = pstmp.X + window_len
            ps(0).Y = pstmp.Y - wallply
            ps(1).X = pstmp.X - window_len
            ps(1).Y = pstmp.Y - wallply
            ps(2).X = ps(0).X
            ps(2).Y = pstmp.Y
            ps(3).X = pstmp.X - window_len
            ps(3).Y = pstmp.Y
            ps(4).X = ps(0).X
            ps(4).Y = pstmp.Y + wallply
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + rear_arch_len
            ps(6).Y = ps(4).Y
            ps(7).X = ps(5).X - rear_arch_len
            ps(7).Y = ps(6).Y
            ' Half of map(4) each side of the anchor, independent of window_len and the step.
            ps(8).X = pstmp.X + sill_len / 2
            ps(8).Y = ps(6).Y + bayLen
            ps(9).X = pstmp.X - sill_len / 2
            ps(9).Y = ps(8).Y
            ps(10).X = ps(6).X + 100
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - bayWid
            ps(11).Y = ps(7).Y
            ps(12).X = ps(8).X
            ps(12).Y = ps(10).Y + sillLen
            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y
        Else
            ps(0).X = pstmp.X + window_len
            ps(0).Y = pstmp.Y - wallply
            ps(1).X = pstmp.X - window_len
            ps(1).Y = pstmp.Y - wallply
            ps(2).X = ps(0).X
            ps(2).Y = pstmp.Y
            ps(3).X = pstmp.X - window_len
            ps(3).Y = pstmp.Y
            ps(4).X = ps(0).X
            ps(4).Y = pstmp.Y + wallply
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + rear_arch_len
            ps(6).Y = ps(4).Y
            ps(7).X = ps(5).X - rear_arch_len
            ps(7).Y = ps(6).Y
            ps(8).X = pstmp.X + sill_len / 2
            ps(8).Y = ps(6).Y + bayLen
            ps(9).X = pstmp.X - sill_len / 2
            ps(9).Y = ps(8).Y
            ps(10).X = ps(6).X + bayWid
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - 100
            ps(11).Y = ps(7).Y
            ps(12).X = ps(8).X
            ps(12).Y = ps(10).Y + sillLen
            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y
        End If

        ' Rotation about the anchor aligns the built frame with the wall segment.
        rotangle = ComponentMath.GetLineAngle(ed2, ed1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), rotangle, pstmp)
        Next
    End Sub
    ''' <summary>
    ''' Counterpart of GetTXLPCps with the long end on the other side. For flag = 1, ps(10) extends
    ''' by map(3) and ps(11) by 100, and the else branch swaps them. The outer pairs sit map(2) and
    ''' map(2)+map(4) out with width map(5).
    ''' </summary>
    Private Sub GetTXRPCps(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, ByVal type As Integer, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)
        Dim rotangle As Double
        Dim bayLen As Integer
        Dim sillLen As Integer
        Dim wexps_tmp As GraphicsBlock
        Dim pstmp As PointDouble = Nothing
        Dim wexpsFar As PointDouble
        Dim lp As GraphyRec
        Dim map() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), map)
        If map Is Nothing Then Exit Sub
        wexps_tmp = CadObj.GetObjValue(wallfno, wallfid)
        lp = New GraphyRec
        CadObj.GetRecByfid(wallfno, wallfid, lp)
        Dim map1() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(lp.type), map1)
        If map1 Is Nothing Then Exit Sub
        Dim wallply As Integer = CInt(map1(0) / 2) '获取墙厚
        wexpsFar = New PointDouble
        wexpsFar.X = CInt((PointDouble.X + PointDouble1.X) / 2)
        wexpsFar.Y = CInt((PointDouble.Y + PointDouble1.Y) / 2)
        Dim ed1, ed2 As PointDouble
        ed1 = CType(wexps_tmp, PolyLineBlock).ps(0)
        ed2 = CType(wexps_tmp, PolyLineBlock).ps(1)

        '目标直线垂直于Y轴 那么排序点集
        Dim epsss(1) As PointDouble
        epsss(0) = ed1
        epsss(1) = ed2
        ComponentMath.MinPointToX(epsss)
        ed1 = epsss(0)
        ed2 = epsss(1)
        pstmp = EnsurCritical(wexpsFar, ed1, ed2)
        Dim window_len, bay_len, rear_arch_len, sill_len, rightArchLen As Integer

        ' The opening half-width is half of map(1), rounded half to even.
        window_len = CInt(map(1) / 2)
        bay_len = map(0)
        rightArchLen = map(3)
        sill_len = map(5)
        ' With map(0)=1800 and map(1)=1500, each side steps out 150 beyond the opening half-width
        ' of 750.
        rear_arch_len = Math.Abs(CInt((bay_len - map(1)) / 2))
        bayLen = map(2)
        sillLen = map(2) + map(4)
        ' flag = -1 flips the wall, pair 8/9 and pair 12/13 offsets to the other side.
        wallply *= flag
        bayLen *= flag
        sillLen *= flag
        ReDim ps(13)
        ' The branches swap only which end of pair 10/11 gets rightArchLen (map(3)) and which gets
        ' the fixed 100.
        If flag = 1 Then
            ps(0).X = pstmp.X + window_len
            ps(0).Y = pstmp.Y - wallply
            ps(1).X = pstmp.X - window_len
            ps(1).Y = pstmp.Y - wallply
            ps(2).X = ps(0).X
            ps(2).Y = pstmp.Y
            ps(3).X = pstmp.X - window_len
            ps(3).Y = pstmp.Y
            ps(4).X = ps(0).X
            ps(4).Y = pstmp.Y + wallply
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + rear_arch_len
            ps(6).Y = ps(4).Y
            ps(7).X = ps(5).X - rear_arch_len
            ps(7).Y = ps(6).Y
            ps(8).X = pstmp.X + sill_len / 2
            ps(8).Y = ps(6).Y + bayLen
            ps(9).X = pstmp.X - sill_len / 2
            ps(9).Y = ps(8).Y
            ps(10).X = ps(6).X + rightArchLen
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - 100
            ps(11).Y = ps(7).Y
            ps(12).X = ps(8).X
            ps(12).Y = ps(10).Y + sillLen
            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y
        Else
            ps(0).X = pstmp.X + window_len
            ps(0).Y = pstmp.Y - wallply
            ps(1).X = pstmp.X - window_len
            ps(1).Y = pstmp.Y - wallply
            ps(2).X = ps(0).X
            ps(2).Y = pstmp.Y
            ps(3).X = pstmp.X - window_len
            ps(3).Y = pstmp.Y
            ps(4).X = ps(0).X
            ps(4).Y = pstmp.Y + wallply
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y
            ps(6).X = ps(4).X + rear_arch_len
            ps(6).Y = ps(4).Y
            ps(7).X = ps(5).X - rear_arch_len
            ps(7).Y = ps(6).Y
            ps(8).X = pstmp.X + sill_len / 2
            ps(8).Y = ps(6).Y + bayLen
            ps(9).X = pstmp.X - sill_len / 2
            ps(9).Y = ps(8).Y
            ps(10).X = ps(6).X + 100
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - rightArchLen
            ps(11).Y = ps(7).Y
            ps(12).X = ps(8).X
            ps(12).Y = ps(10).Y + sillLen
            ps(13).X = ps(9).X
            ps(13).Y = ps(12).Y
        End If

        ' All points are rotated about the anchor by the wall's angle, so the local X axis follows
        ' the wall segment.
        rotangle = ComponentMath.GetLineAngle(ed2, ed1)
        For i As Integer = 0 To ps.Length - 1
            ComponentMath.RotatePoint(ps(i), rotangle, pstmp)
        Next
    End Sub
#End Region


End Class
