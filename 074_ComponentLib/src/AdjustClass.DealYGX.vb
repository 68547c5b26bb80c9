' Adjusts channel-style symbols where several of them meet at a crossing point. Each symbol is
' drawn as a middle line between an inner and an outer wall line. Segment k keeps its middle,
' inner and outer endpoints in slots 2k and 2k+1 of MediPs, InnerPs and OuterPs, with its feature
' id and type at position k of SelectFids and SelectTypes, while CrossPS collects known crossing
' points. ColectYGX rebuilds walls that have collapsed to a point and pulls nearby layer features
' into the selection. DealYGX sorts the lines at a crossing by angle and lets FindConnerLine find
' each straight segment's previous and following neighbours, from the sorted list or by searching
' with FindIndexbyOrderAngle and FindLinArcByOrderAngle, after which UpdateYGL joins each
' neighbour pair at its corner. GetParam and ApendParam read and write the height properties kept
' for a segment in the item and property tables.
Imports CadLib
Imports Func.ComponentMath
Imports Func.LayParamClass
Imports Func.LayerObjectClass

Partial Public Class AdjustClass
    Inherits BaseComponet

#Region "获取元素属性项"
    ''' <summary>
    ''' Resolves the two upper heights for a segment running from pt1 to pt2, and its lower height,
    ''' by following the item table from id to its property record and reading that record's stored
    ''' endpoints and heights. When pt1 matches either stored endpoint, the stored first upper
    ''' height is kept and the pt2 height is interpolated by CalHeight; otherwise pt1 is
    ''' interpolated and the stored second height is kept. Returns False when either lookup fails,
    ''' leaving the ByRef outputs unchanged.
    ''' </summary>
    Private Function GetParam(ByVal obj As GraphicsBlock, ByVal id As Integer, ByVal pt1 As PointDouble, ByRef upheight1 As String, ByVal pt2 As PointDouble, ByRef upheight2 As String, ByRef downheight As String) As Boolean
        Dim id1 As Integer = 0
        Dim id2 As Integer = 0
        id1 = id
        id2 = 0
        Dim ptlast1, ptlast2 As PointDouble


        Dim upheight1_Old As String = ""
        Dim upheight2_Old As String = ""
        Dim downheight_Old As String = ""

        Dim isproper As Integer = 0
        Dim zcdheight_old As String
        ' The item lookup yields id2, the key of the property record read next; a failed lookup
        ' returns 0, which converts to False.
        If Not GetLay_cpt_itemIds(id1, 0, isproper, 0, id2) Then
            Return (0)
        End If
        ptlast1 = New PointDouble
        ptlast2 = New PointDouble
        If Not GetLay_cpt_property(id2, ptlast1, upheight1_Old, ptlast2, upheight2_Old, downheight_Old, zcdheight_old, isproper) Then
            Return (0)
        End If

        '这里判断 ptlast1 是否和Pt1 点相等 可能 和 第二端点也会相等 那么相当于 上下高程对调了
        If (IsSamePoint(pt1, ptlast1)) Or (IsSamePoint(pt1, ptlast2)) Then
            ' pt1 sits on a stored end, so its upper height is taken as stored and only the height
            ' at pt2 is derived.
            upheight1 = upheight1_Old
            If TypeOf obj Is PolyLineBlock Then
                ' Polylines interpolate between the stored endpoints directly; other blocks use
                ' their own begin and end points plus the origin point derived from their bounding
                ' rectangle.
                upheight2 = CalHeight(ptlast1, upheight1_Old, ptlast2, upheight2_Old, pt2)
            Else
                Dim ptget As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim pt12 As PointDouble
                Dim pt22 As PointDouble
                pt12 = New PointDouble
                pt22 = New PointDouble
                obj.GetBegEndPoint(pt12, pt22)
                upheight2 = CalHeight(pt12, upheight1_Old, pt22, upheight2_Old, pt2, ptget)
            End If

        Else
            '20140323  解决 (小中线) 三线符号方向不一致时 上下高程对调的问题
            If TypeOf obj Is PolyLineBlock Then
                ' pt1 is a new point, so its height is interpolated between the stored endpoint
                ' heights, and the second upper height is carried over unchanged.
                upheight1 = CalHeight(ptlast1, upheight1_Old, ptlast2, upheight2_Old, pt1)
            Else
                Dim ptget As PointDouble = GetOriginPtByMbr(obj.DblMbr)
                Dim pt12 As PointDouble
                Dim pt22 As PointDouble
                pt12 = New PointDouble
                pt22 = New PointDouble
                obj.GetBegEndPoint(pt12, pt22)
                upheight1 = CalHeight(pt12, upheight1_Old, pt22, upheight2_Old, pt1, ptget)
            End If
            upheight2 = upheight2_Old
        End If
        ' The lower height does not depend on where the segment was cut and is passed through as
        ' stored.
        downheight = downheight_Old
        Return True
    End Function
#End Region

