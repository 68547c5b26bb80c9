' Places door, window, opening and bay-window components onto walls from text labels. Each label's
' caption is matched against the public component names for its type in the database, the nearest
' matching wall is searched around the label, and the component geometry is appended on that wall.
' Callers run Init to resolve this paper's layer numbers, SetCol to hand over the label
' collections and the mark layers, then MCDChangle, which runs textSelectWall once per type.
' textSelectWall uses GetTheWALL and GetWallPointd to pick the wall and a point on it, and
' GetMcdPt with GetWH to shift that point by half the component width. Before the inherited
' SetDoorPS or SetDoorArc and Apend calls, it sets the inherited LockFno, LockFid, LockLine and
' flag.
Imports CadLib
Imports Func
Imports System.Math

Public Class MCDChangleClass
    Inherits SetMCDClass
    ''' <summary>
    ''' Paper id passed to GetRealCNO in Init and used as a filter in the instance-component query,
    ''' so it must be set before Init and MCDChangle.
    ''' </summary>
    Public paperid As Integer
    ''' <summary>
    ''' mCol, cCol, dCol and pcCol hold the door, window, opening and bay-window labels; each item
    ''' is read as a gjfnofid giving a label's layer number and id.
    ''' </summary>
    Dim mCol As Collection
    Dim cCol As Collection
    Dim dCol As Collection
    Dim pcCol As Collection
    ''' <summary>
    ''' Layer numbers searched for marks lying inside a wall's area; a wall with nothing on any of
    ''' these layers is never chosen.
    ''' </summary>
    Dim leFnoCol As Collection
    ''' <summary>
    ''' Wall layer number resolved in Init; every wall search here uses it, so Init must run before
    ''' MCDChangle.
    ''' </summary>
    Dim wFno As Integer
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Resolves the real layer numbers for this paper and prepares the two named layers; depends on
    ''' paperid already being set.
    ''' </summary>
    Public Overrides Sub Init()
        RealMCNO = GetRealCNO(paperid, DoorClass.MCNO)
        RealMCNO1 = GetRealCNO(paperid, DoorClass.MCNO1)
        RealMFCNO = GetRealCNO(paperid, DoorClass.MFCNO)
        wFno = GetRealCNO(paperid, WallClass.QCNO)
        InitLayer("门窗洞", paperid)
        InitLayer("临时图层", paperid)
    End Sub

    ''' <summary>
    ''' Stores the collection references as given; a Nothing label collection is tolerated later,
    ''' because textSelectWall skips it.
    ''' </summary>
    Public Sub SetCol(ByVal mcol As Collection, ByVal cCol As Collection, ByVal dcol As Collection, ByVal pcCol As Collection, ByVal fnos As Collection)
        Me.mCol = mcol
        Me.cCol = cCol
        Me.dCol = dcol
        Me.pcCol = pcCol
        Me.leFnoCol = fnos
    End Sub
    ''' <summary>
    ''' Handles the four types in a fixed order, doors first and bay windows last, each with the
    ''' type name used in the database queries.
    ''' </summary>
    Public Sub MCDChangle()
        textSelectWall(mCol, "门")
        textSelectWall(cCol, "窗")
        textSelectWall(dCol, "洞")
        textSelectWall(pcCol, "飘窗")
    End Sub

    ''' <summary>
    ''' For each label of one type, resolves its instance component, finds the wall near it,
    ''' computes insertion points on that wall and appends the component geometry.
    ''' </summary>
    Public Sub textSelectWall(ByVal col As Collection, ByVal str As String)
        If col Is Nothing Then Exit Sub
        If col.Count = 0 Then Exit Sub
        Dim fid As Integer
        Dim insType As Integer
        Dim wallPoint As PointDouble

        Dim lp As New GraphyRec
        Dim cpt_caption As New Collection
        Dim ins_cptCol As New Collection
        ' Both lookups are loaded once per call: captions map to public ids, and public ids (as
        ' strings) map to this paper's instance ids.
        GetPub_Data(cpt_caption, str)
        Getins_Data(ins_cptCol, str)
        For i As Integer = 1 To col.Count
            Dim bRtn As Boolean = False
            Dim t1 As gjfnofid = col.Item(i)
            Dim txt As TextObjectBlock
            txt = CadObj.GetObjValue(t1.fno, t1.fid)
            CadObj.GetRecByfid(t1.fno, t1.fid, lp)

            Dim cptid As Integer
            ' A label whose caption is not a public name for this type is skipped without any
            ' action.
            If cpt_caption.Contains(lp.caption) Then
                cptid = cpt_caption(lp.caption)
                If ins_cptCol.Contains(CStr(cptid)) Then
                    insType = ins_cptCol(CStr(cptid))
                Else
                    ' When the paper has no instance for this public id yet, AddInsCpt is called,
                    ' and the insType value is cached under the id so later labels with the same
                    ' caption reuse it.
                    AddCptClass.AddInsCpt(insType, paperid, cptid)

                    ins_cptCol.Add(insType, CStr(cptid))
                End If
                Dim fnos As Integer() = Nothing
                Dim mbr As New MBRVar
                LayerObjectClass.GetMbrValue(txt, mbr)
                ' The width is passed to GetTheWALL, where GetWallPointd decides whether to offset
                ' the point by half of it.
                Dim mcdWidth As Integer = GraphySizeClass.GetDoorWidth(insType)

                Dim k As Integer
                ' The search box grows by 100 units on every side per step. At k = 0 it is the
                ' label's own box; at k = 20 it is widened by 2000 on each side. The first step
                ' where GetTheWALL accepts a wall ends the search.
                For k = 0 To 20 Step 1

                    fnos = Nothing
                    CadObj.GetLayerObj(wFno, mbr.XMin - 100 * k, mbr.YMin - 100 * k, mbr.XMax + 100 * k, mbr.YMax + 100 * k, fnos, True)
                    If fnos Is Nothing Then Continue For

                    If GetTheWALL(fnos, txt, fid, mcdWidth, str, wallPoint) Then
                        bRtn = True
                        Exit For
                    End If
                Next
                ' A label with no accepted wall within the largest box is left unplaced.
                If Not bRtn Then Continue For
                Dim lineObj As GraphicsBlock

                lineObj = CadObj.GetObjValue(wFno, fid)
                ' The inherited lock fields and flag are filled here for the placement calls that
                ' follow in both branches.
                LockFno = wFno
                LockFid = fid

                flag = 1

                If TypeOf (lineObj) Is PolyLineBlock Then

                    Dim op As PointDouble() = Nothing

                    ' The wall line is taken from the first two polyline vertices, and GetMcdPt
                    ' may move wallPoint half the component width along it.
                    ReDim LockLine(1)
                    LockLine(0) = CType(lineObj, PolyLineBlock).ps(0)
                    LockLine(1) = CType(lineObj, PolyLineBlock).ps(1)
                    GetMcdPt(wallPoint, LockLine(0), LockLine(1), insType)
                    SetDoorPS(wallPoint, flag, op, str, insType)
                    ' Each type needs a minimum number of points. A Nothing result leaves the
                    ' label loop, so later labels of this type are not placed, and a too-short
                    ' array returns from the whole method.
                    Select Case (str)
                        Case "门"
                            If op Is Nothing Then Exit For
                            If op.Length < 3 Then Return
                            ' Doors come back with exactly three points for ApendM; any longer
                            ' array is handled by ApendM1.
                            If op.Length = 3 Then
                                ApendM(insType, op)
                            Else
                                ApendM1(insType, op)
                            End If
                        Case "窗", "洞"
                            If op Is Nothing Then Exit For
                            ' Windows and openings need at least 10 points on a straight wall,
                            ' while the arc branch below accepts 8.
                            If op.Length < 10 Then Return
                            ApendCD(insType, op)
                        Case "飘窗"
                            If op Is Nothing Then Exit For
                            If op.Length < 14 Then Return
                            ApendPc(insType, LockFno, LockFid, flag, op)

                    End Select
                Else

                    Dim op As PointDouble() = Nothing

                    ' Any wall that is not a PolyLineBlock is handled as an arc here, with LockArc
                    ' supplying the circle's origin and radius for the Apend calls.
                    SetDoorArc(wallPoint, flag, op, str, insType)
                    Select Case (str)
                        Case "门"
                            If op Is Nothing Then Exit For
                            If op.Length < 3 Then Return
                            If op.Length = 3 Then
                                ApendArcM(LockArc.OriginPt, LockArc.Radius, insType, op)
                            Else
                                ApendArcM1(LockArc.OriginPt, LockArc.Radius, insType, op)
                            End If
                        Case "窗", "洞"
                            If op Is Nothing Then Exit For
                            If op.Length < 8 Then Return
                            ApendArcCD(LockArc.OriginPt, LockArc.Radius, insType, op)
                        Case "飘窗"
                            If op Is Nothing Then Exit For
                            If op.Length < 14 Then Return
                            ApendArcPC(LockArc.OriginPt, LockArc.Radius, insType, op)
                    End Select
                End If
            End If

        Next

    End Sub
    ''' <summary>
    ''' Picks, among the wall ids found by the box search, the one nearest the label's insertion
    ''' point, then asks GetWallPointd for the placement point; returns False if no candidate
    ''' qualifies or if GetWallPointd finds no mark.
    ''' </summary>
    Private Function GetTheWALL(ByVal fids As Integer(), ByVal text As TextObjectBlock, ByRef fid As Integer, ByVal mcdWidth As Integer, ByVal mcdtype As String, ByRef p As PointDouble) As Boolean
        Dim mbr As New MBRVar
        Dim rlen As Double
        Dim isHave As Boolean = False
        Dim jjfid As Integer
        Dim jjlen As Double

        Dim tpt As New PointDouble(text.X, text.Y)

        For i = 0 To fids.Length - 1
            Dim obj As GraphicsBlock
            obj = CadObj.GetObjValue(wFno, fids(i))
            Dim wobj As GraphicsBlock
            wobj = GetWallAreaObj(wFno, fids(i))
            ' Walls for which no area outline can be built are not candidates.
            If wobj Is Nothing Then Continue For
            LayerObjectClass.GetMbrValue(wobj, mbr)

            Dim fnos As Integer() = Nothing

            ' Only the first mark layer with objects in the wall's area is kept; if no layer has
            ' any, the wall is dropped.
            For j As Integer = 1 To leFnoCol.Count
                CadObj.GetLayerObj(leFnoCol(j), mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fnos, True)
                If fnos IsNot Nothing AndAlso fnos.Length <> 0 Then Exit For
            Next

            If fnos Is Nothing OrElse fnos.Length = 0 Then Continue For

            If TypeOf (obj) Is PolyLineBlock Then
                Dim ag As Double = GetLineAngle(CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1))
                ' A straight wall qualifies only when its direction matches 360 minus the text
                ' angle, and its distance is the shortest distance from the label to the segment.
                If ComponentMath.IsSameAngle(ag, 360 - text.Angle) = False Then Continue For
                rlen = GetMinPtToLine(tpt, CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1))
            Else
                Dim origin As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim r As Double = GetRadiusByMbr(obj.DblMbr)
                ' Arc walls use the radial gap: a label 500 from the origin of a radius-400 arc
                ' gives |400 − 500| = 100.
                Dim dis As Double = Math.Abs(r - CalcDistance(New PointDouble(text.X, text.Y), origin))
                rlen = dis
            End If
            ' The nearest candidate wins and ties keep the earlier one; jjfid is an index into
            ' fids, converted to the wall id below.
            If isHave = False Then
                jjlen = rlen
                jjfid = i
                isHave = True

            ElseIf rlen < jjlen Then
                jjlen = rlen
                jjfid = i
            End If
        Next


        If isHave Then
            fid = fids(jjfid)
            GetTheWALL = GetWallPointd(wFno, fid, tpt, mcdWidth, mcdtype, p)
            Exit Function
        End If
        GetTheWALL = False
    End Function

    ''' <summary>
    ''' Finds a placement point from marks lying on the wall. On a straight wall it returns the
    ''' middle of the mark that spans the label's foot point; on an arc wall it returns the
    ''' mid-angle point of a mark arc. p is left unchanged when no mark matches.
    ''' </summary>
    Private Sub GetWallPointd1(ByVal wfno As Integer, ByVal wfid As Integer, ByVal textpt As PointDouble, ByRef p As PointDouble)


        Dim mbr As New MBRVar
        Dim obj As GraphicsBlock = CadObj.GetObjValue(wfno, wfid)
        Dim wobj As GraphicsBlock
        wobj = GetWallAreaObj(wfno, wfid)
        LayerObjectClass.GetMbrValue(wobj, mbr)
        If TypeOf (obj) Is PolyLineBlock Then
            Dim pt1 As New PointDouble
            Dim pt2 As New PointDouble
            obj.GetBegEndPoint(pt1, pt2)
            Dim nPt As New PointDouble

            ' nPt is the foot of the perpendicular from the label onto the wall line, and each
            ' mark is tested against it.
            nPt = NormalLineInterSect(textpt, pt1, pt2)
            For i = 1 To leFnoCol.Count
                Dim fnos As Integer()
                Dim lpObj As GraphicsBlock
                Dim fno As Integer = leFnoCol.Item(i)

                fnos = Nothing
                CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fnos, True)
                If fnos Is Nothing Then Continue For

                For j As Integer = 0 To fnos.Length - 1
                    lpObj = CadObj.GetObjValue(fno, fnos(j))
                    If TypeOf (lpObj) Is PolyLineBlock Then

                        Dim p1 As New PointDouble, p2 As New PointDouble
                        lpObj.GetBegEndPoint(p1, p2)
                        If IsBreakLine(p1, p2, nPt) Then
                            p.X = (p1.X + p2.X) / 2
                            p.Y = (p1.Y + p2.Y) / 2
                            Exit Sub
                        End If
                    ElseIf TypeOf (lpObj) Is ArcBlock Then

                        Dim p1 As New PointDouble, p2 As New PointDouble
                        lpObj.GetBegEndPoint(p1, p2)
                        ' An arc mark counts only if one of its ends lies on the wall segment;
                        ' both ends are projected onto the wall, and the midpoint of the
                        ' projections is taken when nPt falls between them.
                        If IsOnSect(p1, pt1, pt2) OrElse IsOnSect(p2, pt1, pt2) Then
                            Dim np1 As New PointDouble, np2 As New PointDouble
                            np1 = NormalLineInterSect(p1, pt1, pt2)
                            np2 = NormalLineInterSect(p2, pt1, pt2)
                            If IsBreakLine(np1, np2, nPt) Then
                                p.X = (np1.X + np2.X) / 2
                                p.Y = (np1.Y + np2.Y) / 2
                                Exit Sub
                            End If
                        End If

                    End If
                Next
            Next
            Exit Sub

        ElseIf TypeOf (obj) Is ArcBlock Then
            Dim pOr As PointDouble = GetOriginPtByMbr(obj.DblMbr)
            Dim r As Double = GetRadiusByMbr(obj.DblMbr)
            ' Arc angles are turned into the 360-minus form used throughout, with the end angle
            ' becoming the start, before building the end points.
            Dim st As Double = 360 - CType(obj, ArcBlock).EndAng
            Dim en As Double = 360 - CType(obj, ArcBlock).StartAng
            Dim p1 As PointDouble = GetExtendPt(pOr, st, r)
            Dim p2 As PointDouble = GetExtendPt(pOr, en, r)
            Dim mPt As New PointDouble
            mPt = GetExtendPt(pOr, textpt, r)
            For i = 1 To leFnoCol.Count
                Dim fnos As Integer()
                Dim lpObj As GraphicsBlock
                Dim fno As Integer = leFnoCol.Item(i)

                fnos = Nothing
                CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fnos, True)
                If fnos Is Nothing Then Continue For


                For j As Integer = 0 To fnos.Length - 1
                    lpObj = CadObj.GetObjValue(fno, fnos(j))
                    If TypeOf (lpObj) Is PolyLineBlock Then Continue For
                    If TypeOf (lpObj) Is ArcBlock Then
                        Dim lpOr As PointDouble = GetOriginPtByMbr(lpObj.DblMbr)
                        Dim lpr As Double = GetRadiusByMbr(lpObj.DblMbr)
                        Dim lps As Double = 360 - CType(lpObj, ArcBlock).EndAng
                        Dim lpEn As Double = 360 - CType(lpObj, ArcBlock).StartAng
                        ' When the wall arc contains the mark arc and mPt lies on the mark, p
                        ' becomes the mark point at the mean of its two angles.
                        If IsArcContainArc(pOr, r, st, en, lpOr, lpr, lps, lpEn) Then
                            If IsOnArc(mPt, lpOr, lpr, lps, lpEn, 1) Then

                                Dim lpp1 As PointDouble = GetExtendPt(lpOr, (lps + lpEn) / 2, lpr)
                                p = lpp1

                                Exit Sub

                            End If

                        Else

                            Dim lpend1 As New PointDouble, lpend2 As New PointDouble
                            lpObj.GetBegEndPoint(lpend1, lpend2)

                            ' Otherwise the mark counts only if one of its ends lies on the wall
                            ' arc; the span is recomputed from the projected ends and mPt is
                            ' tested against it.
                            If IsOnArc(lpend1, pOr, r, st, en, 1) OrElse IsOnArc(lpend2, pOr, r, st, en, 1) Then

                                Dim np1 As PointDouble = GetExtendPt(lpOr, lpend1, lpr)
                                Dim np2 As PointDouble = GetExtendPt(lpOr, lpend2, lpr)
                                Dim lpst As Double = 0
                                Dim lpEt As Double = 0
                                LayerObjectClass.GetBegEndPtAngle(np1, np2, CType(obj, ArcBlock), lpst, lpEt)
                                If IsOnArc(mPt, lpOr, lpr, lpst, lpEt, 1) Then

                                    Dim lpp1 As PointDouble = GetExtendPt(lpOr, (lpst + lpEt) / 2, lpr)
                                    p = lpp1

                                    Exit Sub

                                End If
                            End If
                        End If
                    End If

                Next

            Next
            Exit Sub
        End If


    End Sub

    ''' <summary>
    ''' Returns True with p set when any mark lies in the wall's area. Unlike GetTheWALL, it scans
    ''' every mark layer and keeps the mark nearest the label.
    ''' </summary>
    Private Function GetWallPointd(ByVal wfno As Integer, ByVal wfid As Integer, ByVal textpt As PointDouble, ByVal mcdWidth As Integer, ByVal mcdtype As String, ByRef p As PointDouble) As Boolean

        Dim spt As New PointDouble, ept As New PointDouble
        Dim wobj As GraphicsBlock
        wobj = CadObj.GetObjValue(wfno, wfid)
        wobj.GetBegEndPoint(spt, ept)
        Dim ag As Double
        Dim lpflag As Boolean
        Dim lpfno As Integer

        Dim lpfid As Integer
        Dim lpdis As Double
        Dim mbr As New MBRVar
        Dim wobjs As GraphicsBlock
        wobjs = GetWallAreaObj(wfno, wfid)
        LayerObjectClass.GetMbrValue(wobjs, mbr)
        lpflag = False
        For j = 1 To leFnoCol.Count
            Dim fnos As Integer()
            Dim lpObj As GraphicsBlock
            Dim fno As Integer = leFnoCol.Item(j)
            fnos = Nothing
            CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fnos, True)
            If fnos Is Nothing Then Continue For

            For i As Integer = 0 To fnos.Length - 1
                lpObj = CadObj.GetObjValue(fno, fnos(i))
                If TypeOf (lpObj) Is PolyLineBlock Then
                    Dim p1 As New PointDouble, p2 As New PointDouble
                    lpObj.GetBegEndPoint(p1, p2)
                    ' Straight marks count only on a straight wall, only when parallel to it, and
                    ' only when the label's foot point falls inside the mark.
                    If Not TypeOf (wobj) Is PolyLineBlock Then Continue For
                    If Not ComponentMath.IsParallel(spt, ept, p1, p2) Then Continue For
                    Dim fpt As PointDouble = NormalLineInterSect(textpt, p1, p2)

                    If Not IsBreakLine(p1, p2, fpt) Then Continue For
                    ag = GetMinPtToLine(textpt, p1, p2)
                ElseIf TypeOf (lpObj) Is ArcBlock Then
                    Dim cpt(1) As PointDouble

                    Dim origin As PointDouble = GetOriginPtByMbr(lpObj.DblMbr)
                    Dim r As Double = GetRadiusByMbr(lpObj.DblMbr)
                    GetArcTowPs(origin, r, 360 - CType(lpObj, ArcBlock).EndAng, 360 - CType(lpObj, ArcBlock).StartAng, cpt)

                    ' Arc marks are measured from the label to their nearer end point, and union
                    ' marks through GetMinLen.
                    ag = System.Math.Min(CalcDistance(textpt, cpt(0)), CalcDistance(textpt, cpt(1)))
                ElseIf TypeOf (lpObj) Is UnionBlock Then
                    ag = GetMinLen(textpt, CType(lpObj, UnionBlock))
                End If

                ' The first measured mark seeds the minimum, and equal distances keep the mark
                ' found first.
                If Not lpflag Then
                    lpfid = fnos(i)
                    lpfno = fno
                    lpdis = ag
                    lpflag = True
                Else
                    If ag < lpdis Then
                        lpfno = fno
                        lpfid = fnos(i)
                        lpdis = ag

                    End If
                End If
            Next
        Next


        If lpflag Then
            Dim wallObj As GraphicsBlock = CadObj.GetObjValue(lpfno, lpfid)
            Dim obj As GraphicsBlock
            ' For a union mark, only its first member (data is 1-based) drives the placement.
            If TypeOf (wallObj) Is UnionBlock Then
                obj = CType(wallObj, UnionBlock).data(1)
            Else
                obj = wallObj
            End If

            If TypeOf (wobj) Is PolyLineBlock Then
                If TypeOf (obj) Is PolyLineBlock Then
                    ' A straight mark on a straight wall gives p as the foot of the perpendicular
                    ' from the mark's centre onto the wall line.
                    Dim pOr As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                    p = NormalLineInterSect(pOr, CType(wobj, PolyLineBlock).ps(0), CType(wobj, PolyLineBlock).ps(1))


                Else
                    Dim p1 As New PointDouble, p2 As New PointDouble
                    obj.GetBegEndPoint(p1, p2)

                    ' An arc mark on a straight wall anchors at its end lying on the wall. For
                    ' example, with the wall on the x axis, p1 = (1000,0) and p2 = (1900,900), the
                    ' projection np = (1900,0) points back at 180°, so a width of 900 gives p =
                    ' (550,0).
                    If IsOnLine(p1, spt, ept) Then


                        ' Components narrower than 1500 are centred half a width from the mark
                        ' end; wider ones use the end point itself.
                        If mcdWidth < 1500 Then
                            Dim np As PointDouble = NormalLineInterSect(p2, spt, ept)
                            Dim lpangle As Double = GetLineAngle(np, p1)
                            p = GetExtendPt(p1, lpangle, mcdWidth / 2)

                        Else
                            p = p1
                        End If

                    Else

                        If mcdWidth < 1500 Then
                            Dim np As PointDouble = NormalLineInterSect(p1, spt, ept)
                            Dim lpangle As Double = GetLineAngle(np, p2)
                            p = GetExtendPt(p2, lpangle, mcdWidth / 2)

                        Else
                            p = p2
                        End If

                    End If
                End If

                Return True
            End If


            ' On an arc wall, p is the point on the wall circle in the direction from the wall's
            ' origin toward the mark's centre, for any mark type.
            Dim pOr1 As PointDouble = GetOriginPtByMbr(obj.DblMbr)
            Dim pOr2 As PointDouble = GetOriginPtByMbr(wobj.DblMbr)
            Dim r2 As Double = GetRadiusByMbr(wobj.DblMbr)
            Dim ag2 As Double = GetLineAngle(pOr2, pOr1)
            p = GetExtendPt(pOr2, ag2, r2)
        End If
        Return lpflag
    End Function
    ''' <summary>
    ''' Shortest distance from the label to any member of a union: segment distance for polylines
    ''' and nearer end point for arcs. An empty union yields 0.
    ''' </summary>
    Private Function GetMinLen(ByVal textpt As PointDouble, ByVal union As UnionBlock) As Double
        Dim lflag As Boolean
        Dim lplen, lpolen As Double
        For i = 1 To union.data.Count
            Dim obj As GraphicsBlock
            obj = union.data(i)
            If TypeOf (obj) Is PolyLineBlock Then
                lplen = GetMinPtToLine(textpt, CType(obj, PolyLineBlock).ps(0), CType(obj, PolyLineBlock).ps(1))
            ElseIf TypeOf (obj) Is ArcBlock Then
                Dim cpt(1) As PointDouble

                Dim origin As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim r As Double = GetRadiusByMbr(obj.DblMbr)
                GetArcTowPs(origin, r, 360 - CType(obj, ArcBlock).EndAng, 360 - CType(obj, ArcBlock).StartAng, cpt)

                lplen = System.Math.Min(CalcDistance(textpt, cpt(0)), CalcDistance(textpt, cpt(1)))
            End If
            If Not lflag Then
                lpolen = lplen
                lflag = True
            Else
                If lplen < lpolen Then lpolen = lplen
            End If
        Next

        Return lpolen
    End Function

    ''' <summary>
    ''' Computes the chord between the arc's two end points, drops a perpendicular from the origin
    ''' onto it and extends that direction to the radius, giving an arc point on the chord's
    ''' bisector.
    ''' </summary>
    Private Sub GetArcZPT(ByVal obj As ArcBlock, ByRef pt As PointDouble)


        Dim origin As PointDouble = GetOriginPtByMbr(obj.DblMbr)
        Dim r As Double = GetRadiusByMbr(obj.DblMbr)
        Dim st As Double = 360 - obj.EndAng
        Dim en As Double = 360 - st

        Dim cpt As PointDouble() = Nothing
        GetArcTowPs(origin, r, st, en, cpt)
        Dim pz As PointDouble
        pz = NormalLineInterSect(origin, cpt(0), cpt(1))
        Dim lpAngle As Double = GetLineAngle(origin, pz)
        pt = GetExtendPt(origin, lpAngle, r)

    End Sub
    ''' <summary>
    ''' Builds a map from public component name to public id for one type. On a failed or empty
    ''' query the collection stays empty, so every label of that type is skipped.
    ''' </summary>
    Private Sub GetPub_Data(ByRef col As Collection, ByVal str As String)
        col = New Collection

        Dim lsSql As String

        lsSql = "select b.id ,b.name  from pub_cpt_class a ,pub_cpt_item b where a.typename =? and a.id =b.pid "
        Dim ds As DataSet = Nothing

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(str)
        If g_db.QueryInterfacePara(lsSql, ds, "查询公共构件名称出错！") = False Then
            Exit Sub
        End If

        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' When two items share a name, the first row keeps the key and later ones are ignored.
            If col.Contains(ds.Tables(0).Rows(i)(1)) Then Continue For

            col.Add(ds.Tables(0).Rows(i)(0), ds.Tables(0).Rows(i)(1))

        Next

    End Sub
    ''' <summary>
    ''' Builds a map from public id to this paper's instance id for one type; textSelectWall reads
    ''' it with the public id converted to a string.
    ''' </summary>
    Private Sub Getins_Data(ByRef col As Collection, ByVal str As String)
        col = New Collection
        Dim lsSql As String = "select c.id ,b.id  from pub_cpt_class a ,pub_cpt_item b ,ins_cpt_item c where a.typename =? and c .pid=?  and b.id=c.pub_id"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(str)
        g_db.SqlParameters.Add(paperid)
        If g_db.QueryInterfacePara(lsSql, ds, "查询公共构件名称出错！") = False Then
            Exit Sub
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Exit Sub
        End If
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            If col.Contains(ds.Tables(0).Rows(i)(1)) Then Continue For

            col.Add(ds.Tables(0).Rows(i)(0), ds.Tables(0).Rows(i)(1))

        Next
    End Sub
    ''' <summary>
    ''' Returns one more than the largest instance id, or 1 when the query fails or the table is
    ''' empty (a NULL maximum).
    ''' </summary>
    Private Function GetNextIns_cpt_item_id() As Integer
        Dim lsSql As String
        lsSql = "select max(id) from ins_cpt_item"
        Dim ds As DataSet = Nothing
        g_db.SqlParameters.Clear()
        If g_db.QueryInterfacePara(lsSql, ds, "查询公共构件名称出错！") = False Then
            Return 1

        End If
        If ds Is Nothing OrElse IsDBNull(ds.Tables(0).Rows(0)(0)) Then
            Return 1
        End If
        Dim rtn As Integer = CInt(ds.Tables(0).Rows(0)(0)) + 1
        ds.Dispose()
        ds = Nothing
        Return rtn
    End Function
    ''' <summary>
    ''' Builds a wall's area outline from three layers sharing one fid: wfno, wfno + 1 and wfno + 2.
    ''' Any missing object or unset end point yields Nothing.
    ''' </summary>
    Public Function GetWallAreaObj1(ByVal wfno As Integer, ByVal fid As Integer) As GraphicsBlock

        Dim wobj As GraphicsBlock
        wobj = CadObj.GetObjValue(wfno, fid)
        If wobj Is Nothing Then Return Nothing
        Dim spt As New PointDouble, ept As New PointDouble

        wobj.GetBegEndPoint(spt, ept)
        If IsPtDblNothing(spt) Or IsPtDblNothing(ept) Then Return Nothing
        Dim wobjwp As GraphicsBlock
        wobjwp = CadObj.GetObjValue(wfno + 1, fid)
        If wobjwp Is Nothing Then Return Nothing
        Dim wspt As New PointDouble, wept As New PointDouble
        wobjwp.GetBegEndPoint(wspt, wept)
        If IsPtDblNothing(wspt) Or IsPtDblNothing(wept) Then Return Nothing
        Dim wobjyp As GraphicsBlock
        wobjyp = CadObj.GetObjValue(wfno + 2, fid)
        If wobjyp Is Nothing Then Return Nothing
        Dim spts As New PointDouble, epts As New PointDouble
        wobjyp.GetBegEndPoint(spts, epts)
        If IsPtDblNothing(spts) Or IsPtDblNothing(epts) Then Return Nothing

        If TypeOf (wobjwp) Is PolyLineBlock Then
            ' A closed ring of seven points: along the wfno + 1 line, across to the wfno end, to
            ' the wfno + 2 end, back to its start, to the wfno start, and closing on the first
            ' point.
            Dim wPts(6) As PointDouble
            wPts(0) = wspt
            wPts(1) = wept
            wPts(2) = ept
            wPts(3) = epts
            wPts(4) = spts
            wPts(5) = spt
            wPts(6) = wPts(0)
            Dim lpObj As GraphicsBlock
            lpObj = LayerObjectClass.ConstructGraphy(wPts)
            Return lpObj

        ElseIf TypeOf (wobjwp) Is ArcBlock Then
            ' For curved walls the outline combines the two arcs with four connecting segments,
            ' two at each end.
            Dim lpObj(3) As PolyLineBlock
            Dim arcObj(1) As ArcBlock
            lpObj(0) = LayerObjectClass.ConstructGraphy(wspt, spt)
            lpObj(1) = LayerObjectClass.ConstructGraphy(spt, spts)
            lpObj(2) = LayerObjectClass.ConstructGraphy(wept, ept)
            lpObj(3) = LayerObjectClass.ConstructGraphy(ept, epts)
            arcObj(0) = wobjwp
            arcObj(1) = wobjyp
            Dim lp As GraphicsBlock
            lp = LayerObjectClass.ConstructGraphy(lpObj, arcObj)
            Return lp
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Moves p half the component width along the wall line, toward or away from an end depending
    ''' on the end-point distances. For example, with pt1 = (0,0), pt2 = (3000,0), p = (1000,0) and
    ''' width 800, pp1 = (1400,0) and pp2 = (600,0); yy2 = 600 is less than yy3 = 2400, so p becomes
    ''' (600,0).
    ''' </summary>
    Private Sub GetMcdPt(ByRef p As PointDouble, ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal ins_id As Integer)

        Dim ag As Double

        ag = GetLineAngle(pt1, pt2)

        Dim lp As Integer

        GetWH(ins_id, lp)

        Dim pp1 As PointDouble
        Dim pp2 As PointDouble
        pp1 = GetExtendPt(p, ag, lp * 0.5)
        pp2 = GetExtendPt(p, ag + 180, lp * 0.5)


        Dim yy As Double

        Dim yy1 As Double
        Dim yy2 As Double
        Dim yy3 As Double

        yy = CalcDistance(pp1, pt1)

        yy1 = CalcDistance(pp1, pt2)
        yy2 = CalcDistance(pp2, pt1)
        yy3 = CalcDistance(pp2, pt2)

        ' p changes only when both shifted points still lie on the segment; otherwise it is kept
        ' as passed in.
        If IsOnSect(pp1, pt1, pt2) And IsOnSect(pp2, pt1, pt2) Then
            If yy < yy2 Then
                If yy < yy1 Then
                    p = pp1
                Else
                    p = pp2
                End If
            ElseIf yy2 < yy3 Then
                p = pp2
            Else
                p = pp1
            End If
        End If

    End Sub

    ''' <summary>
    ''' Gives the component width from its stored size list, or 0 when there is no list or when
    ''' neither rule below applies.
    ''' </summary>
    Public Sub GetWH(ByVal type As Integer, ByRef width As Integer)
        Dim t As Integer
        width = 0
        Dim wh() As Integer = Nothing
        DBOperationClass.GetMapInfoSize(type, wh)


        If wh Is Nothing Then Exit Sub
        ' Lists of length 1, 2 or 4 always take their first value.
        If wh.Length = 1 Then
            width = wh(0)
            Exit Sub
        End If
        If wh.Length = 2 Then
            width = wh(0)
            Exit Sub
        End If
        If wh.Length = 4 Then
            width = wh(0)
            Exit Sub
        End If


        ' For other lengths the graphic type of the component's public id decides: types 46, 47,
        ' 58 and 59 take the first value, 60 to 63 the second, and any other type leaves 0.
        t = DBOperationClass.GetGraphytype(DBOperationClass.GetPubId(type))
        Select Case t
            Case 46, 47, 58, 59
                width = wh(0)
            Case 60 To 63
                width = wh(1)
            Case Else

        End Select

    End Sub

End Class
