' Splits, merges and closes wall-like components drawn as CAD graphics, where a straight component
' is a mid line with two side lines and a curved one is a mid arc with inner and outer arcs. Line
' component k keeps its ends at indices 2k and 2k+1 of MediPs, InnerPs and OuterPs and its data at
' k of SelectFids and SelectTypes, while arc component k uses index k of MidArcs, IntArcs,
' OutArcs, ArcSelectFids and ArcSelectTypes. The YCL and Break routines query layer fno for
' entities inside the bounding rectangle of the new component in rPS or rArcs and pass each
' polyline or arc to helpers. The Break routines seed the shared arrays and run the old-line,
' old-arc and new-component break helpers in that order. Adjust then walks CrossPS, merging
' collinear or concentric pairs of equal width and type, and the close-line routines draw short
' joining lines into fno1 that SetCloseLineColor colours by component class.
Imports System.Math
Imports CadLib
Imports Func.DBOperationClass
Imports Func.ComponentMath


Partial Public Class AdjustClass1
    Inherits BaseComponet
    ''' <summary>
    ''' Returns in Ps the points along rArcs: the arc's first endpoint, every crossing point that is
    ''' not one of the arc's two endpoints, then the second endpoint, after which a selection pass
    ''' reorders the middle points by angle about the centre. E.g. endpoints A and B with crossings
    ''' C1 and C2 give A, C1, C2, B before sorting, and only C1 and C2 can swap.
    ''' </summary>
    Public Sub ComminuteNewArc(ByVal CrossPs() As PointDouble, ByRef Ps() As PointDouble)
        ' In order of angle
        Dim tmpAngle1, tmpAngle2 As Double
        Dim i, j As Integer
        Dim tmpPs() As PointDouble = Nothing
        GetArcTowPs(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, tmpPs)
        ' Ps is ByRef, so its previous contents are discarded here and the result is handed back
        ' through it.
        ReDim Ps(0)
        Ps(0) = tmpPs(0)
        Dim tmpPt As PointDouble
        For i = 0 To CrossPs.Length - 1
            If Not IsSamePoint(CrossPs(i), tmpPs(0)) Then
                If Not IsSamePoint(CrossPs(i), tmpPs(1)) Then
                    ' Each kept crossing grows the array by exactly one slot, so duplicates of an
                    ' endpoint add nothing but repeated crossings are kept.
                    ReDim Preserve Ps(Ps.Length)
                    Ps(Ps.Length - 1) = CrossPs(i)
                End If
            End If
        Next
        ReDim Preserve Ps(Ps.Length)
        Ps(Ps.Length - 1) = tmpPs(1)
        tmpAngle1 = 1000
        tmpAngle2 = 0
        tmpPt = New PointDouble
        ' With no crossings Ps has two points and this loop does not run, leaving the endpoints as
        ' they are; the first and last entries are never swapped because j stops at Length - 2.
        For i = 0 To Ps.Length - 3
            tmpAngle1 = GetTowLinesAngle(Ps(i), Ps(i + 1), rArcs.OriginPt)
            ' For each slot i + 1 the point with the smallest angle seen from Ps(i) about the
            ' centre is swapped in, and tmpAngle1 follows the new holder so later j compare
            ' against it.
            For j = i + 2 To Ps.Length - 2
                tmpAngle2 = GetTowLinesAngle(Ps(i), Ps(j), rArcs.OriginPt)
                If tmpAngle2 < tmpAngle1 Then
                    tmpAngle1 = tmpAngle2
                    tmpPt = Ps(i + 1)
                    Ps(i + 1) = Ps(j)
                    Ps(j) = tmpPt
                End If
            Next
        Next
    End Sub
