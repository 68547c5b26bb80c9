' Trims or extends wall centre lines and edges where several walls meet at one corner. It works on
' the class's shared per-wall arrays MediPs, InnerPs, OuterPs and MidArcs, where wall k's line
' runs from index k*2 to k*2+1. ZWallMidLineAdjust is the entry point. With one centre line, it
' walks the ordered wall lines and arcs and fixes each flagged wall's neighbours, using
' IsCrossToCloseLine to test edges against a thickness-wide segment through the corner. With more
' centre lines, it takes them in cyclic pairs and dispatches by line/arc kind to one of four
' Mid...Adjust routines, which rewrite the midline ends of walls lying inside the angle between
' the pair.
Imports CadLib
Imports Func

Partial Public Class AdjustClass
    Inherits BaseComponet

    ''' <summary>
    ''' 中心线偏移
    ''' </summary>
    ''' <param name="TZPsFids">墙体直线弧线</param>
    ''' <param name="TPsFids">墙体中心线</param>
    ''' <param name="ZPsFids">内外墙线</param>
    ''' <param name="CrossPt">墙体原始角点</param>
    ''' <remarks></remarks>
    Private Sub ZWallMidLineAdjust(ByVal TZPsFids As ArrayList, ByVal TPsFids As ArrayList, ByVal ZPsFids As ArrayList, ByVal CrossPt As PointDouble)
        Dim i, St As Integer
        Dim TPs As LineArc
        Dim tkkss, tkkss1, k, k1, k2 As Integer
        Dim tpa, tpa1 As LineArc
        Dim Fspt, Fspt1, Espt1, MidPt, CrossPt1, rpt As PointDouble
        Dim ang1, ang2 As Double
        Dim ply As Integer
        Dim Gr As GraphyRec
        ' Nothing is adjusted without at least one centre line and one inner/outer wall line; an
        ' empty TZPsFids simply makes the loop below run zero times.
        If TPsFids.Count = 0 Then Exit Sub
        If ZPsFids.Count = 0 Then Exit Sub
        ' With exactly one centre line, each wall whose IST flag is True is fixed against its
        ' previous and next neighbour in TZPsFids order; otherwise the pairwise branch further
        ' down runs.
        If TPsFids.Count = 1 Then
            '**********************************************逐个求
            For i = 0 To TZPsFids.Count - 1
                TPs = TZPsFids(i)
                If TPs.IST = True Then
                    ' Neighbours wrap around, so TZPsFids is treated as a closed ring: for i = 0
                    ' the previous wall is the last entry, and for the last entry the next wall is
                    ' entry 0.
                    If i = 0 Then
                        '开始值
                        tpa = TZPsFids(TZPsFids.Count - 1)
                        tpa1 = TZPsFids(i + 1)
                    ElseIf i = TZPsFids.Count - 1 Then
                        '结束值
                        tpa = TZPsFids(i - 1)
                        tpa1 = TZPsFids(0)
                    Else
                        '毗邻上一个和下一个
                        tpa = TZPsFids(i - 1)
                        tpa1 = TZPsFids(i + 1)
                    End If
                    ' Angle packs two values, the wall index below 100 and the direction above it:
                    ' for Angle = 4507, tkkss = 7 and St = 45, so this wall's midline runs from
                    ' MediPs(14) to MediPs(15).
                    tkkss = TPs.Angle Mod 100      '当前边
                    ply = 0
                    ' Type 1 walls take their thickness from the line type table and all others
                    ' from the arc table; the thickness is halved later to give the offset on each
                    ' side of the centre line.
                    If TPs.Type = 1 Then
                        ply = DBOperationClass.GetWallPlyByType(SelectTypes(tkkss))
                    Else
                        ply = DBOperationClass.GetWallPlyByType(ArcSelectTypes(tkkss))
                    End If
                    '对称边
                    St = TPs.Angle \ 100

                    '先计算前线
                    k = tpa.Angle Mod 100      '上一条边
                    Fspt = New PointDouble
                    tkkss1 = 0
                    ' The previous neighbour is handled only when it is straight. Its midline end
                    ' becomes its meeting point with this wall's centre line; when there is no
                    ' such point, the corner itself is used and MediPs is left unchanged.
                    If tpa.Type = 1 Then
                        Fspt = GetLineLineLineMidPt(tkkss, tkkss, MediPs(k * 2), CrossPt)
                        If IsPtDblNothing(Fspt) Then
                            Fspt = CrossPt
                        Else
                            MediPs(k * 2 + 1) = Fspt
                        End If
                        tkkss1 = DBOperationClass.GetWallPlyByType(SelectTypes(k))
                        '比较
                        CrossPt1 = New PointDouble
                        ' CrossPt1 receives the outer meeting point of the two walls' offset
                        ' lines, each offset by half its own thickness. CInt rounds half to even,
                        ' so a thickness of 245 gives an offset of 122. With no meeting point,
                        ' this neighbour's edges stay as they are.
                        GetLineLineIntOutPt(MediPs(k * 2), CInt(tkkss1 / 2), MediPs(tkkss * 2), CInt(ply / 2), CrossPt, CrossPt1)
                        If IsPtDblNothing(CrossPt1) Then
                        Else
                            ' If the neighbour's inner edge ends exactly at the outer meeting
                            ' point, the inner edge is the one to cut; otherwise its outer edge is
                            ' used.
                            If IsSamePoint(InnerPs(k * 2 + 1), CrossPt1) Then
                                Fspt1 = InnerPs(k * 2)
                                Espt1 = InnerPs(k * 2 + 1)
                            Else
                                Fspt1 = OuterPs(k * 2)
                                Espt1 = OuterPs(k * 2 + 1)
                            End If
                            ' First attempt: if the chosen edge crosses the segment laid across
                            ' the corner, the crossing point is passed to UpdateLinePt for line k
                            ' with flag 1. The Double ply / 2 is rounded into the Integer
                            ' parameter.
                            If IsCrossToCloseLine(CrossPt, St, ply / 2, Fspt1, Espt1, rpt) = True Then  '相交
                                UpdateLinePt(k, rpt, 1)
                            Else
                                ' Otherwise a perpendicular is dropped from CrossPt1 onto this
                                ' wall's centre line. If the direction from its foot to the corner
                                ' equals this wall's direction, no further change is made.
                                MidPt = NormalLineInterSect(CrossPt1, MediPs(tkkss * 2), MediPs(tkkss * 2 + 1))
                                '垂线的交点
                                ang1 = GetLineAngle(MidPt, CrossPt) '上一条中线与中心线的交点
                                If ComponentMath.IsSameAngle1(ang1, CInt(TPs.Angle \ 100)) Then '相同
                                Else
                                    '不相同,垂线与第二条线的交点处做线
                                    ang2 = CInt(tpa.Angle \ 100)
                                    ' The point rpt lies half the neighbour's thickness from Fspt,
                                    ' at right angles to the neighbour (+90 here, -90 for the next
                                    ' neighbour). The segment from the edge start to rpt is then
                                    ' tested against the corner segment.
                                    rpt = GetExtendPt(Fspt, ang2 + 90, tkkss1 / 2) '上一条中线的中点
                                    MidPt = New PointDouble
                                    If IsCrossToCloseLine(CrossPt, St, ply / 2, Fspt1, rpt, MidPt) = True Then  '相交
                                        UpdateLinePt(k, MidPt, 1)
                                    Else
                                        ' When there is still no crossing, a closing line from
                                        ' Fspt to rpt is drawn on the neighbour's pen layer with a
                                        ' fresh id from ProjFid, and rpt becomes the neighbour's
                                        ' end point.
                                        Gr = New GraphyRec
                                        Gr.type = -1
                                        Gr.fid = ProjFid.NextVal
                                        tkkss1 = DBOperationClass.GetLayPenCode(SelectTypes(k))
                                        AddLine(Me.fno1, Gr, Fspt, rpt, tkkss1)
                                        UpdateLinePt(k, rpt, 1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                    ' The next neighbour gets the mirrored treatment: its index k is read only
                    ' inside this branch, this wall goes first in the offset-line call, and the
                    ' perpendicular points at -90 degrees.
                    If tpa1.Type = 1 Then
                        k = tpa1.Angle Mod 100      '下一条边
                        Fspt = GetLineLineLineMidPt(tkkss, tkkss, MediPs(k * 2), CrossPt)
                        If IsPtDblNothing(Fspt) Then
                            Fspt = CrossPt
                        Else
                            MediPs(k * 2 + 1) = Fspt
                        End If
                        tkkss1 = DBOperationClass.GetWallPlyByType(SelectTypes(k))
                        '比较
                        CrossPt1 = New PointDouble
                        ' The argument order is swapped compared with the previous-neighbour call,
                        ' so the current wall's midline and half thickness come first here.
                        GetLineLineIntOutPt(MediPs(tkkss * 2), CInt(ply / 2), MediPs(k * 2), CInt(tkkss1 / 2), CrossPt, CrossPt1)
                        If IsPtDblNothing(CrossPt1) Then
                        Else
                            If IsSamePoint(InnerPs(k * 2 + 1), CrossPt1) Then
                                Fspt1 = InnerPs(k * 2)
                                Espt1 = InnerPs(k * 2 + 1)
                            Else
                                Fspt1 = OuterPs(k * 2)
                                Espt1 = OuterPs(k * 2 + 1)
                            End If
                            If IsCrossToCloseLine(CrossPt, St, ply / 2, Fspt1, Espt1, rpt) = True Then  '相交
                                UpdateLinePt(k, rpt, 1)
                            Else
                                MidPt = NormalLineInterSect(CrossPt1, MediPs(tkkss * 2), MediPs(tkkss * 2 + 1))
                                '垂线的交点
                                ang1 = GetLineAngle(MidPt, CrossPt) '下一条中线与中心线的交点
                                If ComponentMath.IsSameAngle1(ang1, CInt(TPs.Angle \ 100)) Then '相同
                                Else
                                    '不相同,垂线与第二条线的交点处做线
                                    ang2 = CInt(tpa1.Angle \ 100)
                                    rpt = GetExtendPt(Fspt, ang2 - 90, tkkss1 / 2) '下一条中线的中点
                                    MidPt = New PointDouble
                                    If IsCrossToCloseLine(CrossPt, St, ply / 2, Fspt1, rpt, MidPt) = True Then  '相交
                                        UpdateLinePt(k, MidPt, 1)
                                    Else
                                        Gr = New GraphyRec
                                        Gr.type = -1
                                        Gr.fid = ProjFid.NextVal
                                        tkkss1 = DBOperationClass.GetLayPenCode(SelectTypes(k))
                                        AddLine(Me.fno1, Gr, Fspt, rpt, tkkss1)
                                        UpdateLinePt(k, rpt, 1)
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        Else
            '*******************************两两计算
            For i = 0 To TPsFids.Count - 1
                ' Centre lines are paired consecutively, with the last paired back to the first:
                ' three lines A, B, C give (A,B), (B,C), (C,A). A first entry of Type 1 with a
                ' non-1 partner goes to MidLineArcAdjust, and every other mix except two lines or
                ' two Type 2 arcs goes to MidArcLineAdjust.
                If i = TPsFids.Count - 1 Then
                    '组合计算
                    If CType(TPsFids(i), LineArc).Type = 1 And CType(TPsFids(0), LineArc).Type = 1 Then
                        k1 = CType(TPsFids(i), LineArc).Angle Mod 100
                        k2 = CType(TPsFids(0), LineArc).Angle Mod 100
                        MidLineLineAdjust(k1, k2, ZPsFids)
                    ElseIf CType(TPsFids(i), LineArc).Type = 2 And CType(TPsFids(0), LineArc).Type = 2 Then
                        k1 = CType(TPsFids(i), LineArc).Angle Mod 100
                        k2 = CType(TPsFids(0), LineArc).Angle Mod 100
                        MidArcArcAdjust(k1, k2, ZPsFids, CrossPt)
                    ElseIf CType(TPsFids(i), LineArc).Type = 1 Then
                        k1 = CType(TPsFids(i), LineArc).Angle Mod 100
                        k2 = CType(TPsFids(0), LineArc).Angle Mod 100
                        MidLineArcAdjust(k1, k2, ZPsFids, CrossPt)
                    Else
                        k1 = CType(TPsFids(i), LineArc).Angle Mod 100
                        k2 = CType(TPsFids(0), LineArc).Angle Mod 100
                        MidArcLineAdjust(k1, k2, ZPsFids, CrossPt)
                    End If
                Else
                    If CType(TPsFids(i), LineArc).Type = 1 And CType(TPsFids(i + 1), LineArc).Type = 1 Then
                        k1 = CType(TPsFids(i), LineArc).Angle Mod 100
                        k2 = CType(TPsFids(i + 1), LineArc).Angle Mod 100
                        MidLineLineAdjust(k1, k2, ZPsFids)
                    ElseIf CType(TPsFids(i), LineArc).Type = 2 And CType(TPsFids(i + 1), LineArc).Type = 2 Then
                        k1 = CType(TPsFids(i), LineArc).Angle Mod 100
                        k2 = CType(TPsFids(i + 1), LineArc).Angle Mod 100
                        MidArcArcAdjust(k1, k2, ZPsFids, CrossPt)
                    ElseIf CType(TPsFids(i), LineArc).Type = 1 Then
                        k1 = CType(TPsFids(i), LineArc).Angle Mod 100
                        k2 = CType(TPsFids(i + 1), LineArc).Angle Mod 100
                        MidLineArcAdjust(k1, k2, ZPsFids, CrossPt)
                    Else
                        k1 = CType(TPsFids(i), LineArc).Angle Mod 100
                        k2 = CType(TPsFids(i + 1), LineArc).Angle Mod 100
                        MidArcLineAdjust(k1, k2, ZPsFids, CrossPt)
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' 是否相交到线上
    ''' </summary>
    ''' <param name="crossPt"></param>
    ''' <param name="Angle"></param>
    ''' <param name="Ply"></param>
    ''' <param name="pt1">墙体的起始点</param>
    ''' <param name="pt2">墙体的起始点</param>
    ''' <param name="rpt">相交点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsCrossToCloseLine(ByVal crossPt As PointDouble, ByVal Angle As Integer, ByVal Ply As Integer, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByRef rpt As PointDouble) As Boolean
        ' Lays a segment through crossPt at right angles to Angle, reaching Ply units to each
        ' side. It intersects that segment with the line through pt1 and pt2, and returns True
        ' only when IsLineLineBreak accepts the point. rpt is written even when False is returned,
        ' so callers must not rely on it then.
        Dim pta, ptb As PointDouble
        pta = GetExtendPt(crossPt, Angle + 90, Ply)
        ptb = GetExtendPt(crossPt, Angle - 90, Ply)
        rpt = GetTowLineIntersecPt(pt1, pt2, pta, ptb)
        If IsPtDblNothing(rpt) Then Return False
        If IsLineLineBreak(pt1, pt2, pta, ptb, rpt) = True Then Return True '获取相交点
        Return False
    End Function
    ''' <summary>
    ''' 直线和直线中线调整
    ''' </summary>
    ''' <param name="k1"></param>
    ''' <param name="k2"></param>
    ''' <param name="ZPsFids"></param>
    ''' <remarks></remarks>
    Private Sub MidLineLineAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal ZPsFids As ArrayList)
        Dim i, tempk As Integer
        Dim tempLine As LineArc
        Dim tempang, TowangDiff As Double
        Dim currPt, nextPt, tempPt As PointDouble
        ' A pair naming the same wall, or an empty or missing wall list, leaves every midline
        ' unchanged.
        If k1 = k2 Then Exit Sub
        If ZPsFids Is Nothing Then Exit Sub
        If ZPsFids.Count = 0 Then Exit Sub
        ' The corner is taken as the end of midline k1. TowangDiff, computed from k1's start, k2's
        ' start and that corner, is the threshold angle that decides which other walls the loop
        ' rewrites.
        currPt = MediPs(k1 * 2 + 1)
        tempPt = MediPs(k1 * 2)
        nextPt = MediPs(k2 * 2)
        TowangDiff = GetTowLinesAngle(tempPt, nextPt, currPt)

        ' Only a wall whose angle against k1 is strictly smaller than TowangDiff is changed; an
        ' equal angle leaves it alone. nextPt is reused per wall.
        For i = 0 To ZPsFids.Count - 1
            If CType(ZPsFids(i), LineArc).Type = 1 Then
                tempLine = ZPsFids(i)
                tempk = tempLine.Angle Mod 100
                nextPt = MediPs(tempk * 2)
                tempang = GetTowLinesAngle(tempPt, nextPt, currPt)
                If tempang < TowangDiff Then    '角度比较
                    '修改当前值
                    MediPs(tempk * 2 + 1) = GetLineLineLineMidPt(k1, k2, nextPt, currPt)  '两直线中线
                    ZWallAdjust(k1, k2, tempk)
                End If
            Else
                tempLine = ZPsFids(i)
                tempk = tempLine.Angle Mod 100
                Dim RetPts() As PointDouble = Nothing
                ' An arc is considered only when one of its two end points is the corner. Its
                ' direction there is the tangent, turned into a point 3000 units out so the same
                ' point-based angle test can be applied.
                GetArcTowPs(MidArcs(tempk).OriginPt, MidArcs(tempk).Radius, MidArcs(tempk).StartAngle, MidArcs(tempk).EndAngle, RetPts)
                If IsSamePoint(RetPts(0), currPt) OrElse IsSamePoint(RetPts(1), currPt) Then
                    Dim Slope As Double = 0
                    ' GetTangentSlope is given the arc's mid angle, the average of its start and
                    ' end angles, as its last argument.
                    Slope = LayerObjectClass.GetTangentSlope(currPt, MidArcs(tempk).OriginPt, MidArcs(tempk).Radius, MidArcs(tempk).StartAngle, MidArcs(tempk).EndAngle, (MidArcs(tempk).StartAngle + MidArcs(tempk).EndAngle) / 2)
                    nextPt = GetExtendPt(currPt, Slope, 3000)
                    tempang = GetTowLinesAngle(tempPt, nextPt, currPt)
                    If tempang < TowangDiff Then    '角度比较
                        '修改当前值
                        GetLineLineArcMidPt(k1, k2, MidArcs(tempk))
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' A line followed by an arc meeting at Cpt. The threshold is the angle between line k1's start
    ''' point and the tangent of arc k2 at Cpt. Walls inside that angle get new midline ends: lines
    ''' through GetArcArcLineMidPt, and arcs touching Cpt through GetLineLineArcMidPt. Unlike the
    ''' line-line case, no ZWallAdjust call follows.
    ''' </summary>
    Private Sub MidLineArcAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal ZPsFids As ArrayList, ByVal Cpt As PointDouble)
        Dim i, tempk As Integer
        Dim tempLine As LineArc
        Dim tempang, TowangDiff As Double
        Dim currPt, nextPt, tempPt As PointDouble
        If k1 = k2 Then Exit Sub
        If ZPsFids Is Nothing Then Exit Sub
        If ZPsFids.Count = 0 Then Exit Sub
        tempPt = MediPs(k1 * 2)
        Dim Slope As Double = 0
        Slope = LayerObjectClass.GetTangentSlope(Cpt, MidArcs(k2).OriginPt, MidArcs(k2).Radius, MidArcs(k2).StartAngle, MidArcs(k2).EndAngle, (MidArcs(k2).StartAngle + MidArcs(k2).EndAngle) / 2)
        ' The 3000-unit projection only fixes a direction point for GetTowLinesAngle; the corner
        ' Cpt is the shared reference point for every comparison below.
        currPt = GetExtendPt(Cpt, Slope, 3000)
        TowangDiff = GetTowLinesAngle(tempPt, currPt, Cpt)
        nextPt = New PointDouble
        For i = 0 To ZPsFids.Count - 1
            If CType(ZPsFids(i), LineArc).Type = 1 Then
                tempLine = ZPsFids(i)
                tempk = tempLine.Angle Mod 100
                nextPt = MediPs(tempk * 2)
                tempang = GetTowLinesAngle(tempPt, nextPt, Cpt)
                If tempang < TowangDiff Then    '角度比较
                    '修改当前值
                    MediPs(tempk * 2 + 1) = GetArcArcLineMidPt(k1, k2, nextPt, Cpt)
                End If
            Else
                tempLine = ZPsFids(i)
                tempk = tempLine.Angle Mod 100
                Dim RetPts() As PointDouble = Nothing
                GetArcTowPs(MidArcs(tempk).OriginPt, MidArcs(tempk).Radius, MidArcs(tempk).StartAngle, MidArcs(tempk).EndAngle, RetPts)
                If IsSamePoint(RetPts(0), Cpt) OrElse IsSamePoint(RetPts(1), Cpt) Then
                    ' Slope is overwritten for each touching arc, while currPt and TowangDiff keep
                    ' the values computed before the loop.
                    Slope = LayerObjectClass.GetTangentSlope(Cpt, MidArcs(tempk).OriginPt, MidArcs(tempk).Radius, MidArcs(tempk).StartAngle, MidArcs(tempk).EndAngle, (MidArcs(tempk).StartAngle + MidArcs(tempk).EndAngle) / 2)
                    nextPt = GetExtendPt(Cpt, Slope, 3000)
                    tempang = GetTowLinesAngle(tempPt, nextPt, Cpt)
                    If tempang < TowangDiff Then    '角度比较
                        '修改当前值
                        GetLineLineArcMidPt(k1, k2, MidArcs(tempk))
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' An arc followed by a line: the mirror of MidLineArcAdjust. The reference direction cAngPt is
    ''' the tangent of arc k1 at Cpt, and the threshold is its angle to line k2's start point.
    ''' </summary>
    Private Sub MidArcLineAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal ZPsFids As ArrayList, ByVal Cpt As PointDouble)
        Dim i, tempk As Integer
        Dim tempLine As LineArc
        Dim tempang, TowangDiff As Double
        Dim currPt, nextPt As PointDouble
        If k1 = k2 Then Exit Sub
        If ZPsFids Is Nothing Then Exit Sub
        If ZPsFids.Count = 0 Then Exit Sub
        Dim CSlope As Double = 0
        ' Arc k1's tangent at Cpt is computed once, so every wall in the loop is measured against
        ' the same reference direction cAngPt.
        CSlope = LayerObjectClass.GetTangentSlope(Cpt, MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, (MidArcs(k1).StartAngle + MidArcs(k1).EndAngle) / 2)
        Dim cAngPt As PointDouble = GetExtendPt(Cpt, CSlope, 3000)
        currPt = MediPs(k2 * 2)
        TowangDiff = GetTowLinesAngle(cAngPt, currPt, Cpt)
        nextPt = New PointDouble
        For i = 0 To ZPsFids.Count - 1
            If CType(ZPsFids(i), LineArc).Type = 1 Then
                tempLine = ZPsFids(i)
                tempk = tempLine.Angle Mod 100
                nextPt = MediPs(tempk * 2)
                tempang = GetTowLinesAngle(cAngPt, nextPt, Cpt)
                If tempang < TowangDiff Then    '角度比较
                    '修改当前值
                    MediPs(tempk * 2 + 1) = GetArcArcLineMidPt(k1, k2, nextPt, Cpt)
                End If
            Else
                tempLine = ZPsFids(i)
                tempk = tempLine.Angle Mod 100
                Dim RetPts() As PointDouble = Nothing
                GetArcTowPs(MidArcs(tempk).OriginPt, MidArcs(tempk).Radius, MidArcs(tempk).StartAngle, MidArcs(tempk).EndAngle, RetPts)
                If IsSamePoint(RetPts(0), Cpt) OrElse IsSamePoint(RetPts(1), Cpt) Then
                    ' CSlope is reused for each arc that touches Cpt, but cAngPt was fixed before
                    ' the loop and does not change.
                    CSlope = LayerObjectClass.GetTangentSlope(Cpt, MidArcs(tempk).OriginPt, MidArcs(tempk).Radius, MidArcs(tempk).StartAngle, MidArcs(tempk).EndAngle, (MidArcs(tempk).StartAngle + MidArcs(tempk).EndAngle) / 2)
                    nextPt = GetExtendPt(Cpt, CSlope, 3000)
                    tempang = GetTowLinesAngle(cAngPt, nextPt, Cpt)
                    If tempang < TowangDiff Then    '角度比较
                        '修改当前值
                        GetLineLineArcMidPt(k1, k2, MidArcs(tempk))
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Two arcs meeting at CPt. Both reference directions are tangents there, nAngPt for k1 and
    ''' cAngPt for k2, and the threshold is the angle between them. Lines inside it get ends from
    ''' GetArcArcLineMidPt, and touching arcs go through GetArcArcArcMidPt.
    ''' </summary>
    Private Sub MidArcArcAdjust(ByVal k1 As Integer, ByVal k2 As Integer, ByVal ZPsFids As ArrayList, ByVal CPt As PointDouble)
        Dim i, tempk As Integer
        Dim tempLine As LineArc
        Dim tempang, TowangDiff As Double
        Dim currPt, nextPt As PointDouble
        If k1 = k2 Then Exit Sub
        If ZPsFids Is Nothing Then Exit Sub
        If ZPsFids.Count = 0 Then Exit Sub
        Dim CSlope As Double = 0
        CSlope = LayerObjectClass.GetTangentSlope(CPt, MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, (MidArcs(k1).StartAngle + MidArcs(k1).EndAngle) / 2)
        Dim nAngPt As PointDouble = GetExtendPt(CPt, CSlope, 3000)
        Dim cAngPt As PointDouble
        CSlope = LayerObjectClass.GetTangentSlope(CPt, MidArcs(k2).OriginPt, MidArcs(k2).Radius, MidArcs(k2).StartAngle, MidArcs(k2).EndAngle, (MidArcs(k2).StartAngle + MidArcs(k2).EndAngle) / 2)
        cAngPt = GetExtendPt(CPt, CSlope, 3000)

        currPt = cAngPt
        TowangDiff = GetTowLinesAngle(nAngPt, currPt, CPt)
        nextPt = New PointDouble
        For i = 0 To ZPsFids.Count - 1
            If CType(ZPsFids(i), LineArc).Type = 1 Then
                tempLine = ZPsFids(i)
                tempk = tempLine.Angle Mod 100
                nextPt = MediPs(tempk * 2)
                tempang = GetTowLinesAngle(nAngPt, nextPt, CPt)
                If tempang < TowangDiff Then    '角度比较
                    '修改当前值
                    MediPs(tempk * 2 + 1) = GetArcArcLineMidPt(k1, k2, nextPt, CPt)
                End If
            Else
                tempLine = ZPsFids(i)
                tempk = tempLine.Angle Mod 100
                Dim RetPts() As PointDouble = Nothing
                GetArcTowPs(MidArcs(tempk).OriginPt, MidArcs(tempk).Radius, MidArcs(tempk).StartAngle, MidArcs(tempk).EndAngle, RetPts)
                ' A candidate arc is skipped unless one of its end points coincides with CPt
                ' according to IsSamePoint.
                If IsSamePoint(RetPts(0), CPt) OrElse IsSamePoint(RetPts(1), CPt) Then
                    CSlope = LayerObjectClass.GetTangentSlope(CPt, MidArcs(tempk).OriginPt, MidArcs(tempk).Radius, MidArcs(tempk).StartAngle, MidArcs(tempk).EndAngle, (MidArcs(tempk).StartAngle + MidArcs(tempk).EndAngle) / 2)
                    nextPt = GetExtendPt(CPt, CSlope, 3000)
                    ' Every candidate is measured against nAngPt, the tangent of arc k1, just like
                    ' the threshold itself.
                    tempang = GetTowLinesAngle(nAngPt, nextPt, CPt)
                    If tempang < TowangDiff Then    '角度比较
                        '修改当前值
                        GetArcArcArcMidPt(k1, k2, CPt, MidArcs(tempk))
                    End If
                End If
            End If
        Next
    End Sub

End Class
