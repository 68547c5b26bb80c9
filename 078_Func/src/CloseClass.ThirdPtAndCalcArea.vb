' Builds closed regions from line segments and works out their area, either as a plain number or
' as a sum of length × width terms. CalcArea1 first calls InitParam, then splits each polyline
' segment or union member at its crossings and records every piece through SaveData. SaveData
' fills three shared tables: AllPs holds the distinct points, LinkPsAngle holds one entry per
' piece end at each point, and DataPs holds one Data per piece with Left/Right use flags.
' GetAllClose gathers closed point loops, and CalcArea turns each loop into a term or a plain
' area. FindNThirdPt and GetReBackIndex read the same tables to pick the next piece at a node by
' the smallest wrapped angle turn, and FindNThirdPt also claims a side of that piece.
Imports System.Math
Imports CadLib

Partial Public Class CloseClass
    ''' <summary>
    ''' 从上一条Data角度求下一个关联点
    ''' </summary>
    ''' <param name="pos">为第几个封闭区域循环</param>
    ''' <param name="spt"></param>
    ''' <param name="Pt"></param>
    ''' <param name="Angle"></param>
    ''' <param name="RePt">返回点</param>
    ''' <returns>返回是否成功，如果False，线已经没有得了,True,点已经求到</returns>
    ''' <remarks></remarks>
    Public Function FindNThirdPt(ByVal pos As Integer, ByVal spt As UserPoint, ByVal Pt As UserPoint, ByVal Angle As Double, ByRef RePt As UserPoint) As Boolean
        ' Scans every Angle entry at node pos. Entries that are not candidates are skipped; among
        ' them, one whose length matches the spt–Pt distance l within 0.1 is remembered in
        ' MinIndex. Every other entry is a candidate. The candidate with the smallest turn a.d −
        ' Angle, wrapped into 0..360, gives RePt (its far end) and RetIndex.
        Dim a As Angle = Nothing
        Dim d As Data
        Dim Minimum As Double = Double.MaxValue
        Dim tmpD As Double = 0.0
        Dim Ret As Boolean = True
        Dim RetIndex As Integer = 1
        Dim MinIndex As Integer = 1
        Dim l As Double = ComponentMath.CalcDistance(spt.Pt, Pt.Pt)
        Dim lc As Double
        For i As Integer = 1 To LinkPsAngle(pos).Count
            a = LinkPsAngle(pos).Item(i)
            If a.LinePs1.fid = Pt.fid Then
                ' An entry from the same source segment as Pt (same fid) that lies within 90° of
                ' Angle is never a candidate, so the walk cannot turn back along its own segment.
                If Abs(Angle - a.d) < 90 Then
                    lc = ComponentMath.CalcDistance(a.LinePs1.Pt, a.LinePs2.Pt)
                    If Abs(lc - l) < 0.1 Then
                        '这里要考虑极限情况，如果连续图形选择的短的长度小于长的长度，则会有很小的可能性采用一个错误的边界，这种情况忽略
                        MinIndex = a.Index
                    End If
                    Continue For
                End If
            Else
                '反向共线，跳过一个
                If Abs(Angle - a.d) < 0.00001 Then
                    lc = ComponentMath.CalcDistance(a.LinePs1.Pt, a.LinePs2.Pt)
                    If Abs(lc - l) < 0.1 Then
                        '这里要考虑极限情况，如果连续图形选择的短的长度小于长的长度，则会有很小的可能性采用一个错误的边界，这种情况忽略
                        MinIndex = a.Index
                    End If
                    Continue For
                End If
            End If
            ' Reaching this line means a candidate exists, so the fall-back to MinIndex below is
            ' not used.
            Ret = False
            ' Worked example: with Angle 350, an entry at 10 gives −340, which wraps to 20. An
            ' entry at 300 gives −50, which wraps to 310. The entry at 10 is chosen.
            tmpD = a.d - Angle
            If tmpD < 0 Then
                tmpD = tmpD + 360
            End If
            If tmpD < Minimum Then  '比上一条线顺时针转的小的角度
                Minimum = tmpD
                ' A stored piece may run either way, so RePt is set to whichever end is not Pt.
                If ComponentMath.IsSamePoint(a.LinePs1.Pt, Pt.Pt) Then
                    RePt = a.LinePs2
                Else
                    RePt = a.LinePs1
                End If
                RetIndex = a.Index
            End If
        Next
        ' No candidate was found, so the walk returns to spt and the side check runs on the piece
        ' remembered in MinIndex (1 if none matched). DataPs is read at Index − 1 because SaveData
        ' numbers pieces from 1.
        If Ret Then
            RePt = spt
            d = DataPs.Item(MinIndex - 1)
            ' Right is claimed when Pt is the piece's LinePs1 end, and Left otherwise. Each side
            ' can be claimed once; a second attempt returns False, which stops a walk that would
            ' repeat an edge in the same direction.
            If ComponentMath.IsSamePoint(d.LinePs1.Pt, Pt.Pt) Then
                If d.Right Then
                    Return False
                Else
                    d.Right = True
                    ' The changed d is stored back in DataPs so later calls see the flag.
                    DataPs.Item(MinIndex - 1) = d
                    Return True
                End If
            Else
                If d.Left Then
                    Return False
                Else
                    d.Left = True
                    DataPs.Item(MinIndex - 1) = d
                    Return True
                End If
            End If
        End If
        ' The same one-time side claim is applied to the chosen candidate piece RetIndex.
        d = DataPs.Item(RetIndex - 1)
        If ComponentMath.IsSamePoint(d.LinePs1.Pt, Pt.Pt) Then
            If d.Right Then
                Return False
            Else
                d.Right = True
                DataPs.Item(RetIndex - 1) = d
                Return True
            End If
        Else
            If d.Left Then
                Return False
            Else
                d.Left = True
                DataPs.Item(RetIndex - 1) = d
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' 判断，此结点还能否找到下一个结点
    ''' </summary>
    ''' <param name="Pos"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsFindNextPt(ByVal Pos As Integer) As Boolean
        ' Pos −1 is treated as not found.
        If Pos = -1 Or Pos > LinkPsAngle.Length Then Return False
        ' A node with a single entry is a dead end, because the only piece there is the one just
        ' arrived on.
        If LinkPsAngle(Pos).Count = 1 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' 从一个点求下一个结点位置
    ''' </summary>
    ''' <param name="pos">为第几个封闭区域循环</param>
    ''' <param name="Angle">上一条线的反方向的角度</param>
    ''' <param name="IsS">是否从小到大（true 代表沿顺时针方向，false 为逆）</param>
    ''' <param name="dataPsIndex">为下个结点所在的位置</param>
    ''' <param name="LinkPsIndex">　沿顺时针方向比反线线顺时针的要小的最近的线</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetReBackIndex(ByVal pos As Integer, ByVal Angle As Double, ByVal IsS As Boolean, ByRef dataPsIndex As Integer, ByRef LinkPsIndex As Integer) As Boolean
        ' Unlike FindNThirdPt, this ignores fid and the Left/Right flags and only picks the
        ' nearest entry by wrapped angle. The entry within 0.5° of Angle is taken to be the
        ' incoming piece and skipped. IsS flips the subtraction: Angle − a.d when IsS, a.d − Angle
        ' otherwise.
        If IsFindNextPt(pos) = False Then
            Return False
        End If
        Dim Minimum As Double = Double.MaxValue
        Dim tmpD As Double = 0.0
        Dim a As New Angle
        If IsS Then
            ' Example: with Angle 90 and entries at 0 and 180, IsS gives 90 and 270 (wrapped from
            ' −90) and picks 0. The other branch gives 270 and 90 and picks 180.
            For i As Integer = 1 To LinkPsAngle(pos).Count
                a = LinkPsAngle(pos).Item(i)
                '反向共线，跳过一个
                If Abs(Angle - a.d) < 0.5 Then Continue For
                tmpD = Angle - a.d
                If tmpD < 0 Then
                    tmpD = tmpD + 360
                End If
                If tmpD < Minimum Then  '与上一条线顺时针转的小的角度
                    Minimum = tmpD
                    ' dataPsIndex receives the 1-based Data Index, and LinkPsIndex receives the
                    ' 1-based position in the node's collection.
                    dataPsIndex = a.Index
                    LinkPsIndex = i    '比上一条线顺时针转的小的角度,无须加1
                End If
            Next
        Else
            For i As Integer = 1 To LinkPsAngle(pos).Count
                a = LinkPsAngle(pos).Item(i)
                '反向共线，跳过一个
                If Abs(Angle - a.d) < 0.5 Then Continue For
                tmpD = a.d - Angle
                If tmpD < 0 Then
                    tmpD = tmpD + 360
                End If
                If tmpD < Minimum Then  '与上一条线顺时针转的小的角度
                    Minimum = tmpD
                    dataPsIndex = a.Index
                    LinkPsIndex = i    '比上一条线顺时针转的小的角度,无须加1
                End If
            Next
        End If
        ' True is returned even when every entry was skipped, in which case both ByRef outputs
        ' keep the caller's values.
        Return True
    End Function

    '(任意上一点,结点)
    Private Function GetAngle(ByVal CadObj As CadCore, ByVal userPt1 As UserPoint, ByVal userpt2 As UserPoint) As Double
        ' Returns the direction at userpt2 as seen from userPt1. If the block owning userpt2
        ' (looked up by fno and fid) is missing or a polyline, this is a straight-line angle.
        ' Otherwise the block is treated as an arc: its centre and radius come from its bounding
        ' rectangle, and the tangent direction at userpt2 is used.
        Dim gb As CadLib.GraphicsBlock = Nothing
        gb = CadObj.GetObjValue(userpt2.fno, userpt2.fid)
        If gb Is Nothing Then Return ComponentMath.GetLineAngle(userPt1.Pt, userpt2.Pt)
        If TypeOf gb Is PolyLineBlock Then Return ComponentMath.GetLineAngle(userPt1.Pt, userpt2.Pt)
        Dim ArcOriginPt As PointDouble = ComponentMath.GetOriginPtByMbr(gb.DblMbr)
        Dim ArcR As Double = ComponentMath.GetRadiusByMbr(gb.DblMbr)
        Dim ArcFromAngle As Double = 0
        Dim ArcToAngle As Double = 0
        LayerObjectClass.GetBegEndPtAngle(userPt1.Pt, userpt2.Pt, gb, ArcFromAngle, ArcToAngle)
        Dim ArcAng As Double = LayerObjectClass.GetTangentSlope(userpt2.Pt, ArcOriginPt, ArcR, ArcFromAngle, ArcToAngle, (ArcFromAngle + ArcToAngle) / 2)
        Dim refPt As PointDouble = ComponentMath.GetExtendPt(ArcOriginPt, ArcFromAngle, ArcR)
        ' refPt is the arc point at its start angle. The tangent is shifted by one degree one way
        ' when userpt2 is that start point and the other way otherwise, so the two ends of an arc
        ' get opposite offsets.
        If ComponentMath.IsSamePoint(userpt2.Pt, refPt) Then
            ArcAng += 1
        Else
            ArcAng -= 1
        End If
        Return ArcAng  '1度表示一个临界值，是方与圆的边界
    End Function

    '这里每一个参数中的点实际上是UserPoint

    Private Function GetColsePs(ByVal CadObj As CadCore, ByVal closePs As ArrayList, ByRef reClosePs As ArrayList, ByVal IsIntClose As Boolean, ByVal IsS As Boolean) As Boolean
        '这里要判断，抌的上角要在容器内，下角不在容器内
        'IsIntClose表示是求里面还是外面的
        'IsS表示是求顺时针还是逆时针
        Dim Index As Integer = 0
        ' A loop of exactly three points is accepted only when one of its points lies on an arc,
        ' and only for the non-IsS direction. In that case reClosePs becomes the input list
        ' itself.
        If closePs.Count = 3 Then
            '求3点一面的面积
            If IsS Then Return False
            reClosePs = closePs
            Dim gItem As New UserPoint
            ' Returns True at the first point whose block (by fno and fid) is an ArcBlock.
            For Index = 0 To reClosePs.Count - 1
                gItem = reClosePs(Index)
                Dim fno As Integer = gItem.fno
                gItem = reClosePs(Index)
                Dim fid As Integer = gItem.fid
                Dim gb As GraphicsBlock = CadObj.GetObjValue(fno, fid)
                If TypeOf gb Is ArcBlock Then Return True
            Next
            Return False
        End If
        Dim CurrentItem As New UserPoint
        ' Compares points from both ends moving inward; at the first mismatch the list is cut so
        ' it starts at the last matching pair. For example, with A,B,C,D,B,A, indexes 0 (A/A) and
        ' 1 (B/B) match and index 2 (C/D) differs, so items 1 to 4 give B,C,D,B. A mismatch at
        ' index 1 keeps the whole list.
        For Index = 0 To closePs.Count - 1
            CurrentItem = closePs(Index)
            Dim CurrentPt As PointDouble = CurrentItem.Pt
            CurrentItem = closePs(closePs.Count - Index - 1)
            Dim FinalPt As PointDouble = CurrentItem.Pt
            If ComponentMath.IsSamePoint(CurrentPt, FinalPt) = False Then
                If Index = 1 Then
                    reClosePs = closePs
                    Exit For
                Else
                    reClosePs = New ArrayList
                    reClosePs.Clear()
                    For n As Integer = Index - 1 To closePs.Count - Index
                        reClosePs.Add(closePs.Item(n))
                    Next
                    Exit For
                End If
            End If
        Next

        ' The trimmed loop becomes a GDI+ path for the inside test; without a path the direction
        ' cannot be judged, so False is returned.
        Dim closePath As Drawing2D.GraphicsPath = Nothing
        LayerObjectClass.PsTransPath(CadObj, reClosePs, closePath)
        If closePath Is Nothing Then Return False
        Dim Pt12 As New UserPoint
        Dim Pt0 As PointDouble = New PointDouble
        Dim Pt1 As PointDouble = New PointDouble
        Dim Pt2 As PointDouble = New PointDouble
        Dim Gath As PointDouble = New PointDouble

        Dim DrawAngle As Double
        Dim DrawAngle1 As Double
        Dim DrawAngle2 As Double
        Dim IsExistSW As Boolean = False    '是否存在顺时针的第三点，（相对于第二点而言）
        Dim Angle As Double     'P0 P1 P2的夹角
        '这里只有3个结点，没有作过滤，所以可能有3点共线的状况，要处理这种情况

        Pt12 = reClosePs(0)
        ' Only the first three points are used: the turn at Pt1 between Pt0 and Pt2 decides the
        ' result.
        Pt0 = Pt12.Pt
        Pt12 = reClosePs(1)
        Pt1 = Pt12.Pt
        Pt12 = reClosePs(2)
        Pt2 = Pt12.Pt
        IsExistSW = False
        DrawAngle = 0.0
        ' IsExistSW is True when the angle at Pt1 is below 180, as measured by GetTowLinesAngle
        ' with its argument order set by IsS.
        If IsS Then
            DrawAngle = ComponentMath.GetTowLinesAngle(Pt2, Pt0, Pt1)
            If DrawAngle < 180 Then IsExistSW = True Else IsExistSW = False
        Else
            DrawAngle = ComponentMath.GetTowLinesAngle(Pt0, Pt2, Pt1)
            If DrawAngle < 180 Then IsExistSW = True Else IsExistSW = False
        End If
        Dim CurrentAngle As Double = 0.0
        Gath = New PointDouble
        ' Gath is a probe point 5 units from Pt1. Its direction is a line angle plus half the
        ' angle at Pt1, so it sits on the bisector of the turn, on the side chosen by IsS and
        ' IsExistSW.
        If IsS Then
            '求顺时针
            If IsExistSW Then
                '螺线的夹角， P1P2的角度加上角度的一半
                DrawAngle1 = ComponentMath.GetLineAngle(Pt0, Pt1)
                CurrentAngle = ComponentMath.GetTowLinesAngle(Pt0, Pt2, Pt1)
                DrawAngle1 = DrawAngle1 + CurrentAngle / 2
                Gath = ComponentMath.GetExtendPt(Pt1, DrawAngle1, 5)
            Else
                DrawAngle2 = ComponentMath.GetLineAngle(Pt2, Pt1)
                CurrentAngle = ComponentMath.GetTowLinesAngle(Pt2, Pt0, Pt1)
                DrawAngle2 = DrawAngle2 + CurrentAngle / 2
                Gath = ComponentMath.GetExtendPt(Pt1, DrawAngle2, 5)
            End If
        Else
            '求逆时针的
            If IsExistSW Then
                DrawAngle1 = ComponentMath.GetLineAngle(Pt2, Pt1) '螺线的夹角， P2P1的角度加上角度的一半
                CurrentAngle = ComponentMath.GetTowLinesAngle(Pt2, Pt0, Pt1)
                DrawAngle1 = DrawAngle1 + CurrentAngle / 2
                Gath = ComponentMath.GetExtendPt(Pt1, DrawAngle1, 5)
            Else
                DrawAngle2 = ComponentMath.GetLineAngle(Pt0, Pt1)
                CurrentAngle = ComponentMath.GetTowLinesAngle(Pt0, Pt2, Pt1)
                DrawAngle2 = DrawAngle2 + CurrentAngle / 2
                Gath = ComponentMath.GetExtendPt(Pt1, DrawAngle2, 5)
            End If
        End If
        ' GraphicsPath.IsVisible is called with single-precision coordinates, so the probe is
        ' converted with CSng.
        Dim IsInside As Boolean = closePath.IsVisible(CSng(Gath.X), CSng(Gath.Y))
        closePath.Dispose()
        ' The branches below reduce to: result = IsIntClose Xor (IsExistSW = IsInside). For
        ' example, IsExistSW True, IsInside False and IsIntClose True gives True.
        If IsExistSW Then
            If IsInside Then
                If IsIntClose Then '要求区域外面的,则不返回顺时针
                    Return False
                Else
                    Return True
                End If
            Else
                If IsIntClose Then '要求区域外面的,返回逆时针
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            If IsInside Then
                If IsIntClose Then '要求区域外面的, 返回逆时针
                    Return True
                Else
                    Return False
                End If
            Else
                If IsIntClose Then '要求区域外面的,则不返回顺时针
                    Return False
                Else
                    Return True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' 过滤掉同面积内的区域
    ''' </summary>
    ''' <param name="cadobj">图形类</param>
    ''' <param name="pt">在面积内的点</param>
    ''' <param name="BackPs">输入与输出参数</param>
    ''' <remarks>输入的BackPs在面积内的区域保留，否则为空</remarks>
    Private Sub FilterCloseAreaByPt(ByVal cadobj As CadCore, ByVal pt As CadLib.PointDouble, ByRef BackPs As Collection())
        ' A region that does not contain pt is replaced by an empty Collection rather than
        ' removed, so the array keeps its length and indexes.
        If BackPs Is Nothing Then Exit Sub
        For i As Integer = 0 To BackPs.Length - 1
            If IsCloseAreaByPt(cadobj, BackPs(i), pt) = False Then BackPs(i) = New Collection
        Next
    End Sub

    ''' <summary>
    ''' 判断Ps组成的图形面积域中是否包含了Pt点
    ''' </summary>
    ''' <param name="cadobj">图形类库</param>
    ''' <param name="Ps">Ps组成的封闭区域</param>
    ''' <param name="Pt">判断包含的点</param>
    ''' <returns>返回是否包含</returns>
    ''' <remarks>由结点数组组成的封闭区域判断一个点是否被包含，用于面积求值用到的数据</remarks>
    Private Function IsCloseAreaByPt(ByVal cadobj As CadLib.CadCore, ByVal Ps As Collection, ByVal Pt As CadLib.PointDouble) As Boolean
        ' Builds the region's path with PsTransPath and tests the point with
        ' GraphicsPath.IsVisible; if no path is built, the point is reported as not contained.
        Dim closePath As New Drawing2D.GraphicsPath
        Call LayerObjectClass.PsTransPath(cadobj, Ps, closePath)
        If closePath Is Nothing Then
            Return False
        End If
        Dim IsClosed As Boolean = False
        ' A point with X at or below zero is moved right by the fixed offset m before the test; a
        ' positive X is tested unchanged.
        If Pt.X <= 0 Then
            Dim m As Single = 5000000.0!
            Pt.X = Pt.X + m
        End If
        IsClosed = closePath.IsVisible(ComponentMath.PointDblToPoint(Pt))
        closePath.Dispose()
        closePath = Nothing

        Return IsClosed
    End Function


    Public Sub CalcArea1(ByVal graphy As CadLib.GraphicsBlock, ByRef FormulaArea As String, ByRef area As Double)
        ' InitParam runs before the null check, so the shared tables are reset even when nothing
        ' is computed.
        InitParam()
        If graphy Is Nothing Then Exit Sub
        Dim ClosePsIndex As Integer = 1
        Dim obj As GraphicsBlock
        '对于多线多边，只能执行一次计算，不可以分成两次，第一个点在内计算后，选择第二个点可能不在内，这时会被空值过滤，也不可以按当前点所在的区域计算，因为计算后的结果，还可以选择，可以根据第一点选择后计算的结果来选择的。
        If TypeOf graphy Is PolyLineBlock Then
            ' Each segment pts(i)→pts(i+1) starts as its two end points. It gains every crossing
            ' with another segment that IsBreakLine accepts on either segment, provided the
            ' crossing is not one of its own ends.
            Dim pts() As PointDouble = CType(graphy, PolyLineBlock).ps
            For i As Integer = 0 To pts.Length - 2
                Dim pt As PointDouble = pts(i)
                Dim pt2 As PointDouble = pts(i + 1)
                Dim tmpPs(1) As CadLib.PointDouble
                tmpPs(0) = pt
                tmpPs(1) = pt2
                For j As Integer = 0 To pts.Length - 2
                    If i <> j Then    '1 n n+1 与 2 3 是否相交
                        Dim pt1s As PointDouble = pts(j)
                        Dim pt1e As PointDouble = pts(j + 1)
                        Dim TowLinesInsterPoint As PointDouble = ComponentMath.GetTowLineIntersecPt(pt, pt2, pt1s, pt1e) '求出交点位置与方向 
                        If ComponentMath.IsPtDblNothing(TowLinesInsterPoint) Then Continue For
                        If ComponentMath.IsBreakLine(pt, pt2, TowLinesInsterPoint) OrElse ComponentMath.IsBreakLine(pt1s, pt1e, TowLinesInsterPoint) Then
                            If ComponentMath.IsSamePoint(pt, TowLinesInsterPoint) = False AndAlso ComponentMath.IsSamePoint(pt2, TowLinesInsterPoint) = False Then
                                ReDim Preserve tmpPs(UBound(tmpPs) + 1)
                                tmpPs(UBound(tmpPs)) = TowLinesInsterPoint
                            End If
                        End If
                    End If
                Next
                ' After ordering by ComponentMath.OrderLineArc, consecutive points become pieces.
                ' For example, one crossing splits a segment into two pieces, saved with the next
                ' two ClosePsIndex values and the same fid i.
                Call ComponentMath.OrderLineArc(tmpPs, New PolyLineBlock)
                For k As Integer = 0 To tmpPs.Length - 2
                    Call SaveData(tmpPs(k), tmpPs(k + 1), i, ClosePsIndex)
                    ClosePsIndex = ClosePsIndex + 1
                Next
            Next
        ElseIf TypeOf graphy Is UnionBlock Then
            ' Union members are split the same way, but each member contributes only its first two
            ' points. Any member that is not a PolyLineBlock, met in either loop, ends the method
            ' with the whole-shape area.
            For i As Integer = 1 To CType(graphy, UnionBlock).data.Count
                obj = CType(graphy, UnionBlock).data(i)
                If Not (TypeOf obj Is PolyLineBlock) Then
                    area = graphy.CalcArea()
                    ' The area is divided by 1000 twice, matching the formula terms below, whose
                    ' lengths are each divided by 1000 once.
                    FormulaArea = ComponentMath.CTDbl(area / 1000 / 1000)
                    Return
                Else
                    Dim pt1s As PointDouble = CType(obj, PolyLineBlock).ps(0)
                    Dim pt1e As PointDouble = CType(obj, PolyLineBlock).ps(1)
                    Dim tmpPs(1) As CadLib.PointDouble
                    tmpPs(0) = pt1s
                    tmpPs(1) = pt1e
                    For j As Integer = 1 To CType(graphy, UnionBlock).data.Count
                        If i <> j Then    '1 n n+1 与 2 3 是否相交
                            Dim tmpObj As GraphicsBlock = CType(graphy, UnionBlock).data(j)
                            If Not (TypeOf tmpObj Is PolyLineBlock) Then
                                area = graphy.CalcArea()
                                FormulaArea = ComponentMath.CTDbl(area / 1000 / 1000)
                                Return
                            Else
                                Dim pt2s As PointDouble = CType(tmpObj, PolyLineBlock).ps(0)
                                Dim pt2e As PointDouble = CType(tmpObj, PolyLineBlock).ps(1)
                                Dim TowLinesInsterPoint As PointDouble = ComponentMath.GetTowLineIntersecPt(pt1s, pt1e, pt2s, pt2e) '求出交点位置与方向 
                                If ComponentMath.IsPtDblNothing(TowLinesInsterPoint) Then Continue For
                                If ComponentMath.IsBreakLine(pt1s, pt1e, TowLinesInsterPoint) OrElse ComponentMath.IsBreakLine(pt2s, pt2e, TowLinesInsterPoint) Then
                                    If ComponentMath.IsSamePoint(pt1s, TowLinesInsterPoint) = False AndAlso ComponentMath.IsSamePoint(pt1e, TowLinesInsterPoint) = False Then
                                        ReDim Preserve tmpPs(UBound(tmpPs) + 1)
                                        tmpPs(UBound(tmpPs)) = TowLinesInsterPoint
                                    End If
                                End If
                            End If
                        End If
                    Next
                    Call ComponentMath.OrderLineArc(tmpPs, New PolyLineBlock)
                    For j As Integer = 0 To tmpPs.Length - 2
                        Call SaveData(tmpPs(j), tmpPs(j + 1), i, ClosePsIndex)
                        ClosePsIndex = ClosePsIndex + 1
                    Next
                End If
            Next
        Else
            ' Other shapes get the whole-shape area here and still go on to GetAllClose below.
            area = graphy.CalcArea()
            FormulaArea = ComponentMath.CTDbl(area / 1000 / 1000)
        End If
        Dim BackPs() As Collection = Nothing
        ' GetAllClose collects closed loops from the saved pieces; if none are found, the
        ' whole-shape area is used.
        Call GetAllClose(0, BackPs)
        If BackPs Is Nothing Then
            area = graphy.CalcArea()
            FormulaArea = ComponentMath.CTDbl(area / 1000 / 1000)
            Return
        End If
        Dim dArea As Double = 0.0
        ' Each loop either adds a length × width term to FormulaArea (CalcArea True) or adds its
        ' plain area to dArea. For example, a 3000 by 2000 rectangle appends "+", CTDbl(3), "×"
        ' and CTDbl(2).
        For i As Integer = 0 To BackPs.Length - 1
            Dim dleth As Double = 0
            Dim dwidth As Double = 0
            Dim dPartArea As Double = 0
            If CalcArea(BackPs(i), dleth, dwidth, dPartArea) = False Then
                dArea += dPartArea
            Else
                FormulaArea = FormulaArea & "+" & ComponentMath.CTDbl(dleth / 1000) & "×" & ComponentMath.CTDbl(dwidth / 1000)
            End If
        Next
        ' If any loop is not a rectangle, the term list no longer describes the shape, so the
        ' whole-shape area and its plain value replace it.
        If dArea > 0 Then
            area = graphy.CalcArea()
            FormulaArea = ComponentMath.CTDbl(area / 1000 / 1000)
            Return
        End If
        ' When every loop was a rectangle, the figure still comes from graphy.CalcArea. The
        ' leading plus sign left by the first appended term is dropped and the sum is wrapped in
        ' parentheses, so "+3×2+1×4" becomes "(3×2+1×4)".
        area = graphy.CalcArea()
        If FormulaArea.Substring(0, 1) = "+" Then FormulaArea = "(" & FormulaArea.Substring(1, FormulaArea.Length - 1) & ")"
    End Sub
    ''' <summary>
    ''' Copies each loop's UserPoint coordinates into PointDouble arrays held in closeps2, a 1-based
    ''' Collection. In both branches, reClosePs is the input array itself.
    ''' </summary>
    Private Sub UnionClose(ByVal closePs() As Collection, ByRef reClosePs() As Collection)
        Dim closeps2 As New Collection
        For i As Integer = 0 To closePs.Length - 1
            Dim pts2(closePs(i).Count - 1) As CadLib.PointDouble
            For j As Integer = 1 To closePs(i).Count
                pts2(j - 1) = CType(closePs(i).Item(j), UserPoint).Pt
            Next
            closeps2.Add(pts2)
        Next
        If closeps2.Count > 1 Then
            For i As Integer = 1 To closeps2.Count - 1
                Dim tmpAngle As Double = 0.0
                Dim pts1() As PointDouble = closeps2.Item(i)
                For j As Integer = i + 1 To closeps2.Count
                    If closeps2(i) Is Nothing Then Continue For
                    Dim pts2() As PointDouble = closeps2.Item(j)
                Next
            Next
            reClosePs = closePs

        Else
            reClosePs = closePs
            Exit Sub
        End If
    End Sub

    Private Sub UnionPs(ByVal ps1() As CadLib.PointDouble, ByVal ps2() As CadLib.PointDouble, ByRef Angle As Double)
        For i As Integer = 0 To ps1.Length - 2
            For j As Integer = 0 To ps2.Length - 2
                ' Looks for a ps1 segment whose start touches either end of a ps2 segment and
                ' whose end equals ps2(j + 1) but not ps2(j).
                If ComponentMath.IsSamePoint(ps1(i), ps2(j)) OrElse ComponentMath.IsSamePoint(ps1(i), ps2(j + 1)) Then
                    If ComponentMath.IsSamePoint(ps1(i + 1), ps2(j)) = False AndAlso ComponentMath.IsSamePoint(ps1(i + 1), ps2(j + 1)) Then
                        '交点为ps1(i)两侧线的交点 计算两个方向的角度
                    End If
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' 求封闭区域的长宽，发生于四边型一条边与X轴平行的图形域
    ''' </summary>
    ''' <param name="Ps"></param>
    ''' <returns>返回成功与否</returns>
    ''' <remarks></remarks>
    Public Function CalcArea(ByVal Ps As Collection, ByRef lenth As Double, ByRef width As Double, ByRef area As Double) As Boolean
        '长宽求面积，用于四边型面积
        Dim tmpPs(Ps.Count - 1) As CadLib.PointDouble
        ' Ps is a 1-based Collection of UserPoint, and tmpPs is a 0-based copy of its coordinates.
        ' The vertex after the last one is taken as tmpPs(1), which is the correct neighbour when
        ' the last point repeats the first.
        For n As Integer = 1 To Ps.Count
            tmpPs(n - 1) = CType(Ps.Item(n), UserPoint).Pt
        Next
        lenth = 0 : width = 0 : area = 0
        ' dcloseGaphy is built from the same points and supplies the area on every exit.
        Dim dcloseGaphy As CadLib.GraphicsBlock = LayerObjectClass.ConstructGraphy(tmpPs)
        Dim pt0 As PointDouble = New PointDouble 'Ps0
        Dim pt2 As PointDouble = New PointDouble 'Ps1
        Dim pt1 As PointDouble = New PointDouble 'Ps2
        Dim Angle As Double = 0.0
        ' IsWidth counts right-angle corners: 0 before the first corner, 1 while the following
        ' side (the width) runs, and 2 to 4 for the remaining corners. During states 2 and 3,
        ' straight points add nothing.
        Dim IsWidth As Integer = 0
        ' Example: for A(0,0), B(3000,0), C(3000,2000), D(0,2000), A, the corners at B, C, D and A
        ' take IsWidth to 4. |AB| = 3000 goes to lenth and |BC| = 2000 goes to width; the opposite
        ' sides are not added.
        For i As Integer = 1 To tmpPs.Length - 1
            pt0 = tmpPs(i - 1)
            If i = tmpPs.Length - 1 Then pt2 = tmpPs(1) Else pt2 = tmpPs(i + 1)
            pt1 = tmpPs(i)
            Angle = ComponentMath.GetTowLinesAngle(pt0, pt2, pt1)
            ' A straight point splits a side, and its piece is added to the side being measured.
            ' For the loop M,B,C,D,A,M with M on AB, MB is added at B, and AM is added at the last
            ' vertex M with IsWidth 4, so lenth equals |AB|.
            If ComponentMath.IsSameAngle(Angle, 180) Then
                If IsWidth = 0 Then
                    '长度
                    lenth += ComponentMath.CalcDistance(pt0, pt1)
                ElseIf IsWidth = 1 Then
                    width += ComponentMath.CalcDistance(pt0, pt1)
                ElseIf IsWidth = 4 Then '4条边了，相当于有5条边
                    lenth += ComponentMath.CalcDistance(pt0, pt1)
                End If
            ElseIf ComponentMath.IsSameAngle(Angle, 90) Then
                If IsWidth = 0 Then
                    IsWidth = 1
                    lenth += ComponentMath.CalcDistance(pt0, pt1)
                ElseIf IsWidth = 1 Then
                    IsWidth += 1
                    width += ComponentMath.CalcDistance(pt0, pt1)
                Else
                    IsWidth += 1
                    If IsWidth > 4 Then
                        '多边形
                        lenth = 0 : width = 0 : area = dcloseGaphy.CalcArea()
                        Return False
                    End If
                End If
            Else
                ' A corner that is neither straight nor a right angle gives up on length and width
                ' and returns only the plain area with False.
                lenth = 0 : width = 0 : area = dcloseGaphy.CalcArea()
                Return False
            End If
        Next
        ' True means lenth and width describe the loop; area is still the shape's own computed
        ' area, not lenth × width.
        area = dcloseGaphy.CalcArea()
        Return True
    End Function
    Private Sub SaveData(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal i As Integer, ByVal index As Integer)
        'pt1与pt2求关联的AllPs的下标
        Dim d As New Data
        Dim tmp As New Angle
        ' AllPsIndexOf is treated as returning −1 for a point not yet stored. A new point is
        ' appended to AllPs, and LinkPsAngle is grown to the same index with an empty Collection,
        ' so both tables share indexes. A known point is replaced by the stored one, so shared
        ' ends use identical coordinates.
        Dim Idx1 As Integer = Me.AllPsIndexOf(AllPs, pt1)
        Dim Idx2 As Integer = Me.AllPsIndexOf(AllPs, pt2)
        If Idx1 = -1 Then
            pt1 = pt1
            Idx1 = Me.AllPs.Add(pt1)
            ReDim Preserve LinkPsAngle(Idx1)
            LinkPsAngle(Idx1) = New Collection
        Else
            pt1 = CType(Me.AllPs.Item(Idx1), PointDouble)
        End If
        If Idx2 = -1 Then
            pt2 = pt2
            Idx2 = Me.AllPs.Add(pt2)
            ReDim Preserve LinkPsAngle(Idx2)
            LinkPsAngle(Idx2) = New Collection
        Else
            pt2 = CType(Me.AllPs.Item(Idx2), PointDouble)
        End If
        ' index becomes the Data Index. With DataPs empty at the start and ClosePsIndex starting
        ' at 1, piece k sits at DataPs item k − 1, which FindNThirdPt relies on. Left and Right
        ' start False because no side has been walked yet.
        d.Index = index
        d.Left = False
        d.Right = False
        d.LinePs1.Pt = pt1
        ' Both ends carry fid = i, the source segment or union member number, which FindNThirdPt
        ' compares to recognise pieces of the same source segment.
        d.LinePs1.fid = i
        d.LinePs1.Index = d.Index
        d.LinePs2.Pt = pt2
        d.LinePs2.fid = i
        d.LinePs2.Index = d.Index
        Me.DataPs.Add(d)

        'pt1|||||||>pt2
        '上一条线的反向线加入
        tmp.Index = d.Index
        ' At pt1 the entry holds GetLineAngle(pt2, pt1), and at pt2 it holds GetLineAngle(pt1,
        ' pt2). So at each node, the stored angle runs from the piece's far end toward that node.
        tmp.d = ComponentMath.GetLineAngle(d.LinePs2.Pt, d.LinePs1.Pt)
        tmp.LinePs1.Pt = pt1
        tmp.LinePs1.fid = i
        tmp.LinePs1.Index = tmp.Index
        tmp.LinePs2.Pt = pt2
        tmp.LinePs2.fid = i
        tmp.LinePs2.Index = tmp.Index
        Me.LinkPsAngle(Idx1).Add(tmp)

        '下一条线的同向线加入
        tmp.d = ComponentMath.GetLineAngle(d.LinePs1.Pt, d.LinePs2.Pt)
        Me.LinkPsAngle(Idx2).Add(tmp)
    End Sub
End Class
