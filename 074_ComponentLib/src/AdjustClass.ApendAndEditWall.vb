' Pastes adjusted wall geometry back into the drawing. Each wall is held as four records that
' share one fid: a middle line or arc in fno, two edges in fno1 and fno2, and an
' AddLineFont/AddArcFont record in fno3. ApendWall walks the shared selection arrays, straight
' walls first and then arc walls, and deletes the walls marked for removal after each pass.
' EditLineWall and EditArcWall do the same work for one wall per call, with a collection owned by
' the caller. The first time a fid is seen its existing records are reshaped in place and the fid
' is recorded; any later occurrence of that fid is drawn as a new wall with a fresh fid from
' ProjFid. The private intersection helpers pick one of two line–arc or arc–arc intersection
' points relative to a reference point or direction.
Imports CadLib
Imports Func
Partial Public Class AdjustClass
    Inherits BaseComponet

#Region "墙体粘贴"

    ''' <summary>
    ''' Intersects the line pt1–pt2 with the arc and returns one point or Nothing. With two hits it
    ''' measures from the line end that runs in the direction OutPt→cpt and chooses a hit by bearing
    ''' and distance from that end.
    ''' </summary>
    Private Function GetArcLineIntersectPt(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, _
                                          ByVal Orig As PointDouble, ByVal Radius As Double, _
                                          ByVal sAng As Double, ByVal eAng As Double, _
                                          ByVal OutPt As PointDouble, ByVal cpt As PointDouble) As PointDouble
        Dim pts As PointDouble() = Nothing
        ' ComponentMath fills pts; Nothing or an empty array is treated as no intersection.
        ComponentMath.GetArcLineIntersectPt(pt1, pt2, _
                                          Orig, Radius, _
                                          sAng, eAng, pts)
        If pts Is Nothing OrElse pts.Length = 0 Then
            Return Nothing
        ElseIf pts.Length = 1 Then
            ' A single hit is returned only when IsBreakArc accepts it for this arc's centre,
            ' radius and start and end angle; otherwise the caller gets Nothing.
            If IsBreakArc(Orig, Radius, sAng, eAng, pts(0)) Then
                Return pts(0)
            Else
                Return Nothing
            End If
        Else
            ' The reference direction from OutPt toward cpt is used twice: to pick the measuring
            ' end of the line and to break the tie between hits on opposite sides.
            Dim angle As Double = GetLineAngle(OutPt, cpt)
            Dim pt3 As PointDouble = New PointDouble
            ' pt3 becomes pt1 when pt1→pt2 has the same bearing as OutPt→cpt, otherwise pt2.
            If ComponentMath.IsSameAngle(GetLineAngle(pt1, pt2), angle) Then
                pt3 = pt1
            Else
                pt3 = pt2
            End If

            Dim a1 As Double = GetLineAngle(pt3, pts(0))
            Dim a2 As Double = GetLineAngle(pt3, pts(1))
            ' Bearings within 1 degree, counting the 0/360 wrap, mean both hits lie on the same
            ' side of pt3. For example, 359.5 and 0.2 differ by 359.3, which is within 1 of 360.
            If (Math.Abs(a1 - a2) < 1) Or Math.Abs(Math.Abs(a1 - a2) - 360.0) < 1 Then
                ' Both branches return the hit nearer to pt3; when the distances are equal, pts(1)
                ' is returned.
                If ComponentMath.IsSameAngle(a1, angle) Then
                    Dim ldist As Double = CalcDistance(pt3, pts(0))
                    Dim rdist As Double = CalcDistance(pt3, pts(1))

                    If ldist < rdist Then
                        Return pts(0)
                    Else
                        Return pts(1)
                    End If
                Else
                    Dim ldist As Double = CalcDistance(pt3, pts(0))
                    Dim rdist As Double = CalcDistance(pt3, pts(1))
                    If ldist < rdist Then
                        Return pts(0)
                    Else
                        Return pts(1)
                    End If
                End If
            Else
                ' The hits lie on opposite sides of pt3: take the one whose bearing from pt3
                ' matches the reference direction by IsSameAngle1, otherwise the other one.
                If ComponentMath.IsSameAngle1(a1, angle) Then
                    Return pts(0)
                Else
                    Return pts(1)
                End If

            End If
        End If
    End Function
    ''' <summary>
    ''' Same choice as the overload above, but the line is OutPt–cpt itself. OutPt is the measuring
    ''' point, and the same-side test uses ComponentMath.IsSameAngle instead of the 1-degree
    ''' tolerance.
    ''' </summary>
    Private Function GetArcLineIntersectPt(ByVal OutPt As PointDouble, ByVal cpt As PointDouble, _
                                           ByVal Orig As PointDouble, ByVal Radius As Double, _
                                           ByVal sAng As Double, ByVal eAng As Double) As PointDouble
        Dim pts As PointDouble() = Nothing
        ComponentMath.GetArcLineIntersectPt(OutPt, cpt, _
                                           Orig, Radius, _
                                           sAng, eAng, pts)
        If pts Is Nothing OrElse pts.Length = 0 Then
            Return Nothing
        ElseIf pts.Length = 1 Then
            If IsBreakArc(Orig, Radius, sAng, eAng, pts(0)) Then
                Return pts(0)
            Else
                Return Nothing
            End If
        Else
            Dim angle As Double = GetLineAngle(OutPt, cpt)
            Dim a1 As Double = GetLineAngle(OutPt, pts(0))
            Dim a2 As Double = GetLineAngle(OutPt, pts(1))
            ' Both hits lie on the same side of OutPt: either branch returns the nearer hit, and
            ' ties go to pts(1).
            If ComponentMath.IsSameAngle(a1, a2) Then
                If ComponentMath.IsSameAngle(a1, angle) Then
                    Dim ldist As Double = CalcDistance(OutPt, pts(0))
                    Dim rdist As Double = CalcDistance(OutPt, pts(1))
                    If ldist < rdist Then
                        Return pts(0)
                    Else
                        Return pts(1)
                    End If
                Else
                    Dim ldist As Double = CalcDistance(OutPt, pts(0))
                    Dim rdist As Double = CalcDistance(OutPt, pts(1))
                    If ldist < rdist Then
                        Return pts(0)
                    Else
                        Return pts(1)
                    End If
                End If
            Else
                ' The hits lie on opposite sides of OutPt: the one whose bearing matches OutPt→cpt
                ' by IsSameAngle1 wins.
                If ComponentMath.IsSameAngle1(a1, angle) Then
                    Return pts(0)
                Else
                    Return pts(1)
                End If

            End If
        End If
    End Function
    ''' <summary>
    ''' Intersects two arcs and returns one point or Nothing. GetTowArcIntersectPt receives only
    ''' centres and radii, so only the single-hit case is checked against arc 2's angles via
    ''' IsBreakArc; the two-hit case never tests either angle range.
    ''' </summary>
    Private Function GetArcArcIntersectPt(ByVal Orig1 As PointDouble, ByVal Radius1 As Double, _
                                          ByVal sAng1 As Double, ByVal eAng1 As Double, _
                                          ByVal Orig2 As PointDouble, ByVal Radius2 As Double, _
                                          ByVal sAng2 As Double, ByVal eAng2 As Double, _
                                           ByVal cpt As PointDouble) As PointDouble
        Dim pts As PointDouble() = Nothing
        GetTowArcIntersectPt(Orig1, Radius1, _
                                          Orig2, Radius2, pts)
        If pts Is Nothing OrElse pts.Length = 0 Then
            Return Nothing
        ElseIf pts.Length = 1 Then
            If IsBreakArc(Orig2, Radius2, sAng2, eAng2, pts(0)) Then
                Return pts(0)
            Else
                Return Nothing
            End If

        Else
            ' These are the endpoints of arc 1. pt3 is ept when cpt coincides with spt, and spt in
            ' every other case. It therefore lands on the end of arc 1 away from cpt when cpt is
            ' one of its ends.
            Dim spt As PointDouble = GetExtendPt(Orig1, sAng1, Radius1)
            Dim ept As PointDouble = GetExtendPt(Orig1, eAng1, Radius1)
            Dim pt3 As PointDouble = New PointDouble
            If IsSamePoint(spt, cpt) Then
                pt3 = ept
            Else
                pt3 = spt
            End If
            ' Each hit is scored by GetConnerAngle with pt3 and Orig1. The smaller score wins, and
            ' equal scores return pts(1).
            Dim a1 As Double = GetConnerAngle(pt3, pts(0), Orig1)
            Dim a2 As Double = GetConnerAngle(pt3, pts(1), Orig1)

            If a1 < a2 Then
                Return pts(0)
            Else
                Return pts(1)
            End If
        End If
    End Function

    ''' <summary>
    ''' 粘贴
    ''' </summary>
    Public Sub ApendWall()
        ' ghFidCol is keyed by the fid as a string and holds each existing fid already reshaped in
        ' place during this call. One collection serves the line pass, both delete loops and the
        ' arc pass.
        Dim ghFidCol As New Collection
        Dim j As Integer
        ' One record object is reused for every wall; fid, type, status and caption are
        ' overwritten before each add or edit.
        Dim newRec As New CadLib.GraphyRec

        Dim plynum As Integer = 0
        Dim i As Integer

        Dim j1 As Integer

        Dim value1 As String

        Dim value2 As String

        Dim value3 As String

        Dim pt1 As PointDouble

        Dim pt2 As PointDouble

        Dim caption As String

        Dim caption1 As String

        Dim caption2 As String

        Dim status As Integer

        Dim gBlock As GraphicsBlock

        Dim gBlock1 As GraphicsBlock

        Dim gBlock2 As GraphicsBlock

        Dim PenCode As Integer

        Dim PenCode1 As Integer

        Dim PenCode2 As Integer

        Dim midspt As PointDouble

        Dim midept As PointDouble

        Dim j2 As Integer

        Dim status1 As Integer

        Dim TypeExcute As Integer

        Dim value As String

        Dim value12 As String

        Dim value32 As String

        Dim mpt1 As PointDouble

        Dim mpt2 As PointDouble

        Dim caption3 As String

        Dim gBlock3 As GraphicsBlock

        Dim Pencode3 As Integer

        Dim midspt1 As PointDouble

        Dim midept1 As PointDouble

        ' SelectFids and SelectTypes have one entry per straight wall. MediPs, InnerPs and OuterPs
        ' hold two points per wall. Entry codes: 0 is skipped, -1 is a new wall, a positive value
        ' is an existing fid, and any other negative value marks a wall to delete.
        If Not SelectFids Is Nothing AndAlso SelectFids.Length > 0 Then

            For i = 0 To SelectFids.Length - 1
                ' Wall i uses point indices 2i and 2i+1. For example, wall 3 uses points 6 and 7
                ' of each point array.
                j = i * 2
                If SelectFids(i) <> 0 Then
                    '新建要素
                    If SelectFids(i) = -1 Then

                        ' A new wall gets a default parameter status and a fresh fid. All four
                        ' records are drawn with the type's default pen code.
                        status = LayParamClass.ApendLayParam()
                        newRec.fid = ProjFid.NextVal()
                        newRec.type = SelectTypes(i)
                        newRec.status = status
                        newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                        PenCode = DBOperationClass.GetLayPenCode(newRec.type)

                        AddLine(fno, newRec, MediPs(j), MediPs(j + 1), PenCode)
                        AddLine(fno1, newRec, InnerPs(j), InnerPs(j + 1), PenCode)
                        AddLine(fno2, newRec, OuterPs(j), OuterPs(j + 1), PenCode)
                        plynum = GetPlyByType(newRec.type)
                        ' The fno3 record follows the middle segment and carries the ply count for
                        ' the type.
                        AddLineFont(fno3, newRec, CadObj, MediPs(j), MediPs(j + 1), plynum, PenCode)

                        ''现有要素

                    ElseIf SelectFids(i) > 0 Then


                        ' GetProperType classifies the existing wall. With 0 the wall gets default
                        ' parameters; with 1 or 2 the old wall's parameters are copied into a new
                        ' status. Any other result, or a failed read, skips the entry without
                        ' drawing or recording anything.
                        TypeExcute = LayParamClass.GetProperType(CadObj, fno, SelectFids(i))

                        If TypeExcute = 0 Then
                            status1 = LayParamClass.ApendLayParam()
                        ElseIf TypeExcute = 1 Then
                            value = ""
                            value1 = ""
                            value2 = ""
                            If Not LayParamClass.GetLayParam(CadObj, fno, SelectFids(i), value, value1, _
                                                      value2) Then
                                Continue For
                            End If
                            status1 = LayParamClass.ApendLayParam(value, value1, value2)
                        ElseIf TypeExcute = 2 Then

                            value12 = ""
                            value32 = ""
                            caption = ""
                            caption1 = ""
                            ' For type 2 the middle endpoints go to GetLayParam along with the old
                            ' wall's values, and the same variables are handed on to
                            ' ApendLayParam.
                            mpt1 = MediPs(j)
                            mpt2 = MediPs(j + 1)
                            If Not LayParamClass.GetLayParam(CadObj, fno, SelectFids(i), mpt1, value12, _
                                                     mpt2, value32, caption, caption1) Then
                                Continue For
                            End If
                            status1 = LayParamClass.ApendLayParam(value12, mpt1, value32, _
                                                            mpt2, caption, caption1, 0)
                        Else
                            Continue For
                        End If

                        newRec.status = status1
                        newRec.type = SelectTypes(i)
                        newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                        ' The fid was already reshaped earlier in this call, so this occurrence
                        ' becomes a new wall with a fresh fid. Its fno1 and fno2 edges reuse the
                        ' pen codes of the existing wall's blocks, or the type default when a
                        ' block is missing; the middle line always uses the default.
                        If ghFidCol.Contains(CStr(SelectFids(i))) Then
                            j1 = DBOperationClass.GetLayPenCode(newRec.type)
                            gBlock1 = CadObj.GetObjValue(fno1, SelectFids(i))
                            PenCode = 0
                            If gBlock1 Is Nothing Then
                                PenCode = j1
                            Else
                                PenCode = gBlock1.PenCode
                            End If
                            gBlock2 = CadObj.GetObjValue(fno2, SelectFids(i))
                            PenCode1 = 0
                            If gBlock2 Is Nothing Then
                                PenCode1 = j1
                            Else
                                PenCode1 = gBlock2.PenCode
                            End If
                            newRec.fid = ProjFid.NextVal()

                            AddLine(fno, newRec, MediPs(j), MediPs(j + 1), j1)
                            AddLine(fno1, newRec, InnerPs(j), InnerPs(j + 1), PenCode)
                            AddLine(fno2, newRec, OuterPs(j), OuterPs(j + 1), PenCode1)
                            plynum = GetPlyByType(newRec.type)

                            gBlock = CadObj.GetObjValue(fno3, SelectFids(i))
                            ' The fno3 record is added only when the existing wall has one, and
                            ' then with that block's pen code. Continue For is the last step here,
                            ' so skipping drops only that record.
                            If gBlock Is Nothing Then Continue For
                            AddLineFont(fno3, newRec, CadObj, MediPs(j), MediPs(j + 1), plynum, gBlock.PenCode)
                        Else
                            ' First occurrence: keep the existing fid, record it so later
                            ' duplicates and the delete loop see it, and reshape all four existing
                            ' records to the new points.
                            newRec.fid = SelectFids(i)
                            ghFidCol.Add(SelectFids(i), CStr(SelectFids(i)))
                            EditLine(fno, newRec, CadObj, MediPs(j), MediPs(j + 1))
                            EditLine(fno1, newRec, CadObj, InnerPs(j), InnerPs(j + 1))
                            EditLine(fno2, newRec, CadObj, OuterPs(j), OuterPs(j + 1))
                            plynum = GetPlyByType(newRec.type)

                            EditLineFont(fno3, newRec, CadObj, MediPs(j), _
                                    MediPs(j + 1), plynum)
                        End If

                    End If

                End If
            Next

            ' This loop runs after the whole line pass, so ghFidCol already holds every fid
            ' reshaped above. The test is true only for values below -1. For example, -57 deletes
            ' fid 57 from all four sets, unless 57 was reshaped in this call.
            For i = 0 To SelectFids.Length - 1
                j2 = SelectFids(i)
                If j2 <> -1 AndAlso j2 <> 0 AndAlso j2 <= 0 Then
                    If ghFidCol.Contains(CStr(-SelectFids(i))) Then Continue For
                    CadObj.DeleteObject(fno, -SelectFids(i))
                    CadObj.DeleteObject(fno1, -SelectFids(i))
                    CadObj.DeleteObject(fno2, -SelectFids(i))
                    CadObj.DeleteObject(fno3, -SelectFids(i))
                End If
            Next

        End If

        ' ArcSelectFids and ArcSelectTypes pair by index with MidArcs, IntArcs and OutArcs and use
        ' the same codes as the line pass. ghFidCol still holds the fids from the line pass.
        If Not ArcSelectFids Is Nothing AndAlso ArcSelectFids.Length > 0 Then

            For i = 0 To ArcSelectFids.Length - 1

                If ArcSelectFids(i) <> 0 Then
                    '新建要素
                    If ArcSelectFids(i) = -1 Then

                        status = LayParamClass.ApendLayParam()
                        newRec.status = status
                        newRec.fid = ProjFid.NextVal()
                        newRec.type = ArcSelectTypes(i)
                        newRec.caption = DBOperationClass.GetNameByType(newRec.type)
                        PenCode = DBOperationClass.GetLayPenCode(newRec.type)

                        ' The middle arc is drawn with its angles exactly as given; only the two
                        ' edge arcs are normalized.
                        AddArc(fno, newRec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, _
                                MidArcs(i).StartAngle, MidArcs(i).EndAngle, PenCode)
                        ' Edge arc angles are normalized in place before drawing. When the start
                        ' and end points coincide, the start is set 0.0001 below the end.
                        ' Otherwise an end below the start is raised by 360, so 350→10 becomes
                        ' 350→370. The change is kept in IntArcs(i).
                        midspt = GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).StartAngle, IntArcs(i).Radius)
                        midept = GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).EndAngle, IntArcs(i).Radius)
                        If IsSamePoint(midspt, midept) Then
                            IntArcs(i).StartAngle = IntArcs(i).EndAngle - 0.0001
                        ElseIf IntArcs(i).EndAngle < IntArcs(i).StartAngle Then
                            IntArcs(i).EndAngle += 360.0
                        End If
                        AddArc(fno1, newRec, CadObj, IntArcs(i).OriginPt, IntArcs(i).Radius, _
                                IntArcs(i).StartAngle, IntArcs(i).EndAngle, PenCode)
                        ' The outer edge arc gets the same normalization, written back into
                        ' OutArcs(i).
                        midspt = GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).StartAngle, OutArcs(i).Radius)
                        midept = GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).EndAngle, OutArcs(i).Radius)
                        If IsSamePoint(midspt, midept) Then
                            OutArcs(i).StartAngle = OutArcs(i).EndAngle - 0.0001
                        ElseIf OutArcs(i).EndAngle < OutArcs(i).StartAngle Then
                            OutArcs(i).EndAngle += 360.0
                        End If
                        AddArc(fno2, newRec, CadObj, OutArcs(i).OriginPt, OutArcs(i).Radius, _
                              OutArcs(i).StartAngle, OutArcs(i).EndAngle, PenCode)
                        plynum = GetPlyByType(newRec.type)
                        ' The fno3 record follows the middle arc and carries the type's ply count.
                        AddArcFont(fno3, newRec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, _
                                 MidArcs(i).StartAngle, MidArcs(i).EndAngle, plynum, PenCode)

                        ''现有要素
                    ElseIf ArcSelectFids(i) > 0 Then
                        ' Same classification as the line pass; a failed parameter read or an
                        ' unknown type skips this arc.
                        TypeExcute = LayParamClass.GetProperType(CadObj, fno, ArcSelectFids(i))

                        If TypeExcute = 0 Then
                            status1 = LayParamClass.ApendLayParam()
                        ElseIf TypeExcute = 1 Then
                            value = ""
                            value1 = ""
                            value2 = ""
                            If Not LayParamClass.GetLayParam(CadObj, fno, ArcSelectFids(i), value, value1, _
                                                      value2) Then
                                Continue For
                            End If
                            status1 = LayParamClass.ApendLayParam(value, value1, value2)
                        ElseIf TypeExcute = 2 Then

                            value12 = ""
                            value32 = ""
                            caption = ""
                            caption1 = ""
                            ' For type 2 the middle arc's endpoints are derived from its centre,
                            ' radius and start and end angles, standing in for the line pass's
                            ' middle points.
                            mpt1 = GetExtendPt(MidArcs(i).OriginPt, MidArcs(i).StartAngle, MidArcs(i).Radius)
                            mpt2 = GetExtendPt(MidArcs(i).OriginPt, MidArcs(i).EndAngle, MidArcs(i).Radius)
                            If Not LayParamClass.GetLayParam(CadObj, fno, ArcSelectFids(i), mpt1, value12, _
                                                     mpt2, value32, caption, caption1) Then
                                Continue For
                            End If
                            status1 = LayParamClass.ApendLayParam(value12, mpt1, value32, _
                                                            mpt2, caption, caption1, 0)
                        Else
                            Continue For
                        End If

                        newRec.status = status1

                        newRec.type = ArcSelectTypes(i)

                        newRec.caption = DBOperationClass.GetNameByType(newRec.type)

                        ' This is the type's default pen code. It is used for the middle arc, for
                        ' the fno3 record, and for an edge whose existing block is missing.
                        PenCode2 = DBOperationClass.GetLayPenCode(newRec.type)

                        ' A repeated fid yields a new arc wall with a fresh fid; the edges keep
                        ' the existing wall's pen codes where its blocks exist.
                        If ghFidCol.Contains(CStr(ArcSelectFids(i))) Then
                            gBlock1 = CadObj.GetObjValue(fno1, ArcSelectFids(i))

                            PenCode = 0
                            If gBlock1 Is Nothing Then
                                PenCode = PenCode2
                            Else
                                PenCode = gBlock1.PenCode
                            End If

                            gBlock2 = CadObj.GetObjValue(fno2, ArcSelectFids(i))

                            PenCode1 = 0
                            If gBlock2 Is Nothing Then
                                PenCode1 = PenCode2
                            Else
                                PenCode1 = gBlock2.PenCode

                            End If
                            newRec.fid = ProjFid.NextVal()
                            AddArc(fno, newRec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, _
                                       MidArcs(i).EndAngle, PenCode2)
                            midspt1 = GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).StartAngle, IntArcs(i).Radius)
                            midept1 = GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).EndAngle, IntArcs(i).Radius)
                            If IsSamePoint(midspt1, midept1) Then
                                IntArcs(i).StartAngle = IntArcs(i).EndAngle - 0.0001
                            ElseIf IntArcs(i).EndAngle < IntArcs(i).StartAngle Then
                                IntArcs(i).EndAngle += 360.0
                            End If
                            AddArc(fno1, newRec, CadObj, IntArcs(i).OriginPt, IntArcs(i).Radius, IntArcs(i).StartAngle, _
                                   IntArcs(i).EndAngle, PenCode)
                            midspt1 = GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).StartAngle, OutArcs(i).Radius)
                            midept1 = GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).EndAngle, OutArcs(i).Radius)
                            If IsSamePoint(midspt1, midept1) Then
                                OutArcs(i).StartAngle = OutArcs(i).EndAngle - 0.0001
                            ElseIf OutArcs(i).EndAngle < OutArcs(i).StartAngle Then
                                OutArcs(i).EndAngle += 360.0
                            End If
                            AddArc(fno2, newRec, CadObj, OutArcs(i).OriginPt, OutArcs(i).Radius, OutArcs(i).StartAngle, _
                                    OutArcs(i).EndAngle, PenCode1)
                            plynum = GetPlyByType(newRec.type)

                            ' Unlike the line pass, only the existence of the old fno3 block is
                            ' checked; the new record uses the type default pen code.
                            gBlock3 = CadObj.GetObjValue(fno3, ArcSelectFids(i))
                            If gBlock3 Is Nothing Then Continue For
                            AddArcFont(fno3, newRec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, _
                                       MidArcs(i).EndAngle, plynum, PenCode2)
                        Else
                            ' First occurrence: keep the fid, record it, and reshape the existing
                            ' records. The edge angles are normalized exactly as in the add
                            ' branches.
                            newRec.fid = (ArcSelectFids(i))

                            ghFidCol.Add(ArcSelectFids(i), CStr(ArcSelectFids(i)))
                            EditArc(fno, newRec, CadObj, MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, _
                                    MidArcs(i).EndAngle)
                            mpt1 = GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).StartAngle, IntArcs(i).Radius)
                            mpt2 = GetExtendPt(IntArcs(i).OriginPt, IntArcs(i).EndAngle, IntArcs(i).Radius)
                            If IsSamePoint(mpt1, mpt2) Then
                                IntArcs(i).StartAngle = IntArcs(i).EndAngle - 0.0001
                            ElseIf IntArcs(i).EndAngle < IntArcs(i).StartAngle Then
                                IntArcs(i).EndAngle += 360.0
                            End If

                            EditArc(fno1, newRec, CadObj, IntArcs(i).OriginPt, IntArcs(i).Radius, IntArcs(i).StartAngle, _
                                     IntArcs(i).EndAngle)
                            mpt1 = GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).StartAngle, OutArcs(i).Radius)
                            mpt2 = GetExtendPt(OutArcs(i).OriginPt, OutArcs(i).EndAngle, OutArcs(i).Radius)
                            If IsSamePoint(mpt1, mpt2) Then
                                OutArcs(i).StartAngle = OutArcs(i).EndAngle - 0.0001
                            ElseIf OutArcs(i).EndAngle < OutArcs(i).StartAngle Then
                                OutArcs(i).EndAngle += 360.0
                            End If
                            EditArc(fno2, newRec, CadObj, OutArcs(i).OriginPt, OutArcs(i).Radius, OutArcs(i).StartAngle, _
                                      OutArcs(i).EndAngle)
                            plynum = GetPlyByType(newRec.type)
                            EditArcFont(fno3, newRec, CadObj, _
                            MidArcs(i).OriginPt, MidArcs(i).Radius, MidArcs(i).StartAngle, MidArcs(i).EndAngle, plynum)
                        End If


                    End If
                End If
            Next

            ' Same deletion rule as for lines. ghFidCol now also includes the arc fids reshaped in
            ' place.
            For i = 0 To ArcSelectFids.Length - 1
                j2 = ArcSelectFids(i)
                If j2 <> -1 AndAlso j2 <> 0 AndAlso j2 <= 0 Then
                    If ghFidCol.Contains(CStr(-ArcSelectFids(i))) Then Continue For
                    CadObj.DeleteObject(fno, -ArcSelectFids(i))
                    CadObj.DeleteObject(fno1, -ArcSelectFids(i))
                    CadObj.DeleteObject(fno2, -ArcSelectFids(i))
                    CadObj.DeleteObject(fno3, -ArcSelectFids(i))
                End If
            Next

        End If
        ' The shared record is released once both passes and deletions are done.
        newRec = Nothing
    End Sub
    ''' <summary>
    ''' 粘贴圆弧要素
    ''' </summary>
    Private Sub EditArcWall(ByVal fid As Integer, ByVal type As Integer, ByRef fidsCol As Collection, ByVal MidArc As ArcShape, ByVal IntArc As ArcShape, ByVal outArc As ArcShape)

        ' Pastes one arc wall. fidsCol belongs to the caller and must be passed to every call in a
        ' batch, because it is how a repeated fid is detected: the first call for a fid reshapes
        ' and records it, and later calls draw a new wall.
        Dim status As Integer
        ' status is GetProperType's classification and status1 is the new parameter status. A
        ' failed read or an unknown type exits before anything is drawn or the fid is recorded.
        status = LayParamClass.GetProperType(CadObj, fno, fid)
        Dim status1 As Integer = 0
        If status = 0 Then
            status1 = LayParamClass.ApendLayParam()
        ElseIf status = 1 Then
            Dim value3 As String = "", value2 As String = "", value1 As String = ""
            If Not LayParamClass.GetLayParam(CadObj, fno, fid, value3, value2, value1) Then Exit Sub
            status1 = LayParamClass.ApendLayParam(value3, value2, value1)

        ElseIf status = 2 Then


            Dim value3 As String = "", value2 As String = "", value1 As String = "", caption As String = ""
            ' For type 2 the middle arc endpoints are derived from its angles and passed to
            ' GetLayParam, then to ApendLayParam.
            Dim mpt1 As PointDouble = GetExtendPt(MidArc.OriginPt, MidArc.StartAngle, MidArc.Radius)
            Dim mpt2 As PointDouble = GetExtendPt(MidArc.OriginPt, MidArc.EndAngle, MidArc.Radius)
            If Not LayParamClass.GetLayParam(CadObj, fno, fid, mpt1, value3, mpt2, value2, _
                                     value1, caption) Then Exit Sub
            status1 = LayParamClass.ApendLayParam(value3, mpt1, value2, _
                                            mpt2, value1, caption, 0)
        Else
            Exit Sub
        End If

        Dim newRec As New CadLib.GraphyRec

        newRec.status = status1
        newRec.type = type
        newRec.caption = DBOperationClass.GetNameByType(newRec.type)
        ' This default pen code is used for the middle arc and for an edge whose existing block is
        ' missing.
        Dim PenCode2 As Integer = DBOperationClass.GetLayPenCode(newRec.type)
        If fidsCol.Contains(CStr(fid)) Then

            Dim gBlock1 As GraphicsBlock = CadObj.GetObjValue(fno1, fid)
            Dim PenCode As Integer = 0
            If gBlock1 Is Nothing Then
                PenCode = PenCode2
            Else
                PenCode = gBlock1.PenCode
            End If
            Dim gBlock2 As GraphicsBlock = CadObj.GetObjValue(fno2, fid)
            Dim PenCode1 As Integer = 0
            If gBlock2 Is Nothing Then
                PenCode1 = PenCode2
            Else
                PenCode1 = gBlock2.PenCode

            End If
            newRec.fid = ProjFid.NextVal()

            AddArc(fno, newRec, CadObj, MidArc.OriginPt, MidArc.Radius, MidArc.StartAngle, _
                       MidArc.EndAngle, PenCode2)
            ' The edge angles are normalized before drawing: coinciding ends move the start 0.0001
            ' below the end, and otherwise an end below the start gains 360.
            Dim midspt As PointDouble = GetExtendPt(IntArc.OriginPt, IntArc.StartAngle, IntArc.Radius)
            Dim midept As PointDouble = GetExtendPt(IntArc.OriginPt, IntArc.EndAngle, IntArc.Radius)
            If IsSamePoint(midspt, midept) Then
                IntArc.StartAngle = IntArc.EndAngle - 0.0001
            ElseIf IntArc.EndAngle < IntArc.StartAngle Then
                IntArc.EndAngle += 360.0
            End If

            AddArc(fno1, newRec, CadObj, IntArc.OriginPt, IntArc.Radius, IntArc.StartAngle, _
                       IntArc.EndAngle, PenCode)
            midspt = GetExtendPt(outArc.OriginPt, outArc.StartAngle, outArc.Radius)
            midept = GetExtendPt(outArc.OriginPt, outArc.EndAngle, outArc.Radius)
            If IsSamePoint(midspt, midept) Then
                outArc.StartAngle = outArc.EndAngle - 0.0001
            ElseIf outArc.EndAngle < outArc.StartAngle Then
                outArc.EndAngle += 360.0
            End If
            AddArc(fno2, newRec, CadObj, outArc.OriginPt, outArc.Radius, outArc.StartAngle, _
                      outArc.EndAngle, PenCode1)

            ' The ply count comes from DBOperationClass.GetWallPlyByType here, not from
            ' GetPlyByType as in ApendWall.
            Dim plynum As Integer = DBOperationClass.GetWallPlyByType(newRec.type)

            Dim gBlock3 As GraphicsBlock = CadObj.GetObjValue(fno3, fid)
            ' Without an fno3 block on the existing wall no fno3 record is drawn; with one, the
            ' new record takes that block's pen code.
            If gBlock3 Is Nothing Then Exit Sub
            AddArcFont(fno3, newRec, CadObj, MidArc.OriginPt, MidArc.Radius, MidArc.StartAngle, _
                       MidArc.EndAngle, plynum, gBlock3.PenCode)
        Else
            ' First occurrence: keep the fid, record it in fidsCol, and reshape the existing
            ' records after the same edge-angle normalization.
            newRec.fid = fid

            fidsCol.Add(fid, CStr(fid))
            EditArc(fno, newRec, CadObj, MidArc.OriginPt, MidArc.Radius, MidArc.StartAngle, _
                    MidArc.EndAngle)
            Dim mpt1 As PointDouble = GetExtendPt(IntArc.OriginPt, IntArc.StartAngle, IntArc.Radius)
            Dim mpt2 As PointDouble = GetExtendPt(IntArc.OriginPt, IntArc.EndAngle, IntArc.Radius)
            If IsSamePoint(mpt1, mpt2) Then
                IntArc.StartAngle = IntArc.EndAngle - 0.0001
            ElseIf IntArc.EndAngle < IntArc.StartAngle Then
                IntArc.EndAngle += 360.0
            End If

            EditArc(fno1, newRec, CadObj, IntArc.OriginPt, IntArc.Radius, IntArc.StartAngle, IntArc.EndAngle)
            mpt1 = GetExtendPt(outArc.OriginPt, outArc.StartAngle, outArc.Radius)
            mpt2 = GetExtendPt(outArc.OriginPt, outArc.EndAngle, outArc.Radius)
            If IsSamePoint(mpt1, mpt2) Then
                outArc.StartAngle = outArc.EndAngle - 0.0001
            ElseIf outArc.EndAngle < outArc.StartAngle Then
                outArc.EndAngle += 360.0
            End If
            EditArc(fno2, newRec, CadObj, outArc.OriginPt, outArc.Radius, outArc.StartAngle, _
                      outArc.EndAngle)
            Dim plynum As Integer = DBOperationClass.GetWallPlyByType(newRec.type)
            EditArcFont(fno3, newRec, CadObj, _
            MidArc.OriginPt, MidArc.Radius, MidArc.StartAngle, MidArc.EndAngle, plynum)
        End If

    End Sub
    ''' <summary>
    ''' 粘贴直线要素
    ''' </summary>
    Private Sub EditLineWall(ByVal fid As Integer, ByVal type As Integer, ByRef fidsCol As Collection, _
                               ByVal medipt1 As PointDouble, ByVal medipt2 As PointDouble, _
                               ByVal intPt1 As PointDouble, ByVal intpt2 As PointDouble, _
                               ByVal outpt1 As PointDouble, ByVal outpt2 As PointDouble)

        ' Pastes one straight wall from its middle, edge and outer segment endpoints. It follows
        ' EditArcWall's rules for classification, fidsCol and repeated fids.
        Dim status As Integer
        status = LayParamClass.GetProperType(CadObj, fno, fid)
        Dim status1 As Integer = 0
        If status = 0 Then
            status1 = LayParamClass.ApendLayParam()
        ElseIf status = 1 Then
            Dim value3 As String = "", value2 As String = "", value1 As String = ""
            If Not LayParamClass.GetLayParam(CadObj, fno, fid, value3, value2, value1) Then Exit Sub
            status1 = LayParamClass.ApendLayParam(value3, value2, value1)

        ElseIf status = 2 Then


            Dim value3 As String = "", value2 As String = "", value1 As String = "", caption As String = ""
            ' For type 2 the given middle endpoints go to GetLayParam and then on to
            ' ApendLayParam.
            Dim mpt1 As PointDouble = medipt1
            Dim mpt2 As PointDouble = medipt2
            If Not LayParamClass.GetLayParam(CadObj, fno, fid, mpt1, value3, mpt2, value2, _
                                     value1, caption) Then Exit Sub
            status1 = LayParamClass.ApendLayParam(value3, mpt1, value2, _
                                            mpt2, value1, caption, 0)
        Else
            Exit Sub
        End If

        Dim newRec As New CadLib.GraphyRec

        newRec.status = status1
        newRec.type = type
        newRec.caption = DBOperationClass.GetNameByType(newRec.type)
        ' A repeated fid becomes a new wall with a fresh fid. The edges reuse the existing wall's
        ' fno1 and fno2 pen codes when those blocks exist, and the middle line uses the type
        ' default.
        If fidsCol.Contains(CStr(fid)) Then

            newRec.fid = ProjFid.NextVal()
            Dim PenCode2 As Integer = DBOperationClass.GetLayPenCode(newRec.type)

            Dim gBlock1 As GraphicsBlock = CadObj.GetObjValue(fno1, fid)
            Dim PenCode As Integer = 0
            If gBlock1 Is Nothing Then
                PenCode = PenCode2
            Else
                PenCode = gBlock1.PenCode
            End If
            Dim gBlock2 As GraphicsBlock = CadObj.GetObjValue(fno2, fid)
            Dim PenCode1 As Integer = 0
            If gBlock2 Is Nothing Then
                PenCode1 = PenCode2
            Else
                PenCode1 = gBlock2.PenCode

            End If
            newRec.fid = ProjFid.NextVal()
            AddLine(fno, newRec, medipt1, medipt2, PenCode2)
            AddLine(fno1, newRec, intPt1, intpt2, PenCode)
            AddLine(fno2, newRec, outpt1, outpt2, PenCode1)
            Dim plynum As Integer = DBOperationClass.GetWallPlyByType(newRec.type)

            Dim gBlock3 As GraphicsBlock = CadObj.GetObjValue(fno3, fid)
            ' The fno3 record is added only when the existing wall has one, using its pen code;
            ' the three lines above are already drawn either way.
            If gBlock3 Is Nothing Then Exit Sub
            AddLineFont(fno3, newRec, CadObj, medipt1, medipt2, plynum, gBlock3.PenCode)
        Else
            ' First occurrence: keep the fid, record it in fidsCol, and move the existing four
            ' records onto the given points.
            newRec.fid = fid

            fidsCol.Add(fid, CStr(fid))
            EditLine(fno, newRec, CadObj, medipt1, medipt2)
            EditLine(fno1, newRec, CadObj, intPt1, intpt2)
            EditLine(fno2, newRec, CadObj, outpt1, outpt2)
            Dim plynum As Integer = DBOperationClass.GetWallPlyByType(newRec.type)
            EditLineFont(fno3, newRec, CadObj, medipt1, medipt2, plynum)
        End If

    End Sub


#End Region

End Class
