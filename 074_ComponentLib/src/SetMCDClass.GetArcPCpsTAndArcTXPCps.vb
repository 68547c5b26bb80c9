' Builds the fourteen corner points of a door-jamb column block that sits on a curved wall, with
' one routine per column kind. Each routine looks up the block's size record by type through
' DBOperationClass and the wall's thickness through GetWallPlyByFid. It turns the record's widths
' into angles at the wall radius. ComponentMath.GetArcTowPs then gives pairs of points on
' concentric arcs: through the wall's half-thickness, and on rings further out by the record's
' depths. Whether the block grows forward or backward from the insertion angle depends on whether
' the point lies past the middle of the arc's sweep.
Imports CadLib
Imports Func

Partial Public Class SetMCDClass
    Inherits DoorClass

#Region "门垛"

    ''' <summary>
    ''' 墙体为圆弧的门垛, 柱子类型为T型柱，没包柱
    ''' </summary>
    Private Sub GetArcPCpsT(ByVal pt As PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        '获取T字型柱子的单元块
        If type = -1 Then Exit Sub

        ' b sets the block's base angular width; d and dd are radial depths added beyond the
        ' wall's outer half-thickness for the two outer rings, and thickness ends up as the
        ' half-thickness.
        Dim angle1 As Double, angle2 As Double,   'angle2 为圆心角的度数
            offsetAngle As Double, offsetAngle1 As Double, offsetAngle2 As Double, offsetAngle3 As Double,   '计算偏移的系数
            lineangle As Double,   '插入点与圆弧的夹角 也就是弧度
            b As Integer, d As Integer, dd As Integer,   '厚度 总宽 进深宽度
            thickness As Integer  '点到圆弧所在墙体一侧的水平偏移系数
        ' rInfo stays Nothing unless GetMapInfoById fills it; the method then ends with ps
        ' unchanged, as it does when the wall's thickness can't be read. It reads indexes 0 to 5.
        Dim rInfo() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), rInfo)      '形参
        If rInfo Is Nothing Then Exit Sub
        thickness = GetWallPlyByFid(fno, fid)
        If thickness = -1 Then Exit Sub
        '0-3d总宽 1-三维进深 4-3d厚度(没包柱的厚度 ) 5-2d总宽 6 2d进深 
        b = rInfo(0)
        ' Only half the thickness is kept, so the wall is drawn from Radius - thickness to Radius
        ' + thickness; CInt rounds halves to even, so 241 gives 120 and 243 gives 122.
        thickness = CInt(thickness / 2)
        d = rInfo(5)

        ' In this routine the middle ring sits rInfo(5) beyond the outer face and the last ring
        ' rInfo(4) beyond that.
        dd = rInfo(5) + rInfo(4)
        ' offsetAngle is the angle GetArcAngleByLength gives for width b at the wall's own radius;
        ' the rings at other radii reuse this same angle rather than recomputing it.
        offsetAngle = ComponentMath.GetArcAngleByLength(Arc.Radius, b)
        ' Each further offset is offsetAngle scaled by a width over b. For rInfo(0)=400 and
        ' rInfo(2)=600, offsetAngle1 = (200/2)/400 * offsetAngle = 0.25 * offsetAngle, a quarter
        ' of the base span on each side. / is floating-point division here, so integer widths are
        ' not truncated.
        offsetAngle1 = ((rInfo(2) - rInfo(0)) / 2) / rInfo(0) * offsetAngle
        ' offsetAngle2 and offsetAngle3 add rInfo(1) and rInfo(3) to the same half-overhang, so
        ' the outermost span can reach differently on its two ends.
        offsetAngle2 = (((rInfo(2) - rInfo(0)) / 2) + rInfo(1)) / rInfo(0) * offsetAngle
        offsetAngle3 = (((rInfo(2) - rInfo(0)) / 2) + rInfo(3)) / rInfo(0) * offsetAngle
        Dim AA1(1) As PointDouble
        ' AA1 first takes the pair for the wall arc's full StartAngle–EndAngle span; only AA1(0)
        ' is read, as the reference for lineangle. After that AA1 is the output of every call, so
        ' each pair is copied into ps before the next call overwrites it.
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, AA1)
        lineangle = ComponentMath.GetTowLinesAngle(AA1(0), pt, Arc.OriginPt)
        angle2 = Arc.EndAngle - Arc.StartAngle
        angle1 = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ' ReDim comes after every early exit and discards old contents, so ps is replaced by 14
        ' new slots only when all lookups succeed; on the type = -1 exit it keeps what the caller
        ' passed.
        ReDim ps(13)
        ' lineangle is pt's angle from AA1(0) about the center. Past half the sweep, the block is
        ' laid back from angle1, otherwise forward from it. With angle1 = 1.0 and offsetAngle =
        ' 0.1, the base span is 0.9–1.0 in this branch and 1.0–1.1 in the other.
        If lineangle > angle2 / 2 Then

            ' The first three pairs share the base span at the inner half-thickness, the radius
            ' and the outer half-thickness, so ps(0..5) cross the wall.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1 - offsetAngle, angle1, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1 - offsetAngle, angle1, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle, angle1, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)
            ' ps(6..7) widen the base span by offsetAngle1 at both ends on the outer face;
            ' ps(8..9) repeat that span d further out.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle1, angle1 + offsetAngle1, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle - offsetAngle1, angle1 + offsetAngle1, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)

            ' The last two pairs run from offsetAngle2 before the base span to offsetAngle3 after
            ' it, at the outer face and then dd beyond it.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle2, angle1 + offsetAngle3, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + dd, angle1 - offsetAngle - offsetAngle2, angle1 + offsetAngle3, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)

        Else
            ' Same radii and widenings as the branch above, but each pair's angles are that
            ' branch's plus offsetAngle, because the base span now starts at angle1.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1, angle1 + offsetAngle, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1, angle1 + offsetAngle, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1, angle1 + offsetAngle, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle1, angle1 + offsetAngle1 + offsetAngle, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle1, angle1 + offsetAngle1 + offsetAngle, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle2, angle1 + offsetAngle3 + offsetAngle, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + dd, angle1 - offsetAngle2, angle1 + offsetAngle3 + offsetAngle, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)
        End If
    End Sub


    ''' <summary>
    ''' 墙体为圆弧的门垛, 柱子类型为L型柱，没包柱
    ''' </summary>
    Private Sub GetArcLPCps(ByVal pt As PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        '获取L字型柱子的单元块
        If type = -1 Then Exit Sub
        ' Same flow as GetArcPCpsT, but the record's indexes play different roles below.
        Dim angle1 As Double, angle2 As Double,   'angle2 为圆心角的度数
            offsetAngle As Double, offsetAngle1 As Double, offsetAngle2 As Double, offsetAngle3 As Double,   '计算偏移的系数
            lineangle As Double,   '插入点与圆弧的夹角 也就是弧度
            b As Integer, d As Integer, dd As Integer,   '厚度 总宽 进深宽度
            thickness As Integer  '点到圆弧所在墙体一侧的水平偏移系数
        Dim rInfo() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), rInfo)      '形参
        If rInfo Is Nothing Then Exit Sub
        thickness = GetWallPlyByFid(fno, fid)
        If thickness = -1 Then Exit Sub
        '0-3d总宽 1-三维进深 4-3d厚度(没包柱的厚度 ) 5-2d总宽 6 2d进深 
        b = rInfo(0)
        thickness = CInt(thickness / 2)
        ' Here the rings sit rInfo(1) and rInfo(1) + rInfo(2) beyond the outer face.
        d = rInfo(1)
        dd = rInfo(1) + rInfo(2)
        offsetAngle = ComponentMath.GetArcAngleByLength(Arc.Radius, b)
        ' The half-overhang comes from rInfo(4) instead of rInfo(2); with rInfo(4)=500 and
        ' rInfo(0)=300 it is (200/2)/300, a third of offsetAngle.
        offsetAngle1 = ((rInfo(4) - rInfo(0)) / 2) / rInfo(0) * offsetAngle
        offsetAngle2 = (((rInfo(4) - rInfo(0)) / 2) + rInfo(5)) / rInfo(0) * offsetAngle
        ' offsetAngle3, which uses rInfo(3), widens the outermost span before the base span, and
        ' offsetAngle2, which uses rInfo(5), widens it after the base span.
        offsetAngle3 = (((rInfo(4) - rInfo(0)) / 2) + rInfo(3)) / rInfo(0) * offsetAngle
        Dim AA1(1) As PointDouble
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, AA1)
        lineangle = ComponentMath.GetTowLinesAngle(AA1(0), pt, Arc.OriginPt)
        angle2 = Arc.EndAngle - Arc.StartAngle
        angle1 = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(13)
        If lineangle > angle2 / 2 Then

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1 - offsetAngle, angle1, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1 - offsetAngle, angle1, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle, angle1, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle1, angle1 + offsetAngle1, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle - offsetAngle1, angle1 + offsetAngle1, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)

            ' The outermost span reaches offsetAngle3 before the base span and offsetAngle2 after
            ' it.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle3, angle1 + offsetAngle2, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + dd, angle1 - offsetAngle - offsetAngle3, angle1 + offsetAngle2, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)

        Else
            ' Angles are the first branch's shifted by +offsetAngle, so the block now starts at
            ' angle1.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1, angle1 + offsetAngle, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1, angle1 + offsetAngle, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1, angle1 + offsetAngle, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle1, angle1 + offsetAngle1 + offsetAngle, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle1, angle1 + offsetAngle1 + offsetAngle, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle3, angle1 + offsetAngle2 + offsetAngle, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + dd, angle1 - offsetAngle3, angle1 + offsetAngle2 + offsetAngle, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)

        End If


    End Sub

    ''' <summary>
    ''' 墙体为圆弧的门垛, 柱子类型为R型柱，没包柱
    ''' </summary>
    Private Sub GetArcRPCps(ByVal pt As PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        '获取R字型柱子的单元块
        If type = -1 Then Exit Sub
        ' Same flow and record layout as GetArcLPCps.
        Dim angle1 As Double, angle2 As Double,   'angle2 为圆心角的度数
            offsetAngle As Double, offsetAngle1 As Double, offsetAngle2 As Double, offsetAngle3 As Double,   '计算偏移的系数
            lineangle As Double,   '插入点与圆弧的夹角 也就是弧度
            b As Integer, d As Integer, dd As Integer,   '厚度 总宽 进深宽度
            thickness As Integer  '点到圆弧所在墙体一侧的水平偏移系数
        Dim rInfo() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), rInfo)      '形参
        If rInfo Is Nothing Then Exit Sub
        thickness = GetWallPlyByFid(fno, fid)
        If thickness = -1 Then Exit Sub
        '0-3d总宽 1-三维进深 4-3d厚度(没包柱的厚度 ) 5-2d总宽 6 2d进深 
        b = rInfo(0)
        thickness = CInt(thickness / 2)
        d = rInfo(1)
        dd = rInfo(1) + rInfo(2)
        offsetAngle = ComponentMath.GetArcAngleByLength(Arc.Radius, b)
        offsetAngle1 = ((rInfo(4) - rInfo(0)) / 2) / rInfo(0) * offsetAngle
        ' The names offsetAngle2 and offsetAngle3 are swapped relative to GetArcLPCps, and so are
        ' their uses below. The same rInfo therefore yields the same fourteen points as that
        ' routine; only the record fetched for type differs.
        offsetAngle2 = (((rInfo(4) - rInfo(0)) / 2) + rInfo(3)) / rInfo(0) * offsetAngle
        offsetAngle3 = (((rInfo(4) - rInfo(0)) / 2) + rInfo(5)) / rInfo(0) * offsetAngle
        Dim AA1(1) As PointDouble
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, AA1)
        lineangle = ComponentMath.GetTowLinesAngle(AA1(0), pt, Arc.OriginPt)
        angle2 = Arc.EndAngle - Arc.StartAngle
        angle1 = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(13)
        ' Chooses backward or forward placement from angle1 exactly as in the routines above.
        If lineangle > angle2 / 2 Then

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1 - offsetAngle, angle1, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1 - offsetAngle, angle1, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle, angle1, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle1, angle1 + offsetAngle1, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle - offsetAngle1, angle1 + offsetAngle1, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)

            ' The outermost pairs run from offsetAngle2, which uses rInfo(3), before the base span
            ' to offsetAngle3, which uses rInfo(5), after it.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle2, angle1 + offsetAngle3, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + dd, angle1 - offsetAngle - offsetAngle2, angle1 + offsetAngle3, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)

        Else
            ' Angles are the first branch's plus offsetAngle.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1, angle1 + offsetAngle, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1, angle1 + offsetAngle, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1, angle1 + offsetAngle, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle1, angle1 + offsetAngle1 + offsetAngle, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle1, angle1 + offsetAngle1 + offsetAngle, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle2, angle1 + offsetAngle + offsetAngle3, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + dd, angle1 - offsetAngle2, angle1 + offsetAngle + offsetAngle3, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)

        End If
    End Sub

    ''' <summary>
    ''' Builds the same fourteen-point layout from a record in which the base width is rInfo(1), so
    ''' every ratio below is taken over rInfo(1) rather than rInfo(0).
    ''' </summary>
    Private Sub GetArcTXPCps(ByVal pt As PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        '获取T字型柱子的单元块
        If type = -1 Then Exit Sub
        Dim angle1 As Double, angle2 As Double,   'angle2 为圆心角的度数
          offsetAngle As Double, offsetAngle1 As Double, offsetAngle2 As Double, offsetAngle3 As Double,   '计算偏移的系数
          lineangle As Double,   '插入点与圆弧的夹角 也就是弧度
          b As Integer, d As Integer, dd As Integer,   '厚度 总宽 进深宽度
          thickness As Integer  '点到圆弧所在墙体一侧的水平偏移系数
        Dim rInfo() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), rInfo)      '形参
        If rInfo Is Nothing Then Exit Sub
        thickness = GetWallPlyByFid(fno, fid)
        If thickness = -1 Then Exit Sub
        '0-3d总宽 1-三维进深 2-3d厚度(包柱的厚度 ) 3-2d总宽 4 2d进深,5-柱子厚度 
        b = rInfo(1)
        thickness = CInt(thickness / 2)
        ' The middle ring is rInfo(4) beyond the outer face; the last ring is rInfo(3) further out
        ' still.
        d = rInfo(4)
        dd = rInfo(3) + rInfo(4)
        offsetAngle = ComponentMath.GetArcAngleByLength(Arc.Radius, b)
        offsetAngle1 = ((rInfo(0) - rInfo(1)) / 2) / rInfo(1) * offsetAngle
        ' offsetAngle2 adds a fixed 100 to the half-overhang. With rInfo(0)=500 and rInfo(1)=300,
        ' offsetAngle1 is 100/300 and offsetAngle2 is 200/300 of offsetAngle.
        offsetAngle2 = (((rInfo(0) - rInfo(1)) / 2) + 100) / rInfo(1) * offsetAngle
        ' offsetAngle3 comes from rInfo(2) and sets the span of both outer rings, ps(8..9) and
        ' ps(12..13).
        offsetAngle3 = ((rInfo(2) - rInfo(1)) / 2) / rInfo(1) * offsetAngle
        Dim AA1(1) As PointDouble
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, AA1)
        lineangle = ComponentMath.GetTowLinesAngle(AA1(0), pt, Arc.OriginPt)
        angle2 = Arc.EndAngle - Arc.StartAngle
        angle1 = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(13)
        If lineangle > angle2 / 2 Then

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1 - offsetAngle, angle1, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1 - offsetAngle, angle1, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle, angle1, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle1, angle1 + offsetAngle1, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)


            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle - offsetAngle3, angle1 + offsetAngle3, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)

            ' Unlike the other routines, ps(10..11) are widened symmetrically, by offsetAngle2 at
            ' both ends.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle2, angle1 + offsetAngle2, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + dd, angle1 - offsetAngle - offsetAngle3, angle1 + offsetAngle3, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)

        Else

            ' Angles are the first branch's plus offsetAngle.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1, angle1 + offsetAngle, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1, angle1 + offsetAngle, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1, angle1 + offsetAngle, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle1, angle1 + offsetAngle1 + offsetAngle, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle3, angle1 + offsetAngle3 + offsetAngle, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle2, angle1 + offsetAngle2 + offsetAngle, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + dd, angle1 - offsetAngle3, angle1 + offsetAngle3 + offsetAngle, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)

        End If


    End Sub

    ''' <summary>
    ''' Same fourteen-point layout for a record whose base width is rInfo(1). Here the last ring is
    ''' a fixed 100 beyond the middle one, and one outer span is lopsided.
    ''' </summary>
    Private Sub GetArcTXLPCps(ByVal pt As PointDouble, ByVal Arc As ArcShape, ByVal fno As Integer, ByVal fid As Integer, ByRef ps() As PointDouble, ByVal type As Integer)
        '获取L字型柱子的单元块
        If type = -1 Then Exit Sub
        Dim angle1 As Double, angle2 As Double,   'angle2 为圆心角的度数
            offsetAngle As Double, offsetAngle1 As Double, offsetAngle2 As Double, offsetangle3 As Double, offsetAngle4 As Double,  '计算偏移的系数
            lineangle As Double,   '插入点与圆弧的夹角  弧度
            b As Integer, d As Integer, dd As Integer,   '厚度 总宽 进深宽度
            thickness As Integer  '点到圆弧所在墙体一侧的水平偏移系数
        Dim rInfo() As Integer = Nothing
        DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), rInfo)      '形参
        If rInfo Is Nothing Then Exit Sub
        thickness = GetWallPlyByFid(fno, fid)
        If thickness = -1 Then Exit Sub
        '0-3d总宽 1-三维内墙厚度 2-三维外墙厚度,3-2d总宽 4 2d进深 5 柱子的厚度
        b = rInfo(1)
        thickness = CInt(thickness / 2)
        ' The middle ring is rInfo(2) beyond the outer face; ps(12..13) use d + 100 below rather
        ' than dd.
        d = rInfo(2)
        dd = rInfo(2) + rInfo(3)
        offsetAngle = ComponentMath.GetArcAngleByLength(Arc.Radius, b)
        offsetAngle1 = ((rInfo(0) - rInfo(1)) / 2) / rInfo(1) * offsetAngle
        ' offsetAngle2 adds rInfo(5) to the half-overhang and widens ps(10..11) after the base
        ' span only.
        offsetAngle2 = (((rInfo(0) - rInfo(1)) / 2) + rInfo(5)) / rInfo(1) * offsetAngle
        ' offsetangle3 sets both outer rings' span; with rInfo(4)=500 and rInfo(1)=300 it is
        ' (200/2)/300, a third of offsetAngle.
        offsetangle3 = (rInfo(4) - rInfo(1)) / 2 / rInfo(1) * offsetAngle
        offsetAngle4 = 100 / rInfo(1) * offsetAngle  ''100是M2A模型中三维与二维的柱子宽度差,只是墙体一侧

        Dim AA1(1) As PointDouble
        ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, Arc.StartAngle, Arc.EndAngle, AA1)
        lineangle = ComponentMath.GetTowLinesAngle(AA1(0), pt, Arc.OriginPt)
        angle2 = Arc.EndAngle - Arc.StartAngle
        angle1 = ComponentMath.GetLineAngle(pt, Arc.OriginPt)
        ReDim ps(13)
        If lineangle > angle2 / 2 Then

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1 - offsetAngle, angle1, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1 - offsetAngle, angle1, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle, angle1, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle1, angle1 + offsetAngle1, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetAngle - offsetangle3, angle1 + offsetangle3, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)


            ' Before the base span this pair reaches offsetAngle1 plus offsetAngle4, a third of
            ' offsetAngle when b = 300; after it, the pair reaches offsetAngle2.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle - offsetAngle1 - offsetAngle4, angle1 + offsetAngle2, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)

            ' Same angles as ps(8..9), placed 100 further out.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d + 100, angle1 - offsetAngle - offsetangle3, angle1 + offsetangle3, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)


        Else

            ' Angles are the first branch's plus offsetAngle, so the block starts at angle1.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius - thickness, angle1, angle1 + offsetAngle, AA1)
            ps(0) = AA1(0)
            ps(1) = AA1(1)
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius, angle1, angle1 + offsetAngle, AA1)
            ps(2) = AA1(0)
            ps(3) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1, angle1 + offsetAngle, AA1)
            ps(4) = AA1(0)
            ps(5) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle1, angle1 + offsetAngle1 + offsetAngle, AA1)
            ps(6) = AA1(0)
            ps(7) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d, angle1 - offsetangle3, angle1 + offsetangle3 + offsetAngle, AA1)
            ps(8) = AA1(0)
            ps(9) = AA1(1)


            ' The lopsided span keeps its extra offsetAngle4 on the side before angle1.
            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness, angle1 - offsetAngle1 - offsetAngle4, angle1 + offsetAngle2 + offsetAngle, AA1)
            ps(10) = AA1(0)
            ps(11) = AA1(1)

            ComponentMath.GetArcTowPs(Arc.OriginPt, Arc.Radius + thickness + d + 100, angle1 - offsetangle3, angle1 + offsetangle3 + offsetAngle, AA1)
            ps(12) = AA1(0)
            ps(13) = AA1(1)


        End If

    End Sub

#End Region

End Class
