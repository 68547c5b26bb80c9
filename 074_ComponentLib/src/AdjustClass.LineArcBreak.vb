' Breaks existing wall centre lines and arcs where a newly placed straight or arc wall crosses
' them, and records each crossing point with the fid of the wall it cut through SaveCrossPSAndFid.
' Each public entry point fills shared fields with the new wall (MediPs, InnerPs and OuterPs for a
' line, or MidArcs, IntArcs and OutArcs for an arc, offset by half the wall thickness). It then
' searches the layer inside the new wall's box and passes each hit to GetOldLineInfoByfid or
' GetOldArcInfoByfid. The break passes run in a fixed order: existing lines, then existing arcs,
' then the new wall through NewLineBreak or NewArcBreak. Segment arrays hold consecutive point
' pairs with SelectFids and SelectTypes indexed per pair, and the arc arrays are indexed one entry
' per arc, while the new wall's own geometry is read from rPS or rArcs.
Imports System.Data.SqlServerCe
Imports CadLib.DataTable
Imports CadLib

Partial Public Class AdjustClass
    Inherits BaseComponet


    ''' <summary>
    ''' 弧线的打断
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ArcBreak()
        Dim i As Integer
        Dim LayerObjFids As Integer()
        Dim ArcMbr As CadLib.MBRVar
        Dim OriginMbr As CadLib.MBRDoubleVar
        Dim CadTempValues As CadLib.GraphicsBlock
        Dim CurWallPly As Integer '墙体的厚度

        ' GetPlyByType(type) / 2 is a Double division, and storing it in an Integer rounds a tie
        ' to the even value: a thickness of 240 gives 120, 250 gives 125, but 245 gives 122
        ' because 122.5 rounds to even.
        CurWallPly = GetPlyByType(type) / 2  '获取墙体厚度
        ReDim MidArcs(0)
        ReDim IntArcs(0)
        ReDim OutArcs(0)
        ReDim ArcSelectFids(0)
        ReDim ArcSelectTypes(0)
        ' The new arc is recorded with fid -1, and the search loop below skips no object, unlike
        ' the overload that takes a fid.
        ArcSelectFids(0) = -1
        ArcSelectTypes(0) = type
        ' Index 0 of the three arc arrays holds the new arc's centre, inner and outer arcs sharing
        ' one centre and angle range: with radius 1000 and CurWallPly 120 the inner radius is 880
        ' and the outer 1120.
        MidArcs(0).OriginPt = rArcs.OriginPt
        MidArcs(0).Radius = rArcs.Radius
        MidArcs(0).StartAngle = rArcs.StartAngle
        MidArcs(0).EndAngle = rArcs.EndAngle

        IntArcs(0).OriginPt = rArcs.OriginPt
        IntArcs(0).Radius = rArcs.Radius - CurWallPly
        IntArcs(0).StartAngle = rArcs.StartAngle
        IntArcs(0).EndAngle = rArcs.EndAngle

        OutArcs(0).OriginPt = rArcs.OriginPt
        OutArcs(0).Radius = rArcs.Radius + CurWallPly
        OutArcs(0).StartAngle = rArcs.StartAngle
        OutArcs(0).EndAngle = rArcs.EndAngle

        ArcMbr = New CadLib.MBRVar()
        OriginMbr = New CadLib.MBRDoubleVar()
        ' The search box comes from the mid arc alone (centre, radius and angles), whereas
        ' LineBreak builds its box from both offset lines.
        OriginMbr = Func.OverlayClass.GetMbrByArc(MidArcs(0).OriginPt, MidArcs(0).Radius, MidArcs(0).StartAngle, MidArcs(0).EndAngle)
        Func.LayerObjectClass.SetMbrByDblmbr(OriginMbr, ArcMbr)
        LayerObjFids = Nothing
        CadObj.GetLayerObj(fno, ArcMbr.XMin, ArcMbr.YMin, ArcMbr.XMax, ArcMbr.YMax, LayerObjFids, True)
        ' With no hit the method ends before any break pass runs, leaving the arrays as filled
        ' above.
        If LayerObjFids Is Nothing Then Exit Sub
        If LayerObjFids.Length = 0 Then Exit Sub
        ' Clearing these drops the new arc's entry from MidArcs and ArcSelectFids, so the
        ' collections start empty before the loop; the new arc's geometry stays available in rArcs
        ' for the break passes.
        Erase Me.MediPs
        Erase Me.SelectFids
        Erase Me.MidArcs
        Erase Me.ArcSelectFids
        For i = 0 To LayerObjFids.Length - 1 Step 1
            CadTempValues = CadObj.GetObjValue(fno, LayerObjFids(i))
            If CadTempValues Is Nothing Then Continue For
            ' Polyline objects take the straight-segment path, and every other non-null graphic is
            ' treated as an arc.
            If TypeOf CadTempValues Is CadLib.PolyLineBlock Then
                GetOldLineInfoByfid(LayerObjFids(i))
            Else
                GetOldArcInfoByfid(LayerObjFids(i))
            End If
        Next
        ' Existing segments and arcs are cut against rArcs first, so NewArcBreak runs on the
        ' arrays as those two passes left them.
        OldLineBreakByArc(CurWallPly)
        OldArcBreakByArc(CurWallPly)
        NewArcBreak(CurWallPly)
    End Sub

    ''' <summary>
    ''' 直线的打断
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LineBreak(ByVal fid As Integer)
        Dim i As Integer
        Dim CurWallPly As Integer '墙体的厚度
        Dim LayerObjFids As Integer()
        Dim LineMbr As CadLib.MBRVar
        Dim CadTempValues As CadLib.GraphicsBlock

        ReDim SelectFids(0)
        ReDim SelectTypes(0)
        ' Each of these arrays holds one pair for the new line, index 0 the start and 1 the end;
        ' GetIntOutLine fills InnerPs and OuterPs at half the wall thickness.
        ReDim MediPs(1)
        ReDim InnerPs(1)
        ReDim OuterPs(1)
        SelectFids(0) = fid
        SelectTypes(0) = type

        MediPs(0) = rPS(0)
        MediPs(1) = rPS(1)

        LineMbr = New CadLib.MBRVar()
        CurWallPly = GetPlyByType(type) / 2 '设置的墙体的厚度
        GetIntOutLine(InnerPs, OuterPs, rPS(0), rPS(1), CurWallPly)
        ' The box is built from the inner and outer lines rather than the centre line, so the
        ' search takes the wall's width into account.
        Func.LayerObjectClass.GetMbrValue(InnerPs, OuterPs, LineMbr)
        LayerObjFids = Nothing
        CadObj.GetLayerObj(fno, LineMbr.XMin, LineMbr.YMin, LineMbr.XMax, LineMbr.YMax, LayerObjFids, True)
        ' When nothing is near, both endpoints of the new line go straight into CrossPS and no
        ' break pass runs.
        If (LayerObjFids Is Nothing) OrElse (LayerObjFids.Length = 0) Then
            CrossPS.Add(rPS(0))
            CrossPS.Add(rPS(1))

            Exit Sub
        End If
        ' Only MediPs and MidArcs are cleared here; SelectFids and SelectTypes keep the entries
        ' set above.
        Erase Me.MediPs
        Erase Me.MidArcs
        For i = 0 To LayerObjFids.Length - 1 Step 1
            ' The new line's own object is skipped so it is never broken against itself.
            If LayerObjFids(i) = fid Then Continue For
            CadTempValues = CadObj.GetObjValue(fno, LayerObjFids(i))
            If CadTempValues Is Nothing Then Continue For
            If TypeOf CadTempValues Is CadLib.PolyLineBlock Then
                GetOldLineInfoByfid(LayerObjFids(i))
            Else
                GetOldArcInfoByfid(LayerObjFids(i))
            End If
        Next

        ' Existing segments and arcs are cut against rPS before NewLineBreak handles the new line
        ' with the arrays as those passes left them.
        OldLineBreakByLine(CurWallPly) '直线与直线打断
        OldArcBreakByLine(CurWallPly)
        NewLineBreak(CurWallPly)
    End Sub

    ''' <summary>
    ''' 圆弧的打断
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ArcBreak(ByVal fid As Integer)
        Dim i As Integer
        Dim LayerObjFids As Integer()
        Dim ArcMbr As CadLib.MBRVar
        Dim OriginMbr As CadLib.MBRDoubleVar
        Dim CadTempValues As CadLib.GraphicsBlock
        Dim CurWallPly As Integer '墙体的厚度

        CurWallPly = GetPlyByType(type) / 2  '获取墙体厚度
        ReDim MidArcs(0)
        ReDim IntArcs(0)
        ReDim OutArcs(0)
        ReDim ArcSelectFids(0)
        ReDim ArcSelectTypes(0)
        ' Unlike ArcBreak(), the new arc is recorded under fid instead of -1, and the loop below
        ' skips an arc already on the layer under this fid so it is not split against itself.
        ArcSelectFids(0) = fid
        ArcSelectTypes(0) = type
        MidArcs(0).OriginPt = rArcs.OriginPt
        MidArcs(0).Radius = rArcs.Radius
        MidArcs(0).StartAngle = rArcs.StartAngle
        MidArcs(0).EndAngle = rArcs.EndAngle

        IntArcs(0).OriginPt = rArcs.OriginPt
        IntArcs(0).Radius = rArcs.Radius - CurWallPly
        IntArcs(0).StartAngle = rArcs.StartAngle
        IntArcs(0).EndAngle = rArcs.EndAngle

        OutArcs(0).OriginPt = rArcs.OriginPt
        OutArcs(0).Radius = rArcs.Radius + CurWallPly
        OutArcs(0).StartAngle = rArcs.StartAngle
        OutArcs(0).EndAngle = rArcs.EndAngle

        ArcMbr = New CadLib.MBRVar()
        OriginMbr = New CadLib.MBRDoubleVar()
        OriginMbr = Func.OverlayClass.GetMbrByArc(MidArcs(0).OriginPt, MidArcs(0).Radius, MidArcs(0).StartAngle, MidArcs(0).EndAngle)
        Func.LayerObjectClass.SetMbrByDblmbr(OriginMbr, ArcMbr)
        LayerObjFids = Nothing
        CadObj.GetLayerObj(fno, ArcMbr.XMin, ArcMbr.YMin, ArcMbr.XMax, ArcMbr.YMax, LayerObjFids, True)
        If LayerObjFids Is Nothing Then Exit Sub
        If LayerObjFids.Length = 0 Then Exit Sub
        Erase Me.MediPs
        Erase Me.SelectFids
        Erase Me.MidArcs
        Erase Me.ArcSelectFids
        For i = 0 To LayerObjFids.Length - 1 Step 1
            If LayerObjFids(i) = fid Then Continue For
            CadTempValues = CadObj.GetObjValue(fno, LayerObjFids(i))
            If CadTempValues Is Nothing Then Continue For
            If TypeOf CadTempValues Is CadLib.PolyLineBlock Then
                GetOldLineInfoByfid(LayerObjFids(i))
            Else
                GetOldArcInfoByfid(LayerObjFids(i))
            End If
        Next
        ' The three passes run in the same order as in ArcBreak(), so existing objects are cut
        ' before the new arc.
        OldLineBreakByArc(CurWallPly)
        OldArcBreakByArc(CurWallPly)
        NewArcBreak(CurWallPly)
    End Sub
  
    '通过弧线进行打断处理，此时存在的都是线
    '此时打断，原理在找到交点后，就从该点打断到线的另一端，内外侧跟着一起打断，另一端保持原有的
    '节点不要变
    Private Sub OldLineBreakByArc(ByVal CurWallPly As Integer)
        ' A segment occupies MediPs(i) and MediPs(i + 1) with i even, and its fid and type sit at
        ' index i / 2, so the segment in MediPs(4) and MediPs(5) uses SelectFids(2). Each crossing
        ' with the new arc either goes to SaveOldLineInfo or trims the segment so the break point
        ' ends up in MediPs(i + 1).
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim JoinFlag As Integer
        Dim IsBreak As Boolean
        Dim IsBreak2 As Boolean
        Dim midInnerPs() As CadLib.PointDouble
        Dim midOuterPs() As CadLib.PointDouble

        Dim BreakPt() As CadLib.PointDouble '打断点
        Dim EndPSFromSelectEndPS() As CadLib.PointDouble '当打断的时候，需要对内外侧节点重新排序
        If MediPs Is Nothing Then Exit Sub
        BreakPt = Nothing
        For i = 0 To MediPs.Length - 1 Step 2
            Call Func.ComponentMath.GetArcLineIntersectPt(MediPs(i), MediPs(i + 1), rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, BreakPt)
            If BreakPt Is Nothing Then Continue For
            If BreakPt.Length = 0 Then Continue For
            For k = 0 To BreakPt.Length - 1 Step 1
                Dim CurArcPly As Integer
                ' i is even here, so i / 2 is a whole number and indexes SelectTypes without
                ' rounding.
                CurArcPly = GetPlyByType(SelectTypes(i / 2)) / 2 '获取墙体厚度
                IsBreak = True
                IsBreak2 = True
                If Func.ComponentMath.IsArcLineBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MediPs(i), MediPs(i + 1), BreakPt(k)) = True Then
                    ' A break on the segment's start clears IsBreak and one on its end clears
                    ' IsBreak2; the start is tested first, so at most one flag is cleared.
                    If Func.ComponentMath.IsSamePoint(MediPs(i), BreakPt(k)) Then
                        IsBreak = False
                    ElseIf Func.ComponentMath.IsSamePoint(MediPs(i + 1), BreakPt(k)) Then
                        IsBreak2 = False
                    Else
                        midInnerPs = New CadLib.PointDouble(1) {}
                        midOuterPs = New CadLib.PointDouble(1) {}
                        Call GetIntOutLine(midInnerPs, midOuterPs, MediPs(i), MediPs(i + 1), CurArcPly)
                        EndPSFromSelectEndPS = Nothing
                        Call Func.ComponentMath.GetArcTowPs(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, EndPSFromSelectEndPS)
                        If Func.ComponentMath.IsVisibeInRect(midInnerPs(0), midInnerPs(1), midOuterPs(0), midOuterPs(1), EndPSFromSelectEndPS(0)) = False Then
                            If Func.ComponentMath.IsVisibeInRect(midInnerPs(0), midInnerPs(1), midOuterPs(0), midOuterPs(1), EndPSFromSelectEndPS(1)) = False Then
                                IsBreak = True
                                IsBreak2 = True
                            End If
                        End If
                    End If
                    ' Both flags still True means the crossing lies inside the segment, so it is
                    ' handed to SaveOldLineInfo and the point is recorded under the segment's fid.
                    If IsBreak = True And IsBreak2 = True Then
                        SaveOldLineInfo(i, BreakPt(k))
                        SaveCrossPSAndFid(BreakPt(k), SelectFids(i / 2))
                    Else
                        If IsBreak2 = True Then '打断另一端
                            ' The break lies on the segment's start. JoinFlag counts MediPs
                            ' entries matching that start, stopping at 2; index i is part of the
                            ' scan, so reaching 2 needs at least one other entry at the same spot.
                            JoinFlag = 0
                            '再次判断与当前打断点是否连接的线只有一条，如果有，只对当前打断处理即可，不需要处理端点
                            '否则，按原处理方式处理
                            For j = 0 To MediPs.Length - 1 Step 1
                                ' This test does not depend on j: if the start is within 1 unit of
                                ' the break point on both axes the loop leaves at once with
                                ' JoinFlag 0, which selects the trim branch.
                                If Math.Abs(MediPs(i).X - BreakPt(k).X) <= 1 And Math.Abs(MediPs(i).Y - BreakPt(k).Y) <= 1 Then Exit For
                                If Func.ComponentMath.IsSamePoint(MediPs(j), MediPs(i)) = True Then
                                    JoinFlag += 1
                                End If
                                If JoinFlag = 2 Then Exit For
                            Next
                            If JoinFlag < 2 Then
                                ' DeleteCloseLine gets the start point, then the segment is
                                ' flipped to run from its old end to the break point, and InnerPs
                                ' and OuterPs are swapped to stay matched; (0,0)-(100,0) broken at
                                ' (0,0) becomes (100,0)-(0,0).
                                Call DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i))
                                MediPs(i) = MediPs(i + 1)
                                MediPs(i + 1) = BreakPt(k)
                                Func.ComponentMath.SwapValue(InnerPs(i), InnerPs(i + 1))
                                Func.ComponentMath.SwapValue(OuterPs(i), OuterPs(i + 1))
                                SaveCrossPSAndFid(BreakPt(k), SelectFids(i / 2))
                            Else
                                ' When another entry shares the point, the segment goes to
                                ' SaveOldLineInfo at the break point instead of being trimmed.
                                SaveOldLineInfo(i, BreakPt(k))
                                SaveCrossPSAndFid(BreakPt(k), SelectFids(i / 2))
                            End If
                        ElseIf IsBreak Then
                            ' Same count as the branch above, taken for the segment's end MediPs(i
                            ' + 1).
                            JoinFlag = 0
                            '再次判断与当前打断点是否连接的线只有一条，如果有，只对当前打断处理即可，不需要处理端点
                            '否则，按原处理方式处理
                            For j = 0 To MediPs.Length - 1 Step 1
                                If Math.Abs(MediPs(i + 1).X - BreakPt(k).X) <= 1 And Math.Abs(MediPs(i + 1).Y - BreakPt(k).Y) <= 1 Then Exit For
                                If Func.ComponentMath.IsSamePoint(MediPs(j), MediPs(i + 1)) = True Then
                                    JoinFlag += 1
                                End If
                                If JoinFlag = 2 Then Exit For
                            Next
                            If JoinFlag < 2 Then
                                ' Trimming at the end needs no swap, as the start stays in
                                ' MediPs(i) and only MediPs(i + 1) takes the break point.
                                Call DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i + 1))
                                MediPs(i) = MediPs(i)
                                MediPs(i + 1) = BreakPt(k)
                                SaveCrossPSAndFid(BreakPt(k), SelectFids(i / 2))
                            Else
                                SaveOldLineInfo(i, BreakPt(k))
                                SaveCrossPSAndFid(BreakPt(k), SelectFids(i / 2))
                            End If

                        End If

                    End If
                End If
            Next
        Next
    End Sub


    '通过弧线进行打断处理，此时存在的都是弧
    '存在内外弧，需要进行打断处理
    Private Sub OldArcBreakByArc(ByVal CurWallPly As Integer)
        ' Each existing arc at index i has its inner and outer arcs in IntArcs and OutArcs at the
        ' same index and its fid in ArcSelectFids(i); each crossing with the new arc is sorted by
        ' whether it falls on an end of the existing arc.
        Dim i As Integer
        Dim k As Integer
        Dim BreakPt() As CadLib.PointDouble '打断点
        Dim ArcEndPs() As CadLib.PointDouble '弧的起始与终点
        If MidArcs Is Nothing Then Exit Sub
        BreakPt = Nothing
        For i = 0 To MidArcs.Length - 1 Step 1
            Call Func.ComponentMath.GetTowArcIntersectPt(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, BreakPt)
            If BreakPt Is Nothing Then Continue For
            ArcEndPs = Nothing
            ' The existing arc's two end points are fetched once per arc and compared with every
            ' crossing.
            Call Func.ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, ArcEndPs)
            For k = 0 To BreakPt.Length - 1 Step 1
                If Func.ComponentMath.IsArcArcBreak(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, BreakPt(k)) = True Then
                    ' A crossing on either end goes to DeleteCloseLine with the three matching
                    ' arcs, an interior one goes to SaveOldArcInfo, and in both cases the point is
                    ' recorded with the arc's fid.
                    If Func.ComponentMath.IsSamePoint(ArcEndPs(0), BreakPt(k)) Or Func.ComponentMath.IsSamePoint(ArcEndPs(1), BreakPt(k)) Then
                        Call DeleteCloseLine(MidArcs(i), IntArcs(i), OutArcs(i), BreakPt(k))
                        SaveCrossPSAndFid(BreakPt(k), ArcSelectFids(i))
                    Else
                        SaveOldArcInfo(i, BreakPt(k))
                        SaveCrossPSAndFid(BreakPt(k), ArcSelectFids(i))
                    End If
                End If
            Next
        Next
    End Sub


    '通过直线进行打断处理，此时存在的都是线，需要判断内外线端点与打断点的相对位置，导致一起打断或者只打断另一端
    Private Sub OldLineBreakByLine(ByVal CurWallPly As Integer)
        ' GetTowLineIntersecPt returns a single point, so each segment is handled at most once per
        ' call; IsNeedOldMediPsInRect picks the outcome from the segment's half thickness and the
        ' new wall's.
        Dim pIntBreak As CadLib.PointDouble '打断点
        Dim i As Integer
        Dim IsBreakCode As Integer
        Dim CurArcPly As Integer
        If MediPs Is Nothing Then Exit Sub
        pIntBreak = New CadLib.PointDouble()
        For i = 0 To MediPs.Length - 1 Step 2
            pIntBreak = Func.ComponentMath.GetTowLineIntersecPt(rPS(0), rPS(1), MediPs(i), MediPs(i + 1))
            If Func.ComponentMath.IsPtDblNothing(pIntBreak) = True Then Continue For
            If Func.ComponentMath.IsLineLineBreak(rPS(0), rPS(1), MediPs(i), MediPs(i + 1), pIntBreak) = True Then
                CurArcPly = GetPlyByType(SelectTypes(i / 2)) / 2 '获取墙体厚度
                IsBreakCode = IsNeedOldMediPsInRect(i, pIntBreak, CurArcPly, CurWallPly)
                Select Case IsBreakCode
                    Case 1
                        ' Code 1 passes the end point to DeleteCloseLine and replaces the end with
                        ' the break point: (0,0)-(100,0) cut at (40,0) becomes (0,0)-(40,0).
                        Call DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i + 1))
                        MediPs(i) = MediPs(i)
                        MediPs(i + 1) = pIntBreak
                        SaveCrossPSAndFid(pIntBreak, SelectFids(i / 2))
                    Case 2
                        ' Code 2 passes the start to DeleteCloseLine and flips the segment to run
                        ' from its old end to the break point, swapping the offset pairs to stay
                        ' aligned: (0,0)-(100,0) cut at (40,0) becomes (100,0)-(40,0).
                        Call DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i))
                        MediPs(i) = MediPs(i + 1)
                        MediPs(i + 1) = pIntBreak
                        Call Func.ComponentMath.SwapValue(InnerPs(i), InnerPs(i + 1))
                        Call Func.ComponentMath.SwapValue(OuterPs(i), OuterPs(i + 1))
                        SaveCrossPSAndFid(pIntBreak, SelectFids(i / 2))
                    Case 3
                        ' Code 3 only reorients when the crossing is on an end, without
                        ' DeleteCloseLine; an interior crossing goes to SaveOldLineInfo.
                        If Func.ComponentMath.IsSamePoint(pIntBreak, MediPs(i + 1)) Then
                            MediPs(i) = MediPs(i)
                            MediPs(i + 1) = pIntBreak
                            SaveCrossPSAndFid(pIntBreak, SelectFids(i / 2))
                        ElseIf Func.ComponentMath.IsSamePoint(pIntBreak, MediPs(i)) Then
                            MediPs(i) = MediPs(i + 1)
                            MediPs(i + 1) = pIntBreak
                            Call Func.ComponentMath.SwapValue(InnerPs(i), InnerPs(i + 1))
                            Call Func.ComponentMath.SwapValue(OuterPs(i), OuterPs(i + 1))
                            SaveCrossPSAndFid(pIntBreak, SelectFids(i / 2))
                        Else
                            SaveOldLineInfo(i, pIntBreak)
                            SaveCrossPSAndFid(pIntBreak, SelectFids(i / 2))
                        End If
                    Case Else
                        ' Any other code calls DeleteCloseLine for both ends and negates the fid;
                        ' this is a plain negation rather than the -Abs used for arcs, so a fid
                        ' that was already negative turns positive, and 0 stays 0.
                        Call DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i + 1))
                        Call DeleteCloseLine(MediPs(i), MediPs(i + 1), InnerPs(i), InnerPs(i + 1), OuterPs(i), OuterPs(i + 1), MediPs(i))
                        SelectFids(i / 2) = -SelectFids(i / 2)
                End Select
            End If
        Next
    End Sub

    '通过直线进行打断处理，此时存在的都是弧
    '存在内外弧，需要进行打断处理
    Private Sub OldArcBreakByLine(ByVal CurWallPly As Integer)
        ' Codes 1 and 2 from IsNeedOldMediPsInArc shorten the arc by moving one of its angles to
        ' the crossing, but only while the dropped end is not shared with another arc; otherwise,
        ' and for code 3, the arc goes to SaveOldArcInfo.
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim IsBreakCode As Integer '1、一起打断 2，只是起点位于两墙的连接处，这时对起点进行赋值，否则  对终点进行赋值
        Dim BreakPt() As CadLib.PointDouble '打断点
        Dim NoBreakPs As CadLib.PointDouble
        Dim JoinFlag As Integer
        Dim NoBreakEndPS() As CadLib.PointDouble
        Dim CurArcPly As Integer
        If MidArcs Is Nothing Then Exit Sub
        BreakPt = Nothing
        For i = 0 To MidArcs.Length - 1 Step 1
            Call Func.ComponentMath.GetArcLineIntersectPt(rPS(0), rPS(1), MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, BreakPt)
            If BreakPt Is Nothing Then Continue For
            For k = 0 To BreakPt.Length - 1 Step 1
                If Func.ComponentMath.IsArcLineBreak(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, rPS(0), rPS(1), BreakPt(k)) Then
                    ' Arcs take one entry each, so the type lookup uses i directly rather than i /
                    ' 2.
                    CurArcPly = GetPlyByType(ArcSelectTypes(i)) / 2 '获取墙体厚度
                    IsBreakCode = IsNeedOldMediPsInArc(i, BreakPt(k), CurArcPly, CurWallPly)
                    Select Case IsBreakCode
                        Case 1 '删除起点断掉的，终点的保留
                            JoinFlag = 0
                            NoBreakEndPS = New CadLib.PointDouble(1) {}
                            Call Func.ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, NoBreakEndPS)
                            ' Case 1 checks the second point returned by GetArcTowPs and later
                            ' replaces EndAngle; case 2 below checks the first point and replaces
                            ' StartAngle.
                            NoBreakPs = NoBreakEndPS(1)
                            ' When the break point already sits on that end, JoinFlag stays 0 and
                            ' the trim branch runs without counting.
                            If Func.ComponentMath.IsSamePoint(NoBreakPs, BreakPt(k)) Then
                                JoinFlag = 0
                            Else
                                ' Counts arcs with either end at that point, stopping at 2; arc i
                                ' is part of the scan, so reaching 2 needs at least one other arc
                                ' ending there.
                                For j = 0 To MidArcs.Length - 1 Step 1
                                    Call Func.ComponentMath.GetArcTowPs(MidArcs(j).OriginPt, MidArcs(j).Radius, MidArcs(j).StartAngle, MidArcs(j).EndAngle, NoBreakEndPS)
                                    If Func.ComponentMath.IsSamePoint(NoBreakEndPS(0), NoBreakPs) Or Func.ComponentMath.IsSamePoint(NoBreakEndPS(1), NoBreakPs) Then
                                        JoinFlag += 1
                                        If JoinFlag = 2 Then Exit For
                                    End If
                                Next
                            End If
                            If JoinFlag < 2 Then
                                Call DeleteCloseLine(MidArcs(i), IntArcs(i), OutArcs(i), NoBreakPs)
                                MidArcs(i).StartAngle = MidArcs(i).StartAngle
                                ' The new end angle is GetLineAngle of the break point about the
                                ' arc centre, so the arc stops at the crossing while its radius
                                ' and start angle stay unchanged.
                                MidArcs(i).EndAngle = Func.ComponentMath.GetLineAngle(BreakPt(k), MidArcs(i).OriginPt)
                                SaveCrossPSAndFid(BreakPt(k), ArcSelectFids(i))
                            Else
                                SaveOldArcInfo(i, BreakPt(k))
                                SaveCrossPSAndFid(BreakPt(k), ArcSelectFids(i))
                            End If
                        Case 2 '删除终点断掉的，起点的保留
                            JoinFlag = 0
                            NoBreakEndPS = New CadLib.PointDouble(1) {}
                            Call Func.ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, NoBreakEndPS)
                            NoBreakPs = NoBreakEndPS(0)
                            If Func.ComponentMath.IsSamePoint(NoBreakPs, BreakPt(k)) Then
                                JoinFlag = 0
                            Else
                                For j = 0 To MidArcs.Length - 1 Step 1
                                    Call Func.ComponentMath.GetArcTowPs(MidArcs(j).OriginPt, MidArcs(j).Radius, MidArcs(j).StartAngle, MidArcs(j).EndAngle, NoBreakEndPS)
                                    If Func.ComponentMath.IsSamePoint(NoBreakEndPS(0), NoBreakPs) Or Func.ComponentMath.IsSamePoint(NoBreakEndPS(1), NoBreakPs) Then
                                        JoinFlag += 1
                                        If JoinFlag = 2 Then Exit For
                                    End If
                                Next
                            End If
                            If JoinFlag < 2 Then
                                Call DeleteCloseLine(MidArcs(i), IntArcs(i), OutArcs(i), NoBreakPs)
                                ' Mirror of case 1: the start angle moves to the crossing and the
                                ' end angle is kept.
                                MidArcs(i).StartAngle = Func.ComponentMath.GetLineAngle(BreakPt(k), MidArcs(i).OriginPt)
                                MidArcs(i).EndAngle = MidArcs(i).EndAngle
                                SaveCrossPSAndFid(BreakPt(k), ArcSelectFids(i))
                            Else
                                SaveOldArcInfo(i, BreakPt(k))
                                SaveCrossPSAndFid(BreakPt(k), ArcSelectFids(i))
                            End If

                        Case 3
                            ' Code 3 passes the arc to SaveOldArcInfo at the crossing without any
                            ' shared-end check.
                            SaveOldArcInfo(i, BreakPt(k))
                            SaveCrossPSAndFid(BreakPt(k), ArcSelectFids(i))
                        Case Else
                            ' This marks the arc by making its fid negative. If an arc has two
                            ' crossings that both land here, its fid stays negative. A fid of 0
                            ' stays 0.
                            ArcSelectFids(i) = -Math.Abs(ArcSelectFids(i))
                    End Select
                End If
            Next
        Next
    End Sub

End Class
