' Builds and removes short cap segments that close the end of a thick band made of median, inner
' and outer outlines. GetCloseLinePs and GetCloseArcPs compute the two points of a cap across a
' straight band or an arc band. AddLineLinecloseLine draws a type -1 line between the offset ends
' of two lines stored pairwise in MediPs, InnerPs and OuterPs, reordering their end points only
' for that call. The DeleteCloseLine overloads and DeleteArcCloseLine search layer fno1 in a
' bounding box around a band end. They then delete type -1 lines touching the inner or outer point
' at whichever end coincides with the given point.
Imports CadLib
Imports Func
Partial Public Class AdjustClass
    Inherits BaseComponet
    ''' <summary>
    ''' Returns in ClosePs a segment through pt that is perpendicular to the median line
    ''' Medpt1–Medpt2 and as long as twice OutPt1's distance from that line, so it spans the band's
    ''' full width centred on pt.
    ''' </summary>
    Private Sub GetCloseLinePs(ByVal Medpt1 As PointDouble, ByVal Medpt2 As PointDouble, ByVal OutPt1 As PointDouble, ByVal pt As PointDouble, ByVal type As Integer, ByRef ClosePs() As PointDouble)
        ' The half width is taken from the outer point, e.g. an outer outline 120 away from the
        ' median gives a cap 240 long.
        Dim radius As Double = ComponentMath.GetPtToLine(Medpt1, Medpt2, OutPt1)
        ' The foot of the perpendicular from OutPt1 gives the direction across the band, from the
        ' outer side toward the median.
        Dim tempPt As PointDouble = ComponentMath.NormalLineInterSect(OutPt1, Medpt1, Medpt2)
        Dim tempAngle As Double = ComponentMath.GetLineAngle(OutPt1, tempPt)
        Dim EnormalPt As PointDouble = ComponentMath.GetExtendPt(pt, tempAngle, radius)
        ' Going the same distance the opposite way puts the two cap points symmetrically on both
        ' sides of pt.
        Dim StartCloseLine As PointDouble = ComponentMath.GetExtendPt(pt, tempAngle + 180, radius)
        ' ClosePs is redimensioned here, so any array the caller passed in is replaced by a new
        ' two-element one.
        ReDim ClosePs(1)
        ClosePs(0) = EnormalPt
        ClosePs(1) = StartCloseLine
    End Sub
    ''' <summary>
    ''' Returns in ClosePs the inner and outer points at one end of an arc band, picking the end
    ''' whose median point matches cpt.
    ''' </summary>
    Private Sub GetCloseArcPs(ByVal Orightpt As PointDouble, ByVal Radius As Double, ByVal StartAng As Double, ByVal EndAng As Double, ByVal cpt As PointDouble, ByVal type As Integer, ByRef ClosePs() As PointDouble)
        Dim OutPs(1) As PointDouble
        ComponentMath.GetArcTowPs(Orightpt, Radius, StartAng, EndAng, OutPs)
        ' Half the thickness for this type, stored as Integer; a thickness of 240 gives 120, and
        ' an odd value such as 245 gives 122.5, which the Integer conversion rounds to the even
        ' 122.
        Dim Ply As Integer = DBOperationClass.GetWallPlyByType(type) / 2
        Dim NomigMbr As MBRVar = New MBRVar
        Dim Dblmbr As MBRDoubleVar = OverlayClass.GetMbrByArc(Orightpt, Radius, StartAng, EndAng)
        LayerObjectClass.SetMbrByDblmbr(Dblmbr, NomigMbr)
        Dim NormalIntPs(1) As PointDouble
        Dim NormalOutPs(1) As PointDouble
        ' Inner and outer arcs share the median arc's centre and angles, e.g. radius 1000 with Ply
        ' 120 gives radii 880 and 1120.
        ComponentMath.GetArcTowPs(Orightpt, Radius - Ply, StartAng, EndAng, NormalIntPs)
        ComponentMath.GetArcTowPs(Orightpt, Radius + Ply, StartAng, EndAng, NormalOutPs)
        ' When cpt is the first point of the median arc, the cap uses the first point of each
        ' offset arc; in every other case it uses the second point, even if cpt matches neither.
        If ComponentMath.IsSamePoint(OutPs(0), cpt) Then
            ReDim ClosePs(1)
            ClosePs(0) = NormalIntPs(0)
            ClosePs(1) = NormalOutPs(0)
        Else
            ReDim ClosePs(1)
            ClosePs(0) = NormalIntPs(1)
            ClosePs(1) = NormalOutPs(1)
        End If

    End Sub
    ''' <summary>
    ''' Draws a closing line between lines k1 and k2 of MediPs, where one end of k1 projects
    ''' perpendicularly onto an end of k2. Each line k occupies slots k*2 and k*2+1 in MediPs,
    ''' InnerPs and OuterPs, which must stay in step.
    ''' </summary>
    Private Function AddLineLinecloseLine(ByVal k1 As Integer, ByVal k2 As Integer, ByVal ply1 As Integer, ByVal ply2 As Integer) As Boolean
        Dim ReVal As Boolean
        Dim istrue As Boolean = False
        Dim istrue2 As Boolean = False
        Dim Pt2 As PointDouble   '记录起线移后的位置
        Dim Pt1 As PointDouble   '记录终线移后的位置
        Dim InterPt1 As PointDouble  '记录线1在线2上的垂点
        Dim InterPt2 As PointDouble  '记录线2的另一垂点
        Pt2 = New PointDouble()
        Pt1 = New PointDouble()
        ' Feet of the perpendiculars from both ends of line k1 onto line k2; the four branches
        ' below depend on which foot lands on which end of k2.
        InterPt1 = ComponentMath.NormalLineInterSect(MediPs(k1 * 2), MediPs(k2 * 2), MediPs(k2 * 2 + 1))
        InterPt2 = ComponentMath.NormalLineInterSect(MediPs(k1 * 2 + 1), MediPs(k2 * 2), MediPs(k2 * 2 + 1))
        ' In the first two branches k1's joining end is its first point, so ang points from its
        ' far end toward it; in the last two the joining end is its second point.
        If ComponentMath.IsSamePoint(InterPt1, MediPs(k2 * 2)) Then '未垂直的在线起点上
            istrue = True
            istrue2 = True
            Dim ang As Double = ComponentMath.GetLineAngle(MediPs(k1 * 2 + 1), MediPs(k1 * 2))
            Dim AddPt1 As PointDouble = ComponentMath.GetExtendPt(MediPs(k1 * 2), ang + 90, ply1)
            Dim PtAng As Double = ComponentMath.GetTowLinesAngle(MediPs(k1 * 2 + 1), AddPt1, MediPs(k1 * 2))
            ' The trial point is offset +90° from ang. If the angle from GetTowLinesAngle is 180
            ' or more, both points are taken on the −90° side instead, so Pt2 and Pt1 always lie
            ' on the same side.
            If PtAng < 180 Then
                Pt2 = AddPt1
                ' k2's joining end is shifted in the same direction as k1's but by ply2, so each
                ' line keeps its own offset.
                Pt1 = ComponentMath.GetExtendPt(MediPs(k2 * 2), ang + 90, ply2)
            Else
                Pt2 = ComponentMath.GetExtendPt(MediPs(k1 * 2), ang - 90, ply1)
                Pt1 = ComponentMath.GetExtendPt(MediPs(k2 * 2), ang - 90, ply2)
            End If
        ElseIf ComponentMath.IsSamePoint(InterPt1, MediPs(k2 * 2 + 1)) Then '未垂直的在线终点上，
            istrue = True
            istrue2 = False
            Dim ang As Double = ComponentMath.GetLineAngle(MediPs(k1 * 2 + 1), MediPs(k1 * 2))
            Dim AddPt1 As PointDouble = ComponentMath.GetExtendPt(MediPs(k1 * 2), ang + 90, ply1)
            Dim PtAng As Double = ComponentMath.GetTowLinesAngle(MediPs(k1 * 2 + 1), AddPt1, MediPs(k1 * 2))
            If PtAng < 180 Then
                '求出增加后的线头点
                Pt2 = AddPt1
                Pt1 = ComponentMath.GetExtendPt(MediPs(k2 * 2 + 1), ang + 90, ply2)
            Else
                Pt2 = ComponentMath.GetExtendPt(MediPs(k1 * 2), ang - 90, ply1)
                Pt1 = ComponentMath.GetExtendPt(MediPs(k2 * 2 + 1), ang - 90, ply2)
            End If
        ElseIf ComponentMath.IsSamePoint(InterPt2, MediPs(k2 * 2)) Then '未垂直的线的另一点在起点上
            istrue = False
            istrue2 = True
            Dim ang As Double = ComponentMath.GetLineAngle(MediPs(k1 * 2), MediPs(k1 * 2 + 1))
            Dim AddPt1 As PointDouble = ComponentMath.GetExtendPt(MediPs(k1 * 2 + 1), ang + 90, ply1)
            Dim PtAng As Double = ComponentMath.GetTowLinesAngle(MediPs(k1 * 2), AddPt1, MediPs(k1 * 2 + 1))
            If PtAng < 180 Then
                '求出增加后的线头点
                Pt2 = AddPt1
                Pt1 = ComponentMath.GetExtendPt(MediPs(k2 * 2), ang + 90, ply2)
            Else
                Pt2 = ComponentMath.GetExtendPt(MediPs(k1 * 2 + 1), ang - 90, ply1)
                Pt1 = ComponentMath.GetExtendPt(MediPs(k2 * 2), ang - 90, ply2)
            End If

        Else '未垂直的线的另一点在终点上
            istrue = False
            istrue2 = False
            Dim ang As Double = ComponentMath.GetLineAngle(MediPs(k1 * 2), MediPs(k1 * 2 + 1))
            Dim AddPt1 As PointDouble = ComponentMath.GetExtendPt(MediPs(k1 * 2 + 1), ang + 90, ply1)
            Dim PtAng As Double = ComponentMath.GetTowLinesAngle(MediPs(k1 * 2), AddPt1, MediPs(k1 * 2 + 1))
            If PtAng < 180 Then
                Pt2 = AddPt1
                Pt1 = ComponentMath.GetExtendPt(MediPs(k2 * 2 + 1), ang + 90, ply2)
            Else
                Pt2 = ComponentMath.GetExtendPt(MediPs(k1 * 2 + 1), ang - 90, ply1)
                Pt1 = ComponentMath.GetExtendPt(MediPs(k2 * 2 + 1), ang - 90, ply2)
            End If

        End If
        ' The swaps move each joining end into slot k*2+1 of all three arrays. UpdateLinePt is
        ' always called with 1 and so acts on the same relative slot for both lines.
        If istrue Then
            SwapValue(MediPs(k1 * 2), MediPs(k1 * 2 + 1))
            SwapValue(InnerPs(k1 * 2), InnerPs(k1 * 2 + 1))
            SwapValue(OuterPs(k1 * 2), OuterPs(k1 * 2 + 1))
        End If
        If istrue2 Then
            SwapValue(MediPs(k2 * 2), MediPs(k2 * 2 + 1))
            SwapValue(InnerPs(k2 * 2), InnerPs(k2 * 2 + 1))
            SwapValue(OuterPs(k2 * 2), OuterPs(k2 * 2 + 1))
        End If
        ' Pt2 belongs to line k1 and Pt1 to line k2, despite the names.
        UpdateLinePt(k1, Pt2, 1)
        UpdateLinePt(k2, Pt1, 1)
        ' Type -1 marks the new segment as a closing line; the delete routines below only consider
        ' objects with this type.
        Dim NewGrap As GraphyRec = New GraphyRec
        NewGrap.type = -1
        NewGrap.fid = ProjFid.NextVal()
        ' The pen code comes from line k1's selected type, so the closing line is drawn in k1's
        ' layer style.
        Dim PenCode As Integer = DBOperationClass.GetLayPenCode(SelectTypes(k1))
        AddLine(fno1, NewGrap, Pt2, Pt1, PenCode)
        ' Repeating the same swaps restores the original end order, so callers that index MediPs,
        ' InnerPs and OuterPs afterwards see the same layout as before.
        If istrue Then
            SwapValue(MediPs(k1 * 2), MediPs(k1 * 2 + 1))
            SwapValue(InnerPs(k1 * 2), InnerPs(k1 * 2 + 1))
            SwapValue(OuterPs(k1 * 2), OuterPs(k1 * 2 + 1))
        End If
        If istrue2 Then
            SwapValue(MediPs(k2 * 2), MediPs(k2 * 2 + 1))
            SwapValue(InnerPs(k2 * 2), InnerPs(k2 * 2 + 1))
            SwapValue(OuterPs(k2 * 2), OuterPs(k2 * 2 + 1))
        End If
        Return ReVal
    End Function
    ''' <summary>
    ''' Removes closing lines at the band end where Cpt equals MedPt1 or MedPt2. A line is deleted
    ''' only if its PenCode is PenCode or PenCode − 1, e.g. 5 or 4 for PenCode 5.
    ''' </summary>
    Private Sub DeleteCloseLine(ByVal MedPt1 As PointDouble, ByVal MedPt2 As PointDouble, ByVal IntPt1 As PointDouble, ByVal IntPt2 As PointDouble, ByVal OutPt1 As PointDouble, ByVal OutPt2 As PointDouble, ByVal Cpt As PointDouble, ByVal PenCode As Integer)

        Dim tempPt1 As PointDouble
        Dim tempPt2 As PointDouble
        Dim fids() As Integer
        Dim fids21() As Integer
        Dim fids22() As Integer
        Dim MBro As New MBRVar
        '取出端点与要比较点的线件，当有回路时，进行判定连接线是不是封闭区域的边线
        LayerObjectClass.GetMbrValue(IntPt1, IntPt2, MBro)
        ' Two boxes are searched on layer fno1, one spanning the inner points and one the outer
        ' points; their results are merged by ComponentMath.Getfids before filtering.
        fids21 = Nothing
        CadObj.GetLayerObj(fno1, MBro.XMax, MBro.YMax, MBro.XMin, MBro.YMin, fids21, True)
        LayerObjectClass.GetMbrValue(OutPt1, OutPt2, MBro)
        fids22 = Nothing
        CadObj.GetLayerObj(fno1, MBro.XMax, MBro.YMax, MBro.XMin, MBro.YMin, fids22, True)
        fids = Nothing
        ComponentMath.Getfids(fids21, fids22, fids)
        If Not fids Is Nothing Then
            If fids.Length = 0 Then Return
            Dim tempGrap As New GraphyRec
            Dim deletefids1() As Integer = Nothing
            For i As Integer = 0 To fids.Length - 1
                CadObj.GetObjValue(fno1, fids(i), tempGrap)
                ' Only type -1 objects are considered, the kind AddLineLinecloseLine creates.
                If tempGrap.type = -1 Then
                    Dim templine As New PolyLineBlock
                    CadObj.GetObjValue(templine, fno1, fids(i))
                    If Not templine.ps Is Nothing Then
                        ' The end is chosen from MedPt2 first; the test does not depend on i, so
                        ' every collected line was matched against the same pair of end points.
                        If ComponentMath.IsSamePoint(MedPt2, Cpt) Then
                            ' The nested tests let a line through if its first or second vertex
                            ' equals the inner or the outer end point; otherwise Continue For
                            ' skips it.
                            If Not ComponentMath.IsSamePoint(IntPt2, templine.ps(0)) Then
                                If Not ComponentMath.IsSamePoint(IntPt2, templine.ps(1)) Then
                                    If Not ComponentMath.IsSamePoint(OutPt2, templine.ps(0)) Then
                                        If Not ComponentMath.IsSamePoint(OutPt2, templine.ps(1)) Then Continue For
                                    End If
                                End If
                            End If
                            ' The end points are recorded only on the first match, which is enough
                            ' because the chosen end is the same for all matches.
                            If deletefids1 Is Nothing Then
                                ReDim deletefids1(0)
                                tempPt1 = IntPt2
                                tempPt2 = OutPt2
                            Else
                                ' ReDim Preserve with the current length as upper bound grows the
                                ' array by one slot, keeping earlier entries.
                                ReDim Preserve deletefids1(deletefids1.Length)
                            End If
                            deletefids1(deletefids1.Length - 1) = fids(i)
                        ElseIf ComponentMath.IsSamePoint(MedPt1, Cpt) Then
                            If Not ComponentMath.IsSamePoint(IntPt1, templine.ps(0)) Then
                                If Not ComponentMath.IsSamePoint(IntPt1, templine.ps(1)) Then
                                    If Not ComponentMath.IsSamePoint(OutPt1, templine.ps(0)) Then
                                        If Not ComponentMath.IsSamePoint(OutPt1, templine.ps(1)) Then Continue For
                                    End If
                                End If
                            End If
                            If deletefids1 Is Nothing Then
                                ReDim deletefids1(0)
                                tempPt1 = IntPt1
                                tempPt2 = OutPt1
                            Else
                                ReDim Preserve deletefids1(deletefids1.Length)
                            End If
                            deletefids1(deletefids1.Length - 1) = fids(i)
                        End If
                    End If
                End If
            Next
            ' Nothing matched at either end, including when Cpt equals neither median point.
            If deletefids1 Is Nothing Then Exit Sub
            fids21 = Nothing
            fids22 = Nothing
            ' Candidates are split by which end point they touch; a line touching both inner and
            ' outer points is listed in both groups.
            For i As Integer = 0 To deletefids1.Length - 1
                Dim templine As New PolyLineBlock
                CadObj.GetObjValue(templine, fno1, deletefids1(i))
                If Not templine.ps Is Nothing Then
                    If ComponentMath.IsSamePoint(templine.ps(0), tempPt1) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt1) Then
                        If fids21 Is Nothing Then
                            ReDim fids21(0)
                        Else
                            ReDim Preserve fids21(fids21.Length)
                        End If
                        fids21(fids21.Length - 1) = deletefids1(i)
                    End If
                    If ComponentMath.IsSamePoint(templine.ps(0), tempPt2) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt2) Then
                        If fids22 Is Nothing Then
                            ReDim fids22(0)
                        Else
                            ReDim Preserve fids22(fids22.Length)
                        End If
                        fids22(fids22.Length - 1) = deletefids1(i)
                    End If
                End If
            Next
            ' With several lines at the inner point, only the first one touching both end points
            ' is considered. A pen mismatch stops the search without deleting anything.
            If Not fids21 Is Nothing Then
                If fids21.Length > 1 Then
                    For j As Integer = 0 To fids21.Length - 1
                        Dim templine As New PolyLineBlock
                        CadObj.GetObjValue(templine, fno1, fids21(j))
                        If Not templine.ps Is Nothing Then
                            If (ComponentMath.IsSamePoint(templine.ps(0), tempPt1) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt1)) AndAlso (ComponentMath.IsSamePoint(templine.ps(0), tempPt2) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt2)) Then
                                If templine.PenCode <> PenCode And templine.PenCode <> PenCode - 1 Then Exit For
                                CadObj.DeleteObject(fno1, fids21(j))
                                Exit For
                            End If
                        End If
                    Next
                Else
                    ' A single line at the inner point is deleted on the pen check alone, without
                    ' testing whether it also reaches the outer point.
                    Dim templine As GraphicsBlock = CadObj.GetObjValue(fno1, fids21(0))
                    If Not templine Is Nothing Then
                        If templine.PenCode = PenCode Or templine.PenCode = PenCode - 1 Then
                            CadObj.DeleteObject(fno1, fids21(0))
                        End If
                    End If
                End If
            End If
            ' The outer group follows the same rules as the inner group above.
            If Not fids22 Is Nothing Then
                If fids22.Length > 1 Then
                    For j As Integer = 0 To fids22.Length - 1
                        Dim templine As New PolyLineBlock
                        CadObj.GetObjValue(templine, fno1, fids22(j))
                        If Not templine.ps Is Nothing Then
                            If (ComponentMath.IsSamePoint(templine.ps(0), tempPt1) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt1)) AndAlso (ComponentMath.IsSamePoint(templine.ps(0), tempPt2) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt2)) Then
                                If templine.PenCode <> PenCode And templine.PenCode <> PenCode - 1 Then Exit For
                                CadObj.DeleteObject(fno1, fids22(j))
                                Exit For
                            End If
                        End If
                    Next
                Else
                    Dim templine As GraphicsBlock = CadObj.GetObjValue(fno1, fids22(0))
                    ' A missing object here ends the sub, which is harmless because this is the
                    ' last step.
                    If templine Is Nothing Then Return
                    If templine.PenCode = PenCode Or templine.PenCode = PenCode - 1 Then
                        CadObj.DeleteObject(fno1, fids22(0))
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same search and grouping as the overload above, but without any pen code check.
    ''' </summary>
    Private Sub DeleteCloseLine(ByVal MedPt1 As PointDouble, ByVal MedPt2 As PointDouble, ByVal IntPt1 As PointDouble, ByVal IntPt2 As PointDouble, ByVal OutPt1 As PointDouble, ByVal OutPt2 As PointDouble, ByVal Cpt As PointDouble)

        Dim tempPt1 As PointDouble
        Dim tempPt2 As PointDouble
        Dim fids() As Integer
        Dim fids21() As Integer
        Dim fids22() As Integer
        Dim MBro As New MBRVar
        '取出端点与要比较点的线件，当有回路时，进行判定连接线是不是封闭区域的边线
        LayerObjectClass.GetMbrValue(IntPt1, IntPt2, MBro)
        fids21 = Nothing
        CadObj.GetLayerObj(fno1, MBro.XMax, MBro.YMax, MBro.XMin, MBro.YMin, fids21, True)
        LayerObjectClass.GetMbrValue(OutPt1, OutPt2, MBro)
        fids22 = Nothing
        CadObj.GetLayerObj(fno1, MBro.XMax, MBro.YMax, MBro.XMin, MBro.YMin, fids22, True)
        fids = Nothing
        ComponentMath.Getfids(fids21, fids22, fids)
        If Not fids Is Nothing Then
            If fids.Length = 0 Then Return
            Dim tempGrap As New GraphyRec
            Dim deletefids1() As Integer = Nothing
            For i As Integer = 0 To fids.Length - 1
                CadObj.GetObjValue(fno1, fids(i), tempGrap)
                If tempGrap.type = -1 Then
                    Dim templine As New PolyLineBlock
                    CadObj.GetObjValue(templine, fno1, fids(i))
                    If Not templine.ps Is Nothing Then
                        If ComponentMath.IsSamePoint(MedPt2, Cpt) Then
                            If Not ComponentMath.IsSamePoint(IntPt2, templine.ps(0)) Then
                                If Not ComponentMath.IsSamePoint(IntPt2, templine.ps(1)) Then
                                    If Not ComponentMath.IsSamePoint(OutPt2, templine.ps(0)) Then
                                        If Not ComponentMath.IsSamePoint(OutPt2, templine.ps(1)) Then Continue For
                                    End If
                                End If
                            End If
                            If deletefids1 Is Nothing Then
                                ReDim deletefids1(0)
                                tempPt1 = IntPt2
                                tempPt2 = OutPt2
                            Else
                                ReDim Preserve deletefids1(deletefids1.Length)
                            End If
                            deletefids1(deletefids1.Length - 1) = fids(i)
                        ElseIf ComponentMath.IsSamePoint(MedPt1, Cpt) Then
                            If Not ComponentMath.IsSamePoint(IntPt1, templine.ps(0)) Then
                                If Not ComponentMath.IsSamePoint(IntPt1, templine.ps(1)) Then
                                    If Not ComponentMath.IsSamePoint(OutPt1, templine.ps(0)) Then
                                        If Not ComponentMath.IsSamePoint(OutPt1, templine.ps(1)) Then Continue For
                                    End If
                                End If
                            End If
                            If deletefids1 Is Nothing Then
                                ReDim deletefids1(0)
                                tempPt1 = IntPt1
                                tempPt2 = OutPt1
                            Else
                                ReDim Preserve deletefids1(deletefids1.Length)
                            End If
                            deletefids1(deletefids1.Length - 1) = fids(i)
                        End If
                    End If
                End If
            Next
            If deletefids1 Is Nothing Then Exit Sub
            fids21 = Nothing
            fids22 = Nothing
            For i As Integer = 0 To deletefids1.Length - 1
                Dim templine As New PolyLineBlock
                CadObj.GetObjValue(templine, fno1, deletefids1(i))
                If Not templine.ps Is Nothing Then
                    If ComponentMath.IsSamePoint(templine.ps(0), tempPt1) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt1) Then
                        If fids21 Is Nothing Then
                            ReDim fids21(0)
                        Else
                            ReDim Preserve fids21(fids21.Length)
                        End If
                        fids21(fids21.Length - 1) = deletefids1(i)
                    End If
                    If ComponentMath.IsSamePoint(templine.ps(0), tempPt2) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt2) Then
                        If fids22 Is Nothing Then
                            ReDim fids22(0)
                        Else
                            ReDim Preserve fids22(fids22.Length)
                        End If
                        fids22(fids22.Length - 1) = deletefids1(i)
                    End If
                End If
            Next
            If Not fids21 Is Nothing Then
                If fids21.Length > 1 Then
                    For j As Integer = 0 To fids21.Length - 1
                        Dim templine As New PolyLineBlock
                        CadObj.GetObjValue(templine, fno1, fids21(j))
                        If Not templine.ps Is Nothing Then
                            If (ComponentMath.IsSamePoint(templine.ps(0), tempPt1) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt1)) AndAlso (ComponentMath.IsSamePoint(templine.ps(0), tempPt2) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt2)) Then
                                CadObj.DeleteObject(fno1, fids21(j))
                                Exit For
                            End If
                        End If
                    Next
                Else
                    ' With one candidate, it is deleted directly, without reading the object or
                    ' checking its pen.
                    CadObj.DeleteObject(fno1, fids21(0))
                End If
            End If
            If Not fids22 Is Nothing Then
                If fids22.Length > 1 Then
                    For j As Integer = 0 To fids22.Length - 1
                        Dim templine As New PolyLineBlock
                        CadObj.GetObjValue(templine, fno1, fids22(j))
                        If Not templine.ps Is Nothing Then
                            If (ComponentMath.IsSamePoint(templine.ps(0), tempPt1) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt1)) AndAlso (ComponentMath.IsSamePoint(templine.ps(0), tempPt2) Or ComponentMath.IsSamePoint(templine.ps(1), tempPt2)) Then
                                CadObj.DeleteObject(fno1, fids22(j))
                                Exit For
                            End If
                        End If
                    Next
                Else
                    CadObj.DeleteObject(fno1, fids22(0))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Arc variant: dpt picks the start or end of the median arc, and closing lines touching the
    ''' inner or outer arc at that same end are deleted.
    ''' </summary>
    Private Sub DeleteCloseLine(ByVal Mids As ArcShape, ByVal Ints As ArcShape, ByVal Outs As ArcShape, ByVal dpt As PointDouble)
        Dim Pts(5) As PointDouble
        ' Pts holds the median, inner and outer arcs' start and end points in pairs: 0–1 median,
        ' 2–3 inner, 4–5 outer.
        Pts(0) = ComponentMath.GetExtendPt(Mids.OriginPt, Mids.StartAngle, Mids.Radius)
        Pts(1) = ComponentMath.GetExtendPt(Mids.OriginPt, Mids.EndAngle, Mids.Radius)
        Pts(2) = ComponentMath.GetExtendPt(Ints.OriginPt, Ints.StartAngle, Ints.Radius)
        Pts(3) = ComponentMath.GetExtendPt(Ints.OriginPt, Ints.EndAngle, Ints.Radius)
        Pts(4) = ComponentMath.GetExtendPt(Outs.OriginPt, Outs.StartAngle, Outs.Radius)
        Pts(5) = ComponentMath.GetExtendPt(Outs.OriginPt, Outs.EndAngle, Outs.Radius)
        Dim MBro As New MBRVar
        '取出端点与要比较点的线件，当有回路时，进行判定连接线是不是封闭区域的边线
        LayerObjectClass.GetMbrValue(Pts, MBro)
        Dim fids As Integer()
        fids = Nothing
        ' One box around all six end points covers both ends of the arc band, and type -1 lines
        ' are then filtered by their end vertices.
        CadObj.GetLayerObj(fno1, MBro.XMax, MBro.YMax, MBro.XMin, MBro.YMin, fids, True)
        If Not fids Is Nothing Then
            If fids.Length = 0 Then Return
            Dim tempGrap As New GraphyRec
            For i As Integer = 0 To fids.Length - 1
                CadObj.GetObjValue(fno1, fids(i), tempGrap)
                If tempGrap.type = -1 Then
                    Dim templine As New PolyLineBlock
                    CadObj.GetObjValue(templine, fno1, fids(i))
                    If Not templine.ps Is Nothing Then
                        ' Start is tested before end. If dpt matches neither median end point,
                        ' nothing is deleted.
                        If ComponentMath.IsSamePoint(Pts(0), dpt) Then
                            If Not ComponentMath.IsSamePoint(Pts(2), templine.ps(0)) Then
                                If Not ComponentMath.IsSamePoint(Pts(2), templine.ps(1)) Then
                                    If Not ComponentMath.IsSamePoint(Pts(4), templine.ps(0)) Then
                                        If Not ComponentMath.IsSamePoint(Pts(4), templine.ps(1)) Then Continue For
                                    End If
                                End If
                            End If
                            ' Unlike the point overloads, each match is deleted at once with no
                            ' grouping or pen check, so every matching line at that end is
                            ' removed.
                            CadObj.DeleteObject(fno + 1, fids(i))
                        ElseIf ComponentMath.IsSamePoint(Pts(1), dpt) Then
                            If Not ComponentMath.IsSamePoint(Pts(3), templine.ps(0)) Then
                                If Not ComponentMath.IsSamePoint(Pts(3), templine.ps(1)) Then
                                    If Not ComponentMath.IsSamePoint(Pts(5), templine.ps(0)) Then
                                        If Not ComponentMath.IsSamePoint(Pts(5), templine.ps(1)) Then Continue For
                                    End If
                                End If
                            End If
                            CadObj.DeleteObject(fno + 1, fids(i))
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes closing lines at the median end equal to Cpt, searching a box that covers the band's
    ''' width on both sides of the median line.
    ''' </summary>
    Private Sub DeleteArcCloseLine(ByVal MedPt1 As PointDouble, ByVal MedPt2 As PointDouble, ByVal IntPt1 As PointDouble, ByVal IntPt2 As PointDouble, ByVal OutPt1 As PointDouble, ByVal OutPt2 As PointDouble, ByVal Cpt As PointDouble)
        Dim MBro As New MBRVar
        ' The band half width is IntPt1's distance from the median line, converted to Integer.
        Dim tempPly As Integer = ComponentMath.GetPtToLine(MedPt1, MedPt2, IntPt1)
        Dim fids() As Integer
        Dim tempGrap As GraphyRec
        Dim IntLine As PointDouble() = {MedPt1, MedPt2}
        ' Both copies start on the median line and are moved by MoveByCross, one by +tempPly and
        ' the other by −tempPly, so the box spans both offset outlines.
        Dim OutLine As PointDouble() = {MedPt1, MedPt2}
        '判断线的宽度
        ComponentMath.MoveByCross(IntLine(0), IntLine(1), tempPly)
        ComponentMath.MoveByCross(OutLine(0), OutLine(1), -tempPly)
        ' The box is built from the four moved points rather than from the given inner and outer
        ' points.
        LayerObjectClass.GetMbrValue(IntLine, OutLine, MBro)
        fids = Nothing
        CadObj.GetLayerObj(fno1, MBro.XMax, MBro.YMax, MBro.XMin, MBro.YMin, fids, True)
        If Not fids Is Nothing Then
            If fids.Length = 0 Then Return
            tempGrap = New GraphyRec  ''定义一个没有名称的图元对象
            For i As Integer = 0 To fids.Length - 1
                CadObj.GetObjValue(fno1, fids(i), tempGrap)  '' 将名为fid的图元取到GraphyRec中
                If tempGrap.type = -1 Then
                    Dim templine As New PolyLineBlock
                    CadObj.GetObjValue(templine, fno1, fids(i))
                    ' The end test and the vertex test match the DeleteCloseLine overloads; every
                    ' match is deleted immediately.
                    If ComponentMath.IsSamePoint(MedPt2, Cpt) Then
                        If Not ComponentMath.IsSamePoint(IntPt2, templine.ps(0)) Then
                            If Not ComponentMath.IsSamePoint(IntPt2, templine.ps(1)) Then
                                If Not ComponentMath.IsSamePoint(OutPt2, templine.ps(0)) Then
                                    If Not ComponentMath.IsSamePoint(OutPt2, templine.ps(1)) Then Continue For
                                End If
                            End If
                        End If
                        CadObj.DeleteObject(fno + 1, fids(i))
                    ElseIf ComponentMath.IsSamePoint(MedPt1, Cpt) Then
                        If Not ComponentMath.IsSamePoint(IntPt1, templine.ps(0)) Then
                            If Not ComponentMath.IsSamePoint(IntPt1, templine.ps(1)) Then
                                If Not ComponentMath.IsSamePoint(OutPt1, templine.ps(0)) Then
                                    If Not ComponentMath.IsSamePoint(OutPt1, templine.ps(1)) Then Continue For
                                End If
                            End If
                        End If
                        CadObj.DeleteObject(fno + 1, fids(i))
                    End If
                End If
            Next
        End If
    End Sub
End Class
