' Splits one line or arc into segments at the endpoints of nearby parallel components, and tags
' each segment with values taken from the component that covers it. Input and output collections
' use groups of four items: a GraphicsBlock, two integers and an element id that is also returned
' as the layer index. Candidates are first filtered by length, parallelism and distance. Their
' endpoints are then merged with the object's own endpoints and sorted. For every segment, the
' covering candidate whose element property appears in the highest-priority class list supplies
' the values; an IsCrossMax check is the fallback.
Imports CadLib
Imports GraphicsMathLib
Imports RevitLib
Imports CPTCalc.PubModule

Partial Public Class BaseGraphy
    ''' <summary>
    ''' 整理参数后，根据优先级获取构件对象
    ''' </summary>
    Public Sub GetOrderObjParamWithoutRepeat(GraphyObj As GraphicsBlock, colClassname1 As Collection, colClassname2 As Collection, colClassname3 As Collection, colClassname4 As Collection, ObjParam As Collection, ByRef reObjParam As Collection)
        ' reObjParam is always replaced with a new collection, so on Nothing or empty ObjParam the
        ' caller gets an empty collection rather than Nothing or stale contents.
        reObjParam = New Collection
        If ObjParam Is Nothing OrElse ObjParam.Count = 0 Then Exit Sub

        ' The point list is seeded with GraphyObj's own endpoints, so the segments built later
        ' span the whole object even when no component touches its ends.
        Dim arrPtss(1) As PointDouble
        ReDim arrPtss(1)
        GraphyObj.GetBegEndPoint(arrPtss(0), arrPtss(1))
        '获取有效参数
        Dim tempObjParam As New Collection
        ' ObjParam is read in groups of four (graphic, X, Y, element id), so a count that is not a
        ' multiple of four would make the i + 1 to i + 3 reads go past the end.
        For i = 1 To ObjParam.Count Step 4
            Dim tempGraphy As GraphicsBlock = ObjParam.Item(i)
            ' Components shorter than 1 unit, not parallel to GraphyObj, or 1 unit or more away
            ' from it are dropped; only the rest can split or tag segments.
            If tempGraphy.CalcLen < 1 Then Continue For
            If GraphicsMathLib.LayerObjectClass.IsParallelObj(GraphyObj, tempGraphy) = False Then Continue For
            If Math.Abs(GetTwoObjDist(GraphyObj, tempGraphy)) >= 1 Then Continue For
            ' The whole group of four is copied in its original order, so tempObjParam keeps the
            ' same layout and j, j + 1, j + 2, j + 3 address one component later on.
            tempObjParam.Add(ObjParam.Item(i))
            tempObjParam.Add(ObjParam.Item(i + 1))
            tempObjParam.Add(ObjParam.Item(i + 2))
            tempObjParam.Add(ObjParam.Item(i + 3))
            Dim ptss(1) As PointDouble
            ReDim ptss(1)
            tempGraphy.GetBegEndPoint(ptss(0), ptss(1))
            '添加组件端点到arrPtss中
            If arrPtss Is Nothing Then
                ReDim arrPtss(1)
            Else
                ' Each accepted component adds two slots. With the two seed points the length goes
                ' from 2 to 4, and its endpoints land at indices 2 and 3.
                ReDim Preserve arrPtss(arrPtss.Length + 1)
            End If
            arrPtss(arrPtss.Length - 2) = ptss(0)
            arrPtss(arrPtss.Length - 1) = ptss(1)
        Next
        If arrPtss Is Nothing = True OrElse arrPtss.Length = 0 Then Exit Sub
        '排序后方便后面获取组件
        GraphicsMathLib.ComponentMath.OrderLineArc(arrPtss, GraphyObj)

        '如果图形是多段线，则找到端点在多段线上的图形参数，然后就是距离第一个端点距离最近的组件
        Dim intTemarrIndexMinX, intTemarrIndexMinY As Integer
        ' These two values are declared outside the segment loops and passed to IsCrossMax, so
        ' whatever they hold carries over from one candidate and one segment to the next.
        intTemarrIndexMinX = 0
        intTemarrIndexMinY = 0
        Dim intTempMinX As Integer = 0
        Dim intTempMinY As Integer = 0
        ' A polyline is split into straight pieces; any other GraphyObj goes to the arc branch,
        ' which relies on DblMbr for centre and radius.
        If TypeOf GraphyObj Is PolyLineBlock Then
            For i = 0 To arrPtss.Length - 2
                ' Coincident neighbouring points, for example a component starting exactly where
                ' another ends, would give a zero-length segment, so that pair is skipped and
                ' emits nothing.
                If GraphicsMathLib.ComponentMath.IsSamePoint(arrPtss(i), arrPtss(i + 1)) = True Then Continue For
                Dim intTemarrIndex(), j, intTempMin As Integer
                intTemarrIndex = Nothing
                ' j is the 1-based position of a group's graphic in tempObjParam, and
                ' intTemarrIndex collects these positions for the candidates covering the current
                ' segment.
                For j = 1 To tempObjParam.Count Step 4
                    Dim tempGraphy As GraphicsBlock = tempObjParam.Item(j)
                    Dim ptss(1) As PointDouble
                    ReDim ptss(1)
                    tempGraphy.GetBegEndPoint(ptss(0), ptss(1))
                    ' The candidate's endpoints are ordered the same way as the main list, so
                    ' ptss(0) is its start in the direction the segments are walked.
                    GraphicsMathLib.ComponentMath.OrderLineArc(ptss, tempGraphy)
                    ' A candidate covers the segment when the segment starts at the candidate's
                    ' start. It also covers it when the start point lies on the candidate, as
                    ' tested by IsBreakLine, and is not the candidate's end. Example: object 0–10
                    ' and component 3–6 give segments 0–3, 3–6 and 6–10. Only 3–6 matches by its
                    ' start, and 6–10 is excluded because 6 is the component's end.
                    If GraphicsMathLib.ComponentMath.IsSamePoint(arrPtss(i), ptss(0)) = True Then
                        If intTemarrIndex Is Nothing Then
                            ReDim intTemarrIndex(0)
                        Else
                            ReDim Preserve intTemarrIndex(intTemarrIndex.Length - 1 + 1)
                        End If
                        intTemarrIndex(intTemarrIndex.Length - 1) = j
                    ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(arrPtss(i), ptss(1)) = False Then
                        If GraphicsMathLib.ComponentMath.IsBreakLine(ptss(0), ptss(1), arrPtss(i)) Then
                            If intTemarrIndex Is Nothing Then
                                ReDim intTemarrIndex(0)
                            Else
                                ReDim Preserve intTemarrIndex(intTemarrIndex.Length - 1 + 1)
                            End If
                            intTemarrIndex(intTemarrIndex.Length - 1) = j
                        End If
                    End If
                Next
                Dim intLayerIndex As Integer = 0
                If intTemarrIndex Is Nothing Then
                    ' When no component covers the segment, it is still emitted, with X, Y and
                    ' layer index all 0, so the output covers every non-degenerate segment.
                    Call reObjParam.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(arrPtss(i), arrPtss(i + 1)))
                    Call reObjParam.Add(0)
                    Call reObjParam.Add(0)
                    Call reObjParam.Add(0)
                Else
                    Dim tempGraphy As GraphicsBlock
                    ' The first covering candidate supplies the default X, Y and layer index;
                    ' later candidates can only replace it through the class lists or IsCrossMax.
                    intTempMin = intTemarrIndex(0)
                    Dim intObjMinX As Integer = 0
                    Dim intObjMinY As Integer = 0
                    tempGraphy = tempObjParam.Item(intTempMin)
                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                    intLayerIndex = tempObjParam.Item(intTempMin + 3)

                    ' The fourth group item is used as a Revit ElementId in m_doc, and one
                    ' property of that element is read as a string to test against the class
                    ' lists.
                    Dim tempBkSId As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(tempObjParam.Item(intTempMin + 3)))), m_doc, StringResources.StringDecoder.GetString(4326))
                    ' If the first candidate's property is in the top-priority list, its values
                    ' are used straight away and no other candidate is examined.
                    If tempBkSId.Length > 0 AndAlso (colClassname1 Is Nothing = False AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(tempBkSId)) Then
                        Call reObjParam.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(arrPtss(i), arrPtss(i + 1)))
                        Call reObjParam.Add(intObjMinX)
                        Call reObjParam.Add(intObjMinY)
                        Call reObjParam.Add(intLayerIndex)
                    Else
                        ' intClassIndex holds the rank of the best list matched so far. Starting
                        ' at Integer.MaxValue lets any list 2 to 4 match replace the default,
                        ' while a later match must have a strictly better rank.
                        Dim intClassIndex As Integer = Integer.MaxValue
                        ' Counting from 1 skips the first candidate, which already supplied the
                        ' defaults and was found not to be in list 1.
                        For j = 1 To intTemarrIndex.Length - 1
                            intTempMin = intTemarrIndex(j)
                            tempGraphy = tempObjParam.Item(intTempMin)
                            intTempMinX = tempObjParam.Item(intTempMin + 1)
                            intTempMinY = tempObjParam.Item(intTempMin + 2)
                            tempBkSId = RevitDBOClass.GetProperValue(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(tempObjParam.Item(intTempMin + 3)))), m_doc, StringResources.StringDecoder.GetString(4326))
                            Dim arrTempPtss(1) As PointDouble
                            ReDim arrTempPtss(1)
                            tempGraphy.GetBegEndPoint(arrTempPtss(0), arrTempPtss(1))
                            GraphicsMathLib.ComponentMath.OrderLineArc(arrTempPtss, tempGraphy)
                            If tempBkSId.Length > 0 Then
                                ' A list 1 match is final: its values are taken and the remaining
                                ' candidates are not checked.
                                If colClassname1 Is Nothing = False AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(tempBkSId) Then
                                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    Exit For
                                ElseIf (colClassname2 Is Nothing = False AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(tempBkSId)) AndAlso intClassIndex > 2 Then
                                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    intClassIndex = 2
                                    Continue For
                                ElseIf (colClassname3 Is Nothing = False AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(tempBkSId)) AndAlso intClassIndex > 3 Then
                                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    intClassIndex = 3
                                    Continue For
                                ElseIf (colClassname4 Is Nothing = False AndAlso colClassname4.Count > 0 AndAlso colClassname4.Contains(tempBkSId)) AndAlso intClassIndex > 4 Then
                                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    intClassIndex = 4
                                    Continue For
                                End If
                            End If
                            ' Candidates with an empty property, no list match, or a rank no
                            ' better than the current one fall through to IsCrossMax. When it
                            ' returns True, X and Y become the two carried values.
                            If IsCrossMax(intObjMinX, intObjMinY, intTempMinX, intTempMinY, intTemarrIndexMinX, intTemarrIndexMinY) Then
                                ' The layer index switches to this candidate's value only when its
                                ' Y is below its X and the current Y exceeds the carried Y;
                                ' otherwise only X and Y are overwritten.
                                If intTempMinY < intTempMinX Then
                                    If intObjMinY > intTemarrIndexMinY Then
                                        intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    End If
                                    intObjMinX = intTemarrIndexMinX
                                    intObjMinY = intTemarrIndexMinY
                                Else
                                    intObjMinX = intTemarrIndexMinX
                                    intObjMinY = intTemarrIndexMinY
                                End If
                            End If
                        Next
                        ' The segment is rebuilt as a straight graphic between its two sorted
                        ' points, followed by the chosen X, Y and layer index, keeping the
                        ' group-of-four output layout.
                        Call reObjParam.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(arrPtss(i), arrPtss(i + 1)))
                        Call reObjParam.Add(intObjMinX)
                        Call reObjParam.Add(intObjMinY)
                        Call reObjParam.Add(intLayerIndex)
                    End If
                End If
            Next
        Else
            '如果是弧线
            Dim objPt As PointDouble = ComponentMath.GetOriginPtByMbr(GraphyObj.DblMbr)
            Dim sngRadius As Double = ComponentMath.GetRadiusByMbr(GraphyObj.DblMbr)
            For i = 0 To arrPtss.Length - 2
                If GraphicsMathLib.ComponentMath.IsSamePoint(arrPtss(i), arrPtss(i + 1)) = True Then Continue For
                Dim intTemarrIndex(), j, intTempMin As Integer
                intTemarrIndex = Nothing
                For j = 1 To tempObjParam.Count Step 4
                    Dim tempGraphy As GraphicsBlock = tempObjParam.Item(j)
                    Dim ptss(1) As PointDouble
                    ReDim ptss(1)
                    tempGraphy.GetBegEndPoint(ptss(0), ptss(1))
                    GraphicsMathLib.ComponentMath.OrderLineArc(ptss, tempGraphy)
                    ' Every candidate is cast to ArcBlock, so a non-arc component here raises
                    ' InvalidCastException. Angles are mirrored as 360 minus each value with start
                    ' and end swapped: StartAng 30 and EndAng 90 give 270 and 330.
                    Dim sngAngStart As Double = 360 - DirectCast(tempGraphy, ArcBlock).EndAng
                    Dim sngAngEnd As Double = 360 - DirectCast(tempGraphy, ArcBlock).StartAng
                    If GraphicsMathLib.ComponentMath.IsSamePoint(arrPtss(i), ptss(0)) = True Then
                        If intTemarrIndex Is Nothing Then
                            ReDim intTemarrIndex(0)
                        Else
                            ReDim Preserve intTemarrIndex(intTemarrIndex.Length - 1 + 1)
                        End If
                        intTemarrIndex(intTemarrIndex.Length - 1) = j
                    ElseIf GraphicsMathLib.ComponentMath.IsSamePoint(arrPtss(i), ptss(1)) = False Then
                        ' The arc version of the covering test checks whether the segment's start
                        ' point lies on the candidate's angular span of the shared circle.
                        If GraphicsMathLib.ComponentMath.IsBreakArc(objPt, sngRadius, sngAngStart, sngAngEnd, arrPtss(i)) Then
                            If intTemarrIndex Is Nothing Then
                                ReDim intTemarrIndex(0)
                            Else
                                ReDim Preserve intTemarrIndex(intTemarrIndex.Length - 1 + 1)
                            End If
                            intTemarrIndex(intTemarrIndex.Length - 1) = j
                        End If
                    End If
                Next
                Dim intLayerIndex As Integer = 0
                If intTemarrIndex Is Nothing Then
                    Dim sngAngStart As Double = 0
                    Dim sngAngEnd As Double = 0
                    ' The segment's start and end angles on GraphyObj are derived from its two
                    ' points, then passed with the shared centre and radius to build the emitted
                    ' arc.
                    GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(arrPtss(i), arrPtss(i + 1), GraphyObj, sngAngStart, sngAngEnd)
                    Call reObjParam.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(objPt, sngRadius, sngAngStart, sngAngEnd))
                    Call reObjParam.Add(0)
                    Call reObjParam.Add(0)
                    Call reObjParam.Add(0)
                Else
                    Dim tempGraphy As GraphicsBlock
                    intTempMin = intTemarrIndex(0)
                    Dim intObjMinX As Integer = 0
                    Dim intObjMinY As Integer = 0
                    tempGraphy = tempObjParam.Item(intTempMin)
                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                    ' Same lookup as the polyline branch: the fourth item is an element id in
                    ' m_doc, and its property is tested against the class lists.
                    Dim tempBkSId As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(tempObjParam.Item(intTempMin + 3)))), m_doc, StringResources.StringDecoder.GetString(4326))
                    If tempBkSId.Length > 0 AndAlso (colClassname1 Is Nothing = False AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(tempBkSId)) Then
                        Dim sngAngStart As Double = 0
                        Dim sngAngEnd As Double = 0
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(arrPtss(i), arrPtss(i + 1), GraphyObj, sngAngStart, sngAngEnd)
                        Call reObjParam.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(objPt, sngRadius, sngAngStart, sngAngEnd))
                        Call reObjParam.Add(intObjMinX)
                        Call reObjParam.Add(intObjMinY)
                        Call reObjParam.Add(intLayerIndex)
                    Else
                        ' Priority selection follows the same rules as the straight branch: list 1
                        ' ends the search, lists 2 to 4 replace only a lower rank, and everything
                        ' else falls to IsCrossMax.
                        Dim intClassIndex As Integer = Integer.MaxValue
                        For j = 1 To intTemarrIndex.Length - 1
                            intTempMin = intTemarrIndex(j)
                            tempGraphy = tempObjParam.Item(intTempMin)
                            intTempMinX = tempObjParam.Item(intTempMin + 1)
                            intTempMinY = tempObjParam.Item(intTempMin + 2)
                            tempBkSId = RevitDBOClass.GetProperValue(m_doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(tempObjParam.Item(intTempMin + 3)))), m_doc, StringResources.StringDecoder.GetString(4326))
                            Dim arrTempPtss(1) As PointDouble
                            ReDim arrTempPtss(1)
                            tempGraphy.GetBegEndPoint(arrTempPtss(0), arrTempPtss(1))
                            GraphicsMathLib.ComponentMath.OrderLineArc(arrTempPtss, tempGraphy)
                            If tempBkSId.Length > 0 Then
                                If colClassname1 Is Nothing = False AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(tempBkSId) Then
                                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    Exit For
                                ElseIf (colClassname2 Is Nothing = False AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(tempBkSId)) AndAlso intClassIndex > 2 Then
                                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    intClassIndex = 2
                                    Continue For
                                ElseIf (colClassname3 Is Nothing = False AndAlso colClassname3.Count > 0 AndAlso colClassname3.Contains(tempBkSId)) AndAlso intClassIndex > 3 Then
                                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    intClassIndex = 3
                                    Continue For
                                ElseIf (colClassname4 Is Nothing = False AndAlso colClassname4.Count > 0 AndAlso colClassname4.Contains(tempBkSId)) AndAlso intClassIndex > 4 Then
                                    intObjMinX = tempObjParam.Item(intTempMin + 1)
                                    intObjMinY = tempObjParam.Item(intTempMin + 2)
                                    intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    intClassIndex = 4
                                    Continue For
                                End If
                            End If
                            ' The carried IsCrossMax values are shared with the straight-segment
                            ' branch's variables, though only one branch runs per call.
                            If IsCrossMax(intObjMinX, intObjMinY, intTempMinX, intTempMinY, intTemarrIndexMinX, intTemarrIndexMinY) Then
                                If intTempMinY < intTempMinX Then
                                    If intObjMinY > intTemarrIndexMinY Then
                                        intLayerIndex = tempObjParam.Item(intTempMin + 3)
                                    End If
                                    intObjMinX = intTemarrIndexMinX
                                    intObjMinY = intTemarrIndexMinY
                                Else
                                    intObjMinX = intTemarrIndexMinX
                                    intObjMinY = intTemarrIndexMinY
                                End If
                            End If
                        Next
                        Dim sngAngStart As Double = 0
                        Dim sngAngEnd As Double = 0
                        ' Angles are recomputed for the output arc even though candidate angles
                        ' were computed above, since the emitted piece follows GraphyObj's circle
                        ' between the two sorted points.
                        GraphicsMathLib.LayerObjectClass.GetBegEndPtAngle(arrPtss(i), arrPtss(i + 1), GraphyObj, sngAngStart, sngAngEnd)
                        Call reObjParam.Add(GraphicsMathLib.LayerObjectClass.ConstructGraphy(objPt, sngRadius, sngAngStart, sngAngEnd))
                        Call reObjParam.Add(intObjMinX)
                        Call reObjParam.Add(intObjMinY)
                        Call reObjParam.Add(intLayerIndex)
                    End If
                End If
            Next
        End If
    End Sub
End Class