#Region "插入新符号(线)"
    ''' <summary>
    ''' Creates an item row and its property row together: both next ids are taken before either
    ''' insert, the item row references the property id, and the property row stores the heights,
    ''' Isproper and both endpoint coordinates. Returns the new item id.
    ''' </summary>
    Private Function ApendParam(ByVal upheight1 As String, ByVal pt1 As PointDouble, ByVal upheight2 As String, ByVal pt2 As PointDouble, ByVal downheight As String, ByVal zcdheight As String, ByVal Isproper As Integer) As Integer
        Dim id As Integer = GetLay_cpt_itemNextId()
        Dim newcpt_property_id As Integer = GetLay_cpt_propertyNextId
        Insertlay_cpt_item(id, newcpt_property_id, 0, 0, 0)
        Insertlay_cpt_property(newcpt_property_id, Isproper, upheight1, upheight2, downheight, zcdheight, pt1.X, pt1.Y, pt2.X, pt2.Y)
        Return id
    End Function
#End Region


#Region "处理那不完整的沟谷区(包括二条相交沟谷)，产生新线"

#Region "处理区(各条谷脊线)在交叉点"
    ''' <summary>
    '''处理沟谷区 
    ''' </summary>
    ''' <param name="Psfids">沟谷区的所有谷脊线 oldmediPs 记录了选择的元素都有那些线的端点</param>
    Private Sub DealYGX(ByVal Psfids As ArrayList, ByVal Crosspt As PointDouble)
        ' Works on the lines meeting at one crossing point; a missing or empty list does nothing.
        If Psfids Is Nothing Then
            Exit Sub
        End If
        If Psfids.Count = 0 Then
            Exit Sub
        End If

        ' Sorting first matters because FindConnerLine treats neighbouring list entries, wrapping
        ' at both ends, as the previous and following lines around Crosspt.
        OrderByAngle(Psfids)


        For i As Integer = 0 To Psfids.Count - 1

            Dim curLine As LineArc = Psfids.Item(i)
            ' Type 2 entries are arcs and are skipped here; only straight segments have their
            ' corners processed.
            If curLine.Type = 2 Then
                Continue For
            End If
            ''线段
            Call FindConnerLine(i, Psfids, Crosspt)

        Next

    End Sub

    ''' <summary>
    ''' 决定是否是一个完整的沟谷线
    ''' </summary>
    Private Function IsYGX1(ByVal Index As Integer, ByVal psfids As Collection, ByRef Cps() As PointDouble) As Boolean
        ' Runs the same wall-versus-middle angle test as FindConnerLine, but returns the deviating
        ' wall end points in Cps and collapses each such wall onto its end point. Angle Mod 100 is
        ' the segment position k, whose endpoints live at slots 2k and 2k+1; for example, an Angle
        ' of 305 gives k = 5 and slots 10 and 11.
        Dim curLine As LineArc = psfids.Item(Index)
        Dim arc As LineArc = curLine

        If curLine.Type = 1 Then
            Dim li_ang1, li_tmpang, li_tmpang2 As Double
            Dim npos As Integer = arc.Angle Mod 100
            li_ang1 = GetLineAngle(MediPs(npos * 2), MediPs(npos * 2 + 1)) '计算当前的角度
            li_tmpang = 0
            ' A wall whose two ends coincide has no direction of its own, so it borrows the middle
            ' line's angle and counts as aligned.
            If IsSamePoint(InnerPs(npos * 2), InnerPs(npos * 2 + 1)) Then '输入的前后两点重复
                li_tmpang = li_ang1
            Else
                li_tmpang = GetLineAngle(InnerPs(npos * 2), InnerPs(npos * 2 + 1))
            End If
            li_tmpang2 = 0
            If IsSamePoint(OuterPs(npos * 2), OuterPs(npos * 2 + 1)) Then '输入的前后两点重复
                li_tmpang2 = li_ang1
            Else
                li_tmpang2 = GetLineAngle(OuterPs(npos * 2), OuterPs(npos * 2 + 1))
            End If

            '如果内外边线均和中线在一个向量上 则不需要处理 
            If Math.Abs(li_ang1 - li_tmpang) < 1 AndAlso Math.Abs(li_ang1 - li_tmpang2) < 1 Then
                ' Both walls within 1 of the middle line's angle means the segment already runs
                ' straight and needs no change.
                Return False
            End If
            If Math.Abs(li_ang1 - li_tmpang) > 1 AndAlso Math.Abs(li_ang1 - li_tmpang2) > 1 Then
                '说明 需要处理
                ReDim Cps(1)
                Cps(0) = InnerPs(npos * 2 + 1)
                Cps(1) = OuterPs(npos * 2 + 1)
                ' Moving the start onto the end collapses the wall to a single point, which is the
                ' state ColectYGX looks for when rebuilding walls.
                InnerPs(npos * 2) = InnerPs(npos * 2 + 1)
                OuterPs(npos * 2) = OuterPs(npos * 2 + 1)
            ElseIf (Math.Abs(li_ang1 - li_tmpang) > 1) Then
                '说明 中线 内壁线 不在一个向量上 需要处理中线 内壁线
                ReDim Cps(0)
                Cps(0) = InnerPs(npos * 2 + 1)
                InnerPs(npos * 2) = InnerPs(npos * 2 + 1)
            ElseIf (Math.Abs(li_ang1 - li_tmpang2) > 1) Then
                '说明 中线 外壁线 不在一个向量上 需要处理中线 外壁线
                ReDim Cps(0)
                Cps(0) = OuterPs(npos * 2 + 1)
                OuterPs(npos * 2) = OuterPs(npos * 2 + 1)
            End If

            ' Type 2 returns Nothing, which converts to False; any other type falls through and
            ' also yields False.
            Return True
        ElseIf (curLine.Type = 2) Then
            '弧
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' 处理区(各条谷脊线)在交叉点
    ''' </summary>
    ''' <param name="Index">第一条线的索引</param>
    ''' <param name="psfids">参与调整的要素</param>
    ''' <param name="CrossPt">调整完成的交叉点</param>
    Private Function FindConnerLine(ByVal index As Integer, ByVal psfids As ArrayList, ByVal CrossPt As PointDouble) As Boolean
        ' Handles one straight segment at the crossing. It determines which walls bend away from
        ' the middle line and finds the lines before and after it around CrossPt. When both
        ' neighbours are found, it moves the bent wall start and has UpdateYGL join the two
        ' neighbours. Every path that reaches the end returns the default False.
        Dim curLine As LineArc = psfids.Item(index)
        Dim arc As LineArc = curLine

        ' npos is decoded as in IsYGX1, and the wall angles are computed the same way, including
        ' the borrowed angle for collapsed walls.
        Dim npos As Integer = arc.Angle Mod 100
        Dim li_ang1, li_tmpang, li_tmpang2 As Double
        li_ang1 = GetLineAngle(MediPs(npos * 2), MediPs(npos * 2 + 1)) '计算当前的角度
        li_tmpang = 0
        If IsSamePoint(InnerPs(npos * 2), InnerPs(npos * 2 + 1)) Then '输入的前后两点重复
            li_tmpang = li_ang1
        Else
            li_tmpang = GetLineAngle(InnerPs(npos * 2), InnerPs(npos * 2 + 1))
        End If
        li_tmpang2 = 0
        If IsSamePoint(OuterPs(npos * 2), OuterPs(npos * 2 + 1)) Then '输入的前后两点重复
            li_tmpang2 = li_ang1
        Else
            li_tmpang2 = GetLineAngle(OuterPs(npos * 2), OuterPs(npos * 2 + 1))
        End If


        '如果内外边线均和中线在一个向量上 则不需要处理 
        If Math.Abs(li_ang1 - li_tmpang) < 1 AndAlso Math.Abs(li_ang1 - li_tmpang2) < 1 Then
            ' When both walls are aligned there is nothing to adjust, and no neighbour search is
            ' made.
            Return False
        End If

        '创建一个点数组 存储逻辑坐标
        Dim pt() As PointDouble = Nothing
        Dim isonly As Integer = 0  '转折点是看不见的
        ' isonly records which walls deviate: 1 for inner only, 2 for outer only, 3 for both, in
        ' which case pt(0) is the inner and pt(1) the outer point. Each entry of pt is the second
        ' endpoint of a deviating wall.
        If Math.Abs(li_ang1 - li_tmpang) > 1 AndAlso Math.Abs(li_ang1 - li_tmpang2) > 1 Then
            '说明 需要处理
            ReDim pt(1)
            pt(0) = InnerPs(npos * 2 + 1)
            pt(1) = OuterPs(npos * 2 + 1)
            isonly = 3
        ElseIf (Math.Abs(li_ang1 - li_tmpang) > 1) Then
            '说明 中线 内壁线 不在一个向量上 需要处理中线 内壁线
            ReDim pt(0)
            pt(0) = InnerPs(npos * 2 + 1)
            isonly = 1
        ElseIf (Math.Abs(li_ang1 - li_tmpang2) > 1) Then
            '说明 中线 外壁线 不在一个向量上 需要处理中线 外壁线
            ReDim pt(0)
            pt(0) = OuterPs(npos * 2 + 1)
            isonly = 2
        End If



        ' Crpt, the middle line's first endpoint, decides below whether replacements are sought
        ' among the selected segments or in the layer.
        Dim Crpt As PointDouble = MediPs(npos * 2)

        For j As Integer = 0 To pt.Length - 1 '遍历

            Dim AngleA As Double = 0
            Dim AngleB As Double = 0
            Dim PreIndex As Integer = 0
            Dim HouIndex As Integer = 0

            Dim PreLine As LineArc
            ' The list is circular: entry 0's previous line is the last entry, so with a single
            ' entry the previous line is the segment itself.
            If index = 0 Then
                PreLine = psfids.Item(psfids.Count - 1)
                PreIndex = PreLine.Angle Mod 100
            Else
                PreLine = psfids.Item(index - 1)
                PreIndex = PreLine.Angle Mod 100
            End If


            ' An arc before this segment ends the work for this wall point, so no update is made
            ' for it.
            If PreLine.Type = 2 Then
                Continue For
            End If


            ' A previous line at the same position is this segment itself, which marks the
            ' previous side as missing.
            If PreIndex = npos Then
                PreIndex = -1
            Else


                AngleA = GetTowLinesAngle(MediPs(PreIndex * 2), MediPs(npos * 2), CrossPt)
                AngleB = GetTowLinesAngle(pt(j), MediPs(npos * 2), CrossPt)


                ' The listed previous line is kept only if its angle from this segment about
                ' CrossPt exceeds that of the wall point. Otherwise a replacement is searched for
                ' around Crpt: among the selected segments when Crpt is a recorded crossing point,
                ' else among layer features.
                If AngleA > AngleB Then
                    PreIndex = PreLine.Angle Mod 100
                Else

                    If CrossPS.Contains(Crpt) Then
                        PreIndex = FindLinArcByOrderAngle(Crpt, CrossPt, True)
                    Else

                        ' The layer search may append a newly found feature to the selection; it
                        ' returns that feature's position, or -1 when none qualifies.
                        FindIndexbyOrderAngle(CrossPt, Crpt, npos, True, PreIndex)
                    End If

                End If
            End If


            Dim HouLine As LineArc
            ' The same wrap-around applies to the following line: the last entry's next line is
            ' entry 0. Unlike the previous side, an arc here is not skipped.
            If index = (psfids.Count - 1) Then
                HouLine = psfids.Item(0)
                HouIndex = HouLine.Angle Mod 100
            Else
                HouLine = psfids.Item(index + 1)
                HouIndex = HouLine.Angle Mod 100
            End If
            ' The arguments are passed in the reverse order of the previous side, comparing this
            ' segment against the next line and against the wall point.
            AngleA = GetTowLinesAngle(MediPs(npos * 2), MediPs(HouIndex * 2), CrossPt)
            AngleB = GetTowLinesAngle(MediPs(npos * 2), pt(j), CrossPt)


            ' As on the previous side, the segment itself as its own neighbour marks the following
            ' side as missing, and the angles just computed go unused.
            If HouIndex = npos Then
                HouIndex = -1
            Else
                If AngleA > AngleB Then
                    HouIndex = HouLine.Angle Mod 100
                Else

                    If CrossPS.Contains(Crpt) Then
                        HouIndex = FindLinArcByOrderAngle(Crpt, CrossPt, False)
                    Else
                        FindIndexbyOrderAngle(CrossPt, Crpt, npos, False, HouIndex)
                    End If

                End If
            End If


            ' Only when both neighbours were found is the wall start moved to pt(j) and the pair
            ' joined; with either side missing, the segment is left as it was.
            If Not (PreIndex = -1 And HouIndex = -1) Then
                If (PreIndex <> -1 And HouIndex <> -1) Then
                    '  处理中线和之前一条线
                    If isonly = 1 Then
                        InnerPs(npos * 2) = pt(j)
                    ElseIf isonly = 2 Then
                        OuterPs(npos * 2) = pt(j)
                    ElseIf isonly = 3 Then

                        If j = 0 Then
                            InnerPs(npos * 2) = pt(j)
                        Else
                            OuterPs(npos * 2) = pt(j)
                        End If
                    End If   '相交
                    ' UpdateYGL adjusts the previous and following segments against each other at
                    ' their common corner.
                    UpdateYGL(PreIndex, HouIndex)

                End If
            End If

        Next
    End Function
