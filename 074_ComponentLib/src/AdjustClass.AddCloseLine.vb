' Closes the open ends of straight and arc segments that meet at a junction point, by trimming
' their edge points or arc angles and drawing short closing lines. FindCrossPtLine gathers every
' selected line and arc that touches a junction and gives each a sortable angle key.
' FindCrossPtTZLine then splits them by their IST flag, and OrderByAngle sorts each group by that
' key. The close-line methods then work on pairs of segments through shared state: the paired
' point arrays MediPs, InnerPs and OuterPs (entries k*2 and k*2+1 per line), the arc arrays
' MidArcs, IntArcs and OutArcs, and the drawing target fno1.
Imports CadLib
Imports CadLib.CadOperation
Imports CadLib.ShapeClass
Imports ComponentLib.LayerObjectClass
Imports ComponentLib.ObjectClass
Imports Func
Imports Func.ComponentMath
Imports Func.DBOperationClass

Partial Public Class AdjustClass
    Inherits BaseComponet


    '两线弧,弧弧求倒角中点,输入的参数为第一条直母线，末条弧的索引值
    Private Sub GetLineArcArcMidPt(k1 As Integer, k2 As Integer, cpt As PointDouble, ByRef arc As ArcShape)
        ' Four candidate trim points are found first: line k1's inner and outer edges, each taken
        ' as a point pair at k1*2 and k1*2+1, crossed with arc, then arc crossed with arc k2's
        ' inner and outer copies, with cpt also passed to GetArcArcIntersectPt.
        Dim intPt1 As PointDouble = GetArcLineIntersectPt(InnerPs(k1 * 2), InnerPs(k1 * 2 + 1), arc.OriginPt, arc.Radius,
                                                          arc.StartAngle, arc.EndAngle) '内腿与弧的交点
        Dim outPt1 As PointDouble = GetArcLineIntersectPt(OuterPs(k1 * 2), OuterPs(k1 * 2 + 1), arc.OriginPt, arc.Radius,
                                                          arc.StartAngle, arc.EndAngle) '外腿与弧的交点
        Dim intPt2 As PointDouble = GetArcArcIntersectPt(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, IntArcs(k2).OriginPt,
                                                         IntArcs(k2).Radius, IntArcs(k2).StartAngle, IntArcs(k2).EndAngle, cpt) '内腿与弧的交点
        Dim outPt2 As PointDouble = GetArcArcIntersectPt(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, OutArcs(k2).OriginPt,
                                                         OutArcs(k2).Radius, OutArcs(k2).StartAngle, OutArcs(k2).EndAngle, cpt) '外腿与弧的交点
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Dim pts() As PointDouble = Nothing
        ' Only one end of the arc is altered, chosen by whether cpt equals the first endpoint
        ' returned by GetArcTowPs; arc is passed ByRef so the caller sees the new angle.
        GetArcTowPs(arc.OriginPt, arc.Radius, arc.StartAngle, arc.EndAngle, pts)
        ' When cpt sits on the first endpoint, the angles are measured from the other endpoint
        ' pt2, and StartAngle receives the result.
        If (IsSamePoint(pts(0), cpt)) Then
            pt2 = pts(1)
            ' The nested tests form a tournament: inner versus outer crossing of the line, inner
            ' versus outer crossing of arc k2, then the two winners. The point with the smallest
            ' angle from pt2 at the arc centre wins.
            If (GetTowLinesAngle(intPt1, pt2, arc.OriginPt) < GetTowLinesAngle(outPt1, pt2, arc.OriginPt)) Then
                If (GetTowLinesAngle(intPt2, pt2, arc.OriginPt) < GetTowLinesAngle(outPt2, pt2, arc.OriginPt)) Then
                    If (GetTowLinesAngle(intPt1, pt2, arc.OriginPt) < GetTowLinesAngle(intPt2, pt2, arc.OriginPt)) Then
                        '真
                        If (arc.StartAngle > 360) Then
                            ' Arcs stored past a full turn keep their start within one turn of the
                            ' end: with StartAngle 370, EndAngle 400 and a new direction of 20,
                            ' 400 - 20 = 380 > 360, so StartAngle becomes 380.
                            If (arc.EndAngle - GetLineAngle(intPt1, arc.OriginPt) > 360) Then
                                arc.StartAngle = GetLineAngle(intPt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(intPt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(intPt1, arc.OriginPt)
                        End If
                    Else
                        If (arc.StartAngle > 360) Then
                            If (arc.EndAngle - GetLineAngle(intPt2, arc.OriginPt) > 360) Then
                                arc.StartAngle = GetLineAngle(intPt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(intPt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(intPt2, arc.OriginPt)
                        End If
                    End If
                Else
                    If (GetTowLinesAngle(intPt1, pt2, arc.OriginPt) < GetTowLinesAngle(outPt2, pt2, arc.OriginPt)) Then
                        If (arc.StartAngle > 360) Then
                            If (arc.EndAngle - GetLineAngle(intPt1, arc.OriginPt) > 360) Then
                                arc.StartAngle = GetLineAngle(intPt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(intPt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(intPt1, arc.OriginPt)
                        End If
                    Else
                        If (arc.StartAngle > 360) Then
                            If (arc.EndAngle - GetLineAngle(outPt2, arc.OriginPt) > 360) Then
                                arc.StartAngle = GetLineAngle(outPt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(outPt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(outPt2, arc.OriginPt)
                        End If
                    End If
                End If
            Else
                If (GetTowLinesAngle(intPt2, pt2, arc.OriginPt) < GetTowLinesAngle(outPt2, pt2, arc.OriginPt)) Then
                    If (GetTowLinesAngle(outPt1, pt2, arc.OriginPt) < GetTowLinesAngle(intPt2, pt2, arc.OriginPt)) Then
                        If (arc.StartAngle > 360) Then
                            If (arc.EndAngle - GetLineAngle(outPt1, arc.OriginPt) > 360) Then
                                arc.StartAngle = GetLineAngle(outPt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(outPt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(outPt1, arc.OriginPt)
                        End If
                    Else
                        If (arc.StartAngle > 360) Then
                            If (arc.EndAngle - GetLineAngle(intPt2, arc.OriginPt) > 360) Then
                                arc.StartAngle = GetLineAngle(intPt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(intPt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(intPt2, arc.OriginPt)
                        End If
                    End If
                Else
                    If (GetTowLinesAngle(outPt1, pt2, arc.OriginPt) < GetTowLinesAngle(outPt2, pt2, arc.OriginPt)) Then
                        If (arc.StartAngle > 360) Then
                            If (arc.EndAngle - GetLineAngle(outPt1, arc.OriginPt) > 360) Then
                                arc.StartAngle = GetLineAngle(outPt1, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(outPt1, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(outPt1, arc.OriginPt)
                        End If
                    Else
                        If (arc.StartAngle > 360) Then
                            If (arc.EndAngle - GetLineAngle(outPt2, arc.OriginPt) > 360) Then
                                arc.StartAngle = GetLineAngle(outPt2, arc.OriginPt) + 360
                            Else
                                arc.StartAngle = GetLineAngle(outPt2, arc.OriginPt)
                            End If
                        Else
                            arc.StartAngle = GetLineAngle(outPt2, arc.OriginPt)
                        End If
                    End If
                End If
            End If
        Else
            ' In this branch the angles are measured from the first endpoint pt1, and EndAngle is
            ' moved instead of StartAngle.
            pt1 = pts(0)
            '假
            If (GetTowLinesAngle(pt1, intPt1, arc.OriginPt) < GetTowLinesAngle(pt1, outPt1, arc.OriginPt)) Then

                ' The selection mirrors the branch above, with the smallest angle from pt1 winning
                ' among the four crossings.
                If (GetTowLinesAngle(pt1, intPt2, arc.OriginPt) < GetTowLinesAngle(pt1, outPt2, arc.OriginPt)) Then

                    If (GetTowLinesAngle(pt1, intPt1, arc.OriginPt) < GetTowLinesAngle(pt1, intPt2, arc.OriginPt)) Then
                        '假
                        If (arc.EndAngle > 360) Then
                            ' The end is kept after the start when the arc runs past 360: with
                            ' StartAngle 300, EndAngle 390 and a new direction of 20, 20 is not
                            ' above 300, so EndAngle becomes 380.
                            If (GetLineAngle(intPt1, arc.OriginPt) > arc.StartAngle) Then
                                arc.EndAngle = GetLineAngle(intPt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(intPt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(intPt1, arc.OriginPt)
                        End If

                    Else
                        If (arc.EndAngle > 360) Then
                            If (GetLineAngle(intPt2, arc.OriginPt) > arc.StartAngle) Then
                                arc.EndAngle = GetLineAngle(intPt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(intPt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(intPt2, arc.OriginPt)
                        End If
                    End If
                Else
                    If (GetTowLinesAngle(pt1, intPt1, arc.OriginPt) < GetTowLinesAngle(pt1, outPt2, arc.OriginPt)) Then

                        If (arc.EndAngle > 360) Then
                            If (GetLineAngle(intPt1, arc.OriginPt) > arc.StartAngle) Then
                                arc.EndAngle = GetLineAngle(intPt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(intPt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(intPt1, arc.OriginPt)
                        End If
                    Else

                        If (arc.EndAngle > 360) Then
                            If (GetLineAngle(outPt2, arc.OriginPt) > arc.StartAngle) Then
                                arc.EndAngle = GetLineAngle(outPt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(outPt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(outPt2, arc.OriginPt)
                        End If
                    End If
                End If
            Else
                If (GetTowLinesAngle(pt1, intPt2, arc.OriginPt) < GetTowLinesAngle(pt1, outPt2, arc.OriginPt)) Then

                    If (GetTowLinesAngle(pt1, outPt1, arc.OriginPt) < GetTowLinesAngle(pt1, intPt2, arc.OriginPt)) Then
                        If (arc.EndAngle > 360) Then
                            If (GetLineAngle(outPt1, arc.OriginPt) > arc.StartAngle) Then
                                arc.EndAngle = GetLineAngle(outPt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(outPt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(outPt1, arc.OriginPt)
                        End If
                    Else
                        If (arc.EndAngle > 360) Then
                            If (GetLineAngle(intPt2, arc.OriginPt) > arc.StartAngle) Then
                                arc.EndAngle = GetLineAngle(intPt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(intPt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(intPt2, arc.OriginPt)
                        End If
                    End If
                Else
                    If (GetTowLinesAngle(pt1, outPt1, arc.OriginPt) < GetTowLinesAngle(pt1, outPt2, arc.OriginPt)) Then

                        If (arc.EndAngle > 360) Then
                            If (GetLineAngle(outPt1, arc.OriginPt) > arc.StartAngle) Then
                                arc.EndAngle = GetLineAngle(outPt1, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(outPt1, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(outPt1, arc.OriginPt)
                        End If
                    Else
                        If (arc.EndAngle > 360) Then
                            If (GetLineAngle(outPt2, arc.OriginPt) > arc.StartAngle) Then
                                arc.EndAngle = GetLineAngle(outPt2, arc.OriginPt)
                            Else
                                arc.EndAngle = GetLineAngle(outPt2, arc.OriginPt) + 360
                            End If
                        Else
                            arc.EndAngle = GetLineAngle(outPt2, arc.OriginPt)
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    '查找交叉所在的线
    Private Sub FindCrossPtLine(CrossPt As PointDouble, ByRef CurPsFids As ArrayList)
        ' The result list is rebuilt from scratch for each junction. Lines come first and arcs
        ' second; the sorting done later sets the final order.
        CurPsFids.Clear()
        Dim angle1 As Integer
        Dim PsFid As New LineArc
        '首先查找所有粒子链
        If (SelectFids IsNot Nothing) Then
            For i = 0 To SelectFids.Length - 1
                ' Entries with fid 0 or below -1 are ignored, so only -1 and positive values take
                ' part.
                If (SelectFids(i) = 0) Or (SelectFids(i) < -1) Then Continue For
                ' A line whose first mid point is the junction has all three of its point pairs
                ' swapped. After this, index i*2+1 is always the junction end, and the close-line
                ' methods overwrite that entry.
                If (IsSamePoint(MediPs(i * 2), CrossPt)) Then
                    SwapValue(MediPs(i * 2), MediPs(i * 2 + 1))
                    SwapValue(OuterPs(i * 2), OuterPs(i * 2 + 1))
                    SwapValue(InnerPs(i * 2), InnerPs(i * 2 + 1))
                    ' Because angle1 is an Integer, the angle is rounded to whole degrees. The key
                    ' packs it with the index: 45 degrees at index 3 gives 4503, so the keys sort
                    ' by angle first and index second while the index stays below 100.
                    angle1 = GetLineAngle(MediPs(i * 2), MediPs(i * 2 + 1))
                    PsFid.Angle = angle1 * 100 + i
                    PsFid.Type = 1
                    PsFid.IST = IsTWall(SelectTypes(i))
                    CurPsFids.Add(PsFid)
                ElseIf (IsSamePoint(MediPs(i * 2 + 1), CrossPt)) Then
                    angle1 = GetLineAngle(MediPs(i * 2), MediPs(i * 2 + 1))
                    PsFid.Angle = angle1 * 100 + i
                    PsFid.Type = 1
                    PsFid.IST = IsTWall(SelectTypes(i))
                    CurPsFids.Add(PsFid)
                End If

            Next
        End If
        If (ArcSelectFids IsNot Nothing) Then
            ' An empty arc list ends the method; the lines already collected stay in CurPsFids.
            If (ArcSelectFids.Length = 0) Then Exit Sub
            For i = 0 To ArcSelectFids.Length - 1
                If (ArcSelectFids(i) = 0) Or (ArcSelectFids(i) < -1) Then Continue For
                '如果与事先求出来的中点矩形段的两个端点都相同则不用继续求了
                Dim pts() As PointDouble = Nothing
                GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, pts)
                ' Arcs are kept only when one of the mid arc's two endpoints coincides with the
                ' junction.
                If (Not IsSamePoint(pts(0), CrossPt)) AndAlso (Not IsSamePoint(pts(1), CrossPt)) Then Continue For
                Dim angle2 As Double = 0
                '圆的切线角
                angle2 = Func.LayerObjectClass.GetTangentSlope(CrossPt, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, (MidArcs(i).StartAngle + MidArcs(i).EndAngle) / 2)
                ' An arc's key uses the tangent direction at the junction rather than a chord,
                ' with the mid angle of the arc passed as a hint. That way it can be compared with
                ' the line keys on the same scale.
                PsFid.Angle = CInt(angle2) * 100 + i
                ' IssPt records whether the junction is the point reached at the mid arc's
                ' StartAngle, as opposed to its other end; OrderByAngle relies on this to break
                ' ties.
                Dim pt As PointDouble = GetExtendPt(MidArcs(i).OriginPt, MidArcs(i).StartAngle, MidArcs(i).Radius)
                If (IsSamePoint(pt, CrossPt)) Then
                    PsFid.IssPt = True
                Else
                    PsFid.IssPt = False
                End If
                PsFid.Type = 2
                PsFid.IST = IsTWall(ArcSelectTypes(i))
                CurPsFids.Add(PsFid)
            Next
        End If

    End Sub

    Private Sub FindCrossPtTZLine(PsFids As ArrayList, ByRef TPsFids As ArrayList, ByRef ZPsFids As ArrayList)
        ' Both outputs stay Nothing when the input is Nothing; otherwise every entry goes to
        ' TPsFids when IST is True and to ZPsFids when it is not, in input order.
        TPsFids = Nothing
        ZPsFids = Nothing
        If (PsFids Is Nothing) Then Exit Sub
        TPsFids = New ArrayList()
        ZPsFids = New ArrayList()
        Dim i As Integer
        For i = 0 To PsFids.Count - 1
            Dim LineArc As LineArc = CType(PsFids(i), LineArc)
            If (LineArc.IST = True) Then

                TPsFids.Add(CType(PsFids(i), LineArc))

            Else

                ZPsFids.Add(CType(PsFids(i), LineArc))

            End If
        Next
    End Sub


    '从小到大排列
    Private Sub OrderByAngle(ByRef array As ArrayList)
        Dim i As Integer, j As Integer, k As Integer
        Dim LineArc, LineArc1 As LineArc

        If (array Is Nothing) Then Exit Sub
        If (array.Count = 0) Then Exit Sub
        LineArc = New LineArc
        LineArc1 = New LineArc

        ' This is an exchange sort: whenever a later key is smaller, it swaps into slot i, so keys
        ' 4503, 1002, 9001 end up as 1002, 4503, 9001.
        For i = 0 To array.Count - 2
            LineArc = CType(array(i), LineArc)
            For j = i + 1 To array.Count - 1
                LineArc1 = CType(array(j), LineArc)
                If (LineArc1.Angle < LineArc.Angle) Then
                    LineArc = CType(array(j), LineArc)
                    array(j) = array(i)
                    array(i) = LineArc
                End If
            Next
        Next
        ' With indexes below 100, equal keys can pair only a line and an arc that share an index
        ' and a whole-degree angle. An arc that comes first and starts at the junction moves
        ' behind the line. A line that comes first moves behind the arc unless the arc's IssPt is set.
        For k = 0 To array.Count - 2
            ' Ties are handled in one forward pass, so an item that has just been swapped into k+1
            ' is compared again with the item at k+2.
            If (CType(array(k), LineArc).Angle = CType(array(k + 1), LineArc).Angle) Then
                If (CType(array(k), LineArc).Type = 2) Then
                    If (CType(array(k), LineArc).IssPt = True) Then
                        LineArc = CType(array(k + 1), LineArc)
                        array(k + 1) = array(k)
                        array(k) = LineArc
                    End If
                ElseIf (CType(array(k + 1), LineArc).Type = 2) Then
                    If (CType(array(k + 1), LineArc).IssPt = True) Then
                        Continue For
                    Else
                        LineArc = CType(array(k + 1), LineArc)
                        array(k + 1) = array(k)
                        array(k) = LineArc
                    End If

                End If

            End If

        Next
    End Sub

    Private Function AddLineLinecloseLine(k1 As Integer, k2 As Integer, Cpt As PointDouble, ply1 As Integer, ply2 As Integer,
                                          IsT As Integer) As Boolean

        ' This handles only two lines that reach Cpt from the same direction and have different
        ' ply values. It returns False without changing anything in every other case.
        Dim angle1 As Double = GetLineAngle(MediPs(k1 * 2), Cpt)
        Dim angle2 As Double = GetLineAngle(MediPs(k2 * 2), Cpt)

        '同角度，不同粒子
        If (IsSameAngle(angle1, angle2)) AndAlso (ply1 <> ply2) Then
            Dim maxAngle As Double
            Dim crosspt1 As PointDouble = New PointDouble
            Dim crosspt2 As New PointDouble

            Dim crosspt3 As PointDouble
            Dim crosspt4 As PointDouble

            Dim LastPt As PointDouble
            Dim ExtendPt As PointDouble
            LastPt = Cpt
            ' A ray 1000 units long, perpendicular to line k1 through Cpt, serves as the cut line;
            ' both lines' edges are intersected with it.
            ExtendPt = GetExtendPt(LastPt, GetLineAngle(MediPs(k1 * 2), MediPs(k1 * 2 + 1)) + 90, 1000)
            '要外扩与最靠近的粒子段相交的点，也就是每个粒子的内外边的对应点

            Dim pts1(1) As PointDouble
            Dim pts2(1) As PointDouble
            ' GetIntOutLine supplies the two edge lines of k1 for ply1 in pts1 and pts2. Their
            ' crossings with the cut line are the candidates for the trimmed corner.
            GetIntOutLine(pts1, pts2, MediPs(k1 * 2), MediPs(k1 * 2 + 1), ply1)
            crosspt3 = GetTowLineIntersecPt(LastPt, ExtendPt, pts1(0), pts1(1))
            crosspt4 = GetTowLineIntersecPt(LastPt, ExtendPt, pts2(0), pts2(1))
            ' maxAngle is the angle at Cpt between the two lines' far mid points. The crossing on
            ' the first edge is used when its angle from k1's far point is smaller than that,
            ' otherwise the crossing on the second edge.
            maxAngle = GetTowLinesAngle(MediPs(k1 * 2), MediPs(k2 * 2), Cpt)
            If (maxAngle > GetTowLinesAngle(MediPs(k1 * 2), crosspt3, Cpt)) Then
                crosspt1 = crosspt3
            Else
                crosspt1 = crosspt4
            End If

            ' With ply 0 the update is passed to UpdateLqPt. Otherwise the corner replaces the
            ' inner or outer end of k1, depending on whether it lies on the same side of the mid
            ' line as the inner start point.
            If (ply1 = 0) Then
                UpdateLqPt(MediPs(k1 * 2 + 1), MediPs(k1 * 2), InnerPs(k1 * 2), OuterPs(k1 * 2), k1, crosspt1, True)
            Else
                pts1(0) = InnerPs(k1 * 2)
                pts1(1) = crosspt1
                If (IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), pts1)) Then
                    InnerPs(k1 * 2 + 1) = crosspt1
                Else
                    OuterPs(k1 * 2 + 1) = crosspt1
                End If
            End If

            ' The same cut line is applied to line k2 with ply2, and the same maxAngle test
            ' chooses crosspt2.
            GetIntOutLine(pts1, pts2, MediPs(k2 * 2), MediPs(k2 * 2 + 1), ply2)
            crosspt3 = GetTowLineIntersecPt(LastPt, ExtendPt, pts1(0), pts1(1))
            crosspt4 = GetTowLineIntersecPt(LastPt, ExtendPt, pts2(0), pts2(1))
            If (maxAngle > GetTowLinesAngle(MediPs(k1 * 2), crosspt3, Cpt)) Then
                crosspt2 = crosspt3
            Else
                crosspt2 = crosspt4
            End If

            If (ply2 = 0) Then
                UpdateLqPt(MediPs(k2 * 2 + 1), MediPs(k2 * 2), InnerPs(k2 * 2), OuterPs(k2 * 2), k2, crosspt2, False)
            Else
                pts1(0) = InnerPs(k2 * 2)
                pts1(1) = crosspt2
                If (IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), pts1)) Then
                    InnerPs(k2 * 2 + 1) = crosspt2
                Else
                    OuterPs(k2 * 2 + 1) = crosspt2
                End If
            End If

            ' IsT 3 always draws the closing segment between the two corners. For other values,
            ' the IsTWall flag of the line with the larger ply decides (k2 when the plies are
            ' equal).
            If (IsT = 3) Then

                Dim fid As Integer
                Dim GraphyRec As GraphyRec = New GraphyRec()
                GraphyRec.type = -1
                GraphyRec.fid = ProjFid.NextVal()
                fid = GetLayPenCode(SelectTypes(k1))
                AddLine(fno1, GraphyRec, crosspt1, crosspt2, fid)

            Else

                Dim PA1, PA2 As Integer
                Dim IsT1 As Boolean = False
                ' With IsT 2, ply1 = 3, ply2 = 1 and SelectTypes(k1) not a T type, IsT1 is False,
                ' so PA2 = 1 and the line is drawn; with IsT 1, the same flag must be True
                ' instead.
                If (ply1 > ply2) Then
                    IsT1 = IsTWall(SelectTypes(k1))
                Else
                    IsT1 = IsTWall(SelectTypes(k2))
                End If
                If (IsT = 1 And IsT1 = True) Then
                    PA1 = 1
                Else
                    PA1 = 0
                End If
                If (IsT = 2 And IsT1 = False) Then
                    PA2 = 1
                Else
                    PA2 = 0
                End If

                If ((PA1 Or PA2) <> 0) Then
                    Dim fid As Integer
                    Dim GraphyRec As GraphyRec = New GraphyRec()
                    GraphyRec.type = -1
                    GraphyRec.fid = ProjFid.NextVal()
                    fid = GetLayPenCode(SelectTypes(k1))
                    AddLine(fno1, GraphyRec, crosspt1, crosspt2, fid)

                End If
            End If
            ' True means the pair was handled and the edge points were updated, even when no
            ' closing line was drawn.
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub AddLineArcCloseLine(k1 As Integer, k2 As Integer, Cpt As PointDouble, ply1 As Integer, ply2 As Integer)
        Dim minAngle As Double
        Dim LastPt1 As PointDouble = New PointDouble
        Dim LastPt2 As New PointDouble

        Dim crosspt3 As PointDouble
        Dim crosspt4 As PointDouble

        Dim LastPt As PointDouble
        Dim ExtendPt As PointDouble
        LastPt = Cpt
        ' For a line meeting an arc, the line's end is cut square with a perpendicular through
        ' Cpt, using the line's actual inner and outer edges.
        ExtendPt = GetExtendPt(LastPt, GetLineAngle(MediPs(k1 * 2), MediPs(k1 * 2 + 1)) + 90, 1000)
        '要外扩与最靠近的粒子段相交的点，也就是每个粒子的内外边的对应点
        crosspt3 = GetTowLineIntersecPt(LastPt, ExtendPt, InnerPs(k1 * 2), InnerPs(k1 * 2 + 1))
        crosspt4 = GetTowLineIntersecPt(LastPt, ExtendPt, OuterPs(k1 * 2), OuterPs(k1 * 2 + 1))

        ' minAngle is the angle at Cpt between line k1 and arc k2. If the inner-edge crossing lies
        ' within that angle, the inner end is trimmed; otherwise the outer end is.
        minAngle = GetLineArcAngle(MediPs(k1 * 2), MidArcs(k2).OriginPt, MidArcs(k2).Radius, MidArcs(k2).StartAngle, MidArcs(k2).EndAngle, Cpt)
        If (minAngle > GetTowLinesAngle(MediPs(k1 * 2), crosspt3, Cpt)) Then
            LastPt1 = crosspt3
            InnerPs(k1 * 2 + 1) = crosspt3
        Else
            LastPt1 = crosspt4
            OuterPs(k1 * 2 + 1) = crosspt4
        End If

        Dim QDAngle As Double = GetLineAngle(Cpt, MidArcs(k2).OriginPt)
        ' IEEERemainder makes the test work across the wrap: a QDAngle of 359.6 against a
        ' StartAngle of 0 leaves -0.4, so Cpt counts as the start end, which is within 1 degree.
        If (Math.Abs(Math.IEEERemainder(QDAngle - MidArcs(k2).StartAngle, 360)) < 1) Then
            ' The point lies on the ray at the mid arc's StartAngle, so the inner arc's start
            ' direction is set to match that ray, and LastPt2 supplies the far end of the closing
            ' line.
            LastPt2 = GetExtendPt(MidArcs(k2).OriginPt, MidArcs(k2).StartAngle, OutArcs(k2).Radius)
            IntArcs(k2).StartAngle = GetLineAngle(LastPt2, MidArcs(k2).OriginPt)
        Else
            LastPt2 = GetExtendPt(MidArcs(k2).OriginPt, MidArcs(k2).EndAngle, IntArcs(k2).Radius)
            IntArcs(k2).EndAngle = GetLineAngle(LastPt2, MidArcs(k2).OriginPt)
        End If
        ' Each closing line gets a fresh fid from ProjFid and record type -1, and is drawn on fno1
        ' with the pen code of line k1's type.
        Dim GraphyRec As GraphyRec = New GraphyRec()
        GraphyRec.type = -1
        GraphyRec.fid = ProjFid.NextVal()
        Dim fid As Integer = GetLayPenCode(SelectTypes(k1))
        AddLine(fno1, GraphyRec, LastPt1, LastPt2, fid)
    End Sub

    Private Sub AddArcLineCloseLine(k1 As Integer, k2 As Integer, Cpt As PointDouble, ply1 As Integer, ply2 As Integer)
        Dim minAngle As Double
        Dim LastPt1 As PointDouble = New PointDouble
        Dim LastPt2 As New PointDouble

        Dim crosspt3 As PointDouble
        Dim crosspt4 As PointDouble

        Dim LastPt As PointDouble
        Dim ExtendPt As PointDouble
        LastPt = Cpt
        ' This mirrors AddLineArcCloseLine with the roles swapped: k1 is the arc and k2 the line,
        ' so line k2 is the one cut square at Cpt.
        ExtendPt = GetExtendPt(LastPt, GetLineAngle(MediPs(k2 * 2), MediPs(k2 * 2 + 1)) + 90, 1000)
        '要外扩与最靠近的粒子段相交的点，也就是每个粒子的内外边的对应点
        crosspt3 = GetTowLineIntersecPt(LastPt, ExtendPt, InnerPs(k2 * 2), InnerPs(k2 * 2 + 1))
        crosspt4 = GetTowLineIntersecPt(LastPt, ExtendPt, OuterPs(k2 * 2), OuterPs(k2 * 2 + 1))

        minAngle = GetArcLineAngle(MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, MediPs(k2 * 2), Cpt)
        ' Both sides of the comparison use GetArcLineAngle from arc k1 at Cpt: one to line k2's
        ' far point, the other to the inner-edge crossing.
        If (minAngle > GetArcLineAngle(MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, crosspt3, Cpt)) Then
            LastPt1 = crosspt3
            InnerPs(k2 * 2 + 1) = crosspt3
        Else
            LastPt1 = crosspt4
            OuterPs(k2 * 2 + 1) = crosspt4
        End If

        Dim QDAngle As Double = GetLineAngle(Cpt, MidArcs(k1).OriginPt)
        ' Here the outer arc's start or end angle is aligned with the mid arc end that touches
        ' Cpt, using the same 1-degree wrap test.
        If (Math.Abs(Math.IEEERemainder(QDAngle - MidArcs(k1).StartAngle, 360)) < 1) Then
            LastPt2 = GetExtendPt(MidArcs(k1).OriginPt, MidArcs(k1).StartAngle, IntArcs(k1).Radius)
            OutArcs(k1).StartAngle = GetLineAngle(LastPt2, MidArcs(k1).OriginPt)
        Else
            LastPt2 = GetExtendPt(MidArcs(k1).OriginPt, MidArcs(k1).EndAngle, OutArcs(k1).Radius)
            OutArcs(k1).EndAngle = GetLineAngle(LastPt2, MidArcs(k1).OriginPt)
        End If
        Dim GraphyRec As GraphyRec = New GraphyRec()
        GraphyRec.type = -1
        GraphyRec.fid = ProjFid.NextVal()
        ' The pen code comes from the arc's type in ArcSelectTypes, not from the line's type.
        Dim fid As Integer = GetLayPenCode(ArcSelectTypes(k1))
        AddLine(fno1, GraphyRec, LastPt1, LastPt2, fid)
    End Sub

    Private Sub AddArcArcCloseLine(k1 As Integer, k2 As Integer, Cpt As PointDouble,
                                   ply1 As PointDouble, ply2 As PointDouble)
    End Sub


    ''' <summary>
    ''' Draws one closing segment between the two given points, with a new fid and the pen code that
    ''' GetLayPenCode returns for type.
    ''' </summary>
    Private Sub AddCloseLine(pt1 As PointDouble, pt2 As PointDouble, type As Integer)
        Dim fid As Integer
        Dim GraphyRec As GraphyRec = New GraphyRec()
        GraphyRec.fid = ProjFid.NextVal()
        GraphyRec.type = -1
        fid = GetLayPenCode(type)
        AddLine(fno1, GraphyRec, pt1, pt2, fid)
    End Sub
End Class
