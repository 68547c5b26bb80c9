' Projects Revit curve loops and face edges onto a local 2D frame and turns them into drawing
' blocks. The GetRelativeCoordinate overloads run first: they take the first usable curve as the X
' axis and rotate it a quarter turn about a plane normal to get the Y axis. They also report
' reference values and a tag string that is chosen from the frame's orientation. The
' Transform3DTo2DGraphy overloads receive those axes, reference values and tag unchanged, and pass
' them with every arc centre and endpoint to ConstructPointByXYZ. For each loop they collect line
' segments and arcs and hand them to LayerObjectClass to build an area block.
Option Strict Off
Imports System.Math

Imports Autodesk.Revit
Imports Autodesk.Revit.DB

Imports CPTCalc.CalcLib
Imports CPTCalc.LogManage
Imports CPTCalc.AxisLocation
Imports GraphicsMathLib
Imports GraphicsMathLib.ComponentMath
Imports ComponentLib
Imports CadLib
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI
Partial Public Class CalcGeometry3D


    ''' <summary>
    ''' 获取曲线数组的相对坐标系
    ''' </summary>
    ''' <param name="curveArr"></param>
    ''' <param name="axisX_3D"></param>
    ''' <param name="axisY_3D"></param>
    ''' <remarks></remarks>
    Public Shared Overloads Sub GetRelativeCoordinate( _
                                     ByVal curveArr As CurveArray, _
                                     ByRef axisX_3D As Autodesk.Revit.DB.Line, ByRef axisY_3D As Autodesk.Revit.DB.Line, _
                                     ByRef yRef As Double, ByRef xRef As Double, ByRef xyzRef As String)
        ' On null or empty input the sub returns before any ByRef argument is assigned, so callers
        ' keep whatever values they passed in.
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Exit Sub
        '选取遍历找出只有一个封闭环的情况，且与竖直方向投影相关，不与水平方向平行的情况
        Dim ls As New List(Of CurveArray)
        ' The list holds only the one input array, so the search loop below runs its body at most
        ' once.
        ls.Add(curveArr)

        Dim normalAxis As XYZ  '用来确定与水平线垂直的轴线

        ' BasisZ stays the normal when the loop has fewer than two curves or when every chord is
        ' parallel to the first one.
        normalAxis = XYZ.BasisZ

        For Each ca As CurveArray In ls
            ' A single curve cannot span a plane, so such a loop keeps the default normal.
            If ca.Size < 2 Then Continue For
            Dim crv0 As Curve = ca(0)
            Dim p0 As XYZ = crv0.GetEndPoint(0)
            Dim p1 As XYZ = crv0.GetEndPoint(1)
            ' Only endpoints are used, so an arc contributes its chord direction, not its tangent.
            Dim v0 As Line = Line.CreateBound(p0, p1)
            Dim flag As Boolean = False
            For i As Integer = 1 To ca.Size - 1
                Dim crv1 As Curve = ca(i)
                Dim p3 As XYZ = crv1.GetEndPoint(0)
                Dim p4 As XYZ = crv1.GetEndPoint(1)
                Dim v1 As Line = Line.CreateBound(p3, p4)
                ' AngleTo returns an angle between 0 and π, so a value near either end means the
                ' chords point the same way or opposite ways.
                Dim angle As Double = v0.Direction.AngleTo(v1.Direction)
                If Math.Abs(angle - Math.PI) < PRECISION OrElse Math.Abs(angle) < PRECISION Then '平行的情况
                    '平行不处理
                Else
                    ' The cross product of the first chord and the first non-parallel chord is
                    ' normal to their plane. For example, first chord along +X and second along +Y
                    ' gives +Z.
                    normalAxis = v0.Direction.CrossProduct(v1.Direction)
                    flag = True
                    Exit For
                End If
            Next
            ' Stops the outer loop as soon as a normal is found.
            If flag Then Exit For
        Next

        Dim curveX As Curve = Nothing
        For Each crv As Curve In ls(0)
            ' Takes the first curve whose endpoints differ in X or in Y, so a curve that only
            ' changes in Z is never picked as the X axis.
            If Math.Abs(crv.GetEndPoint(0).X - crv.GetEndPoint(1).X) >= PRECISION OrElse Math.Abs(crv.GetEndPoint(0).Y - crv.GetEndPoint(1).Y) >= PRECISION Then
                curveX = crv
                Exit For
            End If
        Next
        ' With no such curve the sub exits, and axes and references stay unassigned.
        If curveX Is Nothing Then Exit Sub
        axisX_3D = Line.CreateBound(curveX.GetEndPoint(0), curveX.GetEndPoint(1))
        '坐标轴Y方向
        Dim rotation As Transform = Transform.CreateRotationAtPoint( _
                                                normalAxis, PI / 2, _
                                                curveX.GetEndPoint(0))
        ' The rotation is a quarter turn about the normal at the start point, so the Y axis shares
        ' the X axis origin. With an X axis along +X and normal +Z, the Y axis points along +Y.
        axisY_3D = axisX_3D.CreateTransformed(rotation)

        '设置参考标记点
        yRef = curveX.GetEndPoint(0).Z
        ' Default references: yRef is the start point's Z, xRef its X, and the tag is S6834. These
        ' defaults are kept when the curve changes in X.
        xRef = curveX.GetEndPoint(0).X
        xyzRef = ModStringOnOff.FixOut(modStringEnum.S6834)

        If Math.Abs(curveX.GetEndPoint(0).X - curveX.GetEndPoint(1).X) < PRECISION AndAlso Math.Abs(curveX.GetEndPoint(0).Y - curveX.GetEndPoint(1).Y) < PRECISION Then
            '垂线，参考点设置
            xRef = curveX.GetEndPoint(0).Z
            xyzRef = ModStringOnOff.FixOut(modStringEnum.S79374)
            Exit Sub
        End If
        ' When X is constant along the curve, xRef switches to Y. For example, (5,0,3) to (5,4,3)
        ' gives xRef 0, yRef 3 and tag S79362.
        If Math.Abs(curveX.GetEndPoint(0).X - curveX.GetEndPoint(1).X) < PRECISION Then
            xRef = curveX.GetEndPoint(0).Y
            xyzRef = ModStringOnOff.FixOut(modStringEnum.S79362)
            Exit Sub
        End If

        ' Curves whose X changes reach this point and keep the default references.
        Return
    End Sub


    ''' <summary>
    ''' 将三维的CurveArrArray转换为二维图元
    ''' </summary>
    ''' <param name="oriCurveArrArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Overloads Function Transform3DTo2DGraphy( _
                                ByVal oriCurveArrArr As Autodesk.Revit.DB.CurveArrArray, _
                                ByVal axisX_3D As Autodesk.Revit.DB.Line, _
                                ByVal axisY_3D As Autodesk.Revit.DB.Line, _
                                ByVal xyzRef As String, _
                                ByVal xRef As Double, ByVal yRef As Double _
                                    ) As List(Of GraphicsBlock)
        ' Null or empty input gives Nothing. If every loop is later dropped, the result is an
        ' empty list instead.
        If oriCurveArrArr Is Nothing OrElse oriCurveArrArr.Size = 0 Then Return Nothing
        ' The loops are copied into a list so they can be read by index.
        Dim lsArrArr As New List(Of CurveArray)
        For Each curveArr As CurveArray In oriCurveArrArr
            lsArrArr.Add(curveArr)
        Next
        Dim ret As New List(Of GraphicsBlock)
        ' Each loop yields at most one GraphicsBlock, in input order.
        For iz As Integer = 0 To lsArrArr.Count - 1
            Dim curveArr As CurveArray = lsArrArr(iz)
            If curveArr Is Nothing Then Continue For
            Dim p0 As PointDouble, p1 As PointDouble, pc As PointDouble
            Dim lastPoint0 As XYZ = Nothing, lastPoint1 As XYZ = Nothing
            p0 = Nothing
            p1 = Nothing
            pc = Nothing
            ' Each array stays Nothing when the loop has no curve of that kind, and
            ' ConstructAreaGraphy then receives Nothing for it.
            Dim plylines() As PolyLineBlock = Nothing
            Dim arcs() As ArcBlock = Nothing

            Dim crv As Curve
            For i As Integer = 0 To curveArr.Size - 1
                crv = curveArr(i)
                If crv Is Nothing Then Continue For


                If TypeOf crv Is Arc Then
                    Dim arcCrv As Arc = crv
                    Dim center As XYZ = arcCrv.Center
                    ' Only the radius is multiplied by 304.8 here; the centre and endpoints are
                    ' converted by ConstructPointByXYZ.
                    Dim radius As Double = arcCrv.Radius * 304.8

                    pc = ConstructPointByXYZ(center, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ' The three normal checks run in turn, and a later check overrides an earlier
                    ' one, so Z decides when its component is non-zero, then Y, then X. A normal
                    ' of (0,0,-1) swaps the endpoints, while (0,-1,0) keeps them, because the Y
                    ' test uses the opposite sign from the X and Z tests.
                    If Math.Abs(arcCrv.Normal.X) > PRECISION Then
                        If arcCrv.Normal.X > 0 Then
                            lastPoint0 = crv.GetEndPoint(0)
                            lastPoint1 = crv.GetEndPoint(1)
                        Else
                            lastPoint0 = crv.GetEndPoint(1)
                            lastPoint1 = crv.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arcCrv.Normal.Y) > PRECISION Then
                        If arcCrv.Normal.Y < 0 Then
                            lastPoint0 = crv.GetEndPoint(0)
                            lastPoint1 = crv.GetEndPoint(1)
                        Else
                            lastPoint0 = crv.GetEndPoint(1)
                            lastPoint1 = crv.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arcCrv.Normal.Z) > PRECISION Then
                        If arcCrv.Normal.Z > 0 Then
                            lastPoint0 = crv.GetEndPoint(0)
                            lastPoint1 = crv.GetEndPoint(1)
                        Else
                            lastPoint0 = crv.GetEndPoint(1)
                            lastPoint1 = crv.GetEndPoint(0)
                        End If
                    End If

                    p0 = ConstructPointByXYZ(lastPoint0, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    p1 = ConstructPointByXYZ(lastPoint1, axisX_3D, axisY_3D, yRef, xRef, xyzRef)

                    ' Start and end angles come from GetLineAngle on each projected endpoint and
                    ' the centre, so swapping the endpoints above also swaps the start and end of
                    ' the arc block.
                    Dim startAngle As Double = GetLineAngle(p0, pc)
                    Dim endAngle As Double = GetLineAngle(p1, pc)

                    ' The array grows by one slot per arc, and the new block goes into the last
                    ' slot.
                    If arcs Is Nothing Then
                        ReDim arcs(0)
                    Else
                        ReDim Preserve arcs(arcs.Length)
                    End If
                    arcs(arcs.Length - 1) = LayerObjectClass.ConstructGraphy1(pc, radius, startAngle, endAngle)
                Else '直线

                    lastPoint0 = crv.GetEndPoint(0)
                    lastPoint1 = crv.GetEndPoint(1)
                    p0 = ConstructPointByXYZ(lastPoint0, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    p1 = ConstructPointByXYZ(lastPoint1, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ' If ConstructPointByXYZ yields an empty point, (0.01, 0.01) is used so the
                    ' segment can still be built.
                    If IsPtDblNothing(p0) Then p0 = New CadLib.PointDouble(0.01, 0.01)
                    If IsPtDblNothing(p1) Then p1 = New CadLib.PointDouble(0.01, 0.01)
                    If plylines Is Nothing Then
                        ReDim plylines(0)
                    Else
                        ReDim Preserve plylines(plylines.Length)
                    End If
                    '构造各个圆弧及直线对象
                    plylines(plylines.Length - 1) = LayerObjectClass.ConstructGraphy(p0, p1)
                End If
            Next
            ' Any exception from building the area block is swallowed, and that loop adds nothing.
            Try
                Dim gb As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(plylines, arcs)
                ' A Nothing result and any block whose CalcArea is below 10 are skipped.
                If gb Is Nothing OrElse gb.CalcArea < 10 Then Continue For
                ret.Add(gb)
            Catch ex As Exception
            End Try

        Next
        Return ret
    End Function


    ''' <summary>
    ''' 将三维的CurveArrArray转换为二维图元
    ''' </summary>
    ''' <param name="oriCurveArrArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Overloads Function Transform3DTo2DGraphy( _
                                ByVal oriCurveArrArr As EdgeArrayArray, _
                                ByVal axisX_3D As Autodesk.Revit.DB.Line, _
                                ByVal axisY_3D As Autodesk.Revit.DB.Line, _
                                ByVal xyzRef As String, _
                                ByVal xRef As Double, ByVal yRef As Double _
                                    ) As List(Of GraphicsBlock)
        ' Works the same way as the CurveArrArray overload but reads edge arrays, for example from
        ' a face's edge loops.
        If oriCurveArrArr Is Nothing OrElse oriCurveArrArr.Size = 0 Then Return Nothing
        Dim lsArrArr As New List(Of EdgeArray)
        For Each curveArr As EdgeArray In oriCurveArrArr
            lsArrArr.Add(curveArr)
        Next
        Dim ret As New List(Of GraphicsBlock)
        For iz As Integer = 0 To lsArrArr.Count - 1
            Dim curveArr As EdgeArray = lsArrArr(iz)
            If curveArr Is Nothing Then Continue For
            Dim p0 As PointDouble, p1 As PointDouble, pc As PointDouble
            Dim lastPoint0 As XYZ = Nothing, lastPoint1 As XYZ = Nothing
            p0 = Nothing
            p1 = Nothing
            pc = Nothing
            Dim plylines() As PolyLineBlock = Nothing
            Dim arcs() As ArcBlock = Nothing

            Dim crv As Curve
            For i As Integer = 0 To curveArr.Size - 1

                ' Each edge is turned into its curve before the same arc-or-segment handling; a
                ' Nothing curve is skipped.
                crv = curveArr.Item(i).AsCurve
                If crv Is Nothing Then Continue For


                If TypeOf crv Is Arc Then
                    Dim arcCrv As Arc = crv
                    Dim center As XYZ = arcCrv.Center
                    Dim radius As Double = arcCrv.Radius * 304.8

                    pc = ConstructPointByXYZ(center, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ' Same orientation rule as for curve arrays: the last non-zero normal
                    ' component among X, Y, Z decides, and the Y test has the reversed sign.
                    If Math.Abs(arcCrv.Normal.X) > PRECISION Then
                        If arcCrv.Normal.X > 0 Then
                            lastPoint0 = crv.GetEndPoint(0)
                            lastPoint1 = crv.GetEndPoint(1)
                        Else
                            lastPoint0 = crv.GetEndPoint(1)
                            lastPoint1 = crv.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arcCrv.Normal.Y) > PRECISION Then
                        If arcCrv.Normal.Y < 0 Then
                            lastPoint0 = crv.GetEndPoint(0)
                            lastPoint1 = crv.GetEndPoint(1)
                        Else
                            lastPoint0 = crv.GetEndPoint(1)
                            lastPoint1 = crv.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arcCrv.Normal.Z) > PRECISION Then
                        If arcCrv.Normal.Z > 0 Then
                            lastPoint0 = crv.GetEndPoint(0)
                            lastPoint1 = crv.GetEndPoint(1)
                        Else
                            lastPoint0 = crv.GetEndPoint(1)
                            lastPoint1 = crv.GetEndPoint(0)
                        End If
                    End If

                    p0 = ConstructPointByXYZ(lastPoint0, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    p1 = ConstructPointByXYZ(lastPoint1, axisX_3D, axisY_3D, yRef, xRef, xyzRef)

                    Dim startAngle As Double = GetLineAngle(p0, pc)
                    Dim endAngle As Double = GetLineAngle(p1, pc)

                    If arcs Is Nothing Then
                        ReDim arcs(0)
                    Else
                        ReDim Preserve arcs(arcs.Length)
                    End If
                    arcs(arcs.Length - 1) = LayerObjectClass.ConstructGraphy1(pc, radius, startAngle, endAngle)
                Else '直线

                    lastPoint0 = crv.GetEndPoint(0)
                    lastPoint1 = crv.GetEndPoint(1)
                    p0 = ConstructPointByXYZ(lastPoint0, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    p1 = ConstructPointByXYZ(lastPoint1, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ' Empty projected points fall back to (0.01, 0.01), as in the curve-array
                    ' overload.
                    If IsPtDblNothing(p0) Then p0 = New CadLib.PointDouble(0.01, 0.01)
                    If IsPtDblNothing(p1) Then p1 = New CadLib.PointDouble(0.01, 0.01)
                    If plylines Is Nothing Then
                        ReDim plylines(0)
                    Else
                        ReDim Preserve plylines(plylines.Length)
                    End If
                    '构造各个圆弧及直线对象
                    plylines(plylines.Length - 1) = LayerObjectClass.ConstructGraphy(p0, p1)
                End If
            Next
            Try
                Dim gb As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(plylines, arcs)
                ' The CalcArea threshold of 10 and the silent drop on exceptions match the
                ' curve-array overload.
                If gb Is Nothing OrElse gb.CalcArea < 10 Then Continue For
                ret.Add(gb)
            Catch ex As Exception
            End Try

        Next
        Return ret
    End Function

    ''' <summary>
    ''' 将三维的CurveArray转换为二维图元
    ''' </summary>
    ''' <param name="oriCurveArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Overloads Function Transform3DTo2DGraphy( _
                                ByVal oriCurveArr As Autodesk.Revit.DB.CurveArray, _
                                ByVal axisX_3D As Autodesk.Revit.DB.Line, _
                                ByVal axisY_3D As Autodesk.Revit.DB.Line, _
                                ByVal xyzRef As String, _
                                ByVal xRef As Double, ByVal yRef As Double _
                                    ) As GraphicsBlock
        ' Null or empty input gives Nothing. This overload returns one block instead of a list.
        If oriCurveArr Is Nothing OrElse oriCurveArr.Size = 0 Then Return Nothing
        Dim lsArrArr As New List(Of CurveArray)
        ' The single loop is wrapped in a list only so it can be read back by index.
        lsArrArr.Add(oriCurveArr)

        Dim ret As GraphicsBlock = Nothing

        Dim curveArr As CurveArray = lsArrArr(0)
        If curveArr Is Nothing Then Return ret
        Dim p0 As PointDouble, p1 As PointDouble, pc As PointDouble
        Dim lastPoint0 As XYZ = Nothing, lastPoint1 As XYZ = Nothing
        p0 = Nothing
        p1 = Nothing
        pc = Nothing
        Dim plylines() As PolyLineBlock = Nothing
        Dim arcs() As ArcBlock = Nothing

        Dim crv As Curve
        For i As Integer = 0 To curveArr.Size - 1
            crv = curveArr(i)
            If crv Is Nothing Then Continue For


            If TypeOf crv Is Arc Then
                Dim arcCrv As Arc = crv
                Dim center As XYZ = arcCrv.Center
                Dim radius As Double = arcCrv.Radius * 304.8

                pc = ConstructPointByXYZ(center, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                ' The endpoint order is chosen by the same Z-over-Y-over-X normal rule as the list
                ' overloads.
                If Math.Abs(arcCrv.Normal.X) > PRECISION Then
                    If arcCrv.Normal.X > 0 Then
                        lastPoint0 = crv.GetEndPoint(0)
                        lastPoint1 = crv.GetEndPoint(1)
                    Else
                        lastPoint0 = crv.GetEndPoint(1)
                        lastPoint1 = crv.GetEndPoint(0)
                    End If
                End If
                If Math.Abs(arcCrv.Normal.Y) > PRECISION Then
                    If arcCrv.Normal.Y < 0 Then
                        lastPoint0 = crv.GetEndPoint(0)
                        lastPoint1 = crv.GetEndPoint(1)
                    Else
                        lastPoint0 = crv.GetEndPoint(1)
                        lastPoint1 = crv.GetEndPoint(0)
                    End If
                End If
                If Math.Abs(arcCrv.Normal.Z) > PRECISION Then
                    If arcCrv.Normal.Z > 0 Then
                        lastPoint0 = crv.GetEndPoint(0)
                        lastPoint1 = crv.GetEndPoint(1)
                    Else
                        lastPoint0 = crv.GetEndPoint(1)
                        lastPoint1 = crv.GetEndPoint(0)
                    End If
                End If

                p0 = ConstructPointByXYZ(lastPoint0, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                p1 = ConstructPointByXYZ(lastPoint1, axisX_3D, axisY_3D, yRef, xRef, xyzRef)

                Dim startAngle As Double = GetLineAngle(p0, pc)
                Dim endAngle As Double = GetLineAngle(p1, pc)

                If arcs Is Nothing Then
                    ReDim arcs(0)
                Else
                    ReDim Preserve arcs(arcs.Length)
                End If
                arcs(arcs.Length - 1) = LayerObjectClass.ConstructGraphy1(pc, radius, startAngle, endAngle)
            Else '直线

                lastPoint0 = crv.GetEndPoint(0)
                lastPoint1 = crv.GetEndPoint(1)
                p0 = ConstructPointByXYZ(lastPoint0, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                p1 = ConstructPointByXYZ(lastPoint1, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                ' Empty projected points fall back to (0.01, 0.01).
                If IsPtDblNothing(p0) Then p0 = New CadLib.PointDouble(0.01, 0.01)
                If IsPtDblNothing(p1) Then p1 = New CadLib.PointDouble(0.01, 0.01)
                If plylines Is Nothing Then
                    ReDim plylines(0)
                Else
                    ReDim Preserve plylines(plylines.Length)
                End If
                '构造各个圆弧及直线对象
                plylines(plylines.Length - 1) = LayerObjectClass.ConstructGraphy(p0, p1)
            End If
        Next
        Try
            ' A lone arc, or a lone segment with no arcs, is returned as it is without building an
            ' area block. No area threshold is applied here, unlike in the list overloads.
            If plylines Is Nothing Then
                If arcs IsNot Nothing AndAlso arcs.Length = 1 Then
                    Return arcs(0)
                End If
            ElseIf plylines.Length = 1 AndAlso arcs Is Nothing Then
                Return plylines(0)
            End If
            ' Any other mix of segments and arcs is combined into one area block. If that throws,
            ' ret stays Nothing.
            ret = LayerObjectClass.ConstructAreaGraphy(plylines, arcs)
        Catch ex As Exception
        End Try
        Return ret
    End Function
    ''' <summary>
    ''' 获取和面相切的局部坐标系
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="axisX_3D"></param>
    ''' <param name="axisY_3D"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Overloads Function GetRelativeCoordinate(ByVal face As Face, _
                                                 ByRef axisX_3D As Autodesk.Revit.DB.Line, ByRef axisY_3D As Autodesk.Revit.DB.Line, _
                                                 ByRef originPt As XYZ, _
                                                 ByRef vectorX As XYZ, ByRef vectorY As XYZ, _
                                                 ByRef xyzRef As String) As Boolean
        ' Returns False before assigning any ByRef output when the face is null, has no edges, or
        ' has no usable edge curve.
        If face Is Nothing Then Return False
        Dim curveArr As CurveArray = GetFaceEdgesToCurveArray(face)
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return False

        Dim normalAxis As XYZ = XYZ.BasisZ  '用来确定与水平线垂直的轴线

        If TypeOf face Is PlanarFace Then
            ' A planar face has the same normal everywhere, so sampling it at UV (0.5, 0.5) gives
            ' the plane normal.
            normalAxis = CType(face, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
        ElseIf TypeOf face Is CylindricalFace Then
            ' For a cylindrical face, the normal is taken from the first three vertices of its
            ' triangulated mesh: (pts1 - pts0) crossed with (pts1 - pts2). With fewer than three
            ' vertices, and for any other face type, BasisZ is used.
            Dim pts As List(Of XYZ) = CType(face, CylindricalFace).Triangulate.Vertices
            If pts.Count >= 3 Then
                Dim v1 As XYZ = pts(1) - pts(0)
                Dim w1 As XYZ = pts(1) - pts(2)
                normalAxis = v1.CrossProduct(w1)
            End If
        End If
        Dim curveX As Curve = Nothing
        For Each crv As Curve In curveArr
            ' Edges shorter than GeometryMath.Precision2 are skipped, and so are curves whose
            ' endpoints coincide within PRECISION on all three axes.
            If crv.Length < GeometryMath.Precision2 Then Continue For
            '2013.07.02 不能是单一点
            If Math.Abs(crv.GetEndPoint(0).X - crv.GetEndPoint(1).X) < PRECISION AndAlso _
             Math.Abs(crv.GetEndPoint(0).Y - crv.GetEndPoint(1).Y) < PRECISION AndAlso _
             Math.Abs(crv.GetEndPoint(0).Z - crv.GetEndPoint(1).Z) < PRECISION Then Continue For
            curveX = crv
            Exit For
        Next
        If curveX Is Nothing Then Return False
        Dim p0 As XYZ = curveX.GetEndPoint(0)
        Dim p1 As XYZ = curveX.GetEndPoint(1)
        axisX_3D = Line.CreateBound(p0, p1)
        ' vectorX is the unit direction from the chosen edge's start to its end.
        vectorX = (p1 - p0).Normalize
        '坐标轴Y方向
        Dim rotation As Transform = Transform.CreateRotationAtPoint( _
                                                normalAxis, PI / 2, _
                                                p0)
        ' The Y axis is the X axis turned a quarter turn about the face normal at p0.
        axisY_3D = axisX_3D.CreateTransformed(rotation)
        Dim x1 As XYZ = New XYZ(CType(axisY_3D, Curve).GetEndPoint(0).X, _
                                CType(axisY_3D, Curve).GetEndPoint(0).Y, _
                                CType(axisY_3D, Curve).GetEndPoint(0).Z)
        Dim y1 As XYZ = New XYZ(CType(axisY_3D, Curve).GetEndPoint(1).X, _
                                CType(axisY_3D, Curve).GetEndPoint(1).Y, _
                                CType(axisY_3D, Curve).GetEndPoint(1).Z)
        ' If the rotated axis still starts within 0.0001 of p0, vectorY runs from its start to its
        ' end; otherwise the reverse direction is used.
        If p0.DistanceTo(x1) < 0.0001 Then
            vectorY = (y1 - x1).Normalize
        Else
            vectorY = (x1 - y1).Normalize
        End If

        originPt = p0
        '用于设置参考点
        Dim vZ As XYZ = vectorX.CrossProduct(vectorY)
        If Math.Abs(vZ.Z) < Math.Abs(vZ.Y) Then
            If Math.Abs(vZ.Y) < Math.Abs(vZ.X) Then
                xyzRef = ModStringOnOff.FixOut(modStringEnum.S6834)
            Else
                xyzRef = ModStringOnOff.FixOut(modStringEnum.S79362)
            End If
        ElseIf Math.Abs(vZ.Z) < Math.Abs(vZ.X) Then
            If Math.Abs(vZ.Y) < Math.Abs(vZ.X) Then
                xyzRef = ModStringOnOff.FixOut(modStringEnum.S6834)
            Else
                xyzRef = ModStringOnOff.FixOut(modStringEnum.S79362)
            End If
        Else
            xyzRef = ModStringOnOff.FixOut(modStringEnum.S79374)
        End If
        ' Reaching here means every ByRef output has been assigned.
        Return True
    End Function

End Class
