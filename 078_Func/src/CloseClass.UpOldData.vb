' Keeps the closed-node graph current when a new object meets existing edges: the edge list
' DataPs, the node list AllPs, the per-node Angle collections LinkPsAngle, and the pending-link
' list PZXPs. CheckBoard3 adds one connecting edge from a point found on nearby objects to the
' node ddpt. UpOldData and UpOldBoardData look for the existing edge that pt breaks. They split it
' at pt with UpLinkPs and add a new pt-to-ddpt edge, or else queue links in PZXPs. Every Angle
' must be added under the AllPs index of its own end point, so a node has to be in AllPs before
' its LinkPsAngle slot is used.
Imports CadLib
Imports Func.ComponentMath
Imports Func.LayerObjectClass
Partial Public Class CloseClass
    
#Region "更新闭合结点数据"

    ''' <summary>
    ''' Adds at most one edge that ends at ddpt, then returns. The wall layers wfno to wfno+2 are
    ''' tried first, then the gfno/gfno+1 layer pair. The search box starts as the bounding box of
    ''' the object behind Angle.LinePs1 on layer fno.
    ''' </summary>
    Private Sub CheckBoard3(ByVal CadObj As CadCore, ByVal fno As Integer, ByVal Angle As Angle, ByVal ddpt As PointDouble, _
                            ByVal gfno As Integer, ByVal wfno As Integer)
        ' tmpgr is that same object; the second phase compares candidates against its first
        ' segment and skips it.
        Dim Ps1fid As Integer = Angle.LinePs1.fid
        Dim fids() As Integer
        Dim tmpgr As GraphicsBlock
        Dim Mbr As New MBRVar
        GetMbrByfid(CadObj, fno, Ps1fid, Mbr)
        tmpgr = CadObj.GetObjValue(fno, Ps1fid)
        Dim BoardGr As GraphicsBlock = Nothing
        Dim Ps1 As PointDouble
        Dim Ps2 As PointDouble
        Dim BoardLine As PolyLineBlock
        Dim BoardRec As GraphyRec
        Dim n3fid As Integer
        Dim Board3Gr As GraphicsBlock
        Dim Board3Angle As Angle
        Dim BoardData As Data
        Dim PIndex As Integer
        Dim tmpBoardGr As GraphicsBlock
        Dim BoardIndex As Integer
        Dim UnionIndex As Integer
        Dim NextGr As GraphicsBlock

        Dim Point1 As PointDouble
        Dim Point2 As PointDouble
        Dim Point3 As PointDouble
        Dim Point4 As PointDouble
        Dim NewPoint1 As PointDouble
        Dim BoardAngle As Angle
        Dim BoardDatas As Data
        Dim BoardAngle1 As Angle
        Dim BoardDatas1 As Data

        fids = Nothing
        ' First phase: objects on layer wfno+1 inside the box; only records whose GraphyRec.type
        ' is -1 are used, and they are cast to PolyLineBlock.
        GetObjfidsByMbr(CadObj, Mbr, wfno + 1, fids)
        If fids Is Nothing = False Then
            For nbi As Integer = 0 To fids.Length - 1
                BoardRec = New GraphyRec
                BoardGr = CadObj.GetObjValue(wfno + 1, fids(nbi), BoardRec) 'wfno
                If BoardRec.type = -1 Then
                    If BoardGr Is Nothing Then Continue For
                    BoardLine = CType(BoardGr, PolyLineBlock)
                    ' Only the first segment ps(0)-ps(1) is tested, so ddpt must lie on that
                    ' segment.
                    If IsOnSect(ddpt, BoardLine.ps(0), BoardLine.ps(1)) = False Then Continue For
                    Ps1 = BoardLine.ps(0)
                    Ps2 = BoardLine.ps(1)
                    ' Mbr is replaced by this segment's box. If this phase ends without adding an
                    ' edge, the gfno+1 search below uses this narrower box.
                    GetMbrValue(BoardLine.ps, Mbr)
                    Dim bfids() As Integer = Nothing
                    GetObjfidsByMbr(CadObj, Mbr, wfno, bfids)
                    If bfids Is Nothing Then Continue For
                    For BoardIndex = 0 To bfids.Length - 1
                        n3fid = bfids(BoardIndex)
                        Board3Gr = CadObj.GetObjValue(wfno, n3fid)
                        If Board3Gr Is Nothing Then Continue For
                        ' Only pen codes 1 to 4 on layer wfno are considered.
                        If Board3Gr.PenCode = 1 OrElse Board3Gr.PenCode = 2 OrElse Board3Gr.PenCode = 3 OrElse Board3Gr.PenCode = 4 Then
                            Dim Point11 As PointDouble
                            Dim Point12 As PointDouble
                            Dim NewPoint As PointDouble
                            Board3Gr.GetBegEndPoint(Point11, Point12)
                            ' An object that already starts or ends at ddpt gives no new edge.
                            If IsSamePoint(ddpt, Point11) Or IsSamePoint(ddpt, Point12) Then Continue For

                            ' The same fid on layers wfno+1 and wfno+2 gives two more end pairs.
                            ' Both must exist, or the candidate is skipped.
                            tmpBoardGr = CadObj.GetObjValue(wfno + 1, bfids(BoardIndex))
                            If tmpBoardGr Is Nothing Then Continue For

                            tmpBoardGr.GetBegEndPoint(Point1, Point2)
                            tmpBoardGr = CadObj.GetObjValue(wfno + 2, bfids(BoardIndex))
                            If tmpBoardGr Is Nothing Then Continue For
                            tmpBoardGr.GetBegEndPoint(Point3, Point4)
                            NewPoint = Nothing
                            ' If the first end on either layer touches the board segment, the wfno
                            ' object's begin point is used; if the second end touches it, its end
                            ' point is used. Otherwise the candidate is skipped.
                            If IsSamePoint(Point1, Ps1) Or IsSamePoint(Point1, Ps2) Or _
                            IsSamePoint(Point3, Ps1) Or IsSamePoint(Point3, Ps2) Then
                                NewPoint = Point11
                            ElseIf IsSamePoint(Point2, Ps1) Or IsSamePoint(Point2, Ps2) Or _
                            IsSamePoint(Point4, Ps1) Or IsSamePoint(Point4, Ps2) Then
                                NewPoint = Point12
                            Else
                                Continue For
                            End If

                            ' Index is the edge count before adding plus one, e.g. 6 when DataPs
                            ' holds 5 edges. A fid of -1 marks an edge with no source object.
                            BoardData.Index = DataPs.Count + 1
                            BoardData.Left = False
                            BoardData.Right = False
                            BoardData.LinePs1.Pt = NewPoint
                            BoardData.LinePs1.fno = fno
                            BoardData.LinePs1.fid = -1
                            BoardData.LinePs2.Pt = ddpt
                            BoardData.LinePs2.fno = fno
                            BoardData.LinePs2.fid = -1
                            DataPs.Add(BoardData)

                            Board3Angle.Index = BoardData.Index
                            Board3Angle.LinePs1 = BoardData.LinePs1
                            Board3Angle.LinePs2 = BoardData.LinePs2
                            ' Each end gets an Angle record. The angle at LinePs1 uses the points
                            ' in the order (LinePs2, LinePs1), and the one at LinePs2 uses the
                            ' reverse order.
                            Board3Angle.d = GetLineAngle(Board3Angle.LinePs2.Pt, _
                                                    Board3Angle.LinePs1.Pt)

                            ' Unknown points are appended to AllPs, and LinkPsAngle grows to the
                            ' returned index. This assumes Add returns the next array slot.
                            PIndex = AllPsIndexOf(AllPs, Board3Angle.LinePs1.Pt)
                            If PIndex = -1 Then
                                PIndex = AllPs.Add(Board3Angle.LinePs1.Pt)
                                ReDim Preserve LinkPsAngle(PIndex)
                                LinkPsAngle(PIndex) = New Collection
                            End If

                            ' Angle is filled without New, so it is a structure and the added copy
                            ' keeps this d; changing d below affects only the second copy.
                            LinkPsAngle(PIndex).Add(Board3Angle)

                            Board3Angle.d = GetLineAngle(Board3Angle.LinePs1.Pt, _
                                                      Board3Angle.LinePs2.Pt)

                            PIndex = AllPsIndexOf(AllPs, Board3Angle.LinePs2.Pt)
                            If PIndex = -1 Then
                                PIndex = AllPs.Add(Board3Angle.LinePs2.Pt)
                                ReDim Preserve LinkPsAngle(PIndex)
                                LinkPsAngle(PIndex) = New Collection
                            End If

                            LinkPsAngle(PIndex).Add(Board3Angle)
                            ' Only the first matching candidate is used.
                            Return
                        End If
                    Next
                End If
            Next
        End If

        fids = Nothing
        ' Second phase: fids come from layer gfno+1, but the first object is read from gfno and
        ' the follow-on one from gfno+1 with the same fid.
        Call LayerObjectClass.GetObjfidsByMbr(CadObj, Mbr, gfno + 1, fids)
        If fids Is Nothing Then Return

        For ii As Integer = 0 To fids.Length - 1
            BoardGr = CadObj.GetObjValue(gfno, fids(ii))
            If BoardGr Is Nothing Then Continue For
            ' Both the candidate and the source object must be polylines, because their first
            ' segments are compared below.
            If TypeOf (BoardGr) Is PolyLineBlock = False Or TypeOf (tmpgr) Is PolyLineBlock = False Then Continue For
            If IsSameGraphy(BoardGr, tmpgr) Then Continue For
            If TypeOf (BoardGr) Is PolyLineBlock Then

                NextGr = CadObj.GetObjValue(gfno + 1, fids(ii))
                If NextGr Is Nothing Then Continue For
                If TypeOf (NextGr) Is PolyLineBlock Then
                    ''线
                    For i1 As Integer = 0 To CType(NextGr, PolyLineBlock).ps.Length - 2
                        ' A segment qualifies when it is parallel to neither first segment and
                        ' ddpt lies on it.
                        If IsParallel(CType(NextGr, PolyLineBlock).ps(i1), _
                                    CType(NextGr, PolyLineBlock).ps(i1 + 1), _
                                    CType(BoardGr, PolyLineBlock).ps(0), _
                                    CType(BoardGr, PolyLineBlock).ps(1)) = False AndAlso _
                                    IsOnSect(ddpt, _
                                   CType(NextGr, PolyLineBlock).ps(i1), CType(NextGr, PolyLineBlock).ps(i1 + 1)) _
                                    AndAlso IsParallel(CType(NextGr, PolyLineBlock).ps(i1), _
                                   CType(NextGr, PolyLineBlock).ps(i1 + 1), _
                                   CType(tmpgr, PolyLineBlock). _
                                   ps(0), CType(tmpgr, PolyLineBlock). _
                                   ps(1)) = False Then
                            NewPoint1 = New PointDouble
                            ' The new node is the segment midpoint, e.g. (0,0)-(4,2) gives (2,1).
                            NewPoint1.X = (CType(NextGr, PolyLineBlock).ps(i1).X + CType(NextGr, PolyLineBlock).ps(i1 + 1).X) / 2
                            NewPoint1.Y = (CType(NextGr, PolyLineBlock).ps(i1).Y + CType(NextGr, PolyLineBlock).ps(i1 + 1).Y) / 2
                            ' A midpoint equal to ddpt would make a zero-length edge.
                            If IsSamePoint(NewPoint1, ddpt) Then Continue For

                            BoardDatas.Index = DataPs.Count + 1
                            BoardDatas.Left = False
                            BoardDatas.Right = False
                            BoardDatas.LinePs1.Pt = NewPoint1
                            BoardDatas.LinePs1.fno = fno
                            BoardDatas.LinePs1.fid = -1
                            BoardDatas.LinePs1.Index = BoardDatas.Index
                            BoardDatas.LinePs2.Pt = ddpt
                            BoardDatas.LinePs2.fno = fno
                            BoardDatas.LinePs2.fid = -1
                            BoardDatas.LinePs2.Index = BoardDatas.Index

                            DataPs.Add(BoardDatas)

                            BoardAngle.Index = BoardDatas.Index
                            BoardAngle.LinePs1 = BoardDatas.LinePs1
                            BoardAngle.LinePs2 = BoardDatas.LinePs2
                            BoardAngle.d = GetLineAngle(BoardAngle.LinePs2.Pt, _
                                                    BoardAngle.LinePs1.Pt)

                            ' Angles are added only when the midpoint is already a node. Otherwise
                            ' the edge stays in DataPs with no angles and the loop goes on.
                            UnionIndex = AllPsIndexOf(AllPs, BoardAngle.LinePs1.Pt)
                            If UnionIndex <> -1 Then
                                LinkPsAngle(UnionIndex).Add(BoardAngle)

                                ' ddpt's index is not checked for -1 here; ddpt is expected to be
                                ' in AllPs already.
                                UnionIndex = AllPsIndexOf(AllPs, BoardAngle.LinePs2.Pt)
                                BoardAngle.d = GetLineAngle(BoardAngle.LinePs1.Pt, _
                                                    BoardAngle.LinePs2.Pt)
                                LinkPsAngle(UnionIndex).Add(BoardAngle)
                                Return
                            End If
                        End If
                    Next
                Else

                    ' NextGr is not a polyline, so it is treated as a UnionBlock. Its data is
                    ' walked from 1 to Count, and each member is cast to PolyLineBlock using its
                    ' first segment.
                    For i1 As Integer = 1 To CType(NextGr, UnionBlock).data.Count
                        If IsParallel(CType(BoardGr, PolyLineBlock).ps(0), _
                                       CType(BoardGr, PolyLineBlock).ps(1), _
                                       CType(CType(NextGr, UnionBlock).data(i1), PolyLineBlock).ps(0), _
                                       CType(CType(NextGr, UnionBlock).data(i1), PolyLineBlock).ps(1)) = False Then
                            If IsOnSect(ddpt, CType(CType(NextGr, UnionBlock).data(i1), PolyLineBlock).ps(0), _
                                       CType(CType(NextGr, UnionBlock).data(i1), PolyLineBlock).ps(1)) = False Then Continue For

                            NewPoint1 = New PointDouble
                            NewPoint1.X = (CType(CType(NextGr, UnionBlock).data(i1), PolyLineBlock).ps(0).X + CType(CType(NextGr, UnionBlock).data(i1), PolyLineBlock).ps(1).X) / 2
                            NewPoint1.Y = (CType(CType(NextGr, UnionBlock).data(i1), PolyLineBlock).ps(0).Y + CType(CType(NextGr, UnionBlock).data(i1), PolyLineBlock).ps(1).Y) / 2
                            If IsSamePoint(NewPoint1, ddpt) Then Continue For

                            BoardDatas1.Index = DataPs.Count + 1
                            BoardDatas1.Left = False
                            BoardDatas1.Right = False
                            BoardDatas1.LinePs1.Pt = NewPoint1
                            BoardDatas1.LinePs1.fno = fno
                            BoardDatas1.LinePs1.fid = -1
                            BoardDatas1.LinePs2.Pt = ddpt
                            BoardDatas1.LinePs2.fno = fno
                            BoardDatas1.LinePs2.fid = -1
                            DataPs.Add(BoardDatas1)

                            BoardAngle1.Index = BoardDatas1.Index
                            BoardAngle1.LinePs1 = BoardDatas1.LinePs1
                            BoardAngle1.LinePs2 = BoardDatas1.LinePs2
                            BoardAngle1.d = GetLineAngle(BoardAngle1.LinePs2.Pt, _
                                                    BoardAngle1.LinePs1.Pt)

                            ' Unlike the polyline branch, this one creates the midpoint node when
                            ' it is missing.
                            PIndex = AllPsIndexOf(AllPs, BoardAngle1.LinePs1.Pt)
                            If PIndex = -1 Then
                                PIndex = AllPs.Add(BoardAngle1.LinePs1.Pt)
                                ReDim Preserve LinkPsAngle(PIndex)
                                LinkPsAngle(PIndex) = New Collection
                            End If
                            LinkPsAngle(PIndex).Add(BoardAngle1)

                            ' As above, ddpt's index is used without a -1 check.
                            PIndex = AllPsIndexOf(AllPs, BoardAngle1.LinePs2.Pt)
                            BoardAngle1.d = GetLineAngle(BoardAngle1.LinePs1.Pt, _
                                                    BoardAngle1.LinePs2.Pt)
                            LinkPsAngle(PIndex).Add(BoardAngle1)
                            Return
                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Looks for the first edge whose LinePs1.fid is fid and that pt breaks. That edge is split at
    ''' pt and joined to ddpt with a newfid edge. If no edge is broken, a link to the nearest end is
    ''' queued in PZXPs.
    ''' </summary>
    Private Sub UpOldData(ByVal CadObj As CadCore, ByVal fid As Integer, ByVal newfid As Integer, _
                          ByVal pt As PointDouble, ByVal ddpt As PointDouble)
        Dim tmpDatas As Data
        Dim AngData As Angle
        Dim tmpData As Data
        Dim tmpPIndex As Integer
        Dim tmpPs1 As UserPoint
        Dim tmpIndex As Integer
        Dim IndexOfDataPs() As Integer
        Dim EndAngle As Double
        If DataPs Is Nothing Then Exit Sub
        Dim tmpDatas1 As Data = New Data
        Dim tmpgr As GraphicsBlock
        Dim tmpPs3 As PointDouble
        Dim tmpPs4 As PointDouble
        Dim SAngle As Double
        Dim EAngle As Double
        Dim PIndex As Integer
        Dim Pt4 As PointDouble
        Dim Pt3 As PointDouble
        Dim tmpr As Double
        Dim tmpdd As Double
        Dim Pt5 As PointDouble
        Dim Pt6 As PointDouble
        ' Edges from fid that pt does not break are remembered in IndexOfDataPs for the
        ' nearest-point fallback.
        For ii As Integer = 0 To DataPs.Count - 1
            tmpData = DataPs(ii)
            tmpPs1 = tmpData.LinePs1
            If tmpPs1.fid = fid Then
                tmpPs3 = tmpPs1.Pt
                tmpData = DataPs(ii)
                tmpPs4 = tmpData.LinePs2.Pt
                tmpgr = CadObj.GetObjValue(tmpPs1.fno, tmpPs1.fid)
                If tmpgr Is Nothing Then Continue For
                If TypeOf (tmpgr) Is PolyLineBlock Then
                    If IsBreakLine(tmpPs3, tmpPs4, pt) = False Then
                        If IndexOfDataPs Is Nothing Then
                            ReDim IndexOfDataPs(0)
                        Else
                            ' The array grows by one slot each time: ReDim Preserve to the old
                            ' Length makes Length+1 elements.
                            ReDim Preserve IndexOfDataPs(IndexOfDataPs.Length)
                        End If
                        IndexOfDataPs(IndexOfDataPs.Length - 1) = ii
                        Continue For
                    End If
                ElseIf TypeOf (tmpgr) Is ArcBlock Then
                    SAngle = 0.0
                    EAngle = 0.0
                    ' For arcs, the edge's end points are turned into start and end angles before
                    ' the break test.
                    GetBegEndPtAngle(tmpPs3, tmpPs4, tmpgr, SAngle, EAngle)
                    If IsBreakArc(GetOriginPtByMbr(tmpgr.DblMbr), GetRadiusByMbr(tmpgr.DblMbr), SAngle, EAngle, pt) = False Then
                        If IndexOfDataPs Is Nothing Then
                            ReDim IndexOfDataPs(0)
                        Else
                            ReDim Preserve IndexOfDataPs(IndexOfDataPs.Length)
                        End If
                        IndexOfDataPs(IndexOfDataPs.Length - 1) = ii
                        Continue For
                    End If
                Else
                    ' Edges whose object is neither a polyline nor an arc are ignored, even for
                    ' the fallback.
                    Continue For
                End If

                ' pt must be a node before any Angle is stored under it.
                PIndex = AllPsIndexOf(AllPs, pt)
                If PIndex = -1 Then
                    PIndex = AllPs.Add(pt)
                    ReDim Preserve LinkPsAngle(PIndex)
                    LinkPsAngle(PIndex) = New Collection
                End If

                tmpDatas = DataPs(ii)
                tmpDatas1 = tmpDatas

                ' When pt is already an end of the edge, nothing is split; a pt-to-ddpt link with
                ' newfid is queued in PZXPs.
                If IsSamePoint(pt, tmpDatas1.LinePs2.Pt) = True Or IsSamePoint(pt, tmpDatas1.LinePs1.Pt) = True Then
                    If PZXPs Is Nothing Then
                        ReDim PZXPs(0)
                    Else
                        ReDim Preserve PZXPs(PZXPs.Length)
                    End If

                    tmpDatas1.LinePs1.fid = newfid
                    tmpDatas1.LinePs2.fid = newfid
                    tmpDatas1.Index = 0
                    tmpDatas1.Left = False
                    tmpDatas1.Right = False
                    tmpDatas1.LinePs1.Pt = pt
                    tmpDatas1.LinePs1.Index = 0
                    tmpDatas1.LinePs2.Pt = ddpt
                    tmpDatas1.LinePs2.Index = 0
                    PZXPs(PZXPs.Length - 1) = tmpDatas1

                Else
                    ' Split: the existing edge is cut back to end at pt, and UpLinkPs gets the old
                    ' index and pt for its start node.
                    tmpIndex = tmpDatas1.Index
                    tmpDatas1.LinePs2.Pt = pt
                    DataPs(ii) = tmpDatas1

                    Call UpLinkPs(CadObj, tmpDatas1.Index, tmpDatas1.LinePs1.Pt, tmpIndex, pt)

                    ' Second half: a new edge runs from pt to the original LinePs2, copied from
                    ' tmpDatas, which still holds the unmodified edge.
                    tmpDatas1.Index = DataPs.Count + 1
                    tmpDatas1.LinePs2 = tmpDatas.LinePs2
                    tmpDatas1.LinePs2.Index = tmpDatas1.Index
                    tmpDatas1.LinePs1.Pt = pt
                    tmpDatas1.LinePs1.Index = tmpDatas1.Index
                    DataPs.Add(tmpDatas1)

                    Call UpLinkPs(CadObj, tmpDatas1.Index, tmpDatas1.LinePs2.Pt, tmpIndex, pt)

                    ' Third edge: pt to ddpt, with both ends carrying newfid.
                    tmpDatas1.Index = DataPs.Count + 1
                    tmpDatas1.LinePs1.fid = newfid
                    tmpDatas1.LinePs1.Index = tmpDatas1.Index
                    tmpDatas1.LinePs1.Pt = pt
                    tmpDatas1.LinePs2.fid = newfid
                    tmpDatas1.LinePs2.Index = tmpDatas1.Index
                    tmpDatas1.LinePs2.Pt = ddpt
                    DataPs.Add(tmpDatas1)

                    AngData.Index = tmpDatas1.Index
                    AngData.LinePs1 = tmpDatas1.LinePs1
                    AngData.LinePs2 = tmpDatas1.LinePs2


                    ' The object read with newfid decides between the arc tangent and the
                    ' straight-line angle.
                    tmpgr = CadObj.GetObjValue(AngData.LinePs1.fno, AngData.LinePs1.fid)
                    If TypeOf (tmpgr) Is ArcBlock Then
                        Pt4 = GetOriginPtByMbr(tmpgr.DblMbr)
                        tmpr = GetRadiusByMbr(tmpgr.DblMbr)
                        EndAngle = CType(tmpgr, ArcBlock).EndAng
                        ' The arc's stored angles become 360 minus each one, e.g. StartAng 30 and
                        ' EndAng 90 give EndAngle 270 and EAngle 330. SAngle is the angle from the
                        ' centre between pt and ddpt.
                        EndAngle = 360 - EndAngle
                        EAngle = 360 - CType(tmpgr, ArcBlock).StartAng
                        SAngle = GetConnerAngle(AngData.LinePs1.Pt, AngData.LinePs2.Pt, Pt4)
                        Pt5 = GetExtendPt(Pt4, EndAngle, tmpr)
                        Pt6 = GetExtendPt(Pt4, EAngle, tmpr)

                        ' The sweep is laid from the arc end nearer ddpt. With 270/330 and SAngle
                        ' 20, ddpt near the 270 end gives 250..270 (mid 260); otherwise it gives
                        ' 330..350 (mid 340).
                        If IsSamePoint(Pt5, GetNearPt(ddpt, Pt5, Pt6)) = True Then
                            EAngle = EndAngle
                            EndAngle = EndAngle - SAngle
                        Else
                            EndAngle = EAngle
                            EAngle = EAngle + SAngle
                        End If
                        ' d is the tangent slope at the middle of that sweep.
                        AngData.d = LayerObjectClass.GetTangentSlope(AngData.LinePs1.Pt, _
                                  Pt4, tmpr, EndAngle, EAngle, (EndAngle + EAngle) / 2)
                    Else
                        AngData.d = GetLineAngle(AngData.LinePs2.Pt, _
                                            AngData.LinePs1.Pt)
                    End If
                    tmpPIndex = AllPsIndexOf(AllPs, AngData.LinePs1.Pt)
                    ' pt was added to AllPs above, so this index is valid.
                    LinkPsAngle(tmpPIndex).Add(AngData)

                    ' ddpt's index is used without a -1 check.
                    tmpPIndex = AllPsIndexOf(AllPs, AngData.LinePs2.Pt)

                    ' The same sweep is rebuilt so the tangent can be taken at the LinePs2 end.
                    If TypeOf (tmpgr) Is ArcBlock Then
                        Pt4 = GetOriginPtByMbr(tmpgr.DblMbr)
                        tmpr = GetRadiusByMbr(tmpgr.DblMbr)
                        EndAngle = CType(tmpgr, ArcBlock).EndAng
                        EndAngle = 360 - EndAngle
                        EAngle = 360 - CType(tmpgr, ArcBlock).StartAng
                        SAngle = GetConnerAngle(AngData.LinePs1.Pt, AngData.LinePs2.Pt, Pt4)
                        Pt5 = GetExtendPt(Pt4, EndAngle, tmpr)
                        Pt6 = GetExtendPt(Pt4, EAngle, tmpr)

                        If IsSamePoint(Pt5, GetNearPt(ddpt, Pt5, Pt6)) = True Then
                            EAngle = EndAngle
                            EndAngle = EndAngle - SAngle
                        Else
                            EndAngle = EAngle
                            EAngle = EAngle + SAngle
                        End If
                        AngData.d = LayerObjectClass.GetTangentSlope(AngData.LinePs2.Pt, _
                                  Pt4, tmpr, EndAngle, EAngle, (EndAngle + EAngle) / 2)
                    Else
                        AngData.d = GetLineAngle(AngData.LinePs1.Pt, _
                                                AngData.LinePs2.Pt)
                    End If
                    LinkPsAngle(tmpPIndex).Add(AngData)

                End If
                ' IsCheck is set after the first broken edge is handled, and the method exits.
                IsCheck = True
                Exit Sub
            End If
        Next
        ' With no unbroken candidates, the method ends without setting IsCheck.
        If IndexOfDataPs Is Nothing Then Exit Sub

        ' Finds the candidate end closest to ddpt; on a tie the earlier point is kept.
        Dim r As Double = Double.MaxValue
        Dim NearPt As PointDouble = New PointDouble
        For ii As Integer = 0 To IndexOfDataPs.Length - 1
            tmpData = DataPs.Item(IndexOfDataPs(ii))
            Pt3 = tmpData.LinePs1.Pt
            tmpData = DataPs.Item(IndexOfDataPs(ii))
            Pt4 = tmpData.LinePs2.Pt
            tmpr = CalcDistance(Pt3, ddpt)
            tmpdd = CalcDistance(Pt4, ddpt)

            If tmpr < r Then
                r = tmpr
                NearPt = Pt3
            End If
            If tmpdd < r Then
                r = tmpdd
                NearPt = Pt4
            End If
        Next

        ' If the nearest end is not pt itself, a NearPt-to-pt link on the original fid is queued.
        If IsSamePoint(NearPt, pt) = False Then
            If PZXPs Is Nothing Then
                ReDim PZXPs(0)
            Else
                ReDim Preserve PZXPs(PZXPs.Length)
            End If
            ' tmpPs1 holds the LinePs1 of the last edge the loop visited, and its fno is used
            ' here.
            tmpDatas1.LinePs1.fno = tmpPs1.fno
            tmpDatas1.LinePs1.fid = fid
            tmpDatas1.LinePs2.fno = tmpPs1.fno
            tmpDatas1.LinePs2.fid = fid
            tmpDatas1.Index = 0
            tmpDatas1.Left = False
            tmpDatas1.Right = False
            tmpDatas1.LinePs1.Pt = NearPt
            tmpDatas1.LinePs1.Index = 0
            tmpDatas1.LinePs2.Pt = pt
            tmpDatas1.LinePs2.Index = 0
            PZXPs(PZXPs.Length - 1) = tmpDatas1
        End If

        ' The pt-to-ddpt link with newfid is queued unless the two points coincide. It reuses
        ' tmpDatas1, so fno and the Left/Right flags come from the block above when that block
        ' ran.
        If IsSamePoint(ddpt, pt) = False Then
            If PZXPs Is Nothing Then
                ReDim PZXPs(0)
            Else
                ReDim Preserve PZXPs(PZXPs.Length)
            End If
            tmpDatas1.Index = 0
            tmpDatas1.LinePs1.Pt = pt
            tmpDatas1.LinePs1.fid = newfid
            tmpDatas1.LinePs1.Index = tmpDatas1.Index
            tmpDatas1.LinePs2.Pt = ddpt
            tmpDatas1.LinePs2.fid = newfid
            tmpDatas1.LinePs2.Index = tmpDatas1.Index
            PZXPs(PZXPs.Length - 1) = tmpDatas1
        End If

        IsCheck = True
    End Sub
    ''' <summary>
    ''' Board version of UpOldData. Only edges whose ends both lie on the board polyline's begin-end
    ''' segment are considered. The first one pt breaks is split or linked as in UpOldData;
    ''' otherwise the edge end nearest pt is linked.
    ''' </summary>
    Private Sub UpOldBoardData(ByVal CadObj As CadCore, ByVal graphy As GraphicsBlock, ByVal newfid As Integer, _
                          ByVal pt As PointDouble, ByVal ddpt As PointDouble)
        Dim tmpData As Data
        Dim tmpData1 As Data
        If DataPs Is Nothing = True OrElse graphy Is Nothing = True Then Exit Sub
        Dim Ps3 As PointDouble = New PointDouble
        Dim Ps4 As PointDouble = New PointDouble
        ' Ps3 and Ps4 span the board; edges are matched against this single segment.
        graphy.GetBegEndPoint(Ps3, Ps4)
        Dim FindNearFid As Boolean = False
        Dim tmpDatas As Data
        Dim NearIndex1 As Integer
        Dim tmpData11 As Data
        Dim tmpData12 As Data
        Dim tmpAngle As Angle
        Dim tmpindex As Integer
        Dim tmpIndex1 As Integer
        Dim NearPoint As PointDouble
        Dim tmpPS As UserPoint
        Dim tmpDistance As Double = Double.MaxValue
        Dim tmpDistanceS As Double
        Dim tmpDistanceE As Double
        Dim tmpGraphy As GraphicsBlock
        For ii As Integer = 0 To DataPs.Count - 1
            tmpData = DataPs.Item(ii)
            tmpPS = tmpData.LinePs1
            tmpGraphy = CadObj.GetObjValue(tmpPS.fno, tmpPS.fid)
            ' Only polyline boards are handled; arc boards do nothing in the loop.
            If TypeOf (graphy) Is PolyLineBlock = True Then
                If TypeOf (tmpGraphy) Is PolyLineBlock = True Then
                    tmpData = DataPs.Item(ii)
                    ' Both ends of the edge must lie on the board segment.
                    If IsOnSect(tmpData.LinePs1.Pt, Ps3, Ps4) Then
                        tmpData = DataPs.Item(ii)
                        If IsOnSect(tmpData.LinePs2.Pt, Ps3, Ps4) = True Then
                            tmpData = DataPs.Item(ii)
                            If IsBreakLine(tmpData.LinePs1.Pt, tmpData.LinePs2.Pt, pt) = True Then

                                tmpData1 = DataPs.Item(ii)
                                tmpData11 = tmpData1
                                ' pt at an edge end: only a pt-to-ddpt link is queued, then the
                                ' shared IsCheck/Exit below runs.
                                If IsSamePoint(pt, tmpData11.LinePs2.Pt) Or _
                                        IsSamePoint(pt, tmpData11.LinePs1.Pt) Then
                                    If PZXPs Is Nothing Then
                                        ReDim PZXPs(0)
                                    Else
                                        ReDim Preserve PZXPs(PZXPs.Length)
                                    End If
                                    tmpData11.Index = 0
                                    tmpData11.LinePs1.Pt = pt
                                    tmpData11.LinePs1.fid = newfid
                                    tmpData11.LinePs1.Index = tmpData11.Index
                           
                                    tmpData11.LinePs2.Pt = ddpt
                                    tmpData11.LinePs2.fid = newfid
                                    tmpData11.LinePs2.Index = 0
                                    PZXPs(PZXPs.Length - 1) = tmpData11
                                    IsCheck = True
                                Else
                                    ' pt becomes a node before the split adds Angles under it.
                                    tmpIndex = AllPsIndexOf(AllPs, pt)
                                    If tmpIndex = -1 Then
                                        tmpIndex = AllPs.Add(pt)
                                        ReDim Preserve LinkPsAngle(tmpIndex)
                                        LinkPsAngle(tmpIndex) = New Collection
                                    End If

                                    tmpData11.LinePs2.Pt = pt
                                    DataPs(ii) = tmpData11

                                    ' Here UpLinkPs gets the LinePs1 point's Index as the old
                                    ' index, not the edge's Index.
                                    Call UpLinkPs(CadObj, tmpData11.Index, tmpData11.LinePs1.Pt, _
                                                  tmpPS.Index, pt)

                                    ' Second half from pt to the original end, taken from
                                    ' tmpData1, which is unchanged.
                                    tmpData11.Index = DataPs.Count + 1
                                    tmpData11.LinePs2 = tmpData1.LinePs2
                                    tmpData11.LinePs2.Index = tmpData11.Index
                                    tmpData11.LinePs1.Pt = pt
                                    tmpData11.LinePs1.Index = tmpData11.Index
                                    DataPs.Add(tmpData11)

                                    Call UpLinkPs(CadObj, tmpData11.Index, tmpData11.LinePs2.Pt, _
                                                  tmpPS.Index, pt)


                                    ' New pt-to-ddpt edge with newfid; its angles use
                                    ' straight-line direction only.
                                    tmpData11.Index = DataPs.Count + 1
                                    tmpData11.LinePs1.fid = newfid
                                    tmpData11.LinePs1.Pt = pt
                                    tmpData11.LinePs1.Index = tmpData11.Index
                                    tmpData11.LinePs2.fid = newfid
                                    tmpData11.LinePs2.Pt = ddpt
                                    tmpData11.LinePs2.Index = tmpData11.Index
                                    DataPs.Add(tmpData11)

                                    tmpAngle.Index = tmpData11.Index
                                    tmpAngle.LinePs1 = tmpData11.LinePs1
                                    tmpAngle.LinePs2 = tmpData11.LinePs2


                                    tmpAngle.d = GetLineAngle(tmpAngle.LinePs2.Pt, _
                                                            tmpAngle.LinePs1.Pt)
                                    tmpIndex1 = AllPsIndexOf(AllPs, tmpAngle.LinePs1.Pt)

                                    LinkPsAngle(tmpIndex1).Add(tmpAngle)

                                    ' ddpt's index is used without a -1 check.
                                    tmpIndex1 = AllPsIndexOf(AllPs, tmpAngle.LinePs2.Pt)
                                    tmpAngle.d = GetLineAngle(tmpAngle.LinePs1.Pt, _
                                                            tmpAngle.LinePs2.Pt)

                                    LinkPsAngle(tmpIndex1).Add(tmpAngle)
                                End If

                                IsCheck = True
                                Exit Sub
                            Else
                           
                                ' An unbroken edge on the board: keep its end nearest pt as the
                                ' fallback target.
                                FindNearFid = True
                                tmpDatas = DataPs.Item(ii)
                                tmpDistanceS = CalcDistance(tmpDatas.LinePs1.Pt, pt)
                                tmpDistanceE = CalcDistance(tmpDatas.LinePs2.Pt, pt)

                                ' The nearer end wins, e.g. distances 5 and 3 pick LinePs2 at 3;
                                ' equal distances pick LinePs1.
                                If tmpDistanceS > tmpDistanceE Then
                                    If tmpDistance > tmpDistanceE Then
                                        tmpDistance = tmpDistanceE
                                        NearIndex1 = ii
                                        NearPoint = tmpDatas.LinePs2.Pt
                                    End If

                                Else
                                    If tmpDistance > tmpDistanceS Then
                                        tmpDistance = tmpDistanceS
                                        NearIndex1 = ii
                                        NearPoint = tmpDatas.LinePs1.Pt
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
            ElseIf TypeOf (graphy) Is ArcBlock Then

            End If
        Next
        If FindNearFid = True Then
            tmpData1 = DataPs(NearIndex1)
            tmpData12 = tmpData1

            ' PZXPs grows by two slots: ReDim(1) gives two elements, and Length+1 as the upper
            ' bound adds two.
            If PZXPs Is Nothing Then
                ReDim PZXPs(1)
            Else
                ReDim Preserve PZXPs(PZXPs.Length + 1)
            End If
            ' fno comes from tmpPS of the last visited edge; fid stays the nearest edge's own.
            tmpData12.LinePs1.fno = tmpPS.fno
            tmpData12.LinePs2.fno = tmpPS.fno
            tmpData12.Index = 0
            tmpData12.Left = False
            tmpData12.Right = False
            tmpData12.LinePs1.Pt = NearPoint
            tmpData12.LinePs1.Index = 0
            tmpData12.LinePs2.Pt = pt
            tmpData12.LinePs2.Index = 0
            ' The first slot links the nearest end to pt.
            PZXPs(PZXPs.Length - 2) = tmpData12

            ' The last slot links pt to ddpt on newfid.
            tmpData12.Index = 0
            tmpData12.LinePs1.Pt = pt
            tmpData12.LinePs1.fid = newfid
            tmpData12.LinePs1.Index = tmpData12.Index
            tmpData12.LinePs2.Pt = ddpt
            tmpData12.LinePs2.fid = newfid
            tmpData12.LinePs2.Index = tmpData12.Index
            PZXPs(PZXPs.Length - 1) = tmpData12
            IsCheck = True

        End If

    End Sub
#End Region
End Class
