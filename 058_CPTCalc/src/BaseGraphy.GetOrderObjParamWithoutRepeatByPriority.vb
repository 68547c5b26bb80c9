' Cuts a base line or arc into pieces at the end points of nearby objects lying along it, and tags
' each piece with an id, priority and height range taken from the objects that cover it. Both
' overloads of GetOrderObjParamWithoutRepeat run the same steps, one over a 1-based VB Collection
' and one over a 0-based List. They filter the input entries, gather the entries' end points after
' the base object's own two, arrange them with ComponentMath.OrderLineArc, and then walk each
' consecutive pair of points. For each pair, the covering entries are collected as indices into
' the filtered list and one is chosen by priority, with heights merged and possibly replaced
' through IsCrossMax. PolyLineBlock bases yield straight pieces, and every other base is handled
' as an arc rebuilt from its bounding rectangle.
Imports CadLib
Imports CptLib
Imports Graphics2DLib
Imports GraphicsMathLib
Imports System.Math
Partial Public Class BaseGraphy
#Region "焊缝焊着线"

#Region "切片"

    ''' <summary>
    ''' In this Collection overload, ObjParam and the filtered list are indexed from 1, so the
    ''' indices stored while finding coverage are 1-based too. The caller always gets a fresh
    ''' reObjParam, holding one OverObjClass per pair of neighbouring points that are not the same
    ''' point. When GraphyObj is not a PolyLineBlock, every kept entry's obj must be an ArcBlock,
    ''' because the arc branch casts it with DirectCast.
    ''' </summary>
    Public Sub GetOrderObjParamWithoutRepeat(ByVal GraphyObj As GraphicsBlock, ByVal ObjParam As Collection,
                                             ByRef reObjParam As Collection)

        ' This is created before the empty-input exit, so a Nothing or empty ObjParam gives the
        ' caller an empty Collection rather than Nothing.
        reObjParam = New Collection

        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Exit Sub
        End If

        Dim CurvePts() As PointDouble = Nothing
        ' Slots 0 and 1 hold the base object's own end points, so the pieces span the whole base.
        ' With no kept entries the array stays at two points and one plain piece with id 0 comes
        ' out.
        ReDim CurvePts(0 To 1)
        '得到圆弧上下点
        GraphyObj.GetBegEndPoint(CurvePts(0), CurvePts(1))

        Dim CreateObjParams As Collection
        CreateObjParams = New Collection

        Dim i As Integer

        For i = 1 To ObjParam.Count
            Dim TmpObjParam As OverObjClass = ObjParam(i)
            ' Entries whose obj has CalcLen below 1 are dropped: a length of 0.5 is skipped, and a
            ' length of exactly 1 is kept.
            If Not TmpObjParam.obj.CalcLen < 1 Then '长度小于1的管道将不参与计算
                If LayerObjectClass.IsParallelObj(GraphyObj, TmpObjParam.obj) Then
                    ' An entry is kept only when IsParallelObj returns True and its distance from
                    ' the base, taken as an absolute value, is under 1. A distance of -0.4 passes,
                    ' and 1.0 does not.
                    If (Abs(GetTwoObjDist(GraphyObj, TmpObjParam.obj)) < 1) Then
                        ' The order in CreateObjParams matters, because the coverage search below
                        ' records positions in it rather than the entries themselves.
                        CreateObjParams.Add(TmpObjParam)

                        Dim Pts() As PointDouble = Nothing
                        ReDim Pts(0 To 1)
                        '得到圆弧上下点
                        TmpObjParam.obj.GetBegEndPoint(Pts(0), Pts(1))

                        If CurvePts Is Nothing Then
                            ReDim CurvePts(0 To 1)
                        Else
                            ' An upper bound of Length + 1 adds two slots each time, so the array
                            ' grows from 2 to 4 to 6 points, and the next two lines fill the last
                            ' two slots.
                            ReDim Preserve CurvePts(0 To CurvePts.Length + 1)
                        End If

                        CurvePts(CurvePts.Length - 2) = Pts(0)
                        CurvePts(CurvePts.Length - 1) = Pts(1)
                    End If
                End If
            End If
        Next i

        '没有节点
        If CurvePts Is Nothing OrElse CurvePts.Length = 0 Then
            Exit Sub
        End If

        ' The segment loop below takes each pair of neighbours in CurvePts as one piece of the
        ' base, so it relies on this call arranging all gathered points relative to GraphyObj.
        ComponentMath.OrderLineArc(CurvePts, GraphyObj)

        ' BestHeight1 and BestHeight2 are declared once per call, outside the segment loop, so
        ' whatever values they hold after an IsCrossMax call carry over to later candidates and
        ' later pieces. ObjUpHeight and ObjDownHeight hold the current candidate's heights for
        ' that call.
        Dim BestHeight1 As Integer = 0
        Dim BestHeight2 As Integer = 0
        Dim ObjUpHeight As Integer = 0
        Dim ObjDownHeight As Integer = 0

        If TypeOf GraphyObj Is PolyLineBlock Then
            Dim j As Integer
            '******按照直线方式判断
            For j = 0 To CurvePts.Length - 2
                ' Two entries sharing an end point, or an entry ending where the base ends, leave
                ' equal neighbours. Skipping them keeps zero-length pieces out of the result.
                If ComponentMath.IsSamePoint(CurvePts(j), CurvePts(j + 1)) Then
                    Continue For
                End If

                ' Params collects the 1-based positions in CreateObjParams of the entries that
                ' cover the start point of the piece from CurvePts(j) to CurvePts(j + 1). It stays
                ' Nothing when no entry does.
                Dim Params() As Integer = Nothing
                '截断点在哪些障碍物范围内(如果小于2的话起始点和结尾点)
                For i = 1 To CreateObjParams.Count
                    Dim TmpObjParam As OverObjClass = CreateObjParams(i)

                    Dim Pts() As PointDouble = Nothing
                    ReDim Pts(0 To 1)
                    '得到实体上下点
                    TmpObjParam.obj.GetBegEndPoint(Pts(0), Pts(1))

                    ' The entry's points go through the same OrderLineArc call with GraphyObj as
                    ' the split points did, so the tests below compare Pts(0) and Pts(1) in the
                    ' same arrangement as CurvePts.
                    ComponentMath.OrderLineArc(Pts, GraphyObj)
                    ' Only the piece's start point is tested. It counts as covered when it equals
                    ' the entry's first point, or when IsBreakLine finds it on the entry and it is
                    ' not the entry's last point. A piece starting at an entry's last point is not
                    ' counted for that entry.
                    If ComponentMath.IsSamePoint(CurvePts(j), Pts(0)) Then
                        If Params Is Nothing Then
                            ReDim Params(0)
                        Else
                            ReDim Preserve Params(0 To Params.Length)
                        End If

                        Params(Params.Length - 1) = i
                    ElseIf Not ComponentMath.IsSamePoint(CurvePts(j), Pts(1)) AndAlso ComponentMath.IsBreakLine(Pts(0), Pts(1), CurvePts(j)) Then
                        If Params Is Nothing Then
                            ReDim Params(0)
                        Else
                            ReDim Preserve Params(0 To Params.Length)
                        End If

                        Params(Params.Length - 1) = i
                    End If
                Next i

                ' MaxId 0 means no entry has been chosen yet. Because this value is tested later,
                ' an entry whose own id is 0 also looks unchosen.
                Dim MaxId As Integer = 0
                ' An uncovered piece is emitted as a straight graphic with id, priority and both
                ' heights set to 0.
                If Params Is Nothing Then
                    Dim NewObjParam As OverObjClass = New OverObjClass()
                    NewObjParam.obj = LayerObjectClass.ConstructGraphy(CurvePts(j), CurvePts(j + 1))
                    NewObjParam.id = 0
                    NewObjParam.priority = 0
                    NewObjParam.upHeight = 0
                    NewObjParam.downHeight = 0
                    reObjParam.Add(NewObjParam)
                Else
                    ' Take candidates A (priority 3, id 5, up 10, down 2) and then B (priority 1,
                    ' id 7, up 8, down 4), and assume IsCrossMax returns False for A. A sets best
                    ' 3, id 5 and range 10/2. B sets best 1 and id 7, but 8 is not above 10 and 4
                    ' is not below 2. The piece therefore gets id 7, priority 1, up 10 and down 2.
                    Dim InParam As Integer = 0
                    ' These are sentinels. Any real upHeight beats Integer.MinValue, any
                    ' downHeight beats Integer.MaxValue, and any priority below Integer.MaxValue
                    ' wins on the first candidate. A smaller priority number is therefore the
                    ' stronger one.
                    Dim UpParam As Integer = Integer.MinValue
                    Dim DwParam As Integer = Integer.MaxValue
                    Dim BestPriority As Integer = Integer.MaxValue
                    '确定使用哪个参数
                    For i = 0 To Params.Length - 1
                        InParam = Params(i)

                        Dim TmpObjParam As OverObjClass = CreateObjParams(InParam)
                        Dim TmpObj As GraphicsBlock = TmpObjParam.obj

                        ObjUpHeight = TmpObjParam.upHeight
                        ObjDownHeight = TmpObjParam.downHeight

                        Dim ObjCurvePts() As PointDouble = Nothing
                        ReDim ObjCurvePts(0 To 1)
                        '获得障碍物上下点
                        TmpObj.GetBegEndPoint(ObjCurvePts(0), ObjCurvePts(1))
                        ComponentMath.OrderLineArc(ObjCurvePts, GraphyObj)

                        '优先级最高
                        If TmpObjParam.priority = 1 Then
                            ' A priority 1 candidate takes the id outright, but its heights are
                            ' only merged with the range gathered from earlier candidates.
                            BestPriority = 1
                            MaxId = TmpObjParam.id
                            '优先级优先
                            If TmpObjParam.upHeight > UpParam Then
                                UpParam = TmpObjParam.upHeight
                                MaxId = TmpObjParam.id
                            End If

                            ' Because the Then branch is empty, the down height is taken only when
                            ' it is strictly lower, which is the same test the other branches use.
                            If TmpObjParam.downHeight >= DwParam Then
                            Else
                                DwParam = TmpObjParam.downHeight
                                MaxId = TmpObjParam.id
                            End If

                            ' Leaving the loop here means candidates listed after a priority 1
                            ' entry are never examined, either for id or for heights.
                            Exit For
                        Else
                            ' Only a strictly smaller priority replaces the current best. A later
                            ' candidate with equal priority adds nothing here unless MaxId is
                            ' still 0.
                            If TmpObjParam.priority < BestPriority Then
                                BestPriority = TmpObjParam.priority
                                MaxId = TmpObjParam.id
                                '优先级优先
                                If TmpObjParam.upHeight > UpParam Then
                                    UpParam = TmpObjParam.upHeight
                                    MaxId = TmpObjParam.id
                                End If

                                If TmpObjParam.downHeight < DwParam Then
                                    DwParam = TmpObjParam.downHeight
                                    MaxId = TmpObjParam.id
                                End If
                            End If

                            ' This is reached with MaxId 0 when no candidate has been taken yet,
                            ' for example when the first candidate's priority is Integer.MaxValue,
                            ' or when the taken entries had id 0. In that case the candidate's
                            ' heights are still merged into the range.
                            If MaxId = 0 Then
                                If TmpObjParam.upHeight > UpParam Then
                                    UpParam = TmpObjParam.upHeight
                                    MaxId = TmpObjParam.id
                                End If

                                If TmpObjParam.downHeight < DwParam Then
                                    DwParam = TmpObjParam.downHeight
                                    MaxId = TmpObjParam.id
                                End If
                            End If

                            ' IsCrossMax receives the running range and this candidate's heights.
                            ' When it returns True, the range is replaced by BestHeight1 and
                            ' BestHeight2. The id switches to this candidate only if its down
                            ' height is below its up height and the running down height was above
                            ' BestHeight2.
                            If IsCrossMax(UpParam, DwParam, ObjUpHeight, ObjDownHeight, BestHeight1, BestHeight2) Then
                                If ObjDownHeight < ObjUpHeight Then
                                    If DwParam > BestHeight2 Then
                                        MaxId = TmpObjParam.id
                                    End If

                                    UpParam = BestHeight1
                                    DwParam = BestHeight2
                                Else
                                    UpParam = BestHeight1
                                    DwParam = BestHeight2
                                End If
                            End If
                        End If
                    Next i

                    ' The piece carries the chosen id, the strongest priority seen and the merged
                    ' range. If no candidate ever passed a priority or MaxId test, BestPriority,
                    ' UpParam and DwParam keep their sentinel values.
                    Dim NewObjParam As OverObjClass = New OverObjClass()
                    NewObjParam.obj = LayerObjectClass.ConstructGraphy(CurvePts(j), CurvePts(j + 1))
                    NewObjParam.id = MaxId
                    NewObjParam.priority = BestPriority
                    NewObjParam.upHeight = UpParam
                    NewObjParam.downHeight = DwParam
                    reObjParam.Add(NewObjParam)
                End If
            Next j
        Else
            ' The base arc's centre and radius come from its bounding rectangle. These values,
            ' rather than each entry's own geometry, feed the coverage test and every arc piece
            ' built below.
            Dim CircleCenterPt As PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim R1 As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)

            Dim j As Integer
            '******按照直线方式判断
            For j = 0 To CurvePts.Length - 2
                If ComponentMath.IsSamePoint(CurvePts(j), CurvePts(j + 1)) Then
                    Continue For
                End If

                Dim Params() As Integer = Nothing
                '截断点在哪些障碍物范围内(如果小于2的话起始点和结尾点)
                For i = 1 To CreateObjParams.Count
                    Dim Pts() As PointDouble = Nothing
                    ReDim Pts(0 To 1)
                    Dim TmpObjParam As OverObjClass = CreateObjParams(i)
                    TmpObjParam.obj.GetBegEndPoint(Pts(0), Pts(1))
                    ' Here each entry's points are ordered against the entry itself, whereas the
                    ' line branch orders them against GraphyObj.
                    ComponentMath.OrderLineArc(Pts, TmpObjParam.obj)

                    ' DirectCast throws InvalidCastException if the entry is not an ArcBlock. The
                    ' entry's span is mirrored and its ends swapped before IsBreakArc: StartAng 30
                    ' and EndAng 90 give angSt 270 and angEd 330, keeping the same 60-degree
                    ' width.
                    Dim angSt As Double = 360 - DirectCast(TmpObjParam.obj, ArcBlock).EndAng
                    Dim angEd As Double = 360 - DirectCast(TmpObjParam.obj, ArcBlock).StartAng
                    ' Coverage works as in the line branch, except that the interior test is
                    ' IsBreakArc on the base circle with the entry's mirrored span.
                    If ComponentMath.IsSamePoint(CurvePts(j), Pts(0)) Then
                        If Params Is Nothing Then
                            ReDim Params(0)
                        Else
                            ReDim Preserve Params(0 To Params.Length)
                        End If

                        Params(Params.Length - 1) = i
                    ElseIf Not ComponentMath.IsSamePoint(CurvePts(j), Pts(1)) AndAlso
                            ComponentMath.IsBreakArc(CircleCenterPt, R1, angSt, angEd, CurvePts(j)) Then
                        If Params Is Nothing Then
                            ReDim Params(0)
                        Else
                            ReDim Preserve Params(0 To Params.Length)
                        End If

                        Params(Params.Length - 1) = i
                    End If
                Next i

                Dim MaxId As Integer = 0
                If Params Is Nothing Then
                    Dim BeginAngle As Double = 0
                    Dim EndAngle As Double = 0
                    ' GetBegEndPtAngle turns the two neighbouring points into angles on GraphyObj.
                    ' ConstructGraphy then builds the piece from those angles with the base centre
                    ' and radius.
                    LayerObjectClass.GetBegEndPtAngle(CurvePts(j), CurvePts(j + 1), GraphyObj, BeginAngle, EndAngle)
                    Dim NewObjParam As OverObjClass = New OverObjClass()
                    NewObjParam.obj = LayerObjectClass.ConstructGraphy(CircleCenterPt, R1, BeginAngle, EndAngle)
                    NewObjParam.id = 0
                    NewObjParam.priority = 0
                    NewObjParam.upHeight = 0
                    NewObjParam.downHeight = 0
                    reObjParam.Add(NewObjParam)
                Else
                    Dim InParam As Integer = 0
                    Dim UpParam As Integer = Integer.MinValue
                    Dim DwParam As Integer = Integer.MaxValue
                    Dim TmpObj As GraphicsBlock = Nothing
                    Dim BestPriority As Integer = Integer.MaxValue
                    '确定使用哪个参数
                    For i = 0 To Params.Length - 1
                        InParam = Params(i)

                        Dim TmpObjParam As OverObjClass = CreateObjParams(InParam)
                        TmpObj = TmpObjParam.obj

                        ObjUpHeight = TmpObjParam.upHeight
                        ObjDownHeight = TmpObjParam.downHeight

                        Dim ObjCurvePts() As PointDouble = Nothing
                        ReDim ObjCurvePts(0 To 1)
                        '获得障碍物上下点
                        TmpObj.GetBegEndPoint(ObjCurvePts(0), ObjCurvePts(1))
                        ' Unlike the line branch, the candidate's points are ordered against the
                        ' candidate itself.
                        ComponentMath.OrderLineArc(ObjCurvePts, TmpObj)

                        '优先级最高
                        If TmpObjParam.priority = 1 Then
                            ' The id, priority and height range are chosen by the same rules as in
                            ' the line branch, including leaving the loop at the first priority 1
                            ' candidate.
                            BestPriority = 1
                            MaxId = TmpObjParam.id
                            '优先级优先
                            If TmpObjParam.upHeight > UpParam Then
                                UpParam = TmpObjParam.upHeight
                                MaxId = TmpObjParam.id
                            End If

                            If TmpObjParam.downHeight >= DwParam Then
                            Else
                                DwParam = TmpObjParam.downHeight
                                MaxId = TmpObjParam.id
                            End If

                            Exit For
                        Else
                            If TmpObjParam.priority < BestPriority Then
                                BestPriority = TmpObjParam.priority
                                MaxId = TmpObjParam.id
                                '优先级优先
                                If TmpObjParam.upHeight > UpParam Then
                                    UpParam = TmpObjParam.upHeight
                                    MaxId = TmpObjParam.id
                                End If

                                If TmpObjParam.downHeight < DwParam Then
                                    DwParam = TmpObjParam.downHeight
                                    MaxId = TmpObjParam.id
                                End If
                            End If

                            If MaxId = 0 Then
                                If TmpObjParam.upHeight > UpParam Then
                                    UpParam = TmpObjParam.upHeight
                                    MaxId = TmpObjParam.id
                                End If

                                If TmpObjParam.downHeight < DwParam Then
                                    DwParam = TmpObjParam.downHeight
                                    MaxId = TmpObjParam.id
                                End If
                            End If

                            ' As in the line branch, BestHeight1 and BestHeight2 replace the range
                            ' when IsCrossMax returns True, and they keep their values into the
                            ' next piece.
                            If IsCrossMax(UpParam, DwParam, ObjUpHeight, ObjDownHeight, BestHeight1, BestHeight2) Then
                                If ObjDownHeight < ObjUpHeight Then
                                    If DwParam > BestHeight2 Then
                                        MaxId = TmpObjParam.id
                                    End If

                                    UpParam = BestHeight1
                                    DwParam = BestHeight2
                                Else
                                    UpParam = BestHeight1
                                    DwParam = BestHeight2
                                End If
                            End If
                        End If
                    Next i

                    Dim BeginAngle As Double = 0
                    Dim EndAngle As Double = 0
                    ' The chosen attributes are placed on an arc piece between the same two
                    ' neighbouring points, rebuilt from the base centre and radius.
                    LayerObjectClass.GetBegEndPtAngle(CurvePts(j), CurvePts(j + 1), GraphyObj, BeginAngle, EndAngle)
                    Dim NewObjParam As OverObjClass = New OverObjClass()
                    NewObjParam.obj = LayerObjectClass.ConstructGraphy(CircleCenterPt, R1, BeginAngle, EndAngle)
                    NewObjParam.id = MaxId
                    NewObjParam.priority = BestPriority
                    NewObjParam.upHeight = UpParam
                    NewObjParam.downHeight = DwParam
                    reObjParam.Add(NewObjParam)
                End If
            Next j
        End If

    End Sub

    ''' <summary>
    ''' 按照优先级排列的管道
    ''' </summary>
    ''' <param name="GraphyObj"></param>
    ''' <param name="ObjParam"></param>
    ''' <param name="reObjParam"></param>
    Public Sub GetOrderObjParamWithoutRepeat(ByVal GraphyObj As GraphicsBlock,
                                            ByVal ObjParam As List(Of OverObjClass),
                                            ByRef reObjParam As List(Of OverObjClass))

        ' This List overload runs the same steps, but positions start at 0. The indices stored in
        ' Params are therefore 0-based, and a stored 0 is the first filtered entry, not an empty
        ' marker. An empty or Nothing ObjParam leaves an empty List in reObjParam.
        reObjParam = New List(Of OverObjClass)

        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then
            Exit Sub
        End If

        Dim CurvePts() As PointDouble = Nothing
        ReDim CurvePts(0 To 1)
        '得到圆弧上下点
        GraphyObj.GetBegEndPoint(CurvePts(0), CurvePts(1))

        Dim CreateObjParams As List(Of OverObjClass)
        CreateObjParams = New List(Of OverObjClass)

        ' For Each walks ObjParam in its own order, so CreateObjParams keeps the input order of
        ' the entries that pass the length, parallel and distance tests.
        For Each TmpObjParam As OverObjClass In ObjParam
            If Not TmpObjParam.obj.CalcLen < 1 Then '长度小于1的管道将不参与计算
                If LayerObjectClass.IsParallelObj(GraphyObj, TmpObjParam.obj) Then
                    If (Abs(GetTwoObjDist(GraphyObj, TmpObjParam.obj)) < 1) Then
                        CreateObjParams.Add(TmpObjParam)

                        Dim Pts() As PointDouble = Nothing
                        ReDim Pts(0 To 1)
                        '得到圆弧上下点
                        TmpObjParam.obj.GetBegEndPoint(Pts(0), Pts(1))

                        If CurvePts Is Nothing Then
                            ReDim CurvePts(0 To 1)
                        Else
                            ' The array grows by two slots per kept entry, as in the Collection
                            ' overload. After k kept entries it holds 2 + 2k points, so at most 2k
                            ' + 1 pieces come out.
                            ReDim Preserve CurvePts(0 To CurvePts.Length + 1)
                        End If

                        CurvePts(CurvePts.Length - 2) = Pts(0)
                        CurvePts(CurvePts.Length - 1) = Pts(1)
                    End If
                End If
            End If
        Next

        '没有节点
        If CurvePts Is Nothing OrElse CurvePts.Length = 0 Then
            Exit Sub
        End If

        ' Ordering happens after all points are gathered and before any piece is cut, because
        ' cutting depends on neighbours in this array.
        ComponentMath.OrderLineArc(CurvePts, GraphyObj)

        Dim BestHeight1 As Integer = 0
        Dim BestHeight2 As Integer = 0
        Dim ObjUpHeight As Integer = 0
        Dim ObjDownHeight As Integer = 0

        ' Only PolyLineBlock bases take the straight-line path, and any other base type goes to
        ' the arc path.
        If TypeOf GraphyObj Is PolyLineBlock Then
            '******按照直线方式判断
            For j = 0 To CurvePts.Length - 2
                If ComponentMath.IsSamePoint(CurvePts(j), CurvePts(j + 1)) Then
                    Continue For
                End If
                Dim Params() As Integer = Nothing
                '截断点在哪些障碍物范围内(如果小于2的话起始点和结尾点)
                For i = 0 To CreateObjParams.Count - 1
                    ' The 0-based position i recorded below is later used directly as
                    ' CreateObjParams(InParam).
                    Dim TmpObjParam As OverObjClass = CreateObjParams(i)

                    Dim Pts() As PointDouble = Nothing
                    ReDim Pts(0 To 1)
                    '得到实体上下点
                    TmpObjParam.obj.GetBegEndPoint(Pts(0), Pts(1))

                    ComponentMath.OrderLineArc(Pts, GraphyObj)
                    ' A start point equal to the entry's first point, or found inside the entry by
                    ' IsBreakLine without being its last point, marks the entry as covering this
                    ' piece.
                    If ComponentMath.IsSamePoint(CurvePts(j), Pts(0)) Then
                        If Params Is Nothing Then
                            ReDim Params(0)
                        Else
                            ReDim Preserve Params(0 To Params.Length)
                        End If

                        Params(Params.Length - 1) = i
                    ElseIf Not ComponentMath.IsSamePoint(CurvePts(j), Pts(1)) AndAlso ComponentMath.IsBreakLine(Pts(0), Pts(1), CurvePts(j)) Then
                        If Params Is Nothing Then
                            ReDim Params(0)
                        Else
                            ReDim Preserve Params(0 To Params.Length)
                        End If

                        Params(Params.Length - 1) = i
                    End If
                Next

                ' An id of 0 also marks an unchosen piece in this overload, so uncovered pieces
                ' and pieces whose chosen entry has id 0 both carry id 0.
                Dim MaxId As Integer = 0
                If Params Is Nothing Then
                    Dim NewObjParam As OverObjClass = New OverObjClass()
                    NewObjParam.obj = LayerObjectClass.ConstructGraphy(CurvePts(j), CurvePts(j + 1))
                    NewObjParam.id = 0
                    NewObjParam.priority = 0
                    NewObjParam.upHeight = 0
                    NewObjParam.downHeight = 0
                    reObjParam.Add(NewObjParam)
                Else
                    Dim InParam As Integer = 0
                    Dim UpParam As Integer = Integer.MinValue
                    Dim DwParam As Integer = Integer.MaxValue
                    Dim BestPriority As Integer = Integer.MaxValue
                    '确定使用哪个参数
                    For i = 0 To Params.Length - 1
                        ' Candidates are visited in their order in CreateObjParams, and this order
                        ' decides ties. The first entry with a given priority keeps the id unless
                        ' MaxId is 0, and a priority 1 entry ends the search.
                        InParam = Params(i)

                        Dim TmpObjParam As OverObjClass = CreateObjParams(InParam)
                        Dim TmpObj As GraphicsBlock = TmpObjParam.obj

                        ObjUpHeight = TmpObjParam.upHeight
                        ObjDownHeight = TmpObjParam.downHeight

                        Dim ObjCurvePts() As PointDouble = Nothing
                        ReDim ObjCurvePts(0 To 1)
                        '获得障碍物上下点
                        TmpObj.GetBegEndPoint(ObjCurvePts(0), ObjCurvePts(1))
                        ComponentMath.OrderLineArc(ObjCurvePts, GraphyObj)

                        '优先级最高
                        If TmpObjParam.priority = 1 Then
                            BestPriority = 1
                            MaxId = TmpObjParam.id
                            '优先级优先
                            If TmpObjParam.upHeight > UpParam Then
                                UpParam = TmpObjParam.upHeight
                                MaxId = TmpObjParam.id
                            End If

                            ' Because the Then branch is empty, the down height is taken only when
                            ' it is strictly lower than the running value.
                            If TmpObjParam.downHeight >= DwParam Then
                            Else
                                DwParam = TmpObjParam.downHeight
                                MaxId = TmpObjParam.id
                            End If

                            Exit For
                        Else
                            If TmpObjParam.priority < BestPriority Then
                                BestPriority = TmpObjParam.priority
                                MaxId = TmpObjParam.id
                                '优先级优先
                                If TmpObjParam.upHeight > UpParam Then
                                    UpParam = TmpObjParam.upHeight
                                    MaxId = TmpObjParam.id
                                End If

                                If TmpObjParam.downHeight < DwParam Then
                                    DwParam = TmpObjParam.downHeight
                                    MaxId = TmpObjParam.id
                                End If
                            End If

                            ' While no id has been taken, each candidate's heights are still
                            ' folded into the range.
                            If MaxId = 0 Then
                                If TmpObjParam.upHeight > UpParam Then
                                    UpParam = TmpObjParam.upHeight
                                    MaxId = TmpObjParam.id
                                End If

                                If TmpObjParam.downHeight < DwParam Then
                                    DwParam = TmpObjParam.downHeight
                                    MaxId = TmpObjParam.id
                                End If
                            End If

                            ' When IsCrossMax returns True, its two height outputs override
                            ' whatever range the candidates built up.
                            If IsCrossMax(UpParam, DwParam, ObjUpHeight, ObjDownHeight, BestHeight1, BestHeight2) Then
                                If ObjDownHeight < ObjUpHeight Then
                                    If DwParam > BestHeight2 Then
                                        MaxId = TmpObjParam.id
                                    End If

                                    UpParam = BestHeight1
                                    DwParam = BestHeight2
                                Else
                                    UpParam = BestHeight1
                                    DwParam = BestHeight2
                                End If
                            End If
                        End If
                    Next i

                    ' One straight piece per non-degenerate neighbour pair is appended, in the
                    ' same order as CurvePts.
                    Dim NewObjParam As OverObjClass = New OverObjClass()
                    NewObjParam.obj = LayerObjectClass.ConstructGraphy(CurvePts(j), CurvePts(j + 1))
                    NewObjParam.id = MaxId
                    NewObjParam.priority = BestPriority
                    NewObjParam.upHeight = UpParam
                    NewObjParam.downHeight = DwParam
                    reObjParam.Add(NewObjParam)
                End If
            Next j
        Else
            ' Centre and radius come from the base's bounding rectangle and are shared by every
            ' arc piece and coverage test below.
            Dim CircleCenterPt As PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim R1 As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)

            '******按照直线方式判断
            For j = 0 To CurvePts.Length - 2
                If ComponentMath.IsSamePoint(CurvePts(j), CurvePts(j + 1)) Then
                    Continue For
                End If

                Dim Params() As Integer = Nothing
                '截断点在哪些障碍物范围内(如果小于2的话起始点和结尾点)
                For i = 0 To CreateObjParams.Count - 1
                    Dim Pts() As PointDouble = Nothing
                    ReDim Pts(0 To 1)
                    Dim TmpObjParam As OverObjClass = CreateObjParams(i)
                    TmpObjParam.obj.GetBegEndPoint(Pts(0), Pts(1))
                    ' Each entry's points are ordered against the entry itself here, not against
                    ' the base.
                    ComponentMath.OrderLineArc(Pts, TmpObjParam.obj)

                    ' A non-ArcBlock entry makes DirectCast throw. With StartAng 0 and EndAng 45,
                    ' the mirrored span passed to IsBreakArc runs from 315 to 360.
                    Dim angSt As Double = 360 - DirectCast(TmpObjParam.obj, ArcBlock).EndAng
                    Dim angEd As Double = 360 - DirectCast(TmpObjParam.obj, ArcBlock).StartAng
                    ' A piece is covered when its start point matches the entry's first point, or
                    ' when IsBreakArc places it inside the mirrored span on the base circle and it
                    ' is not the entry's last point.
                    If ComponentMath.IsSamePoint(CurvePts(j), Pts(0)) Then
                        If Params Is Nothing Then
                            ReDim Params(0)
                        Else
                            ReDim Preserve Params(0 To Params.Length)
                        End If

                        Params(Params.Length - 1) = i
                    ElseIf Not ComponentMath.IsSamePoint(CurvePts(j), Pts(1)) AndAlso
                            ComponentMath.IsBreakArc(CircleCenterPt, R1, angSt, angEd, CurvePts(j)) Then
                        If Params Is Nothing Then
                            ReDim Params(0)
                        Else
                            ReDim Preserve Params(0 To Params.Length)
                        End If

                        Params(Params.Length - 1) = i
                    End If
                Next i

                Dim MaxId As Integer = 0
                ' An uncovered arc piece gets zeros for id, priority and heights, built between
                ' the two neighbouring points' angles on GraphyObj.
                If Params Is Nothing Then
                    Dim BeginAngle As Double = 0
                    Dim EndAngle As Double = 0
                    LayerObjectClass.GetBegEndPtAngle(CurvePts(j), CurvePts(j + 1), GraphyObj, BeginAngle, EndAngle)
                    Dim NewObjParam As OverObjClass = New OverObjClass()
                    NewObjParam.obj = LayerObjectClass.ConstructGraphy(CircleCenterPt, R1, BeginAngle, EndAngle)
                    NewObjParam.id = 0
                    NewObjParam.priority = 0
                    NewObjParam.upHeight = 0
                    NewObjParam.downHeight = 0
                    reObjParam.Add(NewObjParam)
                Else
                    Dim InParam As Integer = 0
                    Dim UpParam As Integer = Integer.MinValue
                    Dim DwParam As Integer = Integer.MaxValue
                    Dim TmpObj As GraphicsBlock = Nothing
                    Dim BestPriority As Integer = Integer.MaxValue
                    '确定使用哪个参数
                    For i = 0 To Params.Length - 1
                        ' Each candidate is read back through its 0-based position in
                        ' CreateObjParams.
                        InParam = Params(i)

                        Dim TmpObjParam As OverObjClass = CreateObjParams(InParam)
                        TmpObj = TmpObjParam.obj

                        ObjUpHeight = TmpObjParam.upHeight
                        ObjDownHeight = TmpObjParam.downHeight

                        Dim ObjCurvePts() As PointDouble = Nothing
                        ReDim ObjCurvePts(0 To 1)
                        '获得障碍物上下点
                        TmpObj.GetBegEndPoint(ObjCurvePts(0), ObjCurvePts(1))
                        ComponentMath.OrderLineArc(ObjCurvePts, TmpObj)

                        '优先级最高
                        If TmpObjParam.priority = 1 Then
                            BestPriority = 1
                            MaxId = TmpObjParam.id
                            '优先级优先
                            If TmpObjParam.upHeight > UpParam Then
                                UpParam = TmpObjParam.upHeight
                                MaxId = TmpObjParam.id
                            End If

                            If TmpObjParam.downHeight >= DwParam Then
                            Else
                                DwParam = TmpObjParam.downHeight
                                MaxId = TmpObjParam.id
                            End If

                            Exit For
                        Else
                            If TmpObjParam.priority < BestPriority Then
                                BestPriority = TmpObjParam.priority
                                MaxId = TmpObjParam.id
                                '优先级优先
                                If TmpObjParam.upHeight > UpParam Then
                                    UpParam = TmpObjParam.upHeight
                                    MaxId = TmpObjParam.id
                                End If

                                If TmpObjParam.downHeight < DwParam Then
                                    DwParam = TmpObjParam.downHeight
                                    MaxId = TmpObjParam.id
                                End If
                            End If

                            If MaxId = 0 Then
                                If TmpObjParam.upHeight > UpParam Then
                                    UpParam = TmpObjParam.upHeight
                                    MaxId = TmpObjParam.id
                                End If

                                If TmpObjParam.downHeight < DwParam Then
                                    DwParam = TmpObjParam.downHeight
                                    MaxId = TmpObjParam.id
                                End If
                            End If

                            ' A True result from IsCrossMax overrides the merged range, and
                            ' BestHeight1 and BestHeight2 persist into later pieces.
                            If IsCrossMax(UpParam, DwParam, ObjUpHeight, ObjDownHeight, BestHeight1, BestHeight2) Then
                                If ObjDownHeight < ObjUpHeight Then
                                    If DwParam > BestHeight2 Then
                                        MaxId = TmpObjParam.id
                                    End If

                                    UpParam = BestHeight1
                                    DwParam = BestHeight2
                                Else
                                    UpParam = BestHeight1
                                    DwParam = BestHeight2
                                End If
                            End If
                        End If
                    Next i

                    Dim BeginAngle As Double = 0
                    Dim EndAngle As Double = 0
                    ' The arc piece is rebuilt from the base centre and radius, using the angles
                    ' of CurvePts(j) and CurvePts(j + 1) on GraphyObj.
                    LayerObjectClass.GetBegEndPtAngle(CurvePts(j), CurvePts(j + 1), GraphyObj, BeginAngle, EndAngle)
                    Dim NewObjParam As OverObjClass = New OverObjClass()
                    NewObjParam.obj = LayerObjectClass.ConstructGraphy(CircleCenterPt, R1, BeginAngle, EndAngle)
                    NewObjParam.id = MaxId
                    NewObjParam.priority = BestPriority
                    NewObjParam.upHeight = UpParam
                    NewObjParam.downHeight = DwParam
                    reObjParam.Add(NewObjParam)
                End If
            Next j
        End If
    End Sub

#End Region

#End Region


End Class
