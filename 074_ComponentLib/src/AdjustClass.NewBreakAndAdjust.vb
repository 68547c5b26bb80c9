' Splits a new pipeline at the crossing points gathered in CrossPS. The pipeline is either the
' straight segment in rPS or the arc in rArcs, and each remaining piece goes to CalNewLineInfo or
' CalNewArcInfo. YCLLine and YCLArc look up existing objects of layer fno around the new geometry
' and pass parallel ones to Parallel or ArcParallel. Adjust walks every crossing point twice: the
' first pass trims and joins the middle, inner and outer outlines of the pipes meeting there
' through SameWallAdjust and ZWallMidLineAdjust, and the second pass calls DealYGX only after all
' trimming is done. The methods share class state: CrossPS, CrossFid, rPS, rArcs, fno, type and
' the index-aligned arrays MediPs, InnerPs, OuterPs, MidArcs, IntArcs, OutArcs, SelectTypes and
' SelectFids.
Imports CadLib
Imports Cad3DLib
Imports Func
Imports Func.ComponentMath
Partial Public Class AdjustClass
    Inherits BaseComponet

    ''' <summary>
    ''' Breaks the arc rArcs at its crossing points into sub-arcs. A piece touching an arc end is
    ''' dropped when that end lies inside the width band of a pipe crossing at the nearest interior
    ''' point.
    ''' </summary>
    Private Sub NewArcBreak(ByVal CurPly As Integer)
        If CrossPS IsNot Nothing AndAlso CrossPS.Count > 0 Then
            Dim Ps() As PointDouble = Nothing, TmpPS() As PointDouble = Nothing
            ' ComminuteNewArc takes an array, so the list is copied first.
            ReDim TmpPS(CrossPS.Count - 1)
            For i = 0 To CrossPS.Count - 1
                TmpPS(i) = CrossPS(i)
            Next
            '将圆弧上的反W点分割，返回数组
            ComminuteNewArc(TmpPS, Ps)
            Dim b_Lis As Boolean = True, b_Lio As Boolean = True
            ' Ps always holds the arc start, the interior crossings and the arc end. With no
            ' interior crossing both flags stay True and a single arc from Ps(0) to Ps(1) is
            ' rebuilt.
            If Ps.Length > 2 Then
                ' CrossFid must be index-aligned with CrossPS: the position of the crossing
                ' nearest each arc end selects the features that cross there.
                Dim Index_LeftMax As Integer = CrossPS.IndexOf(Ps(1))
                Dim Index_RightMax As Integer = CrossPS.IndexOf(Ps(Ps.Length - 2))
                If Index_LeftMax = -1 Or Index_RightMax = -1 Then
                    Exit Sub
                End If
                Dim OutGblock As GraphicsBlock
                Dim OutPlyBlock As PolyLineBlock
                Dim OutArcBlock As ArcBlock
                ' CrossFid entries are 1-based collections, hence the loop from 1 to Count.
                For i = 1 To CrossFid(Index_LeftMax).Count
                    OutGblock = CadObj.GetObjValue(fno, CrossFid(Index_LeftMax)(i))
                    If OutGblock Is Nothing Then
                        Continue For
                    End If
                    '在左端查找是否有碰撞关系
                    Dim OutWidth As Integer = GetPlybyfid(fno, CrossFid(Index_LeftMax)(i)) / 2
                    If TypeOf OutGblock Is PolyLineBlock Then
                        OutPlyBlock = New PolyLineBlock
                        If CadObj.GetObjValue(OutPlyBlock, fno, CrossFid(Index_LeftMax)(i)) Then
                            Dim Out_p1(1) As PointDouble, Out_p2(1) As PointDouble
                            ' Only the first two vertices of the crossing polyline are used to
                            ' build its outline band.
                            GetIntOutLine(Out_p1, Out_p2, OutPlyBlock.ps(0), OutPlyBlock.ps(1), OutWidth)
                            '判断新生成的线是否存在碰撞关系
                            If ComponentMath.IsVisibeInRect(Out_p1(0), Out_p1(1), Out_p2(0), Out_p2(1), Ps(0)) Then
                                ' The arc start lies inside the crossing pipe, so the first
                                ' sub-arc will not be created.
                                b_Lis = False
                                Exit For
                            End If
                        End If
                    Else
                        OutArcBlock = New ArcBlock
                        If (CadObj.GetObjValue(OutArcBlock, fno, CrossFid(Index_LeftMax)(i))) Then
                            Dim ArcOriginPt As PointDouble
                            ' The centre is taken from the middle of the block's bounding box,
                            ' rounded to whole units, and the radius from half its width.
                            ArcOriginPt.X = CInt((OutArcBlock.DblMbr.XMax + OutArcBlock.DblMbr.XMin) / 2)
                            ArcOriginPt.Y = CInt((OutArcBlock.DblMbr.YMax + OutArcBlock.DblMbr.YMin) / 2)
                            Dim ArcRadius As Double = (OutArcBlock.DblMbr.XMax - OutArcBlock.DblMbr.XMin) / 2
                            ' Angles are mirrored and swapped before the test, e.g. StartAng 30
                            ' and EndAng 90 are passed as 270 to 330.
                            If ComponentMath.IsVisibeInArc(ArcOriginPt, ArcRadius, 360 - OutArcBlock.EndAng, 360 - OutArcBlock.StartAng, OutWidth, Ps(0)) Then
                                b_Lis = False
                                Exit For
                            End If
                        End If
                    End If
                Next
                ' Same test for the end side, checking the arc end point Ps(last) and clearing
                ' b_Lio.
                For i = 1 To CrossFid(Index_RightMax).Count
                    OutGblock = CadObj.GetObjValue(fno, CrossFid(Index_RightMax)(i))
                    If OutGblock Is Nothing Then
                        Continue For
                    End If
                    Dim OutWidth As Integer = GetPlybyfid(fno, CrossFid(Index_RightMax)(i)) / 2
                    If TypeOf OutGblock Is PolyLineBlock Then
                        OutPlyBlock = New PolyLineBlock
                        If CadObj.GetObjValue(OutPlyBlock, fno, CrossFid(Index_RightMax)(i)) Then
                            Dim Out_p1(1) As PointDouble, Out_p2(1) As PointDouble
                            GetIntOutLine(Out_p1, Out_p2, OutPlyBlock.ps(0), OutPlyBlock.ps(1), OutWidth)
                            If ComponentMath.IsVisibeInRect(Out_p1(0), Out_p1(1), Out_p2(0), Out_p2(1), Ps(Ps.Length - 1)) Then
                                b_Lio = False
                                Exit For
                            End If
                        End If
                    Else
                        OutArcBlock = New ArcBlock
                        If (CadObj.GetObjValue(OutArcBlock, fno, CrossFid(Index_RightMax)(i))) Then
                            Dim ArcOriginPt As PointDouble
                            ArcOriginPt.X = CInt((OutArcBlock.DblMbr.XMax + OutArcBlock.DblMbr.XMin) / 2)
                            ArcOriginPt.Y = CInt((OutArcBlock.DblMbr.YMax + OutArcBlock.DblMbr.YMin) / 2)
                            Dim ArcRadius As Double = (OutArcBlock.DblMbr.XMax - OutArcBlock.DblMbr.XMin) / 2
                            If ComponentMath.IsVisibeInArc(ArcOriginPt, ArcRadius, 360 - OutArcBlock.EndAng, 360 - OutArcBlock.StartAng, OutWidth, Ps(Ps.Length - 1)) Then
                                b_Lio = False
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
            ' Which pieces are created, for Ps of four points (start, two crossings, end): both
            ' flags give pieces 0,1,2; only b_Lis gives 0,1; only b_Lio gives 1,2; neither gives
            ' piece 1 alone.
            Dim BeginAng As Double = 0, EndAng As Double = 0
            If b_Lio And b_Lis Then
                '起点终点都可以新生成管线
                For i = 0 To Ps.Length - 2
                    BeginAng = ComponentMath.GetLineAngle(Ps(i), rArcs.OriginPt)
                    EndAng = ComponentMath.GetLineAngle(Ps(i + 1), rArcs.OriginPt)
                    ' Keeps the sweep positive across zero, e.g. 350 to 10 becomes 350 to 370.
                    If EndAng < BeginAng Then EndAng += 360
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, BeginAng, EndAng, CurPly, type)
                Next
            ElseIf b_Lis Then
                '起点可能新生成管线
                For i = 0 To Ps.Length - 3
                    BeginAng = ComponentMath.GetLineAngle(Ps(i), rArcs.OriginPt)
                    EndAng = ComponentMath.GetLineAngle(Ps(i + 1), rArcs.OriginPt)
                    If EndAng < BeginAng Then EndAng += 360
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, BeginAng, EndAng, CurPly, type)
                Next
            ElseIf b_Lio Then
                '终点可能新生成管线
                For i = 1 To Ps.Length - 2
                    BeginAng = ComponentMath.GetLineAngle(Ps(i), rArcs.OriginPt)
                    EndAng = ComponentMath.GetLineAngle(Ps(i + 1), rArcs.OriginPt)
                    If EndAng < BeginAng Then EndAng += 360
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, BeginAng, EndAng, CurPly, type)
                Next
            Else
                ' With a single interior crossing there is no middle piece left to create.
                If Ps.Length = 3 Then
                    Exit Sub
                End If
                For i = 1 To Ps.Length - 3
                    BeginAng = ComponentMath.GetLineAngle(Ps(i), rArcs.OriginPt)
                    EndAng = ComponentMath.GetLineAngle(Ps(i + 1), rArcs.OriginPt)
                    If EndAng < BeginAng Then EndAng += 360
                    CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, BeginAng, EndAng, CurPly, type)
                Next
            End If
        Else
            '未与其他管线碰撞
            CalNewArcInfo(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, CurPly, type)
        End If
    End Sub

    ''' <summary>
    ''' Breaks the segment rPS(0)-rPS(1) at the crossings in CrossPS into consecutive pieces.
    ''' Afterwards rPS holds the pieces as point pairs and CrossPS contains both end points.
    ''' </summary>
    Private Sub NewLineBreak(ByVal CurPly As Integer)
        Dim IsP1 As Boolean = False '标记端点是否包含在联合点中
        Dim IsP2 As Boolean = False
        ' With no crossings, rPS is kept as a single piece and its end points become the crossing
        ' list used later by Adjust.
        If CrossPS.Count = 0 Then
            '数组中为0
            CrossPS.Add(rPS(0))
            CrossPS.Add(rPS(1))
        ElseIf CrossPS.Count > 0 Then
            ' TmpPs collects the start point, then every crossing that is not an end point, then
            ' the end point.
            Dim TmpPs(0) As PointDouble
            '将端点加入 再排序
            TmpPs(0) = rPS(0)
            '集合点中包含端点值时，不加入
            For i = 0 To CrossPS.Count - 1
                ' Because of ElseIf, a crossing equal to rPS(0) is not also compared with rPS(1).
                If IsSamePoint(CrossPS(i), rPS(0)) Then
                    IsP1 = True
                ElseIf IsSamePoint(CrossPS(i), rPS(1)) Then
                    IsP2 = True
                Else
                    ReDim Preserve TmpPs(TmpPs.Length)
                    TmpPs(TmpPs.Length - 1) = CrossPS(i)
                End If
            Next
            ' End points are added to CrossPS only when absent, so Adjust later visits each end
            ' once.
            If IsP1 = False Then
                CrossPS.Add(rPS(0))
            End If
            If IsP2 = False Then
                CrossPS.Add(rPS(1))
            End If
            ReDim Preserve TmpPs(TmpPs.Length)
            TmpPs(TmpPs.Length - 1) = rPS(1)
            '将存储反W点的数组按照顺序排列
            If Math.Abs(rPS(0).X - rPS(1).X) < 0.05 Then
                MinPointToY(TmpPs)
            Else
                MinPointToX(TmpPs)
            End If

            ' n ordered points become n-1 pieces stored as pairs, e.g. A,C,B gives rPS = A,C,C,B.
            ReDim rPS((TmpPs.Length - 1) * 2 - 1)
            For i = 0 To TmpPs.Length - 2
                rPS(i * 2) = TmpPs(i)
                rPS(i * 2 + 1) = TmpPs(i + 1)
            Next
        End If
        If rPS Is Nothing Then
            Exit Sub
        End If
        For i = 0 To rPS.Length - 1 Step 2
            ' Pieces shorter than 0.05, such as two crossings at one spot, are skipped.
            If CalcDistance(rPS(i), rPS(i + 1)) < 0.05 Then
                Continue For
            End If
            CalNewLineInfo(rPS(i), rPS(i + 1), CurPly)
        Next
    End Sub
    '此函数功能：
    '将交点数组中不在圆弧首尾点范围内的点找出来，存入数组Ps 然后将数组Ps中的点根据角度排序
    Private Sub ComminuteNewArc(ByVal CrossPoints() As PointDouble, ByRef Ps() As PointDouble)
        ' ArcPs receives the arc start point and end point.
        Dim ArcPs() As PointDouble = Nothing
        '获取圆弧的首尾点
        GetArcTowPs(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, ArcPs)
        ' Ps(0) is the arc start and is never moved by the ordering below.
        ReDim Ps(0)
        Ps(0) = ArcPs(0)
        For i = 0 To CrossPoints.Length - 1
            If Not IsSamePoint(CrossPoints(i), ArcPs(0)) Then
                If Not IsSamePoint(CrossPoints(i), ArcPs(1)) Then
                    ReDim Preserve Ps(Ps.Length)
                    Ps(Ps.Length - 1) = CrossPoints(i)
                End If
            End If
        Next
        ReDim Preserve Ps(Ps.Length)
        Ps(Ps.Length - 1) = ArcPs(1)
        Dim Angle As Double = 1000, TowAngle As Double = 0, newPS As PointDouble
        '将Ps中的点按照逆时针的角度进行排序
        For i = 0 To Ps.Length - 3
            Angle = GetTowLinesAngle(Ps(i), Ps(i + 1), rArcs.OriginPt)
            For j = i + 2 To Ps.Length - 1
                TowAngle = GetTowLinesAngle(Ps(i), Ps(j), rArcs.OriginPt)
                If TowAngle < Angle Then
                    Angle = TowAngle
                    newPS = Ps(i + 1)
                    Ps(i + 1) = Ps(j)
                    Ps(j) = newPS
                End If
            Next
        Next
    End Sub


    ''' <summary>
    ''' Finds existing polylines in layer fno whose first two vertices are parallel to rPS and
    ''' passes each one to Parallel. The result is always True.
    ''' </summary>
    Public Function YCLLine() As Boolean
        Dim BufferWidth As Integer
        ' Half the ply of the current type, rounded by CInt, is the buffer around the segment.
        BufferWidth = CInt(GetPlyByType(type) / 2)
        Dim dblmbr As New MBRVar
        Dim p1(1) As PointDouble, p2(1) As PointDouble
        GetIntOutLine(p1, p2, rPS(0), rPS(1), BufferWidth)
        LayerObjectClass.GetMbrValue(p1, p2, dblmbr)
        Dim Fid As Integer(), Ps As PointDouble, Ps1 As PointDouble
        Dim Gblock As GraphicsBlock
        Fid = Nothing
        ' Fid receives the ids of layer objects within the buffered segment's bounding box.
        CadObj.GetLayerObj(fno, dblmbr.XMin, dblmbr.YMin, dblmbr.XMax, dblmbr.YMax, Fid, True)
        If Fid Is Nothing OrElse Fid.Length = 0 Then Return True
        For i = 0 To Fid.Length - 1
            Gblock = Nothing
            Gblock = CadObj.GetObjValue(fno, Fid(i))
            If Gblock Is Nothing Then Continue For
            If TypeOf Gblock Is PolyLineBlock Then
                Ps = DirectCast(Gblock, PolyLineBlock).ps(0)
                Ps1 = DirectCast(Gblock, PolyLineBlock).ps(1)
                If IsParallel(rPS(0), rPS(1), Ps, Ps1) Then
                    Parallel(rPS(0), rPS(1), Ps, Ps1, Fid(i))
                End If
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Finds existing arcs in layer fno that IsArcParallel reports parallel to rArcs and passes
    ''' each one to ArcParallel. BufferWidth plays no part in the search.
    ''' </summary>
    Public Sub YCLArc()
        Dim BufferWidth As Integer
        BufferWidth = CInt(GetPlyByType(type) / 2)
        Dim Dblmbr As New MBRVar
        Dim dblmbr1 As MBRDoubleVar = OverlayClass.GetMbrByArc(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle)
        ' The Double bounding box of the arc is converted to MBRVar for the layer query.
        LayerObjectClass.SetMbrByDblmbr(dblmbr1, Dblmbr)
        Dim Gblock As GraphicsBlock
        Dim fid() As Integer = Nothing
        CadObj.GetLayerObj(fno, Dblmbr.XMin, Dblmbr.YMin, Dblmbr.XMax, Dblmbr.YMax, fid, True)
        If fid Is Nothing Then Exit Sub
        If fid.Length = 0 Then Exit Sub
        For i = 0 To fid.Length - 1
            Gblock = Nothing
            Gblock = CadObj.GetObjValue(fno, fid(i))
            If Gblock Is Nothing Then Continue For
            If TypeOf Gblock Is ArcBlock Then
                ' Each candidate arc's centre and radius are derived from its bounding box.
                If IsArcParallel(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, ComponentMath.GetOriginPtByMbr(Gblock.DblMbr), ComponentMath.GetRadiusByMbr(Gblock.DblMbr)) Then
                    ArcParallel(rArcs.OriginPt, rArcs.Radius, rArcs.StartAngle, rArcs.EndAngle, Gblock, fid(i))
                End If
            End If
        Next
    End Sub
    Private Function IsNeedArc() As Boolean

    End Function
    ''' <summary>
    ''' The first pass adjusts the outlines at every crossing point; DealYGX runs in a second pass
    ''' so it sees the results of all crossings.
    ''' </summary>
    Public Sub Adjust()
        Dim mPoints As New ArrayList
        For i = 0 To CrossPS.Count - 1
            FindCrossPtLine(CrossPS(i), mPoints)
            ' IsT 2 adds closing lines only for pipes that IsTWall reports false.
            SameWallAdjust(mPoints, CrossPS(i), 2)
            Dim TzPoints As ArrayList, ZwPoints As ArrayList
            TzPoints = Nothing
            ZwPoints = Nothing
            FindCrossPtTZLine(mPoints, TzPoints, ZwPoints)
            ZWallMidLineAdjust(mPoints, TzPoints, ZwPoints, CrossPS(i))
            ' IsT 1 then adds closing lines only for the pipes that IsTWall reports true.
            SameWallAdjust(TzPoints, CrossPS(i), 1)
        Next
        For i = 0 To CrossPS.Count - 1
            FindCrossPtLine(CrossPS(i), mPoints)
            DealYGX(mPoints, CrossPS(i))
        Next


    End Sub
    ''' <summary>
    ''' Adjusts the outlines of the pipes listed in SamePsFids at point cPt. IsT chooses which pipes
    ''' get a closing line: 1 only those IsTWall reports true, 2 only those it reports false, 3 all.
    ''' </summary>
    Private Sub SameWallAdjust(ByVal SamePsFids As ArrayList, ByVal cPt As PointDouble, ByVal IsT As Integer)
        If SamePsFids.Count <= 1 Then
            If SamePsFids Is Nothing Then Exit Sub '无需处理
            ' An empty list needs no work.
            If SamePsFids.Count <= 0 Then Exit Sub
            Dim TowLine0 As LineArc = SamePsFids(0)
            If TowLine0.Type = 1 Then
                Dim TowLine As LineArc = SamePsFids(0)
                ' The array index is Angle Mod 100, e.g. 207 gives 7; MediPs, InnerPs and OuterPs
                ' hold that pipe's start at Index*2 and its end at Index*2+1.
                Dim Index As Integer = TowLine.Angle Mod 100
                Dim MiPs() As PointDouble = Nothing
                GetCloseLinePs(MediPs(Index * 2), MediPs(Index * 2 + 1), InnerPs(Index * 2), cPt, SelectTypes(Index), MiPs)
                If MiPs Is Nothing Then Exit Sub
                If IsT = 3 Then
                    AddCloseLine(MiPs(0), MiPs(1), SelectTypes(Index))
                Else
                    Dim ZwIsT As Boolean = IsTWall(SelectTypes(Index))
                    If (IsT = 1 AndAlso ZwIsT = True) OrElse (IsT = 2 AndAlso ZwIsT = False) Then
                        AddCloseLine(MiPs(0), MiPs(1), SelectTypes(Index))
                    End If
                End If
                ' If the start-inner point to MiPs(0) runs in the middle line's direction, MiPs(0)
                ' is taken as the inner end, otherwise MiPs(1).
                Dim BaseAng As Double = GetLineAngle(MediPs(Index * 2 + 1), MediPs(Index * 2))
                If IsSameAngle(BaseAng, GetLineAngle(MiPs(0), InnerPs(Index * 2))) Then
                    ' Only the end slot Index*2+1 is rewritten, whichever end cPt is.
                    InnerPs(Index * 2 + 1) = MiPs(0)
                    OuterPs(Index * 2 + 1) = MiPs(1)
                Else
                    InnerPs(Index * 2 + 1) = MiPs(1)
                    OuterPs(Index * 2 + 1) = MiPs(0)
                End If
            Else
                Dim ArcLine As LineArc = SamePsFids(0)
                ' Same index rule for arcs, into MidArcs, IntArcs, OutArcs and ArcSelectTypes.
                Dim Index As Integer = ArcLine.Angle Mod 100
                Dim MidPs() As PointDouble = Nothing
                GetCloseArcPs(MidArcs(Index).OriginPt, MidArcs(Index).Radius, MidArcs(Index).StartAngle, MidArcs(Index).EndAngle, cPt, ArcSelectTypes(Index), MidPs)
                If MidPs Is Nothing Then Exit Sub
                Dim StarArcPt As PointDouble = GetExtendPt(MidArcs(Index).OriginPt, MidArcs(Index).StartAngle, MidArcs(Index).Radius)
                Dim EndArcPt As PointDouble = GetExtendPt(MidArcs(Index).OriginPt, MidArcs(Index).EndAngle, MidArcs(Index).Radius)
                ' Whichever middle-arc end coincides with cPt gets the inner and outer angle taken
                ' from MidPs(0).
                If IsSamePoint(StarArcPt, cPt) Then
                    IntArcs(Index).StartAngle = GetLineAngle(MidPs(0), MidArcs(Index).OriginPt)
                    OutArcs(Index).StartAngle = GetLineAngle(MidPs(0), MidArcs(Index).OriginPt)
                Else
                    IntArcs(Index).EndAngle = GetLineAngle(MidPs(0), MidArcs(Index).OriginPt)
                    OutArcs(Index).EndAngle = GetLineAngle(MidPs(0), MidArcs(Index).OriginPt)
                End If
            End If
        Else
            '两根管线相交
            If SamePsFids.Count = 2 Then
                ' Two pipes are merged directly only if both are lines or both are arcs, are
                ' parallel and have the same select type; otherwise they fall through to the
                ' general handling.
                Dim TowLine0 As LineArc = SamePsFids(0)
                Dim TowLine1 As LineArc
                If TowLine0.Type = 1 Then
                    TowLine1 = SamePsFids(1)
                    If TowLine1.Type = 1 Then
                        Dim Index0 As Integer = CType(SamePsFids(0), LineArc).Angle Mod 100
                        Dim Index1 As Integer = CType(SamePsFids(1), LineArc).Angle Mod 100
                        '若为平行的情况 将 Index1的关联点赋值到Index0 同一侧的值
                        If IsParallel(MediPs(Index0 * 2), MediPs(Index0 * 2 + 1), MediPs(Index1 * 2), MediPs(Index1 * 2 + 1)) Then
                            If SelectTypes(Index1) = SelectTypes(Index0) Then
                                ' Makes Index0 the larger index, so the pipe with the higher index
                                ' absorbs the other.
                                If Index0 < Index1 Then
                                    Dim TempIndex As Integer
                                    TempIndex = Index0
                                    Index0 = Index1
                                    Index1 = TempIndex
                                End If
                                ' Marks the absorbed pipe: -1 becomes 0, a positive id is negated,
                                ' zero or negative stays.
                                If SelectFids(Index1) = -1 Then
                                    SelectFids(Index1) = 0
                                ElseIf SelectFids(Index1) > 0 Then
                                    SelectFids(Index1) = -SelectFids(Index1)
                                End If
                                ' Index0's middle line now ends where Index1's begins.
                                MediPs(Index0 * 2 + 1) = MediPs(Index1 * 2)
                                Dim ll_p(1) As PointDouble
                                ll_p(0) = OuterPs(Index0 * 2)
                                ll_p(1) = OuterPs(Index1 * 2)
                                ' The side test uses Index0's updated end point, so it must follow
                                ' the assignment above.
                                If IsSameSideToLine(MediPs(Index0 * 2), MediPs(Index0 * 2 + 1), ll_p) Then
                                    OuterPs(Index0 * 2 + 1) = OuterPs(Index1 * 2)
                                    InnerPs(Index0 * 2 + 1) = InnerPs(Index1 * 2)
                                Else
                                    OuterPs(Index0 * 2 + 1) = InnerPs(Index1 * 2)
                                    InnerPs(Index0 * 2 + 1) = OuterPs(Index1 * 2)
                                End If
                                ' A merged pair skips OrderByAngle and CrossPtAdjust.
                                Exit Sub
                            End If
                        End If
                    End If
                ElseIf TowLine0.Type = 2 Then
                    TowLine1 = SamePsFids(1)
                    If TowLine1.Type = 2 Then
                        Dim Index0 As Integer = CType(SamePsFids(0), LineArc).Angle Mod 100
                        Dim Index1 As Integer = CType(SamePsFids(1), LineArc).Angle Mod 100
                        If IsArcParallel(MidArcs(Index0).OriginPt, MidArcs(Index0).Radius, MidArcs(Index0).StartAngle, MidArcs(Index0).EndAngle, MidArcs(Index1).OriginPt, MidArcs(Index1).Radius) Then
                            If ArcSelectTypes(Index1) = ArcSelectTypes(Index0) Then

                                ' Any value other than -1 is negated.
                                If ArcSelectFids(Index1) = -1 Then
                                    ArcSelectFids(Index1) = 0
                                Else
                                    ArcSelectFids(Index1) = -ArcSelectFids(Index1)
                                End If

                                Dim Ps0 As PointDouble = GetExtendPt(MidArcs(Index0).OriginPt, MidArcs(Index0).StartAngle, MidArcs(Index0).Radius)
                                Dim Ps1 As PointDouble = GetExtendPt(MidArcs(Index1).OriginPt, MidArcs(Index1).EndAngle, MidArcs(Index1).Radius)

                                ' If Index1 ends where Index0 starts, Index0 takes Index1's start
                                ' angle; otherwise it takes Index1's end angle. Its other angle
                                ' keeps its value.
                                If IsSamePoint(Ps0, Ps1) Then
                                    MidArcs(Index0).StartAngle = MidArcs(Index1).StartAngle
                                    MidArcs(Index0).EndAngle = MidArcs(Index0).EndAngle
                                    IntArcs(Index0).StartAngle = IntArcs(Index1).StartAngle
                                    IntArcs(Index0).EndAngle = IntArcs(Index0).EndAngle
                                    OutArcs(Index0).StartAngle = OutArcs(Index1).StartAngle
                                    OutArcs(Index0).EndAngle = OutArcs(Index0).EndAngle
                                Else
                                    MidArcs(Index0).StartAngle = MidArcs(Index0).StartAngle
                                    MidArcs(Index0).EndAngle = MidArcs(Index1).EndAngle
                                    IntArcs(Index0).StartAngle = IntArcs(Index0).StartAngle
                                    IntArcs(Index0).EndAngle = IntArcs(Index1).EndAngle
                                    OutArcs(Index0).StartAngle = OutArcs(Index0).StartAngle
                                    OutArcs(Index0).EndAngle = OutArcs(Index1).EndAngle
                                End If
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            End If
            ' Three or more pipes, or pairs not merged above, are ordered by angle and then
            ' trimmed together by CrossPtAdjust.
            OrderByAngle(SamePsFids)
            CrossPtAdjust(SamePsFids, cPt, IsT)
        End If
    End Sub


End Class
