' Draws rebar-cover annotations for one element in the active view. It reads up to five cover
' lengths from the element, draws cover lines through DrawMaskantLine against the outer edge loop
' of pFace, and places linear dimensions that reference those edges plus whatever the cover calls
' add to the ReferenceArray. When the element's location line lies across the view, one dimension
' spans the highest and lowest edges parallel to it. Otherwise the face outline is split into runs
' of parallel edges, and each run may get its own dimension. Every dimension is built inside the
' shared transaction ts, earlier ones are handed to DeleDimsion, and the new one is tagged with
' entity values after the commit.
Imports System.IO
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Mechanical
Imports RevitLib.RevitDBOClass
Imports RevitLib.RevitUIOClass
Imports RevitTranCxSolid.RevitSolidClass
Imports System.Windows.Forms
Imports NetExtension.TypeExtension
Imports GraphicsMath.GraphicsMathClass
Imports RevitGeometry.RevitGeometryClass
Imports ProjectXmlAndImge.ProjectXmlAndImgeClass
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports SqlDB.SqlDBClass
Imports RebarEngine.RebarEngineClass
Imports RevitConcreteByCXSolid
Imports RevitExtension
Imports RevitExtension.ExtensionClass
Imports Autodesk.Revit.UI.Selection
Imports RevitCXConversionLib.RevitSolidConversionClass
Imports Microsoft.VisualBasic.ApplicationServices
Imports Func
Imports DevExpress.XtraEditors
Imports System.Xml.Serialization
Imports CadLib.CadClass
Imports CxSolidClass.CxSolidClass
Imports SqlDbOperating
Imports BaseControlLib
Imports RebarFunc.RebarFuncClass
Partial Public Class DrawDimensionsProlife
    Implements IExternalEventHandler