#Region "YCLLine,Arc"
    ''' <summary>
    ''' Finds polylines in layer fno near the new straight component and passes each one parallel to
    ''' rPS(0)-rPS(1) to Parallel together with its entity id.
    ''' </summary>
    Public Sub YCLLine()
        Dim plyNum As Integer
        ' Half the component thickness; the division gives a Double that is rounded to the nearest
        ' even integer on assignment, so a thickness of 25 gives 12 and 35 gives 18.
        plyNum = GetPlyByType(type) / 2
        Dim rMvR As New MBRVar
        Dim InnerPs(1), OuterPs(1) As PointDouble
        Dim intEnts() As Integer
        ' Builds the inner and outer side lines plyNum from the mid line, so the search rectangle
        ' below covers the whole drawn thickness rather than just the mid line.
        GetIntOutLine(InnerPs, OuterPs, rPS(0), rPS(1), plyNum)
        Func.LayerObjectClass.GetMbrValue(InnerPs, OuterPs, rMvR)
        intEnts = Nothing
        CadObj.GetLayerObj(fno, rMvR.XMin, rMvR.YMin, rMvR.XMax, rMvR.YMax, intEnts, True)
        ' An empty search result ends the routine with nothing passed on.
        If intEnts Is Nothing Then Exit Sub
        If intEnts.Length = 0 Then Exit Sub
        Dim i As Integer
        Dim tmpObj As CadLib.GraphicsBlock
        Dim tmpPs1, tmpPs2 As PointDouble
        For i = 0 To intEnts.Length - 1
            tmpObj = Nothing
            tmpObj = CadObj.GetObjValue(fno, intEnts(i))
            If tmpObj Is Nothing Then Continue For
            If TypeOf tmpObj Is PolyLineBlock Then
                ' Only the first two vertices of a polyline are used as its line, so any further
                ' vertices play no part in the parallel test.
                tmpPs1 = CType(tmpObj, PolyLineBlock).ps(0)
                tmpPs2 = CType(tmpObj, PolyLineBlock).ps(1)
                If Func.ComponentMath.IsParallel(rPS(0), rPS(1), tmpPs1, tmpPs2) Then Parallel(rPS(0), rPS(1), tmpPs1, tmpPs2, intEnts(i))
            End If
        Next
    End Sub
    ''' <summary>
    ''' Arc counterpart of YCLLine: finds arcs in the arc's bounding rectangle and passes each one
    ''' that IsArcParallel accepts to ArcParallel.
    ''' </summary>
    Public Sub YCLArc()
        Dim plyNum As Integer
        plyNum = GetPlyByType(type) / 2
        Dim rMvR As New MBRVar
        Dim intEnts() As Integer
        Func.LayerObjectClass.GetMbrValue(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, rMvR)
        intEnts = Nothing
        CadObj.GetLayerObj(fno, rMvR.XMin, rMvR.YMin, rMvR.XMax, rMvR.YMax, intEnts, True)
        If intEnts Is Nothing Then Exit Sub
        If intEnts.Length = 0 Then Exit Sub
        Dim i As Integer
        Dim tmpObj As CadLib.GraphicsBlock
        For i = 0 To intEnts.Length - 1
            tmpObj = Nothing
            tmpObj = CadObj.GetObjValue(fno, intEnts(i))
            If tmpObj Is Nothing Then Continue For
            If TypeOf tmpObj Is CadLib.ArcBlock Then
                ' The found arc's centre and radius are recovered from its bounding rectangle,
                ' DblMbr, rather than read from the arc block.
                If Func.ComponentMath.IsArcParallel(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, GetOriginPtByMbr(tmpObj.DblMbr), GetRadiusByMbr(tmpObj.DblMbr)) Then
                    ArcParallel(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, CType(tmpObj, CadLib.ArcBlock), intEnts(i))
                End If
            End If
        Next
    End Sub
#End Region
    Public Function IsNeedArc() As Boolean
    End Function
    ' Line Break
