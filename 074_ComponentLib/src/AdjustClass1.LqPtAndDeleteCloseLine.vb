' Adjusts the inner and outer offset paths of selected segments where they meet at a shared point,
' and removes the short polylines that join an inner end to an outer end. UpdateLqPt and
' UpdateArcLqPt search layer fno for objects leaving the junction and find the smallest angle
' between them and the segment. That angle decides whether InnerPs or OuterPs receives the new end
' point rp. FindCrossPtLine gathers every straight and arc segment ending at a cross point into
' angle-plus-index keys, flipping straight segments so that their end lies on that point. The
' delete routines search layer fno1 around a segment and remove polylines touching the inner or
' outer end at the chosen point. The shared arrays MediPs, InnerPs and OuterPs hold segment k as a
' start at index 2k and an end at 2k+1.
Imports CadLib
Imports Func
Partial Public Class AdjustClass1
    Inherits BaseComponet
    ''' <summary>
    ''' Layer numbers. fno is searched for junction neighbours by the Update routines, fno1 is
    ''' searched for closing polylines by the delete routines, and two of the delete routines remove
    ''' matches from layer fno + 1.
    ''' </summary>
    Public fno%, fno1%
    ''' <summary>
    ''' Chooses which side of straight segment k gets the end point rp. Line1 runs from cpt to pt1.
    ''' The routine measures the smallest angle between that line and any object ending at cpt, then
    ''' compares how far intpt and outpt lie from pt1. IsS selects which rotational side the angle
    ''' is measured on.
    ''' </summary>
    Private Sub UpdateLqPt(ByVal pt1 As PointDouble, ByVal cpt As PointDouble, ByVal intpt As PointDouble, _
                           ByVal outpt As PointDouble, ByVal k As Integer, ByVal rp As PointDouble, ByVal IsS As Boolean)
        Dim Line1Ang#, Distance1#, Distance2#, MinAngle1#
        Dim crossObjid%(), minObjid%
        Dim crosspt As PointDouble
        Dim Line1(1) As PointDouble
        Line1(0) = cpt
        Line1(1) = pt1
        ' The argument order (far point, junction) matches the order GetLQAngle uses for
        ' polylines, so the two angles can be compared against the 0.1 tolerance below.
        Line1Ang = ComponentMath.GetLineAngle(Line1(1), Line1(0))
        Dim mbr As New MBRVar, i%
        LayerObjectClass.GetMbrValue(Line1, mbr)
        ' The search box is only the line's own bounding box. Objects inside it are used only if
        ' one of their ends coincides with cpt.
        Erase crossObjid : CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, crossObjid, True) 'Line
        ' MinAngle1 starts at 360, so any computed angle below 360 replaces it. If no neighbour
        ' qualifies, it stays 360, which counts as greater than 180 and makes the farther of intpt
        ' and outpt win.
        minObjid = 0 : MinAngle1 = 360
        For i = 0 To crossObjid.Length - 1
            Dim pPoly1 As GraphicsBlock = Nothing
            pPoly1 = CadObj.GetObjValue(fno, crossObjid(i))
            If pPoly1 Is Nothing Then Continue For
            Dim Angle1 As Double
            Dim Angle As Double
            Dim past As PointDouble, pend As PointDouble
            pPoly1.GetBegEndPoint(past, pend)
            Angle1 = 0 : Angle = 0
            ' The object starts at cpt, so its far end pend is the point that forms the angle with
            ' the line.
            If ComponentMath.IsSamePoint(Line1(0), past) Then
                Angle1 = GetLQAngle(pPoly1, Line1(0))
                ' Skips objects leaving cpt in the line's own direction, such as the line itself
                ' or a collinear piece.
                If Math.Abs(Line1Ang - Angle1) < 0.1 Then Continue For
                If TypeOf pPoly1 Is PolyLineBlock Then
                    ' Swapping the first two arguments measures the angle from the other side of
                    ' the line, so IsS picks the turning direction.
                    If IsS Then
                        Angle = ComponentMath.GetTowLinesAngle(pend, Line1(1), Line1(0))
                    Else
                        Angle = ComponentMath.GetTowLinesAngle(Line1(1), pend, Line1(0))
                    End If
                Else
                    If IsS Then
                        ' Arc neighbours are passed with mirrored angles: each angle becomes 360
                        ' minus itself, with start and end exchanged. This is the same transform
                        ' GetLQAngle applies.
                        Angle = ComponentMath.GetArcLineAngle(ComponentMath.GetOriginPtByMbr(pPoly1.DblMbr), ComponentMath.GetRadiusByMbr(pPoly1.DblMbr), 360 - DirectCast(pPoly1, ArcBlock).EndAng, 360 - DirectCast(pPoly1, ArcBlock).StartAng, Line1(1), Line1(0))
                    Else
                        Angle = ComponentMath.GetLineArcAngle(Line1(1), ComponentMath.GetOriginPtByMbr(pPoly1.DblMbr), ComponentMath.GetRadiusByMbr(pPoly1.DblMbr), 360 - DirectCast(pPoly1, ArcBlock).EndAng, 360 - DirectCast(pPoly1, ArcBlock).StartAng, Line1(0))
                    End If
                End If
            ElseIf ComponentMath.IsSamePoint(Line1(0), pend) Then
                Angle1 = GetLQAngle(pPoly1, Line1(0))
                If Math.Abs(Line1Ang - Angle1) < 0.1 Then Continue For
                If TypeOf pPoly1 Is PolyLineBlock Then
                    If IsS Then
                        Angle = ComponentMath.GetTowLinesAngle(past, Line1(1), Line1(0))
                    Else
                        Angle = ComponentMath.GetTowLinesAngle(Line1(1), past, Line1(0))
                    End If
                Else
                    If IsS Then
                        Angle = ComponentMath.GetArcLineAngle(ComponentMath.GetOriginPtByMbr(pPoly1.DblMbr), ComponentMath.GetRadiusByMbr(pPoly1.DblMbr), 360 - DirectCast(pPoly1, ArcBlock).EndAng, 360 - DirectCast(pPoly1, ArcBlock).StartAng, Line1(1), Line1(0))
                    Else
                        Angle = ComponentMath.GetLineArcAngle(Line1(1), ComponentMath.GetOriginPtByMbr(pPoly1.DblMbr), ComponentMath.GetRadiusByMbr(pPoly1.DblMbr), 360 - DirectCast(pPoly1, ArcBlock).EndAng, 360 - DirectCast(pPoly1, ArcBlock).StartAng, Line1(0))
                    End If
                End If
            Else
                ' Objects that only cross the box without ending at cpt do not take part.
                Continue For
            End If
            ' Only the smallest angle is kept. minObjid records its object but is not read
            ' afterwards.
            If Angle < MinAngle1 Then
                MinAngle1 = Angle : minObjid = crossObjid(i)
            End If
        Next
        Distance1 = ComponentMath.CalcDistance(Line1(1), intpt) : Distance2 = ComponentMath.CalcDistance(Line1(1), outpt)
        crosspt = Nothing
        ' Example: with Distance1 = 5 and Distance2 = 8, an angle of 90 picks the nearer point,
        ' intpt. An angle of 200 picks the farther point, outpt.
        If MinAngle1 > 180 Then
            If Distance1 > Distance2 Then
                crosspt = intpt
            Else
                crosspt = outpt
            End If
        Else
            If Distance1 < Distance2 Then
                crosspt = intpt
            Else
                crosspt = outpt
            End If
        End If
        ' Whichever side's start matches the chosen point has its end, at index 2k+1, replaced by
        ' rp. Any other result updates OuterPs.
        If ComponentMath.IsSamePoint(crosspt, InnerPs(k * 2)) Then
            InnerPs(k * 2 + 1) = rp
        Else
            OuterPs(k * 2 + 1) = rp
        End If
    End Sub
    ''' <summary>
    ''' Arc form of UpdateLqPt. The arc is replaced at cpt by a straight tangent proxy. The inner
    ''' and outer candidates are the ends of the ints and outs arcs on the same side as cpt. The
    ''' same smallest-angle and distance test then decides whether InnerPs or OuterPs gets rp at
    ''' index 2k+1.
    ''' </summary>
    Private Sub UpdateArcLqPt(ByVal Arcs As ArcShape, ByVal cpt As PointDouble, ByVal ints As ArcShape, _
                           ByVal outs As ArcShape, ByVal k As Integer, ByVal rp As PointDouble, ByVal IsS As Boolean)
        ' Tangent direction at cpt. It serves as the arc's own direction when skipping neighbours
        ' that leave cpt along the arc.
        Dim BxAngle As Double = LayerObjectClass.GetTangentSlope(cpt, Arcs.OriginPt, Arcs.Radius, Arcs.StartAngle, Arcs.EndAngle, (Arcs.StartAngle + Arcs.EndAngle) / 2)
        Dim Distance1#, Distance2#, MinAngle1#
        Dim crossObjid%(), minObjid%
        Dim crosspt As PointDouble
        Dim mbr As New MBRVar, i%
        LayerObjectClass.GetMbrValue(Arcs.OriginPt, Arcs.Radius, Arcs.StartAngle, Arcs.EndAngle, mbr)
        Erase crossObjid : CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, crossObjid, True)
        minObjid = 0 : MinAngle1 = 360
        Dim outptcolle(1) As PointDouble
        ' Fetches the arc's two end points, but only index 1 is compared before both entries are
        ' overwritten below.
        Call ComponentMath.GetArcTowPs(Arcs.OriginPt, Arcs.Radius, Arcs.StartAngle, Arcs.EndAngle, outptcolle)
        Dim dbAngle As Double = LayerObjectClass.GetTangentSlope(cpt, Arcs.OriginPt, Arcs.Radius, Arcs.StartAngle, Arcs.EndAngle, (Arcs.StartAngle + Arcs.EndAngle) / 2)
        Dim sIntpt As PointDouble, souts As PointDouble
        ' If cpt is the arc's second end point, the inner and outer candidates are taken at
        ' EndAngle. Otherwise they are taken at StartAngle.
        If ComponentMath.IsSamePoint(outptcolle(1), cpt) Then
            ' The proxy line runs from cpt for 1000 units along the tangent, so outptcolle(1)
            ' plays the role of pt1 in UpdateLqPt.
            outptcolle(1) = ComponentMath.GetExtendPt(cpt, dbAngle, 1000) : outptcolle(0) = cpt
            sIntpt = ComponentMath.GetExtendPt(ints.OriginPt, ints.EndAngle, ints.Radius)
            souts = ComponentMath.GetExtendPt(outs.OriginPt, outs.EndAngle, outs.Radius)
        Else
            outptcolle(1) = ComponentMath.GetExtendPt(cpt, dbAngle, 1000) : outptcolle(0) = cpt
            sIntpt = ComponentMath.GetExtendPt(ints.OriginPt, ints.StartAngle, ints.Radius)
            souts = ComponentMath.GetExtendPt(outs.OriginPt, outs.StartAngle, outs.Radius)
        End If
        For i = 0 To crossObjid.Length - 1
            Dim pPoly1 As GraphicsBlock = Nothing
            pPoly1 = CadObj.GetObjValue(fno, crossObjid(i))
            If pPoly1 Is Nothing Then Continue For
            Dim Angle1 As Double
            Dim Angle As Double
            Dim past As PointDouble, pend As PointDouble
            pPoly1.GetBegEndPoint(past, pend)
            Angle1 = 0 : Angle = 0
            ' The same junction test as UpdateLqPt, applied at cpt, which is now outptcolle(0).
            If ComponentMath.IsSamePoint(outptcolle(0), past) Then
                Angle1 = GetLQAngle(pPoly1, outptcolle(0))
                If Math.Abs(BxAngle - Angle1) < 0.1 Then Continue For
                If TypeOf pPoly1 Is PolyLineBlock Then
                    If IsS Then
                        Angle = ComponentMath.GetTowLinesAngle(pend, outptcolle(1), outptcolle(0))
                    Else
                        Angle = ComponentMath.GetTowLinesAngle(outptcolle(1), pend, outptcolle(0))
                    End If
                Else
                    If IsS Then
                        ' Here arc neighbours keep their own StartAng and EndAng, without the
                        ' 360-minus mirroring used in UpdateLqPt and GetLQAngle.
                        Angle = ComponentMath.GetArcLineAngle(ComponentMath.GetOriginPtByMbr(pPoly1.DblMbr), ComponentMath.GetRadiusByMbr(pPoly1.DblMbr), DirectCast(pPoly1, ArcBlock).StartAng, DirectCast(pPoly1, ArcBlock).EndAng, outptcolle(1), outptcolle(0))
                    Else
                        Angle = ComponentMath.GetLineArcAngle(outptcolle(1), ComponentMath.GetOriginPtByMbr(pPoly1.DblMbr), ComponentMath.GetRadiusByMbr(pPoly1.DblMbr), DirectCast(pPoly1, ArcBlock).StartAng, DirectCast(pPoly1, ArcBlock).EndAng, outptcolle(0))
                    End If
                End If
            ElseIf ComponentMath.IsSamePoint(outptcolle(0), pend) Then
                Angle1 = GetLQAngle(pPoly1, outptcolle(0))
                If Math.Abs(BxAngle - Angle1) < 0.1 Then Continue For
                If TypeOf pPoly1 Is PolyLineBlock Then
                    If IsS Then
                        Angle = ComponentMath.GetTowLinesAngle(past, outptcolle(1), outptcolle(0))
                    Else
                        Angle = ComponentMath.GetTowLinesAngle(outptcolle(1), past, outptcolle(0))
                    End If
                Else
                    If IsS Then
                        Angle = ComponentMath.GetArcLineAngle(ComponentMath.GetOriginPtByMbr(pPoly1.DblMbr), ComponentMath.GetRadiusByMbr(pPoly1.DblMbr), DirectCast(pPoly1, ArcBlock).StartAng, DirectCast(pPoly1, ArcBlock).EndAng, outptcolle(1), outptcolle(0))
                    Else
                        Angle = ComponentMath.GetLineArcAngle(outptcolle(1), ComponentMath.GetOriginPtByMbr(pPoly1.DblMbr), ComponentMath.GetRadiusByMbr(pPoly1.DblMbr), DirectCast(pPoly1, ArcBlock).StartAng, DirectCast(pPoly1, ArcBlock).EndAng, outptcolle(0))
                    End If
                End If
            Else
                Continue For
            End If
            If Angle < MinAngle1 Then
                MinAngle1 = Angle : minObjid = crossObjid(i)
            End If
        Next
        ' Distances are measured from the far end of the tangent proxy, not from a point on the
        ' arc.
        Distance1 = ComponentMath.CalcDistance(outptcolle(1), sIntpt) : Distance2 = ComponentMath.CalcDistance(outptcolle(1), souts)
        crosspt = Nothing
        If MinAngle1 > 180 Then
            If Distance1 > Distance2 Then
                crosspt = sIntpt
            Else
                crosspt = souts
            End If
        Else
            If Distance1 < Distance2 Then
                crosspt = sIntpt
            Else
                crosspt = souts
            End If
        End If
        ' Same write rule as UpdateLqPt: rp goes to InnerPs when the chosen point equals
        ' InnerPs(2k), and to OuterPs otherwise.
        If ComponentMath.IsSamePoint(crosspt, InnerPs(k * 2)) Then
            InnerPs(k * 2 + 1) = rp
        Else
            OuterPs(k * 2 + 1) = rp
        End If
    End Sub
    ''' <summary>
    ''' Returns the direction of a neighbour at its end point tPt. For a polyline this is the angle
    ''' from its other vertex to tPt. For an arc it is the tangent slope at tPt, using mirrored
    ''' angles.
    ''' </summary>
    Private Function GetLQAngle(ByVal graphy As GraphicsBlock, ByVal tPt As PointDouble) As Double
        If TypeOf graphy Is PolyLineBlock Then
            Dim pts(1) As PointDouble
            ' Only vertices 0 and 1 are used, so a longer polyline is treated as its first
            ' segment.
            pts = DirectCast(graphy, PolyLineBlock).ps
            If ComponentMath.IsSamePoint(pts(0), tPt) Then
                Return ComponentMath.GetLineAngle(pts(1), tPt)
            Else
                Return ComponentMath.GetLineAngle(pts(0), tPt)
            End If
        Else
            Dim pArc As New ArcBlock
            pArc = DirectCast(graphy, ArcBlock)
            ' The arc's centre and radius are recovered from its bounding rectangle, and the
            ' mid-angle is passed as the side hint.
            Return LayerObjectClass.GetTangentSlope(tPt, ComponentMath.GetOriginPtByMbr(DirectCast(pArc, GraphicsBlock).DblMbr), ComponentMath.GetRadiusByMbr(DirectCast(pArc, GraphicsBlock).DblMbr), 360 - pArc.EndAng, 360 - pArc.StartAng, (pArc.StartAng + pArc.EndAng) / 2)
        End If
    End Function
    ''' <summary>
    ''' Rebuilds CurPsFids with one entry per selected segment whose middle path starts or ends at
    ''' CrossPt. Straight segments are type 1 and arcs are type 2. Each key packs a whole-degree
    ''' angle and the segment index.
    ''' </summary>
    Public Sub FindCrossPtLine(ByVal CrossPt As PointDouble, ByRef CurPsFids As ArrayList)
        Dim Angle%
        ' The list is cleared first, so it holds only this call's entries.
        CurPsFids.Clear()
        Dim CurPsFid As New LineArc
        If SelectFids IsNot Nothing Then
            Dim i As Integer
            For i = 0 To SelectFids.Length - 1
                ' Entries equal to 0 or below -1 are skipped. Positive entries and -1 take part.
                If SelectFids(i) = 0 Or SelectFids(i) < -1 Then Continue For
                ' A straight segment starting at CrossPt is reversed on all three paths, so that
                ' afterwards its end, at index 2i+1, is always the cross point.
                If ComponentMath.IsSamePoint(MediPs(i * 2), CrossPt) Then
                    ComponentMath.SwapValue(MediPs(i * 2), MediPs(i * 2 + 1)) '交换起终点，保证顶中底走向一致，方便对齐
                    ComponentMath.SwapValue(OuterPs(i * 2), OuterPs(i * 2 + 1)) '交换起终点，保证顶中底走向一致，方便对齐
                    ComponentMath.SwapValue(InnerPs(i * 2), InnerPs(i * 2 + 1)) '交换起终点，保证顶中底走向一致，方便对齐
                    ' Angle is an Integer, so the direction is rounded to whole degrees before
                    ' packing.
                    Angle = ComponentMath.GetLineAngle(MediPs(i * 2), MediPs(i * 2 + 1))
                    ' Example: angle 45 and index 3 give 4503. The index sits in the last two
                    ' digits, so it can be read back only while i stays below 100.
                    CurPsFid.Angle = Angle * 100 + i
                    CurPsFid.Type = 1
                    CurPsFids.Add(CurPsFid)
                ElseIf ComponentMath.IsSamePoint(MediPs(i * 2 + 1), CrossPt) Then
                    Angle = ComponentMath.GetLineAngle(MediPs(i * 2), MediPs(i * 2 + 1))
                    CurPsFid.Angle = Angle * 100 + i
                    CurPsFid.Type = 1
                    CurPsFids.Add(CurPsFid)
                End If
            Next
        End If
        If ArcSelectFids IsNot Nothing Then
            ' An empty arc array ends the call. Straight entries already added remain in the list.
            If ArcSelectFids.Length = 0 Then Exit Sub
            Dim outptcolle() As PointDouble, i As Integer
            Dim Sangle As Double, Object2Ang#
            Dim dblCenLineAng As Double
            Dim Object2Pt As PointDouble
            For i = 0 To ArcSelectFids.Length - 1
                If ArcSelectFids(i) = 0 Or ArcSelectFids(i) < -1 Then Continue For
                ' Gives a fresh two-element array for GetArcTowPs to fill on each arc.
                Erase outptcolle : ReDim outptcolle(1)
                Call ComponentMath.GetArcTowPs(MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, outptcolle)
                ' Arcs are not reversed. Either end may match CrossPt, and the angle is computed
                ' at the end that matches.
                If ComponentMath.IsSamePoint(outptcolle(0), CrossPt) Then
                    dblCenLineAng = 0
                    dblCenLineAng = ComponentMath.GetTangentSlope(outptcolle(0), MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle)
                    ' Point at the arc's mean angle. The direction from it to CrossPt and from the
                    ' centre to CrossPt are passed with the tangent to GetOrderEddyAngle.
                    Object2Pt = ComponentMath.GetExtendPt(MidArcs(i).OriginPt, (MidArcs(i).EndAngle + MidArcs(i).StartAngle) / 2, MidArcs(i).Radius)

                    Sangle = 0
                    Sangle = ComponentMath.GetLineAngle(Object2Pt, CrossPt)
                    Object2Ang = 0
                    Object2Ang = ComponentMath.GetLineAngle(MidArcs(i).OriginPt, CrossPt)

                    dblCenLineAng = GetOrderEddyAngle(dblCenLineAng, Object2Ang, Sangle)

                    ' CInt rounds the resulting angle before packing it with the index, as for
                    ' straight segments.
                    CurPsFid.Angle = CInt(dblCenLineAng) * 100 + i
                    CurPsFid.Type = 2
                    CurPsFids.Add(CurPsFid)
                ElseIf ComponentMath.IsSamePoint(outptcolle(1), CrossPt) Then
                    dblCenLineAng = 0
                    dblCenLineAng = ComponentMath.GetTangentSlope(outptcolle(1), MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle)
                    Object2Pt = ComponentMath.GetExtendPt(MidArcs(i).OriginPt, (MidArcs(i).EndAngle + MidArcs(i).StartAngle) / 2, MidArcs(i).Radius)

                    Sangle = 0
                    Sangle = ComponentMath.GetLineAngle(Object2Pt, CrossPt)
                    Object2Ang = 0
                    Object2Ang = ComponentMath.GetLineAngle(MidArcs(i).OriginPt, CrossPt)

                    dblCenLineAng = GetOrderEddyAngle(dblCenLineAng, Object2Ang, Sangle)
                    CurPsFid.Angle = CInt(dblCenLineAng) * 100 + i
                    CurPsFid.Type = 2
                    CurPsFids.Add(CurPsFid)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes closing polylines at the end of a straight segment. The end used is MedPt2 if it
    ''' equals Cpt, otherwise MedPt1. Candidates are polylines in a band around the middle line
    ''' whose vertex touches the inner or outer point at that end. From those touching the inner
    ''' point and those touching the outer point, one object per side is deleted.
    ''' </summary>
    Private Sub DeleteCloseLine(ByVal MedPt1 As PointDouble, ByVal MedPt2 As PointDouble, ByVal IntPt1 As PointDouble, _
                               ByVal IntPt2 As PointDouble, ByVal OutPt1 As PointDouble, ByVal OutPt2 As PointDouble, ByVal Cpt As PointDouble)
        Dim Sint As New PointDouble, souts As New PointDouble
        Dim Idsymbol() As Integer, Odsymbol() As Integer
        Dim dblDistance%
        ' The distance is stored in an Integer, so the band's half-width is rounded to whole
        ' units.
        dblDistance = ComponentMath.GetPtToLine(MedPt1, MedPt2, IntPt1)
        Dim SegMidLine(1) As PointDouble, SegMidLine1(1) As PointDouble
        SegMidLine(0) = MedPt1
        SegMidLine(1) = MedPt2
        SegMidLine1(0) = MedPt1
        SegMidLine1(1) = MedPt2
        ' Shifting copies of the middle line to both sides by that distance gives a band whose
        ' combined bounding box is searched.
        ComponentMath.MoveByCross(SegMidLine(0), SegMidLine(1), dblDistance)
        ComponentMath.MoveByCross(SegMidLine1(0), SegMidLine1(1), -dblDistance)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(SegMidLine, SegMidLine1, mbr)
        Dim Sfid() As Integer
        Erase Sfid : CadObj.GetLayerObj(fno1, mbr.XMax, mbr.YMax, mbr.XMin, mbr.YMin, Sfid, True)
        If (Sfid Is Nothing) Then Return
        If Sfid.Length = 0 Then Return
        Dim endky As New GraphyRec, k%
        Dim AsideFId() As Integer
        Erase AsideFId
        For k = 0 To Sfid.Length - 1
            CadObj.GetObjValue(fno1, Sfid(k), endky)
            ' Only records with type -1 are read as polylines and examined.
            If endky.type = -1 Then
                Dim aBasePoly As New PolyLineBlock
                CadObj.GetObjValue(DirectCast(aBasePoly, GraphicsBlock), fno1, Sfid(k))
                If aBasePoly.ps Is Nothing Then Continue For
                ' The branch depends only on the parameters, so every match in one call is checked
                ' against the same end.
                If ComponentMath.IsSamePoint(MedPt2, Cpt) = True Then
                    ' The GoTo chain accepts a polyline when either of its first two vertices
                    ' equals IntPt2 or OutPt2. Otherwise the polyline is skipped.
                    If Not ComponentMath.IsSamePoint(IntPt2, aBasePoly.ps(0)) Then
                        If ComponentMath.IsSamePoint(IntPt2, aBasePoly.ps(1)) Then GoTo lb
                        If ComponentMath.IsSamePoint(OutPt2, aBasePoly.ps(0)) Then GoTo lb
                        If Not ComponentMath.IsSamePoint(OutPt2, aBasePoly.ps(1)) Then Continue For
                    End If
lb:
                    ' The first match fixes Sint and souts, the inner and outer points used by the
                    ' classification below.
                    If AsideFId Is Nothing Then
                        ReDim AsideFId(0)
                        Sint = IntPt2 : souts = OutPt2
                    Else
                        ReDim Preserve AsideFId(AsideFId.Length)
                    End If
                    AsideFId(AsideFId.Length - 1) = Sfid(k)
                ElseIf ComponentMath.IsSamePoint(MedPt1, Cpt) = True Then
                    If Not ComponentMath.IsSamePoint(IntPt1, aBasePoly.ps(0)) Then
                        If ComponentMath.IsSamePoint(IntPt1, aBasePoly.ps(1)) Then GoTo lb1
                        If ComponentMath.IsSamePoint(OutPt1, aBasePoly.ps(0)) Then GoTo lb1
                        If Not ComponentMath.IsSamePoint(OutPt1, aBasePoly.ps(1)) Then Continue For
                    End If
lb1:
                    If AsideFId Is Nothing Then
                        ReDim AsideFId(0)
                        Sint = IntPt1 : souts = OutPt1
                    Else
                        ReDim Preserve AsideFId(AsideFId.Length)
                    End If
                    AsideFId(AsideFId.Length - 1) = Sfid(k)
                End If
            End If
        Next
        If AsideFId Is Nothing Then Return

        Erase Idsymbol : Erase Odsymbol
        Dim i%
        ' Sorts the matches by which point they touch. A polyline touching both Sint and souts
        ' lands in both lists.
        For i = 0 To AsideFId.Length - 1
            Dim pSModel As New PolyLineBlock
            CadObj.GetObjValue(DirectCast(pSModel, GraphicsBlock), fno1, AsideFId(i))
            If pSModel.ps Is Nothing Then Continue For
            If ComponentMath.IsSamePoint(pSModel.ps(0), Sint) = True Or ComponentMath.IsSamePoint(pSModel.ps(1), Sint) = True Then
                If Idsymbol Is Nothing Then
                    ReDim Idsymbol(0)
                Else
                    ReDim Preserve Idsymbol(Idsymbol.Length)
                End If
                Idsymbol(Idsymbol.Length - 1) = AsideFId(i)
            End If
            If ComponentMath.IsSamePoint(pSModel.ps(0), souts) = True Or ComponentMath.IsSamePoint(pSModel.ps(1), souts) = True Then
                If Odsymbol Is Nothing Then
                    ReDim Odsymbol(0)
                Else
                    ReDim Preserve Odsymbol(Odsymbol.Length)
                End If
                Odsymbol(Odsymbol.Length - 1) = AsideFId(i)
            End If

        Next
        If Idsymbol IsNot Nothing Then
            ' With several inner candidates, only the first that touches both Sint and souts is
            ' deleted. Example: a polyline ending at Sint on the inner path is kept, while one
            ' running from Sint to souts is deleted.
            If Idsymbol.Length > 1 Then
                Dim j%
                For j = 0 To Idsymbol.Length - 1
                    Dim pSModel As New PolyLineBlock
                    CadObj.GetObjValue(DirectCast(pSModel, GraphicsBlock), fno1, Idsymbol(j))
                    If pSModel.ps Is Nothing Then Continue For
                    If ComponentMath.IsSamePoint(pSModel.ps(0), Sint) = True Or ComponentMath.IsSamePoint(pSModel.ps(1), Sint) = True Then
                        If ComponentMath.IsSamePoint(pSModel.ps(0), souts) = True Or ComponentMath.IsSamePoint(pSModel.ps(1), souts) = True Then
                            CadObj.DeleteObject(fno1, Idsymbol(j))
                            Exit For
                        End If
                    End If
                Next
            Else
                ' A single candidate is deleted without checking whether it reaches the other
                ' point.
                CadObj.DeleteObject(fno1, Idsymbol(0))
            End If
        End If
        If Odsymbol IsNot Nothing Then
            ' Outer candidates follow the same rule as the inner ones above.
            If Odsymbol.Length > 1 Then
                Dim j%
                For j = 0 To Odsymbol.Length - 1
                    Dim pSModel As New PolyLineBlock
                    CadObj.GetObjValue(DirectCast(pSModel, GraphicsBlock), fno1, Odsymbol(j))
                    If pSModel.ps Is Nothing Then Continue For
                    If ComponentMath.IsSamePoint(pSModel.ps(0), Sint) = True Or ComponentMath.IsSamePoint(pSModel.ps(1), Sint) = True Then
                        If ComponentMath.IsSamePoint(pSModel.ps(0), souts) = True Or ComponentMath.IsSamePoint(pSModel.ps(1), souts) = True Then
                            CadObj.DeleteObject(fno1, Odsymbol(j))
                            Exit For
                        End If
                    End If
                Next
            Else
                CadObj.DeleteObject(fno1, Odsymbol(0))
            End If
        End If

    End Sub
    ''' <summary>
    ''' Arc overload of DeleteCloseLine. It deletes every polyline that touches the inner or outer
    ''' arc end at the end where the middle arc meets dpt. Deletion happens during the search and
    ''' acts on layer fno + 1.
    ''' </summary>
    Private Sub DeleteCloseLine(ByVal Mids As ArcShape, ByVal Ints As ArcShape, ByVal Outs As ArcShape, ByVal dpt As PointDouble)
        ' Indices 0 and 1 are the middle arc's start and end, 2 and 3 are the inner arc's, and 4
        ' and 5 are the outer arc's.
        Dim SegMidLine(5) As PointDouble
        SegMidLine(0) = ComponentMath.GetExtendPt(Mids.OriginPt, Mids.StartAngle, Mids.Radius)
        SegMidLine(1) = ComponentMath.GetExtendPt(Mids.OriginPt, Mids.EndAngle, Mids.Radius)
        SegMidLine(2) = ComponentMath.GetExtendPt(Ints.OriginPt, Ints.StartAngle, Ints.Radius)
        SegMidLine(3) = ComponentMath.GetExtendPt(Ints.OriginPt, Ints.EndAngle, Ints.Radius)
        SegMidLine(4) = ComponentMath.GetExtendPt(Outs.OriginPt, Outs.StartAngle, Outs.Radius)
        SegMidLine(5) = ComponentMath.GetExtendPt(Outs.OriginPt, Outs.EndAngle, Outs.Radius)
        Dim mbr As New MBRVar
        ' The box covers only these six end points. A straight polyline between an inner end and
        ' an outer end still lies inside it, because a segment between two points in a box stays
        ' in the box.
        LayerObjectClass.GetMbrValue(SegMidLine, mbr)
        Dim Sfid() As Integer
        Erase Sfid : CadObj.GetLayerObj(fno1, mbr.XMax, mbr.YMax, mbr.XMin, mbr.YMin, Sfid, True)
        If (Sfid Is Nothing) Then Return
        If Sfid.Length = 0 Then Return
        Dim endky As New GraphyRec, k%
        For k = 0 To Sfid.Length - 1
            CadObj.GetObjValue(fno1, Sfid(k), endky)
            If endky.type = -1 Then
                Dim aBasePoly As New PolyLineBlock
                CadObj.GetObjValue(DirectCast(aBasePoly, GraphicsBlock), fno1, Sfid(k))
                If aBasePoly.ps Is Nothing Then Continue For
                ' dpt at the middle arc's start checks the start points of the inner and outer
                ' arcs. dpt at its end checks their end points.
                If ComponentMath.IsSamePoint(SegMidLine(0), dpt) = True Then
                    If Not ComponentMath.IsSamePoint(SegMidLine(2), aBasePoly.ps(0)) Then
                        If ComponentMath.IsSamePoint(SegMidLine(2), aBasePoly.ps(1)) Then GoTo lb
                        If ComponentMath.IsSamePoint(SegMidLine(4), aBasePoly.ps(0)) Then GoTo lb
                        If Not ComponentMath.IsSamePoint(SegMidLine(4), aBasePoly.ps(1)) Then Continue For
                    End If
