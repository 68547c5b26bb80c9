' Trims wall outlines where several wall segments meet at one cross point, so that the inner and
' outer edge lines or arcs of each neighbouring pair end at a common corner. CrossPtAdjust walks
' the given list as a closed ring, pairing each entry with the next and the last with the first.
' It sends each pair to a line-line, arc-arc or mixed handler, using Angle Mod 100 as the segment
' index. Each handler halves both wall thicknesses, asks a geometry routine for the offset corner,
' and writes it into the class's edge arrays: InnerPs/OuterPs hold straight segment k at slots 2k
' and 2k+1 beside MediPs, while IntArcs/OutArcs are patched by angle. Where no corner is found a
' closing-line routine may be used instead, and zero-thickness lines pick their edge by probing
' entities on CAD layer fno.
Imports CadLib
Imports CPT3D
Imports SqlDB
Imports Func
Imports SolvoTixLib
Imports CADImport
Imports CADIntoLib

Partial Public Class AdjustClass
    Inherits BaseComponet
    '***角度调整
    Private Sub CrossPtAdjust(ByVal CurPsfids As ArrayList, ByVal CrossPt As PointDouble, ByVal IsTWall As Integer)
        ' k1 and k2 are the segment indexes of the current pair, taken as Angle Mod 100; for
        ' example an Angle of 305 gives index 5, which addresses MediPs(10) and MediPs(11) for a
        ' straight segment or MidArcs(5) for an arc.
        Dim k1, k2 As Integer

        ' The list is treated as a ring, so n entries give n pairs. An empty list does nothing,
        ' and a single entry is paired with itself by the wrap-around branch.
        For i As Integer = 0 To CurPsfids.Count - 1

            ' The last entry closes the ring by pairing with entry 0, so the corner between the
            ' final and first segments is adjusted too.
            If i = CurPsfids.Count - 1 Then
                ' Type 1 on both sides goes to the line-line handler, the only handler that
                ' receives IsTWall.
                If CType(CurPsfids.Item(i), LineArc).Type = 1 And CType(CurPsfids.Item(0), LineArc).Type = 1 Then
                    k1 = CType(CurPsfids.Item(i), LineArc).Angle Mod 100
                    k2 = CType(CurPsfids.Item(0), LineArc).Angle Mod 100
                    Call LineLineAdjust(k1, k2, CrossPt, IsTWall)
                ElseIf CType(CurPsfids.Item(i), LineArc).Type = 2 And CType(CurPsfids.Item(0), LineArc).Type = 2 Then
                    k1 = CType(CurPsfids.Item(i), LineArc).Angle Mod 100
                    k2 = CType(CurPsfids.Item(0), LineArc).Angle Mod 100
                    Call ArcArcAdjust(k1, k2, CrossPt)
                Else
                    ' Mixed pair: the handlers take the first index as the segment of the kind
                    ' they name first. Any entry whose Type is not 1 is treated as an arc here, so
                    ' a type other than 1 or 2 also ends up in an arc handler.
                    If CType(CurPsfids.Item(i), LineArc).Type = 1 Then
                        k1 = CType(CurPsfids.Item(i), LineArc).Angle Mod 100
                        k2 = CType(CurPsfids.Item(0), LineArc).Angle Mod 100
                        Call LineArcAdjust(k1, k2, CrossPt)
                    Else
                        k1 = CType(CurPsfids.Item(i), LineArc).Angle Mod 100
                        k2 = CType(CurPsfids.Item(0), LineArc).Angle Mod 100
                        Call ArcLineAdjust(k1, k2, CrossPt)
                    End If
                End If
            Else

                ' Same dispatch as the wrap-around branch, but pairing entry i with entry i + 1.
                If CType(CurPsfids.Item(i), LineArc).Type = 1 And CType(CurPsfids.Item(i + 1), LineArc).Type = 1 Then
                    k1 = CType(CurPsfids.Item(i), LineArc).Angle Mod 100
                    k2 = CType(CurPsfids.Item(i + 1), LineArc).Angle Mod 100
                    Call LineLineAdjust(k1, k2, CrossPt, IsTWall)
                ElseIf CType(CurPsfids.Item(i), LineArc).Type = 2 And CType(CurPsfids.Item(i + 1), LineArc).Type = 2 Then
                    k1 = CType(CurPsfids.Item(i), LineArc).Angle Mod 100
                    k2 = CType(CurPsfids.Item(i + 1), LineArc).Angle Mod 100
                    Call ArcArcAdjust(k1, k2, CrossPt)
                Else
                    If CType(CurPsfids.Item(i), LineArc).Type = 1 Then
                        k1 = CType(CurPsfids.Item(i), LineArc).Angle Mod 100
                        k2 = CType(CurPsfids.Item(i + 1), LineArc).Angle Mod 100
                        Call LineArcAdjust(k1, k2, CrossPt)
                    Else
                        k1 = CType(CurPsfids.Item(i), LineArc).Angle Mod 100
                        k2 = CType(CurPsfids.Item(i + 1), LineArc).Angle Mod 100
                        Call ArcLineAdjust(k1, k2, CrossPt)
                    End If
                End If
            End If


        Next
    End Sub

    '直线角度调整
    '参数：直线序号，交点
    Private Sub LineLineAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal IsTWall As Integer)
        Dim LinePt1 As PointDouble
        Dim cw1, cw2 As Integer

        ' Half wall thickness of each line. The Double quotient is converted to Integer with VB's
        ' round-half-to-even rule, so a ply of 25 gives 12 and a ply of 27 gives 14.
        cw1 = GetPlyByType(SelectTypes(k1)) / 2
        cw2 = GetPlyByType(SelectTypes(k2)) / 2

        ' When the closing-line routine reports success, no intersection is computed and neither
        ' line's end points are changed here.
        If AddLineLinecloseLine(k1, k2, Cpt, cw1, cw2, IsTWall) Then Exit Sub

        '求交点
        LinePt1 = New PointDouble
        ' The corner is found from each line's start in MediPs (slot 2k), its half thickness and
        ' the shared cross point; the result goes into LinePt1.
        Call GetLineLineIntOutPt(MediPs(k1 * 2), cw1, MediPs(k2 * 2), cw2, Cpt, LinePt1)


        ' No corner found: both lines keep their current end points.
        If IsPtDblNothing(LinePt1) Then Exit Sub

        ' The same corner is written into the end slot (2k+1) of both lines; IsF 1 and 2 only
        ' matter when a wall has zero thickness.
        Call UpdateLinePt(k1, LinePt1, 1)
        Call UpdateLinePt(k2, LinePt1, 2)
    End Sub

    '直线弧线角度调整
    '参数：直线墙序号，弧线波形序号，交点，直线墙角点索引，弧线墙角点索引
    Private Sub LineArcAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble)
        Dim LinePt1 As PointDouble
        Dim cw1, cw2 As Integer


        ' The arc's thickness comes from ArcSelectTypes, since k2 indexes the arc arrays.
        cw1 = GetPlyByType(SelectTypes(k1)) / 2
        cw2 = GetPlyByType(ArcSelectTypes(k2)) / 2

        '求交点
        LinePt1 = New PointDouble
        Call GetLineArcIntOutPt(MediPs(k1 * 2), cw1, MidArcs(k2).OriginPt, MidArcs(k2).Radius, MidArcs(k2).StartAngle, MidArcs(k2).EndAngle, cw2, Cpt, LinePt1)

        ' Unlike the line-line case, the closing line is added only after the intersection fails,
        ' and then neither segment is updated.
        If IsPtDblNothing(LinePt1) Then
            Call AddLineArcCloseLine(k1, k2, Cpt, cw1, cw2)
            Exit Sub
        End If

        Call UpdateLinePt(k1, LinePt1, 1)
        ' The arc update also receives the cross point, which it uses to decide whether the arc's
        ' start or end moves.
        Call UpdateArcPt(k2, Cpt, LinePt1)
    End Sub

    '弧线直线角度调整
    '参数：弧线序号，直线序号，交点
    Private Sub ArcLineAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble)
        Dim LinePt1 As PointDouble
        Dim cw1, cw2 As Integer                 '两墙体的厚度

        ' Mirror of LineArcAdjust with the arc as the first segment; the line end is updated with
        ' IsF 2.
        cw1 = GetPlyByType(ArcSelectTypes(k1)) / 2
        cw2 = GetPlyByType(SelectTypes(k2)) / 2

        '求交点
        LinePt1 = New PointDouble
        Call GetArcLineIntOutPt(MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, cw1, MediPs(k2 * 2), cw2, Cpt, LinePt1)

        If IsPtDblNothing(LinePt1) Then
            Call AddArcLineCloseLine(k1, k2, Cpt, cw1, cw2)
            Exit Sub
        End If

        Call UpdateArcPt(k1, Cpt, LinePt1)
        Call UpdateLinePt(k2, LinePt1, 2)
    End Sub

    '弧线弧线角度调整
    '参数：弧线序号，弧线序号，交点
    Private Sub ArcArcAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal CPt As PointDouble)
        Dim LinePt1 As PointDouble
        Dim cw1, cw2 As Integer

        cw1 = GetPlyByType(ArcSelectTypes(k1)) / 2
        cw2 = GetPlyByType(ArcSelectTypes(k2)) / 2

        '求交点
        LinePt1 = New PointDouble
        Call GetArcArcIntOutPt(MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, cw1, MidArcs(k2).OriginPt, MidArcs(k2).Radius, MidArcs(k2).StartAngle, MidArcs(k2).EndAngle, cw2, CPt, LinePt1)

        ' Two arcs with no corner point stay unchanged; no closing line is added in this case.
        If IsPtDblNothing(LinePt1) Then Exit Sub

        ' Both arcs are trimmed to the same corner, each choosing its own inner or outer edge by
        ' radius.
        Call UpdateArcPt(k1, CPt, LinePt1)
        Call UpdateArcPt(k2, CPt, LinePt1)
    End Sub

    '更新直线顶点的值
    '直线章节，新直线顶点，新直线顶点 1:内墙边线 2:外墙边线 其他：内墙边线
    Private Sub UpdateLinePt(ByVal k As Integer, ByVal rp As PointDouble, ByVal IsF As Integer)
        Dim pts(1) As PointDouble       '定义直线和新线段的点集,定义有效墙段集合
        ' A zero ply gives the side-of-midline test nothing to separate, so other rules choose
        ' between the inner and outer edge.
        If GetPlyByType(SelectTypes(k)) = 0 Then
            ' Inner and outer starts coincide, so both edges are one line: IsF picks the edge
            ' directly, and any other IsF writes the inner end unless it already equals rp, in
            ' which case the outer end is written.
            If IsSamePoint(InnerPs(k * 2), OuterPs(k * 2)) Then
                If IsF = 1 Then
                    InnerPs(k * 2 + 1) = rp
                ElseIf IsF = 2 Then
                    OuterPs(k * 2 + 1) = rp
                Else
                    If Not IsSamePoint(InnerPs(k * 2 + 1), rp) Then
                        InnerPs(k * 2 + 1) = rp
                    Else
                        OuterPs(k * 2 + 1) = rp
                    End If
                End If
            Else
                ' Starts differ: the edge to move is chosen from the entities meeting the
                ' midline's start on the CAD layer.
                Call UpdateLqPt(MediPs(k * 2 + 1), MediPs(k * 2), InnerPs(k * 2), OuterPs(k * 2), k, rp, True)
            End If
        Else
            pts(0) = rp
            pts(1) = OuterPs(k * 2)
            ' rp lying on the same side of the midline as the outer start belongs to the outer
            ' edge; otherwise it belongs to the inner edge.
            If IsSameSideToLine(MediPs(k * 2), MediPs(k * 2 + 1), pts) Then
                ' An edge whose end already equals its start is collapsed and keeps that end.
                If IsSamePoint(OuterPs(k * 2 + 1), OuterPs(k * 2)) Then Exit Sub
                OuterPs(k * 2 + 1) = rp
            Else
                If IsSamePoint(InnerPs(k * 2 + 1), InnerPs(k * 2)) Then Exit Sub
                InnerPs(k * 2 + 1) = rp
            End If
        End If

    End Sub

    '更新弧线的值
    '圆弧的章节，交点，内墙交点，外墙交点
    Private Sub UpdateArcPt(ByVal k As Integer, ByVal cpt As PointDouble, ByVal rp As PointDouble)
        Dim Angle, tRadius As Double                     '定义两个圆弧顶点的角度
        Dim s_pt, e_pt As PointDouble

        Angle = GetLineAngle(cpt, MidArcs(k).OriginPt)          '弧线虚墙线端点对圆弧圆心的角度
        ' The corner's distance from the arc centre picks the edge: within 1 unit of the inner
        ' arc's radius it is the inner arc, otherwise the outer. For example, an inner radius of
        ' 2950 and a distance of 2950.4 updates IntArcs.
        tRadius = CalcDistance(rp, MidArcs(k).OriginPt)         '弧线交点到圆弧的距离
        s_pt = GetExtendPt(MidArcs(k).OriginPt, MidArcs(k).StartAngle, MidArcs(k).Radius)
        e_pt = GetExtendPt(MidArcs(k).OriginPt, MidArcs(k).EndAngle, MidArcs(k).Radius)


        If Math.Abs(tRadius - IntArcs(k).Radius) < 1 Then
            ' If the cross point is nearer the midline arc's start, the start angle moves;
            ' otherwise the end angle moves.
            If IsSamePoint(s_pt, GetNearPt(cpt, s_pt, e_pt)) Then
                IntArcs(k).StartAngle = GetLineAngle(rp, IntArcs(k).OriginPt)
                ' If the new start leaves more than 360 degrees to the end, 360 is added to the
                ' start.
                If IntArcs(k).EndAngle - IntArcs(k).StartAngle > 360 Then
                    IntArcs(k).StartAngle += 360
                End If
            Else
                IntArcs(k).EndAngle = GetLineAngle(rp, IntArcs(k).OriginPt)
                ' Angles wrap at 360, so an end falling below the start is lifted by a turn; a
                ' start of 350 and a new end of 10 becomes an end of 370, a 20 degree span.
                If IntArcs(k).EndAngle < IntArcs(k).StartAngle Then
                    IntArcs(k).EndAngle += 360
                End If
            End If
        Else
            If IsSamePoint(s_pt, GetNearPt(cpt, s_pt, e_pt)) Then
                OutArcs(k).StartAngle = GetLineAngle(rp, OutArcs(k).OriginPt)
                If OutArcs(k).EndAngle - OutArcs(k).StartAngle > 360 Then
                    OutArcs(k).StartAngle += 360
                End If
            Else
                OutArcs(k).EndAngle = GetLineAngle(rp, OutArcs(k).OriginPt)
                If OutArcs(k).EndAngle < OutArcs(k).StartAngle Then
                    OutArcs(k).EndAngle += 360
                End If
            End If
        End If

    End Sub

    '更新直线中点对应线的值
    '中线点，直线中点，内墙交点，外墙交点，直线章节，实墙顶点，是否为实任意线0为实任意线，1为中线
    Private Sub UpdateLqPt(ByVal pt1 As PointDouble, ByVal cpt As PointDouble, ByVal intpt As PointDouble, ByVal outpt As PointDouble, ByVal k As Integer, ByVal rp As PointDouble, ByVal IsS As Boolean)
        Dim Angle As Double         '定义角度
        Dim Ac As Integer           '定义直线中点到气泡线的最小角度线段
        Dim DistLine1 As Double     '定义交点到C1距离
        Dim DistLine2 As Double     '定义交点到C2距离
        Dim Slope As Double         '实墙端点的切线角度
        Dim tMbr As New MBRVar

        Dim FillObjStr() As Integer

        Dim Ps(1) As PointDouble


        '范围确定
        Ps(0) = cpt
        ' Ps(0) is the midline start where the corner lies, Ps(1) the midline's other end.
        Ps(1) = pt1
        ' Midline direction, compared with each touching entity's tangent to skip entities that
        ' continue straight along it.
        Slope = GetLineAngle(Ps(1), Ps(0))      '获取直线的角度
        Call GetMbrValue(Ps, tMbr)

        Erase FillObjStr
        ' Only entities on layer fno inside the midline's bounding box are fetched; their ids
        ' return in FillObjStr.
        Call CadObj.GetLayerObj(fno, tMbr.XMin, tMbr.YMin, tMbr.XMax, tMbr.YMax, FillObjStr, True)

        Ac = 0
        ' 360 is the starting minimum, so any qualifying entity with a smaller angle replaces it.
        Angle = 360


        ' With no entity in range the edge points are left unchanged.
        If FillObjStr Is Nothing Then Exit Sub
        Dim pi As PointDouble

        For i = 0 To FillObjStr.Length - 1
            Dim psi, pej As PointDouble
            Dim StartAngle, EndAngle As Double
            Dim Entity As GraphicsBlock
            Entity = CadObj.GetObjValue(fno, FillObjStr(i))
            If Entity Is Nothing Then Continue For

            Call Entity.GetBegEndPoint(psi, pej)

            StartAngle = 0
            EndAngle = 0
            ' Only entities that start or end exactly at the midline start take part; all others
            ' are skipped.
            If IsSamePoint(Ps(0), psi) Then
                StartAngle = GetLQAngle(Entity, Ps(0))      '获取直线和实墙的交点到线段的最近点的角度
                ' An entity whose tangent at the corner is within 0.1 degree of the midline
                ' direction runs along the midline and is ignored.
                If Math.Abs(Slope - StartAngle) >= 0.1 Then
                    If TypeOf (Entity) Is PolyLineBlock Then
                        '若为直段，判断最短夹角方向
                        If IsS Then
                            ' For a straight entity the angle is measured at the corner between
                            ' its far end and the midline's far end; IsS swaps the two arms, which
                            ' changes the side the angle is measured from.
                            EndAngle = GetTowLinesAngle(pej, Ps(1), Ps(0))
                        Else
                            EndAngle = GetTowLinesAngle(Ps(1), pej, Ps(0))
                        End If
                    Else
                        '保证所有确定的角度均为逆时针方向
                        If IsS Then
                            ' Arc entities are passed with mirrored angles (360 minus end, 360
                            ' minus start), the same mirroring GetLQAngle applies.
                            EndAngle = GetArcLineAngle(GetOriginPtByMbr(Entity.DblMbr), GetRadiusByMbr(Entity.DblMbr), 360 - CType(Entity, ArcBlock).EndAng, 360 - CType(Entity, ArcBlock).StartAng, Ps(1), Ps(0))
                        Else
                            EndAngle = GetLineArcAngle(Ps(1), GetOriginPtByMbr(Entity.DblMbr), GetRadiusByMbr(Entity.DblMbr), 360 - CType(Entity, ArcBlock).EndAng, 360 - CType(Entity, ArcBlock).StartAng, Ps(0))
                        End If
                    End If
                Else
                    Continue For
                End If
            ElseIf IsSamePoint(Ps(0), pej) Then
                StartAngle = GetLQAngle(Entity, Ps(0))
                If Math.Abs(Slope - StartAngle) >= 0.1 Then
                    If TypeOf (Entity) Is PolyLineBlock Then
                        If IsS Then
                            EndAngle = GetTowLinesAngle(psi, Ps(1), Ps(0))
                        Else
                            EndAngle = GetTowLinesAngle(Ps(1), psi, Ps(0))
                        End If
                    Else
                        If IsS Then
                            EndAngle = GetArcLineAngle(GetOriginPtByMbr(Entity.DblMbr), GetRadiusByMbr(Entity.DblMbr), 360 - CType(Entity, ArcBlock).EndAng, 360 - CType(Entity, ArcBlock).StartAng, Ps(1), Ps(0))
                        Else
                            EndAngle = GetLineArcAngle(Ps(1), GetOriginPtByMbr(Entity.DblMbr), GetRadiusByMbr(Entity.DblMbr), 360 - CType(Entity, ArcBlock).EndAng, 360 - CType(Entity, ArcBlock).StartAng, Ps(0))
                        End If
                    End If
                Else
                    Continue For
                End If
            Else
                Continue For
            End If

            ' The smallest angle among all qualifying entities is kept.
            If EndAngle < Angle Then        '获取直线和实墙的交点到线段的最近点的角度
                Angle = EndAngle    '获取直线中点到实墙的最小角度
                Ac = FillObjStr(i)
            End If
        Next

        '获取直线中点到距离最近的实墙交点的距离
        DistLine1 = CalcDistance(Ps(1), intpt)

        ' Distances from the midline's far end to the inner and outer start points.
        DistLine2 = CalcDistance(Ps(1), outpt)


        pi = Nothing             '获取实墙线段的点集
        ' Above 180, including when no entity qualified and Angle stays 360, the start farther
        ' from the far end is chosen; otherwise the nearer one. With distances 40 (inner) and 60
        ' (outer), an angle of 90 selects inner and 270 selects outer.
        If Angle > 180 Then
            If DistLine1 > DistLine2 Then
                pi = intpt
            Else
                pi = outpt
            End If
        Else
            If DistLine1 < DistLine2 Then
                pi = intpt
            Else
                pi = outpt
            End If
        End If

        ' The choice is checked against the inner start, so callers pass InnerPs(k*2) and
        ' OuterPs(k*2) as intpt and outpt; only end slot 2k+1 of that edge is written.
        If IsSamePoint(pi, InnerPs(k * 2)) Then
            InnerPs(k * 2 + 1) = rp
        Else
            OuterPs(k * 2 + 1) = rp
        End If
    End Sub

    '更新中线弧线对应弧线的值
    '中线弧线， 虚线弧线点， 实内弧线， 实外，弧线章节， 实墙交点， 是否为实任意线
    Private Sub UpdateArcLqPt(ByVal Arcs As ArcShape, ByVal cpt As PointDouble, ByVal ints As ArcShape, ByVal outs As ArcShape, ByVal k As Integer, ByVal rp As PointDouble, ByVal IsS As Boolean)
        Dim Angle As Double         '定义直线中点到气泡线的最小角度
        Dim Ac As Integer           '定义直线中点到气泡线的最小角度线段
        Dim DistLine1 As Double     '定义交点到C1距离
        Dim DistLine2 As Double     '定义交点到C2距离
        Dim Slope As Double           '定义弧线controlang方向的线
        Dim Ps() As PointDouble     '定义实墙直线点集
        Dim ipt, fpt As PointDouble         '弧线的点坐标，第一点，第二点
        Dim tMbr As New MBRVar          '定义范围
        Dim dblmbr As New MBRDoubleVar  '定义范围
        Dim FillObjStr() As Integer         '实体集合
        Dim pi As PointDouble

        '范围确定
        Slope = LayerObjectClass.GetTangentSlope(cpt, Arcs.OriginPt, Arcs.Radius, Arcs.StartAngle, Arcs.EndAngle, (Arcs.StartAngle + Arcs.EndAngle) / 2)
        ' Candidate entities come from the bounding box of the whole midline arc.
        dblmbr = OverlayClass.GetMbrByArc(Arcs.OriginPt, Arcs.Radius, Arcs.StartAngle, Arcs.EndAngle)
        Call SetMbrByDblmbr(dblmbr, tMbr)


        Erase FillObjStr
        Call CadObj.GetLayerObj(fno, tMbr.XMin, tMbr.YMin, tMbr.XMax, tMbr.YMax, FillObjStr, True)


        '第一步：求直线与实任意墙的最近点的夹角
        '第二部：求到实墙的最近的点
        Ac = 0
        Angle = 360


        '求实弧线的范围点，及对应的外弧线的范围点tpt
        ReDim Ps(1)
        ' GetArcTowPs fills Ps with the arc's end points; Ps(1) is then compared with the cross
        ' point to learn which arc end the corner is at.
        Call GetArcTowPs(Arcs.OriginPt, Arcs.Radius, Arcs.StartAngle, Arcs.EndAngle, Ps)


        ' Tangent direction of the arc at the cross point, used as the reference slope and to
        ' build a probe point.
        Slope = LayerObjectClass.GetTangentSlope(cpt, Arcs.OriginPt, Arcs.Radius, Arcs.StartAngle, Arcs.EndAngle, (Arcs.StartAngle + Arcs.EndAngle) / 2)          '对应的实墙

        ' If the corner is at the arc end held in Ps(1), the inner and outer arcs' end-angle
        ' points are the candidates; otherwise their start-angle points. Ps then becomes the cross
        ' point plus a probe 1000 units along the tangent.
        If IsSamePoint(Ps(1), cpt) Then
            Ps(1) = GetExtendPt(cpt, Slope, 1000)
            Ps(0) = cpt
            ipt = GetExtendPt(ints.OriginPt, ints.EndAngle, ints.Radius)
            fpt = GetExtendPt(outs.OriginPt, outs.EndAngle, outs.Radius)
        Else
            Ps(1) = GetExtendPt(cpt, Slope, 1000)
            Ps(0) = cpt
            ipt = GetExtendPt(ints.OriginPt, ints.StartAngle, ints.Radius)
            fpt = GetExtendPt(outs.OriginPt, outs.StartAngle, outs.Radius)
        End If

        ' Nothing is updated when no entity lies in the arc's bounding box.
        If FillObjStr Is Nothing Then Exit Sub

        For j = 0 To FillObjStr.Length - 1
            Dim Entity As GraphicsBlock
            Dim psi, pej As PointDouble
            Dim StartAngle, EndAngle As Double
            Entity = CadObj.GetObjValue(fno, FillObjStr(j))
            If Entity Is Nothing Then Continue For

            Call Entity.GetBegEndPoint(psi, pej)

            StartAngle = 0
            EndAngle = 0
            If IsSamePoint(Ps(0), psi) Then
                StartAngle = GetLQAngle(Entity, Ps(0))      '获取直线和实墙的交点到线段的最近点的角度
                ' As in UpdateLqPt, entities within 0.1 degree of the reference slope are skipped,
                ' but arc entities here are passed with their stored angles, not mirrored.
                If Math.Abs(Slope - StartAngle) >= 0.1 Then
                    If TypeOf (Entity) Is PolyLineBlock Then
                        '若为直段，判断最短夹角方向
                        If IsS Then
                            EndAngle = GetTowLinesAngle(pej, Ps(1), Ps(0))
                        Else
                            EndAngle = GetTowLinesAngle(Ps(1), pej, Ps(0))
                        End If
                    Else
                        '保证所有确定的角度均为逆时针方向
                        If IsS Then
                            EndAngle = GetArcLineAngle(GetOriginPtByMbr(Entity.DblMbr), GetRadiusByMbr(Entity.DblMbr), CType(Entity, ArcBlock).StartAng, CType(Entity, ArcBlock).EndAng, Ps(1), Ps(0))
                        Else
                            EndAngle = GetLineArcAngle(Ps(1), GetOriginPtByMbr(Entity.DblMbr), GetRadiusByMbr(Entity.DblMbr), CType(Entity, ArcBlock).StartAng, CType(Entity, ArcBlock).EndAng, Ps(0))
                        End If
                    End If
                Else
                    Continue For
                End If
            ElseIf IsSamePoint(Ps(0), pej) Then
                StartAngle = GetLQAngle(Entity, Ps(0))
                If Math.Abs(Slope - StartAngle) >= 0.1 Then
                    If TypeOf (Entity) Is PolyLineBlock Then
                        If IsS Then
                            EndAngle = GetTowLinesAngle(psi, Ps(1), Ps(0))
                        Else
                            EndAngle = GetTowLinesAngle(Ps(1), psi, Ps(0))
                        End If
                    Else
                        If IsS Then
                            EndAngle = GetArcLineAngle(GetOriginPtByMbr(Entity.DblMbr), GetRadiusByMbr(Entity.DblMbr), CType(Entity, ArcBlock).StartAng, CType(Entity, ArcBlock).EndAng, Ps(1), Ps(0))
                        Else
                            EndAngle = GetLineArcAngle(Ps(1), GetOriginPtByMbr(Entity.DblMbr), GetRadiusByMbr(Entity.DblMbr), CType(Entity, ArcBlock).StartAng, CType(Entity, ArcBlock).EndAng, Ps(0))
                        End If
                    End If
                Else
                    Continue For
                End If
            Else
                Continue For
            End If

            If EndAngle < Angle Then        '获取直线和实墙的交点到线段的最近点的角度
                Angle = EndAngle    '获取直线中点到实墙的最小角度
                Ac = FillObjStr(j)
            End If
        Next


        '获取直线中点到距离最近的实墙交点的距离
        DistLine1 = CalcDistance(Ps(1), ipt)

        DistLine2 = CalcDistance(Ps(1), fpt)


        pi = Nothing             '获取实墙线段的点集
        ' Same selection rule as UpdateLqPt, with distances measured from the tangent probe point.
        If Angle > 180 Then
            If DistLine1 > DistLine2 Then
                pi = ipt
            Else
                pi = fpt
            End If
        Else
            If DistLine1 < DistLine2 Then
                pi = ipt
            Else
                pi = fpt
            End If
        End If

        ' The chosen point fixes inner or outer arc; whether it came from the end angle decides if
        ' EndAngle or StartAngle is replaced, with the same 360-degree normalisation as
        ' UpdateArcPt.
        If IsSamePoint(pi, ipt) Then
            If IsSamePoint(ipt, GetExtendPt(ints.OriginPt, ints.EndAngle, ints.Radius)) Then
                IntArcs(k).EndAngle = GetLineAngle(rp, IntArcs(k).OriginPt)
                If IntArcs(k).EndAngle < IntArcs(k).StartAngle Then IntArcs(k).EndAngle += 360
            Else
                IntArcs(k).StartAngle = GetLineAngle(rp, IntArcs(k).OriginPt)
                If IntArcs(k).EndAngle - IntArcs(k).StartAngle > 360 Then IntArcs(k).StartAngle += 360
            End If
        Else
            If IsSamePoint(fpt, GetExtendPt(outs.OriginPt, outs.EndAngle, outs.Radius)) Then
                OutArcs(k).EndAngle = GetLineAngle(rp, OutArcs(k).OriginPt)
                If OutArcs(k).EndAngle < OutArcs(k).StartAngle Then OutArcs(k).EndAngle += 360
            Else
                OutArcs(k).StartAngle = GetLineAngle(rp, OutArcs(k).OriginPt)
                If OutArcs(k).EndAngle - OutArcs(k).StartAngle > 360 Then OutArcs(k).StartAngle += 360
            End If
        End If
    End Sub

    '获取实体对应点的两边的切线角度
    '实体对应的点，实体，实体对应的直线点
    Private Function GetLQAngle(ByVal graphy As GraphicsBlock, ByVal tPt As PointDouble) As Double
        Dim tPs(1) As PointDouble
        ' For a polyline only its first two points are used: the angle runs from the given point
        ' toward whichever of them it does not match.
        If TypeOf (graphy) Is PolyLineBlock Then
            ReDim tPs(1)
            tPs = CType(graphy, PolyLineBlock).ps
            If IsSamePoint(tPs(0), tPt) Then
                Return GetLineAngle(tPs(1), tPt)
            Else
                Return GetLineAngle(tPs(0), tPt)
            End If
        Else
            Dim tArc As New ArcBlock
            tArc = graphy
            ' For an arc the tangent slope at the point is returned, with the stored angles
            ' mirrored as 360 minus end and 360 minus start.
            Return LayerObjectClass.GetTangentSlope(tPt, GetOriginPtByMbr(graphy.DblMbr), GetRadiusByMbr(graphy.DblMbr), 360 - tArc.EndAng, 360 - tArc.StartAng, (tArc.StartAng + tArc.EndAng) / 2)
        End If
    End Function


    '添加两个内外墙段
    Private Sub AdjustDTIntOutLine(ByVal k As Integer)
        Dim LayPCode As Integer
        Dim TArc As GraphyRec
        Dim pts, pts1 As PointDouble()
        Dim tAngle(1) As Double
        Dim cwidth As Integer

        ' Uses GetWallPlyByType rather than GetPlyByType; a zero half thickness leaves the line
        ' untouched.
        cwidth = GetWallPlyByType(SelectTypes(k)) / 2
        If cwidth = 0 Then Exit Sub

        ReDim pts(1)
        pts(0) = MediPs(k * 2)
        pts(1) = MediPs(k * 2 + 1)
        ReDim pts1(1)
        pts1(0) = MediPs(k * 2)
        pts1(1) = MediPs(k * 2 + 1)
        ' Two copies of the midline are shifted sideways by plus and minus the half thickness,
        ' giving the two edge lines.
        Call MoveByCross(pts(0), pts(1), cwidth)
        Call MoveByCross(pts1(0), pts1(1), -cwidth)

        TArc = New GraphyRec
        TArc.type = -1
        TArc.fid = ProjFid.NextVal
        LayPCode = GetLayPenCode(SelectTypes(k))
        ' A line joining the two offset end points is added to layer fno1 with a fresh fid,
        ' closing the wall at this end.
        Call AddLine(fno1, TArc, pts(1), pts1(1), LayPCode)

        '确定哪个点进行替换
        tAngle(0) = GetLineAngle(MediPs(k * 2), MediPs(k * 2 + 1))
        ' If the direction from the inner start to the plus-offset end matches the midline
        ' direction within 0.5 degree, the plus offset becomes the inner edge; otherwise the two
        ' are swapped. Only end slots 2k+1 change.
        tAngle(1) = GetLineAngle(InnerPs(k * 2), pts(1))

        If Math.Abs(tAngle(0) - tAngle(1)) < 0.5 Then
            InnerPs(k * 2 + 1) = pts(1)
            OuterPs(k * 2 + 1) = pts1(1)
        Else
            InnerPs(k * 2 + 1) = pts1(1)
            OuterPs(k * 2 + 1) = pts(1)
        End If

    End Sub


    '调整平行中线
    '参数：前片向Z型墙，横向平行线，中线墙
    Private Sub ZWalllMidLineAdjust(ByVal PreLineArc As LineArc, ByVal HzLineArc As LineArc, ByVal MidLineArc As LineArc, ByVal CrossPt As PointDouble)

    End Sub


End Class