#Region "Break LinBreak，ArcBreak"
    ''' <summary>
    ''' Seeds the shared line arrays with the new segment as entry 0 with fid -1, gathers the
    ''' existing lines and arcs around it, then breaks old lines, old arcs and finally the new line,
    ''' in that order.
    ''' </summary>
    Public Sub LineBreak()
        ReDim SelectFids(0)
        ReDim SelectTypes(0)
        ReDim MediPs(1)
        ReDim InnerPs(1)
        ReDim OuterPs(1)
        SelectFids(0) = -1
        SelectTypes(0) = type
        MediPs(0) = rPS(0)
        MediPs(1) = rPS(1)
        Dim plyNum As Integer
        Dim rMvR As New MBRVar
        Dim intEnts() As Integer
        plyNum = GetPlyByType(type) / 2
        GetIntOutLine(InnerPs, OuterPs, rPS(0), rPS(1), plyNum)
        Func.LayerObjectClass.GetMbrValue(InnerPs, OuterPs, rMvR)
        intEnts = Nothing
        CadObj.GetLayerObj(fno, rMvR.XMin, rMvR.YMin, rMvR.XMax, rMvR.YMax, intEnts, True)
        ' If no entity lies in the rectangle, the seeded arrays stay as set above and no break
        ' helper runs.
        If intEnts Is Nothing Then Exit Sub
        If intEnts.Length = 0 Then Exit Sub
        ' MediPs and MidArcs are emptied before the per-entity helpers run, so the seeded new
        ' segment is dropped from them whenever anything is found.
        MediPs = Nothing
        MidArcs = Nothing
        Dim i As Integer
        Dim tmpGrap As CadLib.GraphicsBlock
        For i = 0 To intEnts.Length - 1
            tmpGrap = CadObj.GetObjValue(fno, intEnts(i))
            If tmpGrap Is Nothing Then Continue For
            ' Every non-polyline entity, not only arcs, is sent to GetOldArcInfoByfid.
            If TypeOf tmpGrap Is PolyLineBlock Then
                GetOldLineInfoByfid(intEnts(i))
            Else
                GetOldArcInfoByfid(intEnts(i))
            End If
        Next
        OldLineBreakByLine(plyNum)
        OldArcBreakByLine(plyNum)
        NewLineBreak(plyNum)
    End Sub
    ''' <summary>
    ''' Arc counterpart of LineBreak: seeds the arc arrays with the new arc as entry 0, gathers
    ''' nearby lines and arcs, then runs the old-line, old-arc and new-arc break helpers in that
    ''' order.
    ''' </summary>
    Public Sub ArcBreak()
        Dim plyNum As Integer
        plyNum = GetPlyByType(type) / 2
        ReDim MidArcs(0)
        ReDim IntArcs(0)
        ReDim OutArcs(0)
        ReDim ArcSelectFids(0)
        ReDim ArcSelectTypes(0)
        ArcSelectFids(0) = -1
        ArcSelectTypes(0) = type
        MidArcs(0).OriginPt = rArcs.OriginPt
        MidArcs(0).Radius = rArcs.Radius
        MidArcs(0).StartAngle = rArcs.StartAngle
        MidArcs(0).EndAngle = rArcs.EndAngle
        IntArcs(0).OriginPt = rArcs.OriginPt
        ' Side arcs share the centre and angles and differ only in radius, e.g. radius 1000 with
        ' plyNum 120 gives an inner radius of 880 and an outer radius of 1120.
        IntArcs(0).Radius = rArcs.Radius - plyNum
        IntArcs(0).StartAngle = rArcs.StartAngle
        IntArcs(0).EndAngle = rArcs.EndAngle
        OutArcs(0).OriginPt = rArcs.OriginPt
        OutArcs(0).Radius = rArcs.Radius + plyNum
        OutArcs(0).StartAngle = rArcs.StartAngle
        OutArcs(0).EndAngle = rArcs.EndAngle
        Dim rMvR As New MBRVar
        Dim intEnts() As Integer
        Func.LayerObjectClass.GetMbrValue(MidArcs(0).OriginPt, MidArcs(0).Radius, MidArcs(0).StartAngle, MidArcs(0).EndAngle, rMvR)
        intEnts = Nothing
        CadObj.GetLayerObj(fno, rMvR.XMin, rMvR.YMin, rMvR.XMax, rMvR.YMax, intEnts, True)
        If intEnts Is Nothing Then Exit Sub
        If intEnts.Length = 0 Then Exit Sub
        ' Only MediPs, SelectFids, MidArcs and ArcSelectFids are emptied here; IntArcs, OutArcs
        ' and the type arrays keep the values seeded above.
        MediPs = Nothing
        SelectFids = Nothing
        MidArcs = Nothing
        ArcSelectFids = Nothing
        Dim i As Integer
        Dim tmpGrap As CadLib.GraphicsBlock
        For i = 0 To intEnts.Length - 1
            tmpGrap = CadObj.GetObjValue(fno, intEnts(i))
            If tmpGrap Is Nothing Then Continue For
            If TypeOf tmpGrap Is PolyLineBlock Then
                GetOldLineInfoByfid(intEnts(i))
            Else
                GetOldArcInfoByfid(intEnts(i))
            End If
        Next
        OldLineBreakByArc(plyNum)
        OldArcBreakByArc(plyNum)
        NewArcBreak(plyNum)
    End Sub
#End Region
    ' Adjust Function
