' Flattens Revit faces into 2D graphics blocks in two stages that must run in order.
' GetRelativeCoordinate chooses one reference edge of a face and builds the in-plane axes from it.
' The X axis runs along the edge. The Y axis is that line turned 90° about the face normal. The
' method also reports two reference values and a mode string ("X", "YZ" or "XY"). A
' Transform3DTo2DGraphy overload then takes those outputs unchanged and sends every edge point
' through ConstructPointByXYZ to get PointDouble values. It builds a PolyLineBlock for each
' straight edge and an ArcBlock for each arc, and LayerObjectClass.ConstructAreaGraphy combines
' them into one block per edge set.
Imports System.Math
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib

Partial Public Class CalcGeometry3D

#Region "获取相对坐标"
    ''' <summary>
    ''' 获取相对坐标
    ''' </summary>
    ''' <param name="face">面</param>
    ''' <param name="axisX_3D">相对X轴</param>
    ''' <param name="axisY_3D">相对Y轴</param>
    ''' <param name="yRef">相对Y值</param>
    ''' <param name="xRef">相对X值</param>
    ''' <param name="xyzRef">相对坐标类型</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub GetRelativeCoordinate(ByVal face As Face, ByRef axisX_3D As Line, ByRef axisY_3D As Line, ByRef yRef As Double, ByRef xRef As Double, ByRef xyzRef As String)
        ' A null face leaves every ByRef output holding whatever the caller passed in, so callers
        ' must not assume the axes were set.
        If face Is Nothing Then Exit Sub
        ''获取面的边界
        Dim edges As CurveArray = GetFaceEdgesToCurveArray(face)
        ' Returns for the same reason when the face yields no boundary curves.
        If edges Is Nothing OrElse edges.Size = 0 Then Exit Sub
        ''面的法向面向
        Dim dirNormal As XYZ = XYZ.BasisZ
        ' The normal stays BasisZ for any face that is neither planar nor cylindrical, so the Y
        ' axis is then built by rotating about Z.
        If TypeOf face Is PlanarFace Then
            ' A planar face has one normal everywhere, so the UV point (0.5, 0.5) only needs to
            ' lie on the face's parameter range.
            dirNormal = CType(face, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
        ElseIf TypeOf (face) Is CylindricalFace Then
            ' A cylindrical face gets its normal from the first mesh triangle: the cross product
            ' of the vectors from vertex 1 to vertex 0 and from vertex 1 to vertex 2. The result
            ' is not normalised, and its sign follows the triangulation's vertex order.
            Dim triMesh As Mesh = CType(face, CylindricalFace).Triangulate()
            If triMesh.Vertices.Count >= 3 Then
                Dim currentPoint As XYZ = CType(triMesh.Vertices, List(Of XYZ))(1)
                Dim v0 As XYZ = CType(triMesh.Vertices, List(Of XYZ))(0) - currentPoint
                Dim v1 As XYZ = CType(triMesh.Vertices, List(Of XYZ))(2) - currentPoint
                dirNormal = v0.CrossProduct(v1)
            End If
        End If
        ''选择第一个长度不为0的Curve
        Dim firstCurve As Curve = Nothing
        ' Takes the first edge that is at least Precision2 long and is not vertical in plan. For
        ' example, (0,0,0)-(0,0,3) is skipped because X and Y match within PRECISION, while
        ' (0,0,0)-(2,0,0) is chosen.
        For Each oCurve As Curve In edges
            If oCurve.Length < RevitLib.Module1.Precision2 Then Continue For
            If Abs(oCurve.GetEndPoint(0).X - oCurve.GetEndPoint(1).X) < PRECISION AndAlso _
               Abs(oCurve.GetEndPoint(0).Y - oCurve.GetEndPoint(1).Y) < PRECISION Then
                Continue For
            Else
                firstCurve = oCurve
                Exit For
            End If
        Next
        ''相对X轴
        axisX_3D = Line.CreateBound(firstCurve.GetEndPoint(0), firstCurve.GetEndPoint(1))
        ''获取坐标转换
        Dim t As Transform = Nothing
        Dim firstPoint As XYZ = firstCurve.GetEndPoint(0)
        Dim secondPoint As XYZ = firstCurve.GetEndPoint(1)
        ''获取变换的坐标
        Dim currentPtRef As XYZ = firstPoint
        ' Picks the rotation pivot. If X matches within the fixed 0.01 tolerance, the pivot is the
        ' endpoint with the smaller Y; otherwise it is the endpoint with the smaller X. For edge
        ' (5,0,0)-(1,0,0) with normal Z, the pivot is (1,0,0), and the Y axis becomes the line
        ' (1,4,0)-(1,0,0).
        If Abs(firstPoint.X - secondPoint.X) < 0.01 Then '' X 为同一值
            If firstPoint.Y < secondPoint.Y Then
                t = Transform.CreateRotationAtPoint(dirNormal, PI / 2, firstCurve.GetEndPoint(0))
                currentPtRef = firstCurve.GetEndPoint(0)
            Else
                t = Transform.CreateRotationAtPoint(dirNormal, PI / 2, firstCurve.GetEndPoint(1))
                currentPtRef = firstCurve.GetEndPoint(1)
            End If
        ElseIf firstPoint.X < secondPoint.X Then
            t = Transform.CreateRotationAtPoint(dirNormal, PI / 2, firstCurve.GetEndPoint(0))
            currentPtRef = firstCurve.GetEndPoint(0)
        Else
            t = Transform.CreateRotationAtPoint(dirNormal, PI / 2, firstCurve.GetEndPoint(1))
            currentPtRef = firstCurve.GetEndPoint(1)
        End If
        ''获取新的直线
        axisY_3D = axisX_3D.CreateTransformed(t)
        ''获取参考坐标系
        yRef = currentPtRef.Z
        ' Default "X" mode: horizontal positions are measured from the pivot's X, and yRef holds
        ' the pivot's elevation.
        xRef = currentPtRef.X : xyzRef = "X"
        ' "XY" mode applies when the edge's endpoints share X and Y within PRECISION; both
        ' references then take the pivot's Z.
        If Abs(firstCurve.GetEndPoint(0).X - firstCurve.GetEndPoint(1).X) < PRECISION AndAlso _
            Abs(firstCurve.GetEndPoint(0).Y - firstCurve.GetEndPoint(1).Y) < PRECISION Then
            xRef = currentPtRef.Z : yRef = currentPtRef.Z : xyzRef = "XY"
            Exit Sub
        End If
        ' "YZ" mode applies when the edge keeps a constant X. The horizontal reference switches to
        ' the pivot's Y, and yRef keeps the pivot's Z.
        If Abs(firstCurve.GetEndPoint(0).X - firstCurve.GetEndPoint(1).X) < PRECISION Then
            xRef = currentPtRef.Y : xyzRef = "YZ"
        End If
    End Sub

    ''' <summary>
    ''' 获取相对坐标
    ''' </summary>
    ''' <param name="face">面</param>
    ''' <param name="axisX_3D">相对X轴</param>
    ''' <param name="axisY_3D">相对Y轴</param>
    ''' <param name="yRef">相对Y值</param>
    ''' <param name="xRef">相对X值</param>
    ''' <param name="xyzRef">相对坐标类型</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub GetRelativeCoordinate_Backup(ByVal face As Face, ByRef axisX_3D As Line, ByRef axisY_3D As Line, ByRef yRef As Double, ByRef xRef As Double, ByRef xyzRef As String)
        ' Follows the same steps as GetRelativeCoordinate, with two differences: edge selection
        ' has no minimum length, and yRef is moved onto a plan coordinate when the reference edge
        ' is level in Z.
        If face Is Nothing Then Exit Sub
        ''获取面的边界
        Dim edges As CurveArray = GetFaceEdgesToCurveArray(face)
        ' Returns without touching the outputs when the face has no boundary curves, as in the
        ' main overload.
        If edges Is Nothing OrElse edges.Size = 0 Then Exit Sub
        ''面的法向面向
        Dim dirNormal As XYZ = XYZ.BasisZ
        ' The normal is derived exactly as in GetRelativeCoordinate: BasisZ by default, the
        ' surface normal for planar faces, and a mesh cross product for cylindrical faces.
        If TypeOf face Is PlanarFace Then
            dirNormal = CType(face, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
        ElseIf TypeOf (face) Is CylindricalFace Then
            Dim triMesh As Mesh = CType(face, CylindricalFace).Triangulate()
            If triMesh.Vertices.Count >= 3 Then
                Dim currentPoint As XYZ = CType(triMesh.Vertices, List(Of XYZ))(1)
                Dim v0 As XYZ = CType(triMesh.Vertices, List(Of XYZ))(0) - currentPoint
                Dim v1 As XYZ = CType(triMesh.Vertices, List(Of XYZ))(2) - currentPoint
                dirNormal = v0.CrossProduct(v1)
            End If
        End If
        ''选择第一个长度不为0的Curve
        Dim firstCurve As Curve = Nothing
        ' Here only edges that are vertical in plan are skipped, so a very short non-vertical edge
        ' can become the reference axis.
        For Each oCurve As Curve In edges
            If Abs(oCurve.GetEndPoint(0).X - oCurve.GetEndPoint(1).X) < PRECISION AndAlso _
               Abs(oCurve.GetEndPoint(0).Y - oCurve.GetEndPoint(1).Y) < PRECISION Then
                Continue For
            Else
                firstCurve = oCurve
                Exit For
            End If
        Next
        ''相对X轴
        axisX_3D = Line.CreateBound(firstCurve.GetEndPoint(0), firstCurve.GetEndPoint(1))
        ''获取坐标转换
        Dim t As Transform = Nothing
        Dim firstPoint As XYZ = firstCurve.GetEndPoint(0)
        Dim secondPoint As XYZ = firstCurve.GetEndPoint(1)
        ''获取变换的坐标
        Dim currentPtRef As XYZ = firstPoint
        ' The pivot rule is the same as above: the smaller-Y endpoint when X matches within 0.01,
        ' otherwise the smaller-X endpoint.
        If Abs(firstPoint.X - secondPoint.X) < 0.01 Then '' X 为同一值
            If firstPoint.Y < secondPoint.Y Then
                t = Transform.CreateRotationAtPoint(dirNormal, PI / 2, firstCurve.GetEndPoint(0))
                currentPtRef = firstCurve.GetEndPoint(0)
            Else
                t = Transform.CreateRotationAtPoint(dirNormal, PI / 2, firstCurve.GetEndPoint(1))
                currentPtRef = firstCurve.GetEndPoint(1)
            End If
        ElseIf firstPoint.X < secondPoint.X Then
            t = Transform.CreateRotationAtPoint(dirNormal, PI / 2, firstCurve.GetEndPoint(0))
            currentPtRef = firstCurve.GetEndPoint(0)
        Else
            t = Transform.CreateRotationAtPoint(dirNormal, PI / 2, firstCurve.GetEndPoint(1))
            currentPtRef = firstCurve.GetEndPoint(1)
        End If
        ''获取新的直线
        axisY_3D = axisX_3D.CreateTransformed(t)
        ''获取参考坐标系
        yRef = currentPtRef.Z
        ' The "X" defaults set here are final unless one of the checks below changes them.
        xRef = currentPtRef.X : xyzRef = "X"
        If Abs(firstCurve.GetEndPoint(0).X - firstCurve.GetEndPoint(1).X) < PRECISION AndAlso _
            Abs(firstCurve.GetEndPoint(0).Y - firstCurve.GetEndPoint(1).Y) < PRECISION Then
            xRef = currentPtRef.Z : yRef = currentPtRef.Z : xyzRef = "XY"
            Exit Sub
        End If
        ' "YZ" mode: xRef takes the pivot's Y. The method returns here, so the level-edge check at
        ' the end is not reached.
        If Abs(firstCurve.GetEndPoint(0).X - firstCurve.GetEndPoint(1).X) < PRECISION Then
            xRef = currentPtRef.Y
            ''2015/09/28
            If Abs(firstCurve.GetEndPoint(0).Z - firstCurve.GetEndPoint(1).Z) < PRECISION Then
                yRef = currentPtRef.Y
            End If
            xyzRef = "YZ"
            Exit Sub
        End If
        ' In "X" mode, a reference edge that is level in Z sets yRef to the pivot's X. For edge
        ' (1,0,2)-(5,0,2), both xRef and yRef end up as 1.
        If Abs(firstCurve.GetEndPoint(0).Z - firstCurve.GetEndPoint(1).Z) < PRECISION Then
            yRef = currentPtRef.X
        End If
    End Sub

#End Region

#Region "转换成2DGraphy"

    ''' <summary>
    ''' 将3D转换成GraphyBlock
    ''' </summary>
    ''' <param name="faces">面集合</param>
    ''' <returns>列表</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function Transform3DTo2DGraphy(ByVal faces As Collection, ByVal axisX_3D As Line, ByVal axisY_3D As Line, _
                                                    ByVal xyzRef As String, ByVal xRef As Double, ByVal yRef As Double) As List(Of GraphicsBlock)
        ' A null collection returns Nothing, while an empty collection returns an empty list, so
        ' callers must check for both.
        If faces Is Nothing Then Return Nothing
        Dim listEdges As New List(Of CurveArray)
        ' Each item is cast to Face, so a collection holding anything else throws before any block
        ' is built.
        For Each temFace As Face In faces
            ' A face whose edge extraction yields Nothing is still added here and then skipped by
            ' the null check further down.
            listEdges.Add(GetFaceEdgesToCurveArray(temFace))
        Next
        Dim listBlocks As New List(Of GraphicsBlock)
        For cursInd As Integer = 0 To listEdges.Count - 1
            ''获取面上的边框
            Dim edgesArray As CurveArray = listEdges(cursInd)
            If edgesArray Is Nothing Then Continue For
            Dim tCurve As Curve
            Dim firstPoint As XYZ = Nothing : Dim secondPoint As XYZ = Nothing
            ' These point holders and block arrays are declared per edge set, so arcs and lines
            ' never carry over from one face to the next.
            Dim ptBFirstDblRef As New PointDouble
            Dim ptBSecondDblRef As New PointDouble : Dim ptBCentDblRef As New PointDouble
            Dim aryPolyline As PolyLineBlock() = Nothing
            Dim aryArc As ArcBlock() = Nothing
            For cursInd1 As Integer = 0 To edgesArray.Size - 1
                ''获取每一条边创建线段
                tCurve = edgesArray.Item(cursInd1)
                If tCurve Is Nothing Then Continue For
                ' For an arc, the centre goes through the same projection as the endpoints, while
                ' the radius is multiplied by 304.8 directly.
                If TypeOf tCurve Is Arc Then
                    Dim arcRef As Arc = CType(tCurve, Arc)
                    Dim centerRef As XYZ = arcRef.Center
                    Dim radiusRef As Double = arcRef.Radius * 304.8
                    ptBCentDblRef = ConstructPointByXYZ(centerRef, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ' Orders the arc's endpoints by the sign of its normal. The order is kept when
                    ' X > 0, Y < 0 or Z > 0, and swapped otherwise. The checks run X, then Y, then
                    ' Z, so the last non-negligible component decides. For example, normal
                    ' (0,0,-1) swaps the order, giving end point 1 first.
                    If Abs(arcRef.Normal.X) > PRECISION Then
                        If arcRef.Normal.X > 0 Then
                            firstPoint = tCurve.GetEndPoint(0)
                            secondPoint = tCurve.GetEndPoint(1)
                        Else
                            firstPoint = tCurve.GetEndPoint(1)
                            secondPoint = tCurve.GetEndPoint(0)
                        End If
                    End If
                    If Abs(arcRef.Normal.Y) > PRECISION Then
                        If arcRef.Normal.Y < 0 Then
                            firstPoint = tCurve.GetEndPoint(0)
                            secondPoint = tCurve.GetEndPoint(1)
                        Else
                            firstPoint = tCurve.GetEndPoint(1)
                            secondPoint = tCurve.GetEndPoint(0)
                        End If
                    End If
                    If Abs(arcRef.Normal.Z) > PRECISION Then
                        If arcRef.Normal.Z > 0 Then
                            firstPoint = tCurve.GetEndPoint(0)
                            secondPoint = tCurve.GetEndPoint(1)
                        Else
                            firstPoint = tCurve.GetEndPoint(1)
                            secondPoint = tCurve.GetEndPoint(0)
                        End If
                    End If
                    ''转换成2D graphy坐标
                    ptBFirstDblRef = ConstructPointByXYZ(firstPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ptBSecondDblRef = ConstructPointByXYZ(secondPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ''获取角度
                    Dim firstSpaceSecond As Double = ComponentMath.GetLineAngle(ptBFirstDblRef, ptBCentDblRef)
                    Dim firstSpaceThird As Double = ComponentMath.GetLineAngle(ptBSecondDblRef, ptBCentDblRef)
                    ' Each ReDim Preserve grows the array by one while keeping earlier items. The
                    ' first call gives length 1; after that, the new upper bound equals the old
                    ' length. For example, length 2 becomes length 3, and the new slot is at index
                    ' 2.
                    If aryArc Is Nothing Then
                        ReDim Preserve aryArc(0)
                    Else
                        ReDim Preserve aryArc(aryArc.Length)
                    End If
                    ''添加到弧形里面
                    aryArc(aryArc.Length - 1) = LayerObjectClass.ConstructGraphy1(ptBCentDblRef, radiusRef, firstSpaceSecond, firstSpaceThird)
                Else
                    ' Any non-arc curve is reduced to the straight segment between its endpoints,
                    ' so splines or ellipses lose their shape here.
                    firstPoint = tCurve.GetEndPoint(0)
                    secondPoint = tCurve.GetEndPoint(1)
                    ''转换成Graphy多线
                    ptBFirstDblRef = ConstructPointByXYZ(firstPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ptBSecondDblRef = ConstructPointByXYZ(secondPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ' A point that ConstructPointByXYZ reports as empty is replaced by (0.01,
                    ' 0.01), so the segment is still added rather than dropped.
                    If ComponentMath.IsPtDblNothing(ptBFirstDblRef) Then
                        ptBFirstDblRef = New PointDouble(0.01, 0.01)
                    End If
                    If ComponentMath.IsPtDblNothing(ptBSecondDblRef) Then
                        ptBSecondDblRef = New PointDouble(0.01, 0.01)
                    End If
                    If aryPolyline Is Nothing Then
                        ReDim Preserve aryPolyline(0)
                    Else
                        ReDim Preserve aryPolyline(aryPolyline.Length)
                    End If
                    aryPolyline(aryPolyline.Length - 1) = LayerObjectClass.ConstructGraphy(ptBFirstDblRef, ptBSecondDblRef)
                End If
            Next



            ' ConstructAreaGraphy joins the segments and arcs into one area block. A block below
            ' area 10, or any exception while building it, silently drops that face from the
            ' result.
            Try
                Dim tBlock As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(aryPolyline, aryArc)
                If tBlock Is Nothing OrElse tBlock.CalcArea < 10.0 Then Continue For
                listBlocks.Add(tBlock)
            Catch ex As Exception

            End Try
        Next
        Return listBlocks
    End Function

    ''' <summary>
    ''' 将3D转换成GraphyBlock
    ''' </summary>
    ''' <param name="faces">面集合</param>
    ''' <returns>列表</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function Transform3DTo2DGraphy1(ByVal faces As Collection, ByVal axisX_3D As Line, ByVal axisY_3D As Line, _
                                                    ByVal xyzRef As String, ByVal xRef As Double, ByVal yRef As Double) As List(Of GraphicsBlock)
        ' Items may be Faces or ready-made CurveArrays. temFace is late-bound, so each item is
        ' tested at run time.
        If faces Is Nothing Then Return Nothing
        Dim listEdges As New List(Of CurveArray)
        For Each temFace In faces
            ''2015/09/28
            If TypeOf (temFace) Is Face Then
                ''获取每个面
                For Each edgeLoop As EdgeArray In temFace.EdgeLoops
                    ' Each edge loop of a face becomes its own CurveArray, so a face with inner
                    ' loops produces a separate block for every loop.
                    Dim dCurveArray As New CurveArray
                    For Each curb As Edge In edgeLoop
                        dCurveArray.Append(curb.AsCurve())
                    Next
                    listEdges.Add(dCurveArray)
                Next
            Else
                ' A non-Face item is added as-is. It must be a CurveArray or Nothing, because the
                ' late-bound conversion fails for any other type.
                listEdges.Add(temFace)
            End If
        Next
        Dim listBlocks As New List(Of GraphicsBlock)
        ' From here the processing matches Transform3DTo2DGraphy: edges become lines or arcs, and
        ' each edge set becomes one filtered area block.
        For cursInd As Integer = 0 To listEdges.Count - 1
            ''获取面上的边框
            Dim edgesArray As CurveArray = listEdges(cursInd)
            If edgesArray Is Nothing Then Continue For
            Dim tCurve As Curve
            Dim firstPoint As XYZ = Nothing : Dim secondPoint As XYZ = Nothing
            Dim ptBFirstDblRef As New PointDouble
            Dim ptBSecondDblRef As New PointDouble : Dim ptBCentDblRef As New PointDouble
            Dim aryPolyline As PolyLineBlock() = Nothing
            Dim aryArc As ArcBlock() = Nothing
            For cursInd1 As Integer = 0 To edgesArray.Size - 1
                ''获取每一条边创建线段
                tCurve = edgesArray.Item(cursInd1)
                If tCurve Is Nothing Then Continue For
                ' Arc handling is the same as above: the radius is scaled by 304.8, and the
                ' endpoints are ordered by the sign of the arc normal.
                If TypeOf tCurve Is Arc Then
                    Dim arcRef As Arc = CType(tCurve, Arc)
                    Dim centerRef As XYZ = arcRef.Center
                    Dim radiusRef As Double = arcRef.Radius * 304.8
                    ptBCentDblRef = ConstructPointByXYZ(centerRef, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    If Abs(arcRef.Normal.X) > PRECISION Then
                        If arcRef.Normal.X > 0 Then
                            firstPoint = tCurve.GetEndPoint(0)
                            secondPoint = tCurve.GetEndPoint(1)
                        Else
                            firstPoint = tCurve.GetEndPoint(1)
                            secondPoint = tCurve.GetEndPoint(0)
                        End If
                    End If
                    If Abs(arcRef.Normal.Y) > PRECISION Then
                        If arcRef.Normal.Y < 0 Then
                            firstPoint = tCurve.GetEndPoint(0)
                            secondPoint = tCurve.GetEndPoint(1)
                        Else
                            ' The ordering rules are unchanged: keep the order for Y < 0, swap it
                            ' for Y > 0, and let a non-negligible Z component override both.
                            firstPoint = tCurve.GetEndPoint(1)
                            secondPoint = tCurve.GetEndPoint(0)
                        End If
                    End If
                    If Abs(arcRef.Normal.Z) > PRECISION Then
                        If arcRef.Normal.Z > 0 Then
                            firstPoint = tCurve.GetEndPoint(0)
                            secondPoint = tCurve.GetEndPoint(1)
                        Else
                            firstPoint = tCurve.GetEndPoint(1)
                            secondPoint = tCurve.GetEndPoint(0)
                        End If
                    End If
                    ''转换成2D graphy坐标
                    ptBFirstDblRef = ConstructPointByXYZ(firstPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ptBSecondDblRef = ConstructPointByXYZ(secondPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ''获取角度
                    Dim firstSpaceSecond As Double = ComponentMath.GetLineAngle(ptBFirstDblRef, ptBCentDblRef)
                    Dim firstSpaceThird As Double = ComponentMath.GetLineAngle(ptBSecondDblRef, ptBCentDblRef)
                    If aryArc Is Nothing Then
                        ReDim Preserve aryArc(0)
                    Else
                        ReDim Preserve aryArc(aryArc.Length)
                    End If
                    ''添加到弧形里面
                    aryArc(aryArc.Length - 1) = LayerObjectClass.ConstructGraphy1(ptBCentDblRef, radiusRef, firstSpaceSecond, firstSpaceThird)
                Else
                    firstPoint = tCurve.GetEndPoint(0)
                    secondPoint = tCurve.GetEndPoint(1)
                    ''转换成Graphy多线
                    ptBFirstDblRef = ConstructPointByXYZ(firstPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ptBSecondDblRef = ConstructPointByXYZ(secondPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                    ' Empty projected points again fall back to (0.01, 0.01), so each straight
                    ' edge still yields one segment.
                    If ComponentMath.IsPtDblNothing(ptBFirstDblRef) Then
                        ptBFirstDblRef = New PointDouble(0.01, 0.01)
                    End If
                    If ComponentMath.IsPtDblNothing(ptBSecondDblRef) Then
                        ptBSecondDblRef = New PointDouble(0.01, 0.01)
                    End If
                    If aryPolyline Is Nothing Then
                        ReDim Preserve aryPolyline(0)
                    Else
                        ReDim Preserve aryPolyline(aryPolyline.Length)
                    End If
                    aryPolyline(aryPolyline.Length - 1) = LayerObjectClass.ConstructGraphy(ptBFirstDblRef, ptBSecondDblRef)
                End If
            Next



            ' The same area threshold of 10 and the same silent exception handling decide which
            ' loops reach the returned list.
            Try
                Dim tBlock As GraphicsBlock = LayerObjectClass.ConstructAreaGraphy(aryPolyline, aryArc)
                If tBlock Is Nothing OrElse tBlock.CalcArea < 10.0 Then Continue For
                listBlocks.Add(tBlock)
            Catch ex As Exception

            End Try
        Next
        Return listBlocks
    End Function

    ''' <summary>
    ''' 将3D转换成GraphyBlock
    ''' </summary>
    ''' <param name="face">面</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function Transform3DTo2DGraphy(ByVal face As Face, ByVal axisX_3D As Line, ByVal axisY_3D As Line, _
                                                    ByVal xyzRef As String, ByVal xRef As Double, ByVal yRef As Double) As GraphicsBlock
        ' A null face returns Nothing, and no area filter is applied anywhere in this single-face
        ' version.
        If face Is Nothing Then Return Nothing
        Dim listEdges As New List(Of CurveArray)
        ' The one-element list lets the edge loop below match the collection overload. Only index
        ' 0 is ever read.
        listEdges.Add(GetFaceEdgesToCurveArray(face))
        Dim retBlock As GraphicsBlock = Nothing
        Dim edgesArray As CurveArray = listEdges(0)
        If edgesArray Is Nothing Then Return retBlock
        Dim tCurve As Curve
        Dim firstPoint As XYZ = Nothing : Dim secondPoint As XYZ = Nothing
        Dim ptBFirstDblRef As New PointDouble
        Dim ptBSecondDblRef As New PointDouble : Dim ptBCentDblRef As New PointDouble
        Dim aryPolyline As PolyLineBlock() = Nothing
        Dim aryArc As ArcBlock() = Nothing
        For cursInd1 As Integer = 0 To edgesArray.Size - 1
            ''获取每一条边创建线段
            tCurve = edgesArray.Item(cursInd1)
            If tCurve Is Nothing Then Continue For
            ' Arcs are projected exactly as in the collection overloads: scaled radius,
            ' normal-based endpoint order, and start and end angles.
            If TypeOf tCurve Is Arc Then
                Dim arcRef As Arc = CType(tCurve, Arc)
                Dim centerRef As XYZ = arcRef.Center
                Dim radiusRef As Double = arcRef.Radius * 304.8
                ptBCentDblRef = ConstructPointByXYZ(centerRef, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                If Abs(arcRef.Normal.X) > PRECISION Then
                    If arcRef.Normal.X > 0 Then
                        firstPoint = tCurve.GetEndPoint(0)
                        secondPoint = tCurve.GetEndPoint(1)
                    Else
                        firstPoint = tCurve.GetEndPoint(1)
                        secondPoint = tCurve.GetEndPoint(0)
                    End If
                End If
                If Abs(arcRef.Normal.Y) > PRECISION Then
                    If arcRef.Normal.Y < 0 Then
                        firstPoint = tCurve.GetEndPoint(0)
                        secondPoint = tCurve.GetEndPoint(1)
                    Else
                        firstPoint = tCurve.GetEndPoint(1)
                        secondPoint = tCurve.GetEndPoint(0)
                    End If
                End If
                ' The Z check runs last, so any non-negligible Z component decides the endpoint
                ' order, overriding the X and Y checks.
                If Abs(arcRef.Normal.Z) > PRECISION Then
                    If arcRef.Normal.Z > 0 Then
                        firstPoint = tCurve.GetEndPoint(0)
                        secondPoint = tCurve.GetEndPoint(1)
                    Else
                        firstPoint = tCurve.GetEndPoint(1)
                        secondPoint = tCurve.GetEndPoint(0)
                    End If
                End If
                ''转换成2D graphy坐标
                ptBFirstDblRef = ConstructPointByXYZ(firstPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                ptBSecondDblRef = ConstructPointByXYZ(secondPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                ''获取角度
                Dim firstSpaceSecond As Double = ComponentMath.GetLineAngle(ptBFirstDblRef, ptBCentDblRef)
                Dim firstSpaceThird As Double = ComponentMath.GetLineAngle(ptBSecondDblRef, ptBCentDblRef)
                If aryArc Is Nothing Then
                    ReDim Preserve aryArc(0)
                Else
                    ReDim Preserve aryArc(aryArc.Length)
                End If
                ''添加到弧形里面
                aryArc(aryArc.Length - 1) = LayerObjectClass.ConstructGraphy1(ptBCentDblRef, radiusRef, firstSpaceSecond, firstSpaceThird)
            Else
                ' A straight edge or any other curve becomes one segment between its projected
                ' endpoints.
                firstPoint = tCurve.GetEndPoint(0)
                secondPoint = tCurve.GetEndPoint(1)
                ''转换成Graphy多线
                ptBFirstDblRef = ConstructPointByXYZ(firstPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                ptBSecondDblRef = ConstructPointByXYZ(secondPoint, axisX_3D, axisY_3D, yRef, xRef, xyzRef)
                ' Empty projections fall back to (0.01, 0.01) here as well.
                If ComponentMath.IsPtDblNothing(ptBFirstDblRef) Then
                    ptBFirstDblRef = New PointDouble(0.01, 0.01)
                End If
                If ComponentMath.IsPtDblNothing(ptBSecondDblRef) Then
                    ptBSecondDblRef = New PointDouble(0.01, 0.01)
                End If
                If aryPolyline Is Nothing Then
                    ReDim Preserve aryPolyline(0)
                Else
                    ReDim Preserve aryPolyline(aryPolyline.Length)
                End If
                aryPolyline(aryPolyline.Length - 1) = LayerObjectClass.ConstructGraphy(ptBFirstDblRef, ptBSecondDblRef)
            End If
        Next
        ' When the face has exactly one arc and no segments, that ArcBlock is returned directly.
        ' When it has exactly one segment and no arcs, that PolyLineBlock is returned directly.
        ' Every other mix goes through ConstructAreaGraphy.
        Try
            If aryPolyline Is Nothing Then
                If aryArc IsNot Nothing AndAlso aryArc.Length = 1 Then
                    Return aryArc(0)
                End If
            Else
                If aryPolyline.Length = 1 AndAlso aryArc Is Nothing Then
                    Return aryPolyline(0)
                End If
            End If
            ' If ConstructAreaGraphy throws, the exception is swallowed and the method returns
            ' Nothing.
            retBlock = LayerObjectClass.ConstructAreaGraphy(aryPolyline, aryArc)
        Catch ex As Exception
        End Try
        Return retBlock
    End Function


#End Region

End Class
