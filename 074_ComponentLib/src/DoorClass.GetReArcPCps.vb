' Builds a 14-point outline for a component placed on a wall, with one method per component layout
' and a straight-wall or arc-wall case for each. Every method loads the element by fno/fid and
' reads its integer parameter array through GetMapInfoById(GetPubId(type)). It then fills the
' ByRef ps as seven pairs: even indices on one side and odd indices on the other. Straight
' variants lay the pairs out on X/Y axes around a point on the parent wall, then rotate them by
' the wall's angle. Arc variants place each pair at an angle span around the arc's middle angle
' and at a radius offset from the arc. A wrong element kind, missing parameters or a wall width of
' -1 make a method return before ReDim, so ps keeps whatever the caller passed in.
Imports CadLib.CadOperation
Imports CadLib.Element
Imports Func.ComponentMath
Imports Func.DBOperationClass
Imports Func.CommandClass
Imports CadLib.Helper
Imports System.Math
Partial Public Class DoorClass
    Inherits BaseComponet


    ''' <summary>
    ''' Straight-wall case. xd comes from this element's type and xdpar from the parent element's
    ''' type; only xdpar(0) is used, halved into t22Width. Both halvings assign a Double to an
    ''' Integer, so .5 results round to even: 125/2 gives 62, while 135/2 gives 68.
    ''' </summary>
    Private Sub GetRePCPointDoubles(ByVal fno%, ByVal fid%, ByVal type%, ByRef ps() As CadLib.PointDouble)
        Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf (g) Is CadLib.PolyLineBlock Then
            Dim xd() As Integer = Nothing
            GetMapInfoById(GetPubId(type), xd)
            If xd Is Nothing Then Exit Sub
            Dim pfId% = Nothing
            Dim pfNo% = Nothing
            ' The DirectCast calls below require the parent found here to be a PolyLineBlock with
            ' at least two vertices; its first segment supplies both the reference point and the
            ' rotation angle.
            GetDoorPfid(fno, fid, pfNo, pfId)
            Dim pg As CadLib.GraphicsBlock = CadObj.GetObjValue(pfNo, pfId)
            Dim prec As New CadLib.GraphyRec
            CadObj.GetRecByfid(pfNo, pfId, prec)
            Dim xdpar() As Integer = Nothing
            GetMapInfoById(GetPubId(prec.type), xdpar)
            If xdpar Is Nothing Then Exit Sub
            Dim angleT As Double
            Dim t22Width As Integer = xdpar(0) / 2
            Dim ppl As CadLib.PolyLineBlock = g
            ' The midpoint of the element's first segment goes through EnsurCritical with the
            ' parent's first two vertices. The result, pInterP, is both the origin of every offset
            ' below and the pivot of the final rotation.
            Dim midP As New CadLib.PointDouble
            midP.X = (ppl.ps(0).X + ppl.ps(1).X) / 2
            midP.Y = (ppl.ps(0).Y + ppl.ps(1).Y) / 2
            Dim pInterP As CadLib.PointDouble = EnsurCritical(midP, DirectCast(pg, CadLib.PolyLineBlock).ps(0), DirectCast(pg, CadLib.PolyLineBlock).ps(1))
            ' Derived sizes: half of xd(0) sets the inner pair spread, and tpWidth1 is the extra
            ' reach on each side. For example, xd(0)=900 and xd(2)=1100 give t22Width1=450 and
            ' tpWidth1=100. h11 adds xd(7) to the xd(3) rise used for h2.
            Dim t22Width1 As Integer = xd(0) / 2
            Dim tpWidth% = xd(2)
            Dim h1% = xd(1)
            Dim h2%
            Dim tpWidth1%
            Dim h11%
            h2 = xd(3)
            tpWidth1 = (tpWidth - xd(0)) / 2
            h11 = xd(3) + xd(7)
            ' ReDim allocates 14 slots (0..13) and discards any previous contents.
            ReDim ps(13)
            ' Pairs 0/1, 2/3 and 4/5 share X = ±t22Width1 and sit at Y offsets -t22Width, 0 and
            ' +t22Width. For example, with pInterP=(0,0), xd(0)=900 and xdpar(0)=240,
            ' ps(0)=(450,-120) and ps(1)=(-450,-120).
            ps(0).X = pInterP.X + t22Width1
            ps(0).Y = pInterP.Y - t22Width
            ps(1).X = pInterP.X - t22Width1
            ps(1).Y = pInterP.Y - t22Width


            ps(2).X = ps(0).X
            ps(2).Y = pInterP.Y
            ps(3).X = pInterP.X - t22Width1
            ps(3).Y = pInterP.Y


            ps(4).X = ps(0).X
            ps(4).Y = pInterP.Y + t22Width
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y


            ' Pair 6/7 lies on the +t22Width line, widened outward by tpWidth1, and pair 8/9 rises
            ' h2 above it. Later points read these slots, so their assignment order matters.
            ps(6).X = ps(4).X + tpWidth1
            ps(6).Y = ps(4).Y
            ps(7).X = ps(5).X - tpWidth1
            ps(7).Y = ps(6).Y

            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + h2
            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y

            ' Pair 10/11 extends a further h1 = xd(1) beyond 6/7, and pair 12/13 rises h11 above
            ' it.
            ps(10).X = ps(6).X + h1
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - h1
            ps(11).Y = ps(7).Y

            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + h11
            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y


            ' The points are first built in an unrotated frame and then turned about pInterP by
            ' the angle of the parent's first segment. This keeps every offset above a plain X or
            ' Y step.
            angleT = GetLineAngle(DirectCast(pg, CadLib.PolyLineBlock).ps(0), DirectCast(pg, CadLib.PolyLineBlock).ps(1))
            For k As Integer = 0 To ps.Length - 1
                RotatePoint(ps(k), angleT, pInterP)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same construction as GetRePCPointDoubles, except for the heights. Here h2 = xd(5) - xd(4)
    ''' and h11 = xd(5), so xd(5)=600 and xd(4)=200 put pair 8/9 at 400 and pair 12/13 at 600 above
    ''' pair 6/7.
    ''' </summary>
    Private Sub GetRePCTPointDoubles(ByVal fno%, ByVal fid%, ByVal type%, ByRef ps() As CadLib.PointDouble)
        Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf (g) Is CadLib.PolyLineBlock Then
            Dim xd() As Integer = Nothing
            GetMapInfoById(GetPubId(type), xd)
            If xd Is Nothing Then Exit Sub
            Dim pfId% = Nothing
            Dim pfNo% = Nothing
            GetDoorPfid(fno, fid, pfNo, pfId)
            Dim pg As CadLib.GraphicsBlock = CadObj.GetObjValue(pfNo, pfId)
            Dim prec As New CadLib.GraphyRec
            CadObj.GetRecByfid(pfNo, pfId, prec)
            Dim xdpar() As Integer = Nothing
            GetMapInfoById(GetPubId(prec.type), xdpar)
            If xdpar Is Nothing Then Exit Sub
            Dim angleT As Double
            Dim t22Width As Integer = xdpar(0) / 2
            Dim ppl As CadLib.PolyLineBlock = g
            Dim midP As New CadLib.PointDouble
            midP.X = (ppl.ps(0).X + ppl.ps(1).X) / 2
            midP.Y = (ppl.ps(0).Y + ppl.ps(1).Y) / 2
            Dim pInterP As CadLib.PointDouble = EnsurCritical(midP, DirectCast(pg, CadLib.PolyLineBlock).ps(0), DirectCast(pg, CadLib.PolyLineBlock).ps(1))
            Dim t22Width1 As Integer = xd(0) / 2
            Dim tpWidth% = xd(2)
            Dim h1% = xd(1)
            Dim h2%
            Dim tpWidth1%
            Dim h11%
            h2 = xd(5) - xd(4)
            tpWidth1 = (tpWidth - xd(0)) / 2
            h11 = xd(5)
            ReDim ps(13)
            ps(0).X = pInterP.X + t22Width1
            ps(0).Y = pInterP.Y - t22Width
            ps(1).X = pInterP.X - t22Width1
            ps(1).Y = pInterP.Y - t22Width


            ps(2).X = ps(0).X
            ps(2).Y = pInterP.Y
            ps(3).X = pInterP.X - t22Width1
            ps(3).Y = pInterP.Y


            ps(4).X = ps(0).X
            ps(4).Y = pInterP.Y + t22Width
            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y


            ps(6).X = ps(4).X + tpWidth1
            ps(6).Y = ps(4).Y
            ps(7).X = ps(5).X - tpWidth1
            ps(7).Y = ps(6).Y

            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + h2
            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y

            ps(10).X = ps(6).X + h1
            ps(10).Y = ps(6).Y
            ps(11).X = ps(7).X - h1
            ps(11).Y = ps(7).Y

            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + h11
            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y


            angleT = GetLineAngle(DirectCast(pg, CadLib.PolyLineBlock).ps(0), DirectCast(pg, CadLib.PolyLineBlock).ps(1))
            For k As Integer = 0 To ps.Length - 1
                RotatePoint(ps(k), angleT, pInterP)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Arc-wall case. g must be an ArcBlock. The wall width comes from GetMDWallWidth, where -1
    ''' stops the method. Radius and centre are taken from g.DblMbr on every GetArcTowPs call. h1 =
    ''' xd(0) is the base length, tpWidth = xd(4), and h11 = xd(3) + xd(4).
    ''' </summary>
    Private Sub GetReArcPCps(ByVal fno%, ByVal fid%, ByVal type%, ByRef ps() As CadLib.PointDouble)
        Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf (g) Is CadLib.ArcBlock Then
            Dim xd() As Integer = Nothing
            GetMapInfoById(GetPubId(type), xd)
            If xd Is Nothing Then Exit Sub
            Dim wallWidth%
            GetMDWallWidth(fno, fid, wallWidth)
            If wallWidth = -1 Then Exit Sub
            Dim h1% = xd(0)
            Dim tpWidth% = xd(4)
            Dim h11% = xd(3) + xd(4)
            ' xb is the angle GetArcAngleByLength returns for length h1 on the arc's radius. Each
            ' xc value scales xb by a length ratio over xd(0), which treats angle as proportional
            ' to length on that radius. For example, xd(0)=900 and xd(2)=1100 give xc1 =
            ' 100/900·xb. If xd(0) is zero, these Double divisions yield Infinity or NaN.
            Dim xb As Double = Func.ComponentMath.GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(g.DblMbr), h1)
            Dim xc1 As Double = (xd(2) - xd(0)) / 2 / xd(0) * xb
            Dim xc2 As Double = ((xd(2) - xd(0)) / 2 + xd(1)) / xd(0) * xb
            Dim xc3 As Double = ((xd(2) - xd(0)) / 2 + xd(3)) / xd(0) * xb
            ' xang is the midpoint of 360-EndAng and 360-StartAng. For example, StartAng=30 and
            ' EndAng=90 give (330+270)/2 = 300. Every pair is placed around this angle.
            Dim xang As Double = (360 - DirectCast(g, CadLib.ArcBlock).EndAng + 360 - DirectCast(g, CadLib.ArcBlock).StartAng) / 2
            ' Half of xb on each side of xang makes the first three pairs span exactly xb, centred
            ' on xang.
            Dim xa As Double = xb / 2
            Dim pps(1) As CadLib.PointDouble
            ' pps is reused for every GetArcTowPs call, so each result is moved into ps before the
            ' next call overwrites it. The first three calls use radii R - wallWidth, R and R +
            ' wallWidth.
            ReDim ps(13)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) - wallWidth, xang - xa, xang + xa, pps)
            ps(0) = pps(0)
            ps(1) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr), xang - xa, xang + xa, pps)
            ps(2) = pps(0)
            ps(3) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa, xang + xa, pps)
            ps(4) = pps(0)
            ps(5) = pps(1)


            ' Pair 6/7 is on the R + wallWidth ring, widened by xc1 on both sides. Pair 8/9
            ' repeats that span a further tpWidth out.
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(6) = pps(0)
            ps(7) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + tpWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(8) = pps(0)
            ps(9) = pps(1)


            ' Pairs 10/11 and 12/13 are asymmetric: the low-angle end is extended by xc2 (from
            ' xd(1)) and the high-angle end by xc3 (from xd(3)). Pair 12/13 is h11 beyond the R +
            ' wallWidth ring.
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc2, xang + xa + xc3, pps)
            ps(10) = pps(0)
            ps(11) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + h11, xang - xa - xc2, xang + xa + xc3, pps)
            ps(12) = pps(0)
            ps(13) = pps(1)
        End If
    End Sub
    ''' <summary>
    ''' Identical to GetReArcPCps except for the outer radii. Here tpWidth = xd(5) and h11 = xd(5) +
    ''' xd(4); the angle terms use the same xd indices.
    ''' </summary>
    Private Sub GetReArcPCTps(ByVal fno%, ByVal fid%, ByVal type%, ByRef ps() As CadLib.PointDouble)
        Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf (g) Is CadLib.ArcBlock Then
            Dim xd() As Integer = Nothing
            GetMapInfoById(GetPubId(type), xd)
            If xd Is Nothing Then Exit Sub
            Dim wallWidth%
            GetMDWallWidth(fno, fid, wallWidth)
            If wallWidth = -1 Then Exit Sub
            Dim h1% = xd(0)
            Dim tpWidth% = xd(5)
            Dim h11% = xd(5) + xd(4)
            Dim xb As Double = Func.ComponentMath.GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(g.DblMbr), h1)
            Dim xc1 As Double = (xd(2) - xd(0)) / 2 / xd(0) * xb
            Dim xc2 As Double = ((xd(2) - xd(0)) / 2 + xd(1)) / xd(0) * xb
            Dim xc3 As Double = ((xd(2) - xd(0)) / 2 + xd(3)) / xd(0) * xb
            Dim xang As Double = (360 - DirectCast(g, CadLib.ArcBlock).EndAng + 360 - DirectCast(g, CadLib.ArcBlock).StartAng) / 2
            Dim xa As Double = xb / 2
            Dim pps(1) As CadLib.PointDouble
            ReDim ps(13)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) - wallWidth, xang - xa, xang + xa, pps)
            ps(0) = pps(0)
            ps(1) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr), xang - xa, xang + xa, pps)
            ps(2) = pps(0)
            ps(3) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa, xang + xa, pps)
            ps(4) = pps(0)
            ps(5) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(6) = pps(0)
            ps(7) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + tpWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(8) = pps(0)
            ps(9) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc2, xang + xa + xc3, pps)
            ps(10) = pps(0)
            ps(11) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + h11, xang - xa - xc2, xang + xa + xc3, pps)
            ps(12) = pps(0)
            ps(13) = pps(1)
        End If
    End Sub
    ''' <summary>
    ''' Arc variant with tpWidth = xd(1), h11 = xd(1) + xd(2), and the overall width taken from
    ''' xd(4) instead of xd(2). xc2 is built from xd(5) and xc3 from xd(3).
    ''' </summary>
    Private Sub GetReArcLPCps(ByVal fno%, ByVal fid%, ByVal type%, ByRef ps() As CadLib.PointDouble)
        Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf (g) Is CadLib.ArcBlock Then
            Dim xd() As Integer = Nothing
            GetMapInfoById(GetPubId(type), xd)
            If xd Is Nothing Then Exit Sub
            Dim wallWidth%
            GetMDWallWidth(fno, fid, wallWidth)
            If wallWidth = -1 Then Exit Sub
            Dim h1% = xd(0)
            Dim tpWidth% = xd(1)
            Dim h11% = xd(1) + xd(2)
            Dim xb As Double = Func.ComponentMath.GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(g.DblMbr), h1)
            Dim xc1 As Double = (xd(4) - xd(0)) / 2 / xd(0) * xb
            Dim xc2 As Double = ((xd(4) - xd(0)) / 2 + xd(5)) / xd(0) * xb
            Dim xc3 As Double = ((xd(4) - xd(0)) / 2 + xd(3)) / xd(0) * xb
            Dim xang As Double = (360 - DirectCast(g, CadLib.ArcBlock).EndAng + 360 - DirectCast(g, CadLib.ArcBlock).StartAng) / 2
            Dim xa As Double = xb / 2
            Dim pps(1) As CadLib.PointDouble
            ReDim ps(13)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) - wallWidth, xang - xa, xang + xa, pps)
            ps(0) = pps(0)
            ps(1) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr), xang - xa, xang + xa, pps)
            ps(2) = pps(0)
            ps(3) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa, xang + xa, pps)
            ps(4) = pps(0)
            ps(5) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(6) = pps(0)
            ps(7) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + tpWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(8) = pps(0)
            ps(9) = pps(1)


            ' The low-angle end uses xc3 and the high-angle end uses xc2. Because the xc2/xc3
            ' definitions are swapped as well, the low side follows xd(3) and the high side xd(5),
            ' the same as in GetReArcRPCps.
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc3, xang + xa + xc2, pps)
            ps(10) = pps(0)
            ps(11) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + h11, xang - xa - xc3, xang + xa + xc2, pps)
            ps(12) = pps(0)
            ps(13) = pps(1)
        End If
    End Sub
    ''' <summary>
    ''' Same sizes as GetReArcLPCps, with xc2 built from xd(3) and xc3 from xd(5). Pairs 10–13
    ''' therefore extend by the xd(3)-based angle at the low end and the xd(5)-based angle at the
    ''' high end.
    ''' </summary>
    Private Sub GetReArcRPCps(ByVal fno%, ByVal fid%, ByVal type%, ByRef ps() As CadLib.PointDouble)
        Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf (g) Is CadLib.ArcBlock Then
            Dim xd() As Integer = Nothing
            GetMapInfoById(GetPubId(type), xd)
            If xd Is Nothing Then Exit Sub
            Dim wallWidth%
            GetMDWallWidth(fno, fid, wallWidth)
            If wallWidth = -1 Then Exit Sub
            Dim h1% = xd(0)
            Dim tpWidth% = xd(1)
            Dim h11% = xd(1) + xd(2)
            Dim xb As Double = Func.ComponentMath.GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(g.DblMbr), h1)
            Dim xc1 As Double = (xd(4) - xd(0)) / 2 / xd(0) * xb
            Dim xc2 As Double = ((xd(4) - xd(0)) / 2 + xd(3)) / xd(0) * xb
            Dim xc3 As Double = ((xd(4) - xd(0)) / 2 + xd(5)) / xd(0) * xb
            Dim xang As Double = (360 - DirectCast(g, CadLib.ArcBlock).EndAng + 360 - DirectCast(g, CadLib.ArcBlock).StartAng) / 2
            Dim xa As Double = xb / 2
            Dim pps(1) As CadLib.PointDouble
            ReDim ps(13)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) - wallWidth, xang - xa, xang + xa, pps)
            ps(0) = pps(0)
            ps(1) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr), xang - xa, xang + xa, pps)
            ps(2) = pps(0)
            ps(3) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa, xang + xa, pps)
            ps(4) = pps(0)
            ps(5) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(6) = pps(0)
            ps(7) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + tpWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(8) = pps(0)
            ps(9) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc2, xang + xa + xc3, pps)
            ps(10) = pps(0)
            ps(11) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + h11, xang - xa - xc2, xang + xa + xc3, pps)
            ps(12) = pps(0)
            ps(13) = pps(1)
        End If
    End Sub
    ''' <summary>
    ''' Arc variant where the base length is h1 = xd(1), so every ratio divides by xd(1). xc1 uses
    ''' xd(0), and xc2 adds a fixed 100 length units to the xd(0) half-excess. xc3 uses xd(2).
    ''' tpWidth = xd(4) and h11 = xd(3) + xd(4).
    ''' </summary>
    Private Sub GetReArcTXPCps(ByVal fno%, ByVal fid%, ByVal type%, ByRef ps() As CadLib.PointDouble)
        Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf (g) Is CadLib.ArcBlock Then
            Dim xd() As Integer = Nothing
            GetMapInfoById(GetPubId(type), xd)
            If xd Is Nothing Then Exit Sub
            Dim wallWidth%
            GetMDWallWidth(fno, fid, wallWidth)
            If wallWidth = -1 Then Exit Sub
            Dim h1% = xd(1)
            Dim tpWidth% = xd(4)
            Dim h11% = xd(3) + xd(4)
            Dim xb As Double = Func.ComponentMath.GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(g.DblMbr), h1)
            Dim xc1 As Double = (xd(0) - xd(1)) / 2 / xd(1) * xb
            ' For example, xd(0)=1100 and xd(1)=900 give xc1 = 100/900·xb and xc2 = 200/900·xb.
            Dim xc2 As Double = ((xd(0) - xd(1)) / 2 + 100) / xd(1) * xb
            Dim xc3 As Double = ((xd(2) - xd(1)) / 2) / xd(1) * xb
            Dim xang As Double = (360 - DirectCast(g, CadLib.ArcBlock).EndAng + 360 - DirectCast(g, CadLib.ArcBlock).StartAng) / 2
            Dim xa As Double = xb / 2
            Dim pps(1) As CadLib.PointDouble
            ReDim ps(13)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) - wallWidth, xang - xa, xang + xa, pps)
            ps(0) = pps(0)
            ps(1) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr), xang - xa, xang + xa, pps)
            ps(2) = pps(0)
            ps(3) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa, xang + xa, pps)
            ps(4) = pps(0)
            ps(5) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(6) = pps(0)
            ps(7) = pps(1)


            ' Unlike the other arc variants, pair 8/9 spans xc3 instead of xc1. Pair 10/11 spans
            ' xc2 on both sides, and pair 12/13 spans xc3. Every span here is symmetric about
            ' xang.
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + tpWidth, xang - xa - xc3, xang + xa + xc3, pps)
            ps(8) = pps(0)
            ps(9) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc2, xang + xa + xc2, pps)
            ps(10) = pps(0)
            ps(11) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + h11, xang - xa - xc3, xang + xa + xc3, pps)
            ps(12) = pps(0)
            ps(13) = pps(1)
        End If
    End Sub
    ''' <summary>
    ''' Arc variant with base length xd(1), tpWidth = xd(2) and h11 = xd(3) + xd(2). A fourth angle,
    ''' xc4, comes from the xd(4) half-excess. xc2 adds xd(5) and xc3 adds a fixed 100 to the xd(0)
    ''' half-excess.
    ''' </summary>
    Private Sub GetReArcTXLPCps(ByVal fno%, ByVal fid%, ByVal type%, ByRef ps() As CadLib.PointDouble)
        Dim g As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf (g) Is CadLib.ArcBlock Then
            Dim xd() As Integer = Nothing
            GetMapInfoById(GetPubId(type), xd)
            If xd Is Nothing Then Exit Sub
            Dim wallWidth%
            GetMDWallWidth(fno, fid, wallWidth)
            If wallWidth = -1 Then Exit Sub
            Dim h1% = xd(1)
            Dim tpWidth% = xd(2)
            Dim h11% = xd(3) + xd(2)
            Dim xb As Double = Func.ComponentMath.GetArcAngleByLength(Func.ComponentMath.GetRadiusByMbr(g.DblMbr), h1)
            Dim xc1 As Double = (xd(0) - xd(1)) / 2 / xd(1) * xb
            Dim xc2 As Double = ((xd(0) - xd(1)) / 2 + xd(5)) / xd(1) * xb
            Dim xc3 As Double = ((xd(0) - xd(1)) / 2 + 100) / xd(1) * xb
            Dim xc4 As Double = ((xd(4) - xd(1)) / 2) / xd(1) * xb
            Dim xang As Double = (360 - DirectCast(g, CadLib.ArcBlock).EndAng + 360 - DirectCast(g, CadLib.ArcBlock).StartAng) / 2
            Dim xa As Double = xb / 2
            Dim pps(1) As CadLib.PointDouble
            ReDim ps(13)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) - wallWidth, xang - xa, xang + xa, pps)
            ps(0) = pps(0)
            ps(1) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr), xang - xa, xang + xa, pps)
            ps(2) = pps(0)
            ps(3) = pps(1)
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa, xang + xa, pps)
            ps(4) = pps(0)
            ps(5) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc1, xang + xa + xc1, pps)
            ps(6) = pps(0)
            ps(7) = pps(1)


            ' Pairs 8/9 and 12/13 both span xc4 symmetrically. Pair 10/11 is asymmetric: xc3 (the
            ' fixed 100 extra) at the low-angle end and xc2 (the xd(5) extra) at the high end.
            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + tpWidth, xang - xa - xc4, xang + xa + xc4, pps)
            ps(8) = pps(0)
            ps(9) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth, xang - xa - xc3, xang + xa + xc2, pps)
            ps(10) = pps(0)
            ps(11) = pps(1)


            Call GetArcTowPs(GetOriginPtByMbr(g.DblMbr), Func.ComponentMath.GetRadiusByMbr(g.DblMbr) + wallWidth + h11, xang - xa - xc4, xang + xa + xc4, pps)
            ps(12) = pps(0)
            ps(13) = pps(1)
        End If
    End Sub


End Class
