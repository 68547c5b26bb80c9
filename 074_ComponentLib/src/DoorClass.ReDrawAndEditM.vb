' Redraws the parts attached to a door component after it is edited. Each ReDraw routine reads the
' shape stored under fno and fid in CadObj and branches on whether it is a polyline or an arc. It
' then works out a set of outline points and passes them to an Edit routine, which writes line,
' arc, union and text records back into CadObj. ReDrawM builds its points itself and passes them
' to EditApendM or EditArcM. The other routines get their points from Get...ps helpers and write
' them through EditPC, EditArcPC, EditC, EditArcC or EditZJPC. Most Edit calls write under fno,
' fno + 1 and fno + 2 with the same fid, and a failed lookup ends a routine without drawing
' anything.
Imports CadLib
Imports Func.ComponentMath
Imports Func.DBOperationClass
Imports Func.LayParamClass
Imports Func.GraphySizeClass


Partial Public Class DoorClass
    Inherits BaseComponet


#Region "重绘"

    ''' <summary>
    ''' 重绘门垛
    ''' </summary>
    Private Sub ReDrawM(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, ByVal type As Integer)
        ' Zero serves as the not-found value for the related shape. The guard after GetDoorPfid
        ' tests for it.
        Dim pno As Integer = 0
        Dim pid As Integer = 0

        GetDoorPfid(fno, fid, pno, pid)
        ' Exiting when either id is zero leaves the existing drawing unchanged.
        If pno = 0 Or pid = 0 Then
            Return
        End If
        Dim obj As GraphicsBlock = Nothing
        ' The type of obj, the related shape under pno and pid, decides between the straight and
        ' the arc layout. Most of the geometry then comes from the record under fno and fid, which
        ' is read next.
        obj = CadObj.GetObjValue(pno, pid)

        If obj Is Nothing Then Exit Sub

        If TypeOf obj Is PolyLineBlock Then
            Dim rec As New GraphyRec

            Dim Pline As New PolyLineBlock

            ' GetObjValue fills Pline and rec for fno and fid. ps(0) and ps(1) are the segment
            ' ends, and rec.type selects the size row.
            CadObj.GetObjValue(CType(Pline, GraphicsBlock), fno, fid, rec)

            Dim FromPt As New PointDouble
            Dim ToPt As New PointDouble

            FromPt = Pline.ps(0)
            ToPt = Pline.ps(1)

            Dim obtain() As Integer = Nothing

            ' obtain(0) is the one size that drives both layouts. A value below 1500 gives three
            ' points, and 1500 or more gives five.
            GetMapInfoSize(rec.type, obtain)
            If obtain Is Nothing Then
                Exit Sub
            End If

            Dim rtnP() As PointDouble
            ' Example: obtain(0) = 1000 on a segment with midpoint Ps. rtnP(0) is 500 from Ps
            ' along the line and rtnP(1) is 500 the other way. rtnP(2) is a leg of 1000 from
            ' rtnP(0) at Agr + 90.
            If obtain(0) < 1500 Then

                ReDim rtnP(2)

                Dim Ps As New PointDouble
                ' CInt rounds the midpoint to whole units using banker's rounding. For example, X
                ' values 0 and 3 give 1.5, which becomes 2, while 1 and 4 give 2.5, which also
                ' becomes 2.
                Ps.X = CInt((FromPt.X + ToPt.X) / 2)
                Ps.Y = CInt((FromPt.Y + ToPt.Y) / 2)

                Dim Agr As Double
                Agr = GetLineAngle(FromPt, ToPt)


                ' Folding angles above 180 down by 180 makes a segment give the same Agr whichever
                ' end it was drawn from, so the Agr + 90 leg lands on the same side. For example,
                ' 270 becomes 90.
                If Agr > 180 Then
                    Agr = Agr - 180
                End If

                rtnP(0) = GetExtendPt(Ps, Agr, obtain(0) / 2)

                ' The leg starts from rtnP(0), not from the midpoint, and it is as long as the
                ' whole span.
                rtnP(2) = GetExtendPt(rtnP(0), Agr + 90, obtain(0))

                rtnP(1) = GetExtendPt(Ps, Agr + 180, obtain(0) / 2)
            Else
                ' In the five-point layout, rtnP(2) is the midpoint and rtnP(1) and rtnP(3) lie
                ' half the size either side. rtnP(0) and rtnP(4) are splayed ends of the same half
                ' length. Unlike the short case, LineAngle is not folded here.
                ReDim rtnP(4)


                Dim FoPt As New PointDouble
                FoPt.X = CInt((FromPt.X + ToPt.X) / 2)
                FoPt.Y = CInt((FromPt.Y + ToPt.Y) / 2)
                rtnP(2) = FoPt
                Dim LineAngle As Double = GetLineAngle(FromPt, ToPt)
                rtnP(1) = GetExtendPt(FoPt, LineAngle, obtain(0) / 2)
                rtnP(3) = GetExtendPt(FoPt, LineAngle + 180, obtain(0) / 2)
                ' LineAngle - 225 equals LineAngle + 135. Both that direction and LineAngle + 45
                ' lie within 90° of LineAngle + 90, so both ends bend back toward the middle on
                ' the same side of the line.
                rtnP(0) = GetExtendPt(rtnP(1), LineAngle - 180 - 45, obtain(0) / 2)
                rtnP(4) = GetExtendPt(rtnP(3), LineAngle + 45, obtain(0) / 2)

            End If
            ' EditApendM tells the two layouts apart only by array length, 3 or 5.
            EditApendM(rtnP, fno, fid, type)

        Else
            Dim rec As New GraphyRec

            Dim arcByDoor As New ArcBlock

            ' arcByDoor supplies the start and end angles stored under fno and fid. The centre and
            ' radius come from obj's DblMbr.
            CadObj.GetObjValue(CType(arcByDoor, GraphicsBlock), fno, fid, rec)

            Dim OriginByDoor As PointDouble
            OriginByDoor = GetOriginPtByMbr(CType(obj, ArcBlock).DblMbr)

            Dim RadiusByDoor As Double

            RadiusByDoor = GetRadiusByMbr(CType(obj, ArcBlock).DblMbr)
            ' Subtracting from 360 mirrors the stored angles before taking their middle. For
            ' example, stored 30 and 90 become 330 and 270, with a middle of 300.
            Dim DoorEndAng As Double = 360 - arcByDoor.EndAng
            Dim DoorStartAng As Double = 360 - arcByDoor.StartAng
            Dim DoorMidAng As Double = (DoorStartAng + DoorEndAng) / 2

            Dim obtain() As Integer = Nothing
            GetMapInfoSize(rec.type, obtain)
            If obtain Is Nothing Then
                Exit Sub
            End If

            Dim rtnP() As PointDouble
            If obtain(0) < 1500 Then
                ReDim rtnP(2)

                Dim Ra As Double
                ' Ra is the angle that GetArcAngleByLength returns for obtain(0) at this radius.
                ' Splitting it around DoorMidAng places the two wall points symmetrically about
                ' the middle of the arc.
                Ra = GetArcAngleByLength(RadiusByDoor, obtain(0))
                Dim FromStartAng As Double = DoorMidAng - Ra / 2
                Dim FromEndAng As Double = DoorMidAng + Ra / 2

                Dim rtnWallP(1) As PointDouble
                GetArcTowPs(OriginByDoor, RadiusByDoor, FromStartAng, FromEndAng, rtnWallP)

                rtnP(0) = rtnWallP(0)
                rtnP(1) = rtnWallP(1)

                ' rtnP(2) is measured from rtnP(0) toward the centre. This is the only place
                ' ReDrawM uses Width; the straight layout sizes its leg by obtain(0).
                Dim ag As Double = GetLineAngle(rtnP(0), OriginByDoor)
                rtnP(2) = GetExtendPt(rtnP(0), ag, Width)
            Else
                ReDim rtnP(4)

                Dim Ra As Double
                Ra = GetArcAngleByLength(RadiusByDoor, obtain(0))
                Dim FromStartAng As Double = DoorMidAng - Ra / 2
                Dim FromEndAng As Double = DoorMidAng + Ra / 2
                ' rtnP(2) is the middle of the arc at full radius, measured from the centre at
                ' DoorMidAng.
                rtnP(2) = GetExtendPt(OriginByDoor, DoorMidAng, RadiusByDoor)
                Dim rtnWallP(1) As PointDouble
                GetArcTowPs(OriginByDoor, RadiusByDoor, FromStartAng, FromEndAng, rtnWallP)
                rtnP(1) = rtnWallP(0)
                rtnP(3) = rtnWallP(1)
                ' len is the chord from the arc middle to the first wall point. It sets the length
                ' of both splayed ends, so they grow with the gap.
                Dim len As Double = CalcDistance(rtnP(2), rtnP(1))

                ' The two ends mirror each other, at -45 and +45 from the middle-to-end direction
                ' at each wall point.
                rtnP(0) = GetExtendPt(rtnP(1), GetLineAngle(rtnP(2), rtnP(1)) - 45, len)
                rtnP(4) = GetExtendPt(rtnP(3), GetLineAngle(rtnP(2), rtnP(3)) + 45, len)

            End If
            ' EditArcM also receives the centre and radius, because it redraws the wall arc
            ' between the points.
            EditArcM(rtnP, OriginByDoor, RadiusByDoor, fno, fid, type)

        End If

    End Sub
    ''' <summary>
    ''' 添加门垛
    ''' </summary>
    Private Sub EditApendM(ByVal Mps() As PointDouble, ByVal fno As Integer, ByVal fid As Integer, _
                           ByVal type As Integer)
        Dim n As Integer
        ' The value n from EditLayParam becomes the status of newRec. The same record is reused
        ' for every line, union and text written below.
        n = EditLayParam(CadObj, fno, fid)
        Dim newRec As New GraphyRec
        newRec.fid = fid
        newRec.type = type
        newRec.status = n
        newRec.caption = GetNameByType(type)

        Dim Agr As Double

        If Mps.Length = 3 Then

            EditLine(fno, newRec, CadObj, Mps(0), Mps(1))

            Dim arc() As ArcBlock

            ' Despite its name, LineAngle holds a distance: the span between Mps(0) and Mps(1). It
            ' is used as the radius of the quarter arc.
            Dim LineAngle As Double = CalcDistance(Mps(0), Mps(1))
            Dim NewLineAngle As Double = GetLineAngle(Mps(2), Mps(0))

            Agr = GetLineAngle(Mps(1), Mps(0))
            Dim S1 As Double = 0
            ' This chooses S1 so that the 90° sweep starts from one of the two directions. For
            ' example, with Agr 0 and NewLineAngle 90, the difference is 90, which is under 93, so
            ' S1 = 0. With NewLineAngle 270, the difference is 270, so S1 = 270 and the sweep runs
            ' 270 to 360.
            If NewLineAngle > Agr Then
                If (NewLineAngle - Agr) < 93 Then
                    S1 = Agr
                Else
                    S1 = NewLineAngle
                End If

            Else
                If (Agr - NewLineAngle) < 93 Then
                    S1 = NewLineAngle
                Else
                    S1 = Agr
                End If

            End If
            ReDim arc(0)
            Dim Pline(0) As PolyLineBlock

            ' The quarter arc is centred on Mps(0) and its radius equals the span length.
            arc(0) = ArcObj(Mps(0), LineAngle, S1, S1 + 90)
            Dim p(2) As PointDouble

            ' The polyline runs along the span and then the leg, turning at Mps(0), which is the
            ' arc's centre.
            p(0) = Mps(1)
            p(1) = Mps(0)
            p(2) = Mps(2)

            Pline(0) = LineObj(p)
            EditUnion(fno + 1, newRec, CadObj, Pline, arc)

            Dim FPt As PointDouble
            ' The text anchor is the rounded midpoint between the leg end and the far end of the
            ' span. It is passed to EditFont as both points.
            FPt.X = CInt((Mps(2).X + Mps(1).X) / 2)
            FPt.Y = CInt((Mps(2).Y + Mps(1).Y) / 2)

            EditFont(fno + 2, newRec, CadObj, FPt, FPt)

        Else
            ' fromLen is the rounded distance from the splayed end to the first main point. It is
            ' the radius of both 45° arcs.
            Dim fromLen As Integer = CInt(CalcDistance(Mps(0), Mps(1)))
            Dim Agr1 As Double = 0
            Dim Agr2 As Double = 0
            ' newAgr only picks which point pairs give the arc start angles. Below 180 they come
            ' from the pairs (0,1) and (1,3); otherwise from (2,1) and (4,3).
            Dim newAgr As Double = GetTowLinesAngle(Mps(0), Mps(2), Mps(1))
            If newAgr < 180 Then
                Agr1 = GetLineAngle(Mps(0), Mps(1))
                Agr2 = GetLineAngle(Mps(1), Mps(3))
            Else
                Agr1 = GetLineAngle(Mps(2), Mps(1))
                Agr2 = GetLineAngle(Mps(4), Mps(3))
            End If

            Dim arc(1) As ArcBlock
            Dim Pline(0) As PolyLineBlock

            ' Each arc is centred on one of the two main points and sweeps 45° from its start
            ' angle.
            arc(0) = ArcObj(Mps(1), fromLen, Agr1, Agr1 + 45)
            arc(1) = ArcObj(Mps(3), fromLen, Agr2, Agr2 + 45)

            ' The union's polyline passes through all five points, while the plain line under fno
            ' joins only Mps(1) and Mps(3).
            Pline(0) = LineObj(Mps)
            EditLine(fno, newRec, CadObj, Mps(1), Mps(3))
            EditUnion(fno + 1, newRec, CadObj, Pline, arc)

            Dim FPt As PointDouble

            ' The label sits midway between the two splayed ends.
            FPt.X = CInt((Mps(0).X + Mps(4).X) / 2)
            FPt.Y = CInt((Mps(0).Y + Mps(4).Y) / 2)
            EditFont(fno + 2, newRec, CadObj, FPt, FPt)
        End If

    End Sub
    ''' <summary>
    ''' 画弧门垛
    ''' </summary>
    Public Sub EditArcM(ByVal ArcMps() As PointDouble, ByVal Orig As PointDouble, ByVal radius As Double, _
                             ByVal fno As Integer, ByVal fid As Integer, _
                             ByVal type As Integer)
        Dim n As Integer
        ' As in EditApendM, one record carrying status n is shared by every object written here.
        n = EditLayParam(CadObj, fno, fid)
        Dim newRec As New GraphyRec
        newRec.fid = fid
        newRec.type = type
        newRec.status = n
        newRec.caption = GetNameByType(type)

        Dim FromLen As Double

        ' In the three-point layout, FromLen is the chord between the two wall points. In the
        ' five-point layout, it is the length of a splayed end.
        FromLen = CalcDistance(ArcMps(0), ArcMps(1))

        If ArcMps.Length = 3 Then


            Dim arc() As ArcBlock
            Dim Pline() As PolyLineBlock

            Dim LineAngle As Double = 0

            ' The angle from GetTowLinesAngle picks the start direction. Values over 180 are then
            ' folded to 360 minus the value, so the sweep never exceeds 180; for example, 250
            ' becomes 110.
            Dim NewAngle As Double = GetTowLinesAngle(ArcMps(1), ArcMps(2), ArcMps(0))
            If NewAngle < 180 Then
                LineAngle = GetLineAngle(ArcMps(1), ArcMps(0))
            Else
                LineAngle = GetLineAngle(ArcMps(2), ArcMps(0))
            End If

            If NewAngle > 180 Then
                NewAngle = 360 - NewAngle
            End If

            ReDim arc(1)

            ' arc(0) is centred on the first wall point with radius FromLen and sweeps NewAngle.
            arc(0) = ArcObj(ArcMps(0), FromLen, LineAngle, LineAngle + NewAngle)

            ' The same choose-then-fold pattern gives the wall arc about Orig between the two wall
            ' points. EditArc writes it under fno, and arc(1) repeats it inside the union.
            Dim FArcAngle As Double = GetTowLinesAngle(ArcMps(0), ArcMps(1), Orig)

            If FArcAngle < 180 Then
                LineAngle = GetLineAngle(ArcMps(0), Orig)
            Else
                LineAngle = GetLineAngle(ArcMps(1), Orig)
            End If
            If FArcAngle > 180 Then
                FArcAngle = 360 - FArcAngle
            End If


            EditArc(fno, newRec, CadObj, Orig, radius, LineAngle, LineAngle + FArcAngle)

            arc(1) = ArcObj(Orig, radius, LineAngle, LineAngle + FArcAngle)

            ReDim Pline(0)

            ' The straight leg joins the first wall point to the inner point built from Width.
            Pline(0) = LineObj(ArcMps(0), ArcMps(2))

            EditUnion(fno + 1, newRec, CadObj, Pline, arc)

            Dim FPt As PointDouble

            ' The label sits midway between the inner point and the second wall point.
            FPt.X = CInt((ArcMps(2).X + ArcMps(1).X) / 2)
            FPt.Y = CInt((ArcMps(2).Y + ArcMps(1).Y) / 2)

            EditFont(fno + 2, newRec, CadObj, FPt, FPt)

        Else
            Dim Agr1 As Double = 0
            Dim Agr2 As Double = 0
            ' This follows the pattern of EditApendM's five-point branch, except that the second
            ' start angle comes from the pair (2,3) rather than (1,3) when the angle is under 180.
            Dim newAgr As Double = GetTowLinesAngle(ArcMps(0), ArcMps(2), ArcMps(1))
            If newAgr < 180 Then
                Agr1 = GetLineAngle(ArcMps(0), ArcMps(1))
                Agr2 = GetLineAngle(ArcMps(2), ArcMps(3))

            Else
                Agr1 = GetLineAngle(ArcMps(2), ArcMps(1))
                Agr2 = GetLineAngle(ArcMps(4), ArcMps(3))
            End If
            If newAgr > 180 Then
                newAgr = 360 - newAgr
            End If
            Dim arc(2) As ArcBlock
            Dim Pline(1) As PolyLineBlock

            arc(0) = ArcObj(ArcMps(1), FromLen, Agr1, Agr1 + 45)
            arc(1) = ArcObj(ArcMps(3), FromLen, Agr2, Agr2 + 45)


            Dim Fangle As Double = 0

            ' FromAng is the sweep of the wall arc between ArcMps(1) and ArcMps(3) about Orig,
            ' folded the same way as above.
            Dim FromAng As Double = GetTowLinesAngle(ArcMps(1), ArcMps(3), Orig)

            If FromAng < 180 Then
                Fangle = GetLineAngle(ArcMps(1), Orig)
            Else
                Fangle = GetLineAngle(ArcMps(3), Orig)
            End If

            If FromAng > 180 Then
                FromAng = 360 - FromAng
            End If
            ' In this branch the wall arc and the union are written under RealMCNO and RealMCNO1,
            ' not fno and fno + 1. The label still goes to fno + 2.
            EditArc(RealMCNO, newRec, CadObj, Orig, radius, Fangle, Fangle + FromAng)

            arc(2) = ArcObj(Orig, radius, Fangle, Fangle + FromAng)

            ' The straight parts are two separate pieces, one from each splayed end to its wall
            ' point, instead of one polyline through all five points.
            Pline(0) = LineObj(ArcMps(0), ArcMps(1))
            Pline(1) = LineObj(ArcMps(4), ArcMps(3))
            EditUnion(RealMCNO1, newRec, CadObj, Pline, arc)

            Dim FPt As PointDouble

            FPt.X = CInt((ArcMps(0).X + ArcMps(4).X) / 2)
            FPt.Y = CInt((ArcMps(0).Y + ArcMps(4).Y) / 2)
            EditFont(fno + 2, newRec, CadObj, FPt, FPt)
        End If

    End Sub
    ''' <summary>
    ''' 重绘窗槽
    ''' </summary>
    Private Sub ReDrawCD(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                           ByVal type As Integer)

        ' The type of showObj, stored under fno and fid, decides between the ten-point straight
        ' outline and the eight-point arc outline.
        Dim showObj As CadLib.GraphicsBlock = CadObj.GetObjValue(fno, fid)
        If TypeOf showObj Is CadLib.PolyLineBlock Then
            Dim Agr As Double
            Dim W As Integer = 0
            Dim mcdH As Integer = 0
            Dim mcdL As Integer = 0
            ' Of the values GetMCDWH fills, only W is read below. It sets the width across the
            ' outline.
            GetMCDWH(type, W, mcdH, mcdL)
            Dim MDoorObj As GraphicsBlock
            Dim ps() As PointDouble
            Dim CPt As PointDouble
            Dim FromPt As PointDouble

            Dim Rec1 As GraphyRec

            Dim pno As Integer = 0
            Dim pid As Integer = 0
            GetDoorPfid(fno, fid, pid, pno)
            ' The related shape provides the direction the outline is rotated to. Its record's
            ' type, through GetPubId, gives the size row.
            MDoorObj = CadObj.GetObjValue(pid, pno)
            Rec1 = New GraphyRec
            CadObj.GetRecByfid(pid, pno, Rec1)
            Dim obtain() As Integer = Nothing
            ' h is half of obtain(0), and the rows sit at offsets -h, -h/2, 0, +h/2 and +h. For
            ' example, obtain(0) = 400 gives rows at -200, -100, 0, 100 and 200.
            GetMapInfoById(GetPubId(Rec1.type), obtain)
            Dim h As Integer
            If obtain Is Nothing Then
                Exit Sub
            Else
                h = CInt(obtain(0) / 2)
            End If

            If obtain Is Nothing Then
                Exit Sub
            End If

            ps = CType(showObj, PolyLineBlock).ps

            CPt = New PointDouble
            CPt.X = CInt((ps(0).X + ps(1).X) / 2)
            CPt.Y = CInt((ps(0).Y + ps(1).Y) / 2)

            ' FromPt comes from EnsurCritical, using the midpoint of showObj and the ends of the
            ' related polyline. It is both the outline's anchor and its pivot for rotation.
            FromPt = EnsurCritical(CPt, CType(MDoorObj, PolyLineBlock).ps(0), _
                                                 CType(MDoorObj, PolyLineBlock).ps(1))

            ' The points are first laid out square to the axes. Even indices sit at +W/2 and odd
            ' ones at -W/2, in pairs per row. For example, W = 100, h = 200 and FromPt (0,0) give
            ' tempPs(0) = (50,-200) and tempPs(9) = (-50,0).
            Dim tempPs(9) As PointDouble
            tempPs(0).X = FromPt.X + CInt(W / 2)
            tempPs(0).Y = FromPt.Y - h
            tempPs(1).X = FromPt.X - CInt(W / 2)
            tempPs(1).Y = tempPs(0).Y

            tempPs(2).X = tempPs(0).X
            tempPs(2).Y = FromPt.Y - CInt(h / 2)

            tempPs(3).X = tempPs(1).X
            tempPs(3).Y = tempPs(2).Y

            tempPs(4).X = tempPs(0).X
            tempPs(4).Y = FromPt.Y + CInt(h / 2)
            tempPs(5).X = tempPs(1).X
            tempPs(5).Y = tempPs(4).Y

            tempPs(6).X = tempPs(0).X
            tempPs(6).Y = FromPt.Y + h
            tempPs(7).X = tempPs(1).X
            tempPs(7).Y = tempPs(6).Y

            tempPs(8).X = FromPt.X + CInt(W / 2)
            tempPs(8).Y = FromPt.Y
            tempPs(9).X = FromPt.X - CInt(W / 2)
            tempPs(9).Y = FromPt.Y

            ' Rotating every point about FromPt by the related line's angle aligns the outline
            ' with that line.
            Agr = GetLineAngle(CType(MDoorObj, PolyLineBlock).ps(0), CType(MDoorObj, PolyLineBlock).ps(1))

            For i As Integer = 0 To tempPs.Length - 1
                RotatePoint(tempPs(i), Agr, FromPt)
            Next

            EditC(tempPs, fno, fid, type)
        Else
            Dim mid As PointDouble = Nothing

            Dim radius As Double = 0
            Dim endAng As Double = 0
            Dim startAng As Double = 0

            mid = GetOriginPtByMbr(CType(showObj, ArcBlock).DblMbr)
            radius = GetRadiusByMbr(CType(showObj, ArcBlock).DblMbr)
            ' The angles are mirrored by 360 and their middle taken, the same way as in ReDrawM's
            ' arc branch.
            endAng = 360 - CType(showObj, ArcBlock).EndAng
            startAng = 360 - CType(showObj, ArcBlock).StartAng
            Dim midAng As Double = (startAng + endAng) / 2
            Dim len As Double

            ' Here Width sets the angular span of the outline, split evenly around midAng.
            len = GetArcAngleByLength(radius, Width)
            Dim fromStartAng As Double = midAng - len / 2
            Dim fromEndAng As Double = midAng + len / 2

            Dim objDoor As GraphicsBlock
            objDoor = CadObj.GetObjValue(fno + 1, fid)
            Dim UnionObj As New UnionBlock

            Dim ps() As PointDouble
            Dim rtnp() As PointDouble
            Dim W As Integer = 0

            ReDim rtnp(7)
            ReDim ps(1)

            ' GetMDWallWidth reports -1 when no usable width is found, and the routine stops
            ' without drawing.
            GetMDWallWidth(fno, fid, W)

            If W = -1 Then Exit Sub

            ' Four concentric pairs are collected in order: radius + W/2, radius + W, radius - W/2
            ' and radius - W. For example, radius 3000 with W 200 gives 3100, 3200, 2900 and 2800.
            ' Each pair is copied into rtnp before ps is refilled.
            GetArcTowPs(mid, radius + CInt(W / 2), fromStartAng, fromEndAng, ps)
            rtnp(0) = ps(0)
            rtnp(1) = ps(1)
            GetArcTowPs(mid, radius + W, fromStartAng, fromEndAng, ps)
            rtnp(2) = ps(0)
            rtnp(3) = ps(1)
            GetArcTowPs(mid, radius - CInt(W / 2), fromStartAng, fromEndAng, ps)

            rtnp(4) = ps(0)
            rtnp(5) = ps(1)

            GetArcTowPs(mid, radius - W, fromStartAng, fromEndAng, ps)
            rtnp(6) = ps(0)
            rtnp(7) = ps(1)
            ' EditArcC also receives the centre and the original radius along with the eight
            ' points.
            EditArcC(rtnp, mid, fno, fid, type, radius)

        End If

    End Sub
    ''' <summary>
    ''' 重绘平槽
    ''' </summary>
    Private Sub ReDrawPC(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                           ByVal type As Integer)
        Dim ShowObj As GraphicsBlock
        ShowObj = CadObj.GetObjValue(fno, fid)
        Dim ps() As PointDouble

        If TypeOf ShowObj Is CadLib.PolyLineBlock Then
            Dim rtnp() As PointDouble = Nothing

            Dim RelaDDpfid As Integer
            Dim RelaDDno As Integer
            ' The related ids from GetDoorPfid go to both the point builder and EditPC. flag is
            ' not a local, so the same value reaches both calls.
            GetDoorPfid(fno, fid, RelaDDpfid, RelaDDno)

            ps = CType(ShowObj, PolyLineBlock).ps

            ' Only the first two points of the polyline are used. A Nothing result means nothing
            ' is redrawn.
            GetPCps(ps(0), ps(1), type, RelaDDpfid, RelaDDno, flag, rtnp)
            If rtnp Is Nothing Then Exit Sub
            EditPC(rtnp, RelaDDpfid, RelaDDno, fno, fid, flag, type)
        Else
            Dim RTnp() As PointDouble = Nothing
            ' The arc case needs only fno, fid and type. Its centre comes from ShowObj's DblMbr.
            GetReArcPCps(fno, fid, type, RTnp)
            If RTnp Is Nothing Then Exit Sub

            EditArcPC(RTnp, GetOriginPtByMbr(ShowObj.DblMbr), fno, fid, type)
        End If

    End Sub

    ''' <summary>
    ''' 重绘通风平槽
    ''' </summary>
    Private Sub ReDrawPCT(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                           ByVal type As Integer)
        Dim ShowObj As GraphicsBlock
        ShowObj = CadObj.GetObjValue(fno, fid)
        Dim ps() As PointDouble

        If TypeOf ShowObj Is CadLib.PolyLineBlock Then
            Dim rtnp() As PointDouble = Nothing

            Dim RelaDDpfid As Integer
            Dim RelaDDno As Integer
            ' This follows the same flow as ReDrawPC, with GetPCTps and GetReArcPCTps building the
            ' points.
            GetDoorPfid(fno, fid, RelaDDpfid, RelaDDno)

            ps = CType(ShowObj, PolyLineBlock).ps

            GetPCTps(ps(0), ps(1), type, RelaDDpfid, RelaDDno, flag, rtnp)
            If rtnp Is Nothing Then Exit Sub
            EditPC(rtnp, RelaDDpfid, RelaDDno, fno, fid, flag, type)
        Else
            Dim RTnp() As PointDouble = Nothing
            GetReArcPCTps(fno, fid, type, RTnp)
            If RTnp Is Nothing Then Exit Sub

            EditArcPC(RTnp, GetOriginPtByMbr(ShowObj.DblMbr), fno, fid, type)
        End If
    End Sub

    ''' <summary>
    ''' 重绘双槽
    ''' </summary>
    Private Sub ReDrawLPC(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                           ByVal type As Integer)
        Dim ShowObj As GraphicsBlock
        ShowObj = CadObj.GetObjValue(fno, fid)
        Dim ps() As PointDouble

        If TypeOf ShowObj Is CadLib.PolyLineBlock Then
            Dim rtnp() As PointDouble = Nothing

            Dim RelaDDpfid As Integer
            Dim RelaDDno As Integer
            ' This follows the same flow as ReDrawPC, with GetLPCps and GetReArcLPCps building the
            ' points.
            GetDoorPfid(fno, fid, RelaDDpfid, RelaDDno)

            ps = CType(ShowObj, PolyLineBlock).ps

            GetLPCps(ps(0), ps(1), type, RelaDDpfid, RelaDDno, flag, rtnp)
            If rtnp Is Nothing Then Exit Sub
            EditPC(rtnp, RelaDDpfid, RelaDDno, fno, fid, flag, type)
        Else
            Dim RTnp() As PointDouble = Nothing
            GetReArcLPCps(fno, fid, type, RTnp)
            If RTnp Is Nothing Then Exit Sub

            EditArcPC(RTnp, GetOriginPtByMbr(ShowObj.DblMbr), fno, fid, type)
        End If
    End Sub


    ''' <summary>
    ''' 重绘单槽
    ''' </summary>
    Private Sub ReDrawRPC(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                          ByVal type As Integer)
        Dim ShowObj As GraphicsBlock
        ShowObj = CadObj.GetObjValue(fno, fid)
        If TypeOf ShowObj Is CadLib.PolyLineBlock Then
            Dim rtnp() As PointDouble = Nothing

            Dim RelaDDpfid As Integer
            Dim RelaDDno As Integer
            ' This follows the same flow as ReDrawPC, with GetRPCps and GetReArcRPCps building the
            ' points.
            GetDoorPfid(fno, fid, RelaDDpfid, RelaDDno)
            Dim ps() As PointDouble
            ps = CType(ShowObj, PolyLineBlock).ps

            GetRPCps(ps(0), ps(1), type, RelaDDpfid, RelaDDno, flag, rtnp)
            If rtnp Is Nothing Then Exit Sub
            EditPC(rtnp, RelaDDpfid, RelaDDno, fno, fid, flag, type)
        Else
            Dim RTnp() As PointDouble = Nothing
            GetReArcRPCps(fno, fid, type, RTnp)
            If RTnp Is Nothing Then Exit Sub

            EditArcPC(RTnp, GetOriginPtByMbr(ShowObj.DblMbr), fno, fid, type)
        End If
    End Sub

    ''' <summary>
    ''' 重绘通风平槽
    ''' </summary>
    Private Sub ReDrawTXPC(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                          ByVal type As Integer)
        Dim ShowObj As GraphicsBlock

        ShowObj = CadObj.GetObjValue(fno, fid)
        If TypeOf ShowObj Is CadLib.PolyLineBlock Then
            Dim rtnp() As PointDouble = Nothing

            Dim RelaDDpfid As Integer
            Dim RelaDDno As Integer
            ' This follows the same flow as ReDrawPC, with GetTXPCps and GetReArcTXPCps building
            ' the points.
            GetDoorPfid(fno, fid, RelaDDpfid, RelaDDno)
            Dim ps() As PointDouble
            ps = CType(ShowObj, PolyLineBlock).ps


            GetTXPCps(ps(0), ps(1), type, RelaDDpfid, RelaDDno, flag, rtnp)
            If rtnp Is Nothing Then Exit Sub
            EditPC(rtnp, RelaDDpfid, RelaDDno, fno, fid, flag, type)
        Else
            Dim RTnp() As PointDouble = Nothing
            GetReArcTXPCps(fno, fid, type, RTnp)

            If RTnp Is Nothing Then Exit Sub

            EditArcPC(RTnp, GetOriginPtByMbr(ShowObj.DblMbr), fno, fid, type)
        End If
    End Sub

    ''' <summary>
    ''' 重绘通风双槽
    ''' </summary>
    Private Sub ReDrawTXLPC(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                          ByVal type As Integer)
        Dim ShowObj As GraphicsBlock

        ShowObj = CadObj.GetObjValue(fno, fid)
        If TypeOf ShowObj Is CadLib.PolyLineBlock Then
            Dim rtnp() As PointDouble = Nothing

            Dim RelaDDpfid As Integer
            Dim RelaDDno As Integer
            ' This follows the same flow as ReDrawPC, with GetTXLPCps and GetReArcTXLPCps building
            ' the points.
            GetDoorPfid(fno, fid, RelaDDpfid, RelaDDno)
            Dim ps() As PointDouble
            ps = CType(ShowObj, PolyLineBlock).ps

            GetTXLPCps(ps(0), ps(1), type, RelaDDpfid, RelaDDno, flag, rtnp)
            If rtnp Is Nothing Then Exit Sub
            EditPC(rtnp, RelaDDpfid, RelaDDno, fno, fid, flag, type)
        Else
            Dim RTnp() As PointDouble = Nothing
            GetReArcTXLPCps(fno, fid, type, RTnp)

            If RTnp Is Nothing Then Exit Sub

            EditArcPC(RTnp, GetOriginPtByMbr(ShowObj.DblMbr), fno, fid, type)
        End If
    End Sub

    ''' <summary>
    ''' 重绘通风单槽
    ''' </summary>
    Private Sub ReDrawTXRPC(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                          ByVal type As Integer)
        Dim ShowObj As GraphicsBlock

        ShowObj = CadObj.GetObjValue(fno, fid)
        If TypeOf ShowObj Is CadLib.PolyLineBlock Then
            Dim rtnp() As PointDouble = Nothing

            Dim RelaDDpfid As Integer
            Dim RelaDDno As Integer
            ' This follows the same flow as ReDrawPC, with GetTXRPCps and GetReArcTXRPCps building
            ' the points.
            GetDoorPfid(fno, fid, RelaDDpfid, RelaDDno)
            Dim ps() As PointDouble
            ps = CType(ShowObj, PolyLineBlock).ps

            GetTXRPCps(ps(0), ps(1), type, RelaDDpfid, RelaDDno, flag, rtnp)
            If rtnp Is Nothing Then Exit Sub
            EditPC(rtnp, RelaDDpfid, RelaDDno, fno, fid, flag, type)
        Else
            Dim RTnp() As PointDouble = Nothing
            GetReArcTXRPCps(fno, fid, type, RTnp)

            If RTnp Is Nothing Then Exit Sub

            EditArcPC(RTnp, GetOriginPtByMbr(ShowObj.DblMbr), fno, fid, type)
        End If
    End Sub

    ''' <summary>
    ''' 重绘通风单槽
    ''' </summary>
    Private Sub ReDrawTXDPC(ByVal fno As Integer, ByVal fid As Integer, ByVal Width As Integer, _
                          ByVal type As Integer)
        Dim ShowObj As GraphicsBlock

        ShowObj = CadObj.GetObjValue(fno, fid)
        If TypeOf ShowObj Is CadLib.PolyLineBlock Then
            Dim rtnp() As PointDouble = Nothing

            Dim RelaDDpfid As Integer
            Dim RelaDDno As Integer
            ' This follows the same flow as ReDrawPC, with GetTXDPCps and GetReArcTXDPCps building
            ' the points.
            GetDoorPfid(fno, fid, RelaDDpfid, RelaDDno)
            Dim ps() As PointDouble
            ps = CType(ShowObj, PolyLineBlock).ps

            GetTXDPCps(ps(0), ps(1), type, RelaDDpfid, RelaDDno, flag, rtnp)
            If rtnp Is Nothing Then Exit Sub
            EditPC(rtnp, RelaDDpfid, RelaDDno, fno, fid, flag, type)
        Else
            Dim RTnp() As PointDouble = Nothing
            GetReArcTXDPCps(fno, fid, type, RTnp)

            If RTnp Is Nothing Then Exit Sub

            EditArcPC(RTnp, GetOriginPtByMbr(ShowObj.DblMbr), fno, fid, type)
        End If
    End Sub

    ''' <summary>
    ''' 根据左边距和右边距重绘周边平槽
    ''' </summary>
    ''' <param name="len1">左边距</param>
    ''' <param name="len2">右边距</param>
    ''' <param name="type">表对应的type</param>
    Private Sub ReDrawZJPC(ByVal fno As Integer, ByVal fid As Integer, ByVal len1 As Integer, ByVal len2 As Integer, _
                          ByVal type As Integer)
        '首先获取图元，判断其是直线图元还是弧形图元
        Dim objDoor As GraphicsBlock
        objDoor = CadObj.GetObjValue(fno, fid)
        Dim pFrom As New PointDouble
        ' Only a polyline is handled; for an arc shape the routine ends without drawing.
        If TypeOf objDoor Is PolyLineBlock Then
            Dim rtnPs() As PointDouble = Nothing
            Dim ps() As PointDouble = CType(objDoor, PolyLineBlock).ps
            Dim pDoorno As Integer
            Dim RefPfid() As Integer = Nothing
            ' GetZJPCPfid fills pDoorno and RefPfid. At least two ids are needed, and only the
            ' first two are passed on.
            GetZJPCPfid(fno, fid, pDoorno, RefPfid)
            If RefPfid IsNot Nothing Then
                If RefPfid.Length < 2 Then
                    Exit Sub
                End If
                ' The second point of the polyline is where the computation starts.
                pFrom = ps(1)

                Dim V_dFrompt As Double
                Dim newpno As Integer

                ' Besides the points, the builder returns V_dFrompt and newpno, which EditZJPC
                ' needs along with the points.
                GetZJPCps(pFrom, pDoorno, RefPfid(0), RefPfid(1), len1, len2, _
                           rtnPs, V_dFrompt, newpno, type)

                If rtnPs Is Nothing Then
                    Exit Sub
                End If
                ''相邻图元
                EditZJPC(type, fno, fid, V_dFrompt, newpno, rtnPs)


            End If
        End If
    End Sub

    ''' <summary>
    ''' 根据左边距和右边距重绘周边双槽
    ''' </summary>
    ''' <param name="len1">左边距</param>
    ''' <param name="len2">右边距</param>
    ''' <param name="type">表对应的type</param>
    Private Sub ReDrawZJLPC(ByVal fno As Integer, ByVal fid As Integer, ByVal len1 As Integer, ByVal len2 As Integer, _
                          ByVal type As Integer)
        '首先获取图元，判断其是直线图元还是弧形图元
        Dim objDoor As GraphicsBlock
        objDoor = CadObj.GetObjValue(fno, fid)
        Dim pFrom As New PointDouble
        If TypeOf objDoor Is PolyLineBlock Then
            Dim rtnPs() As PointDouble = Nothing
            Dim ps() As PointDouble = CType(objDoor, PolyLineBlock).ps
            Dim pDoorno As Integer
            Dim RefPfid() As Integer = Nothing
            ' This follows the same flow as ReDrawZJPC, but exits directly when RefPfid is Nothing
            ' or has fewer than two ids.
            GetZJPCPfid(fno, fid, pDoorno, RefPfid)
            If RefPfid Is Nothing OrElse RefPfid.Length < 2 Then
                Exit Sub
            End If
            pFrom = ps(1)

            Dim V_dFrompt As Double
            Dim newpno As Integer

            ' GetZJLPCps replaces GetZJPCps, and its result goes to the same EditZJPC.
            GetZJLPCps(pFrom, pDoorno, RefPfid(0), RefPfid(1), len1, len2, _
                       rtnPs, V_dFrompt, newpno, type)

            If rtnPs Is Nothing Then
                Exit Sub
            End If
            ''相邻图元
            EditZJPC(type, fno, fid, V_dFrompt, newpno, rtnPs)


        End If
    End Sub

    ''' <summary>
    ''' 根据左边距和右边距重绘周边单槽
    ''' </summary>
    ''' <param name="len1">左边距</param>
    ''' <param name="len2">右边距</param>
    ''' <param name="type">表对应的type</param>
    Private Sub ReDrawZJRPC(ByVal fno As Integer, ByVal fid As Integer, ByVal len1 As Integer, ByVal len2 As Integer, _
                          ByVal type As Integer)
        '首先获取图元，判断其是直线图元还是弧形图元
        Dim objDoor As GraphicsBlock
        objDoor = CadObj.GetObjValue(fno, fid)
        Dim pFrom As New PointDouble
        If TypeOf objDoor Is PolyLineBlock Then
            Dim rtnPs() As PointDouble = Nothing
            Dim ps() As PointDouble = CType(objDoor, PolyLineBlock).ps
            Dim pDoorno As Integer
            Dim RefPfid() As Integer = Nothing
            ' This has the same id check and flow as ReDrawZJLPC.
            GetZJPCPfid(fno, fid, pDoorno, RefPfid)
            If RefPfid Is Nothing OrElse RefPfid.Length < 2 Then
                Exit Sub
            End If
            pFrom = ps(1)

            Dim V_dFrompt As Double
            Dim newpno As Integer

            ' GetZJRPCps builds the points, and the result is written through EditZJPC as well.
            GetZJRPCps(pFrom, pDoorno, RefPfid(0), RefPfid(1), len1, len2, _
                       rtnPs, V_dFrompt, newpno, type)

            If rtnPs Is Nothing Then
                Exit Sub
            End If
            ''相邻图元
            EditZJPC(type, fno, fid, V_dFrompt, newpno, rtnPs)


        End If
    End Sub

    ''' <summary>
    ''' 根据左边距和右边距重绘周边单槽
    ''' </summary>
    ''' <param name="len1">左边距</param>
    ''' <param name="len2">右边距</param>
    ''' <param name="type">表对应的type</param>
    Private Sub ReDrawZJDPC(ByVal fno As Integer, ByVal fid As Integer, ByVal len1 As Integer, ByVal len2 As Integer, _
                          ByVal type As Integer)
        '首先获取图元，判断其是直线图元还是弧形图元
        Dim objDoor As GraphicsBlock
        objDoor = CadObj.GetObjValue(fno, fid)
        Dim pFrom As New PointDouble
        If TypeOf objDoor Is PolyLineBlock Then
            Dim rtnPs() As PointDouble = Nothing
            Dim ps() As PointDouble = CType(objDoor, PolyLineBlock).ps
            Dim pDoorno As Integer
            Dim RefPfid() As Integer = Nothing
            ' This has the same id check and flow as ReDrawZJLPC.
            GetZJPCPfid(fno, fid, pDoorno, RefPfid)
            If RefPfid Is Nothing OrElse RefPfid.Length < 2 Then
                Exit Sub
            End If
            pFrom = ps(1)

            Dim V_dFrompt As Double
            Dim newpno As Integer

            ' GetZJDPCps builds the points; a Nothing result stops the redraw before EditZJPC.
            GetZJDPCps(pFrom, pDoorno, RefPfid(0), RefPfid(1), len1, len2, _
                       rtnPs, V_dFrompt, newpno, type)

            If rtnPs Is Nothing Then
                Exit Sub
            End If
            ''相邻图元
            EditZJPC(type, fno, fid, V_dFrompt, newpno, rtnPs)


        End If
    End Sub

#End Region

End Class
