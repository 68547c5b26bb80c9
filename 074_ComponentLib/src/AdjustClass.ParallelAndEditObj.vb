' Resolves overlaps between a wall's centre line or arc and a parallel segment or arc, by
' deleting, trimming or splitting the wall identified by fid. Parallel and ArcParallel classify
' the geometric case and then call DeleteObj, one of the EditObj overloads, or EditArcObj. Those
' helpers read the wall's centre (fno) and two side entities (fno1, fno2) that share one fid,
' rebuild or remove them together with the label on fno3, and carry over the height parameters.
' The height parameters are stored in LayParamClass tables: ApendParam creates an item/property
' pair whose item id becomes the record's status, and GetParam reads it back. Every edit depends
' on fid holding consistent centre and side entities on all those layers.
Imports System.Math
Imports CadLib
Imports Func
Partial Public Class AdjustClass
    Inherits BaseComponet

    ''' <summary>
    ''' Compares segment line1 with segment line2, which belongs to wall fid. EditObj only applies
    ''' its changes when the point it is given matches an end of fid's centre line, so line2 is
    ''' expected to be that centre line. Shared-endpoint cases trim or delete; the other cases
    ''' handle collinear or near-parallel overlap.
    ''' </summary>
    Public Sub Parallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByVal fid As Integer)
        Dim angle As Double, angle1 As Double
        ' Segments that are not parallel are left untouched.
        If ComponentMath.IsParallel(line1pt1, line1pt2, line2pt1, line2pt2) = False Then Exit Sub

        '两条线共点，并且平行,竖墙需要删除
        If IsSamePoint(line1pt1, line2pt1) Then
            ' Both angles are measured from the shared point outwards, so equal angles mean the
            ' segments lie on top of each other. If the angles differ, the branch ends without any
            ' change because the Else below is not reached.
            angle = GetLineAngle(line1pt2, line1pt1)
            angle1 = GetLineAngle(line2pt2, line2pt1)
            If ComponentMath.IsSameAngle1(angle, angle1) Then
                ' The rest of each shared-endpoint case compares lengths: if line1 is at least as
                ' long as line2, line2 is fully covered.
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then

                    DeleteObj(fid)
                Else
                    ' line2 is longer, so only the part beyond line1's far end remains. The wall
                    ' becomes line1pt2→line2pt2, with the shared point line1pt1 passed as the end
                    ' to remove.
                    EditObj(fid, line1pt1, line2pt2, line1pt2)

                End If
                ' A handled shared-endpoint case never reaches the distance-based logic.
                Exit Sub
            End If
        ElseIf IsSamePoint(line1pt1, line2pt2) Then
            angle = GetLineAngle(line1pt2, line1pt1)
            angle1 = GetLineAngle(line2pt1, line2pt2)
            If ComponentMath.IsSameAngle1(angle, angle1) Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then

                    DeleteObj(fid)
                Else
                    ' The three other shared-endpoint cases repeat the same pattern with the
                    ' endpoint roles swapped: the shared point, then line2's far end, then line1's
                    ' far end.
                    EditObj(fid, line1pt1, line2pt1, line1pt2)

                End If
                Exit Sub
            End If
        ElseIf IsSamePoint(line1pt2, line2pt1) Then
            angle = GetLineAngle(line1pt1, line1pt2)
            angle1 = GetLineAngle(line2pt2, line2pt1)
            If ComponentMath.IsSameAngle1(angle, angle1) Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt2, line2pt2, line1pt1)
                End If
                Exit Sub
            End If
        ElseIf IsSamePoint(line1pt2, line2pt2) Then
            angle = GetLineAngle(line1pt1, line1pt2)
            angle1 = GetLineAngle(line2pt1, line2pt2)
            If ComponentMath.IsSameAngle1(angle, angle1) Then
                If CalcDistance(line1pt1, line1pt2) >= CalcDistance(line2pt1, line2pt2) Then
                    DeleteObj(fid)
                Else
                    EditObj(fid, line1pt2, line2pt1, line1pt1)
                End If
                Exit Sub
            End If
        Else
            ' None of the endpoints coincide, so the perpendicular distance decides between the
            ' collinear case and the within-half-thickness case.
            Dim dis As Double
            Dim ply As Integer

            Dim type As Integer = 0
            Dim rec As New GraphyRec
            CadObj.GetRecByfid(fno, fid, rec)
            ' A record type of -1 means there is no usable wall, so there is nothing to compare
            ' against.
            If rec.type = -1 Then Exit Sub
            type = rec.type
            ply = GetPlyByType(rec.type)
            ' ply is an Integer, so the half thickness is rounded by Visual Basic's banker's
            ' rounding: 240 gives 120, and 245 gives 122.5, which becomes 122.
            ply = ply / 2
            ' Distance from line1's first point to line2; because the segments are parallel, this
            ' is the gap between them.
            dis = GetPtToLine(line2pt1, line2pt2, line1pt1)

            '两线之间的距离超过本身的1/2的墙宽，则退出
            If (dis > ply And dis >= 0.05) Then
                ' Example: with ply 120, a gap of 150 exits here, and a gap of 100 continues. When
                ' ply is 0, any gap of 0.05 or more exits.
                Exit Sub
            End If

            '3条线同时剪切处理
            If (Abs(dis - 0) < 0.05) Then
                '如果线在另一条线上，则把公用线切掉
                Dim ptr_1_s As PointDouble
                Dim ptr_1_e As PointDouble

                Dim pt As New PointDouble
                Dim pt1 As PointDouble
                Dim pt2 As PointDouble
                Dim pti As PointDouble
                ' Collinear case (gap under 0.05): project both ends of line1 onto line2 to see
                ' how much of line2 they cover.
                pt1 = NormalLineInterSect(line1pt1, line2pt1, line2pt2)
                pt2 = NormalLineInterSect(line1pt2, line2pt1, line2pt2)
                ' IsBreakLine accepts both projections, so line1 sits inside line2. The wall is
                ' split into two pieces, with the covered middle removed.
                If IsBreakLine(line2pt1, line2pt2, pt1) AndAlso IsBreakLine(line2pt1, line2pt2, pt2) Then
                    If CalcDistance(pt1, line2pt1) < CalcDistance(pt2, line2pt1) Then

                        ' Each original end of line2 is paired with the nearer projection. With
                        ' line2 running from 0 to 10 and projections at 3 and 7, the pieces become
                        ' 0→3 and 10→7.
                        EditObj(fid, line2pt1, pt1, line2pt2, pt2)
                    Else

                        EditObj(fid, line2pt1, pt2, line2pt2, pt1)
                    End If
                Else
                    ' Only one end of line1 falls on line2, so this is a partial overlap and pti
                    ' becomes the new end of the wall.
                    If IsBreakLine(line2pt1, line2pt2, pt1) Then
                        pti = pt1

                    ElseIf IsBreakLine(line2pt1, line2pt2, pt2) Then
                        pti = pt2

                    Else
                        ' Neither end of line1 falls on line2. If line2's first point projects
                        ' onto line1, line2 is inside line1 and the whole wall is deleted.
                        pt1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                        If IsBreakLine(line1pt1, line1pt2, pt1) Then

                            DeleteObj(fid)
                            Exit Sub
                        End If

                        ' The collinear segments do not overlap at all.
                        Exit Sub
                    End If
                    ' Find which end of line2 lies under line1. That end (ptr_1_s) is cut back to
                    ' pti, and the opposite end ptr_1_e is kept.
                    pt1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                    If IsBreakLine(line1pt1, line1pt2, pt1) Then
                        ptr_1_s = line2pt1
                        ptr_1_e = line2pt2
                    Else
                        ptr_1_s = line2pt2
                        ptr_1_e = line2pt1
                    End If

                    ' The wall's centre line becomes ptr_1_e→pti, and the side lines and label are
                    ' rebuilt inside EditObj.
                    EditObj(fid, ptr_1_s, ptr_1_e, pti)

                    ''根据另一条线的平行线得到一个点
                    pt = ptr_1_e

                    '另一条线的平行线
                    Dim pt3 As PointDouble = pti
                    ' MoveByCross is called with +ply and then -ply on the two point pairs. The
                    ' extra line added below is built from the points after these calls.
                    MoveByCross(pt, pt3, ply)
                    MoveByCross(ptr_1_e, pti, -ply)
                    ' The reused record is given type -1 and a fresh fid, so the added line is not
                    ' the wall record itself.
                    rec.type = -1
                    rec.fid = ProjFid.NextVal

                    Dim pen As Integer = DBOperationClass.GetLayPenCode(type)
                    ' The extra line goes on layer fno1 with the pen assigned to the original wall
                    ' type.
                    AddLine(fno1, rec, pt3, pti, pen)

                    Exit Sub
                End If
            ElseIf Abs(dis - ply) < ply Then
                ' Offset case: abs(dis - ply) < ply means 0 < dis < 2·ply, and the earlier exit
                ' already limits dis to at most ply.
                Dim ptr_1_s As PointDouble
                Dim ptr_1_e As PointDouble
                Dim pti As PointDouble
                Dim pt1 As PointDouble
                Dim pt2 As PointDouble
                ' Project line2's ends onto line1. Exactly one must land on line1 for a partial
                ' overlap; if both or neither do, nothing happens.
                pt1 = NormalLineInterSect(line2pt1, line1pt1, line1pt2)
                pt2 = NormalLineInterSect(line2pt2, line1pt1, line1pt2)

                If IsBreakLine(line1pt1, line1pt2, pt1) AndAlso IsBreakLine(line1pt1, line1pt2, pt2) Then
                    Exit Sub
                ElseIf IsBreakLine(line1pt1, line1pt2, pt1) Then
                    pti = pt1
                ElseIf IsBreakLine(line1pt1, line1pt2, pt2) Then
                    pti = pt2
                Else
                    Exit Sub
                End If
                ' Whether line1's first point projects onto line2 decides which end of line1
                ' remains paired with pti.
                pt1 = NormalLineInterSect(line1pt1, line2pt1, line2pt2)

                If IsBreakLine(line2pt1, line2pt2, pt1) Then
                    ptr_1_s = pti
                    ptr_1_e = line1pt2
                Else
                    ptr_1_s = pti
                    ptr_1_e = line1pt1
                End If

                ' This case only reports the resulting segment through rPS. No entity is edited
                ' here.
                rPS(0) = ptr_1_s
                rPS(1) = ptr_1_e
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Arc counterpart of Parallel. It compares the given arc with ArcObj, the centre arc of wall
    ''' fid, and trims or deletes fid when the two arcs share an end.
    ''' </summary>
    Public Sub ArcParallel(ByVal Orign As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double, ByVal ArcObj As ArcBlock, ByVal fid As Integer)
        '判断两个弧线是否平行
        Dim pts(1) As PointDouble
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Dim pskta As Double
        Dim peeda As Double
        ' Arcs that IsArcParallel rejects, judged against ArcObj's centre and radius, are left
        ' alone.
        If Not IsArcParallel(Orign, Radius, StartAngle, EndAngle, GetOriginPtByMbr(ArcObj.DblMbr), GetRadiusByMbr(ArcObj.DblMbr)) Then
            Exit Sub
        End If
        ' pts(0) and pts(1) are the end points of the given arc.
        GetArcTowPs(Orign, Radius, StartAngle, EndAngle, pts)
        pt1 = pts(0)
        pt2 = pts(1)

        '获取弧线的起点和终点
        Dim opt As New PointDouble
        Dim ert As New PointDouble
        GetBegEndPt(ArcObj, opt, ert)
        ' ArcObj's angles are mirrored as 360 minus the angle, and start and end swap roles.
        ' Example: StartAng 30 and EndAng 90 give pskta 330 and peeda 270, a span of 60.
        peeda = 360 - ArcObj.EndAng
        pskta = 360 - ArcObj.StartAng
        ' The first end of the given arc meets opt: the arc is deleted when EndAngle reaches or
        ' passes pskta. A 0.5 tolerance treats near-equal angles as covering.
        If IsSamePoint(pt1, opt) Then
            If EndAngle > pskta Then

                DeleteObj(fid)
                Exit Sub
            ElseIf Abs(EndAngle - pskta) < 0.5 Then

                DeleteObj(fid)
                Exit Sub
            End If

            ' Otherwise the wall arc is re-spanned from EndAngle to pskta, with opt passed as the
            ' shared end.
            EditArcObj(fid, opt, EndAngle, pskta)
            Exit Sub

        ElseIf IsSamePoint(pt1, ert) Then
            ' The mixed end pairings (pt1 with ert, or pt2 with opt) are deliberately left
            ' unchanged.
            Exit Sub
        ElseIf IsSamePoint(pt2, opt) Then
            Exit Sub

        ElseIf IsSamePoint(pt2, ert) Then
            ' Spans are compared. Example: a given arc from 200 to 280 (span 80) against pskta -
            ' peeda of 60 deletes the wall. A span of 40 re-spans the wall from peeda to
            ' StartAngle instead.
            If EndAngle - StartAngle > pskta - peeda Then

                DeleteObj(fid)
                Exit Sub
            ElseIf Abs(EndAngle - StartAngle - (pskta - peeda)) < 0.5 Then
                DeleteObj(fid)
            Else
                EditArcObj(fid, ert, peeda, StartAngle)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Removes wall fid from all four layers, after clearing closing lines at both ends of its
    ''' centre line.
    ''' </summary>
    Private Sub DeleteObj(ByVal fid As Integer)
        Dim ply As New PolyLineBlock
        Dim relation As CadLib.CadCore = CadObj

        relation.GetObjValue(ply, fno1, fid)

        Dim ptr_1_s As New PointDouble
        Dim ptr_1_e As New PointDouble
        ' Each layer's first two polyline points are read only when ps exists; otherwise the
        ' default PointDouble stays in place. The same ply object is refilled for each layer.
        If (Not (ply.ps) Is Nothing) Then
            ptr_1_s = ply.ps(0)
            ptr_1_e = ply.ps(1)
        End If
        CadObj.GetObjValue(ply, fno2, fid)
        Dim ptr_2_s As New PointDouble
        Dim ptr_2_e As New PointDouble
        If (Not (ply.ps) Is Nothing) Then
            ptr_2_s = ply.ps(0)
            ptr_2_e = ply.ps(1)
        End If
        CadObj.GetObjValue(ply, fno, fid)
        Dim ptmb_s As New PointDouble
        Dim ptmb_e As New PointDouble
        If (Not (ply.ps) Is Nothing) Then
            ptmb_s = ply.ps(0)
            ptmb_e = ply.ps(1)
        End If

        ' DeleteCloseLine runs once for each end of the centre line, so closing lines at both ends
        ' are handled before the entities disappear.
        DeleteCloseLine(ptmb_s, ptmb_e, ptr_1_s, ptr_1_e, ptr_2_s, ptr_2_e, ptmb_s)

        DeleteCloseLine(ptmb_s, ptmb_e, ptr_1_s, ptr_1_e, ptr_2_s, ptr_2_e, ptmb_e)

        Dim s As CadLib.CadCore = CadObj

        ' The same fid is removed from the centre, both side layers and the label layer.
        s.DeleteObject(fno, fid)
        s.DeleteObject(fno1, fid)
        s.DeleteObject(fno2, fid)
        s.DeleteObject(fno3, fid)


    End Sub

    ''' <summary>
    ''' Splits wall fid into two new walls, Opt1→Npt1 and Opt2→Npt2, each with its own side lines,
    ''' label and parameter record, and then deletes the original.
    ''' </summary>
    Private Sub EditObj(ByVal fid As Integer, ByVal Opt1 As PointDouble, ByVal Npt1 As PointDouble, ByVal Opt2 As PointDouble, ByVal Npt2 As PointDouble)
        Dim ply As New PolyLineBlock
        Dim Entlab As GraphicsBlock
        Dim ptr_1_s As New PointDouble
        Dim ptr_1_e As New PointDouble
        Dim ptr_2_s As New PointDouble
        Dim ptr_2_e As New PointDouble
        Dim ptmb_s As New PointDouble
        Dim ptmb_e As New PointDouble


        CadObj.GetObjValue(ply, fno1, fid)
        ptr_1_s = ply.ps(0)
        ptr_1_e = ply.ps(1)

        CadObj.GetObjValue(ply, fno2, fid)
        ptr_2_s = ply.ps(0)
        ptr_2_e = ply.ps(1)

        CadObj.GetObjValue(ply, fno, fid)
        ptmb_s = ply.ps(0)
        ptmb_e = ply.ps(1)

        ' pen comes from the centre polyline and pen1 from the entity on fno3. Which one the new
        ' label uses depends on the property type below.
        Dim pen As Integer = ply.PenCode
        Dim pen1 As Integer
        Dim lay As New GraphyRec
        Entlab = CadObj.GetObjValue(fno3, fid)

        pen1 = Entlab.PenCode


        CadObj.GetRecByfid(fno, fid, lay)
        Dim dis As Integer
        ' Half thickness is truncated to an Integer in the same way as in Parallel.
        dis = GetPlyByType(lay.type) / 2

        Dim bigpt1 As PointDouble
        Dim bigpt2 As PointDouble
        Dim bigpt11 As PointDouble
        Dim bigpt22 As PointDouble
        Dim smallpt1 As PointDouble
        Dim smallpt2 As PointDouble
        Dim smallpt11 As PointDouble
        Dim smallpt22 As PointDouble

        Dim angle As Double
        Dim pnwj As PointDouble
        Dim anblfd As Double
        ' The offset direction is the angle from the first side line's start to its
        ' normal-intersection point on Opt1–Opt2. The new side ends are Npt1 and Npt2 moved dis
        ' along that angle, and dis along the opposite angle (+180) for the other side.
        If IsSamePoint(ptmb_s, Opt1) Then
            pnwj = NormalLineInterSect(ptr_1_s, Opt1, Opt2)
            angle = GetLineAngle(ptr_1_s, pnwj)
            bigpt1 = ptr_1_s
            bigpt2 = GetExtendPt(Npt1, angle, dis)
            bigpt11 = ptr_1_e
            bigpt22 = GetExtendPt(Npt2, angle, dis)

            smallpt1 = ptr_2_s
            smallpt2 = GetExtendPt(Npt1, angle + 180, dis)
            smallpt11 = ptr_2_e
            smallpt22 = GetExtendPt(Npt2, angle + 180, dis)
        ElseIf IsSamePoint(ptmb_s, Opt2) Then
            pnwj = NormalLineInterSect(ptr_1_s, Opt1, Opt2)
            anblfd = GetLineAngle(ptr_1_s, pnwj)
            bigpt1 = ptr_1_e
            bigpt2 = GetExtendPt(Npt2, anblfd, dis)
            bigpt11 = ptr_1_s
            bigpt22 = GetExtendPt(Npt1, anblfd, dis)


            smallpt1 = ptr_2_e
            smallpt2 = GetExtendPt(Npt2, anblfd + 180, dis)
            smallpt11 = ptr_2_s
            smallpt22 = GetExtendPt(Npt1, anblfd + 180, dis)

        Else
            ' If Opt1 and Opt2 both fail to match the centre line's start, nothing is created or
            ' deleted.
            Exit Sub
        End If


        Dim fag As Integer = 0


        Dim fidtem As Integer
        ' The property type selects how heights are carried over: 0 is a default record, 1 copies
        ' single heights, and 2 interpolates heights per endpoint. Any other value aborts.
        fidtem = LayParamClass.GetProperType(CadObj, fno, fid)
        If fidtem = 0 Then


            ' Each piece gets its own parameter item, a new fid from ProjFid, and the item id
            ' stored in status.
            fag = ApendParam()
            lay.fid = ProjFid.NextVal
            lay.status = fag
            lay.caption = DBOperationClass.GetNameByType(lay.type)
            Me.AddLine(fno, lay, Opt1, Npt1, pen)
            Me.AddLine(fno + 1, lay, bigpt1, bigpt2, pen)
            Me.AddLine(fno + 2, lay, smallpt1, smallpt2, pen)
            ' For type 0 the label is written to layer fno + 3 with the centre pen.
            Me.AddLineFont(fno + 3, lay, CadObj, Opt1, Npt1, dis * 2, pen)

            fag = ApendParam()

            lay.fid = ProjFid.NextVal

            lay.status = fag

            Me.AddLine(fno, lay, Opt2, Npt2, pen)
            Me.AddLine(fno + 1, lay, bigpt11, bigpt22, pen)
            Me.AddLine(fno + 2, lay, smallpt11, smallpt22, pen)
            Me.AddLineFont(fno + 3, lay, CadObj, Opt2, Npt2, dis * 2, pen)
        ElseIf fidtem = 1 Then
            Dim zcdheight As String = ""
            Dim upheight As String = ""
            Dim downheight As String = ""
            ' The uniform heights are read once from the original record and written into two
            ' separate new items.
            Dim flag As Boolean = GetParam(fno, fid, upheight, downheight, zcdheight)
            If flag = False Then Return

            fag = ApendParam(upheight, downheight, zcdheight)

            lay.fid = ProjFid.NextVal
            lay.status = fag
            lay.caption = DBOperationClass.GetNameByType(lay.type)
            Me.AddLine(fno, lay, Opt1, Npt1, pen)
            Me.AddLine(fno + 1, lay, bigpt1, bigpt2, pen)
            Me.AddLine(fno + 2, lay, smallpt1, smallpt2, pen)
            AddLineFont(fno3, lay, CadObj, Opt1, Npt1, dis * 2, pen1)
            lay.fid = ProjFid.NextVal

            fag = ApendParam(upheight, downheight, zcdheight)
            lay.status = fag
            Me.AddLine(fno, lay, Opt2, Npt2, pen)
            Me.AddLine(fno + 1, lay, bigpt11, bigpt22, pen)
            Me.AddLine(fno + 2, lay, smallpt11, smallpt22, pen)
            AddLineFont(fno3, lay, CadObj, Opt2, Npt2, dis * 2, pen1)
        ElseIf fidtem = 2 Then
            Dim zcdheight As String = ""
            Dim upheight As String = ""
            Dim downheight As String = ""
            Dim upheight1 As String = ""
            ' For type 2, GetParam fills upheight and upheight1 as the heights at Opt1 and Npt1,
            ' interpolated from the original's stored endpoints.
            Dim flag As Boolean = GetParam(fno, fid, Opt1, upheight, Npt1, upheight1, downheight, zcdheight)
            If flag = False Then Return
            fag = ApendParam(upheight, Opt1, upheight1, Npt1, downheight, zcdheight, 0)

            lay.fid = ProjFid.NextVal
            lay.status = fag
            lay.caption = DBOperationClass.GetNameByType(lay.type)
            Me.AddLine(fno, lay, Opt1, Npt1, pen)
            Me.AddLine(fno + 1, lay, bigpt1, bigpt2, pen)
            Me.AddLine(fno + 2, lay, smallpt1, smallpt2, pen)
            Me.AddLineFont(fno3, lay, CadObj, Opt1, Npt1, dis * 2, pen1)

            ' The heights are read again at Opt2 and Npt2 for the second piece, still from the
            ' original fid, which is deleted only afterwards.
            flag = GetParam(fno, fid, Opt2, upheight, Npt2, upheight1, downheight, zcdheight)
            If flag = False Then Return
            fag = ApendParam(upheight, Opt2, upheight1, Npt2, downheight, zcdheight, 0)
            lay.fid = ProjFid.NextVal
            lay.status = fag
            Me.AddLine(fno, lay, Opt2, Npt2, pen)
            Me.AddLine(fno + 1, lay, bigpt11, bigpt22, pen)
            Me.AddLine(fno + 2, lay, smallpt11, smallpt22, pen)
            Me.AddLineFont(fno3, lay, CadObj, Opt2, Npt2, dis * 2, pen1)
        Else
            Exit Sub
        End If
        ' The original wall is removed only after both pieces have been added.
        CadObj.DeleteObject(fno, fid)
        CadObj.DeleteObject(fno1, fid)
        CadObj.DeleteObject(fno2, fid)
        CadObj.DeleteObject(fno3, fid)

    End Sub

    ''' <summary>
    ''' Moves the end of wall fid that touches cpt, so the centre line becomes pt1→pt2. The side
    ''' lines and label are edited in place under the same fid.
    ''' </summary>
    Private Sub EditObj(ByVal fid As Integer, ByVal cpt As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble)
        Dim ply As New PolyLineBlock
        Dim dis As Integer

        CadObj.GetObjValue(ply, fno1, fid)
        ' Any layer missing its polyline or points ends the edit before anything is changed.
        If ply Is Nothing OrElse ply.ps Is Nothing Then
            Return
        End If
        Dim ptr_1_s As PointDouble = ply.ps(0)
        Dim ptr_1_e As PointDouble = ply.ps(1)

        CadObj.GetObjValue(ply, fno2, fid)
        If ply Is Nothing OrElse ply.ps Is Nothing Then
            Return
        End If
        Dim ptr_2_s As PointDouble = ply.ps(0)
        Dim ptr_2_e As PointDouble = ply.ps(1)

        CadObj.GetObjValue(ply, fno, fid)
        If ply Is Nothing OrElse ply.ps Is Nothing Then
            Return
        End If
        Dim ptmb_s As PointDouble = ply.ps(0)
        Dim ptmb_e As PointDouble = ply.ps(1)


        ' Closing lines at cpt are cleared first, because that end of the wall is about to move.
        DeleteCloseLine(ptmb_s, ptmb_e, ptr_1_s, ptr_1_e, ptr_2_s, ptr_2_e, cpt)

        Dim rec As New GraphyRec
        CadObj.GetRecByfid(fno, fid, rec)

        dis = GetPlyByType(rec.type) / 2

        Dim bigpt1 As PointDouble
        Dim bigpt2 As PointDouble
        Dim bigpt11 As PointDouble
        Dim bigpt22 As PointDouble

        Dim ptnew As PointDouble
        Dim angle As Double

        ' Determines which centre end is cpt. The side-line points at the other end are kept as
        ' anchors, and ptnew starts as the centre end that stays.
        If (IsSamePoint(ptmb_s, cpt)) Then
            bigpt1 = ptr_1_e
            bigpt11 = ptr_2_e
            ptnew = ptmb_e
        ElseIf (IsSamePoint(ptmb_e, cpt)) Then
            bigpt1 = ptr_1_s
            bigpt11 = ptr_2_s
            ptnew = ptmb_s
        Else
            Exit Sub
        End If

        ptmb_s = pt1
        ptmb_e = pt2

        ' ptnew becomes whichever new endpoint is not the kept end, so it is the point the side
        ' lines must reach. If neither matches, ptnew keeps the old far end.
        If IsSamePoint(pt1, ptnew) Then
            ptnew = pt2
        ElseIf IsSamePoint(pt2, ptnew) Then
            ptnew = pt1
        End If


        Dim ptm As PointDouble
        ' The perpendicular from the kept side point onto the new centre line gives the offset
        ' angle, and ptnew is moved dis along it and along the opposite direction.
        ptm = NormalLineInterSect(bigpt1, pt1, pt2)
        angle = GetLineAngle(bigpt1, ptm)
        bigpt2 = GetExtendPt(ptnew, angle, dis)
        bigpt22 = GetExtendPt(ptnew, angle + 180, dis)


        Dim fag As Integer = 0

        Dim fidtem As Integer
        fidtem = LayParamClass.GetProperType(CadObj, fno, fid)
        ' The parameter record is rebuilt by property type just as in the split, and type 2
        ' heights are interpolated at the new ends.
        If fidtem = 0 Then

            fag = ApendParam()
        ElseIf fidtem = 1 Then
            Dim zcdheight As String = ""
            Dim upheight As String = ""
            Dim downheight As String = ""
            Dim flag As Boolean = GetParam(fno, fid, upheight, downheight, zcdheight)
            If flag = False Then Return
            fag = ApendParam(upheight, downheight, zcdheight)
        ElseIf fidtem = 2 Then
            Dim zcdheight As String = ""
            Dim upheight As String = ""
            Dim downheight As String = ""
            Dim upheight1 As String = ""
            Dim flag As Boolean = GetParam(fno, fid, ptmb_s, upheight, ptmb_e, upheight1, downheight, zcdheight)
            If flag = False Then Return
            fag = ApendParam(upheight, ptmb_s, upheight1, ptmb_e, downheight, zcdheight, 0)
        Else
            Exit Sub
        End If

        ' The new item id replaces status before the three lines are edited.
        rec.status = fag
        Me.EditLine(fno, rec, CadObj, ptmb_s, ptmb_e)
        Me.EditLine(fno + 1, rec, CadObj, bigpt1, bigpt2)
        Me.EditLine(fno + 2, rec, CadObj, bigpt11, bigpt22)

        Dim txt As New TextObjectBlock

        txt.TextSize = 160
        txt.TextStr = DBOperationClass.GetNameByType(rec.type)
        ' The label is rebuilt with size 160 and the type name, positioned using the full
        ' thickness plus 200.
        CalcLabPos(txt, ptmb_s, ptmb_e, dis * 2 + 200)
        Dim relation As CadLib.CadCore = CadObj
        Dim tmp As GraphicsBlock = txt
        relation.EditObject(fno3, rec.fid, tmp, rec)

    End Sub

    ''' <summary>
    ''' Re-spans wall arc fid to StartAngle..EndAngle after clearing closing lines at cpt. The
    ''' centre, inner and outer arcs keep their centre point and radius offsets.
    ''' </summary>
    Private Sub EditArcObj(ByVal fid As Integer, ByVal cpt As PointDouble, ByVal StartAngle As Double, ByVal EndAngle As Double)
        '获取弧线的起点和终点
        Dim ArcObj As New ArcBlock
        Dim pt1 As New PointDouble
        Dim pt2 As New PointDouble
        Dim pt3 As New PointDouble
        Dim pt4 As New PointDouble

        Dim relation As CadLib.CadCore = CadObj
        relation.GetObjValue(ArcObj, fno1, fid)
        GetBegEndPt(ArcObj, pt1, pt2)

        relation = CadObj
        relation.GetObjValue(ArcObj, fno2, fid)
        GetBegEndPt(ArcObj, pt3, pt4)

        relation = CadObj
        relation.GetObjValue(ArcObj, fno, fid)
        '获取弧线的起点和终点
        Dim opt As New PointDouble
        Dim ert As New PointDouble
        GetBegEndPt(ArcObj, opt, ert)

        ' opt and ert come from the centre arc read last, so ArcObj holds the centre arc from here
        ' on.
        DeleteArcCloseLine(opt, ert, pt1, pt2, pt3, pt4, cpt)
        Dim pskta As Double = 360 - ArcObj.EndAng
        Dim peeda As Double = 360 - ArcObj.StartAng


        Dim typ As Integer = 0

        Dim lay As New GraphyRec
        CadObj.GetRecByfid(fno, fid, lay)
        typ = GetPlyByType(lay.type)

        ' Integer half thickness. The side arcs use radius minus and plus this value.
        typ = typ / 2

        Dim fag As Integer = 0


        Dim fidtem As Integer
        fidtem = LayParamClass.GetProperType(CadObj, fno, fid)
        If fidtem = 0 Then


            fag = ApendParam()

        ElseIf fidtem = 1 Then
            Dim zcdheight As String = ""
            Dim upheight As String = ""
            Dim downheight As String = ""
            Dim flag As Boolean = GetParam(fno, fid, upheight, downheight, zcdheight)
            If flag = False Then Return
            fag = ApendParam(upheight, downheight, zcdheight)

        ElseIf fidtem = 2 Then
            Dim zcdheight As String = ""
            Dim upheight As String = ""
            Dim downheight As String = ""
            Dim upheight1 As String = ""

            Dim pt As PointDouble
            Dim ptwj As PointDouble
            pt = New PointDouble()
            ptwj = New PointDouble()
            ' For type 2, heights are taken at the centre arc's current begin and end points.
            ArcObj.GetBegEndPoint(pt, ptwj)

            Dim flag As Boolean = GetParam(fno, fid, pt, upheight, ptwj, upheight1, downheight, zcdheight)
            If flag = False Then Return
            fag = ApendParam(upheight, pt, upheight1, ptwj, downheight, zcdheight, 0)

        Else
            Exit Sub
        End If

        lay.status = fag

        ' All three arcs share the centre arc's origin. fno1 is drawn at radius - typ and fno2 at
        ' radius + typ.
        Me.EditArc(fno, lay, CadObj, GetOriginPtByMbr(ArcObj.DblMbr), GetRadiusByMbr(ArcObj.DblMbr), StartAngle, EndAngle)
        Me.EditArc(fno1, lay, CadObj, GetOriginPtByMbr(ArcObj.DblMbr), GetRadiusByMbr(ArcObj.DblMbr) - typ, StartAngle, EndAngle)
        Me.EditArc(fno2, lay, CadObj, GetOriginPtByMbr(ArcObj.DblMbr), GetRadiusByMbr(ArcObj.DblMbr) + typ, StartAngle, EndAngle)
        Dim txt As New TextObjectBlock

        txt.TextSize = 160
        txt.TextStr = DBOperationClass.GetNameByType(lay.type)
        ' The arc label is placed using 120 and typ + 200 as its offsets.
        CalcArcLabPos(txt, GetOriginPtByMbr(ArcObj.DblMbr), GetRadiusByMbr(ArcObj.DblMbr), StartAngle, EndAngle, 120, typ + 200)
        relation = CadObj
        Dim tmp As GraphicsBlock = txt
        relation.EditObject(fno3, lay.fid, tmp, lay)

    End Sub

    ''' <summary>
    ''' Creates a default parameter record: the next item and property ids, an item row linking
    ''' them, and a property row flagged 1. The item id is returned for use as a record's status.
    ''' </summary>
    Private Function ApendParam() As Integer
        Dim itemid As Integer = Func.LayParamClass.GetLay_cpt_itemNextId
        Dim propertyId As Integer = Func.LayParamClass.GetLay_cpt_propertyNextId
        Func.LayParamClass.Insertlay_cpt_item(itemid, propertyId, 0, 0, 0)
        Func.LayParamClass.Insertlay_cpt_property(propertyId, 1)
        Return itemid
    End Function

    ''' <summary>
    ''' Reads the heights of wall fid. rec.status is used as the item id, and the property row is
    ''' looked up with the s_itemid it returns. Returns False if either lookup fails.
    ''' </summary>
    Private Function GetParam(ByVal fno As Integer, ByVal fid As Integer, ByRef upheight As String, ByRef downheight As String, ByRef zcdheight As String) As Boolean

        Dim rec As New GraphyRec

        CadObj.GetRecByfid(fno, fid, rec)


        Dim s_itemid As Integer = 0
        Dim propertyId As Integer = 0
        Dim flag As Boolean = Func.LayParamClass.Getlay_cpt_itemIds(rec.status, s_itemid, Nothing, Nothing, propertyId)
        If flag = False Then
            Return False
        End If

        flag = LayParamClass.Getlay_cpt_property(s_itemid, New PointDouble, upheight, New PointDouble, Nothing, downheight, zcdheight, 0)
        If flag = False Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Same lookup as the fno/fid overload, but starting from an item id the caller already holds.
    ''' </summary>
    Private Function GetParam(ByVal id As Integer, ByRef upheight As String, ByRef downheight As String, ByRef zcdheight As String) As Boolean
        Dim s_itemid As Integer = 0
        Dim propertyId As Integer = 0
        Dim flag As Boolean = Func.LayParamClass.Getlay_cpt_itemIds(id, s_itemid, Nothing, Nothing, propertyId)
        If flag = False Then Return False

        flag = LayParamClass.Getlay_cpt_property(s_itemid, New PointDouble, upheight, New PointDouble, Nothing, downheight, zcdheight, 0)
        If flag = False Then Return False
        Return True
    End Function

    Private Function ApendParam(ByVal upheight As String, ByVal downdheight As String, ByVal zcdheight As String) As Integer
        Dim itemid As Integer = Func.LayParamClass.GetLay_cpt_itemNextId
        Dim propertyId As Integer = Func.LayParamClass.GetLay_cpt_propertyNextId
        ' The property row is flagged 0, and upheight is written into both end slots, so both ends
        ' share one height.
        Func.LayParamClass.Insertlay_cpt_item(itemid, propertyId, 0, 0, 0)
        '带状态的高度和狗腿以及直线段
        Func.LayParamClass.Insertlay_cpt_property(propertyId, 0, upheight, upheight, downdheight, zcdheight, 0, 0, 0, 0)
        Return itemid
    End Function

    ''' <summary>
    ''' Gives the heights at pt1 and pt2 on wall fid from the stored per-end heights. The stored
    ''' heights must parse as integers, or CInt throws.
    ''' </summary>
    Private Function GetParam(ByVal fno As Integer, ByVal fid As Integer, ByVal pt1 As PointDouble, ByRef upheight1 As String, ByVal pt2 As PointDouble, ByRef upheight2 As String, ByRef downheight As String, ByRef zcdheight As String) As Boolean

        Dim Entlab As GraphicsBlock = Nothing
        Dim rec As New GraphyRec
        Entlab = (CadObj.GetObjValue(fno, fid, rec))
        Dim s_itemid As Integer = 0
        Dim propertyId As Integer = 0
        Dim flag As Boolean = Func.LayParamClass.Getlay_cpt_itemIds(rec.status, s_itemid, Nothing, Nothing, propertyId)
        If flag = False Then Return False
        Dim pt1_1 As New PointDouble
        Dim pt1_2 As New PointDouble
        Dim upheight11 As String = ""
        Dim upheight12 As String = ""
        flag = LayParamClass.Getlay_cpt_property(s_itemid, pt1_1, upheight11, pt1_2, upheight12, downheight, zcdheight, 0)

        If flag = False Then Return False

        ' If pt1 is a stored end, its height is copied directly and pt2's height is interpolated.
        ' Polylines interpolate by position; arcs also pass the arc centre.
        If (IsSamePoint(pt1, pt1_1) Or IsSamePoint(pt1, pt1_2)) Then
            upheight1 = If(IsSamePoint(pt1, pt1_1), upheight11, upheight12)
            If TypeOf (Entlab) Is PolyLineBlock Then
                upheight2 = CalHeight(pt1_1, CInt(upheight11), pt1_2, CInt(upheight12), pt2)
            Else
                Dim cpt As PointDouble = GetOriginPtByMbr(Entlab.DblMbr)

                Dim pt1_3 As New PointDouble
                Dim pt1_4 As New PointDouble
                Entlab.GetBegEndPoint(pt1_3, pt1_4)
                upheight2 = CalHeight(pt1_3, CInt(upheight11), pt1_4, CInt(upheight12), pt2, cpt)
            End If

        Else

            ' If pt1 is not a stored end, its height is interpolated, and pt2 takes the stored
            ' second-end height without any check.
            If (TypeOf (Entlab) Is PolyLineBlock) Then
                upheight1 = CalHeight(pt1_1, CInt(upheight11), pt1_2, CInt(upheight12), pt1)
            Else
                Dim cpt As PointDouble = GetOriginPtByMbr(Entlab.DblMbr)

                Dim pt1_3 As New PointDouble
                Dim pt1_4 As New PointDouble
                Entlab.GetBegEndPoint(pt1_3, pt1_4)
                upheight1 = CalHeight(pt1_3, CInt(upheight11), pt1_4, CInt(upheight12), pt1, cpt)
            End If
            upheight2 = upheight12
        End If
        Return True
    End Function

End Class
