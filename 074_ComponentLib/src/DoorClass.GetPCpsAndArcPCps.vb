' Computes the outline points of a component placed on a wall: fourteen-point bent shapes on
' straight walls and on arc walls, and an eight-point outline on arc walls. Most routines get an
' integer dimension array for the component type through GetPubId and GetMapInfoById, and get the
' wall thickness from the wall record's own type or from GetWallPlyByFid. They then ReDim the
' ByRef ps array and fill it. Straight-wall shapes are laid out in an axis-aligned frame around a
' point taken from the midpoint of two given points, then rotated about that point to the wall's
' direction. Arc-wall shapes are placed directly in polar form: GetArcAngleByLength turns lengths
' into angles, and GetArcTowPs gives the two endpoints of a span at a chosen radius around the arc
' centre. When a lookup fails the routines return before ReDim, so callers cannot assume ps was
' rewritten.
Imports System.Math
Imports CADLib
Imports CadLib.CadLib
Imports Func

Partial Public Class DoorClass
    Inherits BaseComponet

    ''' <summary>
    ''' 上下预埋平行墙
    ''' </summary>
    ''' <param name="flag">1 代表网格线的上方</param>
    Private Sub GetPCps(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, ByVal type As Integer, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)

        ' wallinfo holds the component type's dimension fields. Indices 0, 2, 3, 4 and 5 are read
        ' below, so the entry needs at least six values. If the lookup yields Nothing, the sub
        ' exits before ReDim and the caller's ps stays as it was.
        Dim wallinfo() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(type), wallinfo)
        If wallinfo Is Nothing Then Exit Sub

        '获得墙的数据
        Dim wallbl As GraphicsBlock = CadObj.GetObjValue(wallfno, wallfid)
        ' The wall record supplies the wall's own type. That type is looked up separately from the
        ' component type, only to obtain the wall thickness.
        Dim wallrec As New GraphyRec
        Call CadObj.GetRecByfid(wallfno, wallfid, wallrec)

        Dim wallply As Integer
        Dim upMoveLength As Integer

        Dim wallinfoarr() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(wallrec.type), wallinfoarr)
        If wallinfoarr Is Nothing Then Exit Sub
        ' This is half the wall thickness. The Double result of / is rounded when stored in an
        ' Integer, so 250 gives 125, and 125 gives 62 because ties go to even.
        wallply = wallinfoarr(0) / 2

        ' The insertion point starts as the midpoint of the two given points; for example, (0,0)
        ' and (400,100) give (200,50).
        Dim insertpoint1 As New PointDouble
        insertpoint1.X = (PointDouble.X + PointDouble1.X) / 2
        insertpoint1.Y = (PointDouble.Y + PointDouble1.Y) / 2

        ' The wall object must be a PolyLineBlock with at least two vertices, or CType or the
        ' index throws. Only the first two vertices define the wall direction.
        Dim wallP1 As PointDouble = CType(wallbl, PolyLineBlock).ps(0)
        Dim ps1(1) As PointDouble
        Dim wallp2 As PointDouble = CType(wallbl, PolyLineBlock).ps(1)
        ps1(0) = wallP1
        ps1(1) = wallp2

        ' Both vertices pass through MinPointToX in a two-element array and are read back
        ' afterwards. Any reordering it makes therefore decides which end is wallP1, and with it
        ' the rotation angle used at the end.
        MinPointToX(ps1)
        wallP1 = ps1(0)
        wallp2 = ps1(1)

        ' EnsurCritical adjusts the midpoint against the wall segment. Its result is both the
        ' origin of the local frame and the rotation centre at the end.
        Dim insertPointwall = EnsurCritical(insertpoint1, wallP1, wallp2)
        insertpoint1 = insertPointwall


        ' In the flag = 1 branch, upheight1 extends the right side of the shape and upheight2 the
        ' left.
        Dim width As Integer = wallinfo(0) / 2
        Dim upheight1 As Integer = wallinfo(2)
        Dim upheight2 As Integer = wallinfo(3)
        Dim downheight2 As Integer = wallinfo(4)
        '<<<<<<<<<<<<<<<<<<<<<计算长度>>>>>>>>>>>>>>>>>>>>>>>>>

        '打弯的一段一部分倒墙里面的标准

        upMoveLength = wallinfo(5)

        ' Multiplying by flag mirrors the shape about the vertical line through the insertion
        ' point. With flag = -1 and wallinfo(0) = 200, width becomes -100, so ps(0) lands on the
        ' left and ps(1) on the right. Any flag other than 1 takes the Else branch.
        width *= flag
        upMoveLength *= flag
        ' All fourteen points are built in a frame where the wall runs along X. Rotation to the
        ' real wall direction happens only after both branches.
        ReDim ps(13)

        ' Worked example: insertion point (0,0), width 100, wallply 100, upMoveLength 50 and
        ' wallinfo(4) = 30. This gives ps(0) = (100,-100), ps(1) = (-100,-100), ps(2) = (100,0),
        ' ps(5) = (-100,100), ps(6) = (150,100), ps(7) = (-150,100) and ps(8) = (150,130).
        If flag = 1 Then
            '原图示
            ps(0).X = insertPointwall.X + width
            ps(0).Y = insertPointwall.Y - wallply

            ps(1).X = insertPointwall.X - width
            ps(1).Y = insertPointwall.Y - wallply

            ps(2).X = ps(0).X
            ps(2).Y = insertPointwall.Y

            ps(3).X = insertPointwall.X - width
            ps(3).Y = insertPointwall.Y

            ps(4).X = ps(0).X
            ps(4).Y = insertPointwall.Y + wallply

            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y

            '四边形的点

            ps(6).X = ps(4).X + upMoveLength
            ps(6).Y = ps(4).Y


            ps(7).X = ps(5).X - upMoveLength
            ps(7).Y = ps(6).Y

            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + wallinfo(4)

            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y

            ' ps(10) and ps(11) share the Y of ps(6) and ps(7) but are pushed outward by the bend
            ' lengths. ps(12) and ps(13) then rise by downheight2, which is the same field
            ' wallinfo(4) used for ps(8).
            ps(10).X = ps(6).X + upheight1
            ps(10).Y = ps(6).Y


            ps(11).X = ps(7).X - upheight2
            ps(11).Y = ps(7).Y

            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + downheight2

            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y


        Else
            '突出墙往下弯的钢筋

            ps(0).X = insertpoint1.X + width
            ' This branch offsets Y by the full wallinfo(0), the component width, rather than by
            ' wallply. ps(0..5) therefore span 2 × wallinfo(0) vertically around the insertion
            ' point.
            ps(0).Y = insertpoint1.Y - wallinfo(0)

            ps(1).X = insertpoint1.X - width
            ps(1).Y = insertpoint1.Y - wallinfo(0)

            ps(2).X = ps(0).X
            ps(2).Y = insertpoint1.Y

            ps(3).X = insertpoint1.X - width
            ps(3).Y = insertpoint1.Y

            ps(4).X = ps(0).X
            ps(4).Y = ps(2).Y + wallinfo(0)

            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y

            ps(6).X = ps(4).X + upMoveLength
            ps(6).Y = ps(4).Y

            ps(7).X = ps(5).X - upMoveLength
            ps(7).Y = ps(6).Y

            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + wallinfo(4)

            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y

            ' The bend lengths swap sides compared with the flag = 1 branch, and each is reduced
            ' by wallinfo(0). They are not multiplied by flag, so ps(10) always moves toward +X
            ' from ps(6) and ps(11) toward -X from ps(7).
            ps(10).X = ps(6).X + upheight2 - wallinfo(0)
            ps(10).Y = ps(6).Y

            ps(11).X = ps(7).X - upheight1 - wallinfo(0)
            ps(11).Y = ps(7).Y

            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + downheight2

            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y

        End If


        ' Every point is rotated about insertPointwall by the angle GetLineAngle gives for the
        ' ordered wall vertices. No translation is needed, because the points were already built
        ' around insertPointwall (insertpoint1 was set equal to it).
        Dim p13 As Double = GetLineAngle(wallp2, wallP1)
        For i = 0 To ps.Length - 1
            RotatePoint(ps(i), p13, insertPointwall)
        Next

    End Sub

    ''' <summary>
    ''' 上下打弯平行墙
    ''' </summary>
    ''' <param name="flag">1 代表网格线的上方</param>
    Private Sub GetPCTps(ByVal PointDouble As PointDouble, ByVal PointDouble1 As PointDouble, ByVal type As Integer, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal flag As Integer, ByRef ps() As PointDouble)

        ' This method follows the same steps as GetPCps: lookup, wall thickness, midpoint, vertex
        ' ordering, EnsurCritical, local layout, then rotation. It differs only in which fields
        ' push out ps(10) and ps(11), and the early exits again leave ps untouched.
        Dim wallinfo() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(type), wallinfo)
        If wallinfo Is Nothing Then Exit Sub

        '获得墙的数据
        Dim wallbl As GraphicsBlock = CadObj.GetObjValue(wallfno, wallfid)
        Dim wallrec As New GraphyRec
        Call CadObj.GetRecByfid(wallfno, wallfid, wallrec)

        Dim wallply As Integer
        Dim upMoveLength As Integer

        Dim wallinfoarr() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(wallrec.type), wallinfoarr)
        If wallinfoarr Is Nothing Then Exit Sub
        wallply = wallinfoarr(0) / 2

        Dim insertpoint1 As New PointDouble
        insertpoint1.X = (PointDouble.X + PointDouble1.X) / 2
        insertpoint1.Y = (PointDouble.Y + PointDouble1.Y) / 2

        Dim wallP1 As PointDouble = CType(wallbl, PolyLineBlock).ps(0)
        Dim ps1(1) As PointDouble
        Dim wallp2 As PointDouble = CType(wallbl, PolyLineBlock).ps(1)
        ps1(0) = wallP1
        ps1(1) = wallp2

        MinPointToX(ps1)
        wallP1 = ps1(0)
        wallp2 = ps1(1)

        Dim insertPointwall = EnsurCritical(insertpoint1, wallP1, wallp2)
        insertpoint1 = insertPointwall


        Dim width As Integer = wallinfo(0) / 2
        Dim upheight1 As Integer = wallinfo(2)
        ' downheight1 (wallinfo(1)) replaces GetPCps's upheight2 (wallinfo(3)). wallinfo(3) is not
        ' read here, but index 5 still is, so the entry needs six values.
        Dim downheight1 As Integer = wallinfo(1)
        Dim downheight2 As Integer = wallinfo(4)
        '<<<<<<<<<<<<<<<<<<<<<计算长度>>>>>>>>>>>>>>>>>>>>>>>>>

        '打弯的一段一部分倒墙里面的标准

        upMoveLength = wallinfo(5)

        width *= flag
        upMoveLength *= flag
        ReDim ps(13)

        If flag = 1 Then
            '原图示
            ps(0).X = insertPointwall.X + width
            ps(0).Y = insertPointwall.Y - wallply

            ps(1).X = insertPointwall.X - width
            ps(1).Y = insertPointwall.Y - wallply

            ps(2).X = ps(0).X
            ps(2).Y = insertPointwall.Y

            ps(3).X = insertPointwall.X - width
            ps(3).Y = insertPointwall.Y

            ps(4).X = ps(0).X
            ps(4).Y = insertPointwall.Y + wallply

            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y

            '四边形的点

            ps(6).X = ps(4).X + upMoveLength
            ps(6).Y = ps(4).Y


            ps(7).X = ps(5).X - upMoveLength
            ps(7).Y = ps(6).Y

            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + wallinfo(4)

            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y

            ps(10).X = ps(6).X + upheight1
            ps(10).Y = ps(6).Y


            ' The two sides differ whenever wallinfo(1) and wallinfo(2) differ. For example, 300
            ' and 400 with ps(6).X = 150 and ps(7).X = -150 give ps(10).X = 550 and ps(11).X =
            ' -450.
            ps(11).X = ps(7).X - downheight1
            ps(11).Y = ps(7).Y

            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + downheight2

            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y


        Else
            '突出墙往下弯的钢筋

            ps(0).X = insertpoint1.X + width
            ps(0).Y = insertpoint1.Y - wallinfo(0)

            ps(1).X = insertpoint1.X - width
            ps(1).Y = insertpoint1.Y - wallinfo(0)

            ps(2).X = ps(0).X
            ps(2).Y = insertpoint1.Y

            ps(3).X = insertpoint1.X - width
            ps(3).Y = insertpoint1.Y

            ps(4).X = ps(0).X
            ps(4).Y = ps(2).Y + wallinfo(0)

            ps(5).X = ps(3).X
            ps(5).Y = ps(4).Y

            ps(6).X = ps(4).X + upMoveLength
            ps(6).Y = ps(4).Y

            ps(7).X = ps(5).X - upMoveLength
            ps(7).Y = ps(6).Y

            ps(8).X = ps(6).X
            ps(8).Y = ps(6).Y + wallinfo(4)

            ps(9).X = ps(7).X
            ps(9).Y = ps(8).Y

            ' Unlike GetPCps, the right extension here is not reduced by wallinfo(0); only ps(11)
            ' subtracts it.
            ps(10).X = ps(6).X + downheight1
            ps(10).Y = ps(6).Y

            ps(11).X = ps(7).X - upheight1 - wallinfo(0)
            ps(11).Y = ps(7).Y

            ps(12).X = ps(10).X
            ps(12).Y = ps(10).Y + downheight2

            ps(13).X = ps(11).X
            ps(13).Y = ps(12).Y

        End If


        ' The angle source and rotation centre are the same as in GetPCps, so both shapes line up
        ' with the wall in the same way.
        Dim p13 As Double = GetLineAngle(wallp2, wallP1)
        For i = 0 To ps.Length - 1
            RotatePoint(ps(i), p13, insertPointwall)
        Next

    End Sub

    ''' <summary>
    ''' 获取土建默认大小
    ''' </summary>
    Public Function GetMCDWidth(ByVal type As Integer) As Integer
        ' Of the three values GetMCDWH fills, only the width is returned; height and thickness are
        ' discarded. Because the width starts at 0, the result is 0 if GetMCDWH does not assign
        ' it.
        Dim mcdwidth As Integer = 0
        Dim mtype As Integer = type
        Dim mheight As Integer = 0
        Dim mthick As Integer = 0

        Call GetMCDWH(mtype, mcdwidth, mheight, mthick)
        Return mcdwidth
    End Function
    ''' <summary>
    ''' 弧墙上土建轮廓线
    ''' </summary>
    Private Sub GetArcCDPs(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        ' Builds eight points: the endpoints of four concentric arcs that span the component
        ' width, centred on the middle of the given wall angles. If the thickness lookup returns
        ' -1, the sub exits without touching ps.
        Dim midAngle As Double '角平
        Dim wallply As Integer = GetWallPlyByFid(wallfno, wallfid)

        Dim width As Integer = GetMCDWidth(type)
        Dim deltawidth As Double

        midAngle = (endAngle + startAngle) / 2
        ' The component width becomes the angle whose arc length equals that width at this radius,
        ' split evenly either side of midAngle. For example, a mid angle of 0.5 rad and a span of
        ' 0.1 give 0.45 to 0.55.
        deltawidth = GetArcAngleByLength(radius, width)
        Dim starta As Double = midAngle - deltawidth / 2
        Dim endA As Double = midAngle + deltawidth / 2

        Dim temparr(1) As PointDouble

        If wallply = -1 Then Exit Sub
        ' After halving, radius ± wallply/2 and radius ± wallply fall a quarter and a half
        ' thickness from the centreline. A wall 200 thick gives radius+50, radius+100, radius-50
        ' and radius-100.
        wallply = wallply / 2
        '四个点
        ReDim ps(7)
        ' Each call yields the endpoints at starta and endA. They are stored as an even/odd pair
        ' before temparr is passed to the next call.
        GetArcTowPs(OriginPt, radius + wallply / 2, starta, endA, temparr)
        ps(0) = temparr(0)
        ps(1) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply, starta, endA, temparr)
        ps(2) = temparr(0)
        ps(3) = temparr(1)

        GetArcTowPs(OriginPt, radius - wallply / 2, starta, endA, temparr)
        ps(4) = temparr(0)
        ps(5) = temparr(1)

        GetArcTowPs(OriginPt, radius - wallply, starta, endA, temparr)
        ps(6) = temparr(0)
        ps(7) = temparr(1)

    End Sub
    ''' <summary>
    ''' Builds fourteen points for the component on an arc wall, in polar form around OriginPt, so
    ''' no rotation step is needed. The first three pairs cross the wall over the body span; four
    ''' more pairs lie outside over wider spans. If either lookup fails, ps is returned as passed.
    ''' </summary>
    Private Sub GetArcPCps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        Dim wallply As Integer
        Dim temparr(1) As PointDouble


        Dim wallinfo() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(type), wallinfo)
        If wallinfo Is Nothing Then Exit Sub

        wallply = GetWallPlyByFid(wallfno, wallfid)
        ' This check runs before the halving, so it compares the raw thickness with -1.
        If wallply = -1 Then Exit Sub
        wallply = wallply / 2


        ' hw is the reference length. wallankle is the angle that hw covers, and every other
        ' length becomes an angle through its ratio to hw.
        Dim hw As Integer = wallinfo(0)

        Dim h1 As Integer = wallinfo(1)
        Dim b2h As Integer = wallinfo(2)
        ' pMOVE and pupecho are radial reaches beyond the outer ring, used for ps(12..13) and
        ' ps(8..9) respectively.
        Dim pMOVE As Integer = wallinfo(2) + wallinfo(1)

        Dim b1 As Integer = wallinfo(3)
        Dim pupecho As Integer = wallinfo(5) + wallinfo(4)


        '<<<<<<<<<<<<<<<<<<<<<计算长度>>>>>>>>>>>>>>>>>>>>>>>>>
        Dim midangel As Double
        Dim angleh1 As Double
        Dim angleb2h As Double

        Dim wallankle As Double

        wallankle = GetArcAngleByLength(radius, hw)

        ' At a fixed radius, angle is proportional to arc length, so a length L becomes L / hw ×
        ' wallankle. With hw = 200, b1 = 300 and h1 = 100, angleh1 = (50 + 100) / 200 = 0.75 ×
        ' wallankle on each side. Because / yields Double, an hw of 0 gives Infinity or NaN rather
        ' than an exception.
        angleh1 = (b1 - hw) / 2 / hw * wallankle + h1 / hw * wallankle
        angleb2h = (b1 - hw) / 2 / hw * wallankle + b2h / hw * wallankle

        midangel = (endAngle + startAngle) / 2
        Dim starta As Double
        Dim endA As Double

        '<<<<<<<<<<<<<<<<<<<<<<<<<<计算弧形墙的向内打弯的>><<<<<<<<<<<<<<<<<<<<<<<<

        ReDim ps(13)

        '四个点
        starta = midangel - wallankle / 2
        ' The body span is wallankle wide and centred on the mean of the two given wall angles.
        endA = midangel + wallankle / 2


        ' With wallply already halved, these three rings lie a quarter thickness inside, on the
        ' centreline, and a quarter thickness outside.
        GetArcTowPs(OriginPt, radius - wallply / 2, starta, endA, temparr)
        ps(0) = temparr(0)
        ps(1) = temparr(1)

        GetArcTowPs(OriginPt, radius, starta, endA, temparr)
        ps(2) = temparr(0)
        ps(3) = temparr(1)


        GetArcTowPs(OriginPt, radius + wallply / 2, starta, endA, temparr)
        ps(4) = temparr(0)
        ps(5) = temparr(1)

        '四边形的点

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleh1, endA + angleh1, temparr)
        ps(6) = temparr(0)
        ps(7) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + pupecho, starta - angleh1, endA + angleh1, temparr)
        ps(8) = temparr(0)
        ps(9) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleb2h, endA + angleb2h, temparr)
        ps(10) = temparr(0)
        ps(11) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + pMOVE, starta - angleb2h, endA + angleb2h, temparr)
        ps(12) = temparr(0)
        ps(13) = temparr(1)


    End Sub
    ''' <summary>
    ''' The construction is the same as GetArcPCps, except that b1 and b2h come from wallinfo(2) and
    ''' wallinfo(3) instead of wallinfo(3) and wallinfo(2). That change alters both widened spans.
    ''' </summary>
    Private Sub GetArcPCTps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        Dim wallply As Integer
        Dim temparr(1) As PointDouble


        Dim wallinfo() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(type), wallinfo)
        If wallinfo Is Nothing Then Exit Sub

        wallply = GetWallPlyByFid(wallfno, wallfid)
        If wallply = -1 Then Exit Sub
        wallply = wallply / 2


        Dim hw As Integer = wallinfo(0)

        Dim h1 As Integer = wallinfo(1)
        ' b1 is the same field that feeds pMOVE. The span of ps(12..13) and their outward reach
        ' therefore both follow wallinfo(2).
        Dim b1 As Integer = wallinfo(2)
        Dim pMOVE As Integer = wallinfo(2) + wallinfo(1)

        Dim b2h As Integer = wallinfo(3)
        Dim pupecho As Integer = wallinfo(5) + wallinfo(4)


        '<<<<<<<<<<<<<<<<<<<<<计算长度>>>>>>>>>>>>>>>>>>>>>>>>>
        Dim midangel As Double
        Dim angleh1 As Double
        Dim angleb2h As Double

        Dim wallankle As Double

        wallankle = GetArcAngleByLength(radius, hw)

        ' With hw = 200, wallinfo(2) = 240, h1 = 100 and wallinfo(3) = 60, angleh1 = (20 + 100) /
        ' 200 = 0.6 and angleb2h = (20 + 60) / 200 = 0.4, each multiplied by wallankle.
        angleh1 = (b1 - hw) / 2 / hw * wallankle + h1 / hw * wallankle
        angleb2h = (b1 - hw) / 2 / hw * wallankle + b2h / hw * wallankle

        midangel = (endAngle + startAngle) / 2
        Dim starta As Double
        Dim endA As Double

        '<<<<<<<<<<<<<<<<<<<<<<<<<<计算弧形墙的向内打弯的>><<<<<<<<<<<<<<<<<<<<<<<<

        ReDim ps(13)

        '四个点
        starta = midangel - wallankle / 2
        endA = midangel + wallankle / 2


        GetArcTowPs(OriginPt, radius - wallply / 2, starta, endA, temparr)
        ps(0) = temparr(0)
        ps(1) = temparr(1)

        GetArcTowPs(OriginPt, radius, starta, endA, temparr)
        ps(2) = temparr(0)
        ps(3) = temparr(1)


        GetArcTowPs(OriginPt, radius + wallply / 2, starta, endA, temparr)
        ps(4) = temparr(0)
        ps(5) = temparr(1)

        '四边形的点

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleh1, endA + angleh1, temparr)
        ps(6) = temparr(0)
        ps(7) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + pupecho, starta - angleh1, endA + angleh1, temparr)
        ps(8) = temparr(0)
        ps(9) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleb2h, endA + angleb2h, temparr)
        ps(10) = temparr(0)
        ps(11) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + pMOVE, starta - angleb2h, endA + angleb2h, temparr)
        ps(12) = temparr(0)
        ps(13) = temparr(1)

    End Sub
    ''' <summary>
    ''' The ring and span layout matches GetArcPCps. The differences are that b2h comes from
    ''' wallinfo(4) and pupecho from wallinfo(5) + wallinfo(2), so wallinfo(3) is never read.
    ''' </summary>
    Private Sub GetArcLPCps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        Dim wallply As Integer
        Dim temparr(1) As PointDouble

        Dim wallinfo() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(type), wallinfo)
        If wallinfo Is Nothing Then Exit Sub

        wallply = GetWallPlyByFid(wallfno, wallfid)
        If wallply = -1 Then Exit Sub
        wallply = wallply / 2

        Dim hw As Integer = wallinfo(0)

        Dim h1 As Integer = wallinfo(1)
        Dim b1 As Integer = wallinfo(2)
        Dim pMOVE As Integer = wallinfo(2) + wallinfo(1)

        Dim b2h As Integer = wallinfo(4)
        ' wallinfo(2) feeds b1, pMOVE and pupecho. Changing it moves both outer reaches and both
        ' widened spans.
        Dim pupecho As Integer = wallinfo(5) + wallinfo(2)


        '<<<<<<<<<<<<<<<<<<<<<计算长度>>>>>>>>>>>>>>>>>>>>>>>>>
        Dim midangel As Double
        Dim angleh1 As Double
        Dim angleb2h As Double

        Dim wallankle As Double

        wallankle = GetArcAngleByLength(radius, hw)

        angleh1 = (b1 - hw) / 2 / hw * wallankle + h1 / hw * wallankle
        angleb2h = (b1 - hw) / 2 / hw * wallankle + b2h / hw * wallankle

        midangel = (endAngle + startAngle) / 2
        Dim starta As Double
        Dim endA As Double

        '<<<<<<<<<<<<<<<<<<<<<<<<<<计算弧形墙的向内打弯的>><<<<<<<<<<<<<<<<<<<<<<<<

        ReDim ps(13)

        '四个点
        starta = midangel - wallankle / 2
        endA = midangel + wallankle / 2


        GetArcTowPs(OriginPt, radius - wallply / 2, starta, endA, temparr)
        ps(0) = temparr(0)
        ps(1) = temparr(1)

        GetArcTowPs(OriginPt, radius, starta, endA, temparr)
        ps(2) = temparr(0)
        ps(3) = temparr(1)


        GetArcTowPs(OriginPt, radius + wallply / 2, starta, endA, temparr)
        ps(4) = temparr(0)
        ps(5) = temparr(1)

        '四边形的点

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleh1, endA + angleh1, temparr)
        ps(6) = temparr(0)
        ps(7) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + pupecho, starta - angleh1, endA + angleh1, temparr)
        ps(8) = temparr(0)
        ps(9) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleb2h, endA + angleb2h, temparr)
        ps(10) = temparr(0)
        ps(11) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + pMOVE, starta - angleb2h, endA + angleb2h, temparr)
        ps(12) = temparr(0)
        ps(13) = temparr(1)

    End Sub
    ''' <summary>
    ''' Reads the same fields into the same variables as GetArcPCps and places the points
    ''' identically. For equal inputs, both produce the same fourteen points.
    ''' </summary>
    Private Sub GetArcRPCps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        Dim wallply As Integer
        Dim temparr(1) As PointDouble


        Dim wallinfo() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(type), wallinfo)
        If wallinfo Is Nothing Then Exit Sub

        wallply = GetWallPlyByFid(wallfno, wallfid)
        If wallply = -1 Then Exit Sub
        wallply = wallply / 2


        Dim hw As Integer = wallinfo(0)

        Dim h1 As Integer = wallinfo(1)
        Dim b2h As Integer = wallinfo(2)
        Dim pMOVE As Integer = wallinfo(2) + wallinfo(1)

        Dim b1 As Integer = wallinfo(3)
        Dim pupecho As Integer = wallinfo(5) + wallinfo(4)


        '<<<<<<<<<<<<<<<<<<<<<计算长度>>>>>>>>>>>>>>>>>>>>>>>>>
        Dim midangel As Double
        Dim angleh1 As Double
        Dim angleb2h As Double

        Dim wallankle As Double

        wallankle = GetArcAngleByLength(radius, hw)

        angleh1 = (b1 - hw) / 2 / hw * wallankle + h1 / hw * wallankle
        angleb2h = (b1 - hw) / 2 / hw * wallankle + b2h / hw * wallankle

        midangel = (endAngle + startAngle) / 2
        Dim starta As Double
        Dim endA As Double

        '<<<<<<<<<<<<<<<<<<<<<<<<<<计算弧形墙的向内打弯的>><<<<<<<<<<<<<<<<<<<<<<<<

        ReDim ps(13)

        '四个点
        starta = midangel - wallankle / 2
        endA = midangel + wallankle / 2


        GetArcTowPs(OriginPt, radius - wallply / 2, starta, endA, temparr)
        ps(0) = temparr(0)
        ps(1) = temparr(1)

        GetArcTowPs(OriginPt, radius, starta, endA, temparr)
        ps(2) = temparr(0)
        ps(3) = temparr(1)


        GetArcTowPs(OriginPt, radius + wallply / 2, starta, endA, temparr)
        ps(4) = temparr(0)
        ps(5) = temparr(1)

        '四边形的点

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleh1, endA + angleh1, temparr)
        ps(6) = temparr(0)
        ps(7) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + pupecho, starta - angleh1, endA + angleh1, temparr)
        ps(8) = temparr(0)
        ps(9) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleb2h, endA + angleb2h, temparr)
        ps(10) = temparr(0)
        ps(11) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + pMOVE, starta - angleb2h, endA + angleb2h, temparr)
        ps(12) = temparr(0)
        ps(13) = temparr(1)

    End Sub
    ''' <summary>
    ''' In this variant the reference length is h1 = wallinfo(1) instead of wallinfo(0). The body
    ''' span is the angle covered by h1, and the offsets are differences from h1 converted by the
    ''' same ratio.
    ''' </summary>
    Private Sub GetArcTXPCps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        Dim wallply As Integer
        Dim temparr(1) As PointDouble

        Dim wallinfo() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(type), wallinfo)
        If wallinfo Is Nothing Then Exit Sub

        wallply = GetWallPlyByFid(wallfno, wallfid)
        If wallply = -1 Then Exit Sub
        wallply = wallply / 2

        Dim h1 As Integer = wallinfo(1)
        ' zoff1 and zoff2 measure how far fields 0 and 2 exceed h1. They are negative when those
        ' fields are smaller, which narrows the spans derived from them.
        Dim zoff1 As Integer = wallinfo(0) - wallinfo(1)

        Dim aldh2 As Integer = wallinfo(4)
        Dim aldh1 As Integer = wallinfo(3) + wallinfo(4)
        Dim zoff2 As Integer = wallinfo(2) - wallinfo(1)



        '<<<<<<<<<<<<<<<<<<<<<计算长度>>>>>>>>>>>>>>>>>>>>>>>>>
        Dim midangel As Double
        Dim angleb1 As Double
        Dim angleh1 As Double
        Dim angledh1 As Double

        Dim wallankle As Double

        wallankle = GetArcAngleByLength(radius, h1)

        ' With h1 = 200, wallinfo(0) = 300 and wallinfo(2) = 260, zoff1 = 100 and zoff2 = 60. That
        ' gives angleh1 = 0.25, angleb1 = (100 + 100) / 200 = 1.0 and angledh1 = 0.3, each
        ' multiplied by wallankle. An h1 of 0 yields Infinity or NaN.
        angleh1 = (zoff1) / 2 / h1 * wallankle
        ' A fixed 100, in the same length units as the fields, is added to zoff1 before
        ' conversion.
        angleb1 = (zoff1 + 100) / h1 * wallankle
        angledh1 = (zoff2) / h1 * wallankle

        midangel = (endAngle + startAngle) / 2
        Dim starta As Double
        Dim endA As Double

        '<<<<<<<<<<<<<<<<<<<<<<<<<<计算弧形墙的向内打弯的>><<<<<<<<<<<<<<<<<<<<<<<<

        ReDim ps(13)

        '四个点
        starta = midangel - wallankle / 2
        endA = midangel + wallankle / 2


        GetArcTowPs(OriginPt, radius - wallply / 2, starta, endA, temparr)
        ps(0) = temparr(0)
        ps(1) = temparr(1)

        GetArcTowPs(OriginPt, radius, starta, endA, temparr)
        ps(2) = temparr(0)
        ps(3) = temparr(1)


        GetArcTowPs(OriginPt, radius + wallply / 2, starta, endA, temparr)
        ps(4) = temparr(0)
        ps(5) = temparr(1)

        '四边形的点

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleb1, endA + angleb1, temparr)
        ' ps(6..7) and ps(10..11) lie on the outer ring over the angleb1 and angleh1 spans.
        ' ps(8..9) and ps(12..13) share the angledh1 span and reach aldh2 and aldh1 beyond that
        ' ring.
        ps(6) = temparr(0)
        ps(7) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + aldh2, starta - angledh1, endA + angledh1, temparr)
        ps(8) = temparr(0)
        ps(9) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleh1, endA + angleh1, temparr)
        ps(10) = temparr(0)
        ps(11) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + aldh1, starta - angledh1, endA + angledh1, temparr)
        ps(12) = temparr(0)
        ps(13) = temparr(1)
    End Sub
    ''' <summary>
    ''' Another h1-based variant. It reads all six fields and makes one of its spans asymmetric.
    ''' </summary>
    Private Sub GetArcTXLPCps(ByVal OriginPt As PointDouble, ByVal radius As Double, ByVal startAngle As Double, ByVal endAngle As Double, ByVal wallfno As Integer, ByVal wallfid As Integer, ByVal type As Integer, ByRef ps() As PointDouble)

        Dim wallply As Integer
        Dim temparr(1) As PointDouble

        Dim wallinfo() As Integer = Nothing '墙信息
        Call GetMapInfoById(GetPubId(type), wallinfo)
        If wallinfo Is Nothing Then Exit Sub

        wallply = GetWallPlyByFid(wallfno, wallfid)
        If wallply = -1 Then Exit Sub
        wallply = wallply / 2


        Dim h1 As Integer = wallinfo(1)
        Dim aldh1 As Integer = wallinfo(3) + wallinfo(4)

        Dim zoff1 As Integer = wallinfo(0) - wallinfo(1)
        Dim zoff3 As Integer = wallinfo(5)

        Dim zoff2 As Integer = wallinfo(2) - wallinfo(1)

        ' Unlike zoff2, pMOVE adds h1 instead of subtracting it.
        Dim pMOVE As Integer = wallinfo(2) + wallinfo(1)


        '<<<<<<<<<<<<<<<<<<<<<计算长度>>>>>>>>>>>>>>>>>>>>>>>>>
        Dim midangel As Double
        Dim angleb1 As Double
        Dim angleh1 As Double
        Dim angledh1 As Double
        Dim angledh2 As Double

        Dim wallankle As Double

        wallankle = GetArcAngleByLength(radius, h1)

        ' With h1 = 200, wallinfo(0) = 300, wallinfo(5) = 50 and wallinfo(2) = 260, angleh1 =
        ' 0.25, angleb1 = (100 + 50) / 200 = 0.75, angledh1 = (100 + 100) / 200 = 1.0 and angledh2
        ' = 0.3, each multiplied by wallankle.
        angleh1 = (zoff1) / 2 / h1 * wallankle
        angleb1 = (zoff1 + zoff3) / h1 * wallankle
        angledh1 = (zoff1 + 100) / h1 * wallankle
        angledh2 = (zoff2) / h1 * wallankle

        midangel = (endAngle + startAngle) / 2
        Dim starta As Double
        Dim endA As Double

        '<<<<<<<<<<<<<<<<<<<<<<<<<<计算弧形墙的向内打弯的>><<<<<<<<<<<<<<<<<<<<<<<<

        ReDim ps(13)

        '四个点
        starta = midangel - wallankle / 2
        endA = midangel + wallankle / 2


        GetArcTowPs(OriginPt, radius - wallply / 2, starta, endA, temparr)
        ps(0) = temparr(0)
        ps(1) = temparr(1)

        GetArcTowPs(OriginPt, radius, starta, endA, temparr)
        ps(2) = temparr(0)
        ps(3) = temparr(1)


        GetArcTowPs(OriginPt, radius + wallply / 2, starta, endA, temparr)
        ps(4) = temparr(0)
        ps(5) = temparr(1)

        '四边形的点

        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angleh1, endA + angleh1, temparr)
        ps(6) = temparr(0)
        ps(7) = temparr(1)

        ' ps(8..9) and ps(12..13) share the angleb1 span. They differ only in reach beyond the
        ' outer ring: pMOVE versus aldh1.
        GetArcTowPs(OriginPt, radius + wallply / 2 + pMOVE, starta - angleb1, endA + angleb1, temparr)
        ps(8) = temparr(0)
        ps(9) = temparr(1)

        ' This is the only asymmetric span: starta moves back by angledh2 while endA moves forward
        ' by angledh1. With the example values, the start side extends 0.3 and the end side 1.0
        ' wallankle beyond the body.
        GetArcTowPs(OriginPt, radius + wallply / 2, starta - angledh2, endA + angledh1, temparr)
        ps(10) = temparr(0)
        ps(11) = temparr(1)

        GetArcTowPs(OriginPt, radius + wallply / 2 + aldh1, starta - angleb1, endA + angleb1, temparr)
        ps(12) = temparr(0)
        ps(13) = temparr(1)
    End Sub
End Class
