' Draws rebar-cover dimensions in the active plan view for one element. Each of the element's
' bottom, top, other, inner and outer cover settings points to a cover-type element, and that
' element's length parameter gives the thickness. A non-vertical straight element, such as a beam,
' gets one dimension across its width. It is built from two boundary references plus cover lines
' that DrawMaskantLine draws with the same ReferenceArray. Any other element gets one dimension
' per group of parallel outline edges, spanning the group and the cover lines at its two ends.
' Each dimension runs in the passed Transaction, with its own start and its own commit or
' rollback, and is tagged with a description, a function name and the owner id.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports RevitDevHelper
Imports RevitLib

Partial Public Class DrawDimensionsProlife
    Implements IExternalEventHandler

#Region "绘制构件下标注的保护层标注(比如预制梁/现浇梁)"
    ''' <summary>
    ''' 绘制构件下标注的保护层标注
    ''' </summary>
    Public Sub DrawMaskantTagInPlanview(ByVal ele As Element, ByVal pFace As PlanarFace, ByVal listedge As List(Of Edge), ByVal listface As List(Of PlanarFace), ByVal listDimen1 As List(Of Element), ByVal ts As Transaction)
        '获取比例
        Dim intd As Integer = uidoc.ActiveView.GetParameters("视图比例")(0).AsInteger
        ' A view scale of -1 is not usable, so the value is read from the alternative scale
        ' parameter; intd later converts a paper offset into model feet.
        If intd = -1 Then intd = uidoc.ActiveView.GetParameters("比例值 1:")(0).AsInteger
        '钢筋保护层厚度
        Dim downLen As Double = 0
        ' A cover parameter is followed only when it exists and shows a non-empty value. Its
        ' ElementId leads to a cover-setting element whose length, in internal feet, is the
        ' thickness. A missing setting leaves 0.
        If ele.GetParameters("钢筋保护层 - 底面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 底面")(0).AsValueString IsNot Nothing AndAlso ele.GetParameters("钢筋保护层 - 底面")(0).AsValueString <> "" Then
            downLen = doc.GetElement(ele.GetParameters("钢筋保护层 - 底面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        Dim upLen As Double = 0
        If ele.GetParameters("钢筋保护层 - 顶面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 顶面")(0).AsValueString IsNot Nothing AndAlso ele.GetParameters("钢筋保护层 - 顶面")(0).AsValueString <> "" Then
            upLen = doc.GetElement(ele.GetParameters("钢筋保护层 - 顶面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        Dim elseLen As Double = 0
        If ele.GetParameters("钢筋保护层 - 其他面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 其他面")(0).AsValueString IsNot Nothing AndAlso ele.GetParameters("钢筋保护层 - 其他面")(0).AsValueString <> "" Then
            elseLen = doc.GetElement(ele.GetParameters("钢筋保护层 - 其他面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        Dim inLen As Double = 0
        If ele.GetParameters("钢筋保护层 - 内部面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 内部面")(0).AsValueString IsNot Nothing AndAlso ele.GetParameters("钢筋保护层 - 内部面")(0).AsValueString <> "" Then
            inLen = doc.GetElement(ele.GetParameters("钢筋保护层 - 内部面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        Dim outLen As Double = 0
        If ele.GetParameters("钢筋保护层 - 外部面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 外部面")(0).AsValueString IsNot Nothing AndAlso ele.GetParameters("钢筋保护层 - 外部面")(0).AsValueString <> "" Then
            outLen = doc.GetElement(ele.GetParameters("钢筋保护层 - 外部面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        ' With no cover thickness at all there is nothing to dimension, so the element is skipped
        ' before any geometry is read.
        If downLen = 0 AndAlso upLen = 0 AndAlso elseLen = 0 AndAlso inLen = 0 AndAlso outLen = 0 Then Return
        ' Only the maximum of listLen is used, as the threshold for the first dimension segment in
        ' the edge-based branch.
        Dim listLen As List(Of Double) = {downLen, upLen, elseLen, inLen, outLen}.ToList
        ' The beam branch takes a straight location curve more than 45° from both vertical
        ' directions. A horizontal beam at 90° qualifies, while a column axis at 0° or 180° falls
        ' to the edge-based branch.
        If TypeOf ele.Location Is LocationCurve AndAlso Not TryCast(ele.Location, LocationCurve).Curve.IsCyclic AndAlso CType(TryCast(ele.Location, LocationCurve).Curve, Line).Direction.AngleTo(XYZ.BasisZ) > Math.PI / 4 AndAlso CType(TryCast(ele.Location, LocationCurve).Curve, Line).Direction.AngleTo(XYZ.BasisZ.Negate) > Math.PI / 4 Then
            Dim locCurve As Curve = TryCast(ele.Location, LocationCurve).Curve
            If locCurve.IsCyclic Then Return
            '方向
            Dim direction As XYZ = CType(locCurve, Line).Direction
            ' ref first receives the two boundary references, then is handed to DrawMaskantLine.
            ' The dimension is only made when it holds more than two references.
            Dim ref As New ReferenceArray
            ' Inner or outer cover is measured between the beam's side faces; otherwise only the
            ' 'other' cover is used, with plan edges as boundaries.
            If inLen <> 0 OrElse outLen <> 0 Then
                Dim frontFace As PlanarFace = Nothing
                Dim backFace As PlanarFace = Nothing
                Dim frontIndex As Integer = -1
                Dim backIndex As Integer = -1
                ' Only the outer loop of pFace is scanned, and the loop index i is kept because
                ' DrawMaskantLine takes an edge index in that loop.
                For i = 0 To pFace.EdgeLoops(0).Size - 1
                    Dim faceEdge As Edge = pFace.EdgeLoops(0)(i)
                    If faceEdge.AsCurve.IsCyclic Then Continue For
                    ' Edges within 1° of the beam axis, in either sense, are the long edges
                    ' running along the beam.
                    If (CType(faceEdge.AsCurve, Line).Direction.AngleTo(direction) < 1 * Math.PI / 180) OrElse (CType(faceEdge.AsCurve, Line).Direction.AngleTo(direction.Negate) < 1 * Math.PI / 180) Then
                        Dim sideFace As PlanarFace = Nothing
                        ' Of the two faces at such an edge, one whose normal at UV (0.5, 0.5) is
                        ' within 1° of up or down is the top or bottom face, so the other is the
                        ' side face. Edges with neither face horizontal are skipped.
                        If faceEdge.GetFace(0).ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) < 1.0 * Math.PI / 180 Then
                            sideFace = CType(faceEdge.GetFace(1), PlanarFace)
                        ElseIf faceEdge.GetFace(0).ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ.Negate) < 1.0 * Math.PI / 180 Then
                            sideFace = CType(faceEdge.GetFace(1), PlanarFace)
                        ElseIf faceEdge.GetFace(1).ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) < 1.0 * Math.PI / 180 Then
                            sideFace = CType(faceEdge.GetFace(0), PlanarFace)
                        ElseIf faceEdge.GetFace(1).ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ.Negate) < 1.0 * Math.PI / 180 Then
                            sideFace = CType(faceEdge.GetFace(0), PlanarFace)
                        Else
                            Continue For
                        End If
                        ' A side face counts as front or back by whether its XVector runs along or
                        ' against the beam direction. Among several, the larger area wins and the
                        ' index of the edge that found it is kept; a face matching neither is
                        ' ignored.
                        If sideFace.XVector.AngleTo(direction) < 1 * Math.PI / 180 Then
                            If frontFace Is Nothing Then
                                frontFace = sideFace
                                frontIndex = i
                            Else
                                If sideFace.Area > frontFace.Area Then
                                    frontFace = sideFace
                                    frontIndex = i
                                End If
                            End If
                        End If
                        If sideFace.XVector.AngleTo(direction.Negate) < 1 * Math.PI / 180 Then
                            If backFace Is Nothing Then
                                backFace = sideFace
                                backIndex = i
                            Else
                                If sideFace.Area > backFace.Area Then
                                    backFace = sideFace
                                    backIndex = i
                                End If
                            End If
                        End If
                    End If
                Next
                If frontFace IsNot Nothing Then ref.Append(frontFace.Reference)
                If backFace IsNot Nothing Then ref.Append(backFace.Reference)

                ' Without both a front and a back face there is no width to dimension, so nothing
                ' is drawn.
                If ref.Size < 2 Then Return
                ' Inner cover is drawn from the front face's edge and outer cover from the back
                ' face's edge; a thickness of 0 draws nothing on that side.
                If inLen > 0 Then
                    DrawMaskantLine(pFace, direction, frontIndex, inLen, ts, ref)
                End If
                If outLen > 0 Then
                    DrawMaskantLine(pFace, direction, backIndex, outLen, ts, ref)
                End If
            Else
                Dim listIndex As New List(Of Integer)
                For i = 0 To pFace.EdgeLoops(0).Size - 1
                    Dim faceEdge As Edge = pFace.EdgeLoops(0)(i)
                    If faceEdge.AsCurve.IsCyclic Then Continue For
                    If (CType(faceEdge.AsCurve, Line).Direction.AngleTo(direction) < 1 * Math.PI / 180) OrElse (CType(faceEdge.AsCurve, Line).Direction.AngleTo(direction.Negate) < 1 * Math.PI / 180) Then
                        listIndex.Add(i)
                    End If
                Next
                '变换矩阵
                Dim trans As Transform = Transform.Identity
                ' The local frame has Y along the beam, Z up and X across it. Edges are ordered by
                ' the local Y of their midpoints, and the first and last become the two
                ' boundaries.
                trans.BasisY = CType(locCurve, Line).Direction
                trans.BasisZ = XYZ.BasisZ
                trans.BasisX = CType(locCurve, Line).Direction.CrossProduct(XYZ.BasisZ)
                '按照顺序排序
                listIndex = listIndex.OrderBy(Function(idx)
                                                  Dim loopEdge As Edge = pFace.EdgeLoops(0)(idx)
                                                  Return (trans.Inverse.OfPoint(loopEdge.Evaluate(0.5))).Y
                                              End Function).ToList
                ' First and Last need at least one parallel edge; with exactly one, the same index
                ' is used and referenced twice.
                listIndex = {listIndex.First, listIndex.Last}.ToList
                For Each index In listIndex
                    ref.Append(pFace.EdgeLoops(0)(index).Reference)
                Next
                ' Each of the two boundary edges gets a cover line of the 'other' thickness, both
                ' appended through the shared ref array.
                If elseLen > 0 Then
                    '引一次注不留空格
                    For Each index In listIndex
                        DrawMaskantLine(pFace, direction, index, elseLen, ts, ref)
                    Next
                End If
            End If
            ' The dimension line is unbound, passes through the middle of the location curve, and
            ' runs across the beam in plan (direction × Z).
            If ref.Size > 2 Then
                '画标注线直接绘制
                Dim lineTag As Line = Line.CreateUnbound(locCurve.Evaluate(0.5, True), direction.CrossProduct(XYZ.BasisZ))
                Dim section As Dimension = Nothing
                Try
                    ' The caller's Transaction is started for this one dimension. On any exception
                    ' it is rolled back and the message with the stack trace is shown.
                    ts.Start("绘制尺寸标注")
                    section = doc.Create.NewDimension(uidoc.ActiveView, lineTag, ref)
                    ' A dimension with no bounding box in the active view is handed to
                    ' ToRightDimension with its references and its line.
                    If section.BoundingBox(uidoc.ActiveView) Is Nothing Then
                        ToRightDimension(doc, uidoc, section.References, lineTag, section)
                    End If
                    ' Setting the leader parameter to 0 turns the dimension's leader off.
                    section.GetParameters("引线")(0).Set(0)
                    '添加统一标注属性
                    RevitDBOClass.AddProperty(section, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                    ' DeleDimsion gets listDimen1 and the plan-linear description inside the same
                    ' transaction, so it commits together with the new dimension.
                    DeleDimsion(doc, listDimen1, "平面线性")
                    ts.Commit()
                    ' Description, function name and owning element id are written after the
                    ' commit. The description equals the key given to DeleDimsion, which ties each
                    ' new dimension to the key used for earlier ones.
                    RevitDBOClass.SetEntityValue(section, "描述", "平面线性", doc)
                    RevitDBOClass.SetEntityValue(section, "所属功能", "保护层标注", doc)
                    RevitDBOClass.SetEntityValue(section, "所属id", Str(ele.Id.IntegerValue), doc)
                Catch ex As System.Exception
                    ts.RollBack()
                    MsgBox(ex.Message + ex.StackTrace)
                End Try
            End If
        Else
            '按边打标注
            If TypeOf ele.Location Is LocationCurve AndAlso TryCast(ele.Location, LocationCurve).Curve.IsCyclic Then
                ' A cyclic location curve is handled by neither branch and stops here.
                Return
            End If
            '分组
            Dim edgeGroups As Dictionary(Of Integer, List(Of Line)) = New Dictionary(Of Integer, List(Of Line))
            ' Consecutive outline edges within 1° of parallel to the first line of the latest
            ' group join that group; otherwise a new group starts, keyed by the loop index. A
            ' rectangle gives four groups, and edges split along one side share a group.
            For i = 0 To pFace.EdgeLoops(0).Size - 1
                Dim faceEdge As Edge = pFace.EdgeLoops(0)(i)
                If faceEdge.AsCurve.IsCyclic Then Continue For
                If edgeGroups.Count > 0 AndAlso ((edgeGroups.Last.Value(0).Direction.AngleTo(CType(faceEdge.AsCurve, Line).Direction) < 1 * Math.PI / 180) OrElse (edgeGroups.Last.Value(0).Direction.AngleTo(CType(faceEdge.AsCurve, Line).Direction.Negate) < 1 * Math.PI / 180)) Then
                    edgeGroups.Last.Value.Add(CType(faceEdge.AsCurve, Line))
                Else
                    edgeGroups.Add(i, {CType(faceEdge.AsCurve, Line)}.ToList)
                End If
            Next
            ' The loop is closed: when the last group is parallel to the first, they are one side
            ' split at the loop start. The first group's lines are therefore appended to the last,
            ' and the first entry is removed.
            If edgeGroups.Count > 1 AndAlso (edgeGroups.Last.Value(0).Direction.AngleTo(edgeGroups.First.Value(0).Direction) < 1 * Math.PI / 180 OrElse edgeGroups.Last.Value(0).Direction.AngleTo(edgeGroups.First.Value(0).Direction.Negate) < 1 * Math.PI / 180) Then
                edgeGroups.Last.Value.AddRange(edgeGroups.First.Value)
                edgeGroups.Remove(edgeGroups.First.Key)
            End If
            Dim flag As Boolean = False
            ' flag marks four groups where 0/1 and 2/3 are perpendicular (|cos| < 0.008, roughly
            ' 89.5° or more); only then are the side checkboxes applied.
            If edgeGroups.Count = 4 AndAlso Math.Abs(edgeGroups.Values.ToList(0)(0).Direction.DotProduct(edgeGroups.Values.ToList(1)(0).Direction)) < 0.008 AndAlso Math.Abs(edgeGroups.Values.ToList(2)(0).Direction.DotProduct(edgeGroups.Values.ToList(3)(0).Direction)) < 0.008 Then
                flag = True
            End If
            For i = 0 To edgeGroups.Count - 1
                Dim edgeLine As Line = edgeGroups.Values.ToList(i)(0)
                ' p2 is the start and p1 the end of the group's first line, so v points from end
                ' to start, and v2 = v × Z is perpendicular to the side in plan.
                Dim p2 As XYZ = edgeLine.Evaluate(0, True)
                Dim p1 As XYZ = edgeLine.Evaluate(1, True)
                Dim v As XYZ = (p2 - p1).Normalize
                Dim midPoint As XYZ = edgeLine.Evaluate(0.5, True)
                Dim v2 As XYZ = v.CrossProduct(XYZ.BasisZ)
                ' A test point a quarter foot to the v2 side is projected onto pFace; landing on
                ' the face means that side is inside, so v2 is flipped to point outward.
                Dim midPointUp As XYZ = midPoint + v2 / 4
                Dim result As IntersectionResult = pFace.Project(midPointUp)
                '第二个面法线向左
                If result IsNot Nothing Then v2 = v2.Negate
                ' The dimension line sits 5 paper millimetres outward, scaled to model feet: at
                ' scale 100, 5 × 100 / 304.8 ≈ 1.64 ft.
                midPointUp = midPoint + v2 * 5 * intd / 304.8
                ' On a rectangular outline, a side whose outward normal is within 1° of +Y, −Y, +X
                ' or −X is drawn only when the top, bottom, right or left checkbox is checked.
                ' Sides facing other directions are not filtered.
                If flag Then
                    If v2.AngleTo(XYZ.BasisY) < 1.0 * Math.PI / 180 Then
                        If Not dataClass.TopCB.Checked Then
                            Continue For
                        End If
                    ElseIf v2.AngleTo(XYZ.BasisY.Negate) < 1.0 * Math.PI / 180 Then
                        If Not dataClass.ButtonCB.Checked Then
                            Continue For
                        End If
                    ElseIf v2.AngleTo(XYZ.BasisX) < 1.0 * Math.PI / 180 Then
                        If Not dataClass.RightCB.Checked Then
                            Continue For
                        End If
                    ElseIf v2.AngleTo(XYZ.BasisX.Negate) < 1.0 * Math.PI / 180 Then
                        If Not dataClass.LeftCB.Checked Then
                            Continue For
                        End If
                    End If
                End If
                '画标注线直接绘制
                Dim lineTag As Line = Line.CreateUnbound(midPointUp, v)
                ' Only the 'other' cover is dimensioned along edges; the unbound dimension line
                ' runs parallel to the side at the outward offset.
                If elseLen > 0 Then
                    '优化引出的方向问题
                    Dim p1p As XYZ = p2
                    ' By default the span runs over the group's first line, from its start (p1p)
                    ' to its end (p2p).
                    Dim p2p As XYZ = p1
                    Dim refarray As ReferenceArray
                    Dim iph As Integer
                    Dim section As DetailCurve
                    Dim section1 As DetailCurve
                    Dim dim1 As Dimension
                    ' For a split side, the pair of endpoints from the first and last lines that
                    ' lies farthest apart gives the full span. For example, segments 0–2 and 2–5
                    ' along one side yield the points at 0 and 5.
                    If edgeGroups.Values.ToList(i).Count > 1 Then
                        '如果面有两条边被识别为同一边，那么以识别的边中最长的作为尺寸线的连接边，求出该连接边的两个点得到标注的两个点
                        Dim listp1 As New List(Of XYZ)
                        listp1.Add(edgeGroups.Values.ToList(i).First.Evaluate(0.0, True))
                        listp1.Add(edgeGroups.Values.ToList(i).First.Evaluate(1.0, True))
                        Dim listp2 As New List(Of XYZ)
                        listp2.Add(edgeGroups.Values.ToList(i).Last.Evaluate(0.0, True))
                        listp2.Add(edgeGroups.Values.ToList(i).Last.Evaluate(1.0, True))
                        Dim dis As Double = Double.MinValue
                        For m = 0 To listp1.Count - 1
                            For n = 0 To listp2.Count - 1
                                Dim dis_temp As Double = listp1(m).DistanceTo(listp2(n))
                                If dis_temp > dis Then
                                    dis = dis_temp
                                    p1p = listp1(m)
                                    p2p = listp2(n)
                                End If
                            Next
                        Next
                    End If

                    refarray = New ReferenceArray
                    ' AddRefArray is called with listedge and the span endpoints in both orders to
                    ' build the end references.
                    AddRefArray(listedge, p1p, p2p, refarray)
                    AddRefArray(listedge, p2p, p1p, refarray)
                    '获取需要留空的连接边的索引
                    iph = 0
                    ' iph becomes the loop index of the edge that touches p1p within 0.001 and is
                    ' parallel to the side. If none matches, it stays 0.
                    For k = 0 To pFace.EdgeLoops(0).Size - 1
                        Dim faceEdge As Edge = pFace.EdgeLoops(0)(k)
                        If faceEdge.AsCurve.IsCyclic Then Continue For
                        If (IsSameXyz(p1p, faceEdge.Evaluate(0), 0.001) OrElse IsSameXyz(p1p, faceEdge.Evaluate(1), 0.001)) AndAlso ((CType(faceEdge.AsCurve, Line).Direction.AngleTo(v) < 1 * Math.PI / 180) OrElse (CType(faceEdge.AsCurve, Line).Direction.AngleTo(v.Negate) < 1 * Math.PI / 180)) Then
                            iph = k
                            Exit For
                        End If
                    Next
                    '从连接边的索引iph开始画标注线,并且将标注线的端点添加到标注线数组中最后使用refarray画尺寸线
                    section = DrawMaskantLine(pFace, v2, iph, elseLen, ts, refarray)
                    ' The second cover line starts at the edge after the one touching p2p,
                    ' wrapping to 0 past the loop end. If no edge matches, iph keeps the value
                    ' found for p1p.
                    For k = 0 To pFace.EdgeLoops(0).Size - 1
                        Dim faceEdge As Edge = pFace.EdgeLoops(0)(k)
                        If faceEdge.AsCurve.IsCyclic Then Continue For
                        If (IsSameXyz(p2p, faceEdge.Evaluate(0), 0.001) OrElse IsSameXyz(p2p, faceEdge.Evaluate(1), 0.001)) AndAlso ((CType(faceEdge.AsCurve, Line).Direction.AngleTo(v) < 1 * Math.PI / 180) OrElse (CType(faceEdge.AsCurve, Line).Direction.AngleTo(v.Negate) < 1 * Math.PI / 180)) Then
                            iph = k + 1
                            Exit For
                        End If
                    Next
                    If iph > pFace.EdgeLoops(0).Size - 1 Then
                        iph = 0
                    End If
                    section1 = DrawMaskantLine(pFace, v2, iph, elseLen, ts, refarray)
                    dim1 = Nothing
                    Try
                        ts.Start("绘制尺寸标注")
                        dim1 = doc.Create.NewDimension(uidoc.ActiveView, lineTag, refarray)
                        ' ToRightDimension also gets the span points and the outward direction. It
                        ' is called when the dimension has no bounding box, or when its first
                        ' segment exceeds twice the largest cover: with 25 mm covers, a first
                        ' segment over 50 mm triggers it.
                        If dim1.BoundingBox(uidoc.ActiveView) Is Nothing OrElse dim1.Segments(0).Value > listLen.Max * 2 Then
                            ToRightDimension(doc, uidoc, dim1.References, lineTag, p1p, p2p, v2, dim1)
                        End If
                        dim1.GetParameters("引线")(0).Set(0)
                        '添加统一标注属性
                        RevitDBOClass.AddProperty(dim1, RevitDBOClass.GetEntity("尺寸标记", doc, Nothing, ""))
                        ' Str(i) yields the group position with VB's leading sign space (" 0", "
                        ' 1"). The same text is stored as the description, so clearing and tagging
                        ' share one key per side.
                        DeleDimsion(doc, listDimen1, Str(i))
                        ts.Commit()
                        RevitDBOClass.SetEntityValue(dim1, "描述", Str(i), doc)
                        RevitDBOClass.SetEntityValue(dim1, "所属功能", "保护层标注", doc)
                        RevitDBOClass.SetEntityValue(dim1, "所属id", Str(ele.Id.IntegerValue), doc)
                    Catch ex As System.Exception
                        ts.RollBack()
                        MsgBox(ex.Message + ex.StackTrace)
                    End Try
                End If
            Next
        End If
    End Sub
#End Region

End Class
