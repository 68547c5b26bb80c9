' Builds a local planar frame on a set of Revit curves and projects curves into 2D drawing blocks
' expressed in that frame. GetRelativeCoordinate finds a plane normal from the first two
' non-parallel curve chords, takes the first usable curve as the X axis and rotates it 90° about
' that normal for the Y axis. It then labels the frame COORD_X, COORD_Y or COORD_Z from the
' direction of X×Y. Each Transform3DTo2DGraphy overload takes exactly those outputs (axes, origin,
' unit vectors, label), so the frame must be computed first. Points go through
' ConstructPointByXYZ, arcs become ArcBlocks with radii in millimetres and straight edges become
' PolyLineBlocks. The resulting blocks are then either wrapped as one area or reduced to a closed
' region through CloseClassNew.
Imports Autodesk.Revit.DB

Imports CadLib
Imports ComponentLib
Imports GraphicsMathLib
Partial Public Class CalcGeometry3D

#Region "获取相对坐标系"

    '''<summary>获取相对坐标系</summary>
    Public Shared Overloads Function GetRelativeCoordinate(ByVal curveArr As CurveArray,
                                                 ByRef axisX_3D As Autodesk.Revit.DB.Line, ByRef axisY_3D As Autodesk.Revit.DB.Line, ByRef originPt As XYZ,
                                                 ByRef vectorX As XYZ, ByRef vectorY As XYZ, ByRef xyzRef As String)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' 说明： 获取相对坐标系（模型坐标系下）
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '参数说明：curveArr 曲线数组    axisX_3D 相对坐标系X轴   axisY_3D相对坐标系Y轴
        '          originPt 相对坐标原点 vectorX 相对坐标系X单位向量 vectorY 相对坐标系Y单位向量
        '          xyzRef xyz文字标识

        If curveArr Is Nothing OrElse curveArr.Size = 0 Then
            ' Null or empty input returns False before any ByRef output is assigned, so the axes,
            ' vectors and label are only meaningful after a True result.
            Return False '返回空值
        End If

        '第一步：寻找主轴线
        '设置一个方向向量 重力方向
        Dim normal As XYZ = XYZ.BasisZ
        '找判断一个 主方向线轴 从Y轴正方向开始
        'step1:先处理加密点
        If curveArr.Size >= 2 Then
            ' Every curve is reduced to the straight chord between its two endpoints, so an arc
            ' adds only its chord direction to the normal search, and each curve needs distinct
            ' endpoints for Line.CreateBound.
            Dim curveFirst As Curve = curveArr.Item(0)
            Dim ptStart As XYZ = curveFirst.GetEndPoint(0)
            Dim ptEnd As XYZ = curveFirst.GetEndPoint(1)
            Dim lineFirst As Line = Line.CreateBound(ptStart, ptEnd)
            ' Each later chord is compared with the first chord. The first one that is neither
            ' parallel (angle ≈ 0) nor antiparallel (angle ≈ π) within PRECISION sets the normal
            ' to their cross product. With a single curve, or when every chord is parallel, the
            ' normal stays BasisZ. Example: chords (1,0,0) and (0,1,0) give normal (0,0,1).
            For i = 1 To curveArr.Size - 1
                Dim curveItem As Curve = curveArr.Item(i)
                Dim startPt As XYZ = curveItem.GetEndPoint(0)
                Dim endPt As XYZ = curveItem.GetEndPoint(1)
                Dim lineNext As Line = Line.CreateBound(startPt, endPt)
                If Math.Abs(lineFirst.Direction.AngleTo(lineNext.Direction) - Math.PI) < PRECISION OrElse
                   Math.Abs(lineFirst.Direction.AngleTo(lineNext.Direction)) < PRECISION Then
                    Continue For
                Else
                    ' The cross product is used as it is: its length is the sine of the angle
                    ' between the chords, and swapping the order of the two curves flips its sign,
                    ' which flips the side the Y axis is rotated to.
                    normal = lineFirst.Direction.CrossProduct(lineNext.Direction)
                    Exit For
                End If
            Next
        End If
        ''step2:寻找第一个合适的轴线
        Dim axis As Curve = Nothing
        ' Picks the first curve that is at least Precision2 long and whose start and end do not
        ' coincide within PRECISION on X, Y and Z. If no curve qualifies the method returns False
        ' with no outputs set.
        For Each cure As Curve In curveArr
            If cure.Length < GeometryMath.Precision2 Then
                Continue For '小于建模精度的线跳过
            End If
            '如果线不是不是X和Y 竖直 z轴平行的线
            If Math.Abs(cure.GetEndPoint(0).X - cure.GetEndPoint(1).X) < PRECISION AndAlso
               Math.Abs(cure.GetEndPoint(0).Y - cure.GetEndPoint(1).Y) < PRECISION AndAlso
               Math.Abs(cure.GetEndPoint(0).Z - cure.GetEndPoint(1).Z) < PRECISION Then
                Continue For ''竖直线跳过

            End If
            axis = cure

            Exit For
        Next
        If axis Is Nothing Then
            Return False
        End If

        '第二步: 求解相对坐标系
        'X轴方向
        Dim start As XYZ = axis.GetEndPoint(0)
        Dim [end] As XYZ = axis.GetEndPoint(1)
        ' The origin is the chosen curve's start point and vectorX runs from its start to its end,
        ' so for an arc it follows the chord, not the tangent.
        axisX_3D = Line.CreateBound(start, [end])
        vectorX = ([end] - start).Normalize
        '计算 axisY_3D
        Dim rot As Transform = Transform.CreateRotationAtPoint(normal, Math.PI / 2, start)
        axisY_3D = axisX_3D.CreateTransformed(rot)
        '计算原点处 Y轴正反方向
        Dim startY As XYZ = axisY_3D.GetEndPoint(0)
        Dim endY As XYZ = axisY_3D.GetEndPoint(1)
        ' vectorY is taken pointing away from the origin. When the rotated start lies on the
        ' origin within 0.0001 it runs start-to-end; otherwise the direction is reversed.
        If start.DistanceTo(startY) < 0.0001 Then
            vectorY = (endY - startY).Normalize
        Else
            vectorY = (startY - endY).Normalize
        End If


        '判断坐标系的坐标关系
        originPt = start

        'z_cross
        Dim z_cross As XYZ = vectorX.CrossProduct(vectorY)

        '三个判断
        If Math.Abs(z_cross.Z) < 0.00001 Then
            ' Reached when X×Y has no Z component beyond 0.00001. Here a zero Y component leaves a
            ' normal along X, labelled COORD_X (drawn in y-z); otherwise the label is COORD_Y
            ' (x-z). Any larger Z component, including on a tilted plane, gives COORD_Z (x-y).
            ' Example: X=(1,0,0), Y=(0,0,1) give X×Y=(0,-1,0), hence COORD_Y.
            If (Math.Abs(z_cross.Y) < 0.00001) Then
                xyzRef = COORD_X
            Else
                xyzRef = COORD_Y
            End If
        Else
            xyzRef = COORD_Z
        End If

        ' True means all six ByRef outputs have been assigned.
        Return True
    End Function


    '''<summary>获取相对坐标系</summary>
    Public Shared Overloads Function GetRelativeCoordinate(ByVal curveArr As Collection,
                                      ByRef axisX_3D As Autodesk.Revit.DB.Line, ByRef axisY_3D As Autodesk.Revit.DB.Line, ByRef originPt As XYZ,
                                      ByRef vectorX As XYZ, ByRef vectorY As XYZ, ByRef xyzRef As String)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ' 说明： 获取相对坐标系（模型坐标系下）
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        '参数说明：curveArr 曲线数组    axisX_3D 相对坐标系X轴   axisY_3D相对坐标系Y轴
        '          originPt 相对坐标原点 vectorX 相对坐标系X单位向量 vectorY 相对坐标系Y单位向量
        '          xyzRef xyz文字标识

        If curveArr Is Nothing OrElse curveArr.Count = 0 Then
            ' Same procedure as the CurveArray overload, but curveArr is a VB Collection whose
            ' items are converted to Curve, so an item of another type raises an invalid-cast
            ' error.
            Return False '返回空值
        End If

        '第一步：寻找主轴线
        '设置一个方向向量 重力方向
        Dim normal As XYZ = XYZ.BasisZ
        '找判断一个 主方向线轴 从Y轴正方向开始
        '先处理加密点
        If curveArr.Count >= 2 Then
            ' Collection indices start at 1, hence Item(1) for the first curve and a scan from 2
            ' To Count.
            Dim curveFirst As Curve = curveArr.Item(1)
            Dim ptStart As XYZ = curveFirst.GetEndPoint(0)
            Dim ptEnd As XYZ = curveFirst.GetEndPoint(1)
            Dim lineFirst As Line = Line.CreateBound(ptStart, ptEnd)
            For i = 2 To curveArr.Count
                Dim curveItem As Curve = curveArr.Item(i)
                Dim startPt As XYZ = curveItem.GetEndPoint(0)
                Dim endPt As XYZ = curveItem.GetEndPoint(1)
                Dim lineNext As Line = Line.CreateBound(startPt, endPt)
                If Math.Abs(lineFirst.Direction.AngleTo(lineNext.Direction) - Math.PI) < PRECISION OrElse
                   Math.Abs(lineFirst.Direction.AngleTo(lineNext.Direction)) < PRECISION Then
                    Continue For
                Else
                    normal = lineFirst.Direction.CrossProduct(lineNext.Direction)
                    Exit For
                End If
            Next
        End If
        '寻找第一个合适的轴线

        Dim axis As Curve = Nothing
        ' Same axis choice as above; For Each visits the Collection in insertion order, so the
        ' first qualifying curve added becomes the X axis.
        For Each cure As Curve In curveArr
            If cure.Length < GeometryMath.Precision2 Then
                Continue For '小于建模精度的线跳过
            End If
            '如果线不是不是X和Y 竖直 z轴平行的线
            If Math.Abs(cure.GetEndPoint(0).X - cure.GetEndPoint(1).X) < PRECISION AndAlso
               Math.Abs(cure.GetEndPoint(0).Y - cure.GetEndPoint(1).Y) < PRECISION AndAlso
               Math.Abs(cure.GetEndPoint(0).Z - cure.GetEndPoint(1).Z) < PRECISION Then
                Continue For ''竖直线跳过

            End If
            axis = cure

            Exit For
        Next
        If axis Is Nothing Then
            Return False
        End If
        '求解相对坐标系
        'X轴方向
        Dim start As XYZ = axis.GetEndPoint(0)
        Dim [end] As XYZ = axis.GetEndPoint(1)
        axisX_3D = Line.CreateBound(start, [end])
        vectorX = ([end] - start).Normalize
        '计算 axisY_3D
        Dim rot As Transform = Transform.CreateRotationAtPoint(normal, Math.PI / 2, start)
        axisY_3D = axisX_3D.CreateTransformed(rot)
        '计算原点处 Y轴正反方向
        Dim startY As XYZ = axisY_3D.GetEndPoint(0)
        Dim endY As XYZ = axisY_3D.GetEndPoint(1)
        If start.DistanceTo(startY) < 0.0001 Then
            vectorY = (endY - startY).Normalize
        Else
            vectorY = (startY - endY).Normalize
        End If


        '判断坐标系的坐标关系
        originPt = start

        'z_cross
        Dim z_cross As XYZ = vectorX.CrossProduct(vectorY)

        '三个判断
        If Math.Abs(z_cross.Z) < 0.00001 Then
            If (Math.Abs(z_cross.Y) < 0.00001) Then
                xyzRef = COORD_X
            Else
                xyzRef = COORD_Y
            End If
        Else
            xyzRef = COORD_Z
        End If

        ' True means all six ByRef outputs have been assigned.
        Return True
    End Function

