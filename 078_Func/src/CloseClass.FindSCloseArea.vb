' Traces closed regions through a network of CAD segment end points, and joins segments that
' touch. Each FindSCloseArea overload starts from one segment of a Data record and steps from
' point to point with AllPsIndexOf, IsFindNextPt and FindSThirdPt over the class-level AllPs,
' LinkPsAngle and DataPs tables, turning back at dead ends. A path whose last point equals its
' first is filtered by GetColsePs and returned in 1-based Collections. DataPs entries carry Left
' and Right flags that every walk sets and checks, so this state carries over between calls, and a
' walk stops when it meets a flag that is already set. FindLine1 uses the same stepping from a
' given pair of points over polyline segments. UnionTowObj merges two arcs of one circle, or two
' polyline segments meeting at a point, into one graphic.
Imports CadLib

Partial Public Class CloseClass
#Region "成員變數"

#End Region
#Region "端點成線"
    ''' <summary>
    ''' UnionObj is set and True returned only when a merge is found; every other path returns False
    ''' and leaves UnionObj as passed in. cpt is used only for the polyline case, as the point the
    ''' two segments share.
    ''' </summary>
    Public Shared Function UnionTowObj(Obj1 As GraphicsBlock, Obj2 As GraphicsBlock, cpt As PointDouble, ByRef UnionObj As CadLib.GraphicsBlock) As Boolean
        If TypeOf Obj1 Is ArcBlock AndAlso TypeOf Obj2 Is ArcBlock Then

            Dim tOPt, tTOPt As CadLib.PointDouble
            Dim tRadius, tTRadius As Double
            Dim tSAngle, tTSAngle As Double
            Dim tEAngle, tTEAngle As Double
            ' Centre and radius come from the bounding rectangle DblMbr, not from angle or radius
            ' fields of the arc.
            tOPt = ComponentMath.GetOriginPtByMbr(Obj1.DblMbr)
            tRadius = ComponentMath.GetRadiusByMbr(Obj1.DblMbr)
            ' Start and end are swapped and mirrored through 360, so an arc stored from 30 to 90
            ' is handled as running from 270 to 330; every angle test below uses this mirrored
            ' form.
            tSAngle = 360 - CType(Obj1, ArcBlock).EndAng
            tEAngle = 360 - CType(Obj1, ArcBlock).StartAng

            tTOPt = ComponentMath.GetOriginPtByMbr(Obj2.DblMbr)
            tTRadius = ComponentMath.GetRadiusByMbr(Obj2.DblMbr)
            tTSAngle = 360 - CType(Obj2, ArcBlock).EndAng
            tTEAngle = 360 - CType(Obj2, ArcBlock).StartAng

            ' Passing 0 and 90 as the angles for both arcs makes this compare only centre and
            ' radius, so any two arcs of the same circle get past it.
            If ComponentMath.IsSameArc(tOPt, tRadius, 0, 90, tTOPt, tTRadius, 0, 90) Then
                ' Angles match within 0.1 degree, either directly or across the 0/360 seam: for
                ' 0.05 and 359.98 the gap is 359.93, and 359.93 minus 360 leaves 0.07, which
                ' passes.
                If Math.Abs(tSAngle - tTEAngle) < 0.1 OrElse Math.Abs(Math.Abs(tSAngle - tTEAngle) - 360) < 0.1 Then
                    ' Besides the angle test, the points each arc actually reaches at those
                    ' angles, from its own centre and radius, must coincide.
                    Dim tSExtendPt As PointDouble = ComponentMath.GetExtendPt(tOPt, tSAngle, tRadius)
                    Dim tTEExtendPt As PointDouble = ComponentMath.GetExtendPt(tTOPt, tTEAngle, tTRadius)
                    If ComponentMath.IsSamePoint(tSExtendPt, tTEExtendPt) Then

                        ' The first arc's start meets the second arc's end, so the joined arc runs
                        ' from the second's start to the first's end, on the first arc's centre
                        ' and radius.
                        UnionObj = LayerObjectClass.ConstructGraphy(tOPt, tRadius, tTSAngle, tEAngle)
                        Return True
                    Else
                        Return False
                    End If
                ElseIf Math.Abs(tEAngle - tTSAngle) < 0.1 OrElse Math.Abs(Math.Abs(tEAngle - tTSAngle) - 360) < 0.1 Then
                    Dim tEExtendPt As PointDouble = ComponentMath.GetExtendPt(tOPt, tEAngle, tRadius)
                    Dim tTSExtendPt As PointDouble = ComponentMath.GetExtendPt(tTOPt, tTSAngle, tTRadius)
                    If ComponentMath.IsSamePoint(tEExtendPt, tTSExtendPt) Then

                        ' The mirror case: the first arc's end meets the second's start, so the
                        ' joined arc runs from the first's start to the second's end.
                        UnionObj = LayerObjectClass.ConstructGraphy(tOPt, tRadius, tSAngle, tTEAngle)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                ' Exit Function returns the default False without touching UnionObj.
                Exit Function
            End If
        ElseIf TypeOf Obj1 Is PolyLineBlock AndAlso TypeOf Obj2 Is PolyLineBlock Then

            Dim tAngle As Double
            Dim tTAngle As Double
            Dim tPt, tTPt As CadLib.PointDouble
            Dim tBeg, tEnd As CadLib.PointDouble
            Obj1.GetBegEndPoint(tBeg, tEnd)
            Dim tTBeg, tTEnd As CadLib.PointDouble
            Obj2.GetBegEndPoint(tTBeg, tTEnd)
            tAngle = 0
            ' For each segment, the end that is not cpt becomes its far point and the angle is
            ' taken from there toward cpt; if neither end equals cpt, the begin point is used.
            If ComponentMath.IsSamePoint(tBeg, cpt) Then
                tAngle = ComponentMath.GetLineAngle(tEnd, cpt)
                tPt = tEnd
            Else
                tAngle = ComponentMath.GetLineAngle(tBeg, cpt)
                tPt = tBeg
            End If

            tTAngle = 0
            If ComponentMath.IsSamePoint(tTBeg, cpt) Then
                tTAngle = ComponentMath.GetLineAngle(tTEnd, cpt)
                tTPt = tTEnd
            Else
                tTAngle = ComponentMath.GetLineAngle(tTBeg, cpt)
                tTPt = tTBeg
            End If

            ' The merge needs the class-level IsSameAngle to accept the two directions while
            ' ComponentMath.IsSameAngle1 rejects them. The result is one line from the first far
            ' point to the second, which drops cpt.
            If IsSameAngle(tAngle, tTAngle) AndAlso Not ComponentMath.IsSameAngle1(tAngle, tTAngle) Then
                UnionObj = LayerObjectClass.ConstructGraphy(tPt, tTPt)
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
#End Region
#Region "判斷封閉"
    ''' <summary>
    ''' 判斷線段封閉
    ''' </summary>
    Private Sub FindSCloseArea(ByVal CadObj As CadCore, ByVal inData As Data, ByRef tempBackPs As Collection, ByRef tempReBackPs As Collection, ByVal IsIntClose As Boolean)

        ' tPs holds the current path, with steps that retrace a segment removed; tReBackPs holds
        ' every step taken, turn-backs included. The ByRef collections are replaced only when a
        ' closed path passes GetColsePs; otherwise they stay as passed in.
        Dim AngleCentAngle As Double

        Dim tBool As Boolean '    回圈有用到
        Dim tIndex As Integer '    回圈有用到
        Dim tPs As New ArrayList   '    跳出回圈有用到

        Dim tReBackPs As New ArrayList  '    跳出回圈有用到

        Dim tPt As CadLib.PointDouble
        Dim tTPt As UserPoint '    回圈有用到
        Dim tAPt As UserPoint '    回圈有用到
        Dim tNPt As UserPoint '    回圈中斷用到

        Dim tAngle As Angle '    回圈有用到
        Dim tData As Data '    回圈有用到

        '將起點或終點存入回傳集合
        tPs.Clear()
        tReBackPs.Clear()
        tPs.Add(inData.LinePs1)
        tPs.Add(inData.LinePs2)

        tReBackPs.Add(inData.LinePs1)
        tReBackPs.Add(inData.LinePs2)
        tData = inData
        tData.Left = True
        ' The walk starts on inData's segment, going from LinePs1 to LinePs2. That segment's Left
        ' flag is set first, so the walk cannot start from this side again. DataPs is indexed by
        ' Index - 1.
        DataPs(tData.Index - 1) = tData

        AngleCentAngle = 0
        tIndex = 0

        tBool = False

        '               1
        '           *---------
        '              /
        '           2 /
        '            /
        '           /
        '       4  /  断点集合
        '        *-----------
        '    3
        '  右手法找下一个点位
        Do
            '判断下一个点
            AngleCentAngle = GetAngle(CadObj, tReBackPs(tReBackPs.Count - 2), tReBackPs(tReBackPs.Count - 1))

            '找下一个点位并将测点存入回传集合
            tTPt = tReBackPs(tReBackPs.Count - 1)
            ' The heading of the last step from GetAngle and the AllPs index of the current end
            ' point feed both IsFindNextPt and FindSThirdPt.
            tIndex = AllPsIndexOf(AllPs, tTPt.Pt)

            '终点可能包括集合中的任一点，所以开始及终点均需搜寻，除去开始的两点以外（断点是两点，搜寻不到任何点位时下轮回圈标记为True）
            If Not IsFindNextPt(tIndex) Then

                '如果下一点是中断点的起始点，则表示已成为封闭
                tTPt = tPs(tPs.Count - 1)
                tAPt = tPs(0)

                ' At a dead end, the path counts as closed when its first and last points
                ' coincide.
                If ComponentMath.IsSamePoint(tTPt.Pt, tAPt.Pt) Then
                    tBool = True

                    '如果不是，则移除加入测点集合的最后上个断点（目的为了搜寻后续测点）
                Else
                    ' Otherwise the walk turns back. The dead-end point leaves tPs, and the trace
                    ' gets a step back along the same segment: its fno and fid, at the previous
                    ' point's position.
                    tPs.RemoveAt(tPs.Count - 1)

                    '加入上个断点至回传集合（目的为了判断是否封闭迴圈）
                    tTPt = tReBackPs(tReBackPs.Count - 1)
                    tPt = tTPt.Pt

                    tNPt.fno = CType(tReBackPs(tReBackPs.Count - 1), UserPoint).fno
                    tNPt.fid = CType(tReBackPs(tReBackPs.Count - 1), UserPoint).fid
                    tNPt.Pt = CType(tReBackPs(tReBackPs.Count - 2), UserPoint).Pt
                    tReBackPs.Add(tNPt)

                    ' The second LinkPsAngle entry at this point names the segment record. Its
                    ' Left flag is set when the dead-end point is its LinePs1, and its Right flag
                    ' otherwise. Meeting an already set flag ends the walk with no result, so it
                    ' cannot bounce between dead ends forever.
                    tAngle = LinkPsAngle(tIndex)(1)

                    tData = DataPs(tAngle.Index - 1)
                    If ComponentMath.IsSamePoint(tData.LinePs1.Pt, tPt) Then
                        If tData.Left Then Exit Sub
                        tData.Left = True
                        DataPs(tAngle.Index - 1) = tData
                    Else
                        If tData.Right Then Exit Sub
                        tData.Right = True
                        DataPs(tAngle.Index - 1) = tData
                    End If
                    Continue Do
                End If
            End If
            ' tBool is only set in the dead-end branch above, when that branch finds the path
            ' closed.
            If tBool Then Exit Do
            '找下一个点位
            tTPt = New UserPoint
            ' FindSThirdPt picks the next point from the last two trace points and the heading.
            ' When it finds none, the loop ends and whatever tPs holds is judged below.
            If Not FindSThirdPt(tIndex, tReBackPs(tReBackPs.Count - 2), tReBackPs(tReBackPs.Count - 1), AngleCentAngle, tTPt) Then Exit Do

            ' A step onto tPs's point before last, on the segment of its last point, retraces that
            ' segment, so the last point is popped instead of a new one pushed. For example, path
            ' A,B and then a step back to A along AB leaves just A.
            If tPs.Count >= 2 AndAlso ComponentMath.IsSamePoint(tTPt.Pt, CType(tPs(tPs.Count - 2), UserPoint).Pt) AndAlso tTPt.fid = CType(tPs(tPs.Count - 1), UserPoint).fid Then
                tPs.RemoveAt(tPs.Count - 1)
            Else
                tPs.Add(tTPt)
            End If

            tReBackPs.Add(tTPt)
        Loop
        '判斷及整理封閉集合(由小集合開始搜尋牆面，再尋找ＣＡＤ中其他可封閉之套空間)
        If tPs.Count > 3 Then
            tTPt = tPs(tPs.Count - 1)
            tAPt = tPs(0)
            '第二輪搜尋封閉區域


            If ComponentMath.IsSamePoint(tTPt.Pt, tAPt.Pt) Then
                '如果封閉完整則整理符合條件點位
                Dim tSmallPs As ArrayList
                '如果區為牆面，則判斷是往外型計算，如為往內側則由原計算方式
                '第二輪搜尋只判斷線段，是否在例外線上，如果是例外線上則傳True進去mark

                tSmallPs = Nothing
                ' A failed GetColsePs or an empty result leaves both ByRef collections untouched.
                If Not GetColsePs(CadObj, tPs, tSmallPs, IsIntClose, True) Then Exit Sub
                If tSmallPs Is Nothing Then Exit Sub

                ' ArrayList items are copied into new 1-based Collections: the filtered points
                ' into tempBackPs, and the full trace with turn-back steps into tempReBackPs.
                tempBackPs = New Collection
                For i As Integer = 0 To tSmallPs.Count - 1
                    tempBackPs.Add(tSmallPs.Item(i), , , )
                Next

                tempReBackPs = New Collection
                For i As Integer = 0 To tReBackPs.Count - 1

                    tempReBackPs.Add(tReBackPs.Item(i), , , )
                Next
            End If

        ElseIf tPs.Count = 3 Then
            tTPt = tPs(tPs.Count - 1)
            tAPt = tPs(0)
            '第二輪搜尋封閉區域
            If ComponentMath.IsSamePoint(tTPt.Pt, tAPt.Pt) Then
                Dim ObjData1 As GraphicsBlock
                Dim ObjData2 As GraphicsBlock
                Dim tempPs As ArrayList

                ' Each point's fno and fid name a graphic in CadObj; these two are the segments
                ' reached at the second and third points.
                ObjData2 = CadObj.GetObjValue(CType(tPs(2), UserPoint).fno, CType(tPs(2), UserPoint).fid)
                ObjData1 = CadObj.GetObjValue(CType(tPs(1), UserPoint).fno, CType(tPs(1), UserPoint).fid)

                '第二輪搜尋只判斷線段，是否在例外線上，如果是例外線上則傳True進去mark
                '如果封閉完整則整理符合條件點位

                tempPs = Nothing
                If TypeOf ObjData1 Is ArcBlock OrElse TypeOf ObjData2 Is ArcBlock Then
                    If Not GetColsePs(CadObj, tPs, tempPs, IsIntClose, True) Then Exit Sub
                    If tempPs Is Nothing Then Exit Sub

                    tempBackPs = New Collection
                    For i As Integer = 0 To tempPs.Count - 1
                        tempBackPs.Add(tempPs.Item(i), , , )
                    Next

                    tempReBackPs = New Collection
                    For i As Integer = 0 To tReBackPs.Count - 1
                        tempReBackPs.Add(tReBackPs.Item(i), , , )
                    Next
                    Exit Sub
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs the same walk without a CadObj. The step heading is the plain line angle between the
    ''' last two trace points, and GetColsePs is called in its overload without CadObj. Only
    ''' tempBackPs is filled, and a three-point loop gives no result.
    ''' </summary>
    Private Sub FindSCloseArea(ByVal inData As Data, ByRef tempBackPs As Collection, ByRef tempReBackPs As Collection, ByVal IsIntClose As Boolean)
        Dim tPs As New ArrayList   '    跳出回圈有用到

        '將起點或終點存入回傳集合
        Dim tReBackPs As New ArrayList  '    跳出回圈有用到
        tPs.Clear()
        tReBackPs.Clear()
        tPs.Add(inData.LinePs1)
        tPs.Add(inData.LinePs2)
        tReBackPs.Add(inData.LinePs1)
        tReBackPs.Add(inData.LinePs2)
        Dim tData As Data '    回圈有用到
        tData = inData
        tData.Left = True
        DataPs(tData.Index - 1) = tData
        Dim AngleCentAngle As Double = 0
        Dim tIndex As Integer = 0
        Dim tBool As Boolean = False '    回圈有用到
        Dim tTPt As UserPoint
        Dim tPt As CadLib.PointDouble

        Dim tAPt As UserPoint '    回圈有用到
        Dim tNPt As UserPoint '    回圈中斷用到

        Dim tAngle As Angle '    回圈有用到

        '               1
        '           *---------
        '              /
        '           2 /
        '            /
        '           /
        '       4  /  断点集合
        '        *-----------
        '    3
        '  右手法找下一个点位
        Do
            '判断下一个点
            tAPt = tReBackPs(tReBackPs.Count - 2)
            tTPt = tReBackPs(tReBackPs.Count - 1)
            AngleCentAngle = ComponentMath.GetLineAngle(tAPt.Pt, tTPt.Pt)

            '找下一个点位并将测点存入回传集合

            tTPt = tReBackPs(tReBackPs.Count - 1)
            tIndex = AllPsIndexOf(AllPs, tTPt.Pt)

            '终点可能包括集合中的任一点，所以开始及终点均需搜寻，除去开始的两点以外（断点是两点，搜寻不到任何点位时下轮回圈标记为True）
            If Not IsFindNextPt(tIndex) Then

                '如果下一点是中断点的起始点，则表示已成为封闭
                tTPt = tPs(tPs.Count - 1)
                tAPt = tPs(0)

                If ComponentMath.IsSamePoint(tTPt.Pt, tAPt.Pt) Then
                    tBool = True

                    '如果不是，则移除加入测点集合的最后上个断点（目的为了搜寻后续测点）
                Else
                    tPs.RemoveAt(tPs.Count - 1)

                    '加入上个断点至回传集合（目的为了判断是否封闭迴圈）
                    tTPt = tReBackPs(tReBackPs.Count - 1)
                    tPt = tTPt.Pt
                    tNPt.fno = CType(tReBackPs(tReBackPs.Count - 1), UserPoint).fno
                    tNPt.fid = CType(tReBackPs(tReBackPs.Count - 1), UserPoint).fid
                    tNPt.Pt = CType(tReBackPs(tReBackPs.Count - 2), UserPoint).Pt
                    tReBackPs.Add(tNPt)

                    tAngle = LinkPsAngle(tIndex)(1)

                    tData = DataPs(tAngle.Index - 1)
                    If ComponentMath.IsSamePoint(tData.LinePs1.Pt, tPt) Then
                        If tData.Left Then Exit Sub
                        tData.Left = True
                        DataPs(tAngle.Index - 1) = tData
                    Else
                        If tData.Right Then Exit Sub
                        tData.Right = True
                        DataPs(tAngle.Index - 1) = tData
                    End If
                    Continue Do
                End If
            End If
            If tBool Then Exit Do
            '找下一个点位
            tTPt = New UserPoint
            If Not FindSThirdPt(tIndex, tReBackPs(tReBackPs.Count - 2), tReBackPs(tReBackPs.Count - 1), AngleCentAngle, tTPt) Then Exit Do

            If tPs.Count >= 2 Then
                ' Here the segment id is compared with the last kept point, and the position with
                ' the point before last.
                If ComponentMath.IsSamePoint(tTPt.Pt, CType(tPs(tPs.Count - 2), UserPoint).Pt) AndAlso tTPt.fid = CType(tPs(tPs.Count - 1), UserPoint).fid Then

                    tPs.RemoveAt(tPs.Count - 1)

                Else
                    tPs.Add(tTPt)
                End If
            Else
                tPs.Add(tTPt)
            End If
            tReBackPs.Add(tTPt)
        Loop

        '判斷及整理封閉集合(由小集合開始搜尋牆面，再尋找ＣＡＤ中其他可封閉之套空間)
        If tPs.Count > 3 Then
            tTPt = tPs(tPs.Count - 1)
            tAPt = tPs(0)
            '第二輪搜尋封閉區域

            Dim tSmallPs As ArrayList
            If ComponentMath.IsSamePoint(tTPt.Pt, tAPt.Pt) Then

                '如果封閉完整則整理符合條件點位
                '如果區為牆面，則判斷是往外型計算，如為往內側則由原計算方式
                '第二輪搜尋只判斷線段，是否在例外線上，如果是例外線上則傳True進去mark
                tSmallPs = New ArrayList
                ' tSmallPs starts as an empty list here, so no Nothing check follows the call.
                If Not GetColsePs(tPs, tSmallPs, IsIntClose, True) Then Exit Sub
                tempBackPs = New Collection
                For i As Integer = 0 To tSmallPs.Count - 1
                    tempBackPs.Add(tSmallPs.Item(i), , , )
                Next
            End If
        ElseIf tPs.Count = 3 Then
            Exit Sub
        End If
    End Sub


#End Region
#Region " 封閉區找空間"
    ''' <summary>
    ''' Walks on from the step spt to ept one point at a time over polyline segments, collecting
    ''' points in a new 1-based tempBackPs that starts with spt and ept. The walk stops at a step
    ''' that lies on the line of spt and ept and heads the same way. The result is True only if
    ''' exactly four points are collected when it stops. IsS chooses FindSThirdPt over FindNThirdPt
    ''' to pick each next point.
    ''' </summary>
    Private Function FindLine1(ByVal CadObj As CadCore, ByVal spt As UserPoint, ByVal ept As UserPoint, ByVal IsS As Boolean, ByRef tempBackPs As Collection) As Boolean

        '            終點可能包括集合中的任一點，所以開始及終點均需搜寻，除去開始的兩點以外（断点是两点，搜寻不到任何点位时下轮回圈标记为True）
        '1
        '    *-----------
        '    2\          \
        '    \     *     /
        '      \   4 \  /
        '        \   \ / 
        '         3\
        '           \
        '            5
        ' 実際的判斷及請用左手法則

        tempBackPs = New Collection

        tempBackPs.Add(spt, , , )
        tempBackPs.Add(ept, , , )

        Dim tePoly As GraphicsBlock = CadObj.GetObjValue(ept.fno, ept.fid)


        ' OAngle, the direction of spt to ept, is the reference that a continuing step must match.
        Dim OAngle As Double = ComponentMath.GetLineAngle(spt.Pt, ept.Pt)
        Dim PAngle As Double = 0 '  傳入回圈用的角度


        Dim tIndex As Integer = 0 '    回圈用
        If IsS Then
            Do
                '如果IsS = True起點相符，找下一個點
                PAngle = GetAngle(CadObj, tempBackPs(tempBackPs.Count - 1), tempBackPs.Item(tempBackPs.Count))

                '将现在测点的编号存入，下一轮点搜寻的条件
                tIndex = AllPsIndexOf(AllPs, CType(tempBackPs.Item(tempBackPs.Count), UserPoint).Pt)

                '标记测点的弧度角度与橘黄角度，如果有找下一点成功则为True
                If Not IsFindNextPt(tIndex) Then Return False

                ' Each pass finds the heading of the last two collected points, locates the last
                ' point in AllPs, and returns False at once when IsFindNextPt finds no way on.
                Dim tTPt As New UserPoint
                '找下一个点位
                If Not FindSThirdPt(tIndex, CType(tempBackPs.Item(tempBackPs.Count - 1), UserPoint), CType(tempBackPs.Item(tempBackPs.Count), UserPoint), PAngle, tTPt) Then Exit Do
                ' The graphic the next point was reached along is fetched, so its kind and end
                ' points can be tested.
                Dim NextObj As New GraphyRec
                Dim tNextObj As GraphicsBlock = CadObj.GetObjValue(tTPt.fno, tTPt.fid, NextObj)
                '判断是否为例外数据，如果是多段则判断是同向的2点，如果是圆则判断中心点和半径
                If TypeOf tePoly Is PolyLineBlock AndAlso TypeOf tNextObj Is PolyLineBlock Then

                    '判断是否为同向

                    Dim tBeg, tEnd As CadLib.PointDouble

                    ' The next segment must lie on the same line as spt and ept, and the step must
                    ' point the same way as OAngle, before the walk stops.
                    tNextObj.GetBegEndPoint(tBeg, tEnd)
                    If ComponentMath.IsOnSameLine(tBeg, tEnd, spt.Pt, ept.Pt) Then

                        '计算真实角
                        Dim aAngle As Double = ComponentMath.GetLineAngle(CType(tempBackPs.Item(tempBackPs.Count), UserPoint).Pt, tTPt.Pt)

                        '判断前点对照下点的角度是否相符
                        If ComponentMath.IsSameAngle2(OAngle, aAngle) Then Exit Do

                    End If
                Else
                    ' Returns False as soon as either ept's segment or the next one is not a
                    ' polyline. tempBackPs keeps the points collected so far.
                    Exit Function
                End If

                ' A step that does not continue the original line is kept, and the walk goes on
                ' from it; the continuing step itself is never added.
                tempBackPs.Add(tTPt, , , )

            Loop
            ' Four points means exactly two steps were kept after ept before the walk stopped. For
            ' example, spt, ept and two corner points around a closed shape give True.
            If tempBackPs.Count = 4 Then
                Return True
            Else
                Return False
            End If
        Else

            ' IsS=False增加判斷同方向的判斷
            Do
                ' Same loop as the IsS branch, except that FindNThirdPt picks each next point.
                PAngle = GetAngle(CadObj, tempBackPs(tempBackPs.Count - 1), tempBackPs.Item(tempBackPs.Count))

                '将现在测点的编号存入，下一轮点搜寻的条件
                tIndex = AllPsIndexOf(AllPs, CType(tempBackPs.Item(tempBackPs.Count), UserPoint).Pt)

                '标记测点的弧度角度与橘黄角度，如果有找下一点成功则为True
                If Not IsFindNextPt(tIndex) Then Return False

                Dim tTPt As New UserPoint
                '找下一个点位
                If Not FindNThirdPt(tIndex, CType(tempBackPs.Item(tempBackPs.Count - 1), UserPoint), CType(tempBackPs.Item(tempBackPs.Count), UserPoint), PAngle, tTPt) Then Exit Do
                Dim NextObj As New GraphyRec
                Dim tNextObj As GraphicsBlock = CadObj.GetObjValue(tTPt.fno, tTPt.fid, NextObj)
                '判斷是否為例外數據，如果是多段則判斷是同向的2點，如果是圓則判斷中心點和半徑
                If TypeOf tePoly Is PolyLineBlock AndAlso TypeOf tNextObj Is PolyLineBlock Then

                    '判断是否为同向

                    Dim tBeg, tEnd As CadLib.PointDouble

                    tNextObj.GetBegEndPoint(tBeg, tEnd)

                    If ComponentMath.IsOnSameLine(tBeg, tEnd, spt.Pt, ept.Pt) Then

                        '計算真實角
                        Dim aAngle As Double = ComponentMath.GetLineAngle(CType(tempBackPs.Item(tempBackPs.Count), UserPoint).Pt, tTPt.Pt)

                        '判斷前點對照下點的角度是否相符
                        If ComponentMath.IsSameAngle2(OAngle, aAngle) Then Exit Do

                    End If
                Else
                    ' As in the IsS branch, a non-polyline segment ends the search with False.
                    Exit Function
                End If

                tempBackPs.Add(tTPt, , , )

            Loop
            ' The same four-point rule decides the result as in the IsS branch.
            If tempBackPs.Count = 4 Then
                Return True
            Else
                Return False
            End If
        End If

    End Function

#End Region

End Class