#End Region

#Region "搜索最近相交点"
    ''' <summary>
    ''' 同一个交叉点 根据角度排序搜索交叉点
    ''' </summary>
    ''' <param name="crossPt">当前交叉点坐标 crospt1</param>
    ''' <param name="otherPt">另外一点  就是那个未调整的点 需要旋转的</param>
    ''' <param name="Index">当前第一点符号 需要旋转的符号</param>
    ''' <param name="IsPre">是否是前处理</param>
    ''' <param name="reIndex">满足条件的 符号 索引 传回</param>
    Private Sub FindIndexbyOrderAngle(ByVal crossPt As PointDouble, ByVal otherPt As PointDouble, ByVal Index As Integer, ByVal IsPre As Boolean, ByRef reIndex As Integer)
        ' Searches the layer for a feature that has otherPt as an endpoint and gives the smallest
        ' GetTowLinesAngle value for its other end and crossPt about otherPt. The segment at Index
        ' is excluded. reIndex stays -1 unless such a feature is found.
        reIndex = -1
        Dim Min_FID_K1 As Integer
        Dim Mbr As New MBRVar
        GetMbrValue(crossPt, otherPt, Mbr)
        Dim fids() As Integer = Nothing
        ' Candidates come from the layer query over the rectangle spanning crossPt and otherPt.
        CadObj.GetLayerObj(fno, Mbr.XMin, Mbr.YMin, Mbr.XMax, Mbr.YMax, fids, True)

        If fids Is Nothing Then
            Exit Sub
        End If

        Min_FID_K1 = 0
        Dim angleA As Double = 360
        For k1 As Integer = 0 To fids.Length - 1
            ' The feature being rotated is never chosen as its own neighbour.
            If fids(k1) = SelectFids(Index) Then

            Else
                Dim tmpgx As GraphicsBlock = CadObj.GetObjValue(fno, fids(k1))
                If tmpgx Is Nothing Then Continue For
                Dim pts1 As New PointDouble
                Dim pte1 As New PointDouble
                tmpgx.GetBegEndPoint(pts1, pte1)
                Dim ptthis As New PointDouble
                ' ptthis is the candidate's end away from otherPt; features that do not touch
                ' otherPt are skipped.
                If IsSamePoint(pts1, otherPt) Then
                    ptthis = pte1
                ElseIf IsSamePoint(pte1, otherPt) Then
                    ptthis = pts1
                Else
                    Continue For
                End If
                ' The two sides pass the rays to GetTowLinesAngle in opposite order, so the
                ' previous and following searches each measure their own angle.
                If IsPre Then

                    '比较角度
                    If GetTowLinesAngle(ptthis, crossPt, otherPt) < angleA Then
                        angleA = GetTowLinesAngle(ptthis, crossPt, otherPt)
                        Min_FID_K1 = fids(k1)
                    End If
                Else
                    '比较角度
                    If GetTowLinesAngle(crossPt, ptthis, otherPt) < angleA Then
                        angleA = GetTowLinesAngle(crossPt, ptthis, otherPt)
                        Min_FID_K1 = fids(k1)
                    End If
                End If

            End If
        Next

        ' Min_FID_K1 stays 0 when no candidate came in under the starting angle of 360, and
        ' reIndex then stays -1.
        If Min_FID_K1 <> 0 Then
            reIndex = Iscontfids(SelectFids, Min_FID_K1)
            If reIndex = -1 Then
                '将他加入调整序列
                GetOldLineInfoByfid(Min_FID_K1)
                ' GetOldLineInfoByfid adds the feature to the selection, and its position is taken
                ' as the last slot of SelectFids.
                reIndex = SelectFids.Length - 1
            End If
        End If

    End Sub

