' Traces paths through a network of CAD segments kept in shared state (AllPs, LinkPsAngle,
' DataPs), stepping from one segment end to the next by choosing among the segments that meet at
' each node. FindLine and GetEndLinesByPt extend an open run from a start segment, while the two
' FindNCloseArea overloads walk around a face and pass the collected ring to GetColsePs. Each step
' takes the direction of the last step, looks up the end node with AllPsIndexOf, checks
' IsFindNextPt, then asks FindSThirdPt or FindNThirdPt for the next point. FindSThirdPt sets the
' Left or Right flag of the segment record it leaves by in DataPs and returns False when that flag
' is already set, so a walk driven by it cannot reuse a side. The flags stay set across calls, so
' the order in which walks run changes which sides remain available.
Partial Public Class CloseClass
    ''' <summary>
    ''' 获取起止线（如果起止两点的线不是闭合线的话，通常用在忽略环的情况下）
    ''' </summary>
    Private Sub FindLine(ByVal CadObj As CadLib.CadCore, ByVal spt As UserPoint, ByVal ept As UserPoint, ByVal type As Integer, ByVal IsS As Boolean, ByRef tempBackPs As Collection, _
                         ByRef PrePt As UserPoint, ByRef EndPt As UserPoint, ByRef towps() As UserPoint)
        ' Outputs are reset first. towps stays Nothing unless a type-0 point is met, and PrePt
        ' stays an empty point unless the walk stops at a point of another type.
        towps = Nothing
        PrePt = New UserPoint
        tempBackPs = New Collection
        Dim tempAngle As Double
        Dim FindPos As Integer = 0
        Dim tmpPt As UserPoint
        ' tempBackPs is a 1-based Collection seeded with the start segment, so tempBackPs(Count)
        ' is always the current end and tempBackPs(Count - 1) is the point before it.
        tempBackPs.Add(spt)
        tempBackPs.Add(ept)
        Dim b1 As CadLib.GraphicsBlock, b2 As CadLib.GraphicsBlock
        Dim pt11 As New CadLib.PointDouble
        Dim pt12 As New CadLib.PointDouble

        Dim pt21 As New CadLib.PointDouble
        Dim pt22 As New CadLib.PointDouble

        Dim RePt As UserPoint	'返回的点

        Dim LineAngle1 As Double, LineAngle2 As Double
        Dim tempGr As CadLib.GraphyRec

        ' b1 is the object of the starting segment. It is used only to test whether both the start
        ' and each later segment are polylines.
        b1 = CadObj.GetObjValue(ept.fno, ept.fid)
        ' The start segment's direction is compared later with each new step, to detect a walk
        ' that has come back in line with where it began.
        LineAngle1 = GetLineAngle(spt.Pt, ept.Pt)

        tempAngle = 0
        If IsS Then	'Y型处理闭合区域,沿顺时针来遍历
            Do

                ' Each pass takes the direction of the last step and the node index of the current
                ' end. A False from IsFindNextPt or FindSThirdPt ends the walk at the current end.
                tempAngle = GetAngle(CadObj, tempBackPs(tempBackPs.Count - 1), tempBackPs(tempBackPs.Count)) '获得原方向的角度
                '在Y字形中,一个点中有三条或三条以上线,根据原来线段的位置来获得三条线段中要找的线段的位置   
                FindPos = AllPsIndexOf(AllPs, CType(tempBackPs(tempBackPs.Count), UserPoint).Pt)	'待查线段的起点FindPos.Pt	   '获得线段在右边点集中的位置
                If IsFindNextPt(FindPos) Then
                    RePt = New UserPoint
                    ' FindSThirdPt also sets a side flag in DataPs, so False here can mean the
                    ' side was already used, not only that no segment exists.
                    If FindSThirdPt(FindPos, tempBackPs(tempBackPs.Count - 1), tempBackPs(tempBackPs.Count), tempAngle, RePt) Then
                        '顺着逆时针方向找
                        tempGr = New CadLib.GraphyRec

                        b2 = CadObj.GetObjValue(RePt.fno, RePt.fid, tempGr)
                        ' When both objects are polylines, the new segment's end points lie on the
                        ' start line and the step has the start direction, the walk has reached a
                        ' continuation of the start line. The point is then not added and the walk
                        ' ends at the current end.
                        If TypeOf (b1) Is CadLib.PolyLineBlock AndAlso TypeOf (b2) Is CadLib.PolyLineBlock Then
                            b2.GetBegEndPoint(pt11, pt12)

                            If IsOnSameLine(pt11, pt12, spt.Pt, ept.Pt) Then
                                LineAngle2 = GetLineAngle(CType(tempBackPs(tempBackPs.Count), UserPoint).Pt, RePt.Pt)
                                If IsSameAngle2(LineAngle1, LineAngle2) Then Exit Do
                            End If
                        End If

                        ' Points of type 0 or of the requested type extend the run. Any other type
                        ' ends it, returning the last kept point as PrePt and the foreign point as
                        ' EndPt.
                        If tempGr.type = 0 Or tempGr.type = type Then	'当为本要素
                            If tempGr.type = 0 Then
                                ' towps keeps at most the first two type-0 points met, and later
                                ' ones are dropped. Example: type-0 points at steps 2, 5 and 7
                                ' give towps = {step 2, step 5}.
                                If towps Is Nothing Then
                                    ReDim towps(0)
                                    towps(0) = RePt
                                ElseIf towps.Length < 2 Then
                                    ReDim Preserve towps(1)
                                    towps(1) = RePt
                                End If
                            End If

                            tempBackPs.Add(RePt)
                        Else
                            PrePt = tempBackPs(tempBackPs.Count)
                            EndPt = RePt
                            Exit Sub
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop While True
            ' On a normal end, EndPt is the last kept point, which is ept itself when no step was
            ' added.
            EndPt = tempBackPs(tempBackPs.Count)
        Else	'逆时针方向遍历
            ' This is the same walk, but FindNThirdPt chooses the next segment. Here the point is
            ' added before towps is filled, which gives the same result as the other branch.
            Do
                tempAngle = GetAngle(CadObj, tempBackPs(tempBackPs.Count - 1), tempBackPs(tempBackPs.Count)) '获得原方向的角度
                '在Y字形中,一个点中有三条或三条以上线,根据原来线段的位置来获得三条线段中要找的线段的位置   
                FindPos = AllPsIndexOf(AllPs, CType(tempBackPs(tempBackPs.Count), UserPoint).Pt)	'待查线段的起点FindPos.Pt	   '获得线段在右边点集中的位置
                If IsFindNextPt(FindPos) Then
                    tmpPt = New UserPoint
                    If FindNThirdPt(FindPos, tempBackPs(tempBackPs.Count - 1), tempBackPs(tempBackPs.Count), tempAngle, tmpPt) Then
                        '顺着逆时针方向找
                        tempGr = New CadLib.GraphyRec
                        b2 = CadObj.GetObjValue(tmpPt.fno, tmpPt.fid, tempGr)
                        If TypeOf (b1) Is CadLib.PolyLineBlock AndAlso TypeOf (b2) Is CadLib.PolyLineBlock Then
                            b2.GetBegEndPoint(pt21, pt22)

                            If IsOnSameLine(pt21, pt22, spt.Pt, ept.Pt) Then
                                LineAngle2 = GetLineAngle(CType(tempBackPs(tempBackPs.Count), UserPoint).Pt, tmpPt.Pt)
                                If IsSameAngle2(LineAngle1, LineAngle2) Then Exit Do
                            End If
                        End If

                        If tempGr.type = 0 Or tempGr.type = type Then	'当为本要素
                            tempBackPs.Add(tmpPt)
                            If tempGr.type = 0 Then
                                If towps Is Nothing Then
                                    ReDim towps(0)
                                    towps(0) = tmpPt
                                ElseIf towps.Length < 2 Then
                                    ReDim Preserve towps(1)
                                    towps(1) = tmpPt
                                End If
                            End If
                        Else
                            PrePt = tempBackPs(tempBackPs.Count)
                            EndPt = tmpPt
                            Exit Sub
                        End If
                    Else
                        Exit Do
                    End If
                Else
                    Exit Do
                End If
            Loop While True
            EndPt = tempBackPs(tempBackPs.Count)
        End If
    End Sub
    ''' <summary>
    ''' Walks from spt through ept using FindSThirdPt only, with no type or line test, and leaves
    ''' the visited points (start segment included) in tempBackPs.
    ''' </summary>
    Private Sub GetEndLinesByPt(ByVal CadObj As CadLib.CadCore, ByVal spt As UserPoint, ByVal ept As UserPoint, ByRef tempBackPs As Collection)
        tempBackPs = New Collection
        Dim Angle As Double
        Dim FindPos As Integer = 0
        Dim tmpPt As UserPoint, pt As UserPoint
        tempBackPs.Add(spt)
        tempBackPs.Add(ept)

        Do
            Angle = GetAngle(CadObj, tempBackPs(tempBackPs.Count - 1), tempBackPs(tempBackPs.Count)) '获得原方向的角度
            '在Y字形中,一个点中有三条或三条以上线,根据原来线段的位置来获得三条线段中要找的线段的位置   
            FindPos = AllPsIndexOf(AllPs, CType(tempBackPs(tempBackPs.Count), UserPoint).Pt)	'待查线段的起点FindPos.Pt	   '获得线段在右边点集中的位置
            If IsFindNextPt(FindPos) Then
                tmpPt = New UserPoint
                If FindSThirdPt(FindPos, tempBackPs(tempBackPs.Count - 1), tempBackPs(tempBackPs.Count), Angle, tmpPt) Then
                    '顺着逆时针方向找
                    pt = tempBackPs(tempBackPs.Count - 1)
                    ' The walk stops when the chosen point has the same fid as the point before
                    ' the current end; that point is not added.
                    If pt.fid = tmpPt.fid Then Exit Sub
                    tempBackPs.Add(tmpPt)
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        Loop While True
    End Sub
    '':::目的：匹配闭合线条 
    '':::解释：顺着闭合线段找点 
    '重点注意：如果两个节点顺时针方向只有一根线，那么就是一个自由节点，
    '---------对于自由节点的处理，就用传入的点，即为线的终止点
    '------形成闭合区必须具有三个节点
    '顺时针找点,经过闭合区域的
    '''' <summary>
    '''' 顺着找点，根据点分类设置
    '''' </summary>
    '''' <param name="tempBackPs">根据指向的点所查找的序列:</param>
    '''' <remarks>：：：目的：匹配闭合线条 ：::解释：顺着闭合线段找点 重点注意：如果两个节点顺时针方向只有一根线，那么就是一个自由节点， ———对于自由节点的处理，
    '''' </remarks>
    Private Sub FindNCloseArea(ByVal CadObj As CadLib.CadCore, ByVal data As Data, _
                                ByRef tempBackPs As Collection, ByRef tempReBackPs As Collection, ByVal IsIntClose As Boolean)
        Dim tempAngle As Double
        Dim Pt As UserPoint
        Dim p1 As UserPoint
        ' PtC holds the ring being built and drops dangling segments. ReBackPs records every step
        ' taken, including returns out of dead ends, and only ReBackPs is used to compute
        ' directions.
        Dim PtC As New ArrayList

        Dim FindPos As Integer = 0
        Dim IsClose As Boolean = False

        Dim ad As Data

        PtC.Clear()
        PtC.Add(data.LinePs1)
        PtC.Add(data.LinePs2)

        Dim ReBackPs As New ArrayList

        ReBackPs.Clear()
        ReBackPs.Add(data.LinePs1)
        ReBackPs.Add(data.LinePs2)
        ad = data
        ' The start segment's Right flag is set in its DataPs record (Index is 1-based, hence the
        ' -1) before walking, so any later check of this flag treats that side as used.
        ad.Right = True	'第一个点（第二个点已经进行过了）
        DataPs(ad.Index - 1) = ad
        tempAngle = 0
        '闭合面匹配顺着闭合线段找点    
        FindPos = 0
        IsClose = False
        Dim it1 As Integer, tmpAngle As Angle, j As Integer
        Dim pt11 As CadLib.PointDouble


        Do	   '检查该面是否闭合
            ' GetAngle with CadObj gives the direction of the last step. The overload without
            ' CadObj uses the straight line between the two points instead.
            tempAngle = GetAngle(CadObj, ReBackPs(ReBackPs.Count - 2), ReBackPs(ReBackPs.Count - 1)) '获得原方向的角度
            FindPos = AllPsIndexOf(AllPs, CType(ReBackPs(ReBackPs.Count - 1), UserPoint).Pt)	'待查线段的起点FindPos.Pt	   '获得线段在右边点集中的位置

            ' No further segment at the current end means either the ring is complete (the last
            ' PtC point equals the first) or this is a dangling end.
            If Not IsFindNextPt(FindPos) Then
                If IsSamePoint(CType(PtC(PtC.Count - 1), UserPoint).Pt, CType(PtC(0), UserPoint).Pt) Then
                    IsClose = True
                Else
                    ' At a dangling end, the dead-end point leaves PtC and a reversed step is
                    ' added to ReBackPs. That step keeps the same fno/fid but takes the previous
                    ' point's position, so the next pass walks back along the segment.
                    PtC.RemoveAt(PtC.Count - 1)
                    pt11 = CType(ReBackPs(ReBackPs.Count - 1), UserPoint).Pt
                    p1.fno = CType(ReBackPs(ReBackPs.Count - 1), UserPoint).fno
                    p1.fid = CType(ReBackPs(ReBackPs.Count - 1), UserPoint).fid
                    p1.Pt = CType(ReBackPs(ReBackPs.Count - 2), UserPoint).Pt
                    ReBackPs.Add(p1)
                    '反找第二个，重新处理该点
                    tmpAngle = LinkPsAngle(FindPos)(1)
                    j = tmpAngle.Index	'获得线段的序列
                    ad = DataPs(j - 1)	'获得实际的线条数组
                    If IsSamePoint(ad.LinePs1.Pt, pt11) Then
                        If ad.Right Then Exit Sub
                        ad.Right = True
                        DataPs(j - 1) = ad
                    Else
                        If ad.Left Then Exit Sub
                        ad.Left = True
                        DataPs(j - 1) = ad
                    End If
                    Continue Do
                End If

            End If

            If IsClose Then Exit Do	'闭合完成就退出
            Pt = New UserPoint
            ' Stepping back along the feature just walked (new point at PtC's second-last
            ' position, same fid as PtC's last) removes PtC's last point instead of adding one.
            ' The jump to co1 still logs the step in ReBackPs. Example: with PtC = {A, B},
            ' returning to A on B's fid leaves PtC = {A}.
            If FindNThirdPt(FindPos, ReBackPs(ReBackPs.Count - 2), ReBackPs(ReBackPs.Count - 1), tempAngle, Pt) Then
                If PtC.Count >= 2 Then	'只有当存在线段时才进行比较
                    If IsSamePoint(Pt.Pt, CType(PtC(PtC.Count - 2), UserPoint).Pt) Then
                        If Pt.fid = CType(PtC(PtC.Count - 1), UserPoint).fid Then
                            PtC.RemoveAt(PtC.Count - 1)
                            GoTo co1
                        End If
                        PtC.Add(Pt)
                    Else
                        PtC.Add(Pt)
                    End If
                Else
                    PtC.Add(Pt)
                End If
            Else	'找不到线段表明查找完成
                ' If FindNThirdPt finds nothing, the loop ends with the ring possibly open, and
                ' the checks below reject an open ring.
                Exit Do
            End If
co1:
            ReBackPs.Add(Pt)
        Loop While True
        ' A ring repeats its first point at the end, so more than three entries, such as A, B, C,
        ' A, means at least three segments. The outputs are replaced only when GetColsePs succeeds
        ' with a non-null list; otherwise tempBackPs and tempReBackPs keep the caller's values.
        If PtC.Count > 3 Then	'新分出的面的线条必须大于三条才可能闭合
            If IsSamePoint(CType(PtC(PtC.Count - 1), UserPoint).Pt, CType(PtC(0), UserPoint).Pt) Then
                Dim PsCol As ArrayList = Nothing
                If Not GetColsePs(CadObj, PtC, PsCol, IsIntClose, False) Then Exit Sub
                If PsCol Is Nothing Then Exit Sub
                tempBackPs = New Collection
                For it1 = 0 To PsCol.Count - 1
                    tempBackPs.Add(PsCol(it1))
                Next

                tempReBackPs = New Collection
                For it1 = 0 To ReBackPs.Count - 1
                    tempReBackPs.Add(ReBackPs(it1))
                Next
            End If

        ElseIf PtC.Count = 3 Then	'如果为三个点的话
            If IsSamePoint(CType(PtC(PtC.Count - 1), UserPoint).Pt, CType(PtC(0), UserPoint).Pt) Then
                Dim b3 As CadLib.GraphicsBlock, b4 As CadLib.GraphicsBlock
                b3 = CadObj.GetObjValue(CType(PtC(1), UserPoint).fno, CType(PtC(1), UserPoint).fid)
                b4 = CadObj.GetObjValue(CType(PtC(2), UserPoint).fno, CType(PtC(2), UserPoint).fid)
                If TypeOf (b3) Is CadLib.ArcBlock OrElse TypeOf (b4) Is CadLib.ArcBlock Then
                    Dim PsCol As ArrayList = Nothing
                    If Not GetColsePs(CadObj, PtC, PsCol, IsIntClose, False) Then Exit Sub
                    If PsCol Is Nothing Then Exit Sub
                    tempBackPs = New Collection
                    For it1 = 0 To PsCol.Count - 1
                        tempBackPs.Add(PsCol(it1))
                    Next

                    tempReBackPs = New Collection
                    For it1 = 0 To ReBackPs.Count - 1
                        tempReBackPs.Add(ReBackPs(it1))
                    Next
                    Exit Sub
                End If
            End If
        End If
    End Sub

    '''' <summary>
    '''' 顺着找点，根据点分类设置
    '''' </summary>
    '''' <param name="tempBackPs">根据指向的点所查找的序列:</param>
    '''' <remarks>：：：目的：匹配闭合线条 ：::解释：顺着闭合线段找点 重点注意：如果两个节点顺时针方向只有一根线，那么就是一个自由节点， ———对于自由节点的处理，
    '''' </remarks>
    Private Sub FindNCloseArea(ByVal data As Data, _
                                ByRef tempBackPs As Collection, ByRef tempReBackPs As Collection, ByVal IsIntClose As Boolean)
        Dim tempAngle As Double
        Dim Pt As UserPoint
        Dim p1 As UserPoint, p2 As UserPoint
        Dim BackPt As UserPoint
        ' Same walk as the overload above but without CadObj. Step directions come from
        ' GetLineAngle on the two points, and GetColsePs is called without CadObj.
        Dim PtC As New ArrayList

        Dim FindPos As Integer = 0
        Dim IsClose As Boolean = False

        Dim ad As Data

        PtC.Clear()
        PtC.Add(data.LinePs1)
        PtC.Add(data.LinePs2)

        Dim ReBackPs As New ArrayList

        ReBackPs.Clear()
        ReBackPs.Add(data.LinePs1)
        ReBackPs.Add(data.LinePs2)
        ad = data
        ad.Right = True	'第一个点（第二个点已经进行过了）
        DataPs(ad.Index - 1) = ad
        tempAngle = 0
        '闭合面匹配顺着闭合线段找点    
        FindPos = 0
        IsClose = False
        Dim it1 As Integer, tmpAngle As Angle, j As Integer
        Dim pt11 As CadLib.PointDouble


        Do	   '检查该面是否闭合
            p1 = ReBackPs(ReBackPs.Count - 2)
            p2 = ReBackPs(ReBackPs.Count - 1)
            ' The direction is the straight line from the previous point to the current end, which
            ' also applies to curved segments.
            tempAngle = GetLineAngle(p1.Pt, p2.Pt) '获得原方向的角度
            FindPos = AllPsIndexOf(AllPs, CType(ReBackPs(ReBackPs.Count - 1), UserPoint).Pt)	'待查线段的起点FindPos.Pt	   '获得线段在右边点集中的位置

            If Not IsFindNextPt(FindPos) Then
                If IsSamePoint(CType(PtC(PtC.Count - 1), UserPoint).Pt, CType(PtC(0), UserPoint).Pt) Then
                    IsClose = True
                Else
                    PtC.RemoveAt(PtC.Count - 1)
                    pt11 = CType(ReBackPs(ReBackPs.Count - 1), UserPoint).Pt
                    BackPt.fno = CType(ReBackPs(ReBackPs.Count - 1), UserPoint).fno
                    BackPt.fid = CType(ReBackPs(ReBackPs.Count - 1), UserPoint).fid
                    BackPt.Pt = CType(ReBackPs(ReBackPs.Count - 2), UserPoint).Pt
                    ReBackPs.Add(BackPt)
                    '反找第二个，重新处理该点
                    tmpAngle = LinkPsAngle(FindPos)(1)
                    j = tmpAngle.Index	'获得线段的序列
                    ad = DataPs(j - 1)	'获得实际的线条数组
                    If IsSamePoint(ad.LinePs1.Pt, pt11) Then
                        If ad.Right Then Exit Sub
                        ad.Right = True
                        DataPs(j - 1) = ad
                    Else
                        If ad.Left Then Exit Sub
                        ad.Left = True
                        DataPs(j - 1) = ad
                    End If
                    Continue Do
                End If

            End If

            If IsClose Then Exit Do	'闭合完成就退出
            Pt = New UserPoint
            If FindNThirdPt(FindPos, ReBackPs(ReBackPs.Count - 2), ReBackPs(ReBackPs.Count - 1), tempAngle, Pt) Then
                If PtC.Count >= 2 Then	'只有当存在线段时才进行比较
                    If IsSamePoint(Pt.Pt, CType(PtC(PtC.Count - 2), UserPoint).Pt) Then
                        If Pt.fid = CType(PtC(PtC.Count - 1), UserPoint).fid Then
                            PtC.RemoveAt(PtC.Count - 1)
                            GoTo co1
                        End If
                        PtC.Add(Pt)
                    Else
                        PtC.Add(Pt)
                    End If
                Else
                    PtC.Add(Pt)
                End If
            Else	'找不到线段表明查找完成
                Exit Do
            End If
co1:
            ReBackPs.Add(Pt)
        Loop While True
        If PtC.Count > 3 Then	'新分出的面的线条必须大于三条才可能闭合
            If IsSamePoint(CType(PtC(PtC.Count - 1), UserPoint).Pt, CType(PtC(0), UserPoint).Pt) Then
                Dim PsCol As ArrayList = New ArrayList
                ' Only tempBackPs is filled here. tempReBackPs is never assigned in this overload,
                ' so it keeps the caller's value.
                If Not GetColsePs(PtC, PsCol, IsIntClose, False) Then Exit Sub
                tempBackPs = New Collection
                For it1 = 0 To PsCol.Count - 1
                    tempBackPs.Add(PsCol(it1))
                Next
            End If

        ElseIf PtC.Count = 3 Then	'如果为三个点的话
            ' A three-entry ring ends without output in this overload, whatever the segment types.
            Exit Sub
        End If
    End Sub

    '目的：取下一个点
    '找到线段中间的节态点
    '传入：Angle:应该点的角度
    '     tempPs：当前线条的所有点
    '     FindPos:要找的第一个点（也是数组中的位置）
    '    'SecondRePs.Pt 为另外一个点,
    '    SecondRePs 为另外一个点
    '传出：matchRePs：返回匹配的点的数组
    '   FindAngle 找到的角度
    '获取第三个点
    '根据线段第二个点获取其相反点
    '获得相同线段中第二个点的端点
    '---------------------------
    '如果线段不为两个点的话，就是为中间的节态点
    '闭合面匹配，顺着闭合段找点
    '如果两个节点顺时针方向只有一根线，那么就是一个自由节点，
    '------对于自由节点的处理，就用传入的点，即为线的终止点
    ''' <summary>
    ''' 顺着找点，根据点分类设置
    ''' </summary>
    ''' <param name="pos">序号</param>
    ''' <remarks>目的：取下一个点 找到线段中间的节态点 </remarks>
    Private Function FindSThirdPt(ByVal pos As Integer, ByVal spt As UserPoint, ByVal pt As UserPoint, ByVal Angle As Double, ByRef RePt As UserPoint) As Boolean
        ' pos indexes LinkPsAngle, whose per-node lists are read 1-based. spt and pt are the
        ' previous and current points, Angle is the incoming direction, and RePt receives the next
        ' point.
        Dim fAngle As Angle '查找到的角度对象
        Dim MinDeltaAngle As Double = Double.MaxValue
        Dim DeltaAngle As Double = 0
        Dim FindPos As Integer '查找到的序列
        Dim Istrue As Boolean = True '直接返回
        Dim p1 As Data, p2 As Data
        Dim DelDistance As Double
        FindPos = 1

        ' The length of the arriving segment is used to recognise that segment among the node's
        ' entries, matching lengths within 0.1.
        DelDistance = CalcDistance(spt.Pt, pt.Pt)
        Dim AngleFindPos As Integer = 1
        Dim i As Integer, d1 As Double, d2 As Double

        For i = 1 To LinkPsAngle(pos).Count
            fAngle = LinkPsAngle(pos)(i)
            ' Entries on pt's feature within 90 degrees of Angle, and entries of other features at
            ' the same angle (within 0.00001), are skipped as candidates. When such an entry's
            ' length matches, its Index is kept in AngleFindPos for the dead-end case.
            If fAngle.LinePs1.fid = pt.fid Then
                If Math.Abs(Angle - fAngle.d) < 90 Then
                    d1 = CalcDistance(fAngle.LinePs1.Pt, fAngle.LinePs2.Pt)
                    If Math.Abs(d1 - DelDistance) < 0.1 Then
                        AngleFindPos = fAngle.Index
                    End If
                    Continue For
                End If

            Else
                If Math.Abs(Angle - fAngle.d) < 0.00001 Then
                    d2 = CalcDistance(fAngle.LinePs1.Pt, fAngle.LinePs2.Pt)
                    If Math.Abs(d2 - DelDistance) < 0.1 Then
                        AngleFindPos = fAngle.Index
                    End If
                    Continue For
                End If
            End If

            ' At least one real candidate exists, so the dead-end branch below is not taken.
            Istrue = False  '不直接返回

            ' Candidates are ranked by Angle - d, raised by 360 once when negative, and the
            ' smallest wins. Example: Angle 30 with candidates at 100 and 350 gives 290 and 40, so
            ' the segment at 350 is chosen.
            DeltaAngle = Angle - fAngle.d '两个夹角之间的差距
            If DeltaAngle < 0 Then DeltaAngle = DeltaAngle + 360	'交角为负时
            '交角的绝对值,找到最接近的值
            If DeltaAngle < MinDeltaAngle Then
                MinDeltaAngle = DeltaAngle
                ' RePt is the candidate's far end: LinePs2 when LinePs1 sits at the current node,
                ' otherwise LinePs1.
                If IsSamePoint(fAngle.LinePs1.Pt, pt.Pt) Then
                    RePt = fAngle.LinePs2   '第二个点的位置
                Else
                    RePt = fAngle.LinePs1
                End If
                FindPos = fAngle.Index  '线序列，通过线序列找到它的角度
            End If
        Next
        ' With no candidate the node is a dead end, so the walk returns to spt. The flag is set on
        ' the segment recorded in AngleFindPos, which stays 1 if no skipped entry matched by
        ' length.
        If Istrue Then
            RePt = spt '找到的线段位置是AngleFindPos,它的线条
            p1 = DataPs(AngleFindPos - 1)
            ' The segment is marked Left when its LinePs1 is the current node and Right otherwise.
            ' A flag that is already set returns False, which ends the callers' walks.
            If IsSamePoint(p1.LinePs1.Pt, pt.Pt) Then
                If p1.Left Then Return False
                p1.Left = True
                DataPs(AngleFindPos - 1) = p1
            Else
                If p1.Right Then Return False
                p1.Right = True
                DataPs(AngleFindPos - 1) = p1
            End If
            Return True
        Else
            '上面只是排除了第一个点，下面才是真正的处理
            p2 = DataPs(FindPos - 1)
            If IsSamePoint(p2.LinePs1.Pt, pt.Pt) Then
                If p2.Left Then Return False
                p2.Left = True
                DataPs(FindPos - 1) = p2
            Else
                If p2.Right Then Return False
                p2.Right = True
                DataPs(FindPos - 1) = p2
            End If
        End If
        Return True
    End Function
End Class
