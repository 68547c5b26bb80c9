' Cuts a host line or arc into pieces at the end points of parallel objects laid against it, and
' groups level lines into elevation bands. Both GetOrderObjParamWithoutRepeat1 overloads run the
' same pipeline. They filter the candidates, move each kept one by its rounded distance from the
' host, and gather the host's and candidates' end points into OrderPts. They then hand those
' points to ComponentMath.OrderLineArc and walk each consecutive pair as one piece, giving it the
' id, priority and height range chosen from the candidates that cover its start point.
' OrderLineGraphysByElevation is independent: it collects the distinct heights of its input, sorts
' them from high to low, and returns, for each adjacent pair of heights, a new LevelLineGraphy for
' every input whose range IsCross reports as meeting that band.
Imports System.Collections.ObjectModel
Imports SqlDB.SqlOperator
Imports CptLib.clsControlPara
Imports CadLib.cmdFileAndCad
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib

Partial Public Class BaseGraphy
    ''' <summary>
    ''' Takes ObjParam as a 1-based Collection of OverObjClass and fills reObjParam with one
    ''' OverObjClass per non-degenerate piece of GraphyObj. A piece with no covering candidate gets
    ''' id, priority, upHeight and downHeight all 0. Otherwise it gets values picked from its
    ''' covering candidates by the selection loop further down.
    ''' </summary>
    Public Sub GetOrderObjParamWithoutRepeat1(GraphyObj As CadLib.GraphicsBlock, ObjParam As Collection, ByRef reObjParam As Collection)
        ' reObjParam is replaced before the guards, so a Nothing or empty ObjParam leaves the
        ' caller with an empty Collection rather than Nothing.
        reObjParam = New Collection
        '判断传入的图元类型：二维线、三维面、弧、直线
        If ObjParam Is Nothing Then Exit Sub
        If ObjParam.Count = 0 Then Exit Sub

        ' OrderPts is seeded with the host's own begin and end points, so the host's full extent
        ' is always among the cut points even if no candidate survives the filters.
        Dim OrderPts() As CadLib.PointDouble = Nothing
        ' basepoint keeps only the host's begin point; the end point is written into a throwaway
        ' PointDouble.
        Dim basepoint As CadLib.PointDouble = New CadLib.PointDouble
        ReDim OrderPts(1)
        GraphyObj.GetBegEndPoint(OrderPts(0), OrderPts(1))
        GraphyObj.GetBegEndPoint(basepoint, New CadLib.PointDouble)
        Dim ColGraphy As New Collection
        Dim i As Integer
        ' The Collection is indexed from 1, hence the loop bounds.
        For i = 1 To ObjParam.Count
            Dim basicParam As CptLib.OverObjClass = ObjParam.Item(i)
            '暂时处理，消除碎片
            If basicParam.obj.CalcLen < 1 Then Continue For
            ' Candidates that IsParallelObj rejects are skipped entirely and never enter ColGraphy
            ' or OrderPts.
            If IsParallelObj(GraphyObj, basicParam.obj) = False Then
                Continue For
            End If
            ' CInt rounds the distance to the nearest integer, with halves going to the even
            ' value. For example, 3.7 becomes 4 and 2.5 becomes 2, so GetMoveObj receives a
            ' whole-number offset.
            Dim dist As Double = GetTwoObjDist(basicParam.obj, GraphyObj)
            ' The moved object replaces obj on the candidate, so every later end-point and
            ' crossing test uses the moved geometry, not the original one.
            basicParam.obj = GetMoveObj(basicParam.obj, CInt(dist), basepoint)
            ' ColGraphy keeps accepted candidates in acceptance order; the values later stored in
            ' CrossIndex are 1-based positions in this Collection.
            ColGraphy.Add(basicParam)


            ' ExtPts is declared inside the loop, so each candidate gets a fresh pair.
            Dim ExtPts(1) As CadLib.PointDouble
            basicParam.obj.GetBegEndPoint(ExtPts(0), ExtPts(1))
            If OrderPts Is Nothing Then
                ReDim OrderPts(1)
            Else
                ' This grows the array by two slots. For example, length 2 means upper bound 1;
                ' ReDim Preserve to upper bound 3 gives length 4, and the candidate's begin and
                ' end then fill the last two slots.
                ReDim Preserve OrderPts(OrderPts.Length + 1)
            End If
            OrderPts(OrderPts.Length - 2) = ExtPts(0)
            OrderPts(OrderPts.Length - 1) = ExtPts(1)
        Next

        If OrderPts Is Nothing Then Exit Sub
        If OrderPts.Length = 0 Then Exit Sub

        ' After OrderLineArc rearranges OrderPts against the host, each consecutive pair
        ' OrderPts(i), OrderPts(i + 1) is treated as one piece. Any point shared by two objects
        ' therefore shows up as a repeated entry.
        ComponentMath.OrderLineArc(OrderPts, GraphyObj)
        ' UpLevel and dwDownLevel start at 0 and change only through the IsCrossMax call. Their
        ' values after that call replace the running range when it returns True, and they carry
        ' over from one piece to the next.
        Dim UpLevel As Integer = 0
        Dim dwDownLevel As Integer = 0
        ' uplevelTmp and dwDownLevelTmp hold the heights of the candidate currently being examined
        ' in the selection loop.
        Dim uplevelTmp As Integer = 0
        Dim dwDownLevelTmp As Integer = 0

        '判断是二维线
        If TypeOf GraphyObj Is CadLib.PolyLineBlock Then
            For i = 0 To OrderPts.Length - 2
                ' Equal neighbouring points would make a zero-length piece, for example where a
                ' candidate ends exactly on the host's end point. Such pairs produce no output
                ' record.
                If ComponentMath.IsSamePoint(OrderPts(i), OrderPts(i + 1)) Then Continue For
                ' CrossIndex lists, in ColGraphy order, the candidates taken to cover the piece
                ' that starts at OrderPts(i).
                Dim CrossIndex() As Integer = Nothing
                For pointIndex As Integer = 1 To ColGraphy.Count
                    Dim basicPara As CptLib.OverObjClass = ColGraphy.Item(pointIndex)
                    Dim ExtPts(1) As CadLib.PointDouble
                    basicPara.obj.GetBegEndPoint(ExtPts(0), ExtPts(1))
                    ' Here the candidate's end points are ordered against the host rather than
                    ' against the candidate itself, so ExtPts(0) is compared in the same direction
                    ' as OrderPts.
                    ComponentMath.OrderLineArc(ExtPts, GraphyObj)
                    ' A piece is covered when it starts exactly at the candidate's leading end.
                    ' When it starts at the candidate's trailing end it is never covered, because
                    ' that is where the candidate stops.
                    If ComponentMath.IsSamePoint(OrderPts(i), ExtPts(0)) Then
                        If CrossIndex Is Nothing Then
                            ReDim CrossIndex(0)
                        Else
                            ' Growing to upper bound CrossIndex.Length adds exactly one slot,
                            ' which the next line fills.
                            ReDim Preserve CrossIndex(CrossIndex.Length)
                        End If
                        CrossIndex(CrossIndex.Length - 1) = pointIndex
                    ElseIf ComponentMath.IsSamePoint(OrderPts(i), ExtPts(1)) = False Then
                        ' For any other start point, IsBreakLine decides from the candidate's two
                        ' ends whether the point falls on that candidate.
                        If ComponentMath.IsBreakLine(ExtPts(0), ExtPts(1), OrderPts(i)) Then
                            If CrossIndex Is Nothing Then
                                ReDim CrossIndex(0)
                            Else
                                ReDim Preserve CrossIndex(CrossIndex.Length)
                            End If
                            CrossIndex(CrossIndex.Length - 1) = pointIndex
                        End If
                    End If
                Next

                Dim IdLayers As Integer = 0
                ' An uncovered piece gets all-zero attributes, so a caller cannot tell it apart
                ' from a piece covered by a candidate whose own values are all zero.
                If CrossIndex Is Nothing Then
                    Dim tmpObjClass As New CptLib.OverObjClass
                    ' ConstructGraphy is given the two end points here; the arc branch uses the
                    ' center, radius and angle overload instead.
                    tmpObjClass.obj = ConstructGraphy(OrderPts(i), OrderPts(i + 1))
                    tmpObjClass.id = 0
                    tmpObjClass.priority = 0
                    tmpObjClass.upHeight = 0
                    tmpObjClass.downHeight = 0
                    reObjParam.Add(tmpObjClass)
                Else
                    ' The running values start at the extremes so the first candidate examined
                    ' always wins each comparison: priority and down level at Integer.MaxValue, up
                    ' level at Integer.MinValue.
                    Dim tmpUpLevelIndex As Integer = 0
                    Dim tmpUpLevel As Integer = Integer.MinValue
                    Dim tmpDownLevel As Integer = Integer.MaxValue
                    Dim tmpPriority As Integer = Integer.MaxValue
                    For j As Integer = 0 To CrossIndex.Length - 1
                        tmpUpLevelIndex = CrossIndex(j)
                        Dim overClass As CptLib.OverObjClass = ColGraphy.Item(tmpUpLevelIndex)
                        Dim tmpObj As CadLib.GraphicsBlock = overClass.obj
                        uplevelTmp = overClass.upHeight
                        dwDownLevelTmp = overClass.downHeight
                        Dim tmpPts(1) As CadLib.PointDouble
                        tmpObj.GetBegEndPoint(tmpPts(0), tmpPts(1))
                        ComponentMath.OrderLineArc(tmpPts, GraphyObj)
                        ' Priority 1 ends the scan at once, because both branches below leave the
                        ' loop. Its id is taken, its heights are merged into what earlier
                        ' candidates set, IsCrossMax is not called for it, and later candidates in
                        ' CrossIndex are ignored.
                        If overClass.priority = 1 Then
                            tmpPriority = 1
                            IdLayers = overClass.id
                            If overClass.upHeight > tmpUpLevel Then
                                tmpUpLevel = overClass.upHeight
                                IdLayers = overClass.id
                            End If

                            If overClass.downHeight >= tmpDownLevel Then
                                Exit For
                            Else
                                tmpDownLevel = overClass.downHeight
                                IdLayers = overClass.id
                                Exit For
                            End If
                        Else
                            ' A smaller priority number wins. For example, with A (priority 2, id
                            ' 5, up 10, down 0) and then B (priority 3, id 7, up 12, down -2), A
                            ' sets priority 2, id 5 and range 10..0. B fails this test, and
                            ' because IdLayers is already 5 it adds nothing below, so the piece
                            ' keeps id 5, up 10 and down 0 unless IsCrossMax changes the range.
                            If overClass.priority < tmpPriority Then
                                tmpPriority = overClass.priority
                                IdLayers = overClass.id
                                ' The up level only ever rises and the down level only ever falls,
                                ' so the range widens to enclose each winning candidate.
                                If overClass.upHeight > tmpUpLevel Then
                                    tmpUpLevel = overClass.upHeight
                                    IdLayers = overClass.id
                                End If

                                If overClass.downHeight < tmpDownLevel Then
                                    tmpDownLevel = overClass.downHeight
                                    IdLayers = overClass.id
                                End If
                            End If

                            ' While the chosen id is still 0, either because nothing was picked
                            ' yet or because the winner's id is 0, any candidate may widen the
                            ' range and supply its id even when its priority did not win.
                            If IdLayers = 0 Then
                                If overClass.upHeight > tmpUpLevel Then
                                    tmpUpLevel = overClass.upHeight
                                    IdLayers = overClass.id
                                End If

                                If overClass.downHeight < tmpDownLevel Then
                                    tmpDownLevel = overClass.downHeight
                                    IdLayers = overClass.id
                                End If
                            End If
                        End If

                        ' The running range, the current candidate's heights and
                        ' UpLevel/dwDownLevel go to IsCrossMax. On True the running range is
                        ' overwritten by UpLevel and dwDownLevel as they stand after the call, in
                        ' both branches below.
                        If IsCrossMax(tmpUpLevel, tmpDownLevel, uplevelTmp, dwDownLevelTmp, UpLevel, dwDownLevel) Then
                            ' Only when the candidate's down height is below its up height can it
                            ' also take over the id, and then only if the running down level was
                            ' above dwDownLevel before being overwritten.
                            If dwDownLevelTmp < uplevelTmp Then
                                If tmpDownLevel > dwDownLevel Then
                                    IdLayers = overClass.id
                                End If
                                tmpUpLevel = UpLevel
                                tmpDownLevel = dwDownLevel
                            Else
                                tmpUpLevel = UpLevel
                                tmpDownLevel = dwDownLevel
                            End If
                        End If
                    Next

                    ' Each covered piece is rebuilt from its two points and carries the lowest
                    ' priority number seen, the chosen id and the final range.
                    Dim overClassTmp As New CptLib.OverObjClass
                    overClassTmp.obj = ConstructGraphy(OrderPts(i), OrderPts(i + 1))
                    overClassTmp.id = IdLayers
                    overClassTmp.priority = tmpPriority
                    overClassTmp.upHeight = tmpUpLevel
                    overClassTmp.downHeight = tmpDownLevel
                    reObjParam.Add(overClassTmp)

                End If
            Next
        Else
            '弧
            Dim ArcCenterPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim ArcRadius As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
            For i = 0 To OrderPts.Length - 2
                If ComponentMath.IsSamePoint(OrderPts(i), OrderPts(i + 1)) Then Continue For
                Dim CrossIndex() As Integer = Nothing
                For pointIndex As Integer = 1 To ColGraphy.Count
                    Dim ExtPts(1) As CadLib.PointDouble
                    Dim basicPara As CptLib.OverObjClass = ColGraphy.Item(pointIndex)
                    basicPara.obj.GetBegEndPoint(ExtPts(0), ExtPts(1))
                    ' Unlike the straight branch, each candidate's end points are ordered against
                    ' the candidate's own geometry.
                    ComponentMath.OrderLineArc(ExtPts, basicPara.obj)
                    ' The candidate's angles are mirrored and swapped before the test. For
                    ' example, StartAng 30 and EndAng 90 give a start of 270 and an end of 330.
                    Dim arcStartA As Double = 360 - CType(basicPara.obj, CadLib.ArcBlock).EndAng
                    Dim arcEndA As Double = 360 - CType(basicPara.obj, CadLib.ArcBlock).StartAng
                    If ComponentMath.IsSamePoint(OrderPts(i), ExtPts(0)) Then
                        If CrossIndex Is Nothing Then
                            ReDim CrossIndex(0)
                        Else
                            ReDim Preserve CrossIndex(CrossIndex.Length)
                        End If
                        CrossIndex(CrossIndex.Length - 1) = pointIndex
                    ElseIf ComponentMath.IsSamePoint(OrderPts(i), ExtPts(1)) = False Then
                        ' IsBreakArc tests OrderPts(i) against the host's circle together with the
                        ' candidate's mirrored angle span.
                        If ComponentMath.IsBreakArc(ArcCenterPt, ArcRadius, arcStartA, arcEndA, OrderPts(i)) Then
                            If CrossIndex Is Nothing Then
                                ReDim CrossIndex(0)
                            Else
                                ReDim Preserve CrossIndex(CrossIndex.Length)
                            End If
                            CrossIndex(CrossIndex.Length - 1) = pointIndex
                        End If
                    End If
                Next

                Dim IdLayers As Integer = 0
                If CrossIndex Is Nothing Then
                    Dim begA, totalA As Double
                    ' GetBegEndPtAngle turns the piece's two points on the host into a begin angle
                    ' and a total sweep, which ConstructGraphy uses to build the piece as an arc
                    ' on the host circle.
                    LayerObjectClass.GetBegEndPtAngle(OrderPts(i), OrderPts(i + 1), GraphyObj, begA, totalA)
                    Dim tmpObjClass As New CptLib.OverObjClass
                    tmpObjClass.obj = ConstructGraphy(ArcCenterPt, ArcRadius, begA, totalA)
                    tmpObjClass.id = 0
                    tmpObjClass.priority = 0
                    tmpObjClass.upHeight = 0
                    tmpObjClass.downHeight = 0
                    reObjParam.Add(tmpObjClass)
                Else
                    Dim tmpUpLevelIndex As Integer = 0
                    Dim tmpUpLevel As Integer = Integer.MinValue
                    Dim tmpDownLevel As Integer = Integer.MaxValue
                    Dim tmpObj As CadLib.GraphicsBlock = Nothing
                    Dim tmpPriority As Integer = Integer.MaxValue
                    For j As Integer = 0 To CrossIndex.Length - 1
                        tmpUpLevelIndex = CrossIndex(j)
                        Dim overClass As CptLib.OverObjClass = ColGraphy.Item(tmpUpLevelIndex)
                        tmpObj = overClass.obj
                        uplevelTmp = overClass.upHeight
                        dwDownLevelTmp = overClass.downHeight
                        Dim tmpPts(1) As CadLib.PointDouble
                        tmpObj.GetBegEndPoint(tmpPts(0), tmpPts(1))
                        ' The selection below is the same as in the straight branch; only the way
                        ' output pieces are built differs.
                        ComponentMath.OrderLineArc(tmpPts, tmpObj)
                        If overClass.priority = 1 Then
                            tmpPriority = 1
                            IdLayers = overClass.id
                            If overClass.upHeight > tmpUpLevel Then
                                tmpUpLevel = overClass.upHeight
                                IdLayers = overClass.id
                            End If

                            If overClass.downHeight >= tmpDownLevel Then
                                Exit For
                            Else
                                tmpDownLevel = overClass.downHeight
                                IdLayers = overClass.id
                                Exit For
                            End If
                        Else
                            If overClass.priority < tmpPriority Then
                                tmpPriority = overClass.priority
                                IdLayers = overClass.id
                                If overClass.upHeight > tmpUpLevel Then
                                    tmpUpLevel = overClass.upHeight
                                    IdLayers = overClass.id
                                End If

                                If overClass.downHeight < tmpDownLevel Then
                                    tmpDownLevel = overClass.downHeight
                                    IdLayers = overClass.id
                                End If
                            End If

                            If IdLayers = 0 Then
                                If overClass.upHeight > tmpUpLevel Then
                                    tmpUpLevel = overClass.upHeight
                                    IdLayers = overClass.id
                                End If

                                If overClass.downHeight < tmpDownLevel Then
                                    tmpDownLevel = overClass.downHeight
                                    IdLayers = overClass.id
                                End If
                            End If
                        End If

                        If IsCrossMax(tmpUpLevel, tmpDownLevel, uplevelTmp, dwDownLevelTmp, UpLevel, dwDownLevel) Then
                            If dwDownLevelTmp < uplevelTmp Then
                                If tmpDownLevel > dwDownLevel Then
                                    IdLayers = overClass.id
                                End If
                                tmpUpLevel = UpLevel
                                tmpDownLevel = dwDownLevel
                            Else
                                tmpUpLevel = UpLevel
                                tmpDownLevel = dwDownLevel
                            End If
                        End If

                    Next

                    ' The output arc is rebuilt from the host's center and radius, not from any
                    ' candidate, so moved candidates cannot shift it.
                    Dim begA, totalA As Double
                    LayerObjectClass.GetBegEndPtAngle(OrderPts(i), OrderPts(i + 1), GraphyObj, begA, totalA)
                    Dim overClassTmp As New CptLib.OverObjClass
                    overClassTmp.obj = ConstructGraphy(ArcCenterPt, ArcRadius, begA, totalA)
                    overClassTmp.id = IdLayers
                    overClassTmp.priority = tmpPriority
                    overClassTmp.upHeight = tmpUpLevel
                    overClassTmp.downHeight = tmpDownLevel
                    reObjParam.Add(overClassTmp)

                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Does the same as the Collection overload, but takes a 0-based List and returns a List. It
    ''' has no CalcLen cut-off, so short candidates also add cut points and levels.
    ''' </summary>
    Public Sub GetOrderObjParamWithoutRepeat1(GraphyObj As CadLib.GraphicsBlock, ObjParam As List(Of CptLib.OverObjClass), ByRef reObjParam As List(Of CptLib.OverObjClass))
        ' As in the Collection overload, Nothing or empty input yields an empty list, not Nothing.
        reObjParam = New List(Of CptLib.OverObjClass)
        '判断传入的图元类型：二维线、三维面、弧、直线
        If ObjParam Is Nothing Then Exit Sub
        If ObjParam.Count = 0 Then Exit Sub

        Dim OrderPts() As CadLib.PointDouble = Nothing
        Dim basepoint As CadLib.PointDouble = New CadLib.PointDouble
        ReDim OrderPts(1)
        GraphyObj.GetBegEndPoint(OrderPts(0), OrderPts(1))
        GraphyObj.GetBegEndPoint(basepoint, New CadLib.PointDouble)
        ' ColGraphy is still a 1-based Collection here, so the CrossIndex values stay 1-based even
        ' though ObjParam is 0-based.
        Dim ColGraphy As New Collection
        Dim i As Integer
        For i = 0 To ObjParam.Count - 1
            Dim basicParam As CptLib.OverObjClass = ObjParam.Item(i)

            If IsParallelObj(GraphyObj, basicParam.obj) = False Then
                Continue For
            End If
            ' The distance goes through the same CInt rounding before the move, so 2.5 and 1.5
            ' both become 2.
            Dim dist As Double = GetTwoObjDist(basicParam.obj, GraphyObj)
            basicParam.obj = GetMoveObj(basicParam.obj, CInt(dist), basepoint)
            ColGraphy.Add(basicParam)


            Dim ExtPts(1) As CadLib.PointDouble
            basicParam.obj.GetBegEndPoint(ExtPts(0), ExtPts(1))
            If OrderPts Is Nothing Then
                ReDim OrderPts(1)
            Else
                ' Each kept candidate adds two points, so with n kept candidates OrderPts holds 2
                ' + 2n points before ordering.
                ReDim Preserve OrderPts(OrderPts.Length + 1)
            End If
            OrderPts(OrderPts.Length - 2) = ExtPts(0)
            OrderPts(OrderPts.Length - 1) = ExtPts(1)
        Next

        If OrderPts Is Nothing Then Exit Sub
        If OrderPts.Length = 0 Then Exit Sub

        ' As above, ordering decides which points become neighbours; pieces are formed only from
        ' adjacent entries.
        ComponentMath.OrderLineArc(OrderPts, GraphyObj)
        Dim UpLevel As Integer = 0
        Dim dwDownLevel As Integer = 0
        Dim uplevelTmp As Integer = 0
        Dim dwDownLevelTmp As Integer = 0

        '判断是二维线
        If TypeOf GraphyObj Is CadLib.PolyLineBlock Then
            ' A polyline host is cut into straight pieces; each loop pass handles one consecutive
            ' pair.
            For i = 0 To OrderPts.Length - 2
                If ComponentMath.IsSamePoint(OrderPts(i), OrderPts(i + 1)) Then Continue For
                Dim CrossIndex() As Integer = Nothing
                For pointIndex As Integer = 1 To ColGraphy.Count
                    Dim basicPara As CptLib.OverObjClass = ColGraphy.Item(pointIndex)
                    Dim ExtPts(1) As CadLib.PointDouble
                    basicPara.obj.GetBegEndPoint(ExtPts(0), ExtPts(1))
                    ' Ordering against the host keeps the covering test direction-consistent with
                    ' OrderPts.
                    ComponentMath.OrderLineArc(ExtPts, GraphyObj)
                    If ComponentMath.IsSamePoint(OrderPts(i), ExtPts(0)) Then
                        If CrossIndex Is Nothing Then
                            ReDim CrossIndex(0)
                        Else
                            ReDim Preserve CrossIndex(CrossIndex.Length)
                        End If
                        CrossIndex(CrossIndex.Length - 1) = pointIndex
                    ElseIf ComponentMath.IsSamePoint(OrderPts(i), ExtPts(1)) = False Then
                        If ComponentMath.IsBreakLine(ExtPts(0), ExtPts(1), OrderPts(i)) Then
                            If CrossIndex Is Nothing Then
                                ReDim CrossIndex(0)
                            Else
                                ReDim Preserve CrossIndex(CrossIndex.Length)
                            End If
                            CrossIndex(CrossIndex.Length - 1) = pointIndex
                        End If
                    End If
                Next

                Dim IdLayers As Integer = 0
                ' No covering candidate means the piece is emitted with zeros.
                If CrossIndex Is Nothing Then
                    Dim tmpObjClass As New CptLib.OverObjClass
                    tmpObjClass.obj = ConstructGraphy(OrderPts(i), OrderPts(i + 1))
                    tmpObjClass.id = 0
                    tmpObjClass.priority = 0
                    tmpObjClass.upHeight = 0
                    tmpObjClass.downHeight = 0
                    reObjParam.Add(tmpObjClass)
                Else
                    Dim tmpUpLevelIndex As Integer = 0
                    Dim tmpUpLevel As Integer = Integer.MinValue
                    Dim tmpDownLevel As Integer = Integer.MaxValue
                    Dim tmpPriority As Integer = Integer.MaxValue
                    For j As Integer = 0 To CrossIndex.Length - 1
                        tmpUpLevelIndex = CrossIndex(j)
                        Dim overClass As CptLib.OverObjClass = ColGraphy.Item(tmpUpLevelIndex)
                        Dim tmpObj As CadLib.GraphicsBlock = overClass.obj
                        uplevelTmp = overClass.upHeight
                        dwDownLevelTmp = overClass.downHeight
                        Dim tmpPts(1) As CadLib.PointDouble
                        tmpObj.GetBegEndPoint(tmpPts(0), tmpPts(1))
                        ComponentMath.OrderLineArc(tmpPts, GraphyObj)
                        ' The first priority-1 candidate in CrossIndex order settles the piece,
                        ' and the loop stops.
                        If overClass.priority = 1 Then
                            tmpPriority = 1
                            IdLayers = overClass.id
                            If overClass.upHeight > tmpUpLevel Then
                                tmpUpLevel = overClass.upHeight
                                IdLayers = overClass.id
                            End If

                            If overClass.downHeight >= tmpDownLevel Then
                                Exit For
                            Else
                                tmpDownLevel = overClass.downHeight
                                IdLayers = overClass.id
                                Exit For
                            End If
                        Else
                            ' Otherwise the candidate with the smallest priority number supplies
                            ' the id, and the range widens to include its heights.
                            If overClass.priority < tmpPriority Then
                                tmpPriority = overClass.priority
                                IdLayers = overClass.id
                                If overClass.upHeight > tmpUpLevel Then
                                    tmpUpLevel = overClass.upHeight
                                    IdLayers = overClass.id
                                End If

                                If overClass.downHeight < tmpDownLevel Then
                                    tmpDownLevel = overClass.downHeight
                                    IdLayers = overClass.id
                                End If
                            End If

                            If IdLayers = 0 Then
                                If overClass.upHeight > tmpUpLevel Then
                                    tmpUpLevel = overClass.upHeight
                                    IdLayers = overClass.id
                                End If

                                If overClass.downHeight < tmpDownLevel Then
                                    tmpDownLevel = overClass.downHeight
                                    IdLayers = overClass.id
                                End If
                            End If
                        End If

                        ' The same IsCrossMax override applies, and UpLevel and dwDownLevel
                        ' persist across pieces within one call.
                        If IsCrossMax(tmpUpLevel, tmpDownLevel, uplevelTmp, dwDownLevelTmp, UpLevel, dwDownLevel) Then
                            If dwDownLevelTmp < uplevelTmp Then
                                If tmpDownLevel > dwDownLevel Then
                                    IdLayers = overClass.id
                                End If
                                tmpUpLevel = UpLevel
                                tmpDownLevel = dwDownLevel
                            Else
                                tmpUpLevel = UpLevel
                                tmpDownLevel = dwDownLevel
                            End If
                        End If
                    Next

                    Dim overClassTmp As New CptLib.OverObjClass
                    overClassTmp.obj = ConstructGraphy(OrderPts(i), OrderPts(i + 1))
                    overClassTmp.id = IdLayers
                    overClassTmp.priority = tmpPriority
                    overClassTmp.upHeight = tmpUpLevel
                    overClassTmp.downHeight = tmpDownLevel
                    reObjParam.Add(overClassTmp)
                End If
            Next
        Else
            '弧
            Dim ArcCenterPt As CadLib.PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim ArcRadius As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
            For i = 0 To OrderPts.Length - 2
                If ComponentMath.IsSamePoint(OrderPts(i), OrderPts(i + 1)) Then Continue For
                Dim CrossIndex() As Integer = Nothing
                For pointIndex As Integer = 1 To ColGraphy.Count
                    Dim ExtPts(1) As CadLib.PointDouble
                    Dim basicPara As CptLib.OverObjClass = ColGraphy.Item(pointIndex)
                    basicPara.obj.GetBegEndPoint(ExtPts(0), ExtPts(1))
                    ' Candidate end points here are ordered by the candidate, not the host.
                    ComponentMath.OrderLineArc(ExtPts, basicPara.obj)
                    ' The mirrored angles feed IsBreakArc; for example, StartAng 0 and EndAng 45
                    ' give 315 to 360.
                    Dim arcStartA As Double = 360 - CType(basicPara.obj, CadLib.ArcBlock).EndAng
                    Dim arcEndA As Double = 360 - CType(basicPara.obj, CadLib.ArcBlock).StartAng
                    If ComponentMath.IsSamePoint(OrderPts(i), ExtPts(0)) Then
                        If CrossIndex Is Nothing Then
                            ReDim CrossIndex(0)
                        Else
                            ReDim Preserve CrossIndex(CrossIndex.Length)
                        End If
                        CrossIndex(CrossIndex.Length - 1) = pointIndex
                    ElseIf ComponentMath.IsSamePoint(OrderPts(i), ExtPts(1)) = False Then
                        If ComponentMath.IsBreakArc(ArcCenterPt, ArcRadius, arcStartA, arcEndA, OrderPts(i)) Then
                            If CrossIndex Is Nothing Then
                                ReDim CrossIndex(0)
                            Else
                                ReDim Preserve CrossIndex(CrossIndex.Length)
                            End If
                            CrossIndex(CrossIndex.Length - 1) = pointIndex
                        End If
                    End If
                Next

                Dim IdLayers As Integer = 0
                If CrossIndex Is Nothing Then
                    Dim begA, totalA As Double
                    ' The sweep for each uncovered piece comes from GetBegEndPtAngle on the host.
                    LayerObjectClass.GetBegEndPtAngle(OrderPts(i), OrderPts(i + 1), GraphyObj, begA, totalA)
                    Dim tmpObjClass As New CptLib.OverObjClass
                    tmpObjClass.obj = ConstructGraphy(ArcCenterPt, ArcRadius, begA, totalA)
                    tmpObjClass.id = 0
                    tmpObjClass.priority = 0
                    tmpObjClass.upHeight = 0
                    tmpObjClass.downHeight = 0
                    reObjParam.Add(tmpObjClass)
                Else
                    Dim tmpUpLevelIndex As Integer = 0
                    Dim tmpUpLevel As Integer = Integer.MinValue
                    Dim tmpDownLevel As Integer = Integer.MaxValue
                    Dim tmpObj As CadLib.GraphicsBlock = Nothing
                    Dim tmpPriority As Integer = Integer.MaxValue
                    For j As Integer = 0 To CrossIndex.Length - 1
                        tmpUpLevelIndex = CrossIndex(j)
                        Dim overClass As CptLib.OverObjClass = ColGraphy.Item(tmpUpLevelIndex)
                        tmpObj = overClass.obj
                        uplevelTmp = overClass.upHeight
                        dwDownLevelTmp = overClass.downHeight
                        Dim tmpPts(1) As CadLib.PointDouble
                        tmpObj.GetBegEndPoint(tmpPts(0), tmpPts(1))
                        ' The ordered tmpPts are not read by the selection that follows.
                        ComponentMath.OrderLineArc(tmpPts, tmpObj)
                        If overClass.priority = 1 Then
                            tmpPriority = 1
                            IdLayers = overClass.id
                            If overClass.upHeight > tmpUpLevel Then
                                tmpUpLevel = overClass.upHeight
                                IdLayers = overClass.id
                            End If

                            If overClass.downHeight >= tmpDownLevel Then
                                Exit For
                            Else
                                tmpDownLevel = overClass.downHeight
                                IdLayers = overClass.id
                                Exit For
                            End If
                        Else
                            If overClass.priority < tmpPriority Then
                                tmpPriority = overClass.priority
                                IdLayers = overClass.id
                                If overClass.upHeight > tmpUpLevel Then
                                    tmpUpLevel = overClass.upHeight
                                    IdLayers = overClass.id
                                End If

                                If overClass.downHeight < tmpDownLevel Then
                                    tmpDownLevel = overClass.downHeight
                                    IdLayers = overClass.id
                                End If
                            End If

                            If IdLayers = 0 Then
                                If overClass.upHeight > tmpUpLevel Then
                                    tmpUpLevel = overClass.upHeight
                                    IdLayers = overClass.id
                                End If

                                If overClass.downHeight < tmpDownLevel Then
                                    tmpDownLevel = overClass.downHeight
                                    IdLayers = overClass.id
                                End If
                            End If
                        End If

                        If IsCrossMax(tmpUpLevel, tmpDownLevel, uplevelTmp, dwDownLevelTmp, UpLevel, dwDownLevel) Then
                            If dwDownLevelTmp < uplevelTmp Then
                                If tmpDownLevel > dwDownLevel Then
                                    IdLayers = overClass.id
                                End If
                                tmpUpLevel = UpLevel
                                tmpDownLevel = dwDownLevel
                            Else
                                tmpUpLevel = UpLevel
                                tmpDownLevel = dwDownLevel
                            End If
                        End If

                    Next
                    Dim begA, totalA As Double
                    ' Angles are computed after selection, so only geometry, not the chosen
                    ' levels, affects the output arc's shape.
                    LayerObjectClass.GetBegEndPtAngle(OrderPts(i), OrderPts(i + 1), GraphyObj, begA, totalA)
                    Dim overClassTmp As New CptLib.OverObjClass
                    overClassTmp.obj = ConstructGraphy(ArcCenterPt, ArcRadius, begA, totalA)
                    overClassTmp.id = IdLayers
                    overClassTmp.priority = tmpPriority
                    overClassTmp.upHeight = tmpUpLevel
                    overClassTmp.downHeight = tmpDownLevel
                    reObjParam.Add(overClassTmp)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing only for Nothing input. An empty list gives an empty result, and so does
    ''' input that yields a single distinct height, because bands need two heights.
    ''' </summary>
    Public Function OrderLineGraphysByElevation(colLevelGraphy As List(Of LevelLineGraphy)) As List(Of List(Of LevelLineGraphy))
        If colLevelGraphy Is Nothing Then
            Return Nothing
        End If
        Dim reValues As New List(Of List(Of LevelLineGraphy))
        '确定标高顺序
        Dim colLevels() As Double = Nothing
        ' The first item's up and down heights are added without a check, while later items add
        ' each height only if it is not already present.
        For Each level As LevelLineGraphy In colLevelGraphy
            If colLevels Is Nothing Then
                ReDim colLevels(1)
                colLevels(0) = level.upheight
                colLevels(1) = level.downheight
            Else
                Dim bUpHeight As Boolean = False
                Dim bDownHeight As Boolean = False
                ' The match uses exact Double equality, so 3.0 and 3.0000001 count as different
                ' heights.
                For Each height As Double In colLevels
                    If height = level.upheight Then
                        bUpHeight = True
                    End If

                    If height = level.downheight Then
                        bDownHeight = True
                    End If
                Next

                If bUpHeight = False Then
                    ReDim Preserve colLevels(colLevels.Length)
                    colLevels(colLevels.Length - 1) = level.upheight
                End If

                If bDownHeight = False Then
                    ReDim Preserve colLevels(colLevels.Length)
                    colLevels(colLevels.Length - 1) = level.downheight
                End If
            End If
        Next

        '去除重复高度
        Dim tmpValue As New ArrayList
        Dim colLevels1() As Double = Nothing
        If colLevels IsNot Nothing Then
            For i As Integer = 0 To colLevels.Length - 1
                ' ArrayList.Contains compares the boxed Double values, so this is the same
                ' exact-equality test as before.
                If tmpValue.Contains(colLevels(i)) = False Then
                    tmpValue.Add(colLevels(i))
                    If colLevels1 Is Nothing Then
                        ReDim colLevels1(0)
                    Else
                        ReDim Preserve colLevels1(colLevels1.Length)
                    End If

                    colLevels1(colLevels1.Length - 1) = colLevels(i)
                End If

            Next
        End If

        ' colLevels now holds each distinct height once, in first-seen order.
        colLevels = colLevels1
        '排序
        If colLevels IsNot Nothing Then
            ' Swapping whenever an earlier entry is smaller sorts from highest to lowest. For
            ' example, 0, 10, 5, -3 becomes 10, 5, 0, -3.
            For i As Integer = 0 To colLevels.Length - 2
                For j As Integer = i + 1 To colLevels.Length - 1
                    Dim tmpDouble As Double = 0
                    If colLevels(i) < colLevels(j) Then
                        tmpDouble = colLevels(i)
                        colLevels(i) = colLevels(j)
                        colLevels(j) = tmpDouble
                    End If
                Next
            Next
        End If

        Dim collevelGraphyEx As New Collection
        If colLevels IsNot Nothing Then
            Dim upIndex As Integer = 0
            Dim downIndex As Integer = 0
            ' Each adjacent pair of sorted heights forms one band. For example, 10, 5, 0, -3 gives
            ' the bands 10..5, 5..0 and 0..-3, so n heights produce n - 1 result lists.
            For i As Integer = 0 To colLevels.Length - 2
                upIndex = i + 1
                downIndex = i + 2

                Dim upHeight As Double = colLevels(i)
                Dim downHeight As Double = colLevels(upIndex)
                Dim sameHeight As New List(Of LevelLineGraphy)
                For Each level As LevelLineGraphy In colLevelGraphy
                    ' Heights are rounded to integers by CInt before IsCross, so 2.5 becomes 2 and
                    ' 3.5 becomes 4. Two bands that differ only by fractions can therefore test
                    ' the same.
                    If IsCross(CInt(upHeight), CInt(downHeight), CInt(level.upheight), CInt(level.downheight), 0) Then
                        ' Each match is a new LevelLineGraphy with the band's heights but the same
                        ' lineGraphy and elem as the input, so the input items keep their own
                        ' heights.
                        Dim tmplevelLine As New LevelLineGraphy
                        tmplevelLine.upheight = upHeight
                        tmplevelLine.downheight = downHeight
                        tmplevelLine.lineGraphy = level.lineGraphy
                        tmplevelLine.elem = level.elem
                        sameHeight.Add(tmplevelLine)
                    End If
                Next
                ' A band is added even when no line matches, so the result keeps one entry per
                ' band, in order from the highest band down.
                reValues.Add(sameHeight)
            Next
        End If

        Return reValues
    End Function
End Class
