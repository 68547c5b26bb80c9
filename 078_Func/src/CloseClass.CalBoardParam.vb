' Closes the loose ends of wall board lines and splits crossing PZXPs lines, working on the shared
' state LinkPsAngle, AllPs, DataPs, PZXPs and IsCheck. CalBoardParamByfids sets the call order:
' InitParam, then FindAllLineByfids, then CheckBoardLines. CheckBoardLines treats each point whose
' LinkPsAngle collection holds exactly one segment as a loose end, passes it to CheckBoard1 and,
' if needed, to CheckBoard3, and then runs CheckPZX. CheckPZX cuts crossing PZXPs lines at their
' intersection and registers every piece in DataPs, AllPs and LinkPsAngle. Check1 sends a loose
' end to CheckLine1 or CheckArc1, which look for the nearest crossing wall on layers fno+1 and
' fno+2 and pass it to UpOldData.
Imports CadLib.CadStructure
Imports CadLib
Imports SqlDB
Imports CadLib.LayerStruct

Partial Public Class CloseClass
    '所有点
    '所有线角度
    '所有数据建立的线集合
    '用ObjFids 获取墙板
    Public Sub CalBoardParamByfids(ByVal CadObj As CadCore, _
                                        ByVal fno As Integer, _
                                        ByVal fids() As Integer, _
                                         ByVal Gfno As Integer, _
                                          ByVal wfno As Integer)
        ' The order matters because CheckBoardLines reads LinkPsAngle and exits at once when it is
        ' Nothing, so it has to run after the two calls before it; gfno and wfno are only passed
        ' on to CheckBoard1 and CheckBoard3.
        Call InitParam()
        Call FindAllLineByfids(CadObj, fno, fids)
        Call CheckBoardLines(CadObj, fno, Gfno, wfno)
    End Sub
    '检验墙板
    Private Sub CheckBoardLines(ByVal CadObj As CadCore, _
                                    ByVal fno As Integer, _
                                        ByVal gfno As Integer, _
                                         ByVal wfno As Integer)
        ' With LinkPsAngle Nothing the early exit also skips CheckPZX at the end of this method,
        ' so no PZXPs line is split or registered.
        If LinkPsAngle Is Nothing Then Exit Sub
        Dim Angle As Angle
        Dim PtInt, i As Integer
        Dim ddpt, otherpt, Pt1, Pt2 As PointDouble
        ' LinkPsAngle is indexed in step with AllPs, and each entry is a Collection of Angle
        ' records; a point whose collection holds a single Angle touches only one segment and is
        ' treated as a loose end.
        For i = 0 To LinkPsAngle.Length - 1 Step 1
            If LinkPsAngle(i).Count = 1 Then
                ' VB Collection items start at 1, so Item(1) is the only entry here.
                Angle = LinkPsAngle(i).Item(1)
                ddpt = New PointDouble
                otherpt = New PointDouble
                Pt1 = Angle.LinePs1.Pt
                Pt2 = Angle.LinePs2.Pt
                '找出单点线不相交的另外一点
                If Math.Abs(GetLineAngle(Pt1, Pt2) - Angle.d) < 1 Then
                    ddpt = Pt2
                    otherpt = Pt1
                Else
                    ddpt = Pt1
                    otherpt = Pt2
                End If
                ' CheckBoard1 runs first. When it sets IsCheck to True the end counts as handled,
                ' and CheckBoard3 is used only when it did not.
                Call CheckBoard1(CadObj, fno, Angle, ddpt, otherpt, gfno, wfno)
                If IsCheck = False Then
                    Call CheckBoard3(CadObj, fno, Angle, ddpt, gfno, wfno)
                Else
                    ' IsCheck is cleared on both branches so that the next loose end starts
                    ' unflagged.
                    IsCheck = False
                    Continue For
                End If
                IsCheck = False
            End If
        Next

        '延伸配字线
        Call CheckPZX()
    End Sub

    '延伸配字线
    Private Sub CheckPZX()
        ' A Nothing array means there are no lines to split or register. Each line is compared
        ' with the lines after it. When two lines cross inside a segment, that segment is replaced
        ' by two pieces that meet at the crossing. Lines that nothing cuts go into DataPs whole.
        If PZXPs Is Nothing Then Exit Sub
        Dim data1 As New Data
        Dim data2 As New Data
        Dim Pt1, Pt2, ddpt, Pt21, Pt22 As PointDouble
        Dim find As Boolean
        Dim PtInt, i, j As Integer
        Dim ang As Angle
        ' The outer loop stops one short of the end because each line is compared only with later
        ' ones; the last element is handled after the loop.
        For i = 0 To PZXPs.Length - 2 '行号
            data1 = PZXPs(i)
            ' Index -2 marks a line that was already split as data2 for an earlier line; its
            ' pieces are in DataPs, so it is not added again.
            If data1.Index = -2 Then Continue For
            Pt1 = data1.LinePs1.Pt
            Pt2 = data1.LinePs2.Pt
            PtInt = 0
            j = 0
            For j = i + 1 To PZXPs.Length - 1
                data2 = PZXPs(j)
                If data2.Index = -2 Then
                    Continue For
                End If
                Pt21 = data2.LinePs1.Pt
                Pt22 = data2.LinePs2.Pt
                find = False
                ' ddpt is the crossing of the two lines, and IsLineLineBreak decides whether it
                ' counts as a break between these two segments.
                ddpt = GetTowLineIntersecPt(Pt1, Pt2, Pt21, Pt22)
                ' There are three outcomes. If ddpt is inside data1, data1 is split, and data2 is
                ' split too when ddpt is also inside it; the search for data1 then stops. If ddpt
                ' is inside data2 only, just data2 is split and the search goes on. If ddpt is an
                ' end of both lines, nothing changes.
                If IsLineLineBreak(Pt1, Pt2, Pt21, Pt22, ddpt) Then
                    '打断的
                    If IsSamePoint(Pt1, ddpt) = False AndAlso _
                            IsSamePoint(Pt2, ddpt) = False Then
                        '1个线段
                        data1.Index = DataPs.Count + 1
                        ' The index set just above is DataPs.Count + 1, so with 4 entries in
                        ' DataPs the first piece gets 5 and the second 6; both end points of a
                        ' piece carry the piece's index.
                        data1.LinePs1.Pt = Pt1
                        data1.LinePs1.Index = data1.Index
                        data1.LinePs2.Pt = ddpt
                        data1.LinePs2.Index = data1.Index
                        DataPs.Add(data1)
                        ' Each piece is registered twice: at its LinePs2 point with the
                        ' LinePs1-to-LinePs2 angle, and at its LinePs1 point with the reverse
                        ' angle. CheckBoardLines relies on this pairing to tell which end of a
                        ' single-link point is loose.
                        ang.Index = data1.Index
                        ang.LinePs1 = data1.LinePs1
                        ang.LinePs2 = data1.LinePs2
                        ang.d = GetLineAngle(data1.LinePs1.Pt, data1.LinePs2.Pt)
                        ' A point not yet in AllPs is appended. The index returned by Add is used
                        ' to grow LinkPsAngle with ReDim Preserve and give it a new Collection,
                        ' which keeps both lists the same length so that LinkPsAngle(PtInt) is in
                        ' range.
                        PtInt = AllPsIndexOf(AllPs, data1.LinePs2.Pt)
                        If PtInt = -1 Then
                            PtInt = AllPs.Add(data1.LinePs2.Pt)
                            ReDim Preserve LinkPsAngle(PtInt)
                            LinkPsAngle(PtInt) = New Collection
                        End If
                        LinkPsAngle(PtInt).Add(ang)

                        ang.d = GetLineAngle(data1.LinePs2.Pt, data1.LinePs1.Pt)
                        PtInt = AllPsIndexOf(AllPs, data1.LinePs1.Pt)
                        If PtInt = -1 Then
                            PtInt = AllPs.Add(data1.LinePs1.Pt)
                            ReDim Preserve LinkPsAngle(PtInt)
                            LinkPsAngle(PtInt) = New Collection
                        End If
                        LinkPsAngle(PtInt).Add(ang)
                        '2个线段
                        data1.Index = DataPs.Count + 1
                        ' The second piece reuses data1 and runs from Pt2 to the crossing, so both
                        ' pieces share ddpt and the same AllPs entry there.
                        data1.LinePs1.Pt = Pt2
                        data1.LinePs1.Index = data1.Index
                        data1.LinePs2.Pt = ddpt
                        data1.LinePs2.Index = data1.Index
                        DataPs.Add(data1)
                        ang.Index = data1.Index
                        ang.LinePs1 = data1.LinePs1
                        ang.LinePs2 = data1.LinePs2
                        ang.d = GetLineAngle(data1.LinePs1.Pt, data1.LinePs2.Pt)
                        PtInt = AllPsIndexOf(AllPs, data1.LinePs2.Pt)
                        If PtInt = -1 Then
                            PtInt = AllPs.Add(data1.LinePs2.Pt)
                            ReDim Preserve LinkPsAngle(PtInt)
                            LinkPsAngle(PtInt) = New Collection
                        End If
                        LinkPsAngle(PtInt).Add(ang)

                        ang.d = GetLineAngle(data1.LinePs2.Pt, data1.LinePs1.Pt)
                        PtInt = AllPsIndexOf(AllPs, data1.LinePs1.Pt)
                        If PtInt = -1 Then
                            PtInt = AllPs.Add(data1.LinePs1.Pt)
                            ReDim Preserve LinkPsAngle(PtInt)
                            LinkPsAngle(PtInt) = New Collection
                        End If
                        LinkPsAngle(PtInt).Add(ang)

                        ' find = True ends the inner loop once data2 has been handled, so data1 is
                        ' split only at the first later line that crosses inside it.
                        find = True
                        ' data2 is split only when the crossing is inside it too. If ddpt is one
                        ' of its ends, data2 stays unmarked and is added later as its own data1 or
                        ' as the last element.
                        If IsSamePoint(Pt21, ddpt) = False AndAlso _
                            IsSamePoint(Pt22, ddpt) = False Then
                            '1个线段
                            data2.Index = DataPs.Count + 1
                            data2.LinePs1.Pt = Pt21
                            data2.LinePs1.Index = data2.Index
                            data2.LinePs2.Pt = ddpt
                            data2.LinePs2.Index = data2.Index
                            DataPs.Add(data2)
                            ang.Index = data2.Index
                            ang.LinePs1 = data2.LinePs1
                            ang.LinePs2 = data2.LinePs2
                            ang.d = GetLineAngle(data2.LinePs1.Pt, data2.LinePs2.Pt)
                            PtInt = AllPsIndexOf(AllPs, data2.LinePs2.Pt)
                            If PtInt = -1 Then
                                PtInt = AllPs.Add(data2.LinePs2.Pt)
                                ReDim Preserve LinkPsAngle(PtInt)
                                LinkPsAngle(PtInt) = New Collection
                            End If
                            LinkPsAngle(PtInt).Add(ang)

                            ang.d = GetLineAngle(data2.LinePs2.Pt, data2.LinePs1.Pt)
                            PtInt = AllPsIndexOf(AllPs, data2.LinePs1.Pt)
                            If PtInt = -1 Then
                                PtInt = AllPs.Add(data2.LinePs1.Pt)
                                ReDim Preserve LinkPsAngle(PtInt)
                                LinkPsAngle(PtInt) = New Collection
                            End If
                            LinkPsAngle(PtInt).Add(ang)

                            '2个线段
                            data2.Index = DataPs.Count + 1
                            data2.LinePs1.Pt = Pt22
                            data2.LinePs1.Index = data2.Index
                            data2.LinePs2.Pt = ddpt
                            data2.LinePs2.Index = data2.Index
                            DataPs.Add(data2)
                            ang.Index = data2.Index
                            ang.LinePs1 = data2.LinePs1
                            ang.LinePs2 = data2.LinePs2
                            ang.d = GetLineAngle(data2.LinePs1.Pt, data2.LinePs2.Pt)
                            PtInt = AllPsIndexOf(AllPs, data2.LinePs2.Pt)
                            If PtInt = -1 Then
                                PtInt = AllPs.Add(data2.LinePs2.Pt)
                                ReDim Preserve LinkPsAngle(PtInt)
                                LinkPsAngle(PtInt) = New Collection
                            End If
                            LinkPsAngle(PtInt).Add(ang)

                            ang.d = GetLineAngle(data2.LinePs2.Pt, data2.LinePs1.Pt)
                            PtInt = AllPsIndexOf(AllPs, data2.LinePs1.Pt)
                            If PtInt = -1 Then
                                PtInt = AllPs.Add(data2.LinePs1.Pt)
                                ReDim Preserve LinkPsAngle(PtInt)
                                LinkPsAngle(PtInt) = New Collection
                            End If
                            LinkPsAngle(PtInt).Add(ang)

                            ' Marking PZXPs(j) with -2 keeps the outer loop from adding the
                            ' original data2 again when i reaches j.
                            PZXPs(j).Index = -2
                        End If
                    ElseIf IsSamePoint(Pt21, ddpt) = False AndAlso _
                        IsSamePoint(Pt22, ddpt) = False Then
                        '1个线段
                        data2.Index = DataPs.Count + 1
                        ' Here the crossing is an end of data1 but lies inside data2, so only
                        ' data2 is cut into Pt21-ddpt and Pt22-ddpt; find stays False and data1
                        ' keeps being compared with later lines.
                        data2.LinePs1.Pt = Pt21
                        data2.LinePs1.Index = data2.Index
                        data2.LinePs2.Pt = ddpt
                        data2.LinePs2.Index = data2.Index
                        DataPs.Add(data2)
                        ang.Index = data2.Index
                        ang.LinePs1 = data2.LinePs1
                        ang.LinePs2 = data2.LinePs2
                        ang.d = GetLineAngle(data2.LinePs1.Pt, data2.LinePs2.Pt)
                        PtInt = AllPsIndexOf(AllPs, data2.LinePs2.Pt)
                        If PtInt = -1 Then
                            PtInt = AllPs.Add(data2.LinePs2.Pt)
                            ReDim Preserve LinkPsAngle(PtInt)
                            LinkPsAngle(PtInt) = New Collection
                        End If
                        LinkPsAngle(PtInt).Add(ang)

                        ang.d = GetLineAngle(data2.LinePs2.Pt, data2.LinePs1.Pt)
                        PtInt = AllPsIndexOf(AllPs, data2.LinePs1.Pt)
                        If PtInt = -1 Then
                            PtInt = AllPs.Add(data2.LinePs1.Pt)
                            ReDim Preserve LinkPsAngle(PtInt)
                            LinkPsAngle(PtInt) = New Collection
                        End If
                        LinkPsAngle(PtInt).Add(ang)

                        '2个线段
                        data2.Index = DataPs.Count + 1
                        data2.LinePs1.Pt = Pt22
                        data2.LinePs1.Index = data2.Index
                        data2.LinePs2.Pt = ddpt
                        data2.LinePs2.Index = data2.Index
                        DataPs.Add(data2)
                        ang.Index = data2.Index
                        ang.LinePs1 = data2.LinePs1
                        ang.LinePs2 = data2.LinePs2
                        ang.d = GetLineAngle(data2.LinePs1.Pt, data2.LinePs2.Pt)
                        PtInt = AllPsIndexOf(AllPs, data2.LinePs2.Pt)
                        If PtInt = -1 Then
                            PtInt = AllPs.Add(data2.LinePs2.Pt)
                            ReDim Preserve LinkPsAngle(PtInt)
                            LinkPsAngle(PtInt) = New Collection
                        End If
                        LinkPsAngle(PtInt).Add(ang)

                        ang.d = GetLineAngle(data2.LinePs2.Pt, data2.LinePs1.Pt)
                        PtInt = AllPsIndexOf(AllPs, data2.LinePs1.Pt)
                        If PtInt = -1 Then
                            PtInt = AllPs.Add(data2.LinePs1.Pt)
                            ReDim Preserve LinkPsAngle(PtInt)
                            LinkPsAngle(PtInt) = New Collection
                        End If
                        LinkPsAngle(PtInt).Add(ang)

                        PZXPs(j).Index = -2

                    Else
                        ' The crossing is an end of both lines, so neither is split and the next
                        ' line is tried.
                        Continue For

                    End If

                    If find = True Then Exit For
                End If
            Next
            ' A For loop that runs to the end leaves j at PZXPs.Length, while Exit For leaves it
            ' lower. So this branch adds data1 whole only when no crossing split it. Example: with
            ' 3 lines and i = 0, j ends at 3 when nothing was found, and at 1 or 2 after a split.
            If j >= PZXPs.Length Then

                '1个线段
                data1.Index = DataPs.Count + 1
                ' The whole line keeps its original end points Pt1 and Pt2 under a new DataPs
                ' index.
                data1.LinePs1.Pt = Pt1
                data1.LinePs1.Index = data1.Index
                data1.LinePs2.Pt = Pt2
                data1.LinePs2.Index = data1.Index
                DataPs.Add(data1)
                ang.Index = data1.Index
                ang.LinePs1 = data1.LinePs1
                ang.LinePs2 = data1.LinePs2
                ang.d = GetLineAngle(data1.LinePs1.Pt, data1.LinePs2.Pt)
                PtInt = AllPsIndexOf(AllPs, data1.LinePs2.Pt)
                If PtInt = -1 Then
                    PtInt = AllPs.Add(data1.LinePs2.Pt)
                    ReDim Preserve LinkPsAngle(PtInt)
                    LinkPsAngle(PtInt) = New Collection
                End If
                LinkPsAngle(PtInt).Add(ang)

                ang.d = GetLineAngle(data1.LinePs2.Pt, data1.LinePs1.Pt)
                PtInt = AllPsIndexOf(AllPs, data1.LinePs1.Pt)
                If PtInt = -1 Then
                    PtInt = AllPs.Add(data1.LinePs1.Pt)
                    ReDim Preserve LinkPsAngle(PtInt)
                    LinkPsAngle(PtInt) = New Collection
                End If
                LinkPsAngle(PtInt).Add(ang)

            End If
        Next
        '循环到最后一条数据
        data1 = PZXPs(PZXPs.Length - 1)
        ' The last line has no later line to be compared with, so it is added whole unless an
        ' earlier line already split it (Index -2). Its points are kept as read, and only the
        ' indexes are renewed.
        If data1.Index <> -2 Then
            '1个线段
            data1.Index = DataPs.Count + 1

            data1.LinePs1.Index = data1.Index

            data1.LinePs2.Index = data1.Index
            DataPs.Add(data1)
            Dim Angle1 As Angle
            Angle1.Index = data1.Index
            Angle1.LinePs1 = data1.LinePs1
            Angle1.LinePs2 = data1.LinePs2
            Angle1.d = GetLineAngle(data1.LinePs1.Pt, data1.LinePs2.Pt)
            Dim int As Integer = 0
            ' This is the same two-way registration as above, first at LinePs2 and then at LinePs1
            ' with the reversed angle.
            int = AllPsIndexOf(AllPs, data1.LinePs2.Pt)
            If int = -1 Then
                int = AllPs.Add(data1.LinePs2.Pt)
                ReDim Preserve LinkPsAngle(int)
                LinkPsAngle(int) = New Collection
            End If
            LinkPsAngle(int).Add(Angle1)


            Angle1.d = GetLineAngle(data1.LinePs2.Pt, data1.LinePs1.Pt)
            int = AllPsIndexOf(AllPs, data1.LinePs1.Pt)
            If int = -1 Then
                int = AllPs.Add(data1.LinePs1.Pt)
                ReDim Preserve LinkPsAngle(int)
                LinkPsAngle(int) = New Collection
            End If
            LinkPsAngle(int).Add(Angle1)

        End If
    End Sub

    '找墙板的一头砖
    Private Sub Check1(ByVal CadObj As CadCore, _
                            ByVal fno As Integer, _
                            ByVal Angle As Angle, _
                            ByVal ddpt As PointDouble, _
                            ByVal otherPt As PointDouble)
        ' The object behind the segment's first end, looked up by fid on layer fno, decides which
        ' search runs: a PolyLineBlock goes to CheckLine1 and any other block goes to CheckArc1; a
        ' missing object ends the check.
        Dim ObjFid As Integer = Angle.LinePs1.fid
        Dim obj As GraphicsBlock = CadObj.GetObjValue(fno, ObjFid)
        If obj Is Nothing Then Exit Sub
        If TypeOf (obj) Is PolyLineBlock Then
            Call CheckLine1(CadObj, fno, Angle, ddpt, otherPt)
        Else
            Call CheckArc1(CadObj, fno, Angle, ddpt, otherPt)
        End If
    End Sub
    '找墙板的一头砖 为多段线
    Private Sub CheckLine1(ByVal CadObj As CadCore, _
                            ByVal fno As Integer, _
                            ByVal Angle As Angle, _
                            ByVal ddpt As PointDouble, _
                            ByVal otherPt As PointDouble)
        ' The search area is the wall's bounding rectangle from GetWallMbrValue. Candidates are
        ' the fids found in it on layers fno+1 and fno+2, merged by Getfids.
        Dim ObjFid As Integer = Angle.LinePs1.fid
        Dim obj As CadLib.GraphicsBlock = Nothing
        Dim mbr As New MBRVar
        Call GetWallMbrValue(CadObj, fno, ObjFid, mbr)
        Dim fids1(), fids2(), fids() As Integer
        '获取线层,
        fids1 = Nothing
        Call GetObjfidsBymbr(CadObj, mbr, CInt(fno + 1), fids1)
        fids2 = Nothing
        '获取圆弧
        Call GetObjfidsBymbr(CadObj, mbr, CInt(fno + 2), fids2)
        fids = Nothing
        Call Getfids(fids1, fids2, fids)
        ' Nothing here means neither layer had an object inside the rectangle.
        If fids Is Nothing Then Exit Sub

        ' fid 0 and an unset pt both mean that no candidate was found; both are tested after the
        ' loop.
        Dim fid As Integer = 0

        Dim pt As New PointDouble
        ' dist keeps the shortest accepted distance so far, so the nearest passing candidate wins.
        Dim dist As Double = Double.MaxValue
        For i As Integer = 0 To fids.Length - 1 Step 1
            ' The wall that the loose end belongs to is skipped.
            If fids(i) <> ObjFid Then
                obj = CadObj.GetObjValue(fno, fids(i))
                If obj Is Nothing Then Continue For
                If TypeOf (obj) Is PolyLineBlock Then
                    Dim sameLinersPL As PolyLineBlock = obj
                    ' The loose segment ddpt-otherPt is intersected with the candidate's first
                    ' edge ps(0)-ps(1) only; no hit means the candidate is skipped.
                    Dim ptInt As PointDouble = GetTowLineIntersecPt(ddpt, otherPt, sameLinersPL.ps(0), sameLinersPL.ps(1))
                    If IsPtDblNothing(ptInt) Then Continue For
                    ' A crossing that is not a break on layer fno is then checked against the
                    ' polyline with the same fid on layer fno+1, and if that fails, on layer
                    ' fno+2.
                    If IsLineLineBreak(ddpt, otherPt, sameLinersPL.ps(0), sameLinersPL.ps(1), ptInt) = False Then
                        Dim borderlined1 As New PolyLineBlock
                        Call CadObj.GetObjValue(borderlined1, CInt(fno + 1), fids(i))
                        If borderlined1 Is Nothing Then Continue For
                        If borderlined1.ps Is Nothing Then Continue For
                        Dim pt2 As PointDouble = GetTowLineIntersecPt(ddpt, otherPt, borderlined1.ps(0), borderlined1.ps(1))
                        If IsLineLineBreak(ddpt, otherPt, borderlined1.ps(0), borderlined1.ps(1), pt2) Then
                            ' The crossing is accepted when the border hit lands on ddpt itself or
                            ' when IsIntWall reports ddpt for this candidate wall.
                            If IsSamePoint(pt2, ddpt) = True OrElse IsIntWall(CadObj, fno, fids(i), ddpt) = True Then
                                Dim distt As Double = CalcDistance(ddpt, ptInt)
                                ' Candidates farther than 1000 from the loose end are ignored, so
                                ' a hit at 1200 is dropped even when it is the only one.
                                If distt > 1000 Then Continue For
                                If distt < dist Then
                                    dist = distt
                                    fid = fids(i)
                                    pt = ptInt
                                End If
                            End If
                        Else
                            Call CadObj.GetObjValue(borderlined1, CInt(fno + 2), fids(i))
                            pt2 = GetTowLineIntersecPt(ddpt, otherPt, borderlined1.ps(0), borderlined1.ps(1))

                            If IsLineLineBreak(ddpt, otherPt, borderlined1.ps(0), borderlined1.ps(1), pt2) Then
                                If IsSamePoint(pt2, ddpt) = True OrElse IsIntWall(CadObj, fno, fids(i), ddpt) = True Then
                                    Dim distt As Double = CalcDistance(ddpt, ptInt)
                                    If distt > 1000 Then Continue For
                                    If distt < dist Then
                                        dist = distt
                                        fid = fids(i)
                                        pt = ptInt
                                    End If
                                End If
                            End If
                        End If
                    End If
                ElseIf TypeOf (obj) Is ArcBlock Then
                    Dim sameLinersArc As ArcBlock = obj

                    ' Arc candidates are tested through a center, radius and angles taken from
                    ' their bounding rectangle; the angles are passed as 360 minus the stored
                    ' values, end before start.
                    Dim ARCRC As PointDouble = GetOriginPtByMbr(sameLinersArc.DblMbr)
                    Dim arcr As Double = GetRadiusByMbr(sameLinersArc.DblMbr)
                    Dim arcAng2 As Double = 360 - sameLinersArc.EndAng
                    Dim arcAng1 As Double = 360 - sameLinersArc.StartAng
                    ' GetLineArcPtbyddPt returns the crossing nearest ddpt, so when the line cuts
                    ' the circle twice, the hit closer to the loose end is used.
                    Dim ptInt As PointDouble = GetLineArcPtbyddPt(ddpt, otherPt, ddpt, sameLinersArc)
                    If IsPtDblNothing(ptInt) Then Continue For
                    If IsArcLineBreak(ARCRC, arcr, arcAng2, arcAng1, ddpt, otherPt, ptInt) = False Then
                        Dim borderarcd1 As New ArcBlock
                        Call CadObj.GetObjValue(borderarcd1, CInt(fno + 1), fids(i))
                        If borderarcd1 Is Nothing Then Continue For
                        Dim pt2 As PointDouble = GetLineArcPtbyddPt(ddpt, otherPt, ddpt, borderarcd1)
                        ' The border arc is tested with the center ARCRC of the fno-layer arc, but
                        ' with its own radius and angles.
                        Dim borderarcr1 As Double = GetRadiusByMbr(borderarcd1.DblMbr)
                        Dim borderarcAng2 As Double = 360 - borderarcd1.EndAng
                        Dim borderarcAng1 As Double = 360 - borderarcd1.StartAng
                        If IsArcLineBreak(ARCRC, borderarcr1, borderarcAng2, borderarcAng1, ddpt, otherPt, pt2) Then
                            If IsSamePoint(pt2, ddpt) = True OrElse IsIntWall(CadObj, fno, fids(i), ddpt) = True Then
                                Dim distt As Double = CalcDistance(ddpt, ptInt)
                                If distt > 1000 Then Continue For
                                If distt < dist Then
                                    dist = distt
                                    fid = fids(i)
                                    pt = ptInt
                                End If
                            End If
                        Else
                            Call CadObj.GetObjValue(borderarcd1, CInt(fno + 2), fids(i))
                            pt2 = GetLineArcPtbyddPt(ddpt, otherPt, ddpt, borderarcd1)
                            borderarcr1 = GetRadiusByMbr(borderarcd1.DblMbr)
                            borderarcAng2 = 360 - borderarcd1.EndAng
                            borderarcAng1 = 360 - borderarcd1.StartAng
                            If IsArcLineBreak(ARCRC, borderarcr1, borderarcAng2, borderarcAng1, ddpt, otherPt, pt2) Then
                                If IsSamePoint(pt2, ddpt) = True OrElse IsIntWall(CadObj, fno, fids(i), ddpt) = True Then
                                    Dim distt As Double = CalcDistance(ddpt, ptInt)
                                    If distt > 1000 Then Continue For
                                    If distt < dist Then
                                        dist = distt
                                        fid = fids(i)
                                        pt = ptInt
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        Next
        ' Nothing is changed when no candidate passed all tests.
        If IsPtDblNothing(pt) = True Or fid = 0 Then Exit Sub
        Dim gpr As New GraphyRec
        CadObj.GetObjValue(Angle.LinePs1.fno, ObjFid, gpr)

        ' When the GraphyRec of the original object has type 0, UpOldData receives -1 instead of
        ' that object's fid.
        If gpr.type = 0 Then
            ObjFid = -1
        End If
        Call UpOldData(CadObj, fid, ObjFid, pt, ddpt)
    End Sub


    '找墙板的一头砖 为多段弧
    Private Sub CheckArc1(ByVal CadObj As CadCore, _
                            ByVal fno As Integer, _
                            ByVal Angle As Angle, _
                            ByVal ddpt As PointDouble, _
                            ByVal otherPt As PointDouble)
        ' This is the same search as CheckLine1, except that the loose end lies on an arc. The
        ' arc's center, radius and angles come from the fno-layer object and are reused for every
        ' test.
        Dim ObjFid As Integer = Angle.LinePs1.fid
        Dim mbr As New MBRVar
        Call GetWallMbrValue(CadObj, fno, ObjFid, mbr)
        Dim fids1(), fids2(), fids() As Integer
        '获取线层,
        fids1 = Nothing
        Call GetObjfidsBymbr(CadObj, mbr, CInt(fno + 1), fids1)
        fids2 = Nothing
        '获取圆弧
        Call GetObjfidsBymbr(CadObj, mbr, CInt(fno + 2), fids2)
        fids = Nothing
        Call Getfids(fids1, fids2, fids)
        If fids Is Nothing Then Exit Sub

        Dim fid As Integer = 0

        Dim pt As New PointDouble
        Dim dist As Double = Double.MaxValue
        ' The original object is read as an ArcBlock, since Check1 sends only non-polyline objects
        ' here.
        Dim ArcOrgin As ArcBlock = CadObj.GetObjValue(fno, ObjFid)
        Dim ARCRC As PointDouble = GetOriginPtByMbr(ArcOrgin.DblMbr)
        Dim arcr As Double = GetRadiusByMbr(ArcOrgin.DblMbr)
        Dim arcAng2 As Double = 360 - ArcOrgin.EndAng
        Dim arcAng1 As Double = 360 - ArcOrgin.StartAng
        Dim obj As GraphicsBlock = Nothing
        For i As Integer = 0 To fids.Length - 1 Step 1
            If fids(i) <> ObjFid Then
                obj = CadObj.GetObjValue(fno, fids(i))
                If obj Is Nothing Then Continue For
                ' Only polyline candidates can be picked here; arc candidates fall through without
                ' effect.
                If TypeOf (obj) Is PolyLineBlock Then
                    Dim sameLinersPL As PolyLineBlock = obj
                    ' GetArcLinePtbyddPt intersects the original arc with the candidate's first
                    ' edge. Unlike CheckLine1, this search has no 1000 distance limit.
                    Dim ptInt As PointDouble = GetArcLinePtbyddPt(ArcOrgin, ddpt, sameLinersPL.ps(0), sameLinersPL.ps(1))
                    If IsPtDblNothing(ptInt) Then Continue For
                    ' Breaks are judged against the original arc and the candidate edge, first on
                    ' layer fno, then on the fno+1 border and then on the fno+2 border.
                    If IsArcLineBreak(ARCRC, arcr, arcAng2, arcAng1, sameLinersPL.ps(0), sameLinersPL.ps(1), ptInt) = False Then
                        Dim borderlined1 As New PolyLineBlock
                        Call CadObj.GetObjValue(borderlined1, CInt(fno + 1), fids(i))
                        If borderlined1 Is Nothing Then Continue For
                        If borderlined1.ps Is Nothing Then Continue For
                        Dim pt2 As PointDouble = GetArcLinePtbyddPt(ArcOrgin, ddpt, borderlined1.ps(0), borderlined1.ps(1))
                        If IsArcLineBreak(ARCRC, arcr, arcAng2, arcAng1, borderlined1.ps(0), borderlined1.ps(1), pt2) Then
                            If IsSamePoint(pt2, ddpt) = True OrElse IsIntWall(CadObj, fno, fids(i), ddpt) = True Then
                                Dim distt As Double = CalcDistance(ddpt, ptInt)
                                If distt < dist Then
                                    dist = distt
                                    fid = fids(i)
                                    pt = ptInt
                                End If
                            End If
                        Else
                            Call CadObj.GetObjValue(borderlined1, CInt(fno + 2), fids(i))
                            ' This retry on layer fno+2 tests the open arc, as on layer fno+1.
                            pt2 = GetArcLinePtbyddPt(ArcOrgin, ddpt, borderlined1.ps(0), borderlined1.ps(1))
                            If IsArcLineBreak(ARCRC, arcr, arcAng2, arcAng1, borderlined1.ps(0), borderlined1.ps(1), pt2) Then
                                If IsSamePoint(pt2, ddpt) = True OrElse IsIntWall(CadObj, fno, fids(i), ddpt) = True Then
                                    Dim distt As Double = CalcDistance(ddpt, ptInt)
                                    If distt < dist Then
                                        dist = distt
                                        fid = fids(i)
                                        pt = ptInt
                                    End If
                                End If
                            End If
                        End If
                    End If

                ElseIf TypeOf (obj) Is ArcBlock Then

                End If
            End If
        Next
        If IsPtDblNothing(pt) = True Or fid = 0 Then Exit Sub
        Dim gpr As New GraphyRec
        CadObj.GetObjValue(Angle.LinePs1.fno, ObjFid, gpr)

        If gpr.type = 0 Then
            ObjFid = -1
        End If
        Call UpOldData(CadObj, fid, ObjFid, pt, ddpt)
    End Sub


    ''' <summary>
    ''' Intersects the line through pt1 and pt2 with ArcObj, using the center and radius derived
    ''' from its bounding rectangle and the angles 360 minus end and start. It returns the hit
    ''' nearest ddpt, or an empty PointDouble that callers test with IsPtDblNothing; callers pass
    ''' the loose end as both pt1 and ddpt.
    ''' </summary>
    Private Function GetLineArcPtbyddPt(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal ddpt As PointDouble, ByVal ArcObj As ArcBlock) As PointDouble
        Dim Pts() As PointDouble = Nothing
        Dim ARCRC As PointDouble = GetOriginPtByMbr(ArcObj.DblMbr)
        Dim arcr As Double = GetRadiusByMbr(ArcObj.DblMbr)
        Dim arcAng2 As Double = 360 - ArcObj.EndAng
        Dim arcAng1 As Double = 360 - ArcObj.StartAng
        Dim Pt As New PointDouble
        GetArcLineIntersectPt(pt1, pt2, ARCRC, arcr, arcAng2, arcAng1, Pts)
        Dim pt3 As New PointDouble
        ' Pts stays Nothing when the line does not meet the arc.
        If Pts Is Nothing Then Return pt3
        Dim dist As Double = Double.MaxValue, Tdist As Double = 0, int As Integer = 0
        ' Example: hits at distances 40 and 260 from ddpt give the first hit.
        For int = 0 To Pts.Length - 1 Step 1
            Tdist = CalcDistance(Pts(int), ddpt)
            If Tdist < dist Then
                dist = Tdist
                Pt = Pts(int)
            End If
        Next
        Return Pt

    End Function

End Class
