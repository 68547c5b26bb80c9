' Splits one host edge (a polyline or an arc) into pieces at the end points of other edges that
' lie on it, and tags each piece with the integer data of an edge that covers it. Input and output
' share one flat layout: every four Collection entries are a GraphicsBlock followed by three
' integers. The last integer is also read as a Revit ElementId, and that element's "Mark" value
' decides which covering edge wins. First the overlapping edges are collected and their end points
' are appended after the host's own two ends. OrderLineArc is then given that point list, and each
' consecutive pair of points becomes one output piece. For each piece, a mark listed in
' colClassname1 stops the search, a mark in colClassname2 takes over the values but lets later
' edges replace them, and IsCrossMax weighs edges with other marks.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports GraphicsMathLib.ComponentMath
Imports GraphicsMathLib.LayerObjectClass
Imports GraphicsMathLib.RelationOfPointAndLine
Imports GraphicsMathLib
Imports Autodesk.Revit.DB.Creation
Imports CadLib
Imports RevitLib

Partial Public Class BaseGraphy
    ''' <summary>
    ''' 获取轮廓线的排序  面板时候最短的那条边[]->[]->[]->[](排序)  圆弧 起始点  中间点 终点
    ''' </summary>
    ''' <param name="GraphyObj"></param>
    ''' <param name="ObjParam"></param>
    ''' <param name="reObjParam"></param>
    ''' <remarks></remarks>
    Public Sub GetOrderObjParamWithoutRepeat(ByVal GraphyObj As GraphicsBlock, ByVal colClassname1 As Collection, ByVal colClassname2 As Collection, ByVal ObjParam As Collection, ByRef reObjParam As Collection)
        ' reObjParam is replaced before any check, so the caller always gets a fresh collection,
        ' which stays empty when ObjParam is Nothing or has no entries.
        reObjParam = New Collection


        If (ObjParam Is Nothing OrElse ObjParam.Count = 0) Then
            Return
        End If

        Dim orderPts As PointDouble() = Nothing
        ' orderPts starts with two slots holding the host's begin and end points, so it holds at
        ' least two points from here on.
        ReDim orderPts(1)
        GraphyObj.GetBegEndPoint(orderPts(0), orderPts(1))

        '这个集合存放的是 与所给线存在重叠 的线段
        Dim SameObjParam As Collection = New Collection

        '查询相与同直线(相等或者Ë )的边集合[]---------  同一直线 但是位置相离的边 去除
        For i As Integer = 1 To ObjParam.Count Step 4
            ' Collection is 1-based and each group spans four entries, so i visits 1, 5, 9 and so
            ' on; with 12 entries the groups start at 1, 5 and 9. ObjParam(i) must be a
            ' GraphicsBlock.
            Dim curObj As GraphicsBlock = ObjParam(i)
            ' Edges shorter than 1.0 unit are ignored, so tiny connector pieces never split the
            ' host.
            If (curObj.CalcLen < 1.0) Then
                Continue For
            End If
            If (Not IsParallelObj(GraphyObj, curObj)) Then
                Continue For
            End If
            ' Only edges that are parallel to the host and less than 1.0 away from it count as
            ' lying on it; parallel edges farther off are dropped.
            If (Math.Abs(GetTwoObjDist(GraphyObj, curObj)) >= 1.0) Then
                Continue For
            End If
            ' The whole four-entry group is copied in order, so SameObjParam keeps the same stride
            ' and the offsets +1 to +3 used later still apply.
            SameObjParam.Add(ObjParam(i))
            SameObjParam.Add(ObjParam(i + 1))
            SameObjParam.Add(ObjParam(i + 2))
            SameObjParam.Add(ObjParam(i + 3))

            Dim BegEndPtTmp As PointDouble() = New PointDouble(1) {}
            curObj.GetBegEndPoint(BegEndPtTmp(0), BegEndPtTmp(1))
            If (orderPts Is Nothing) Then
                ReDim orderPts(1)
            Else
                ' Raising the upper bound to Length + 1 adds two slots, so length 2 becomes 4 and
                ' the edge's begin and end fill the last two. A host plus three accepted edges
                ' gives 8 points.
                ReDim Preserve orderPts(orderPts.Length + 1)
            End If
            orderPts(orderPts.Length - 2) = BegEndPtTmp(0)
            orderPts(orderPts.Length - 1) = BegEndPtTmp(1)
        Next


        If (orderPts Is Nothing OrElse orderPts.Length = 0) Then
            Return
        End If

        '添加顺序排序的线段 多段 轮廓(轮廓边  孔边)
        OrderLineArc(orderPts, GraphyObj)


        '先遍历查询一遍找到相与边界间 与已加入之前的孔 且面积还是最大,再加入新的边界线
        Dim SelClassType As Integer = 0
        ' SelClassType and SelClassSide are only handed to IsCrossMax, and their values after that
        ' call are copied into a piece's second and third integers. They are declared outside all
        ' loops, so whatever they hold carries over from one piece to the next.
        Dim SelClassSide As Integer = 0
        Dim curClassLayerType As Integer = 0
        Dim curClassLayerSide As Integer = 0

        '开始归类到逆时针的面板边界内
        If (TypeOf GraphyObj Is PolyLineBlock) Then '多段线

            ' N points give N − 1 pieces, each running from orderPts(i) to orderPts(i + 1); 8
            ' points give pieces for i = 0 to 6.
            For i As Integer = 0 To orderPts.Length - 2
                ' Neighbouring points that IsSamePoint treats as equal would make a zero-length
                ' piece, so no group is emitted for them.
                If (IsSamePoint(orderPts(i), orderPts(i + 1))) Then
                    Continue For
                End If
                '分段
                Dim breakNest As Integer() = Nothing
                ' breakNest collects the 1-based start index in SameObjParam of every overlapping
                ' edge that begins at, or passes through, this piece's start point.
                For kk As Integer = 1 To SameObjParam.Count Step 4
                    Dim tmpObj As GraphicsBlock = SameObjParam(kk)
                    Dim tmpPoints As PointDouble() = New PointDouble(1) {}
                    tmpObj.GetBegEndPoint(tmpPoints(0), tmpPoints(1))
                    ' Each edge's end points go through OrderLineArc with the host, so they are
                    ' compared after the same treatment as the host's point list.
                    OrderLineArc(tmpPoints, GraphyObj)

                    ' An edge that starts exactly at the piece start is recorded, and one that
                    ' ends there is not. Otherwise IsBreakLine decides whether the start falls
                    ' inside the edge.
                    If (IsSamePoint(orderPts(i), tmpPoints(0))) Then
                        If (breakNest Is Nothing) Then
                            ReDim breakNest(0)
                        Else
                            ' Passing the current Length as the new upper bound grows the array by
                            ' one, so length 1 becomes 2 and the new index goes into the last
                            ' slot.
                            ReDim Preserve breakNest(breakNest.Length)
                        End If
                        breakNest(breakNest.Length - 1) = kk
                    ElseIf (IsSamePoint(orderPts(i), tmpPoints(1))) Then

                    Else
                        '线的中间部位才断开
                        If (IsBreakLine(tmpPoints(0), tmpPoints(1), orderPts(i))) Then
                            If (breakNest Is Nothing) Then
                                ReDim breakNest(0)
                            Else
                                ReDim Preserve breakNest(breakNest.Length)
                            End If
                            breakNest(breakNest.Length - 1) = kk
                        End If
                    End If
                Next

                Dim curClassType As Integer = 0
                ' With no covering edge, the piece is emitted as a plain line followed by three
                ' zero integers, which keeps the four-entry stride.
                If (breakNest Is Nothing) Then
                    reObjParam.Add(ConstructGraphy(orderPts(i), orderPts(i + 1)))

                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                Else
                    '传参注意  连接线过于细小  等同为同一条 需要计算处理
                    Dim idx As Integer = breakNest(0)
                    ' The first covering edge supplies the default values. Its fourth integer is
                    ' both the class value written out and the ElementId whose Mark is read.
                    Dim breakVertexX As Integer = 0
                    Dim breakVertexY As Integer = 0
                    Dim objTmp As GraphicsBlock = SameObjParam(idx)

                    breakVertexX = CType(SameObjParam(idx + 1), Integer)
                    breakVertexY = CType(SameObjParam(idx + 2), Integer)
                    curClassType = CType(SameObjParam(idx + 3), Integer)


                    Dim layerName As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(CType(SameObjParam(idx + 3), Integer))), PubModule.m_doc, "Mark")
                    ' If the first edge's mark is in colClassname1, its values are used as they
                    ' are and no other covering edge is examined.
                    If (layerName.Length > 0 AndAlso colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(layerName)) Then
                        reObjParam.Add(ConstructGraphy(orderPts(i), orderPts(i + 1)))
                        reObjParam.Add(breakVertexX)
                        reObjParam.Add(breakVertexY)
                        reObjParam.Add(curClassType)
                    Else
                        ' The loop starts at 1 because breakNest(0) was already read above. With a
                        ' single covering edge the body never runs, and that edge's values are
                        ' emitted.
                        For idx1 As Integer = 1 To breakNest.Length - 1
                            idx = breakNest(idx1)
                            objTmp = SameObjParam(idx)
                            ' curClassLayerType and curClassLayerSide hold this edge's second and
                            ' third integers, which IsCrossMax compares against the pair kept so
                            ' far.
                            curClassLayerType = CType(SameObjParam(idx + 1), Integer)
                            curClassLayerSide = CType(SameObjParam(idx + 2), Integer)
                            layerName = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(CType(SameObjParam(idx + 3), Integer))), PubModule.m_doc, "Mark")
                            Dim objPt As PointDouble() = New PointDouble(1) {}
                            objTmp.GetBegEndPoint(objPt(0), objPt(1))
                            OrderLineArc(objPt, objTmp)


                            '判断断点是否与现有的重叠
                            If (layerName.Length > 0) Then
                                ' A colClassname1 match replaces the kept values and ends the
                                ' search, so the first such edge in breakNest order wins.
                                If (colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(layerName)) Then
                                    breakVertexX = CType(SameObjParam(idx + 1), Integer)
                                    breakVertexY = CType(SameObjParam(idx + 2), Integer)
                                    curClassType = CType(SameObjParam(idx + 3), Integer)
                                    Exit For
                                ElseIf (colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(layerName)) Then
                                    ' A colClassname2 match replaces the kept values but the
                                    ' search goes on, so a later colClassname1 edge, another
                                    ' colClassname2 edge or an IsCrossMax result can still replace
                                    ' them.
                                    breakVertexX = CType(SameObjParam(idx + 1), Integer)
                                    breakVertexY = CType(SameObjParam(idx + 2), Integer)
                                    curClassType = CType(SameObjParam(idx + 3), Integer)
                                    Continue For
                                End If
                            End If


                            ' Edges with an empty or unlisted mark reach IsCrossMax. When it
                            ' returns True, the kept pair becomes SelClassType and SelClassSide in
                            ' both branches.
                            If (IsCrossMax(breakVertexX, breakVertexY, curClassLayerType, curClassLayerSide, SelClassType, SelClassSide)) Then
                                If (curClassLayerSide < curClassLayerType) Then
                                    ' The class value moves to this edge only when the edge's
                                    ' third integer is below its second and the kept third value
                                    ' exceeds SelClassSide, tested before the pair is overwritten.
                                    ' Example: kept pair (2, 5), edge pair (4, 1) and SelClassSide
                                    ' 3 give 1 < 4 and 5 > 3, so curClassType becomes this edge's
                                    ' fourth integer.
                                    If (breakVertexY > SelClassSide) Then
                                        curClassType = CType(SameObjParam(idx + 3), Integer)
                                    End If


                                    breakVertexX = SelClassType
                                    breakVertexY = SelClassSide
                                Else
                                    breakVertexX = SelClassType
                                    breakVertexY = SelClassSide
                                End If

                            End If
                        Next
                        ' One output group is written per piece: the piece rebuilt as a line from
                        ' its two points, then the three chosen integers.
                        reObjParam.Add(ConstructGraphy(orderPts(i), orderPts(i + 1)))
                        reObjParam.Add(breakVertexX)
                        reObjParam.Add(breakVertexY)
                        reObjParam.Add(curClassType)
                    End If

                End If
            Next


        Else

            '分段  圆弧边界 求最佳分段圆弧边界交叉点
            Dim CurGraphy2DCenterPt As PointDouble = GetOriginPtByMbr(GraphyObj.DblMbr)
            ' For a host that is not a polyline, the pieces are arcs on the host's circle, whose
            ' center and radius come from its bounding rectangle DblMbr.
            Dim CurGraphy2DR As Double = GetRadiusByMbr(GraphyObj.DblMbr)
            For i As Integer = 0 To orderPts.Length - 2
                If (IsSamePoint(orderPts(i), orderPts(i + 1))) Then
                    Continue For
                End If
                '分段
                Dim breakNest As Integer() = Nothing
                For kk As Integer = 1 To SameObjParam.Count Step 4
                    Dim tmpObj As GraphicsBlock = SameObjParam(kk)
                    Dim tmpPoints As PointDouble() = New PointDouble(1) {}
                    tmpObj.GetBegEndPoint(tmpPoints(0), tmpPoints(1))
                    ' Here each covering edge's points go through OrderLineArc with the edge
                    ' itself rather than with the host.
                    OrderLineArc(tmpPoints, tmpObj)

                    ' Each covering edge is cast to ArcBlock, so in this branch every edge in
                    ' SameObjParam must be an ArcBlock or the cast throws. Angles are reflected (θ
                    ' becomes 360 − θ) and their ends are swapped: an arc from 30 to 90 gives a
                    ' range of 270 to 330.
                    Dim tmpStartAngle As Double = 360.0 - CType(tmpObj, ArcBlock).EndAng
                    Dim tmpEndAngle As Double = 360.0 - CType(tmpObj, ArcBlock).StartAng

                    ' Start points are matched as in the polyline branch. A start that lies
                    ' strictly between an edge's ends is tested by IsBreakArc against the host's
                    ' center, its radius and the reflected angle range.
                    If (IsSamePoint(orderPts(i), tmpPoints(0))) Then
                        If (breakNest Is Nothing) Then
                            ReDim breakNest(0)
                        Else
                            ReDim Preserve breakNest(breakNest.Length)
                        End If
                        breakNest(breakNest.Length - 1) = kk
                    ElseIf (IsSamePoint(orderPts(i), tmpPoints(1))) Then

                    Else
                        '线的中间部位才断开
                        If (IsBreakArc(CurGraphy2DCenterPt, CurGraphy2DR, tmpStartAngle, tmpEndAngle, orderPts(i))) Then
                            If (breakNest Is Nothing) Then
                                ReDim breakNest(0)
                            Else
                                ReDim Preserve breakNest(breakNest.Length)
                            End If
                            breakNest(breakNest.Length - 1) = kk
                        End If
                    End If
                Next

                Dim curClassType As Integer = 0
                If (breakNest Is Nothing) Then
                    Dim tmpBegAng As Double = 0.0
                    Dim tmpEndAng As Double = 0.0

                    ' GetBegEndPtAngle turns the piece's two points into start and end angles on
                    ' the host, and ConstructGraphy builds the piece as an arc of the host's
                    ' circle.
                    GetBegEndPtAngle(orderPts(i), orderPts(i + 1), GraphyObj, tmpBegAng, tmpEndAng)
                    reObjParam.Add(ConstructGraphy(CurGraphy2DCenterPt, CurGraphy2DR, tmpBegAng, tmpEndAng))

                    reObjParam.Add(0)
                    reObjParam.Add(0)
                    reObjParam.Add(0)
                Else
                    '传参注意  连接线过于细小  等同为同一条 需要计算处理
                    Dim idx As Integer = breakNest(0)
                    Dim breakVertexX As Integer = 0
                    Dim breakVertexY As Integer = 0
                    Dim objTmp As GraphicsBlock = SameObjParam(idx)

                    breakVertexX = CType(SameObjParam(idx + 1), Integer)
                    breakVertexY = CType(SameObjParam(idx + 2), Integer)
                    curClassType = CType(SameObjParam(idx + 3), Integer)

                    ' The choice among covering edges follows the same rules as the polyline
                    ' branch; only the emitted shape differs.
                    Dim layerName As String = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(CType(SameObjParam(idx + 3), Integer))), PubModule.m_doc, "Mark")
                    If (layerName.Length > 0 AndAlso colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(layerName)) Then
                        Dim tmpBegAng As Double = 0.0
                        Dim tmpEndAng As Double = 0.0

                        GetBegEndPtAngle(orderPts(i), orderPts(i + 1), GraphyObj, tmpBegAng, tmpEndAng)
                        reObjParam.Add(ConstructGraphy(CurGraphy2DCenterPt, CurGraphy2DR, tmpBegAng, tmpEndAng))
                        reObjParam.Add(breakVertexX)
                        reObjParam.Add(breakVertexY)
                        reObjParam.Add(curClassType)
                    Else
                        For idx1 As Integer = 1 To breakNest.Length - 1
                            idx = breakNest(idx1)
                            objTmp = SameObjParam(idx)
                            curClassLayerType = CType(SameObjParam(idx + 1), Integer)
                            curClassLayerSide = CType(SameObjParam(idx + 2), Integer)
                            layerName = RevitDBOClass.GetProperValue(m_doc.GetElement(New ElementId(CType(SameObjParam(idx + 3), Integer))), PubModule.m_doc, "Mark")

                            Dim objPt As PointDouble() = New PointDouble(1) {}
                            objTmp.GetBegEndPoint(objPt(0), objPt(1))
                            OrderLineArc(objPt, objTmp)


                            '判断断点是否与现有的重叠
                            If (layerName.Length > 0) Then
                                If (colClassname1 IsNot Nothing AndAlso colClassname1.Count > 0 AndAlso colClassname1.Contains(layerName)) Then
                                    breakVertexX = CType(SameObjParam(idx + 1), Integer)
                                    breakVertexY = CType(SameObjParam(idx + 2), Integer)
                                    curClassType = CType(SameObjParam(idx + 3), Integer)
                                    Exit For
                                ElseIf (colClassname2 IsNot Nothing AndAlso colClassname2.Count > 0 AndAlso colClassname2.Contains(layerName)) Then
                                    breakVertexX = CType(SameObjParam(idx + 1), Integer)
                                    breakVertexY = CType(SameObjParam(idx + 2), Integer)
                                    curClassType = CType(SameObjParam(idx + 3), Integer)
                                    Continue For
                                End If
                            End If

                            ' As in the polyline branch, a True result copies SelClassType and
                            ' SelClassSide into the kept pair, and only the inner test can move
                            ' the class value to this edge.
                            If (IsCrossMax(breakVertexX, breakVertexY, curClassLayerType, curClassLayerSide, SelClassType, SelClassSide)) Then
                                If (curClassLayerSide < curClassLayerType) Then
                                    If (breakVertexY > SelClassSide) Then
                                        curClassType = CType(SameObjParam(idx + 3), Integer)
                                    End If
                                    breakVertexX = SelClassType
                                    breakVertexY = SelClassSide
                                Else
                                    breakVertexX = SelClassType
                                    breakVertexY = SelClassSide
                                End If

                            End If
                        Next
                        ' Each arc piece is emitted with the integers chosen above, in the same
                        ' four-entry layout as the line pieces.
                        Dim tmpBegAng As Double = 0.0
                        Dim tmpEndAng As Double = 0.0

                        GetBegEndPtAngle(orderPts(i), orderPts(i + 1), GraphyObj, tmpBegAng, tmpEndAng)
                        reObjParam.Add(ConstructGraphy(CurGraphy2DCenterPt, CurGraphy2DR, tmpBegAng, tmpEndAng))

                        reObjParam.Add(breakVertexX)
                        reObjParam.Add(breakVertexY)
                        reObjParam.Add(curClassType)
                    End If

                End If

            Next

        End If




    End Sub
End Class