#End Region

#Region "3D->2D"

    '''<summary>3D转2D</summary>
    Public Shared Overloads Function Transform3DTo2DGraphy(ByVal face As Face, ByVal axisX_3D As Autodesk.Revit.DB.Line, ByVal axisY_3D As Autodesk.Revit.DB.Line, ByVal originPt As XYZ,
                          ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As GraphicsBlock
        ' Only the face's edges, gathered into a single CurveArray by GetFaceEdgesToCurveArray,
        ' are used, and no closed-region search is done here.
        If face Is Nothing Then
            Return Nothing
        End If
        Dim t_facelist As New List(Of CurveArray)
        t_facelist.Add(CalcGeometry3D.GetFaceEdgesToCurveArray(face))

        '由模型对象获取二维数组
        Dim t_areablock As GraphicsBlock = Nothing
        '循环处理所有面
        Dim curveArr As CurveArray = t_facelist(0)
        ' A Nothing edge array returns Nothing, as t_areablock is still unset.
        If curveArr Is Nothing Then
            Return t_areablock
        End If
        '循环处理所有线
        Dim curveItem As Curve = Nothing
        Dim startPt As XYZ = Nothing   ''起始点
        Dim endPt As XYZ = Nothing    ''终点
        Dim startPt2D As New PointDouble
        Dim endPt2D As New PointDouble
        Dim center2D As New PointDouble
        Dim planar_polyline() As PolyLineBlock = Nothing
        Dim planar_arc() As ArcBlock = Nothing

        ' Nothing entries are skipped; arcs and lines are projected one by one into the growing
        ' planar_arc and planar_polyline arrays.
        For j As Integer = 0 To curveArr.Size - 1
            curveItem = curveArr.Item(j)
            If curveItem Is Nothing Then
                Continue For
            End If
            If TypeOf (curveItem) Is Arc Then
                Dim arc_geom As Arc = CType(curveItem, Arc)
                Dim center As XYZ = arc_geom.Center
                ' Revit stores lengths in feet, and multiplying by 304.8 gives millimetres.
                ' Example: a radius of 0.5 ft becomes 152.4.
                Dim arc_r As Double = arc_geom.Radius * 304.8

                center2D = CalcGeometry3D.ConstructPointByXYZ(center, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                ' X×Y is the frame normal; its component on the axis named by xyzRef is compared
                ' in sign with the arc's Normal on the same axis. Revit arcs run counterclockwise
                ' about their Normal from end 0 to end 1, so the ends are kept when the signs
                ' agree and swapped otherwise, making start-to-end counterclockwise about X×Y.
                ' Example: COORD_Z, direction.Z = 1, Normal.Z = -1 gives a negative product, so
                ' the ends are swapped. xyzRef must be one of the three labels, otherwise startPt
                ' and endPt keep their earlier values.
                Dim direction As XYZ = vectorX.CrossProduct(vectorY)
                If xyzRef = COORD_Z Then '这里是x-y
                    If arc_geom.Normal.Z * direction.Z > 0 Then
                        startPt = curveItem.GetEndPoint(0)
                        endPt = curveItem.GetEndPoint(1)
                    Else
                        startPt = curveItem.GetEndPoint(1)
                        endPt = curveItem.GetEndPoint(0)
                    End If

                ElseIf xyzRef = COORD_Y Then '这里是x-z
                    If arc_geom.Normal.Y * direction.Y > 0 Then
                        startPt = curveItem.GetEndPoint(0)
                        endPt = curveItem.GetEndPoint(1)
                    Else
                        startPt = curveItem.GetEndPoint(1)
                        endPt = curveItem.GetEndPoint(0)
                    End If
                ElseIf xyzRef = COORD_X Then '这里是y-z
                    If arc_geom.Normal.X * direction.X > 0 Then
                        startPt = curveItem.GetEndPoint(0)
                        endPt = curveItem.GetEndPoint(1)
                    Else
                        startPt = curveItem.GetEndPoint(1)
                        endPt = curveItem.GetEndPoint(0)
                    End If

                End If

                startPt2D = CalcGeometry3D.ConstructPointByXYZ(startPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                endPt2D = CalcGeometry3D.ConstructPointByXYZ(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                ' Both angles come from ComponentMath.GetLineAngle on a projected end and the
                ' projected centre, and are passed with the millimetre radius to ConstructGraphy1.
                Dim startAngle As Double = ComponentMath.GetLineAngle(startPt2D, center2D)
                Dim endAngle As Double = ComponentMath.GetLineAngle(endPt2D, center2D)

                ' The array grows by one per item: ReDim (0) gives length 1, then ReDim Preserve
                ' to the old length adds one slot. Example: the third arc raises Length from 2 to
                ' 3 and is written at index 2.
                If planar_arc Is Nothing Then
                    ReDim planar_arc(0)
                Else
                    ReDim Preserve planar_arc(planar_arc.Length)
                End If
                planar_arc(planar_arc.Length - 1) = LayerObjectClass.ConstructGraphy1(center2D, arc_r, startAngle, endAngle)
            Else
                ' Only genuine Line edges become segments in this overload; any other non-arc
                ' curve type is skipped.
                If TypeOf (curveItem) Is Line Then
                    ''如果不是弧 都是按照线处理
                    startPt = curveItem.GetEndPoint(0)
                    endPt = curveItem.GetEndPoint(1)
                    startPt2D = CalcGeometry3D.ConstructPointByXYZ(startPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPt2D = CalcGeometry3D.ConstructPointByXYZ(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                    ' When ComponentMath.IsPtDblNothing flags a projected end, the fixed point
                    ' (0.01, 0.01) is used so a segment can still be built.
                    If ComponentMath.IsPtDblNothing(startPt2D) Then
                        startPt2D = New PointDouble(0.01, 0.01)
                    End If
                    If ComponentMath.IsPtDblNothing(endPt2D) Then
                        endPt2D = New PointDouble(0.01, 0.01)
                    End If
                    If planar_polyline Is Nothing Then
                        ReDim planar_polyline(0)
                    Else
                        ReDim Preserve planar_polyline(planar_polyline.Length)
                    End If
                    planar_polyline(planar_polyline.Length - 1) = LayerObjectClass.ConstructGraphy(startPt2D, endPt2D)

                End If
            End If

        Next
        ' A lone arc with no segments, or a lone segment with no arcs, is returned as that block
        ' itself. Every other mix, including no blocks at all, goes to ConstructAreaGraphy. An
        ' exception there is swallowed and Nothing is returned.
        Try
            If planar_polyline Is Nothing AndAlso planar_arc IsNot Nothing AndAlso planar_arc.Length = 1 Then
                t_areablock = planar_arc(0)
            Else
                If planar_polyline IsNot Nothing AndAlso planar_polyline.Length = 1 AndAlso planar_arc Is Nothing Then
                    t_areablock = planar_polyline(0)
                Else
                    t_areablock = LayerObjectClass.ConstructAreaGraphy(planar_polyline, planar_arc)
                End If
            End If

        Catch ex As Exception

        End Try
        Return t_areablock
    End Function
    Public Shared Overloads Function Transform3DTo2DGraphy(ByVal curveArrs As Collection, ByVal axisX_3D As Autodesk.Revit.DB.Line, ByVal axisY_3D As Autodesk.Revit.DB.Line, ByVal originPt As XYZ,
                        ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As List(Of GraphicsBlock)
        ' Each item of curveArrs is cast to CurveArray by For Each; each array is projected on its
        ' own and adds at most one region to the result.
        If curveArrs Is Nothing Then
            Return Nothing
        End If
        Dim t_facelist As New List(Of CurveArray)
        For Each cur As CurveArray In curveArrs
            t_facelist.Add(cur)
        Next

        '由模型对象获取二维数组
        Dim t_areablockList As New List(Of GraphicsBlock)
        ' t_areablock is shared across iterations but is always reassigned just before it is added
        ' to the list.
        Dim t_areablock As GraphicsBlock = Nothing
        '循环处理所有面
        Dim curveArr As CurveArray
        For i = 0 To t_facelist.Count - 1
            curveArr = t_facelist(i)
            If curveArr Is Nothing Then
                Continue For
            End If
            '循环处理所有线
            Dim curveItem As Curve = Nothing
            Dim startPt As XYZ = Nothing   ''起始点
            Dim endPt As XYZ = Nothing    ''终点
            Dim startPt2D As New PointDouble
            Dim endPt2D As New PointDouble
            Dim center2D As New PointDouble
            Dim planar_polyline() As PolyLineBlock = Nothing
            Dim planar_arc() As ArcBlock = Nothing
            ' Same projection as the Face overload, except that every non-arc curve, not only
            ' Line, becomes a straight segment between its endpoints.
            For j As Integer = 0 To curveArr.Size - 1
                curveItem = curveArr.Item(j)
                If curveItem Is Nothing Then
                    Continue For
                End If

                If TypeOf (curveItem) Is Arc Then
                    Dim arc_geom As Arc = CType(curveItem, Arc)
                    Dim center As XYZ = arc_geom.Center
                    Dim arc_r As Double = arc_geom.Radius * 304.8


                    center2D = CalcGeometry3D.ConstructPointByXYZ(center, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                    ' Same orientation rule as the Face overload: the arc's ends are swapped when
                    ' its Normal disagrees in sign with X×Y on the axis named by xyzRef.
                    Dim direction As XYZ = vectorX.CrossProduct(vectorY)
                    If xyzRef = COORD_Z Then '这里是x-y
                        If arc_geom.Normal.Z * direction.Z > 0 Then
                            startPt = curveItem.GetEndPoint(0)
                            endPt = curveItem.GetEndPoint(1)
                        Else
                            startPt = curveItem.GetEndPoint(1)
                            endPt = curveItem.GetEndPoint(0)
                        End If

                    ElseIf xyzRef = COORD_Y Then '这里是x-z
                        If arc_geom.Normal.Y * direction.Y > 0 Then
                            startPt = curveItem.GetEndPoint(0)
                            endPt = curveItem.GetEndPoint(1)
                        Else
                            startPt = curveItem.GetEndPoint(1)
                            endPt = curveItem.GetEndPoint(0)
                        End If
                    ElseIf xyzRef = COORD_X Then '这里是y-z
                        If arc_geom.Normal.X * direction.X > 0 Then
                            startPt = curveItem.GetEndPoint(0)
                            endPt = curveItem.GetEndPoint(1)
                        Else
                            startPt = curveItem.GetEndPoint(1)
                            endPt = curveItem.GetEndPoint(0)
                        End If

                    End If

                    startPt2D = CalcGeometry3D.ConstructPointByXYZ(startPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPt2D = CalcGeometry3D.ConstructPointByXYZ(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    Dim startAngle As Double = ComponentMath.GetLineAngle(startPt2D, center2D)
                    Dim endAngle As Double = ComponentMath.GetLineAngle(endPt2D, center2D)

                    If planar_arc Is Nothing Then
                        ReDim planar_arc(0)
                    Else
                        ' Same grow-by-one pattern as above; the arrays are local to this
                        ' CurveArray and start empty for the next one.
                        ReDim Preserve planar_arc(planar_arc.Length)
                    End If
                    planar_arc(planar_arc.Length - 1) = LayerObjectClass.ConstructGraphy1(center2D, arc_r, startAngle, endAngle)
                Else
                    ''如果不是弧 都是按照线处理
                    startPt = curveItem.GetEndPoint(0)
                    endPt = curveItem.GetEndPoint(1)
                    startPt2D = CalcGeometry3D.ConstructPointByXYZ(startPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                    endPt2D = CalcGeometry3D.ConstructPointByXYZ(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                    If ComponentMath.IsPtDblNothing(startPt2D) Then
                        startPt2D = New PointDouble(0.01, 0.01)
                    End If
                    If ComponentMath.IsPtDblNothing(endPt2D) Then
                        endPt2D = New PointDouble(0.01, 0.01)
                    End If
                    If planar_polyline Is Nothing Then
                        ReDim planar_polyline(0)
                    Else
                        ReDim Preserve planar_polyline(planar_polyline.Length)
                    End If
                    planar_polyline(planar_polyline.Length - 1) = LayerObjectClass.ConstructGraphy(startPt2D, endPt2D)
                End If


            Next
            ' The projected blocks are loaded into a GraphicsBlockDataClass and duplicates are
            ' removed with DelSameObj. Its key list and block dictionary are then handed to
            ' CloseClassNew, whose GetMaxCloseArea fills unionCol.
            Try
                Dim eler As New GraphicsBlockDataClass
                eler.DrawObj(planar_polyline)
                eler.DrawObj(planar_arc)
                Dim closeclass As New CloseClassNew
                Dim unionCol() As Collection = Nothing
                Dim noCol() As Collection = Nothing

                eler.DelSameObj()
                closeclass.SetData(eler.Tkeylist, eler.BlockInfoDic)
                closeclass.GetMaxCloseArea(unionCol, noCol)

                ' A CurveArray with no closed area adds nothing, and processing moves on to the
                ' next CurveArray.
                If unionCol Is Nothing Then
                    Continue For
                Else
                    Dim tempUnion As UnionBlock = Nothing

                    ' Only the first collection, unionCol(0), is turned into a UnionBlock; any
                    ' further entries are not used.
                    closeclass.UnionPsToUnion(unionCol(0), tempUnion)
                    ' Regions with CalcArea below 10, in the units of the projected points, are
                    ' dropped. An exception anywhere in this block is caught, so only this
                    ' CurveArray adds nothing.
                    If tempUnion Is Nothing OrElse tempUnion.CalcArea() < 10 Then
                        ''如果tempUnion 面积小于10 那么跳过
                    Else
                        t_areablock = tempUnion
                        t_areablockList.Add(t_areablock)
                    End If


                End If

            Catch ex As Exception

            End Try

        Next
        ' Once curveArrs is non-null the list is never Nothing, though it may be empty.
        Return t_areablockList
    End Function
    '''<summary>3D转2D</summary>
    Public Shared Overloads Function Transform3DTo2DGraphy(ByVal curveArr As CurveArray, ByVal axisX_3D As Autodesk.Revit.DB.Line, ByVal axisY_3D As Autodesk.Revit.DB.Line, ByVal originPt As XYZ,
                                                 ByVal vectorX As XYZ, ByVal vectorY As XYZ, ByVal xyzRef As String) As GraphicsBlock
        ' Single-array form of the Collection overload: same projection and region search, but
        ' failures return Nothing instead of being skipped.
        If curveArr Is Nothing Then
            Return Nothing
        End If
        '循环处理所有线
        Dim curveItem As Curve = Nothing
        Dim startPt As XYZ = Nothing   ''起始点
        Dim endPt As XYZ = Nothing    ''终点
        Dim startPt2D As New PointDouble
        Dim endPt2D As New PointDouble
        Dim center2D As New PointDouble
        Dim planar_polyline() As PolyLineBlock = Nothing
        Dim planar_arc() As ArcBlock = Nothing
        For j As Integer = 0 To curveArr.Size - 1
            curveItem = curveArr.Item(j)
            If curveItem Is Nothing Then
                Continue For
            End If

            If TypeOf (curveItem) Is Arc Then
                Dim arc_geom As Arc = CType(curveItem, Arc)
                Dim center As XYZ = arc_geom.Center
                Dim arc_r As Double = arc_geom.Radius * 304.8


                center2D = CalcGeometry3D.ConstructPointByXYZ(center, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                ' Arc ends are kept or swapped so start-to-end runs counterclockwise about X×Y, as
                ' in the other overloads.
                Dim direction As XYZ = vectorX.CrossProduct(vectorY)
                If xyzRef = COORD_Z Then '这里是x-y
                    If arc_geom.Normal.Z * direction.Z > 0 Then
                        startPt = curveItem.GetEndPoint(0)
                        endPt = curveItem.GetEndPoint(1)
                    Else
                        startPt = curveItem.GetEndPoint(1)
                        endPt = curveItem.GetEndPoint(0)
                    End If

                ElseIf xyzRef = COORD_Y Then '这里是x-z
                    If arc_geom.Normal.Y * direction.Y > 0 Then
                        startPt = curveItem.GetEndPoint(0)
                        endPt = curveItem.GetEndPoint(1)
                    Else
                        startPt = curveItem.GetEndPoint(1)
                        endPt = curveItem.GetEndPoint(0)
                    End If
                ElseIf xyzRef = COORD_X Then '这里是y-z
                    If arc_geom.Normal.X * direction.X > 0 Then
                        startPt = curveItem.GetEndPoint(0)
                        endPt = curveItem.GetEndPoint(1)
                    Else
                        startPt = curveItem.GetEndPoint(1)
                        endPt = curveItem.GetEndPoint(0)
                    End If

                End If

                startPt2D = CalcGeometry3D.ConstructPointByXYZ(startPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                endPt2D = CalcGeometry3D.ConstructPointByXYZ(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                Dim startAngle As Double = ComponentMath.GetLineAngle(startPt2D, center2D)
                Dim endAngle As Double = ComponentMath.GetLineAngle(endPt2D, center2D)

                If planar_arc Is Nothing Then
                    ReDim planar_arc(0)
                Else
                    ReDim Preserve planar_arc(planar_arc.Length)
                End If
                planar_arc(planar_arc.Length - 1) = LayerObjectClass.ConstructGraphy1(center2D, arc_r, startAngle, endAngle)
            Else
                ''如果不是弧 都是按照线处理
                startPt = curveItem.GetEndPoint(0)
                endPt = curveItem.GetEndPoint(1)
                startPt2D = CalcGeometry3D.ConstructPointByXYZ(startPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)
                endPt2D = CalcGeometry3D.ConstructPointByXYZ(endPt, axisX_3D, axisY_3D, originPt, vectorX, vectorY, xyzRef)

                If ComponentMath.IsPtDblNothing(startPt2D) Then
                    startPt2D = New PointDouble(0.01, 0.01)
                End If
                If ComponentMath.IsPtDblNothing(endPt2D) Then
                    endPt2D = New PointDouble(0.01, 0.01)
                End If
                If planar_polyline Is Nothing Then
                    ReDim planar_polyline(0)
                Else
                    ReDim Preserve planar_polyline(planar_polyline.Length)
                End If
                planar_polyline(planar_polyline.Length - 1) = LayerObjectClass.ConstructGraphy(startPt2D, endPt2D)
            End If
        Next
        ' Returns Nothing when no closed area is found, when the first region cannot be built or
        ' has area below 10, or when any step throws; otherwise it returns the UnionBlock itself.
        Try
            Dim eler As New GraphicsBlockDataClass
            eler.DrawObj(planar_polyline)
            eler.DrawObj(planar_arc)
            Dim closeclass As New CloseClassNew
            Dim unionCol() As Collection = Nothing
            Dim noCol() As Collection = Nothing

            eler.DelSameObj()
            closeclass.SetData(eler.Tkeylist, eler.BlockInfoDic)
            closeclass.GetMaxCloseArea(unionCol, noCol)

            If unionCol Is Nothing Then
                Return Nothing
            End If

            Dim tempUnion As UnionBlock = Nothing

            closeclass.UnionPsToUnion(unionCol(0), tempUnion)
            If tempUnion Is Nothing OrElse tempUnion.CalcArea() < 10 Then
                ''如果tempUnion 面积小于10 那么跳过
                Return Nothing
            End If

            Return tempUnion

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

#End Region


End Class