#Region "调整"
    ''' <summary>
    ''' For each crossing point either merges a pair of continuing components into one or, in every
    ''' other case, orders the components meeting there by angle and lets CrossPtAdjust fix their
    ''' ends.
    ''' </summary>
    Public Sub Adjust()
        Dim nearestLine As New ArrayList()
        For i As Integer = 0 To Me.CrossPS.Count - 1
            Call FindCrossPtLine(CType(CrossPS(i), PointDouble), nearestLine)
            ' A crossing touched by fewer than two components needs no adjustment.
            If nearestLine.Count <= 1 Then
                Continue For
            End If
            If nearestLine.Count = 2 Then
                If CType(nearestLine.Item(0), LineArc).Type = 1 AndAlso CType(nearestLine.Item(1), LineArc).Type = 1 Then
                    Dim tmpPlyIdx1, tmpPlyIdx2 As Integer
                    ' Angle Mod 100 is used as the component index, e.g. 305 selects component 5;
                    ' Type 1 entries index the line arrays and Type 2 entries index the arc
                    ' arrays.
                    tmpPlyIdx1 = CType(nearestLine.Item(0), LineArc).Angle Mod 100
                    tmpPlyIdx2 = CType(nearestLine.Item(1), LineArc).Angle Mod 100
                    If IsParallel(MediPs(tmpPlyIdx1 * 2), MediPs(tmpPlyIdx1 * 2 + 1), MediPs(tmpPlyIdx2 * 2), MediPs(tmpPlyIdx2 * 2 + 1)) Then
                        ' Widths count as equal when the distances from each mid line to its inner
                        ' start point differ by less than 1 unit.
                        If Abs(GetPtToLine(MediPs(tmpPlyIdx1 * 2), MediPs(tmpPlyIdx1 * 2 + 1), InnerPs(tmpPlyIdx1 * 2)) - GetPtToLine(MediPs(tmpPlyIdx2 * 2), MediPs(tmpPlyIdx2 * 2 + 1), InnerPs(tmpPlyIdx2 * 2))) < 1 Then
                            If Me.SelectTypes(tmpPlyIdx1) = Me.SelectTypes(tmpPlyIdx2) Then
                                ' The absorbed second segment's fid is altered: a positive fid
                                ' becomes its negative and a negative one becomes 0.
                                If Me.SelectFids(tmpPlyIdx2) < 0 Then
                                    Me.SelectFids(tmpPlyIdx2) = 0
                                Else
                                    Me.SelectFids(tmpPlyIdx2) = -Me.SelectFids(tmpPlyIdx2)
                                End If
                                ' FindCrossPtLine leaves both segments ending at the crossing, so
                                ' the first is stretched to the second one's far point (2k).
                                Me.MediPs(tmpPlyIdx1 * 2 + 1) = Me.MediPs(tmpPlyIdx2 * 2)
                                Dim NearPt(1) As PointDouble
                                NearPt(0) = Me.OuterPs(tmpPlyIdx1 * 2)
                                NearPt(1) = OuterPs(tmpPlyIdx2 * 2)
                                ' If the two outer start points lie on the same side of the merged
                                ' mid line the sides match; otherwise the second segment runs the
                                ' other way, so its inner and outer points are swapped as they are
                                ' copied.
                                If IsSameSideToLine(Me.MediPs(tmpPlyIdx1 * 2), Me.MediPs(tmpPlyIdx1 * 2 + 1), NearPt) Then
                                    Me.OuterPs(tmpPlyIdx1 * 2 + 1) = Me.OuterPs(tmpPlyIdx2 * 2)
                                    Me.InnerPs(tmpPlyIdx1 * 2 + 1) = Me.InnerPs(tmpPlyIdx2 * 2)
                                Else
                                    Me.OuterPs(tmpPlyIdx1 * 2 + 1) = Me.InnerPs(tmpPlyIdx2 * 2)
                                    Me.InnerPs(tmpPlyIdx1 * 2 + 1) = Me.OuterPs(tmpPlyIdx2 * 2)
                                End If
                                ' A merged pair skips ordering and CrossPtAdjust for this
                                ' crossing.
                                Continue For
                            End If
                        End If
                    End If
                ElseIf CType(nearestLine.Item(0), LineArc).Type = 2 AndAlso CType(nearestLine.Item(1), LineArc).Type = 2 Then
                    Dim tmpPlyIdx1, tmpPlyIdx2 As Integer
                    tmpPlyIdx1 = CType(nearestLine.Item(0), LineArc).Angle Mod 100
                    tmpPlyIdx2 = CType(nearestLine.Item(1), LineArc).Angle Mod 100
                    If IsArcParallel(Me.MidArcs(tmpPlyIdx1).OriginPt, Me.MidArcs(tmpPlyIdx1).Radius, Me.MidArcs(tmpPlyIdx1).StartAngle, Me.MidArcs(tmpPlyIdx1).EndAngle, Me.MidArcs(tmpPlyIdx2).OriginPt, Me.MidArcs(tmpPlyIdx2).Radius) Then
                        ' The ring widths, mid radius minus inner radius, must differ by less than
                        ' 1 unit, as in the line case.
                        If Abs(Abs(Me.MidArcs(tmpPlyIdx1).Radius - Me.IntArcs(tmpPlyIdx1).Radius) - Abs(Me.MidArcs(tmpPlyIdx2).Radius - Me.IntArcs(tmpPlyIdx2).Radius)) < 1 Then
                            If Me.ArcSelectTypes(tmpPlyIdx1) = Me.ArcSelectTypes(tmpPlyIdx2) Then
                                If Me.ArcSelectFids(tmpPlyIdx2) < 0 Then
                                    Me.ArcSelectFids(tmpPlyIdx2) = 0
                                Else
                                    Me.ArcSelectFids(tmpPlyIdx2) = -Me.ArcSelectFids(tmpPlyIdx2)
                                End If
                                ' tmpPt1 is the first arc at its start angle and tmpPt2 the second
                                ' at its end angle; if they meet, the second arc runs up to where
                                ' the first begins.
                                Dim tmpPt1 As PointDouble = Func.ComponentMath.GetExtendPt(MidArcs(tmpPlyIdx1).OriginPt, MidArcs(tmpPlyIdx1).StartAngle, MidArcs(tmpPlyIdx1).Radius)
                                Dim tmpPt2 As PointDouble = Func.ComponentMath.GetExtendPt(MidArcs(tmpPlyIdx2).OriginPt, MidArcs(tmpPlyIdx2).EndAngle, MidArcs(tmpPlyIdx2).Radius)
                                If Func.ComponentMath.IsSamePoint(tmpPt1, tmpPt2) Then
                                    ' The first arc takes the second's start and ends one span
                                    ' past the second's end, e.g. a second arc of 30 to 60 and a
                                    ' first of 60 to 100 give 30 to 100.
                                    Me.MidArcs(tmpPlyIdx1).EndAngle = Me.MidArcs(tmpPlyIdx2).EndAngle + MidArcs(tmpPlyIdx1).EndAngle - MidArcs(tmpPlyIdx1).StartAngle
                                    Me.MidArcs(tmpPlyIdx1).StartAngle = Me.MidArcs(tmpPlyIdx2).StartAngle
                                    Me.IntArcs(tmpPlyIdx1).StartAngle = Me.MidArcs(tmpPlyIdx2).StartAngle
                                    Me.IntArcs(tmpPlyIdx1).EndAngle = Me.MidArcs(tmpPlyIdx1).EndAngle
                                    Me.OutArcs(tmpPlyIdx1).StartAngle = Me.MidArcs(tmpPlyIdx2).StartAngle
                                    Me.OutArcs(tmpPlyIdx1).EndAngle = Me.MidArcs(tmpPlyIdx1).EndAngle
                                Else
                                    Me.MidArcs(tmpPlyIdx1).StartAngle = Me.MidArcs(tmpPlyIdx1).StartAngle
                                    ' Otherwise the second arc's span is added after the first
                                    ' arc's end, e.g. 30 to 60 plus a second arc of 60 to 100
                                    ' gives 30 to 100.
                                    Me.MidArcs(tmpPlyIdx1).EndAngle = Me.MidArcs(tmpPlyIdx1).EndAngle + MidArcs(tmpPlyIdx2).EndAngle - MidArcs(tmpPlyIdx2).StartAngle
                                    Me.IntArcs(tmpPlyIdx1).StartAngle = Me.MidArcs(tmpPlyIdx1).StartAngle
                                    Me.IntArcs(tmpPlyIdx1).EndAngle = Me.MidArcs(tmpPlyIdx1).EndAngle
                                    Me.OutArcs(tmpPlyIdx1).StartAngle = Me.MidArcs(tmpPlyIdx1).StartAngle
                                    Me.OutArcs(tmpPlyIdx1).EndAngle = Me.MidArcs(tmpPlyIdx1).EndAngle
                                End If
                                Continue For
                            End If
                        End If
                    End If
                End If
            End If
            ' Reached for every crossing that was not merged, including unequal types or widths
            ' and mixed line and arc pairs.
            OrderByAngle(nearestLine)
            CrossPtAdjust(nearestLine, CType(CrossPS(i), PointDouble))
        Next
    End Sub
    ''' <summary>
    ''' Draws a closing line where two lines of different thickness meet at Cpt in the same or
    ''' opposite direction and returns True; returns False, changing nothing, if the directions
    ''' differ by more than 1 degree or the thicknesses are equal.
    ''' </summary>
    Private Function AddLineLinecloseLine(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal ply1 As Integer, ByVal ply2 As Integer) As Boolean
        Dim angle1, angle2, angle3 As Double
        angle1 = GetLineAngle(MediPs(k1 * 2), Cpt)
        angle2 = GetLineAngle(MediPs(k2 * 2), Cpt)
        ' Angles are in degrees, so 90 and 270 differ by 180 and pass the opposite-direction test.
        If (Abs(angle1 - angle2) < 1 Or Abs(Abs(angle1 - angle2) - 180) < 1) AndAlso ply1 <> ply2 Then
            Dim tmpCPt, extLEndPt As PointDouble
            tmpCPt = New PointDouble
            extLEndPt = New PointDouble
            Dim basePt, ExPt, ExtCEndPt, extCEndPt1 As PointDouble
            basePt = Cpt
            ' ExPt lies 1000 units from Cpt, square to line k1, so basePt-ExPt is a cut line
            ' across both components at the crossing.
            ExPt = GetExtendPt(basePt, GetLineAngle(MediPs(k1 * 2), MediPs(k1 * 2 + 1)) + 90, 1000)
            Dim tmpGraphyR As GraphyRec
            Dim tmpInts1(1), tmpOuts1(1) As PointDouble
            GetIntOutLine(tmpInts1, tmpOuts1, MediPs(k1 * 2), MediPs(k1 * 2 + 1), ply1)
            ' Where the cut meets the inner and outer sides of k1, rebuilt at thickness ply1 from
            ' its mid line.
            ExtCEndPt = GetTowLineIntersecPt(basePt, ExPt, tmpInts1(0), tmpInts1(1))
            extCEndPt1 = GetTowLineIntersecPt(basePt, ExPt, tmpOuts1(0), tmpOuts1(1))
            angle3 = GetTowLinesAngle(MediPs(k1 * 2), MediPs(k2 * 2), Cpt)
            ' angle3 is the angle at Cpt between the starts of k1 and k2; the inner cut point is
            ' taken if its angle from k1's start is smaller than that, otherwise the outer one.
            If angle3 > GetTowLinesAngle(MediPs(k1 * 2), ExtCEndPt, Cpt) Then
                tmpCPt = ExtCEndPt
            Else
                tmpCPt = extCEndPt1
            End If
            ' A zero thickness updates the ends through UpdateLqPt; otherwise only the side end
            ' lying on the same side of the mid line as the chosen point is moved onto it.
            If ply1 = 0 Then
                UpdateLqPt(MediPs(k1 * 2 + 1), MediPs(k1 * 2), InnerPs(k1 * 2), OuterPs(k1 * 2), k1, tmpCPt, True)
            Else
                tmpInts1(0) = InnerPs(k1 * 2)
                tmpInts1(1) = tmpCPt
                If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), tmpInts1) Then
                    InnerPs(k1 * 2 + 1) = tmpCPt
                Else
                    OuterPs(k1 * 2 + 1) = tmpCPt
                End If
            End If
            ' The second line is cut by the same line square to k1, so both ends of the closing
            ' line lie on one straight cut.
            GetIntOutLine(tmpInts1, tmpOuts1, MediPs(k2 * 2), MediPs(k2 * 2 + 1), ply2)
            ExtCEndPt = GetTowLineIntersecPt(basePt, ExPt, tmpInts1(0), tmpInts1(1))
            extCEndPt1 = GetTowLineIntersecPt(basePt, ExPt, tmpOuts1(0), tmpOuts1(1))
            If angle3 > GetTowLinesAngle(MediPs(k1 * 2), ExtCEndPt, Cpt) Then
                extLEndPt = ExtCEndPt
            Else
                extLEndPt = extCEndPt1
            End If
            If ply2 = 0 Then
                UpdateLqPt(MediPs(k2 * 2 + 1), MediPs(k2 * 2), InnerPs(k2 * 2), OuterPs(k2 * 2), k2, extLEndPt, False)
            Else
                tmpInts1(0) = InnerPs(k2 * 2)
                tmpInts1(1) = extLEndPt
                If IsSameSideToLine(MediPs(k1 * 2), MediPs(k1 * 2 + 1), tmpInts1) Then
                    InnerPs(k2 * 2 + 1) = extLEndPt
                Else
                    OuterPs(k2 * 2 + 1) = extLEndPt
                End If
            End If
            ' The closing line gets type -1 and a fresh fid from ProjFid, is drawn in fno1 and is
            ' coloured by the first line's type.
            tmpGraphyR = New GraphyRec
            tmpGraphyR.type = -1
            tmpGraphyR.fid = ProjFid.NextVal
            AddLine(fno1, tmpGraphyR, tmpCPt, extLEndPt, 0)
            SetCloseLineColor(Me.SelectTypes(k1), tmpGraphyR.fid, fno)
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Closes the step where line k1 meets arc k2 at Cpt: cuts the line's stored side lines square
    ''' to the line, moves the chosen side end onto the cut, trims one ring of the arc, and joins
    ''' the two points.
    ''' </summary>
    Private Sub AddLineArcCloseLine(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal ply1 As Integer, ByVal ply2 As Integer)
        Dim angle3 As Double
        Dim tmpCPt, arcEndPt As PointDouble
        tmpCPt = New PointDouble
        arcEndPt = New PointDouble
        Dim basePt, ExPt, ExtCEndPt, extCEndPt1 As PointDouble
        basePt = Cpt
        ExPt = GetExtendPt(basePt, GetLineAngle(MediPs(k1 * 2), MediPs(k1 * 2 + 1)) + 90, 1000)
        ExtCEndPt = GetTowLineIntersecPt(basePt, ExPt, InnerPs(k1 * 2), InnerPs(k1 * 2 + 1))
        extCEndPt1 = GetTowLineIntersecPt(basePt, ExPt, OuterPs(k1 * 2), OuterPs(k1 * 2 + 1))
        angle3 = GetLineArcAngle(MediPs(k1 * 2), MidArcs(k2).OriginPt, MidArcs(k2).Radius, MidArcs(k2).StartAngle, MidArcs(k2).EndAngle, Cpt)
        ' The cut point on the inner side is taken, and becomes the inner end, when its angle from
        ' the line's start is smaller than the angle that GetLineArcAngle reports toward the arc;
        ' otherwise the outer side is used.
        If angle3 > GetTowLinesAngle(MediPs(k1 * 2), ExtCEndPt, Cpt) Then
            tmpCPt = ExtCEndPt
            InnerPs(k1 * 2 + 1) = ExtCEndPt
        Else
            tmpCPt = extCEndPt1
            OuterPs(k1 * 2 + 1) = extCEndPt1
        End If
        ' When the line is thicker the outer ring's end is moved, otherwise the inner ring's end.
        If ply1 > ply2 Then
            Dim tmp1 As Double = GetLineAngle(Cpt, MidArcs(k2).OriginPt)
            ' Cpt counts as the arc's start when its angle to the centre is within 1 degree of
            ' StartAngle, taken round the full turn, otherwise as its end.
            If Abs(Math.IEEERemainder(tmp1 - MidArcs(k2).StartAngle, 360)) < 1 Then
                ' For example, a Cpt direction of 359.5 against a StartAngle of 0.2 leaves a
                ' remainder of -0.7, so this start branch is taken.
                arcEndPt = GetExtendPt(MidArcs(k2).OriginPt, MidArcs(k2).StartAngle, OutArcs(k2).Radius)
                OutArcs(k2).StartAngle = GetLineAngle(arcEndPt, MidArcs(k2).OriginPt)
            Else
                arcEndPt = GetExtendPt(MidArcs(k2).OriginPt, MidArcs(k2).EndAngle, OutArcs(k2).Radius)
                OutArcs(k2).EndAngle = GetLineAngle(arcEndPt, MidArcs(k2).OriginPt)
            End If
        Else
            Dim tmp As Double = GetLineAngle(Cpt, MidArcs(k2).OriginPt)
            If Abs(Math.IEEERemainder(tmp - MidArcs(k2).StartAngle, 360)) < 1 Then
                arcEndPt = GetExtendPt(MidArcs(k2).OriginPt, MidArcs(k2).StartAngle, IntArcs(k2).Radius)
                IntArcs(k2).StartAngle = GetLineAngle(arcEndPt, MidArcs(k2).OriginPt)
            Else
                arcEndPt = GetExtendPt(MidArcs(k2).OriginPt, MidArcs(k2).EndAngle, IntArcs(k2).Radius)
                IntArcs(k2).EndAngle = GetLineAngle(arcEndPt, MidArcs(k2).OriginPt)
            End If
        End If
        Dim tmpGraphyR As GraphyRec
        tmpGraphyR = New GraphyRec
        tmpGraphyR.type = -1
        tmpGraphyR.fid = ProjFid.NextVal
        ' The joining line runs from the line's side cut point to the chosen ring end and is
        ' coloured by the line's type.
        AddLine(fno1, tmpGraphyR, tmpCPt, arcEndPt, 0)
        SetCloseLineColor(Me.SelectTypes(k1), tmpGraphyR.fid, fno)
    End Sub
    ''' <summary>
    ''' Mirror of AddLineArcCloseLine with arc k1 and line k2: the line is cut square to its own
    ''' direction, and the arc's inner ring is trimmed when the arc is thicker, otherwise its outer
    ''' ring.
    ''' </summary>
    Private Sub AddArcLineCloseLine(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal ply1 As Integer, ByVal ply2 As Integer)
        Dim angle3 As Double
        Dim tmpCPt, arcEndPt As PointDouble
        tmpCPt = New PointDouble
        arcEndPt = New PointDouble
        Dim basePt, ExPt, ExtCEndPt, extCEndPt1 As PointDouble
        basePt = Cpt
        ExPt = GetExtendPt(basePt, GetLineAngle(MediPs(k2 * 2), MediPs(k2 * 2 + 1)) + 90, 1000)
        ExtCEndPt = GetTowLineIntersecPt(basePt, ExPt, InnerPs(k2 * 2), InnerPs(k2 * 2 + 1))
        extCEndPt1 = GetTowLineIntersecPt(basePt, ExPt, OuterPs(k2 * 2), OuterPs(k2 * 2 + 1))
        angle3 = GetArcLineAngle(MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, MediPs(k2 * 2), Cpt)
        ' Both angles come from GetArcLineAngle measured from arc k1, and the smaller one picks
        ' the inner side of the line, as in the line-arc case.
        If angle3 > GetArcLineAngle(MidArcs(k1).OriginPt, MidArcs(k1).Radius, MidArcs(k1).StartAngle, MidArcs(k1).EndAngle, ExtCEndPt, Cpt) Then
            tmpCPt = ExtCEndPt
            InnerPs(k2 * 2 + 1) = ExtCEndPt
        Else
            tmpCPt = extCEndPt1
            OuterPs(k2 * 2 + 1) = extCEndPt1
        End If
        If ply1 > ply2 Then
            Dim tmp1 As Double = GetLineAngle(Cpt, MidArcs(k1).OriginPt)
            If Abs(Math.IEEERemainder(tmp1 - MidArcs(k1).StartAngle, 360)) < 1 Then
                arcEndPt = GetExtendPt(MidArcs(k1).OriginPt, MidArcs(k1).StartAngle, IntArcs(k1).Radius)
                IntArcs(k1).StartAngle = GetLineAngle(arcEndPt, MidArcs(k1).OriginPt)
            Else
                arcEndPt = GetExtendPt(MidArcs(k1).OriginPt, MidArcs(k1).EndAngle, IntArcs(k1).Radius)
                IntArcs(k1).EndAngle = GetLineAngle(arcEndPt, MidArcs(k1).OriginPt)
            End If
        Else
            Dim tmp As Double = GetLineAngle(Cpt, MidArcs(k1).OriginPt)
            If Abs(Math.IEEERemainder(tmp - MidArcs(k1).StartAngle, 360)) < 1 Then
                arcEndPt = GetExtendPt(MidArcs(k1).OriginPt, MidArcs(k1).StartAngle, OutArcs(k1).Radius)
                OutArcs(k1).StartAngle = GetLineAngle(arcEndPt, MidArcs(k1).OriginPt)
            Else
                arcEndPt = GetExtendPt(MidArcs(k1).OriginPt, MidArcs(k1).EndAngle, OutArcs(k1).Radius)
                OutArcs(k1).EndAngle = GetLineAngle(arcEndPt, MidArcs(k1).OriginPt)
            End If
        End If
        Dim tmpGraphyR As GraphyRec
        tmpGraphyR = New GraphyRec
        tmpGraphyR.type = -1
        tmpGraphyR.fid = ProjFid.NextVal
        AddLine(fno1, tmpGraphyR, tmpCPt, arcEndPt, 0)
        ' Here the colour follows the arc's type from ArcSelectTypes.
        SetCloseLineColor(Me.ArcSelectTypes(k1), tmpGraphyR.fid, fno)
    End Sub
    Private Sub AddArcArcCloseLine(ByVal k1 As Integer, ByVal k2 As Integer, ByVal Cpt As PointDouble, ByVal ply1 As PointDouble, ByVal ply2 As PointDouble)
    End Sub
    ' Set Line Color
    Public Sub SetCloseLineColor(ByVal type As Integer, ByVal fid As Integer, ByVal fno As Integer)
        ' Each recognised class name maps to its own odd colour index from 1 to 19, applied to fid
        ' in both the given layer and fno1; any other name leaves the colour unchanged.
        Select Case GetClassName(type)
            Case "砼外墙"
                CadObj.SetGraphyColor(fno, fid, 1)
                CadObj.SetGraphyColor(fno1, fid, 1)
            Case "砼内墙"
                CadObj.SetGraphyColor(fno, fid, 3)
                CadObj.SetGraphyColor(fno1, fid, 3)
            Case "电梯井墙"
                CadObj.SetGraphyColor(fno, fid, 5)
                CadObj.SetGraphyColor(fno1, fid, 5)
            Case "砌体外墙"
                CadObj.SetGraphyColor(fno, fid, 7)
                CadObj.SetGraphyColor(fno1, fid, 7)
            Case "砌体内墙"
                CadObj.SetGraphyColor(fno, fid, 9)
                CadObj.SetGraphyColor(fno1, fid, 9)
            Case "间壁墙"
                CadObj.SetGraphyColor(fno, fid, 11)
                CadObj.SetGraphyColor(fno1, fid, 11)
            Case "砖基础"
                CadObj.SetGraphyColor(fno, fid, 13)
                CadObj.SetGraphyColor(fno1, fid, 13)
            Case "栏板"
                CadObj.SetGraphyColor(fno, fid, 15)
                CadObj.SetGraphyColor(fno1, fid, 15)
            Case "栏杆"
                CadObj.SetGraphyColor(fno, fid, 17)
                CadObj.SetGraphyColor(fno1, fid, 17)
            Case "零墙"
                CadObj.SetGraphyColor(fno, fid, 19)
                CadObj.SetGraphyColor(fno1, fid, 19)
        End Select
    End Sub
#End Region
End Class