#End Region


#Region "拉伸或缩短"
    ''' <summary>
    ''' 线段求长处理
    ''' </summary>
    ''' <param name="preIndex">第一条线的起始点的Index</param>
    ''' <param name="hzIndex"> 第二条线段的起始点index </param>
    Private Sub UpdateYGL(ByVal preIndex As Integer, ByVal hzIndex As Integer)
        ' Joins two middle lines at their intersection. Each segment may be reversed so its
        ' endpoints are ordered consistently relative to the intersection. The corner is then
        ' computed from the lines, their half widths and the intersection, both segments are
        ' updated, and the reversals are undone. Either index being -1 does nothing.
        If preIndex = -1 Or hzIndex = -1 Then Exit Sub
        Dim intx As PointDouble
        Dim breakPt As PointDouble
        Dim IsRevers As Boolean = False
        Dim isRevers2 As Boolean = False
        ' Half widths are stored as Integer, so odd widths go through VB's round-half-to-even
        ' conversion: a width of 5 gives 2 and a width of 7 gives 4.
        Dim firstplwidth As Integer = GetPlyByType(SelectTypes(preIndex)) / 2
        Dim Secondplwidth As Integer = GetPlyByType(SelectTypes(hzIndex)) / 2
        ''如果之前的一条线和之后的一条线在一条直线上则不处理

        intx = GetTowLineIntersecPt(MediPs(preIndex * 2), MediPs((preIndex * 2 + 1)), MediPs(hzIndex * 2), MediPs((hzIndex * 2 + 1)))
        ' When no intersection point comes back, the two lines are closed by AddLineLinecloseLine
        ' instead.
        If IsPtDblNothing(intx) Then
            AddLineLinecloseLine(preIndex, hzIndex, firstplwidth, Secondplwidth)
            Exit Sub
        End If

        ''这个时候得判断下了 如果长度不一致了 就得转换一下位置了 不然直接增加弧线时 就会有折转现象出现了 4
        ''按最近距离原则 交叉点离首点的距离比较 短的 就放在数组的开头
        Dim diff1 As Double = 0
        Dim diff2 As Double = 0
        IsRevers = False
        isRevers2 = False
        ' Three cases follow: the intersection splits the previous segment, splits the following
        ' one, or splits neither. A segment that is not split is ordered by distance, keeping its
        ' end farther from breakPt first. A split segment is ordered by whether breakPt is one of
        ' its ends, or else by angles about breakPt toward the other segment's far end.
        breakPt = intx
        ''如果这条线与其他符号相交的点不是 线段的首尾点就会拆分线段
        If IsBreakLine(MediPs(preIndex * 2), MediPs(preIndex * 2 + 1), breakPt) Then
            '按相交点到另外一条线段重点的距离比较
            diff1 = CalcDistance(MediPs(hzIndex * 2), breakPt)
            diff2 = CalcDistance(MediPs(hzIndex * 2 + 1), breakPt)
            If diff1 > diff2 Then
                isRevers2 = False
                ''同上一个相同的点
                If IsSamePoint(breakPt, MediPs(preIndex * 2)) Or IsSamePoint(breakPt, MediPs(preIndex * 2 + 1)) Then
                    If IsSamePoint(breakPt, MediPs(preIndex * 2)) Then
                        ' A split point equal to the first end is moved to second place by
                        ' reversing the segment.
                        IsRevers = True
                    Else
                        IsRevers = False
                    End If
                Else
                    '角度大的放在数组开头
                    Dim angle1, angle2 As Double
                    '计算夹角
                    angle1 = GetTowLinesAngle(MediPs(preIndex * 2), MediPs(hzIndex * 2), breakPt)
                    angle2 = GetTowLinesAngle(MediPs(preIndex * 2 + 1), MediPs(hzIndex * 2), breakPt)
                    ' Example: if the first end makes 120 about breakPt with the other line's far
                    ' end and the second end makes 60, angle1 exceeds angle2 and the segment is
                    ' reversed, putting the 60 end first.
                    If angle1 > angle2 Then
                        IsRevers = True
                    Else
                        IsRevers = False
                    End If
                End If
            Else
                isRevers2 = True
                ''同上一个相同的点
                If IsSamePoint(breakPt, MediPs(preIndex * 2)) Or IsSamePoint(breakPt, MediPs(preIndex * 2 + 1)) Then
                    If IsSamePoint(breakPt, MediPs(preIndex * 2)) Then
                        IsRevers = True
                    Else
                        IsRevers = False
                    End If
                Else
                    '角度大的放在数组开头
                    Dim angle1, angle2 As Double
                    '计算夹角
                    angle1 = GetTowLinesAngle(MediPs(preIndex * 2), MediPs(hzIndex * 2 + 1), breakPt)
                    angle2 = GetTowLinesAngle(MediPs(preIndex * 2 + 1), MediPs(hzIndex * 2 + 1), breakPt)
                    If angle1 > angle2 Then
                        IsRevers = True
                    Else
                        IsRevers = False
                    End If
                End If
            End If
        ElseIf IsBreakLine(MediPs(hzIndex * 2), MediPs(hzIndex * 2 + 1), breakPt) Then
            ''相交点不是线段的端点则
            diff1 = CalcDistance(MediPs(preIndex * 2), breakPt)
            ' This case mirrors the first with the roles swapped: the previous segment is ordered
            ' by distance, and the following one by its split point or by angles toward the
            ' previous segment's far end.
            diff2 = CalcDistance(MediPs(preIndex * 2 + 1), breakPt)
            If diff1 > diff2 Then
                IsRevers = False
                ''判断相交点是不是线段的首尾 是的话就不动 否则按角度最小的调到前面
                If IsSamePoint(breakPt, MediPs(hzIndex * 2)) Or IsSamePoint(breakPt, MediPs(hzIndex * 2 + 1)) Then
                    If IsSamePoint(breakPt, MediPs(hzIndex * 2)) Then
                        isRevers2 = True
                    Else
                        isRevers2 = False
                    End If
                Else
                    '角度大的放在数组开头
                    Dim angle1, angle2 As Double
                    '计算夹角
                    angle1 = GetTowLinesAngle(MediPs(preIndex * 2), MediPs(hzIndex * 2), breakPt)
                    angle2 = GetTowLinesAngle(MediPs(preIndex * 2), MediPs(hzIndex * 2 + 1), breakPt)
                    If angle1 > angle2 Then
                        isRevers2 = True
                    Else
                        isRevers2 = False
                    End If
                End If
            Else
                '和之前的一条线段相同
                IsRevers = True
                ''判断相交点是不是线段的首尾 是的话就不动 否则按角度最小的调到前面
                If IsSamePoint(breakPt, MediPs(hzIndex * 2)) Or IsSamePoint(breakPt, MediPs(hzIndex * 2 + 1)) Then
                    If IsSamePoint(breakPt, MediPs(hzIndex * 2)) Then
                        isRevers2 = True
                    Else
                        isRevers2 = False
                    End If
                Else
                    '角度大的放在数组开头
                    Dim angle1, angle2 As Double
                    '计算夹角
                    angle1 = GetTowLinesAngle(MediPs(preIndex * 2 + 1), MediPs(hzIndex * 2), breakPt)
                    angle2 = GetTowLinesAngle(MediPs(preIndex * 2 + 1), MediPs(hzIndex * 2 + 1), breakPt)
                    If angle1 > angle2 Then
                        isRevers2 = True
                    Else
                        isRevers2 = False
                    End If
                End If
            End If
        Else
            '这个时候得判断下了 如果长度不一致了 就得转换一下位置了 不然直接增加弧线时 就会有折转现象出现了 4
            ''按最近距离原则 交叉点离首点的距离比较 短的 就放在数组的开头
            diff1 = CalcDistance(MediPs(hzIndex * 2), breakPt)
            ' Neither segment is split, so both are ordered purely by distance. Example: previous
            ' (0,0)-(10,0), following (12,5)-(12,1), intersection (12,0). The following start is 5
            ' away and its end 1; the previous start is 12 away and its end 2. Neither is
            ' reversed, and both far ends stay first.
            diff2 = CalcDistance(MediPs(hzIndex * 2 + 1), breakPt)
            If diff1 > diff2 Then
                isRevers2 = False
            Else
                isRevers2 = True
            End If

            '20140718 修改 修改拉伸缩短时  保证中线的第一个起始点到交叉点要小于第二个起始点到交叉点
            '如果符号不是点对称的  经过拉伸或缩短后交叉点可能会再第一个符号起始点对应的第二个符号起始点的锐角区间
            '后再增加附加线时 第二个起始点延长时会越来越大 导致延长线方向不正确
            diff1 = CalcDistance(MediPs(preIndex * 2), breakPt)
            diff2 = CalcDistance(MediPs(preIndex * 2 + 1), breakPt)
            If diff1 > diff2 Then
                IsRevers = False
            Else
                IsRevers = True
            End If

        End If

        ' Each reversal swaps the middle, inner and outer endpoints together, so the three
        ' parallel lines of a segment keep the same orientation.
        If IsRevers Then
            SwapValue(MediPs(preIndex * 2), MediPs(preIndex * 2 + 1))
            SwapValue(InnerPs(preIndex * 2), InnerPs(preIndex * 2 + 1))
            SwapValue(OuterPs(preIndex * 2), OuterPs(preIndex * 2 + 1))
        End If

        If isRevers2 Then
            SwapValue(MediPs(hzIndex * 2), MediPs(hzIndex * 2 + 1))
            SwapValue(InnerPs(hzIndex * 2), InnerPs(hzIndex * 2 + 1))
            SwapValue(OuterPs(hzIndex * 2), OuterPs(hzIndex * 2 + 1))
        End If


        Dim IntersectP As New PointDouble


        ' The corner is computed from each segment's first end, its half width and intx, then
        ' written into both segments through UpdateLinePt.
        GetLineLineIntOutPt(MediPs(preIndex * 2), firstplwidth, MediPs(hzIndex * 2), Secondplwidth, intx, IntersectP)
        UpdateLinePt(preIndex, IntersectP, 1)
        UpdateLinePt(hzIndex, IntersectP, 1)

        '退出时判断 是否反转过了 是的话 还原 3 


        If IsRevers Then
            ' Undoing the same swaps puts every endpoint slot back in its original order.
            SwapValue(MediPs(preIndex * 2), MediPs(preIndex * 2 + 1))
            SwapValue(InnerPs(preIndex * 2), InnerPs(preIndex * 2 + 1))
            SwapValue(OuterPs(preIndex * 2), OuterPs(preIndex * 2 + 1))
        End If

        If isRevers2 Then
            SwapValue(MediPs(hzIndex * 2), MediPs(hzIndex * 2 + 1))
            SwapValue(InnerPs(hzIndex * 2), InnerPs(hzIndex * 2 + 1))
            SwapValue(OuterPs(hzIndex * 2), OuterPs(hzIndex * 2 + 1))
        End If

    End Sub

    ''' <summary>
    ''' Exchanges two point variables by reference; called on array elements, it swaps the array
    ''' contents in place.
    ''' </summary>
    Private Sub SwapValue(ByRef Pt1 As PointDouble, ByRef pt2 As PointDouble)
        Dim ptswap As PointDouble
        ptswap = Pt1
        Pt1 = pt2
        pt2 = ptswap
    End Sub
#End Region

#Region "处理交叉点超过二条线的情况有效"
    Private Function FindLinArcByOrderAngle(ByVal crosspt As PointDouble, ByVal otherPt As PointDouble, ByVal IsPre As Boolean) As Integer
        ' Looks among the selected segments for one whose middle line ends at crosspt and whose
        ' other end makes the smallest angle, of at least 1, with otherPt about crosspt. Returns
        ' that segment's position, or -1 if none qualifies.
        Dim reindex As Integer = -1

        Dim miangle As Double = 360

        Dim crosspt2 As New PointDouble

        If Not SelectFids Is Nothing Then
            For i As Integer = 0 To SelectFids.Length - 1
                ' Entries that are 0 or below -1 are ignored; -1 and positive ids are examined.
                If SelectFids(i) = 0 Or SelectFids(i) < -1 Then
                    Continue For
                End If

                If IsSamePoint(MediPs(i * 2), crosspt) Then
                    crosspt2 = MediPs((i * 2 + 1))
                ElseIf IsSamePoint(MediPs((i * 2 + 1)), crosspt) Then
                    crosspt2 = MediPs((i * 2))
                Else
                    Continue For
                End If
                If IsPre Then
                    Dim tmpangle As Double = GetTowLinesAngle(crosspt2, otherPt, crosspt)
                    ' Angles under 1 are treated as lying along otherPt and skipped, so a line in
                    ' that same direction is never picked.
                    If tmpangle < 1 Then
                        Continue For
                    End If
                    If tmpangle < miangle Then
                        miangle = tmpangle
                        reindex = i
                    End If

                Else
                    Dim tmpangle As Double = GetTowLinesAngle(otherPt, crosspt2, crosspt)
                    If tmpangle < 1 Then
                        Continue For
                    End If
                    If tmpangle < miangle Then
                        miangle = tmpangle
                        reindex = i
                    End If
                End If

            Next
        End If


        Return reindex

    End Function
#End Region

#Region "判断要素是否已参与了调整"
    ''' <summary>
    ''' 判断要素是否已参与了调整
    ''' </summary>
    Private Function Iscontfids(ByVal fids() As Integer, ByVal fid As Integer) As Integer
        ' Returns the first position whose id matches fid by absolute value, so a negated entry
        ' still counts as present, while entries of -1 are never matched. Example: for {-1, 7,
        ' -12}, fid 12 gives 2 and fid 1 gives -1.
        If fids Is Nothing Then
            Return -1
        End If
        For i As Integer = 0 To fids.Length - 1
            If fids(i) <> -1 AndAlso Math.Abs(fids(i)) = fid Then
                Return i
            End If
        Next
        Return -1
    End Function
