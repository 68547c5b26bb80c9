' Converts Revit curve loops between 3D model space and a 2D local plane of CadLib graphics
' blocks, and adds helpers that measure faces and build scaled copies of solids. Going from 3D to
' 2D, each CurveArray is projected point by point through ConstructPointByXYZ into PolyLineBlock
' and ArcBlock objects. GraphicsBlockDataClass and CloseClassNew then merge those blocks into at
' most one UnionBlock per loop. Going back, Transform2DTo3DGraphy and Transform2DTo3DGraphy1 walk
' a UnionBlock's blocks in order, reverse any block that does not start where the previous one
' ended, and map its points with ConstructXYZByPoint. Both directions take the same frame
' arguments (originPt, vectorX, vectorY, xyzRef), which Transform3DTo2DGraphy2 obtains from
' GetRelativeCoordinate.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib

Partial Public Class CalcGeometry3D

    ''' <summary>
    ''' 将3D空间内的curvearrarr，转换成2D平面内图形
    ''' </summary>
    ''' <param name="curveArrArr">3D空间内的curvearrarr</param>
    ''' <param name="axisX_3D">2D平面内的X轴（映射在3D空间内）</param>
    ''' <param name="axisY_3D">2D平面内的Y轴（映射在3D空间内）</param>
    ''' <param name="originPt">建立世界坐标系的原点</param>
    ''' <param name="vectorX">X轴向量</param>
    ''' <param name="vectorY">Y轴向量</param>
    ''' <param name="xyzRef">建立局部坐标系X轴、Y轴所在的直角坐标轴平面名称:XY平面，XZ平面，YZ平面</param>
    ''' <remarks>输入的curve都是闭合的，确保每个curvearr都是处于一个直角坐标轴平面上</remarks>
    Public Shared Overloads Function Transform3DTo2DGraphy(ByVal curveArrArr As CurveArrArray, ByVal axisX_3D As Line, ByVal axisY_3D As Line, ByVal originPt As XYZ, ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As List(Of GraphicsBlock)
        ' Null or empty input returns Nothing rather than an empty list, so callers must test for
        ' Nothing as well as for zero blocks.
        If curveArrArr Is Nothing OrElse curveArrArr.Size = 0 Then Return Nothing


        Dim listCurveArr As New List(Of CurveArray) '将CurveArray转换到List中便于枚举
        For Each item As CurveArray In curveArrArr
            listCurveArr.Add(item)
        Next


        ' Gets one UnionBlock per input loop that closes, in input order; a loop that fails any
        ' later step adds nothing, so the result can be shorter than curveArrArr.
        Dim result As New List(Of GraphicsBlock)
        Dim curveArr As CurveArray
        For idx As Integer = 0 To listCurveArr.Count - 1
            curveArr = listCurveArr(idx)
            If curveArr Is Nothing Then Continue For

            Dim curve As Curve
            Dim begPt As XYZ = Nothing 'Revit空间的起点坐标
            Dim endPt As XYZ = Nothing 'Revit空间的终点坐标
            Dim begPtdbl As New PointDouble '2D投影空间起点坐标
            Dim endPtdbl As New PointDouble
            Dim arcCenterPtdbl As New PointDouble '圆弧中心点坐标
            ' These arrays start as Nothing for every loop, so blocks from one CurveArray never
            ' mix with those of another.
            Dim listPolyLineBlock As PolyLineBlock() = Nothing
            Dim listArcBlock As ArcBlock() = Nothing
            For idx2 As Integer = 0 To curveArr.Size - 1
                curve = curveArr(idx2)
                If curve Is Nothing Then Continue For
                ' Only Arc gets the centre, radius and angle treatment; every other curve type is
                ' reduced to a straight segment between its two end points.
                If TypeOf (curve) Is Arc Then '第二类 非封闭闭合Curve
                    Dim arc As Arc = curve
                    Dim arcCenter As XYZ = arc.Center
                    ' The radius is multiplied by 304.8 (Revit's internal feet to millimetres),
                    ' matching the division by 304.8 in ConstructXYZByPoint, so radius and 2D
                    ' coordinates share one scale.
                    Dim arcRadius As Double = arc.Radius * 304.8
                    arcCenterPtdbl = ConstructPointByXYZ(arcCenter, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    ' The cross product of the two in-plane axes is the local plane normal; its
                    ' sign is compared below with the arc's normal.
                    Dim axisZ_3D = vectorX.CrossProduct(vectorY) '3D直角坐标系Z轴方向
                    '考虑圆弧的Normal方向问题
                    If xyzRef = dimXyYz Then
                        If arc.Normal.Z * axisZ_3D.Z > 0 Then '局部坐标系内小大半圆中1与大半圆中弧线测试方向不一致
                            begPt = curve.GetEndPoint(0)
                            endPt = curve.GetEndPoint(1)
                        Else
                            begPt = curve.GetEndPoint(1)
                            endPt = curve.GetEndPoint(0)
                        End If
                    ElseIf xyzRef = dimYzXz Then
                        If arc.Normal.Y * axisZ_3D.Y > 0 Then '局部坐标系内小大半圆中1与大半圆中弧线测试方向不一致
                            begPt = curve.GetEndPoint(0)
                            endPt = curve.GetEndPoint(1)
                        Else
                            begPt = curve.GetEndPoint(1)
                            endPt = curve.GetEndPoint(0)
                        End If
                    ElseIf xyzRef = dimZxXy Then
                        If arc.Normal.X * axisZ_3D.X > 0 Then '局部坐标系内小大半圆中1与大半圆中弧线测试方向不一致
                            begPt = curve.GetEndPoint(0)
                            endPt = curve.GetEndPoint(1)
                        Else
                            begPt = curve.GetEndPoint(1)
                            endPt = curve.GetEndPoint(0)
                        End If
                    End If

                    begPtdbl = ConstructPointByXYZ(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPtdbl = ConstructPointByXYZ(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                    Dim sp As PointDouble = arcCenterPtdbl
                    ' Start and end angles are measured at the projected centre sp toward the
                    ' projected begin and end points, after the swap above. The arc block
                    ' therefore depends on that ordering being right.
                    Dim arcStartDegree As Double = ComponentMath.GetLineAngle(begPtdbl, sp)
                    Dim arcEndDegree As Double = ComponentMath.GetLineAngle(endPtdbl, sp)

                    ' Grows the array by exactly one slot per arc: a length of 2 is redimmed with
                    ' upper bound 2, giving length 3, and the new block goes to index 2.
                    If listArcBlock Is Nothing Then
                        ReDim listArcBlock(0)
                    Else
                        ReDim Preserve listArcBlock(listArcBlock.Length)
                    End If

                    listArcBlock(listArcBlock.Length - 1) = LayerObjectClass.ConstructGraphy1(sp, arcRadius, arcStartDegree, arcEndDegree)
                Else
                    begPt = curve.GetEndPoint(0)
                    endPt = curve.GetEndPoint(1)
                    begPtdbl = ConstructPointByXYZ(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPtdbl = ConstructPointByXYZ(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                    ' A projected point that ComponentMath.IsPtDblNothing flags is replaced by
                    ' (0.01, 0.01), so the segment can still be built instead of carrying an empty
                    ' point.
                    If ComponentMath.IsPtDblNothing(begPtdbl) Then
                        begPtdbl = New PointDouble(0.01, 0.01)
                    End If

                    If ComponentMath.IsPtDblNothing(endPtdbl) Then
                        endPtdbl = New PointDouble(0.01, 0.01)
                    End If

                    ' Same one-slot growth as the arc array, applied to straight segments.
                    If listPolyLineBlock Is Nothing Then
                        ReDim listPolyLineBlock(0)
                    Else
                        ReDim Preserve listPolyLineBlock(listPolyLineBlock.Length)
                    End If

                    listPolyLineBlock(listPolyLineBlock.Length - 1) = LayerObjectClass.ConstructGraphy(begPtdbl, endPtdbl)
                End If
            Next

            ' Any exception while merging this loop's blocks lands in the empty Catch, so only
            ' this loop is dropped and the outer For continues with the next one.
            Try
                Dim blockDataClass As New GraphicsBlockDataClass
                blockDataClass.DrawObj(listPolyLineBlock)
                blockDataClass.DrawObj(listArcBlock)
                Dim closeClassNew As New CloseClassNew

                Dim listCloseArea As Collection() = Nothing '闭合的情况下面积最大的返回
                Dim listNoCloseArea As Collection() = Nothing

                ' DelSameObj runs before SetData reads Tkeylist and BlockInfoDic, so the
                ' closed-area search works on the data as it stands after that step.
                blockDataClass.DelSameObj()
                closeClassNew.SetData(blockDataClass.Tkeylist, blockDataClass.BlockInfoDic)
                closeClassNew.GetMaxCloseArea(listCloseArea, listNoCloseArea) '可能将多个闭合区域下的所有对象串上 并集所有对象

                ' If a loop yields no closed area, that loop is skipped and contributes nothing;
                ' blocks already gathered for earlier loops are kept.
                If listCloseArea Is Nothing Then
                    Continue For
                Else '并集
                    Dim ub As UnionBlock = Nothing
                    ' Only the first closed area found is united into a block; any further entries
                    ' in listCloseArea for this loop are ignored.
                    closeClassNew.UnionPsToUnion(listCloseArea(0), ub)

                    ' Unions with a computed area below 10, in the 2D coordinate units, are
                    ' dropped like loops that did not close.
                    If ub Is Nothing OrElse ub.CalcArea < 10 Then
                        Continue For
                    End If

                    result.Add(ub)
                End If
            Catch ex As Exception

            End Try
        Next

        Return result
    End Function

    ''' <summary>
    ''' 将3D空间内的curvearrarr，转换成2D平面内图形
    ''' </summary>
    ''' <param name="curveArrArr">3D空间内的curvearrarr（封闭Curve）</param>
    ''' <remarks>原数据可能会有非封闭的情况</remarks>
    Public Shared Function Transform3DTo2DGraphy2(ByVal curveArrArr As CurveArrArray) As List(Of GraphicsBlock)
        If curveArrArr Is Nothing OrElse curveArrArr.Size = 0 Then Return Nothing


        Dim axisX_3D As Line = Nothing
        Dim axisY_3D As Line = Nothing
        Dim originPt As XYZ = Nothing
        Dim vectorX As XYZ = Nothing
        Dim vectorY As XYZ = Nothing
        ' dimZxXy is only the starting value; it is passed into GetRelativeCoordinate together
        ' with the other frame variables.
        Dim xyzRef As String = dimZxXy


        ' The local frame is derived from the first loop alone and then applied to every loop, so
        ' all loops are expected to lie in that same plane.
        GetRelativeCoordinate(curveArrArr(0), axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
        Return Transform3DTo2DGraphy(curveArrArr, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
    End Function

    ''' <summary>
    ''' 将2D平面内图形转换成3D空间内的curveloop
    ''' </summary>
    ''' <param name="graphyObj">局部坐标系内的组合图形（Union无界点图形连接，Graphy一个闭合区域内）</param>
    ''' <param name="axisX_3D">2D平面内的X轴（映射在3D空间内）</param>
    ''' <param name="axisY_3D">2D平面内的Y轴（映射在3D空间内）</param>
    ''' <param name="originPt">建立世界坐标系的原点</param>
    ''' <param name="vectorX">X轴向量</param>
    ''' <param name="vectorY">Y轴向量</param>
    ''' <param name="xyzRef">建立局部坐标系X轴、Y轴所在的俩直角坐标轴名称:XY,YZ,XZ轴平面</param>
    ''' <remarks>将2D空间内Graphy转换封闭闭合的curveloop，传入的graphyObj是非自交的闭合区域，也就是说是一个面</remarks>
    Public Shared Function Transform2DTo3DGraphy(ByVal graphyObj As UnionBlock, ByVal axisX_3D As Line, ByVal axisY_3D As Line, ByVal originPt As XYZ, ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As CurveLoop
        If graphyObj Is Nothing Then Return Nothing

        ' Relies on the block order in graphyObj.data following the outline. Each block is
        ' oriented from where the previous one ended, so CurveLoop.Append receives curves end to
        ' end.
        Dim curveLoop As New CurveLoop
        Dim lastPoint As PointDouble = Nothing '记录上一条线段
        Dim lastBegNothing As Boolean = True
        ' Block types other than PolyLineBlock and ArcBlock are skipped without changing
        ' lastPoint.
        For Each block As GraphicsBlock In graphyObj.data
            If TypeOf (block) Is PolyLineBlock Then '第一类 非圆弧性质的图形（没有圆弧，椭圆，有理样条曲线）
                Dim lineBlock As PolyLineBlock = block
                Dim begPt As PointDouble = lineBlock.ps(0)
                Dim endPt As PointDouble = lineBlock.ps(1)
                Dim begPt_3D As XYZ = Nothing 'Revit空间的起点坐标
                Dim endPt_3D As XYZ = Nothing 'Revit空间的终点坐标
                ' The first block is taken as stored and only sets lastPoint; every later block is
                ' oriented against it.
                If lastBegNothing Then
                    lastBegNothing = False
                    lastPoint = endPt
                    begPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                Else
                    ' Only the begin point is tested, with a tolerance of 1 on each axis. For
                    ' example, if lastPoint is (100, 0) and the block runs from (100.4, 0.3) to
                    ' (100, 50), it is kept. Any block whose begin point is not that close is
                    ' reversed, whether or not its end point matches.
                    If Math.Abs(lastPoint.X - begPt.X) < 1 AndAlso Math.Abs(lastPoint.Y - begPt.Y) < 1 Then
                        begPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        endPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        lastPoint = endPt
                    Else
                        begPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        endPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        lastPoint = begPt
                    End If
                End If

                ' Only ps(0) and ps(1) are used, so a PolyLineBlock is treated as a single
                ' straight segment.
                Dim line_3D As Line = Line.CreateBound(begPt_3D, endPt_3D)
                curveLoop.Append(line_3D)
            ElseIf TypeOf (block) Is ArcBlock Then '第二类 圆弧类的图形
                Dim arcblk As ArcBlock = block
                Dim begPt As New PointDouble
                Dim endPt As New PointDouble
                arcblk.GetBegEndPoint(begPt, endPt)
                ' The mid point is not swapped when the end points are reversed. Arc.Create(end0,
                ' end1, pointOnArc) uses it to pick the side of the chord, so the reversed arc
                ' keeps its shape.
                Dim middlePt As PointDouble = ComponentMath.GetLineArcMiddlePoint(arcblk)
                Dim begPt_3D As XYZ = Nothing 'Revit空间的起点坐标
                Dim endPt_3D As XYZ = Nothing 'Revit空间的终点坐标
                Dim middlePt_3D As XYZ = Nothing 'Revit空间的中点坐标
                If lastBegNothing Then
                    lastBegNothing = False
                    lastPoint = endPt
                    begPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    middlePt_3D = ConstructXYZByPoint(middlePt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                Else
                    If Math.Abs(lastPoint.X - begPt.X) < 1 AndAlso Math.Abs(lastPoint.Y - begPt.Y) < 1 Then
                        begPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        middlePt_3D = ConstructXYZByPoint(middlePt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        endPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        lastPoint = endPt
                    Else
                        begPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        middlePt_3D = ConstructXYZByPoint(middlePt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        endPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        lastPoint = begPt
                    End If
                End If

                Dim arc_3D As Arc = Arc.Create(begPt_3D, endPt_3D, middlePt_3D)
                curveLoop.Append(arc_3D)
            End If
        Next

        Return curveLoop
    End Function


    ''' <summary>
    ''' 将2D平面内图形转换成3D空间内的curvearray
    ''' </summary>
    ''' <param name="graphyObj">局部坐标系内的组合图形（Union无界点图形连接，Graphy一个闭合区域内）</param>
    ''' <param name="axisX_3D">2D平面内的X轴（映射在3D空间内）</param>
    ''' <param name="axisY_3D">2D平面内的Y轴（映射在3D空间内）</param>
    ''' <param name="originPt">建立世界坐标系的原点</param>
    ''' <param name="vectorX">X轴向量</param>
    ''' <param name="vectorY">Y轴向量</param>
    ''' <param name="xyzRef">建立局部坐标系X轴、Y轴所在的俩直角坐标轴名称:XY,YZ,XZ轴平面</param>
    ''' <remarks>将2D空间内Graphy转换封闭闭合的curveArray，传入的graphyObj是非自交的闭合区域，也就是说是一个面</remarks>
    Public Shared Function Transform2DTo3DGraphy1(ByVal graphyObj As UnionBlock, ByVal axisX_3D As Line, ByVal axisY_3D As Line, ByVal originPt As XYZ, ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String, ByRef lowCurveIndex As Integer) As CurveArray
        ' Same chaining and orientation rules as Transform2DTo3DGraphy, but the curves go into a
        ' CurveArray, and the index of the lowest horizontal line is reported through
        ' lowCurveIndex.
        If graphyObj Is Nothing Then Return Nothing

        Dim curveArray As New CurveArray
        Dim lastPoint As PointDouble = Nothing '记录上一条线段
        Dim lastBegNothing As Boolean = True '记录是否第一个Curve
        Dim curveIndex As Integer = 0 '记录曲线的索引
        ' Starts at Integer.MaxValue so that the first horizontal line found always becomes the
        ' lowest.
        Dim lowCurveDeltaZ As Double = 2147483647
        For Each block As GraphicsBlock In graphyObj.data
            If TypeOf (block) Is PolyLineBlock Then '第一类 非圆弧性质的图形
                Dim lineBlock As PolyLineBlock = block
                Dim begPt As PointDouble = lineBlock.ps(0)
                Dim endPt As PointDouble = lineBlock.ps(1)
                Dim begPt_3D As XYZ = Nothing 'Revit空间的起点坐标
                Dim endPt_3D As XYZ = Nothing 'Revit空间的终点坐标
                If lastBegNothing Then
                    lastBegNothing = False
                    lastPoint = endPt
                    begPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                Else
                    If Math.Abs(lastPoint.X - begPt.X) < 1 AndAlso Math.Abs(lastPoint.Y - begPt.Y) < 1 Then
                        begPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        endPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        lastPoint = endPt
                    Else
                        begPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        endPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        lastPoint = begPt
                    End If
                End If

                Dim line_3D As Line = Line.CreateBound(begPt_3D, endPt_3D)
                ' Direction.Z is compared exactly with 0, and the comparison is strict, so among
                ' equally low lines the first one wins. Example: horizontal lines at index 0 (Z
                ' 10) and index 2 (Z 0) give lowCurveIndex 2. Arcs are never chosen, and if no
                ' line qualifies, lowCurveIndex keeps the value the caller passed in.
                If line_3D.Direction.Z = 0 AndAlso begPt_3D.Z < lowCurveDeltaZ Then
                    lowCurveDeltaZ = begPt_3D.Z
                    lowCurveIndex = curveIndex
                End If
                ' curveIndex advances for every curve appended to curveArray, lines and arcs
                ' alike, so the index matches the array position.
                curveIndex += 1
                curveArray.Append(line_3D)
            ElseIf TypeOf (block) Is ArcBlock Then '第二类 圆弧类的图形
                Dim arcblk As ArcBlock = block
                Dim begPt As New PointDouble
                Dim endPt As New PointDouble
                arcblk.GetBegEndPoint(begPt, endPt)
                Dim middlePt As PointDouble = ComponentMath.GetLineArcMiddlePoint(arcblk)
                Dim begPt_3D As XYZ = Nothing 'Revit空间的起点坐标
                Dim endPt_3D As XYZ = Nothing 'Revit空间的终点坐标
                Dim middlePt_3D As XYZ = Nothing 'Revit空间的中点坐标
                If lastBegNothing Then
                    lastBegNothing = False
                    lastPoint = endPt
                    begPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    middlePt_3D = ConstructXYZByPoint(middlePt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                Else
                    If Math.Abs(lastPoint.X - begPt.X) < 1 AndAlso Math.Abs(lastPoint.Y - begPt.Y) < 1 Then
                        begPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        middlePt_3D = ConstructXYZByPoint(middlePt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        endPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        lastPoint = endPt
                    Else
                        begPt_3D = ConstructXYZByPoint(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        middlePt_3D = ConstructXYZByPoint(middlePt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        endPt_3D = ConstructXYZByPoint(begPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                        lastPoint = begPt
                    End If
                End If

                Dim arc_3D As Arc = Arc.Create(begPt_3D, endPt_3D, middlePt_3D)
                ' Arcs advance the index without being candidates, so later line indices still
                ' match their positions in curveArray.
                curveIndex += 1
                curveArray.Append(arc_3D)
            End If
        Next


        Return curveArray
    End Function


    ''' <summary>
    ''' 将2D平面内图形，根据三个坐标轴要求转换成3D空间点
    ''' </summary>
    ''' <param name="sourcePt">2D平面内Graphy的起点坐标</param>
    ''' <param name="axisX_3D">X轴3D坐标点及方向</param>
    ''' <param name="axisY_3D">Y轴3D坐标点及方向</param>
    ''' <param name="originPt">3D坐标系原点</param>
    Public Shared Function ConstructXYZByPoint(ByVal sourcePt As CadLib.PointDouble, ByVal axisX_3D As Line, ByVal axisY_3D As Line, ByVal originPt As XYZ, ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As XYZ
        '坐标系改变方法2--指定向量   
        ConstructXYZByPoint = originPt + vectorX * sourcePt.X / 304.8 + vectorY * sourcePt.Y / 304.8
    End Function


    ''' <summary>
    ''' 获取面内所有边界线的最大最小z值，平面内变化的曲线都考虑
    ''' </summary>
    Public Shared Sub GetFaceMaxMinElevation(ByVal f As Face, ByRef maxZ As Double, ByRef minZ As Double)
        ' With no face, or a face whose edges give no curves, maxZ and minZ keep the values the
        ' caller passed in.
        If f Is Nothing Then Exit Sub

        Dim curveArr As CurveArray = GetFaceEdgesToCurveArray(f)
        If curveArr Is Nothing OrElse curveArr.Size <= 0 Then Exit Sub

        ' Both extremes are seeded from the first curve's start point, so the caller's values are
        ' overwritten rather than merged.
        maxZ = curveArr(0).GetEndPoint(0).Z
        minZ = curveArr(0).GetEndPoint(0).Z
        ' Only end points are examined, so an arc that rises or dips between its ends does not
        ' widen the range.
        For Each curve As Curve In curveArr
            maxZ = Math.Max(maxZ, curve.GetEndPoint(0).Z)
            maxZ = Math.Max(maxZ, curve.GetEndPoint(1).Z)
            minZ = Math.Min(minZ, curve.GetEndPoint(0).Z)
            minZ = Math.Min(minZ, curve.GetEndPoint(1).Z)
        Next
    End Sub

    ''' <summary>
    ''' 获取面的BoundingBoxXYZ
    ''' </summary>
    Public Shared Function GetFaceBoundingBoxXYZ(ByVal f As Face) As BoundingBoxXYZ


        ' The UV box is in the face's parameter space; a Nothing box returns Nothing before any
        ' evaluation.
        Dim bbUV As BoundingBoxUV = f.GetBoundingBox '立面上基本为矩形(顺序）
        If bbUV Is Nothing Then Return Nothing


        Dim bb As New BoundingBoxXYZ
        ' Min and Max are the face points at the UV corners, so bb.Min is not guaranteed to be the
        ' smallest in every world coordinate.
        bb.Min = f.Evaluate(bbUV.Min)
        bb.Max = f.Evaluate(bbUV.Max)

        Return bb
    End Function

    '生成扩大之后的Solid
    Public Shared Function ExtendSolid(ByVal elem As Element, ByVal scale As Double) As Solid
        ' The transform comes from the element's bounding box in its owner view, looked up through
        ' the shared m_doc.
        Dim transf As Transform = elem.get_BoundingBox(m_doc.GetElement(elem.OwnerViewId)).Transform
        Dim s As Solid = GetSolid(elem, ViewDetailLevel.Medium)
        ' ScaleBasis scales the basis vectors but keeps the origin. With an identity transform, a
        ' point at (10, 0, 0) and scale 1.2 moves to (12, 0, 0), so the solid grows away from the
        ' transform origin, not its own centre.
        Dim t As Transform = transf.ScaleBasis(scale)

        Return (SolidUtils.CreateTransformed(s, t))
    End Function

    Public Shared Function ExtendSolid(ByVal s As Solid, ByVal scale As Double) As Solid

        ' Same scaling as the element overload, but the transform is taken from the solid's own
        ' bounding box.
        Dim t As Transform = s.GetBoundingBox.Transform.ScaleBasis(scale)

        Return (SolidUtils.CreateTransformed(s, t))
    End Function

    Public Shared Function ExtendSolidWithOrigin(ByVal doc As Document, ByVal elem As Element, ByVal scale As Double) As Solid
        Dim s As Solid = GetSolid(elem, ViewDetailLevel.Medium)
        Dim ts As Transform = s.GetBoundingBox.Transform

        ' ScaleBasisAndOrigin scales the origin as well, so the mapped result as a whole is scaled
        ' about the world origin.
        Dim t As Transform = ts.ScaleBasisAndOrigin(scale)

        Return (SolidUtils.CreateTransformed(s, t))
    End Function

    '延长solid，长度为extendLen，即新solid长度为solid原长度+extendLen
    Public Shared Function ExtendSolidAndOrigin(ByVal doc As Document, ByVal extendLen As Double, ByVal elem As Element) As Solid
        Dim solid As Solid = GetSolid(elem, ViewDetailLevel.Medium)

        ' The reference length is the first edge of the first face, whatever its direction.
        Dim length As Double = GetFaceEdgesToCurveArray(solid.Faces.Item(0)).Item(0).Length
        ' Example: an edge length of 10 and extendLen of 2 give a scale of 1.2. The scaling is
        ' uniform, so every dimension of the solid grows by 20 percent, not only its length.
        Dim scale As Double = (length + extendLen) / length

        Dim transf As Transform = solid.GetBoundingBox.Transform
        Dim t As Transform = transf.ScaleBasisAndOrigin(scale)

        Return (SolidUtils.CreateTransformed(solid, t))
    End Function

    Public Shared Function ExtendSolidAndOrigin(ByVal doc As Document, ByVal extendLen As Double, ByVal solid As Solid) As Solid
        ' Stays 1 if face 0 has no edge whose end points differ in Z by less than PRECISION; the
        ' scale then becomes 1 + extendLen.
        Dim length As Double = 1
        Dim curveArr As CurveArray = GetFaceEdgesToCurveArray(solid.Faces.Item(0))
        For Each edgeCurve As Curve In curveArr
            ' Picks the first edge of face 0 that is level within PRECISION as the length the
            ' extension is measured against.
            If Math.Abs(edgeCurve.GetEndPoint(0).Z - edgeCurve.GetEndPoint(1).Z) < PRECISION Then
                length = edgeCurve.Length
                Exit For
            End If
        Next

        Dim scale As Double = (length + extendLen) / length

        Dim transf As Transform = solid.GetBoundingBox.Transform
        Dim t As Transform = transf.ScaleBasisAndOrigin(scale)

        Return (SolidUtils.CreateTransformed(solid, t))
    End Function

    ''' <summary>
    ''' Computes the same result as ExtendSolidAndOrigin for a solid, including the fallback length
    ''' of 1 and scaling that includes the origin.
    ''' </summary>
    Public Shared Function ExtendSolid(ByVal doc As Document, ByVal extendLen As Double, ByVal solid As Solid) As Solid
        Dim length As Double = 1
        Dim curveArr As CurveArray = GetFaceEdgesToCurveArray(solid.Faces.Item(0))
        For Each edgeCurve As Curve In curveArr
            If Math.Abs(edgeCurve.GetEndPoint(0).Z - edgeCurve.GetEndPoint(1).Z) < PRECISION Then
                length = edgeCurve.Length
                Exit For
            End If
        Next
        Dim scale As Double = (length + extendLen) / length

        Dim transf As Transform = solid.GetBoundingBox.Transform
        Dim t As Transform = transf.ScaleBasisAndOrigin(scale)

        Return (SolidUtils.CreateTransformed(solid, t))
    End Function
End Class
