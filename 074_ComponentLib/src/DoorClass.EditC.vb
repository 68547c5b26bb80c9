' Builds the plan-view geometry of arc-shaped sliding doors. Two point builders read the door's
' arc from CadObj, a size table from the database and half the thickness of the enclosing wall.
' They then fill a 14-point array with endpoint pairs of concentric arcs centred on the arc's
' midpoint. EditC and EditArcC take point arrays like this and write a line or arc on layer fno,
' the outline union on fno+1 and the caption on fno+2, all tagged with one record, so callers pass
' the base layer of that three-layer group.
Imports CadLib, Func

Partial Public Class DoorClass
    Inherits BaseComponet

#Region "创建图形对象"
    ''' <summary>
    ''' 推拉移门平面布置图标注点（弧门）
    ''' </summary>
    Private Sub GetReArcTXRPCps(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByRef ps() As CadLib.PointDouble)
        ' Only arc doors are handled. For any other object, a missing size table or no enclosing
        ' wall, the method returns before the ReDim, and ps keeps whatever the caller passed in.
        Dim handleObj = CadObj.GetObjValue(fno, fid)
        If TypeOf handleObj Is ArcBlock Then
            Dim vals() As Integer = Nothing
            DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), vals)
            If vals Is Nothing Then Exit Sub
            Dim wall_width As Integer
            GetMDWallWidth(fno, fid, wall_width)
            If wall_width = -1 Then Exit Sub
            Dim h1 As Integer = vals(1)
            Dim h2 As Integer = vals(2)
            Dim h3 As Integer = vals(4) + vals(2)
            ' angle is the sweep that arc length vals(1) covers on the door radius, and a, a1, a2
            ' and a3 turn other lengths into angles with the same ratio, angle / vals(1). For
            ' example, vals(0)=1000, vals(1)=800 and angle=20 give a = 100/800*20 = 2.5, so pair
            ' 6/7 reaches 2.5 degrees past each end of the 20-degree door.
            Dim angle As Double = ComponentMath.GetArcAngleByLength(ComponentMath.GetRadiusByMbr(handleObj.DblMbr), h1)
            Dim a As Double = (vals(0) - vals(1)) / 2 / vals(1) * angle
            Dim a1 As Double = ((vals(0) - vals(1)) / 2 + vals(3)) / vals(1) * angle
            ' The end-side extension uses a fixed length of 100, where the start side uses
            ' vals(3).
            Dim a2 As Double = ((vals(0) - vals(1)) / 2 + 100) / vals(1) * angle
            Dim a3 As Double = (vals(5) - vals(1)) / 2 / vals(1) * angle
            ' Midpoint of the arc after both stored angles are mirrored as 360 minus the angle;
            ' StartAng 30 and EndAng 90 give (270 + 330) / 2 = 300.
            Dim rot_angle As Double = (360 - DirectCast(handleObj, ArcBlock).EndAng + 360 - DirectCast(handleObj, ArcBlock).StartAng) / 2
            Dim h As Double = angle / 2
            Dim Arcps(1) As CadLib.PointDouble
            ' Seven (start, end) pairs: 0/1 at radius minus half wall, 2/3 at the radius, 4/5 at
            ' radius plus half wall, 6/7 on that same circle widened by a, 8/9 further out by h2
            ' and widened by a3, 10/11 widened unevenly by a1 and a2, and 12/13 further out by h3
            ' and widened by a3.
            ReDim ps(13)

            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) - wall_width, rot_angle - h, rot_angle + h, Arcps)
            ps(0) = Arcps(0) : ps(1) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr), rot_angle - h, rot_angle + h, Arcps)
            ps(2) = Arcps(0) : ps(3) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width, rot_angle - h, rot_angle + h, Arcps)
            ps(4) = Arcps(0) : ps(5) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width, rot_angle - h - a, rot_angle + h + a, Arcps)
            ps(6) = Arcps(0) : ps(7) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width + h2, rot_angle - h - a3, rot_angle + h + a3, Arcps)
            ps(8) = Arcps(0) : ps(9) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width, rot_angle - h - a1, rot_angle + h + a2, Arcps)
            ps(10) = Arcps(0) : ps(11) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width + h3, rot_angle - h - a3, rot_angle + h + a3, Arcps)
            ps(12) = Arcps(0) : ps(13) = Arcps(1)
        End If
    End Sub

    ''' <summary>
    ''' Same construction as GetReArcTXRPCps, except that the end-side extension a2 comes from
    ''' vals(6) instead of the fixed 100, so the size table must hold at least seven entries.
    ''' </summary>
    Private Sub GetReArcTXDPCps(ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByRef ps() As CadLib.PointDouble)
        Dim handleObj = CadObj.GetObjValue(fno, fid)
        If TypeOf handleObj Is ArcBlock Then
            Dim vals() As Integer = Nothing
            DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(type), vals)
            If vals Is Nothing Then Exit Sub
            Dim wall_width As Integer
            GetMDWallWidth(fno, fid, wall_width)
            If wall_width = -1 Then Exit Sub
            Dim h1 As Integer = vals(1)
            Dim h2 As Integer = vals(2)
            Dim h3 As Integer = vals(2) + vals(4)

            Dim angle As Double = ComponentMath.GetArcAngleByLength(ComponentMath.GetRadiusByMbr(handleObj.DblMbr), h1)
            Dim a As Double = (vals(0) - vals(1)) / 2 / vals(1) * angle
            Dim a1 As Double = ((vals(0) - vals(1)) / 2 + vals(3)) / vals(1) * angle
            Dim a2 As Double = ((vals(0) - vals(1)) / 2 + vals(6)) / vals(1) * angle
            Dim a3 As Double = (vals(5) - vals(1)) / 2 / vals(1) * angle

            Dim rot_angle As Double = (360 - DirectCast(handleObj, ArcBlock).EndAng + 360 - DirectCast(handleObj, ArcBlock).StartAng) / 2
            Dim h As Double = angle / 2
            Dim Arcps(1) As CadLib.PointDouble
            ReDim ps(13)

            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) - wall_width, rot_angle - h, rot_angle + h, Arcps)
            ps(0) = Arcps(0) : ps(1) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr), rot_angle - h, rot_angle + h, Arcps)
            ps(2) = Arcps(0) : ps(3) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width, rot_angle - h, rot_angle + h, Arcps)
            ps(4) = Arcps(0) : ps(5) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width, rot_angle - h - a, rot_angle + h + a, Arcps)
            ps(6) = Arcps(0) : ps(7) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width + h2, rot_angle - h - a3, rot_angle + h + a3, Arcps)
            ps(8) = Arcps(0) : ps(9) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width, rot_angle - h - a1, rot_angle + h + a2, Arcps)
            ps(10) = Arcps(0) : ps(11) = Arcps(1)
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr) + wall_width + h3, rot_angle - h - a3, rot_angle + h + a3, Arcps)
            ps(12) = Arcps(0) : ps(13) = Arcps(1)
        End If
    End Sub

    ''' <summary>
    ''' Gives half the thickness of the first wall on the wall layer that contains the door, because
    ''' callers offset both faces from the centre line. If no wall matches, WallWidth is -1.
    ''' </summary>
    Private Sub GetMDWallWidth(ByVal fno As Integer, ByVal fid As Integer, ByRef WallWidth As Integer)
        ' -1 is the not-found result that both arc point builders check before using the width.
        WallWidth = -1
        Dim objs() As Integer
        Dim handleObj = CadObj.GetObjValue(fno, fid)
        Dim mbr As New CadLib.MBRVar
        ' The search box is the door's bounding box: the polyline's points, or otherwise the
        ' object read as an arc with its angles mirrored the same way as in the point builders.
        If TypeOf handleObj Is CadLib.PolyLineBlock Then
            LayerObjectClass.GetMbrValue(DirectCast(handleObj, CadLib.PolyLineBlock).ps, mbr)
        Else
            LayerObjectClass.GetMbrValue(ComponentMath.GetOriginPtByMbr(handleObj.DblMbr), ComponentMath.GetRadiusByMbr(handleObj.DblMbr), 360 - DirectCast(handleObj, ArcBlock).EndAng, 360 - DirectCast(handleObj, ArcBlock).StartAng, mbr)
        End If
        objs = Nothing
        ' Walls sit on a layer derived from the door's layer, and only the objects found there
        ' within the door's box are tested.
        Dim Qno As Integer = LayerObjectClass.Swalefno(fno, WallClass.QCNO)
        CadObj.GetLayerObj(Qno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, objs, True)
        If objs Is Nothing Then Exit Sub
        For i As Integer = 0 To objs.Length - 1
            Dim Wallobj = CadObj.GetObjValue(Qno, objs(i))
            ' The first wall that contains the door decides the width, and later matches are not
            ' looked at.
            If LayerObjectClass.WallContainDoor(Wallobj, handleObj) = True Then
                Dim WallRec = New CadLib.GraphyRec
                CadObj.GetRecByfid(Qno, objs(i), WallRec)
                Dim vals() As Integer = Nothing
                DBOperationClass.GetMapInfoById(DBOperationClass.GetPubId(WallRec.type), vals)
                ' CInt rounds halves to the even integer, so a thickness of 245 gives 122 and 247
                ' gives 124.
                WallWidth = CInt(vals(0) / 2)
                Exit Sub
            End If
        Next
    End Sub

    Private Sub EditC(ByVal ps() As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer)
        ' The status returned for this door goes into the record that tags all three entities
        ' written below: the line ps(8)-ps(9) on fno, the outline on fno+1 and the caption on
        ' fno+2.
        Dim statu As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim lines() As CadLib.PolyLineBlock
        Dim rec = New CadLib.GraphyRec

        rec.fid = fid
        rec.status = statu
        rec.caption = DBOperationClass.GetNameByType(type)
        rec.type = type

        EditLine(fno, rec, CadObj, ps(8), ps(9))

        ' Four chords between the pairs 0/1, 2/3, 4/5 and 6/7, closed at both ends by the sides
        ' 0-6 and 1-7.
        ReDim lines(5)
        lines(0) = LineObj(ps(0), ps(1))
        lines(1) = LineObj(ps(2), ps(3))
        lines(2) = LineObj(ps(4), ps(5))
        lines(3) = LineObj(ps(6), ps(7))
        lines(4) = LineObj(ps(0), ps(6))
        lines(5) = LineObj(ps(1), ps(7))

        EditUnion(fno + 1, rec, CadObj, lines, Nothing)

        ' The caption goes on chord 6-7 when ps(6) lies above ps(0), otherwise on chord 0-1, and
        ' its two points are passed with the smaller X first so the text runs left to right.
        If ps(6).Y > ps(0).Y Then
            If ps(6).X < ps(7).X Then
                EditFont(fno + 2, fid, type, CadObj, ps(6), ps(7), DBOperationClass.GetNameByType(type))
            Else
                EditFont(fno + 2, fid, type, CadObj, ps(7), ps(6), DBOperationClass.GetNameByType(type))
            End If
        Else
            If ps(1).X < ps(0).X Then
                EditFont(fno + 2, fid, type, CadObj, ps(1), ps(0), DBOperationClass.GetNameByType(type))
            Else
                EditFont(fno + 2, fid, type, CadObj, ps(0), ps(1), DBOperationClass.GetNameByType(type))
            End If
        End If
    End Sub

    Private Sub EditArcC(ByVal ps() As CadLib.PointDouble, ByVal Orig As CadLib.PointDouble, ByVal fno As Integer, ByVal fid As Integer, ByVal type As Integer, ByVal r As Double)
        Dim arcs() As CadLib.ArcBlock
        Dim lines() As CadLib.PolyLineBlock
        Dim startangle As Double = 0
        ' endangle is the angle between ps(0) and ps(1) as seen from Orig, and it is used as the
        ' sweep added to startangle for every arc.
        Dim endangle As Double = ComponentMath.GetTowLinesAngle(ps(0), ps(1), Orig)
        startangle = ComponentMath.GetLineAngle(ps(0), Orig)

        ' Four concentric arcs share that span, each with its radius taken as the distance from
        ' Orig to ps(0), ps(2), ps(4) or ps(6), so each pair must lie on a circle around Orig for
        ' its arc to meet both points.
        ReDim arcs(3)
        Dim h As Double = 0
        h = ComponentMath.CalcDistance(Orig, ps(0))
        arcs(0) = ArcObj(Orig, h, startangle, startangle + endangle)
        h = ComponentMath.CalcDistance(Orig, ps(2))
        arcs(1) = ArcObj(Orig, h, startangle, startangle + endangle)
        h = ComponentMath.CalcDistance(Orig, ps(4))
        arcs(2) = ArcObj(Orig, h, startangle, startangle + endangle)
        h = ComponentMath.CalcDistance(Orig, ps(6))
        arcs(3) = ArcObj(Orig, h, startangle, startangle + endangle)

        ' Two lines join the second and fourth arcs at their ends.
        ReDim lines(1)
        lines(0) = LineObj(ps(2), ps(6))
        lines(1) = LineObj(ps(3), ps(7))

        Dim statu As Integer = LayParamClass.EditLayParam(CadObj, fno, fid)
        Dim rec = New CadLib.GraphyRec
        rec.fid = fid
        rec.type = type
        rec.caption = DBOperationClass.GetNameByType(type)
        rec.status = statu
        EditUnion(fno + 1, rec, CadObj, lines, arcs)
        ' The arc on fno uses the given radius r, while the caption on fno+2 uses h, which at this
        ' point still holds the ps(6) radius from the last arc.
        EditArc(fno, rec, CadObj, Orig, r, startangle, startangle + endangle)
        EditArcFont(fno + 2, rec, CadObj, Orig, h, startangle, startangle + endangle)
    End Sub
#End Region
End Class
