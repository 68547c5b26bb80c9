' Wall-adjustment routines for a partial class that stores each wall under one fid on several
' layers: the middle line on fno, the two side lines on fno1 and fno2 (written as fno + 1 and fno
' + 2 in places), and a text label on fno3. RelatingLine and RelatingArc load a picked straight or
' curved wall into the shared selection arrays (SelectFids, MediPs, InnerPs, OuterPs, MidArcs,
' IntArcs, OutArcs and CrossPS), together with the neighbours found in its bounding box. Parallel
' and ArcParallel reconcile a new wall with an existing overlapping one. They trim, split or
' delete that wall through the two EditObj overloads and DeleteObj, which call DeleteCloseLine to
' drop end lines before rebuilding or removing the fid on every layer. Half the ply width from
' GetPlyByType sets the offset between a middle line and each side line throughout.
Imports Func
Imports CadLib

Partial Public Class AdjustClass1
    Inherits BaseComponet

    ''' <summary>
    ''' Builds the selection for a picked straight wall. The wall is first recorded alone so its end
    ''' lines can be removed; the arrays are then rebuilt from the neighbours touching its bounding
    ''' box, with the picked wall appended last. It reads the rPS endpoints and the type field, so
    ''' both must be set before the call.
    ''' </summary>
    Public Sub RelatingLine(ByVal fid As Integer)
        Dim Width As Integer
        Dim j As Integer
        Dim objval, obj As CadLib.GraphicsBlock

        Dim arrIndex1() As Integer

        Dim mbr As CadLib.MBRVar

        ' Width is an Integer, so the Double from / is rounded on assignment: a ply of 240 gives
        ' 120, and 25 gives 12 (round-half-to-even).
        Width = GetPlyByType(type)
        Width = Width / 2

        ' One-entry arrays are seeded with the picked wall so DeleteCloseLine below works on its
        ' current middle, inner and outer points.
        ReDim SelectFids(0)
        ReDim SelectTypes(0)

        ReDim MediPs(1)
        ReDim InnerPs(1)
        ReDim OuterPs(1)

        SelectFids(0) = fid
        SelectTypes(0) = type

        MediPs(0) = rPS(0)
        MediPs(1) = rPS(1)

        objval = CadObj.GetObjValue(fno, fid)
        objval = CadObj.GetObjValue(fno1, fid)

        ' Inner and outer points come from the copies of the same fid on fno1 and fno2. The cast
        ' assumes both are polylines with at least two points.
        InnerPs(0) = CType(objval, PolyLineBlock).ps(0)
        InnerPs(1) = CType(objval, PolyLineBlock).ps(1)

        objval = CadObj.GetObjValue(fno2, fid)
        OuterPs(0) = CType(objval, PolyLineBlock).ps(0)
        OuterPs(1) = CType(objval, PolyLineBlock).ps(1)



        ' Called once for each endpoint of the middle line, so the end lines at both ends are
        ' removed.
        DeleteCloseLine(MediPs(0), MediPs(1), InnerPs(0), InnerPs(1), _
                        OuterPs(0), OuterPs(1), MediPs(0))

        DeleteCloseLine(MediPs(0), MediPs(1), InnerPs(0), InnerPs(1), _
                      OuterPs(0), OuterPs(1), MediPs(1))

        ' 点墙线
        mbr = New CadLib.MBRVar
        ' InnerPs and OuterPs are recomputed from rPS at the Width offset, and the box covering
        ' both bounds the neighbour search on fno.
        GetIntOutLine(InnerPs, OuterPs, rPS(0), rPS(1), Width)
        Func.LayerObjectClass.GetMbrValue(InnerPs, OuterPs, mbr)

        arrIndex1 = Nothing
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, arrIndex1, True)
        ' These exits leave the one-wall arrays set above in place and CrossPS untouched.
        If arrIndex1 Is Nothing Then Exit Sub
        If arrIndex1.Length < 2 Then Exit Sub

        ' Cleared so the Nothing test after the loop shows whether the loop filled MediPs.
        MediPs = Nothing
        MidArcs = Nothing
        For j = 0 To arrIndex1.Length - 1
            If arrIndex1(j) = fid Then Continue For
            obj = CadObj.GetObjValue(fno, arrIndex1(j))
            ' Each neighbour other than the picked fid is read by kind: polylines through the line
            ' reader, anything else through the arc reader.
            If TypeOf obj Is PolyLineBlock Then
                GetOldLineInfoByfid(arrIndex1(j))
            Else
                GetOldArcInfoByfid(arrIndex1(j))
            End If

        Next
        ' When no straight neighbour was collected, fresh arrays hold exactly one segment (two
        ' points) and one fid, so the writes below land at indexes 0 and 1.
        If MediPs Is Nothing Then
            ReDim MediPs(1)
            ReDim InnerPs(1)
            ReDim OuterPs(1)

            ReDim SelectFids(0)
            ReDim SelectTypes(0)

        Else
            ' Otherwise each point array grows by two slots and each fid array by one, keeping the
            ' neighbours' entries in front of the picked wall.
            ReDim Preserve MediPs(MediPs.Length - 1 + 2)
            ReDim Preserve InnerPs(InnerPs.Length - 1 + 2)
            ReDim Preserve OuterPs(OuterPs.Length - 1 + 2)
            ReDim Preserve SelectFids(SelectFids.Length - 1 + 1)
            ReDim Preserve SelectTypes(SelectTypes.Length - 1 + 1)

        End If


        SelectFids(SelectFids.Length - 1) = fid
        SelectTypes(SelectTypes.Length - 1) = type

        ' The picked wall always takes the last two point slots; for example, with point arrays of
        ' length 6 it sits at indexes 4 and 5.
        MediPs(MediPs.Length - 2) = rPS(0)
        MediPs(MediPs.Length - 1) = rPS(1)
        Dim pts() As PointDouble = Nothing
        Dim outpts() As PointDouble = Nothing
        ' Fresh arrays receive the side points for rPS at Width, so the last inner and outer pair
        ' match the middle pair written above.
        GetIntOutLine(pts, outpts, rPS(0), rPS(1), Width)

        InnerPs(InnerPs.Length - 2) = pts(0)
        InnerPs(InnerPs.Length - 1) = pts(1)

        OuterPs(OuterPs.Length - 2) = outpts(0)
        OuterPs(OuterPs.Length - 1) = outpts(1)

        ' CrossPS ends up holding just the two endpoints of the picked middle line.
        CrossPS.Clear()
        CrossPS.Add(rPS(0))
        CrossPS.Add(rPS(1))

    End Sub

    ''' <summary>
    ''' Arc counterpart of RelatingLine: it records the picked arc in MidArcs, IntArcs and OutArcs,
    ''' gathers the neighbours inside the arc's bounding box, and appends the arc after them. It
    ''' reads rArcs and the type field.
    ''' </summary>
    Public Sub RelatingArc(ByVal fid As Integer)
        Dim Width As Integer
        Dim j As Integer
        Dim objval As CadLib.GraphicsBlock

        Dim arrIndex1() As Integer

        Dim mbr As CadLib.MBRVar


        Width = GetPlyByType(type)
        Width = Width / 2
        ReDim MidArcs(0)
        ReDim IntArcs(0)
        ReDim OutArcs(0)

        ReDim ArcSelectFids(0)
        ReDim ArcSelectTypes(0)

        ArcSelectFids(0) = fid
        ArcSelectTypes(0) = type
        MidArcs(0).OriginPt = rArcs.OriginPt
        MidArcs(0).Radius = rArcs.Radius
        MidArcs(0).StartAngle = rArcs.StartAngle
        MidArcs(0).EndAngle = rArcs.EndAngle

        IntArcs(0).OriginPt = rArcs.OriginPt
        ' Inner and outer arcs share the centre and angles, with the radius shifted by Width: a
        ' radius of 1000 with a ply of 240 gives 880 and 1120.
        IntArcs(0).Radius = rArcs.Radius - Width
        IntArcs(0).StartAngle = rArcs.StartAngle
        IntArcs(0).EndAngle = rArcs.EndAngle


        OutArcs(0).OriginPt = rArcs.OriginPt
        OutArcs(0).Radius = rArcs.Radius + Width
        OutArcs(0).StartAngle = rArcs.StartAngle
        OutArcs(0).EndAngle = rArcs.EndAngle

        ' 点墙线
        mbr = New CadLib.MBRVar
        ' The search box comes only from the middle arc's centre, radius and angles.
        Func.LayerObjectClass.GetMbrValue(MidArcs(0).OriginPt, MidArcs(0).Radius, MidArcs(0).StartAngle,
                                          MidArcs(0).EndAngle, mbr)

        arrIndex1 = Nothing
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, arrIndex1, True)
        If arrIndex1 Is Nothing Then Exit Sub
        If arrIndex1.Length < 2 Then Exit Sub
        ' Both the line and arc selections are cleared, so neighbours collected in the loop
        ' replace any earlier state.
        MediPs = Nothing
        SelectFids = Nothing
        MidArcs = Nothing
        ArcSelectFids = Nothing
        For j = 0 To arrIndex1.Length - 1
            If arrIndex1(j) = fid Then Continue For
            objval = CadObj.GetObjValue(fno, arrIndex1(j))
            If TypeOf objval Is PolyLineBlock Then
                GetOldLineInfoByfid(arrIndex1(j))
            Else

                GetOldArcInfoByfid(arrIndex1(j))
            End If
        Next

        ' When no arc neighbour was gathered, one-slot arrays are created so the picked arc lands
        ' at index 0.
        If MidArcs Is Nothing Then

            ReDim MidArcs(0)
            ReDim IntArcs(0)
            ReDim OutArcs(0)

            ReDim ArcSelectFids(0)
            ReDim ArcSelectTypes(0)


        Else
            ' Otherwise every arc array grows by one slot at the end.
            ReDim Preserve MidArcs(MidArcs.Length - 1 + 1)
            ReDim Preserve IntArcs(IntArcs.Length - 1 + 1)
            ReDim Preserve OutArcs(OutArcs.Length - 1 + 1)
            ReDim Preserve ArcSelectFids(ArcSelectFids.Length - 1 + 1)
            ReDim Preserve ArcSelectTypes(ArcSelectTypes.Length - 1 + 1)


        End If
        ArcSelectFids(ArcSelectFids.Length - 1) = fid
        ' The type stored here comes from GetCurType, while the seed entry above used the type
        ' field.
        ArcSelectTypes(ArcSelectTypes.Length - 1) = GetCurType()
        MidArcs(MidArcs.Length - 1).OriginPt = rArcs.OriginPt
        MidArcs(MidArcs.Length - 1).Radius = rArcs.Radius
        MidArcs(MidArcs.Length - 1).StartAngle = rArcs.StartAngle
        MidArcs(MidArcs.Length - 1).EndAngle = rArcs.EndAngle

        IntArcs(IntArcs.Length - 1).OriginPt = rArcs.OriginPt
        IntArcs(IntArcs.Length - 1).Radius = rArcs.Radius - Width
        IntArcs(IntArcs.Length - 1).StartAngle = rArcs.StartAngle
        IntArcs(IntArcs.Length - 1).EndAngle = rArcs.EndAngle


        OutArcs(OutArcs.Length - 1).OriginPt = rArcs.OriginPt
        OutArcs(OutArcs.Length - 1).Radius = rArcs.Radius + Width
        OutArcs(OutArcs.Length - 1).StartAngle = rArcs.StartAngle
        OutArcs(OutArcs.Length - 1).EndAngle = rArcs.EndAngle



        CrossPS.Clear()
        Dim crosspts() As PointDouble = Nothing
        ' CrossPS receives the two end points of the picked arc as computed by GetArcTowPs.
        ComponentMath.GetArcTowPs(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, crosspts)

        CrossPS.Add(crosspts(0))
        CrossPS.Add(crosspts(1))



    End Sub

    ''' <summary>
    ''' Reconciles two parallel straight lines, treating line2 as the existing wall stored under
    ''' fid. A shared endpoint with matching direction trims or deletes that wall, and collinear
    ''' lines with no shared endpoint are resolved by projection. Non-parallel input is ignored, as
    ''' are lines more than 0.005 apart but within half the ply.
    ''' </summary>
    Public Sub Parallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, _
                         ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByVal fid As Integer)

        Dim dis As Double
        Dim Radius As Integer
        Dim pg As GraphyRec

        ' This local type shadows the field of the same name. It keeps pg.type for
        ' SetCloseLineColor after pg.type has been set to -1.
        Dim type As Integer = 0
        If ComponentMath.IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then Exit Sub
        ' Shared first endpoints: each direction is measured from the far end toward the common
        ' point, and a difference under 0.1 means the lines overlap from that point.
        If ComponentMath.IsSamePoint(line1pt1, line2pt1) Then
            Dim dirLine1 As Double = ComponentMath.GetLineAngle(line1pt2, line1pt1)
            Dim dirLine2 As Double = ComponentMath.GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(dirLine1 - dirLine2) < 0.1 Then
                ' If line1 is at least as long, it covers the fid wall, which is deleted;
                ' otherwise the wall is trimmed to run from its far end to line1's far end. For
                ' example, line1 (0,0)-(3,0) with line2 (0,0)-(5,0) leaves (5,0)-(3,0).
                If ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt1, line2pt2, line1pt2)
                End If
            End If

        ElseIf ComponentMath.IsSamePoint(line1pt1, line2pt2) Then
            ' Same test with the shared point at line2pt2, so line2's direction is taken from
            ' line2pt1.
            Dim dirLine1 As Double = ComponentMath.GetLineAngle(line1pt2, line1pt1)
            Dim dirLine2 As Double = ComponentMath.GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(dirLine1 - dirLine2) < 0.1 Then
                If ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt1, line2pt1, line1pt2)
                End If
            End If
        ElseIf ComponentMath.IsSamePoint(line1pt2, line2pt1) Then
            ' Shared point line1pt2 = line2pt1, so line1's direction is reversed to point toward
            ' it.
            Dim dirLine1 As Double = ComponentMath.GetLineAngle(line1pt1, line1pt2)
            Dim dirLine2 As Double = ComponentMath.GetLineAngle(line2pt2, line2pt1)
            If Math.Abs(dirLine1 - dirLine2) < 0.1 Then
                If ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt2, line2pt2, line1pt1)
                End If
            End If

        ElseIf ComponentMath.IsSamePoint(line1pt2, line2pt2) Then
            ' Last shared-endpoint case. Each branch passes the shared point first to EditObj so
            ' it can find which end of the fid wall to drop.
            Dim dirLine1 As Double = ComponentMath.GetLineAngle(line1pt1, line1pt2)
            Dim dirLine2 As Double = ComponentMath.GetLineAngle(line2pt1, line2pt2)
            If Math.Abs(dirLine1 - dirLine2) < 0.1 Then
                If ComponentMath.CalcDistance(line1pt1, line1pt2) >= ComponentMath.CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt2, line2pt1, line1pt1)
                End If
            End If
        Else
            ' No shared endpoint. The fid record supplies the type, and a type of -1 (the value
            ' this method gives its added end line) ends processing.
            pg = New GraphyRec

            CadObj.GetRecByfid(fno, fid, pg)

            If pg.type = -1 Then Exit Sub
            type = pg.type

            Radius = GetPlyByType(pg.type)
            Radius = Radius / 2
            '防止两线重合时，而不能正确测量
            dis = ComponentMath.GetPtToLine(line2pt1, line2pt2, line1pt1)
            ' Only line1pt1's distance to line2 is measured; because the lines are parallel, it
            ' stands for the whole of line1.
            If dis > Radius Then Exit Sub
            ' Under 0.005 the lines are treated as collinear; any other distance within Radius
            ' falls through with no change.
            If Math.Abs(dis - 0) < 0.005 Then
                '判断那根线要流出

                Dim normalPt As PointDouble = ComponentMath.NormalLineInterSect(line1pt1, line2pt1, line2pt2)
                ' normalPt and normalPt1 are line1's endpoints projected onto line2.
                Dim normalPt1 As PointDouble = ComponentMath.NormalLineInterSect(line1pt2, line2pt1, line2pt2)

                '线段被包容
                If ComponentMath.IsBreakLine(line2pt1, line2pt2, normalPt) AndAlso ComponentMath.IsBreakLine(line2pt1, line2pt2, normalPt1) Then
                    ' line1 lies inside line2, so the fid wall is split into two pieces, each
                    ' running from a line2 end to the nearer projection. For example, line2
                    ' (0,0)-(10,0) and line1 (3,0)-(6,0) give (0,0)-(3,0) and (10,0)-(6,0).
                    If ComponentMath.CalcDistance(normalPt, line2pt1) < ComponentMath.CalcDistance(normalPt, line2pt2) Then
                        EditObj(fid, line2pt1, normalPt, line2pt2, normalPt1)
                        Exit Sub
                    Else
                        EditObj(fid, line2pt1, normalPt1, line2pt2, normalPt)
                        Exit Sub
                    End If
                Else
                    Dim crosspt As PointDouble = New PointDouble
                    ' Partial overlap: crosspt is whichever projected line1 end lies on line2.
                    If ComponentMath.IsBreakLine(line2pt1, line2pt2, normalPt) Then
                        crosspt = normalPt
                    ElseIf ComponentMath.IsBreakLine(line2pt1, line2pt2, normalPt1) Then
                        crosspt = normalPt1
                    Else
                        ' Neither line1 end lies on line2. The fid wall is deleted when line2pt1
                        ' projects onto line1 and is otherwise left alone.
                        normalPt = ComponentMath.NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                        If ComponentMath.IsBreakLine(line1pt1, line1pt2, normalPt) Then
                            DeleteObj(fid)
                        End If
                        Exit Sub
                    End If

                    Dim newpt1 As PointDouble = New PointDouble
                    Dim newpt2 As PointDouble = New PointDouble
                    ' newpt1 is the line2 end covered by line1. EditObj drops that end and
                    ' shortens the fid wall to newpt2-crosspt.
                    normalPt = ComponentMath.NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                    If ComponentMath.IsBreakLine(line1pt1, line1pt2, normalPt) Then
                        newpt1 = line2pt1
                        newpt2 = line2pt2
                    Else
                        newpt1 = line2pt2
                        newpt2 = line2pt1
                    End If
                    EditObj(fid, newpt1, newpt2, crosspt)
                    Dim pt1, pt2 As PointDouble
                    pt1 = newpt2
                    pt2 = crosspt


                    ' pt1 and pt2 are copies of the kept end and crosspt. They and the originals
                    ' go to MoveByCross with opposite signs of Radius, and the end line is then
                    ' drawn from pt2 to crosspt.
                    ComponentMath.MoveByCross(pt1, pt2, Radius)
                    ComponentMath.MoveByCross(newpt2, crosspt, 0 - Radius)

                    ' The end line gets type -1 and a new fid, and is coloured with the wall type
                    ' saved in the local type.
                    pg.type = -1
                    pg.fid = ProjFid.NextVal()

                    AddLine(fno1, pg, pt2, crosspt, 0)
                    SetCloseLineColor(type, pg.fid, fno + 1)
                    Exit Sub
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' Arc counterpart of Parallel, comparing the given arc with the existing ArcObj stored under
    ''' fid. Each ArcObj angle becomes 360 minus itself before comparison, so StartAng 30 and EndAng
    ''' 90 become mStartAngle 330 and mEndAngle 270. Only a shared cpt1/spt1 or cpt2/spt2 end leads
    ''' to a change; other shared ends, or none, return without edits.
    ''' </summary>
    Public Sub ArcParallel(ByVal Orign As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ArcObj As ArcBlock, ByVal fid As Integer)
        Dim mStartAngle, mEndAngle As Double
        Dim cpt1, cpt2 As PointDouble
        Dim spt1, spt2 As PointDouble
        Dim ArcPs(1) As PointDouble
        If ComponentMath.IsArcParallel(Orign, Radius, StartAngle, EndAngle, ComponentMath.GetOriginPtByMbr(ArcObj.DblMbr), ComponentMath.GetRadiusByMbr(ArcObj.DblMbr)) = False Then Exit Sub
        ComponentMath.GetArcTowPs(Orign, Radius, StartAngle, EndAngle, ArcPs)
        cpt1 = ArcPs(0)
        cpt2 = ArcPs(1)
        ComponentMath.GetBegEndPt(ArcObj, spt1, spt2)

        mEndAngle = 360 - ArcObj.EndAng
        mStartAngle = 360 - ArcObj.StartAng

        If ComponentMath.IsSamePoint(cpt1, spt1) Then
            ' Shared first ends: when EndAngle passes mStartAngle, or comes within 0.5 of it, the
            ' existing arc is covered and deleted. Otherwise it is trimmed to run from EndAngle to
            ' mStartAngle.
            If EndAngle > mStartAngle Then
                DeleteObj(fid)
            ElseIf Math.Abs(EndAngle - mStartAngle) < 0.5 Then
                DeleteObj(fid)
            Else
                EditArcObj(fid, spt1, EndAngle, mStartAngle)
            End If
        ElseIf ComponentMath.IsSamePoint(cpt1, spt2) Then
            Exit Sub
        ElseIf ComponentMath.IsSamePoint(cpt2, spt1) Then
            Exit Sub
        ElseIf ComponentMath.IsSamePoint(cpt2, spt2) Then
            ' Shared second ends: the spans are compared. With ArcObj at 30 to 90 (span 60), a
            ' given span of 60 or more deletes it, while a span of 40 trims it to run from
            ' mEndAngle to StartAngle.
            If EndAngle - StartAngle > mStartAngle - mEndAngle Then
                DeleteObj(fid)
            ElseIf Math.Abs(EndAngle - StartAngle - (mStartAngle - mEndAngle)) < 0.5 Then
                DeleteObj(fid)
            Else
                EditArcObj(fid, spt2, mEndAngle, StartAngle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes the wall fid from the middle, side and label layers after dropping the end lines at
    ''' both ends of its middle line. Arcs give their end points through GetBegEndPt; other objects
    ''' are read as polylines using their first two points.
    ''' </summary>
    Private Sub DeleteObj(ByVal fid As Integer)
        Dim mpps As New PolyLineBlock
        Dim OtPt1, OtPt2, NtPt1, NtPt2, TempPt1, TempPt2 As PointDouble
        Dim objval As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf objval Is ArcBlock Then
            ComponentMath.GetBegEndPt(CType(CadObj.GetObjValue(fno1, fid), ArcBlock), OtPt1, OtPt2)
            ComponentMath.GetBegEndPt(CType(CadObj.GetObjValue(fno2, fid), ArcBlock), NtPt1, NtPt2)
            ComponentMath.GetBegEndPt(CType(objval, ArcBlock), TempPt1, TempPt2)
        Else
            CadObj.GetObjValue(mpps, fno1, fid)
            OtPt1 = mpps.ps(0)
            OtPt2 = mpps.ps(1)
            CadObj.GetObjValue(mpps, fno2, fid)
            NtPt1 = mpps.ps(0)
            NtPt2 = mpps.ps(1)
            CadObj.GetObjValue(mpps, fno, fid)
            TempPt1 = mpps.ps(0)
            TempPt2 = mpps.ps(1)
        End If
        ' End points must be read before the DeleteObject calls, because the records no longer
        ' exist afterwards.
        DeleteCloseLine(TempPt1, TempPt2, OtPt1, OtPt2, NtPt1, NtPt2, TempPt1)
        DeleteCloseLine(TempPt1, TempPt2, OtPt1, OtPt2, NtPt1, NtPt2, TempPt2)
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno1, fid)
        CadObj.DeleteObject(fno2, fid)
        CadObj.DeleteObject(fno3, fid)

    End Sub

    ''' <summary>
    ''' Splits the wall fid into two new walls, Opt1-Npt1 and Opt2-Npt2, each with its own fid, side
    ''' lines, label and copied parameters, then deletes the original from all four layers. Opt1 or
    ''' Opt2 must equal the first point of the fid middle line, or nothing changes.
    ''' </summary>
    Private Sub EditObj(ByVal fid As Integer, ByVal Opt1 As PointDouble, ByVal Npt1 As PointDouble, _
                     ByVal Opt2 As PointDouble, ByVal Npt2 As PointDouble)
        Dim lineType, nCount As Integer
        Dim mpps As New PolyLineBlock
        Dim OtPt1, OtPt2, NtPt1, NtPt2, TempPt1, TempPt2 As PointDouble
        CadObj.GetObjValue(mpps, fno1, fid)
        OtPt1 = mpps.ps(0)
        OtPt2 = mpps.ps(1)
        CadObj.GetObjValue(mpps, fno2, fid)
        NtPt1 = mpps.ps(0)
        NtPt2 = mpps.ps(1)
        CadObj.GetObjValue(mpps, fno, fid)
        TempPt1 = mpps.ps(0)
        TempPt2 = mpps.ps(1)

        Dim pg As New GraphyRec
        CadObj.GetRecByfid(fno, fid, pg)
        Dim Radius As Integer

        Radius = GetPlyByType(pg.type)
        Radius = Radius / 2
        Dim normalPt As PointDouble
        Dim dir1 As Double
        Dim OtPt11, OtPt12, OtPt21, OtPt22 As PointDouble
        Dim NtPt11, NtPt12, NtPt21, NtPt22 As PointDouble
        If ComponentMath.IsSamePoint(TempPt1, Opt1) Then
            ' dir1 runs from the old fno1 start point toward its projection on the Opt1-Opt2 line.
            ' The new side ends sit Radius from Npt1 and Npt2 along dir1 and along dir1 + 180.
            normalPt = ComponentMath.NormalLineInterSect(OtPt1, Opt1, Opt2)
            dir1 = ComponentMath.GetLineAngle(OtPt1, normalPt)
            ' Each piece keeps the old side endpoint at its Opt end; here the piece from Opt1
            ' takes OtPt1 and NtPt1.
            OtPt11 = OtPt1
            OtPt12 = ComponentMath.GetExtendPt(Npt1, dir1, Radius)
            OtPt21 = OtPt2
            OtPt22 = ComponentMath.GetExtendPt(Npt2, dir1, Radius)

            NtPt11 = NtPt1
            NtPt12 = ComponentMath.GetExtendPt(Npt1, dir1 + 180, Radius)
            NtPt21 = NtPt2
            NtPt22 = ComponentMath.GetExtendPt(Npt2, dir1 + 180, Radius)


        ElseIf ComponentMath.IsSamePoint(TempPt1, Opt2) Then
            ' The middle line is stored reversed, so the Opt2 piece takes the start side points
            ' and the Opt1 piece takes the end ones.
            normalPt = ComponentMath.NormalLineInterSect(OtPt1, Opt1, Opt2)
            dir1 = ComponentMath.GetLineAngle(OtPt1, normalPt)
            OtPt11 = OtPt2
            OtPt12 = ComponentMath.GetExtendPt(Npt2, dir1, Radius)
            OtPt21 = OtPt1
            OtPt22 = ComponentMath.GetExtendPt(Npt1, dir1, Radius)
            NtPt11 = NtPt2
            NtPt12 = ComponentMath.GetExtendPt(Npt2, dir1 + 180, Radius)
            NtPt21 = NtPt1
            NtPt22 = ComponentMath.GetExtendPt(Npt1, dir1 + 180, Radius)

        Else
            Exit Sub
        End If

        nCount = 0
        ' IsType decides how parameters carry over: 0 creates fresh ones, 1 copies two strings
        ' read once, and 2 reads them per piece with that piece's endpoints. Any other value
        ' leaves the wall as it was.
        lineType = IsType(fno, fid)
        If lineType = 0 Then '两个点的数据结构
            pg.fid = ProjFid.NextVal()
            nCount = ApendParam()
            ' pg.status takes the value returned by ApendParam for each piece.
            pg.status = nCount
            AddLine(fno, pg, Opt1, Npt1, 0)
            AddLine(fno + 1, pg, OtPt11, OtPt12, 0)
            AddLine(fno + 2, pg, NtPt11, NtPt12, 0)
            Dim tpg As New TextObjectBlock
            ' Labels are size-120 text of the type name, and CalcLabPos is given 2 * Radius + 200,
            ' which is 440 for a ply of 240.
            tpg.TextSize = 120
            tpg.TextStr = Func.DBOperationClass.GetNameByType(pg.type)
            CalcLabPos(tpg, Opt1, Npt1, 2 * Radius + 200)
            CadObj.AppendObject(fno3, tpg, pg)
            SetWallColor(pg.type, pg.fid)

            pg.fid = ProjFid.NextVal()
            nCount = ApendParam()
            pg.status = nCount
            AddLine(fno, pg, Opt2, Npt2, 0)

            AddLine(fno + 1, pg, OtPt21, OtPt22, 0)
            AddLine(fno + 2, pg, NtPt21, NtPt22, 0)


            ' The same text object is reused for the second piece; only its position is
            ' recalculated.
            CalcLabPos(tpg, Opt2, Npt2, 2 * Radius + 200)
            CadObj.AppendObject(fno3, tpg, pg)
            SetWallColor(pg.type, pg.fid)
        ElseIf lineType = 1 Then 'json ltj stx
            Dim str, Ptstr As String
            Ptstr = ""
            str = ""
            If GetParam(fno, fid, Ptstr, str) = False Then Exit Sub
            nCount = ApendParam(Ptstr, str)
            pg.fid = ProjFid.NextVal()
            pg.status = nCount
            AddLine(fno, pg, Opt1, Npt1, 0)
            AddLine(fno + 1, pg, OtPt11, OtPt12, 0)
            AddLine(fno + 2, pg, NtPt11, NtPt12, 0)
            Dim tpg As New TextObjectBlock
            tpg.TextSize = 120
            tpg.TextStr = Func.DBOperationClass.GetNameByType(pg.type)
            CalcLabPos(tpg, Opt1, Npt1, 2 * Radius + 200)
            CadObj.AppendObject(fno3, tpg, pg)
            SetWallColor(pg.type, pg.fid)

            pg.fid = ProjFid.NextVal()
            nCount = ApendParam(Ptstr, str)
            pg.status = nCount
            AddLine(fno, pg, Opt2, Npt2, 0)

            AddLine(fno + 1, pg, OtPt21, OtPt22, 0)
            AddLine(fno + 2, pg, NtPt21, NtPt22, 0)


            CalcLabPos(tpg, Opt2, Npt2, 2 * Radius + 200)
            CadObj.AppendObject(fno3, tpg, pg)
            SetWallColor(pg.type, pg.fid)

        ElseIf lineType = 2 Then 'json stx 长度 n1 n2 n3 n4 n5
            Dim str, Ptstr, LStr As String
            Ptstr = "" : str = "" : LStr = ""
            If GetParam(fno, fid, Opt1, Ptstr, Npt1, str, LStr) = False Then Exit Sub
            nCount = ApendParam(Ptstr, Opt1, str, Npt1, LStr, "", 0)
            pg.fid = ProjFid.NextVal()

            pg.status = nCount
            AddLine(fno, pg, Opt1, Npt1, 0)
            AddLine(fno + 1, pg, OtPt11, OtPt12, 0)
            AddLine(fno + 2, pg, NtPt11, NtPt12, 0)
            Dim tpg As New TextObjectBlock
            tpg.TextSize = 120
            tpg.TextStr = Func.DBOperationClass.GetNameByType(pg.type)
            CalcLabPos(tpg, Opt1, Npt1, 2 * Radius + 200)
            CadObj.AppendObject(fno3, tpg, pg)
            SetWallColor(pg.type, pg.fid)


            If GetParam(fno, fid, Opt2, Ptstr, Npt2, str, LStr) = False Then Exit Sub
            nCount = ApendParam(Ptstr, Opt2, str, Npt2, LStr, "", 0)
            pg.fid = ProjFid.NextVal()
            pg.status = nCount
            AddLine(fno, pg, Opt2, Npt2, 0)

            AddLine(fno + 1, pg, OtPt21, OtPt22, 0)
            AddLine(fno + 2, pg, NtPt21, NtPt22, 0)


            CalcLabPos(tpg, Opt2, Npt2, 2 * Radius + 200)
            CadObj.AppendObject(fno3, tpg, pg)
            SetWallColor(pg.type, pg.fid)

        Else
            Exit Sub
        End If
        ' The original fid is removed only after both pieces exist; the earlier exits leave it in
        ' place.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno1, fid)
        CadObj.DeleteObject(fno2, fid)
        CadObj.DeleteObject(fno3, fid)
    End Sub

    ''' <summary>
    ''' Trims the wall fid in place. The end at cpt is dropped with its end lines, the middle line
    ''' becomes pt1-pt2, and the side lines are rebuilt from their kept end to points Radius either
    ''' side of the new end. The same fid and label are edited rather than recreated, and cpt must
    ''' equal an end of the fid middle line.
    ''' </summary>
    Private Sub EditObj(ByVal fid As Integer, ByVal cpt As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim dir As Double
        Dim nCount As Integer
        Dim mpps As New PolyLineBlock
        Dim OtPt1, OtPt2, NtPt1, NtPt2, TempPt1, TempPt2 As PointDouble
        CadObj.GetObjValue(mpps, fno1, fid)
        OtPt1 = mpps.ps(0)
        OtPt2 = mpps.ps(1)
        CadObj.GetObjValue(mpps, fno2, fid)
        NtPt1 = mpps.ps(0)
        NtPt2 = mpps.ps(1)
        CadObj.GetObjValue(mpps, fno, fid)
        TempPt1 = mpps.ps(0)
        TempPt2 = mpps.ps(1)

        '删除这个点的内外边线
        DeleteCloseLine(TempPt1, TempPt2, OtPt1, OtPt2, _
                           NtPt1, NtPt2, cpt)

        Dim pg As New GraphyRec

        CadObj.GetRecByfid(fno, fid, pg)
        Dim Radius As Integer

        Radius = GetPlyByType(pg.type)
        Radius = Radius / 2
        '要求形成直角的点
        Dim clinept As PointDouble
        Dim newpt1 As PointDouble
        '原始为孤立点
        If ComponentMath.IsSamePoint(TempPt1, cpt) Then
            ' clinept starts as the kept end, and OtPt1/NtPt1 as the side points at that end, so
            ' the side lines keep that end unchanged.
            OtPt1 = OtPt2
            NtPt1 = NtPt2
            clinept = TempPt2
        ElseIf ComponentMath.IsSamePoint(TempPt2, cpt) Then
            OtPt1 = OtPt1
            NtPt1 = NtPt1
            clinept = TempPt1
        Else
            Exit Sub
        End If

        '新的节点 
        TempPt1 = pt1
        TempPt2 = pt2

        ' clinept moves to whichever new point is not the kept end. For example, fid (0,0)-(5,0)
        ' with cpt (0,0), pt1 (5,0) and pt2 (3,0) gives clinept (3,0), so the side lines end
        ' Radius either side of (3,0).
        If ComponentMath.IsSamePoint(pt1, clinept) Then
            clinept = pt2
        ElseIf ComponentMath.IsSamePoint(pt2, clinept) Then
            clinept = pt1
        End If

        ' dir points from the kept side point toward the new middle line, so offsetting clinept
        ' along dir and dir + 180 places the two new side ends.
        newpt1 = ComponentMath.NormalLineInterSect(OtPt1, pt1, pt2)
        dir = ComponentMath.GetLineAngle(OtPt1, newpt1)
        OtPt2 = ComponentMath.GetExtendPt(clinept, dir, Radius)
        NtPt2 = ComponentMath.GetExtendPt(clinept, dir + 180, Radius)


        Dim nType As Integer = 0
        nCount = 0
        nType = IsType(fno, fid)
        If nType = 0 Then
            nCount = ApendParam()

        ElseIf nType = 1 Then
            Dim ltj, stx As String
            stx = ""
            ltj = ""
            If GetParam(fno, fid, ltj, stx) = False Then Exit Sub
            nCount = ApendParam(ltj, stx)

        ElseIf nType = 2 Then
            Dim Ptstr, stx, LStr As String

            Ptstr = ""
            stx = ""
            LStr = ""
            ' For type 2, the parameters are read with the new endpoints TempPt1 and TempPt2.
            If GetParam(fno, fid, TempPt1, Ptstr, TempPt2, stx, LStr) = False Then Exit Sub
            nCount = ApendParam(Ptstr, TempPt1, stx, TempPt2, LStr, "", 0)

        Else
            Exit Sub
        End If
        pg.status = nCount

        ' EditLine keeps the fid and writes the new geometry to the middle and both side layers;
        ' the label on fno3 is then edited in place.
        EditLine(fno, pg, CadObj, TempPt1, TempPt2)
        EditLine(fno + 1, pg, CadObj, OtPt1, OtPt2)
        EditLine(fno + 2, pg, CadObj, NtPt1, NtPt2)

        Dim tpg As New TextObjectBlock
        tpg.TextSize = 120
        tpg.TextStr = Func.DBOperationClass.GetNameByType(pg.type)
        CalcLabPos(tpg, TempPt1, TempPt2, 2 * Radius + 200)
        CadObj.EditObject(fno3, pg.fid, tpg, pg)
    End Sub

End Class