#End Region

#Region "收集沟谷线"

    ''' <summary>
    ''' 收集沟谷线
    ''' </summary>
    Private Sub ColectYGX()

        ' Walks the segments two slots at a time; any segment whose inner or outer wall has
        ' collapsed to a single point, as IsYGX1 leaves it, gets its walls rebuilt.
        If InnerPs Is Nothing Then Exit Sub
        For i As Integer = 0 To InnerPs.Length - 2 Step 2
            If IsSamePoint(InnerPs(i), InnerPs(i + 1)) Or IsSamePoint(OuterPs(i), OuterPs(i + 1)) Then
                Call GetYGXLineInfo(i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' index is the slot of the segment's first endpoint, even as passed by ColectYGX, so index / 2
    ''' is its exact position in SelectTypes.
    ''' </summary>
    Private Sub GetYGXLineInfo(ByVal index As Integer)
        Dim ymt As New PointDouble
        Dim ymt1 As New PointDouble
        ymt = MediPs(index)
        ymt1 = MediPs(index + 1)
        Dim fids() As Integer
        Dim mbr As MBRVar
        Dim iPolyLine1() As PointDouble
        Dim iPolyLine2() As PointDouble
        Dim tmpSelectType As Integer = SelectTypes(index / 2)
        Dim plywidth As Integer = GetPlyByType(tmpSelectType) / 2
        ReDim iPolyLine1(1)
        ReDim iPolyLine2(1)
        ' Both walls are regenerated from the middle line and its half width, replacing the
        ' collapsed ones.
        GetIntOutLine(iPolyLine1, iPolyLine2, ymt, ymt1, plywidth)

        InnerPs(index) = iPolyLine1(0)
        InnerPs(index + 1) = iPolyLine1(1)
        OuterPs(index) = iPolyLine2(0)
        OuterPs(index + 1) = iPolyLine2(1)
        mbr = New MBRVar
        ' Features within the rectangle covering both new walls are candidates for joining the
        ' adjustment.
        GetMbrValue(iPolyLine1, iPolyLine2, mbr)
        fids = Nothing
        CadObj.GetLayerObj(fno, mbr.XMin, mbr.YMin, mbr.XMax, mbr.YMax, fids, True)
        ' Both middle-line ends are recorded as crossing points before the search results are
        ' checked, so they are kept even when nothing is found; Contains keeps duplicates out.
        If Not CrossPS.Contains(ymt) Then
            CrossPS.Add(ymt)
        End If
        If Not CrossPS.Contains(ymt1) Then
            CrossPS.Add(ymt1)
        End If
        If fids Is Nothing Then Exit Sub
        If fids.Length = 0 Then
            Exit Sub
        End If
        ' Features already in the line or arc selections are left alone, so earlier adjustments
        ' are not overwritten.
        For k As Integer = 0 To fids.Length - 1

            ''根据fid 判断该要素是否上一次调整已经用过如果用过则不覆盖
            '  注意这个时候有个 问题 就是孤立点 和 孤立线 就是点 和 线 是 单独点 的时候 
            If Iscontfids(SelectFids, fids(k)) > -1 Then

            ElseIf Iscontfids(ArcSelectFids, fids(k)) > -1 Then

            Else
                ''设置id对应的元素都不是选的元素

                Dim tempGrap As GraphicsBlock = CadObj.GetObjValue(fno, fids(k))
                If tempGrap Is Nothing Then
                Else
                    ' Remaining features are added as lines when they are polylines and as arcs
                    ' otherwise; ids that return no object are ignored.
                    If TypeOf tempGrap Is PolyLineBlock Then
                        '如果不是之前的选择元素才添加
                        GetOldLineInfoByfid(fids(k))
                    Else
                        GetOldArcInfoByfid(fids(k))
                    End If
                End If
            End If
        Next
    End Sub
#End Region

#End Region

End Class