#Region "绘制保护层标注"
   ''' <summary>
   ''' Uses doc, uidoc and dataClass from the class. pFace supplies every edge through EdgeLoops(0).
   ''' ts is started and ended here once per dimension, and listDimen1 goes to DeleDimsion.
   ''' </summary>
   Public Sub DrawMaskantTagInSectionview(ele As Element, pFace As PlanarFace, listedge As List(Of Edge), listface As List(Of PlanarFace), listDimen1 As List(Of Element), ptransfrom As Autodesk.Revit.DB.Transform, ts As Transaction)
        '要确保墙面垂直并且与左视图或平面平行
        Dim finalScale = uidoc.ActiveView.GetParameters("视图比例")(0).AsInteger
        ' A value of -1 from 视图比例 makes the scale fall back to the 比例值 1: parameter. finalScale
        ' later sets how far the dimension line sits from the edge.
        If finalScale = -1 Then
            finalScale = uidoc.ActiveView.GetParameters("比例值 1:")(0).AsInteger
        End If
        '获取klg
        Dim klg As Double = 0
        ' A cover is read only when the parameter exists and its display value is not empty. The
        ' parameter holds an element id, and the length is that element's 长度 parameter in Revit
        ' internal units. An unset cover stays 0 and is skipped by the <>0 and >0 tests below.
        If ele.GetParameters("钢筋保护层 - 底面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 底面")(0).AsValueString IsNot Nothing AndAlso Not ele.GetParameters("钢筋保护层 - 底面")(0).AsValueString = "" Then
            klg = doc.GetElement(ele.GetParameters("钢筋保护层 - 底面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        Dim kdg As Double = 0
        If ele.GetParameters("钢筋保护层 - 顶面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 顶面")(0).AsValueString IsNot Nothing AndAlso Not ele.GetParameters("钢筋保护层 - 顶面")(0).AsValueString = "" Then
            kdg = doc.GetElement(ele.GetParameters("钢筋保护层 - 顶面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        Dim kgg As Double = 0
        If ele.GetParameters("钢筋保护层 - 其他面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 其他面")(0).AsValueString IsNot Nothing AndAlso Not ele.GetParameters("钢筋保护层 - 其他面")(0).AsValueString = "" Then
            kgg = doc.GetElement(ele.GetParameters("钢筋保护层 - 其他面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        Dim ksg As Double = 0
        If ele.GetParameters("钢筋保护层 - 内部面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 内部面")(0).AsValueString IsNot Nothing AndAlso Not ele.GetParameters("钢筋保护层 - 内部面")(0).AsValueString = "" Then
            ksg = doc.GetElement(ele.GetParameters("钢筋保护层 - 内部面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        Dim kwg As Double = 0
        If ele.GetParameters("钢筋保护层 - 外部面").Count > 0 AndAlso ele.GetParameters("钢筋保护层 - 外部面")(0).AsValueString IsNot Nothing AndAlso Not ele.GetParameters("钢筋保护层 - 外部面")(0).AsValueString = "" Then
            kwg = doc.GetElement(ele.GetParameters("钢筋保护层 - 外部面")(0).AsElementId).GetParameters("长度")(0).AsDouble
        End If
        ' With no cover length at all there is nothing to draw.
        If klg = 0 AndAlso kdg = 0 AndAlso kgg = 0 AndAlso ksg = 0 AndAlso kwg = 0 Then Return
        '判定方向
        If TypeOf ele.Location Is LocationCurve AndAlso Not DirectCast(ele.Location, LocationCurve).Curve.IsCyclic _
            AndAlso Not (CType(DirectCast(ele.Location, LocationCurve).Curve, Line).Direction.AngleTo(XYZ.BasisZ) < 0.39269908169872414) _
            AndAlso Not (CType(DirectCast(ele.Location, LocationCurve).Curve, Line).Direction.AngleTo(XYZ.BasisZ.Negate) < 0.39269908169872414) _
            AndAlso Not (CType(DirectCast(ele.Location, LocationCurve).Curve, Line).Direction.AngleTo(uidoc.ActiveView.ViewDirection.Negate) < 0.39269908169872414) _
            AndAlso Not (CType(DirectCast(ele.Location, LocationCurve).Curve, Line).Direction.AngleTo(uidoc.ActiveView.ViewDirection) < 0.39269908169872414) Then
            ' This branch runs only for a non-cyclic location line at least 0.3927 rad (22.5
            ' degrees) away from up, down and both senses of the view direction.
            Dim cur As Curve = DirectCast(ele.Location, LocationCurve).Curve
            If cur.IsCyclic Then Return
            Dim direction As XYZ = CType(cur, Line).Direction
            Dim refArray As New ReferenceArray
            '获取两个端点
            If klg <> 0 OrElse kdg <> 0 Then
                '存储符合条件的数据的容器
                Dim dic As New Dictionary(Of Integer, Edge)
                ' Collects the outer-loop edges within 0.01745 rad (one degree) of the location
                ' line, in either sense, keyed by loop index. The key is later passed to
                ' DrawMaskantLine as the edge index.
                For i = 0 To pFace.EdgeLoops(0).Size - 1
                    Dim j = pFace.EdgeLoops(0)(i)
                    ' Arcs and circles are skipped before the cast to Line.
                    If j.AsCurve.IsCyclic Then Continue For
                    If CType(j.AsCurve, Line).Direction.AngleTo(direction) < 0.017453292519943295 OrElse CType(j.AsCurve, Line).Direction.AngleTo(direction.Negate) < 0.017453292519943295 Then
                        dic.Add(i, j)
                    End If
                Next
                ' Fewer than two parallel edges leaves no pair to dimension between.
                If dic.Count < 2 Then Return
                ' Sorted by the Z of each edge midpoint, highest first. For example, with parallel
                ' edges at Z 3.0, 0.5 and 1.2 ft, First is the 3.0 edge (top, cover kdg) and Last
                ' is the 0.5 edge (bottom, cover klg).
                Dim dicli = (From nn As KeyValuePair(Of Integer, Edge) In dic Order By nn.Value.Evaluate(0.5).Z Descending Select nn).ToList

                ' The two outermost edges become the first two references of the dimension.
                refArray.Append(dicli.First.Value.Reference)
                refArray.Append(dicli.Last.Value.Reference)

                If refArray.Size < 2 Then
                    Return
                End If

                ' The top edge gets the 顶面 cover and the bottom edge the 底面 cover. Each call
                ' receives refArray, so references it adds join the dimension.
                If kdg > 0 Then
                    DrawMaskantLine(pFace, direction, dicli.First.Key, kdg, ts, refArray)
                End If
                If klg > 0 Then
                    DrawMaskantLine(pFace, direction, dicli.Last.Key, klg, ts, refArray)
                End If

            Else
                '存储符合条件的数据的容器
                Dim dic As New Dictionary(Of Integer, Edge)
                ' With neither top nor bottom cover set, the same two edges are found again and
                ' both get the 其他面 cover kgg.
                For i = 0 To pFace.EdgeLoops(0).Size - 1
                    Dim j = pFace.EdgeLoops(0)(i)
                    If j.AsCurve.IsCyclic Then Continue For
                    If CType(j.AsCurve, Line).Direction.AngleTo(direction) < 0.017453292519943295 OrElse CType(j.AsCurve, Line).Direction.AngleTo(direction.Negate) < 0.017453292519943295 Then
                        dic.Add(i, j)
                    End If
                Next
                If dic.Count < 2 Then Return
                Dim dicli = (From nn As KeyValuePair(Of Integer, Edge) In dic Order By nn.Value.Evaluate(0.5).Z Descending Select nn).ToList

                refArray.Append(dicli.First.Value.Reference)
                refArray.Append(dicli.Last.Value.Reference)
                ' If kgg is 0 here, refArray keeps only the two edge references, so the Size > 2
                ' test below skips the dimension.
                If kgg > 0 Then
                    DrawMaskantLine(pFace, direction, dicli.First.Key, kgg, ts, refArray)
                    '再绘制第二边得遮罩
                    DrawMaskantLine(pFace, direction, dicli.Last.Key, kgg, ts, refArray)
                End If

            End If
            '生成尺寸线
            If refArray.Size > 2 Then
                Dim dimLine As Line
                ' The unbound dimension line passes through the midpoint of the location line. It
                ' runs along direction × ViewDirection, in the view plane at right angles to the
                ' element, so it measures the distance between the referenced parallel edges.
                dimLine = Line.CreateUnbound(CType(cur, Line).Evaluate(0.5, True), direction.CrossProduct(uidoc.ActiveView.ViewDirection))
                Dim newDimension As Dimension = Nothing
                Try
                    ' ts is reused, so it must be committed or rolled back before its next Start.
                    ts.Start("绘制尺寸标注")
                    newDimension = doc.Create.NewDimension(uidoc.ActiveView, dimLine, refArray)
                    ' A dimension with no bounding box in the view is handed to ToRightDimension
                    ' with its references and line.
                    If newDimension.BoundingBox(uidoc.ActiveView) Is Nothing Then
                        ToRightDimension(doc, uidoc, newDimension.References, dimLine, newDimension)
                    End If
                    ' Clearing 引线 and attaching the 尺寸标记 entity both happen before the commit, so
                    ' they belong to this transaction.
                    newDimension.GetParameters("引线")(0).Set(0)
                    AddProperty(newDimension, GetEntity("尺寸标记", doc, Nothing, ""))

                    ' The key 平面线性 passed to DeleDimsion is the same text written as 描述 below,
                    ' which ties dimensions of this mode together.
                    DeleDimsion(doc, listDimen1, "平面线性")
                    ts.Commit()

                    '文字记录xml数据
                    SetEntityValue(newDimension, "描述", "平面线性", doc)
                    SetEntityValue(newDimension, "所属功能", "保护层标注", doc)
                    SetEntityValue(newDimension, "所属id", Str(ele.Id.IntegerValue), doc)
                Catch ex As Exception
                    ' A failure in creation or tagging calls RollBack and shows the message with
                    ' its stack trace.
                    ts.RollBack()
                    MsgBox(ex.Message & ex.StackTrace)
                End Try
            End If

        Else
            '重新生成尺寸线时需要另一各方法
            If TypeOf ele.Location Is LocationCurve AndAlso DirectCast(ele.Location, LocationCurve).Curve.IsCyclic Then
                ' An arc or circle location ends the method; a location that is not a curve
                ' carries on.
                Return

            End If
            ' Groups the outer-loop edges into runs of consecutive parallel edges. Each edge joins
            ' the last run when it is within one degree of that run's first line; otherwise it
            ' starts a new run keyed by its loop index.
            Dim dic As New Dictionary(Of Integer, List(Of Line))
            '存储符合条件的数据的容器
            For i = 0 To pFace.EdgeLoops(0).Size - 1
                Dim j = pFace.EdgeLoops(0)(i)
                If j.AsCurve.IsCyclic Then Continue For
                '定义两位数组作为边线的端点 有一边相同则可以加入容器
                If dic.Count > 0 Then
                    If dic.Last.Value(0).Direction.AngleTo(CType(j.AsCurve, Line).Direction) < 0.017453292519943295 OrElse dic.Last.Value(0).Direction.AngleTo(CType(j.AsCurve, Line).Direction.Negate) < 0.017453292519943295 Then
                        dic.Last.Value.Add(CType(j.AsCurve, Line))
                    Else
                        dic.Add(i, {CType(j.AsCurve, Line)}.ToList)
                    End If
                Else
                    dic.Add(i, {CType(j.AsCurve, Line)}.ToList)
                End If
            Next
            ' The loop is closed, so the last run may continue the first one; if so they are
            ' merged into the last run. Example: edges 0..4 running H, V, H, V, H give runs 0 to
            ' 4. Runs 4 and 0 are both H, so run 4 becomes [e4, e0] and key 0 is removed, leaving
            ' four runs.
            If dic.Count > 1 AndAlso (dic.Last.Value(0).Direction.AngleTo(dic.First.Value(0).Direction) < 0.017453292519943295 OrElse dic.Last.Value(0).Direction.AngleTo(dic.First.Value(0).Direction.Negate) < 0.017453292519943295) Then
                dic.Last.Value.AddRange(dic.First.Value)
                dic.Remove(dic.First.Key)
            End If
            '接下来不一定是四个边 也可能是六个边 八个边
            Dim isR As Boolean = False
            ' isR holds only for exactly four runs whose first pair and second pair are nearly
            ' perpendicular (absolute dot product below 0.008). Only then do the side checkboxes filter
            ' which sides are dimensioned.
            If dic.Count = 4 AndAlso Math.Abs(dic.Values.ToList(0)(0).Direction.DotProduct(dic.Values.ToList(1)(0).Direction)) < 0.008 Then
                If Math.Abs(dic.Values.ToList(2)(0).Direction.DotProduct(dic.Values.ToList(3)(0).Direction)) < 0.008 Then
                    isR = True
                End If
            End If
            ' dicnew keeps only runs whose first line is within one degree of the view's
            ' RightDirection, that is horizontal in the view. It feeds the top and bottom search
            ' below.
            Dim dicnew As New Dictionary(Of Integer, List(Of Line))
            '------第二步做一个筛选  筛选水平边
            For i = 0 To dic.Count - 1
                Dim lin As Line = dic.Values.ToList(i)(0)
                Dim p1 As XYZ = lin.Evaluate(0, True)
                Dim p2 As XYZ = lin.Evaluate(1, True)
                Dim vec As XYZ = (p1 - p2).Normalize
                If vec.AngleTo(uidoc.ActiveView.RightDirection) < 0.017453292519943295 OrElse vec.AngleTo(uidoc.ActiveView.RightDirection.Negate) < 0.017453292519943295 Then
                    dicnew.Add(dic.Keys.ToList(i), dic.Values.ToList(i))
                End If
            Next
            Dim picMin1 As XYZ = Nothing
            Dim picMin2 As XYZ = Nothing
            ' With a top or bottom cover, picMin1 becomes the midpoint of the highest horizontal
            ' run and picMin2 that of the lowest. Example: midpoints at Z 4 and 0 give picMin1 at
            ' Z 4 and picMin2 at Z 0. With no horizontal runs both stay Nothing, and the end tests
            ' below never match.
            If kdg <> 0 OrElse klg <> 0 Then
                Dim num = Double.MinValue
                Dim num2 = Double.MaxValue
                For i = 0 To dicnew.Count - 1
                    Dim ncorner As XYZ = dicnew.Values.ToList(i)(0).Evaluate(0.5, True)
                    If ncorner.Z > num Then
                        num = ncorner.Z
                        picMin1 = ncorner
                    End If
                    If ncorner.Z < num2 Then
                        num2 = ncorner.Z
                        picMin2 = ncorner
                    End If
                Next

            ElseIf ksg <> 0 OrElse kwg <> 0 Then
                '以上情况没有满足 则判断水平放置
                Dim cur As Curve = DirectCast(ele.Location, LocationCurve).Curve
                ' For inner or outer covers, the element's location line gives the direction used
                ' to classify side faces.
                Dim direction As XYZ = CType(cur, Line).Direction
                Dim picMin1Face As PlanarFace = Nothing
                Dim picMin2Face As PlanarFace = Nothing
                '平面立面都有g  判断准则 面片的法方向与水平面方向的夹角
                For i = 0 To pFace.EdgeLoops(0).Size - 1
                    Dim j = pFace.EdgeLoops(0)(i)
                    If j.AsCurve.IsCyclic Then Continue For
                    ' Only vertical edges, within one degree of Z, are used. Of the edge's two
                    ' faces, the one whose normal at UV (0.5, 0.5) lies along the view direction
                    ' is treated as the viewed face, and the other face becomes PF.
                    If CType(j.AsCurve, Line).Direction.AngleTo(XYZ.BasisZ) < 0.017453292519943295 OrElse CType(j.AsCurve, Line).Direction.AngleTo(XYZ.BasisZ.Negate) < 0.017453292519943295 Then
                        Dim PF As PlanarFace = Nothing
                        ' 判定正确的平面
                        If j.GetFace(0).ComputeNormal(New UV(0.5, 0.5)).AngleTo(uidoc.ActiveView.ViewDirection) < 0.017453292519943295 OrElse j.GetFace(0).ComputeNormal(New UV(0.5, 0.5)).AngleTo(uidoc.ActiveView.ViewDirection.Negate) < 0.017453292519943295 Then

                            PF = DirectCast(j.GetFace(1), PlanarFace)
                        ElseIf j.GetFace(1).ComputeNormal(New UV(0.5, 0.5)).AngleTo(uidoc.ActiveView.ViewDirection) < 0.017453292519943295 OrElse j.GetFace(1).ComputeNormal(New UV(0.5, 0.5)).AngleTo(uidoc.ActiveView.ViewDirection.Negate) < 0.017453292519943295 Then
                            PF = DirectCast(j.GetFace(0), PlanarFace)
                        Else
                            ' Neither face lies parallel to the view plane, so this edge yields no
                            ' side face.
                            Continue For
                        End If
                        ' A side face whose XVector runs along direction marks the picMin1 side,
                        ' and one running against it marks the picMin2 side. When several faces
                        ' qualify, the largest face wins and the midpoint of its edge is stored.
                        If PF.XVector.AngleTo(direction) < 0.017453292519943295 Then
                            If picMin1Face Is Nothing Then
                                picMin1Face = PF
                                picMin1 = j.Evaluate(0.5)
                            Else
                                If PF.Area > picMin1Face.Area Then
                                    picMin1Face = PF
                                    picMin1 = j.Evaluate(0.5)
                                End If
                            End If
                        End If
                        If PF.XVector.AngleTo(direction.Negate) < 0.017453292519943295 Then
                            If picMin2Face Is Nothing Then
                                picMin2Face = PF
                                picMin2 = j.Evaluate(0.5)
                            Else
                                If PF.Area > picMin2Face.Area Then
                                    picMin2Face = PF
                                    picMin2 = j.Evaluate(0.5)
                                End If
                            End If
                        End If
                    End If
                Next

            End If


            '------第三步对边依次标注
            For i = 0 To dic.Count - 1
                ' Each run is measured by its first line; vec points from the end point back to
                ' the start point.
                Dim lin As Line = dic.Values.ToList(i)(0)
                Dim p1 As XYZ = lin.Evaluate(0, True)
                Dim p2 As XYZ = lin.Evaluate(1, True)
                Dim vec As XYZ = (p1 - p2).Normalize
                Dim pm As XYZ = lin.Evaluate(0.5, True)
                Dim vcross = vec.CrossProduct(uidoc.ActiveView.ViewDirection)
                Dim pim As XYZ = pm + vcross / 4
                ' vcross lies in the view plane at right angles to the run. A probe a quarter foot
                ' off the midpoint is projected onto pFace, and Project returns null when the
                ' point does not fall on the face. A result therefore means the probe is inside,
                ' so vcross is flipped to point outward.
                Dim intersectionResult = pFace.Project(pim)
                '拿到边线中点朝向面片外方向
                If intersectionResult IsNot Nothing Then
                    vcross = vcross.Negate
                End If
                '转化成看法时得相交点
                pim = pm + vcross * 5 * finalScale / 304.8
                ' pim was moved 5 × finalScale millimetres outside the edge, converted to feet by
                ' 304.8; at 1:100 that is 500 mm, about 1.64 ft. For a rectangular outline, the
                ' outward side picks a checkbox: up TopCB, down ButtonCB, right RightCB, left
                ' LeftCB. An unchecked box skips the run, and other directions are not filtered.
                If isR Then
                    If vcross.AngleTo(XYZ.BasisZ) < 0.017453292519943295 Then
                        If dataClass.TopCB.Checked = False Then Continue For
                    ElseIf vcross.AngleTo(XYZ.BasisZ.Negate) < 0.017453292519943295 Then
                        If dataClass.ButtonCB.Checked = False Then Continue For
                    ElseIf vcross.AngleTo(uidoc.ActiveView.RightDirection) < 0.017453292519943295 Then
                        If dataClass.RightCB.Checked = False Then Continue For
                    ElseIf vcross.AngleTo(uidoc.ActiveView.RightDirection.Negate) < 0.017453292519943295 Then
                        If dataClass.LeftCB.Checked = False Then Continue For
                    End If
                End If
                ' The dimension line is unbound through pim and parallel to the run.
                Dim dimLine As Line = Line.CreateUnbound(pim, vec)
                ' A run gets a dimension only when the 其他面 cover kgg is set. zv and fv start at
                ' kgg and may be replaced below for each end.
                If kgg > 0 Then
                    '绘制遮罩线 遍历边  
                    '四个方向  有可能是平面 可能是立面 可能是双向加腋
                    'RefArray的端点添加有顺序性   所以变量命名都是反向得
                    Dim zv As Double = kgg
                    Dim fv As Double = kgg
                    Dim p11 As XYZ = p1
                    Dim p22 As XYZ = p2
                    Dim refArray As New ReferenceArray
                    '一般双向加腋偶尔会出现 第一个边为零长度  如果出现此情况则重新决定标注所需要的pm
                    If dic.Values.ToList(i).Count > 1 Then
                        Dim ps1 As New List(Of XYZ)
                        ps1.Add(CType(dic.Values.ToList(i).First, Curve).Evaluate(0, True))
                        ps1.Add(CType(dic.Values.ToList(i).First, Curve).Evaluate(1, True))
                        Dim ps2 As New List(Of XYZ)
                        ps2.Add(CType(dic.Values.ToList(i).Last, Curve).Evaluate(0, True))
                        ps2.Add(CType(dic.Values.ToList(i).Last, Curve).Evaluate(1, True))
                        Dim laemtm = Double.MinValue
                        For ix = 0 To ps1.Count - 1
                            For iy = 0 To ps2.Count - 1
                                Dim val = ps1(ix).DistanceTo(ps2(iy))
                                If val > laemtm Then
                                    laemtm = val
                                    p11 = ps1(ix)
                                    p22 = ps2(iy)
                                End If
                            Next
                        Next
                    End If
                    ' AddRefArray is called once for each end, with p11 and p22 swapped.
                    AddRefArray(listedge, p11, p22, refArray)
                    AddRefArray(listedge, p22, p11, refArray)
                    ' numm becomes the loop index of the edge that touches p11 within 0.001 and is
                    ' parallel to the run. If none matches, it stays 0.
                    Dim numm As Integer = 0
                    For ni As Integer = 0 To pFace.EdgeLoops(0).Size - 1
                        Dim j As Edge = pFace.EdgeLoops(0)(ni)
                        If j.AsCurve.IsCyclic Then Continue For
                        If (IsSameXyz(p11, j.Evaluate(0), 0.001) OrElse IsSameXyz(p11, j.Evaluate(1), 0.001)) AndAlso (CType(j.AsCurve, Line).Direction.AngleTo(vec) < 0.017453292519943295 OrElse CType(j.AsCurve, Line).Direction.AngleTo(vec.Negate) < 0.017453292519943295) Then
                            numm = ni

                            Exit For
                        End If
                    Next

                    '双向加腋以均值来区分左右 或者上下
                    If (kdg <> 0 OrElse klg <> 0) AndAlso ((p11 - p22).Normalize.AngleTo(uidoc.ActiveView.RightDirection) < 0.017453292519943295 OrElse (p11 - p22).Normalize.AngleTo(uidoc.ActiveView.RightDirection.Negate) < 0.017453292519943295) Then

                    ElseIf (ksg <> 0 OrElse kwg <> 0) AndAlso ((p11 - p22).Normalize.AngleTo(uidoc.ActiveView.UpDirection) < 0.017453292519943295 OrElse (p11 - p22).Normalize.AngleTo(uidoc.ActiveView.UpDirection.Negate) < 0.017453292519943295) Then
                        ' A vertical run with inner or outer covers jumps to label 1 with fv still
                        ' kgg. A horizontal run with top or bottom covers falls through the empty
                        ' first branch with the same result.
                        GoTo 1
                    Else
                        ' Otherwise p11 is compared with the stored points. If p11 and picMin1 lie
                        ' on one horizontal line of the view, fv takes kdg, or ksg when kdg is 0.
                        ' If p11 lines up with picMin2 instead, fv takes klg or kwg. With no
                        ' match, fv stays kgg.
                        If picMin1 IsNot Nothing AndAlso ((p11 - picMin1).Normalize.AngleTo(uidoc.ActiveView.RightDirection) < 0.017453292519943295 OrElse (p11 - picMin1).Normalize.AngleTo(uidoc.ActiveView.RightDirection.Negate) < 0.017453292519943295) Then
                            If kdg <> 0 Then
                                fv = kdg
                            ElseIf ksg <> 0 Then
                                fv = ksg
                            End If
                        ElseIf picMin2 IsNot Nothing AndAlso ((p11 - picMin2).Normalize.AngleTo(uidoc.ActiveView.RightDirection) < 0.017453292519943295 OrElse (p11 - picMin2).Normalize.AngleTo(uidoc.ActiveView.RightDirection.Negate) < 0.017453292519943295) Then
                            If klg <> 0 Then
                                fv = klg
                            ElseIf kwg <> 0 Then
                                fv = kwg
                            End If
                        End If
                    End If

1:

                    ' First cover line, drawn at edge numm with the current zv and fv.
                    DrawMaskantLine(pFace, vec, numm, zv, fv, ts, refArray)

                    ' numm moves to the index after the edge touching p22. Past the last index it
                    ' wraps to 0, so with four edges a match at 3 gives 0. Without a match, numm
                    ' keeps the p11 result.
                    For ni As Integer = 0 To pFace.EdgeLoops(0).Size - 1
                        Dim j As Edge = pFace.EdgeLoops(0)(ni)
                        If j.AsCurve.IsCyclic Then Continue For
                        If (IsSameXyz(p22, j.Evaluate(0), 0.001) OrElse IsSameXyz(p22, j.Evaluate(1), 0.001)) AndAlso (CType(j.AsCurve, Line).Direction.AngleTo(vec) < 0.017453292519943295 OrElse CType(j.AsCurve, Line).Direction.AngleTo(vec.Negate) < 0.017453292519943295) Then
                            numm = ni + 1
                            Exit For
                        End If
                    Next
                    If numm > pFace.EdgeLoops(0).Size - 1 Then
                        numm = 0
                    End If

                    '先==双向加腋以均值来区分左右 
                    '以上情况没有满足则 根据均值比大小
                    If (kdg <> 0 OrElse klg <> 0) AndAlso ((p11 - p22).Normalize.AngleTo(uidoc.ActiveView.RightDirection) < 0.017453292519943295 OrElse (p11 - p22).Normalize.AngleTo(uidoc.ActiveView.RightDirection.Negate) < 0.017453292519943295) Then

                    ElseIf (ksg <> 0 OrElse kwg <> 0) AndAlso ((p11 - p22).Normalize.AngleTo(uidoc.ActiveView.UpDirection) < 0.017453292519943295 OrElse (p11 - p22).Normalize.AngleTo(uidoc.ActiveView.UpDirection.Negate) < 0.017453292519943295) Then
                        ' The same choice is made for the p22 end, now setting zv while fv keeps
                        ' the value chosen for p11.
                        GoTo 2
                    Else
                        If picMin1 IsNot Nothing AndAlso ((p22 - picMin1).Normalize.AngleTo(uidoc.ActiveView.RightDirection) < 0.017453292519943295 OrElse (p22 - picMin1).Normalize.AngleTo(uidoc.ActiveView.RightDirection.Negate) < 0.017453292519943295) Then
                            If kdg <> 0 Then
                                zv = kdg
                            ElseIf ksg <> 0 Then
                                zv = ksg
                            End If
                        ElseIf picMin2 IsNot Nothing AndAlso ((p22 - picMin2).Normalize.AngleTo(uidoc.ActiveView.RightDirection) < 0.017453292519943295 OrElse (p22 - picMin2).Normalize.AngleTo(uidoc.ActiveView.RightDirection.Negate) < 0.017453292519943295) Then
                            If klg <> 0 Then
                                zv = klg
                            ElseIf kwg <> 0 Then
                                zv = kwg
                            End If
                        End If
                    End If
2:
                    ' Second cover line, at the edge after p22, using the updated zv and the fv
                    ' from the p11 step.
                    DrawMaskantLine(pFace, vec, numm, zv, fv, ts, refArray)

                    Dim newDimension As Dimension = Nothing
                    Try
                        ' Each run gets its own Start and Commit on the shared ts.
                        ts.Start("绘制尺寸标注")
                        newDimension = doc.Create.NewDimension(uidoc.ActiveView, dimLine, refArray)
                        If newDimension.BoundingBox(uidoc.ActiveView) Is Nothing Then
                            ' This ToRightDimension overload also receives the run's end points
                            ' and the outward direction.
                            ToRightDimension(doc, uidoc, newDimension.References, dimLine, p11, p22, vcross, newDimension)
                        End If
                        newDimension.GetParameters("引线")(0).Set(0)
                        AddProperty(newDimension, GetEntity("尺寸标记", doc, Nothing, ""))
                        ' Str(i), for example " 2" with a leading space, is both the DeleDimsion
                        ' key and the 描述 written below, so each run index has its own key.
                        DeleDimsion(doc, listDimen1, Str(i))

                        ts.Commit()

                        ' Tagged after the commit, as in the across-view branch.
                        SetEntityValue(newDimension, "描述", Str(i), doc)
                        SetEntityValue(newDimension, "所属功能", "保护层标注", doc)
                        SetEntityValue(newDimension, "所属id", Str(ele.Id.IntegerValue), doc)
                    Catch ex As Exception
                        ' A failure rolls back only this run; the loop goes on to the next run.
                        ts.RollBack()
                        MsgBox(ex.Message & ex.StackTrace)
                    End Try
                End If
            Next

        End If
    End Sub
#End Region


End Class