lb:
                    ' There is no choice among candidates here. Each polyline that passes the GoTo
                    ' test is deleted at once.
                    CadObj.DeleteObject(fno + 1, Sfid(k))
                ElseIf ComponentMath.IsSamePoint(SegMidLine(1), dpt) = True Then
                    If Not ComponentMath.IsSamePoint(SegMidLine(3), aBasePoly.ps(0)) Then
                        If ComponentMath.IsSamePoint(SegMidLine(3), aBasePoly.ps(1)) Then GoTo lb1
                        If ComponentMath.IsSamePoint(SegMidLine(5), aBasePoly.ps(0)) Then GoTo lb1
                        If Not ComponentMath.IsSamePoint(SegMidLine(5), aBasePoly.ps(1)) Then Continue For
                    End If
lb1:
                    CadObj.DeleteObject(fno + 1, Sfid(k))
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Same band search and end matching as the straight DeleteCloseLine. It does not sort
    ''' candidates into inner and outer lists but deletes each match immediately from layer fno + 1.
    ''' </summary>
    Private Sub DeleteArcCloseLine(ByVal MedPt1 As PointDouble, ByVal MedPt2 As PointDouble, ByVal IntPt1 As PointDouble, _
                               ByVal IntPt2 As PointDouble, ByVal OutPt1 As PointDouble, ByVal OutPt2 As PointDouble, ByVal Cpt As PointDouble)
        Dim dblDistance%
        dblDistance = ComponentMath.GetPtToLine(MedPt1, MedPt2, IntPt1)
        Dim SegMidLine(1) As PointDouble, SegMidLine1(1) As PointDouble
        SegMidLine(0) = MedPt1
        SegMidLine(1) = MedPt2
        SegMidLine1(0) = MedPt1
        SegMidLine1(1) = MedPt2
        ComponentMath.MoveByCross(SegMidLine(0), SegMidLine(1), dblDistance)
        ComponentMath.MoveByCross(SegMidLine1(0), SegMidLine1(1), -dblDistance)
        Dim mbr As New MBRVar
        LayerObjectClass.GetMbrValue(SegMidLine, SegMidLine1, mbr)
        Dim Sfid() As Integer
        Erase Sfid : CadObj.GetLayerObj(fno1, mbr.XMax, mbr.YMax, mbr.XMin, mbr.YMin, Sfid, True)
        If (Sfid Is Nothing) Then Return
        If Sfid.Length = 0 Then Return

        Dim endky As New GraphyRec, k%
        For k = 0 To Sfid.Length - 1
            CadObj.GetObjValue(fno1, Sfid(k), endky)
            If endky.type = -1 Then
                Dim aBasePoly As New PolyLineBlock
                CadObj.GetObjValue(DirectCast(aBasePoly, GraphicsBlock), fno1, Sfid(k))
                If aBasePoly.ps Is Nothing Then Continue For
                ' Cpt chooses the end: MedPt2 with IntPt2 and OutPt2, otherwise MedPt1 with IntPt1
                ' and OutPt1. If neither equals Cpt, nothing is deleted.
                If ComponentMath.IsSamePoint(MedPt2, Cpt) = True Then
                    If Not ComponentMath.IsSamePoint(IntPt2, aBasePoly.ps(0)) Then
                        If ComponentMath.IsSamePoint(IntPt2, aBasePoly.ps(1)) Then GoTo lb
                        If ComponentMath.IsSamePoint(OutPt2, aBasePoly.ps(0)) Then GoTo lb
                        If Not ComponentMath.IsSamePoint(OutPt2, aBasePoly.ps(1)) Then Continue For
                    End If
lb:
                    CadObj.DeleteObject(fno + 1, Sfid(k))
                ElseIf ComponentMath.IsSamePoint(MedPt1, Cpt) = True Then
                    If Not ComponentMath.IsSamePoint(IntPt1, aBasePoly.ps(0)) Then
                        If ComponentMath.IsSamePoint(IntPt1, aBasePoly.ps(1)) Then GoTo lb1
                        If ComponentMath.IsSamePoint(OutPt1, aBasePoly.ps(0)) Then GoTo lb1
                        If Not ComponentMath.IsSamePoint(OutPt1, aBasePoly.ps(1)) Then Continue For
                    End If
lb1:
                    CadObj.DeleteObject(fno + 1, Sfid(k))
                End If
            End If
        Next

    End Sub
End Class
