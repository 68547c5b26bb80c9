' Repairs wall-like components after one is deleted. GatherInterLine records the deleted object's
' two end points in CrossPS, takes its bounding box, and deletes it from the fno, fno1, fno2 and
' fno3 layers. It then clears MediPs and MidArcs and reloads every object left on fno inside that
' box. LineDeleteAdjust visits each recorded point: where one object remains it closes the open
' end with a new line on fno1, and where two collinear lines or two concentric arcs of the same
' type meet it folds one into the other. Every other case is sorted by OrderByAngle and handed to
' CrossPtAdjust. Widths come from database parameters through GetPlybyfid and GetPlyByType, and
' are halved to get the offset of each edge.
Imports CadLib
Imports Func


Partial Public Class AdjustClass1 : Inherits BaseComponet


    ''' <summary>
    ''' Layer number whose copy of a selected line feeds the OuterPs update when an end is closed;
    ''' GatherInterLine also deletes the removed object from it.
    ''' </summary>
    Public fno2 As Integer
    ''' <summary>
    ''' Layer number used here only when GatherInterLine deletes the removed object.
    ''' </summary>
    Public fno3 As Integer

#Region "直线删除边升降"
    ''' <summary>
    ''' 直线删除边升降
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub LineDeleteAdjust()
        ''找到直线的交汇点
        Dim j As Integer
        ' FindCrossPtLine fills this with the LineArc entries meeting at CrossPS(i). Type 1 is a
        ' line and Type 2 an arc, and Angle Mod 100 indexes the per-object arrays such as
        ' SelectFids, ArcSelectFids, MidArcs and the MediPs pairs.
        Dim array As New ArrayList
        For i As Integer = 0 To CrossPS.Count - 1
            FindCrossPtLine(CrossPS(i), array)
            ' No object is left at this point, so there is nothing to repair.
            If array.Count < 1 Then
                Continue For
            End If
            ' A single object ends here, so its end is open and gets a closing line across its
            ' width.
            If array.Count = 1 Then
                Dim firstArc As LineArc = array(0)
                If firstArc.Type = 1 Then
                    Dim lineArc2 As LineArc = array(0)
                    ' Line k owns entries 2k and 2k+1 of MediPs, InnerPs and OuterPs, e.g. k = 3
                    ' uses entries 6 and 7.
                    j = lineArc2.Angle Mod 100
                    Dim width As Integer = 0
                    width = GetPlybyfid(fno, SelectFids(j))
                    ' Half the width is each edge's offset from the center line. Assigning the
                    ' Double quotient to an Integer rounds to even, so 25 gives 12 and 27 gives
                    ' 14; a missing record (-1) gives 0.
                    width = width / 2
                    Dim tmpPlyline As New PolyLineBlock
                    Me.CadObj.GetObjValue(CType(tmpPlyline, GraphicsBlock), fno, SelectFids(j))
                    ' All three end pairs restart from the center line's two vertices on fno, so
                    ' changes made at earlier points are replaced before the edges are rebuilt.
                    MediPs(j * 2) = tmpPlyline.ps(0)
                    MediPs(j * 2 + 1) = tmpPlyline.ps(1)
                    InnerPs(j * 2) = tmpPlyline.ps(0)
                    InnerPs(j * 2 + 1) = tmpPlyline.ps(1)
                    OuterPs(j * 2) = tmpPlyline.ps(0)
                    OuterPs(j * 2 + 1) = tmpPlyline.ps(1)
                    ' tmpPlyline is reused and now holds the fno1 copy of the same object, whose
                    ' vertices feed the InnerPs update.
                    Me.CadObj.GetObjValue(CType(tmpPlyline, GraphicsBlock), fno1, SelectFids(j))
                    Dim pt As PointDouble
                    ' The center-line vertex lying on the junction decides the open end. If it is
                    ' the first vertex, the second entry takes the edge's second vertex and pt
                    ' comes from the first entry; otherwise the first entry takes the edge's first
                    ' vertex and pt comes from the second.
                    If ComponentMath.IsSamePoint(MediPs(j * 2), CrossPS(i)) Then
                        ComponentMath.GetLinePoint(InnerPs(j * 2), InnerPs(j * 2 + 1), width, tmpPlyline.ps(0))
                        InnerPs(j * 2 + 1) = tmpPlyline.ps(1)
                        pt = InnerPs(j * 2)
                    Else
                        ComponentMath.GetLinePoint(InnerPs(j * 2), InnerPs(j * 2 + 1), width, tmpPlyline.ps(0))
                        InnerPs(j * 2) = tmpPlyline.ps(0)
                        pt = InnerPs(j * 2 + 1)
                    End If

                    Dim pt2 As PointDouble
                    ' Same step for the fno2 copy, which updates OuterPs and gives pt2, the other
                    ' end of the closing line.
                    Me.CadObj.GetObjValue(CType(tmpPlyline, GraphicsBlock), fno2, SelectFids(j))
                    If ComponentMath.IsSamePoint(MediPs(j * 2), CrossPS(i)) Then
                        ComponentMath.GetLinePoint(OuterPs(j * 2), OuterPs(j * 2 + 1), width, tmpPlyline.ps(0))
                        OuterPs(j * 2 + 1) = tmpPlyline.ps(1)
                        pt2 = OuterPs(j * 2)
                    Else
                        ComponentMath.GetLinePoint(OuterPs(j * 2), OuterPs(j * 2 + 1), width, tmpPlyline.ps(0))
                        OuterPs(j * 2) = tmpPlyline.ps(0)
                        pt2 = OuterPs(j * 2 + 1)
                    End If
                    ' The closing line gets a fresh id from ProjFid and type -1, goes on fno1
                    ' between the two edge ends, and takes the wall color of the original object's
                    ' record type.
                    Dim crossRec As New GraphyRec
                    crossRec.type = -1
                    crossRec.fid = ProjFid.NextVal
                    AddLine(fno1, crossRec, pt, pt2, 0)
                    Dim pRec As New GraphyRec
                    Me.CadObj.GetRecByfid(fno, SelectFids(j), pRec)
                    SetWallColor(pRec.type, crossRec.fid)
                Else
                    Dim lineArc2 As LineArc = array(0)
                    j = lineArc2.Angle Mod 100
                    Dim width As Integer = 0
                    width = GetPlybyfid(fno, ArcSelectFids(j))
                    width = width / 2

                    Dim tmpArc As New ArcBlock

                    Me.CadObj.GetObjValue(CType(tmpArc, GraphicsBlock), fno, ArcSelectFids(j))

                    Dim biasePS(1) As PointDouble
                    ' The arc's end points are derived from its bounding-box center and radius,
                    ' with angles mapped as 360 - EndAng and 360 - StartAng.
                    ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(CType(tmpArc, GraphicsBlock).DblMbr), ComponentMath.GetRadiusByMbr(CType(tmpArc, GraphicsBlock).DblMbr), 360 - tmpArc.EndAng, 360 - tmpArc.StartAng, biasePS)
                    Dim pt As PointDouble
                    Dim pt2 As PointDouble
                    ' If the first computed end point is the junction, the inner and outer arcs
                    ' take the center arc's start angle, and the closing line joins their points
                    ' at that angle; otherwise the end angle is used.
                    If ComponentMath.IsSamePoint(biasePS(0), CrossPS(i)) Then
                        IntArcs(j).StartAngle = MidArcs(j).StartAngle
                        OutArcs(j).StartAngle = MidArcs(j).StartAngle
                        pt = ComponentMath.GetExtendPt(IntArcs(j).OriginPt, IntArcs(j).StartAngle, IntArcs(j).Radius)
                        pt2 = ComponentMath.GetExtendPt(OutArcs(j).OriginPt, OutArcs(j).StartAngle, OutArcs(j).Radius)
                    Else
                        IntArcs(j).EndAngle = MidArcs(j).EndAngle
                        OutArcs(j).EndAngle = MidArcs(j).EndAngle
                        pt = ComponentMath.GetExtendPt(IntArcs(j).OriginPt, IntArcs(j).EndAngle, IntArcs(j).Radius)
                        pt2 = ComponentMath.GetExtendPt(OutArcs(j).OriginPt, OutArcs(j).EndAngle, OutArcs(j).Radius)
                    End If
                    Dim crossRec As New GraphyRec
                    crossRec.type = -1
                    crossRec.fid = ProjFid.NextVal
                    AddLine(fno1, crossRec, pt, pt2, 0)
                    Dim pRec As New GraphyRec
                    Me.CadObj.GetRecByfid(fno, ArcSelectFids(j), pRec)
                    SetWallColor(pRec.type, crossRec.fid)
                End If
                Continue For
            End If
            ' Two objects: only line-line and arc-arc pairs can be merged here. A line meeting an
            ' arc, and any pair that fails the tests below, goes on to the general adjust at the
            ' end of the loop.
            If array.Count = 2 Then
                '''线-线   线-弧  弧-弧连接
                Dim arcFlg As Boolean = False
                Dim tmpArc As LineArc = array(0)
                arcFlg = (tmpArc.Type = 1)
                If arcFlg And (CType(array(1), LineArc)).Type = 1 Then
                    '''线-线
                    Dim flg As Integer = (CType(array(0), LineArc)).Angle Mod 100
                    Dim flg1 As Integer = (CType(array(1), LineArc)).Angle Mod 100
                    ' Merge test: the two directions agree within 0.1, the edge offsets from the
                    ' center lines differ by less than 1, and both objects have the same selected
                    ' type.
                    If Math.Abs(ComponentMath.GetLineAngle(MediPs(flg * 2), MediPs(flg * 2 + 1)) - ComponentMath.GetLineAngle(MediPs(flg1 * 2 + 1), MediPs(flg1 * 2))) < 0.1 Then
                        If Math.Abs(ComponentMath.GetPtToLine(MediPs(flg * 2), MediPs(flg * 2 + 1), InnerPs(flg * 2)) - ComponentMath.GetPtToLine(MediPs(flg1 * 2), MediPs(flg1 * 2 + 1), InnerPs(flg1 * 2))) < 1 Then

                            If SelectTypes(flg1) = SelectTypes(flg) Then
                                ' flg1 is folded into flg and flagged by its sign: a positive id
                                ' is negated, and an already negative one becomes 0.
                                If SelectFids(flg1) < 0 Then
                                    SelectFids(flg1) = 0
                                Else
                                    SelectFids(flg1) = 0 - SelectFids(flg1)
                                End If
                                ' flg's center line now runs up to flg1's first vertex.
                                MediPs(flg * 2 + 1) = MediPs(flg1 * 2)

                                Dim temp(1) As PointDouble
                                ' A point at (0,0) counts as an unset edge end. IsSameSideToLine
                                ' checks whether the known edge points of flg and flg1 lie on one
                                ' side of flg's center line. flg's far edge ends are then joined
                                ' to flg1's edge on the matching side, with inner and outer
                                ' swapped when they lie on opposite sides.
                                If OuterPs(flg * 2).X <> 0 Or OuterPs(flg * 2).Y <> 0 Then
                                    temp(0) = OuterPs(flg * 2)
                                    If OuterPs(flg1 * 2).X <> 0 Or OuterPs(flg1 * 2).Y <> 0 Then
                                        temp(1) = OuterPs(flg1 * 2)
                                        If ComponentMath.IsSameSideToLine(MediPs(flg * 2), MediPs(flg * 2 + 1), temp) Then
                                            OuterPs(flg * 2 + 1) = OuterPs(flg1 * 2)
                                            ' flg1 has no inner end to copy, so flg's inner end is
                                            ' left as it was.
                                            If InnerPs(flg1 * 2).X = 0 And InnerPs(flg1 * 2).Y = 0 Then Continue For
                                            InnerPs(flg * 2 + 1) = InnerPs(flg1 * 2)

                                        Else
                                            If InnerPs(flg1 * 2).X <> 0 Or InnerPs(flg1 * 2).Y <> 0 Then OuterPs(flg * 2 + 1) = InnerPs(flg1 * 2)
                                            InnerPs(flg * 2 + 1) = OuterPs(flg1 * 2)

                                        End If
                                        Continue For
                                    ElseIf InnerPs(flg1 * 2).X <> 0 Or InnerPs(flg1 * 2).Y <> 0 Then
                                        temp(1) = InnerPs(flg1 * 2)
                                        If ComponentMath.IsSameSideToLine(MediPs(flg * 2), MediPs(flg * 2 + 1), temp) Then
                                            OuterPs(flg * 2 + 1) = InnerPs(flg1 * 2)
                                        Else
                                            InnerPs(flg * 2 + 1) = InnerPs(flg1 * 2)
                                        End If
                                        Continue For
                                    End If
                                Else
                                    If InnerPs(flg * 2).X <> 0 Or InnerPs(flg * 2).Y <> 0 Then
                                        temp(0) = InnerPs(flg * 2)
                                        If OuterPs(flg1 * 2).X <> 0 Or OuterPs(flg1 * 2).Y <> 0 Then
                                            temp(1) = OuterPs(flg1 * 2)
                                            If ComponentMath.IsSameSideToLine(MediPs(flg * 2), MediPs(flg * 2 + 1), temp) Then
                                                InnerPs(flg * 2 + 1) = OuterPs(flg1 * 2)
                                                OuterPs(flg * 2 + 1) = InnerPs(flg1 * 2)
                                            Else
                                                InnerPs(flg * 2 + 1) = InnerPs(flg1 * 2)
                                                OuterPs(flg * 2 + 1) = OuterPs(flg1 * 2)
                                            End If
                                        ElseIf InnerPs(flg1 * 2).X <> 0 Or InnerPs(flg1 * 2).Y <> 0 Then
                                            temp(1) = InnerPs(flg1 * 2)
                                            If ComponentMath.IsSameSideToLine(MediPs(flg * 2), MediPs(flg * 2 + 1), temp) Then
                                                InnerPs(flg * 2 + 1) = InnerPs(flg1 * 2)
                                                OuterPs(flg * 2 + 1) = OuterPs(flg1 * 2)
                                            Else
                                                InnerPs(flg * 2 + 1) = OuterPs(flg1 * 2)
                                                OuterPs(flg * 2 + 1) = InnerPs(flg1 * 2)
                                            End If
                                        Else
                                            ' flg1 has neither a first outer nor a first inner
                                            ' point, so flg takes flg1's whole outer pair and its
                                            ' second inner point.
                                            OuterPs(flg * 2) = OuterPs(flg1 * 2)
                                            OuterPs(flg * 2 + 1) = OuterPs(flg1 * 2 + 1)
                                            If InnerPs(flg1 * 2).X <> 0 Or InnerPs(flg1 * 2).Y <> 0 Then InnerPs(flg * 2) = InnerPs(flg1 * 2)
                                            InnerPs(flg * 2 + 1) = InnerPs(flg1 * 2 + 1)
                                        End If
                                        Continue For
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    Dim arcFlg1 As Boolean = False
                    Dim tmpArc1 As LineArc = array(0)
                    arcFlg1 = (tmpArc1.Type = 2)
                    ' Arc-arc merge: same center, radii within 1 and the same selected type.
                    If arcFlg1 And (CType(array(1), LineArc)).Type = 2 Then
                        '弧-弧连接
                        Dim flg As Integer = (CType(array(0), LineArc)).Angle Mod 100
                        Dim flg1 As Integer = (CType(array(1), LineArc)).Angle Mod 100
                        Dim polyWidth As Integer
                        Dim polyWidth1 As Integer
                        polyWidth = GetPlybyfid(fno, ArcSelectFids(flg))
                        polyWidth1 = GetPlybyfid(fno, ArcSelectFids(flg1))
                        polyWidth = polyWidth / 2
                        polyWidth1 = polyWidth1 / 2
                        Dim arccad As New ArcBlock
                        Dim arccad1 As New ArcBlock
                        GetArcObj(arccad, fno, ArcSelectFids(flg))
                        GetArcObj(arccad1, fno, ArcSelectFids(flg1))
                        Dim pt As PointDouble
                        Dim pt2 As PointDouble
                        pt = ComponentMath.GetOriginPtByMbr(CType(arccad, GraphicsBlock).DblMbr)
                        pt2 = ComponentMath.GetOriginPtByMbr(CType(arccad1, GraphicsBlock).DblMbr)
                        Dim R As Double
                        Dim R1 As Double
                        R = ComponentMath.GetRadiusByMbr(CType(arccad, GraphicsBlock).DblMbr)
                        R1 = ComponentMath.GetRadiusByMbr(CType(arccad1, GraphicsBlock).DblMbr)
                        If ComponentMath.IsSamePoint(pt, pt2) Then
                            If Math.Abs(R - R1) < 1 Then
                                If ArcSelectTypes(flg1) = ArcSelectTypes(flg) Then
                                    ' If flg ends where flg1 starts, flg1's mid, inner and outer
                                    ' arcs are widened to cover both arcs in the flipped angle
                                    ' system; otherwise the reverse order is assumed. Example: flg
                                    ' 30..90 and flg1 90..150 give 270 = 270, so flg1 spans 360 -
                                    ' 150 = 210 to 360 - 30 = 330.
                                    If Math.Abs(360 - arccad.EndAng - (360 - arccad1.StartAng)) < 0.1 Then
                                        ' flg's id is forced negative to mark it as absorbed into
                                        ' flg1.
                                        ArcSelectFids(flg) = -Math.Abs(ArcSelectFids(flg))
                                        MidArcs(flg1).StartAngle = 360 - arccad1.EndAng
                                        MidArcs(flg1).EndAngle = 360 - arccad.StartAng
                                        IntArcs(flg1).StartAngle = 360 - arccad1.EndAng
                                        IntArcs(flg1).EndAngle = 360 - arccad.StartAng
                                        OutArcs(flg1).StartAngle = 360 - arccad1.EndAng
                                        OutArcs(flg1).EndAngle = 360 - arccad.StartAng
                                    Else
                                        ArcSelectFids(flg) = -Math.Abs(ArcSelectFids(flg))
                                        MidArcs(flg1).StartAngle = 360 - arccad.EndAng
                                        MidArcs(flg1).EndAngle = 360 - arccad1.StartAng
                                        IntArcs(flg1).StartAngle = 360 - arccad.EndAng
                                        IntArcs(flg1).EndAngle = 360 - arccad1.StartAng
                                        OutArcs(flg1).StartAngle = 360 - arccad.EndAng
                                        OutArcs(flg1).EndAngle = 360 - arccad1.StartAng
                                    End If
                                    Continue For
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            '排序
            OrderByAngle(array)
            ' This point is reached by junctions of three or more objects, by a line meeting an
            ' arc, and by two-object cases that did not reach Continue For. They are sorted by
            ' angle before CrossPtAdjust rebuilds the corner at this point.
            CrossPtAdjust(array, CrossPS(i))
        Next
    End Sub
    ''' <summary>
    ''' Nothing happens if the object has no end points on fno. The bounding box is taken while the
    ''' object still exists. Copies with the same fid on fno+1 and fno+2 supply extra end points for
    ''' DeleteCloseLine, and only then is the object deleted from all four layers.
    ''' </summary>
    Public Sub GatherInterLine(ByVal fid As Integer)
        Dim ps() As PointDouble = Nothing
        GetCrossPsByDelfid(fid, fno, ps)
        If ps Is Nothing Then Exit Sub
        Me.CrossPS.Add(ps(0))
        Me.CrossPS.Add(ps(1))
        Dim mbr As New MBRVar
        GetMbrByfid(fid, mbr)
        Dim pt, pt2, midPt1, midPt2, inPt1, inPt2 As PointDouble
        pt = ps(0)
        pt2 = ps(1)
        ' ps is cleared before each lookup; end points not found on a layer keep their default
        ' value.
        ps = Nothing
        GetCrossPsByDelfid(fid, fno + 1, ps)
        If Not ps Is Nothing Then
            midPt1 = ps(0)
            midPt2 = ps(1)
        End If
        ps = Nothing
        GetCrossPsByDelfid(fid, fno + 2, ps)
        If Not ps Is Nothing Then
            inPt1 = ps(0)
            inPt2 = ps(1)
        End If
        ' DeleteCloseLine runs once for each end point, before the deletions.
        DeleteCloseLine(pt, pt2, midPt1, midPt2, inPt1, inPt2, pt)
        DeleteCloseLine(pt, pt2, midPt1, midPt2, inPt1, inPt2, pt2)
        Me.CadObj.DeleteObject(fno, fid)
        Me.CadObj.DeleteObject(fno1, fid)
        Me.CadObj.DeleteObject(fno2, fid)
        Me.CadObj.DeleteObject(fno3, fid)
        Dim fids() As Integer = Nothing
        ' The search uses the box from before the deletion, so it returns the objects on fno that
        ' lay in the removed object's area.
        Me.CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        If Not fids Is Nothing Then
            If fids.Length = 0 Then
                Exit Sub
            End If
            ' The cached geometry is cleared and then rebuilt: polylines go through
            ' GetOldLineInfoByfid, and every other object through GetOldArcInfoByfid.
            Me.MediPs = Nothing
            Me.MidArcs = Nothing
            For i As Integer = 0 To fids.Length - 1
                Dim tmp As GraphicsBlock = Me.CadObj.GetObjValue(fno, fids(i))
                If TypeOf tmp Is PolyLineBlock Then
                    GetOldLineInfoByfid(fids(i))
                Else
                    GetOldArcInfoByfid(fids(i))
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' For a polyline, Ps gets its first two vertices. For an arc, it gets the two end points from
    ''' the bounding-box center and radius, with angles mapped as 360 - EndAng and 360 - StartAng.
    ''' Ps is left Nothing when the object is missing, of another kind, or cannot be read.
    ''' </summary>
    Public Sub GetCrossPsByDelfid(ByVal fid As Integer, ByVal RealCNO As Integer, ByRef Ps() As PointDouble)
        Ps = Nothing
        Dim tmp As GraphicsBlock
        tmp = Me.CadObj.GetObjValue(RealCNO, fid)
        If tmp Is Nothing Then Return

        If TypeOf tmp Is PolyLineBlock Then
            Dim ply As New PolyLineBlock
            If Not Me.CadObj.GetObjValue(CType(ply, GraphicsBlock), RealCNO, fid) Then Exit Sub
            ReDim Ps(1)
            Ps(0) = ply.ps(0)
            Ps(1) = ply.ps(1)
        ElseIf TypeOf tmp Is ArcBlock Then
            Dim cad As New ArcBlock
            If Not Me.CadObj.GetObjValue(CType(cad, GraphicsBlock), RealCNO, fid) Then Exit Sub
            ComponentMath.GetArcTowPs(ComponentMath.GetOriginPtByMbr(CType(cad, GraphicsBlock).DblMbr), _
                             ComponentMath.GetRadiusByMbr(CType(cad, GraphicsBlock).DblMbr), _
                             360 - cad.EndAng, _
                             360 - cad.StartAng, _
                             Ps)

        End If


    End Sub
    ''' <summary>
    ''' The box includes the object's width. For a polyline, the first segment is offset by half the
    ''' width to both sides and the box covers the four offset points. For an arc, its stored box is
    ''' used. mbr is left unchanged if the object cannot be read.
    ''' </summary>
    Private Sub GetMbrByfid(ByVal fid As Integer, ByRef mbr As MBRVar)
        Dim tmp As GraphicsBlock
        tmp = Me.CadObj.GetObjValue(fno, fid)
        If TypeOf tmp Is PolyLineBlock Then
            Dim ply As New PolyLineBlock
            If Not Me.CadObj.GetObjValue(CType(ply, GraphicsBlock), fno, fid) Then Exit Sub
            Dim ptIn() As PointDouble = Nothing
            Dim ptOut() As PointDouble = Nothing
            ' The Integer parameter rounds the half width to even, e.g. 250 / 2 = 125 and 25 / 2 =
            ' 12.5 becomes 12.
            GetIntOutLine(ptIn, ptOut, ply.ps(0), ply.ps(1), GetPlybyfid(fno, fid) / 2)
            LayerObjectClass.GetMbrValue(ptIn, ptOut, mbr)
        Else
            Dim cad As New ArcBlock
            If Not Me.CadObj.GetObjValue(CType(cad, GraphicsBlock), fno, fid) Then Exit Sub

            mbr.XMin = CType(cad, GraphicsBlock).DblMbr.XMin
            mbr.YMin = CType(cad, GraphicsBlock).DblMbr.YMin
            mbr.XMax = CType(cad, GraphicsBlock).DblMbr.XMax
            mbr.YMax = CType(cad, GraphicsBlock).DblMbr.YMax
        End If
    End Sub
    ''' <summary>
    ''' In-place exchange sort by ascending Angle: each later entry smaller than slot i is swapped
    ''' into it. Example: 30, 10, 20 becomes 10, 30, 20 after i = 0, then 10, 20, 30 after i = 1.
    ''' The full Angle is compared, not Angle Mod 100.
    ''' </summary>
    Public Sub OrderByAngle(ByRef array As ArrayList)
        If array Is Nothing Then Exit Sub
        If array.Count = 0 Then Exit Sub
        Dim i As Integer
        Dim j As Integer
        Dim temp1 As LineArc
        Dim temp2 As LineArc
        For i = 0 To array.Count - 2
            temp1 = array(i)
            For j = i + 1 To array.Count - 1
                temp2 = array(j)
                If temp2.Angle < temp1.Angle Then
                    temp1 = array(j)
                    array(j) = array(i)
                    array(i) = temp1
                End If
            Next
        Next
    End Sub
#End Region


    ''' <summary>
    ''' Returns 0 for type 0, for the class named 栏杆, or when the query fails or returns no rows.
    ''' Otherwise it returns the first parameter value, except for the class handled below.
    ''' </summary>
    Private Function GetPlyByType(ByVal typeId As Integer) As Integer
        If typeId = 0 Then Return 0
        Dim oldClassName As String = DBOperationClass.GetClassName(typeId)
        If oldClassName = "栏杆" Then
            Return 0
        End If

        Dim SsSet As DataSet = Nothing
        ' The single ? placeholder takes typeId, which is the only parameter added.
        Dim sqlstr As String = "Select a.value from pub_cpt_item_param a, ins_cpt_item b where b.id=? and b.pub_id=a.pid"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(typeId, Nothing, Nothing, Nothing)
        If Not g_db.QueryInterfacePara(sqlstr, SsSet, "构件公共实例图形参数不成功！") Then Return 0
        If SsSet.Tables(0).Rows.Count = 0 Then
            Return 0
        End If
        Dim tempval As Integer = 0

        ' For this class the width is the first value plus twice the second, e.g. 400 + 2 × 100 =
        ' 900; with one row only, the first value.
        If oldClassName = "条形基础(桩承台)" Then
            tempval += CInt(SsSet.Tables(0).Rows(0).Item("value"))
            If SsSet.Tables(0).Rows.Count > 1 Then tempval += CInt(SsSet.Tables(0).Rows(1).Item("value")) * 2
            Return tempval
        Else
            tempval = SsSet.Tables(0).Rows(0).Item("value")
        End If
        Return tempval
    End Function

    ''' <summary>
    ''' Chooses between TanAngle and its opposite, TanAngle + 180, by where MidAngle lies. When
    ''' TanAngle and OriAngle are less than 91 apart, TanAngle is kept only if both are within 90 of
    ''' MidAngle. Otherwise it is kept only if MidAngle lies outside the range between them.
    ''' Example: Tan 200 and Ori 10 give 200 for Mid 250 and 380 for Mid 100, so the result is not
    ''' wrapped into 0–360.
    ''' </summary>
    Private Function GetOrderEddyAngle(ByVal TanAngle As Double, ByVal OriAngle As Double, ByVal MidAngle As Double) As Double
        If Math.Abs(TanAngle - OriAngle) < 91 Then
            If Math.Abs(OriAngle - MidAngle) < 180.0# - 90.0# And Math.Abs(TanAngle - MidAngle) < 180.0# - 90.0# Then
                Return TanAngle
            Else
                Return TanAngle + 180
            End If
        Else
            If TanAngle > OriAngle Then
                If MidAngle > TanAngle Or MidAngle < OriAngle Then
                    Return TanAngle
                Else
                    Return TanAngle + 180
                End If
            Else
                If MidAngle > OriAngle Or MidAngle < TanAngle Then
                    Return TanAngle
                Else
                    Return TanAngle + 180
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Returns the width for the record type of fid on that layer, or -1 when no record is found.
    ''' </summary>
    Private Function GetPlybyfid(ByVal fno As Integer, ByVal fid As Integer) As Integer
        Dim rec As New GraphyRec
        If Me.CadObj.GetRecByfid(fno, fid, rec) Then
            Return GetPlyByType(rec.type)
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Builds two copies of the segment pt1–pt2, shifted by MoveByCross by +Width and -Width, one
    ''' to each side.
    ''' </summary>
    Public Sub GetIntOutLine(ByRef IntLine() As PointDouble, ByRef OutLine() As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal Width As Integer)
        ReDim IntLine(1)
        ReDim OutLine(1)

        IntLine(0) = pt1
        IntLine(1) = pt2
        ComponentMath.MoveByCross(IntLine(0), IntLine(1), Width)
        OutLine(0) = pt1
        OutLine(1) = pt2
        ComponentMath.MoveByCross(OutLine(0), OutLine(1), -Width)
    End Sub
End Class
