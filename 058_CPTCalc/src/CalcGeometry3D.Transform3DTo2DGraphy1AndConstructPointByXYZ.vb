' Flattens Revit face outlines into 2D drawing blocks measured in millimetres. Both
' Transform3DTo2DGraphy overloads follow the same steps before the curve loop. They pick a plane
' normal and a reference edge, rotate that edge a quarter turn about the normal to get a second
' axis, and choose a reference height, a reference coordinate and a key string. Every curve point
' then goes through ConstructPointByXYZ, which turns its distances from the two axes into signed
' 2D coordinates. Arcs become ArcBlock entries and other edges PolyLineBlock or ArcBlock entries,
' and these pieces are joined into closed GraphicsBlock areas.
Imports System.Math
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib


Partial Public Class CalcGeometry3D



    ''' <summary>
    ''' 将3d面转换为 EdgesCurve 或 CurveArray 然后将边缘CubeArray排序 或转换为面的外轮廓线 
    ''' 将三维的轮廓根据第一条边缘取得Xy(yz or xz)轴并只取得xy向量然后转换为2d的曲线
    ''' </summary>
    Public Shared Overloads Function Transform3DTo2DGraphy1(ByVal curveArrArr As CurveArrArray) As List(Of GraphicsBlock)
        ' Returns Nothing for a missing or empty array of loops; otherwise the loops are copied
        ' into a list so the first loop can be indexed when choosing the reference edge.
        If (curveArrArr Is Nothing OrElse curveArrArr.Size = 0) Then Return Nothing
        Dim curveArrList As New List(Of CurveArray)
        For Each itCurveArr As CurveArray In curveArrArr
            curveArrList.Add(itCurveArr)
        Next
        ' 获取其它外环的法向量
        Dim normal1 As XYZ = XYZ.BasisZ
        ' The plane normal is the cross product of the chord directions of a loop's first edge and
        ' the first later edge in that loop that is neither parallel nor anti-parallel to it.
        ' Loops with fewer than two curves are skipped, and if no pair qualifies the normal stays
        ' BasisZ. Example: chords along (1,0,0) and (0,1,0) give (0,0,1).
        For Each itCArr As CurveArray In curveArrList
            If itCArr.Size >= 2 Then
                Dim curve1 As Curve = itCArr(0)
                Dim pt1 As XYZ = curve1.GetEndPoint(0)
                Dim pt2 As XYZ = curve1.GetEndPoint(1)
                Dim line1 As Line = Line.CreateBound(pt1, pt2)
                Dim isGet As Boolean = False
                For i As Integer = 1 To itCArr.Size - 1
                    Dim curve2 As Curve = itCArr(i)
                    Dim pt3 As XYZ = curve2.GetEndPoint(0)
                    Dim pt4 As XYZ = curve2.GetEndPoint(1)
                    Dim line2 As Line = Line.CreateBound(pt3, pt4)
                    ' AngleTo lies in 0..π, so this rejects angles within PRECISION of 0 or π,
                    ' where the cross product would be near zero.
                    If Math.Abs(line1.Direction.AngleTo(line2.Direction) - Math.PI) >= PRECISION AndAlso Math.Abs(line1.Direction.AngleTo(line2.Direction)) >= PRECISION Then
                        normal1 = (line1.Direction.CrossProduct(line2.Direction))
                        isGet = True
                        Exit For
                    End If
                Next
                If isGet Then
                    Exit For
                End If
            End If
        Next
        Dim curve As Curve = Nothing
        ' Only the first loop supplies the reference edge: the first curve whose endpoints differ
        ' in X or Y beyond PRECISION. If that loop holds only vertical curves, the method returns
        ' Nothing.
        For Each itCurve As Curve In curveArrList(0)
            If Math.Abs(itCurve.GetEndPoint(0).X - itCurve.GetEndPoint(1).X) >= PRECISION OrElse Math.Abs(itCurve.GetEndPoint(0).Y - itCurve.GetEndPoint(1).Y) >= PRECISION Then
                curve = itCurve
                Exit For
            End If
        Next

         If curve Is Nothing Then Return Nothing

        ' 都用一条直线
        Dim line_Dim As Line = Line.CreateBound(curve.GetEndPoint(0), curve.GetEndPoint(1))
        ' Rotating the reference chord a quarter turn about the normal at its start point gives a
        ' second axis in the face plane, perpendicular to the first and crossing it at that start
        ' point.
        Dim ts1 As Transform = Transform.CreateRotationAtPoint(normal1, Math.PI / 2, curve.GetEndPoint(0))
        Dim tsL As Line = CType(line_Dim.CreateTransformed(ts1), Line)


        ' zRef separates positive from negative vertical coordinates; xRef together with the key
        ' string selects which world coordinate decides the sign of the horizontal coordinate in
        ' ConstructPointByXYZ.
        Dim zRef As Double = curve.GetEndPoint(0).Z
        Dim xRef As Double = curve.GetEndPoint(0).X
        ' The key starts as the string from ol99ukmDA(6834) and is matched by value in
        ' ConstructPointByXYZ's Select Case, so the same calls must be used on both sides.
        Dim xyzRef = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)


        ' A chord with no X or Y change would switch the horizontal sign test to Z with the
        ' ol99ukmDA(79374) key. A chord with constant X switches it to the start point's Y with
        ' the ol99ukmDA(79362) key. Otherwise the start point's X is kept.
        If Math.Abs(curve.GetEndPoint(0).X - curve.GetEndPoint(1).X) < PRECISION AndAlso Math.Abs(curve.GetEndPoint(0).Y - curve.GetEndPoint(1).Y) < PRECISION Then
            xRef = curve.GetEndPoint(0).Z
            xyzRef = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(79374)
        ElseIf Math.Abs(curve.GetEndPoint(0).X - curve.GetEndPoint(1).X) < PRECISION Then
            xRef = curve.GetEndPoint(0).Y
            xyzRef = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(79362)
        End If

        ' Each loop is drawn and closed on its own, so pieces of different loops never mix, and
        ' every closed area found is appended to the one result list.
        Dim aList As New List(Of GraphicsBlock)
        For i As Integer = 0 To curveArrList.Count - 1
            Dim itCurveArr As CurveArray = curveArrList(i)
            If itCurveArr Is Nothing Then Continue For
            Dim itCurve As Curve = Nothing

            Dim startPt As XYZ = Nothing
            Dim endPt As XYZ = Nothing
            Dim startPt2 As New PointDouble
            Dim endPt2 As New PointDouble
            Dim arcCenterPt2 As New PointDouble
            Dim arcCenterPt As New PointDouble
            Dim polyLines() As PolyLineBlock = Nothing
            Dim arcBlk() As ArcBlock = Nothing
            For j As Integer = 0 To itCurveArr.Size - 1
                itCurve = itCurveArr(j)
                If itCurve Is Nothing Then Continue For
                If TypeOf itCurve Is Arc Then
                    Dim arc As Arc = itCurve
                    Dim center3d As XYZ = arc.Center
                    ' The radius is scaled from Revit's internal feet to millimetres by 304.8, the
                    ' same factor ConstructPointByXYZ applies to coordinates.
                    Dim radius As Double = arc.Radius * 304.8
                    arcCenterPt = ConstructPointByXYZ(center3d, line_Dim, tsL, zRef, xRef, xyzRef)
                    ' Endpoint order follows the sign of each normal component above PRECISION, so
                    ' arcs facing opposite ways are drawn in the same rotational sense. A later
                    ' check overrides an earlier one, so Z decides when it is non-negligible, then
                    ' Y, then X.
                    If Math.Abs(arc.Normal.X) > PRECISION Then
                        If arc.Normal.X > 0 Then
                            startPt = itCurve.GetEndPoint(0)
                            endPt = itCurve.GetEndPoint(1)
                        Else
                            startPt = itCurve.GetEndPoint(1)
                            endPt = itCurve.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arc.Normal.Y) > PRECISION Then
                        If arc.Normal.Y < 0 Then
                            startPt = itCurve.GetEndPoint(0)
                            endPt = itCurve.GetEndPoint(1)
                        Else
                            startPt = itCurve.GetEndPoint(1)
                            endPt = itCurve.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arc.Normal.Z) > PRECISION Then
                        If arc.Normal.Z > 0 Then
                            startPt = itCurve.GetEndPoint(0)
                            endPt = itCurve.GetEndPoint(1)
                        Else
                            startPt = itCurve.GetEndPoint(1)
                            endPt = itCurve.GetEndPoint(0)
                        End If
                    End If
                    startPt2 = ConstructPointByXYZ(startPt, line_Dim, tsL, zRef, xRef, xyzRef)
                    endPt2 = ConstructPointByXYZ(endPt, line_Dim, tsL, zRef, xRef, xyzRef)
                    ' The angles run from the projected centre to each projected endpoint, so the
                    ' 2D arc is fixed by centre, millimetre radius and these two angles.
                    Dim start_angle As Double = ComponentMath.GetLineAngle(startPt2, arcCenterPt)
                    Dim end_angle As Double = ComponentMath.GetLineAngle(endPt2, arcCenterPt)
                    ' The arrays stay Nothing until the first piece of their kind arrives, then
                    ' grow by one slot per piece with ReDim Preserve.
                    If arcBlk Is Nothing Then
                        ReDim arcBlk(0)
                    Else
                        ReDim Preserve arcBlk(arcBlk.Length)
                    End If
                    arcBlk(arcBlk.Length - 1) = LayerObjectClass.ConstructGraphy1(arcCenterPt, radius, start_angle, end_angle)
                ElseIf TypeOf itCurve Is Line Then
                    startPt = itCurve.GetEndPoint(0)
                    endPt = itCurve.GetEndPoint(1)
                    startPt2 = ConstructPointByXYZ(startPt, line_Dim, tsL, zRef, xRef, xyzRef)
                    endPt2 = ConstructPointByXYZ(endPt, line_Dim, tsL, zRef, xRef, xyzRef)
                    ' ConstructPointByXYZ returns (0,0) when a projection fails, so an origin
                    ' result is moved to (0.01,0.01). A point that really lies on both axes is
                    ' moved as well.
                    If IsPtDblNothing(startPt2) Then
                        startPt2 = New PointDouble(0.01, 0.01)
                    End If
                    If IsPtDblNothing(endPt2) Then
                        endPt2 = New PointDouble(0.01, 0.01)
                    End If
                    If polyLines Is Nothing Then
                        ReDim polyLines(0)
                    Else
                        ReDim Preserve polyLines(polyLines.Length)
                    End If

                    polyLines(polyLines.Length - 1) = LayerObjectClass.ConstructGraphy(startPt2, endPt2)
                Else
                    ' Any curve that is neither arc nor line is drawn as a three-point arc through
                    ' its endpoints and the point at normalized parameter 0.5.
                    startPt = itCurve.GetEndPoint(0)
                    endPt = itCurve.GetEndPoint(1)
                    startPt2 = ConstructPointByXYZ(startPt, line_Dim, tsL, zRef, xRef, xyzRef)
                    endPt2 = ConstructPointByXYZ(endPt, line_Dim, tsL, zRef, xRef, xyzRef)
                    If IsPtDblNothing(startPt2) Then
                        startPt2 = New PointDouble(0.01, 0.01)
                    End If
                    If IsPtDblNothing(endPt2) Then
                        endPt2 = New PointDouble(0.01, 0.01)
                    End If
                    arcCenterPt2 = ConstructPointByXYZ(itCurve.Evaluate(0.5, True), line_Dim, tsL, zRef, xRef, xyzRef)
                    If arcBlk Is Nothing Then
                        ReDim arcBlk(0)
                    Else
                        ReDim Preserve arcBlk(arcBlk.Length)
                    End If

                    arcBlk(arcBlk.Length - 1) = LayerObjectClass.ConstructGraphy(startPt2, endPt2, arcCenterPt2)
                End If
            Next

            ' If anything in this block throws, nothing is added for this loop and the next loop
            ' is processed.
            Try
                Dim drawObj As New GraphicsBlockDataClass

                drawObj.DrawObj(CType(polyLines, GraphicsBlock()))
                drawObj.DrawObj(CType(arcBlk, GraphicsBlock()))
                Dim aa() As Collection = Nothing
                Dim bb() As Collection = Nothing
                Dim closeClass As New CloseClassNew
                ' DelSameObj runs after both arrays are loaded and before SetData, so the key list
                ' and block dictionary handed to the closing step no longer hold duplicate pieces.
                drawObj.DelSameObj()
                closeClass.SetData(drawObj.Tkeylist, drawObj.BlockInfoDic)
                closeClass.GetMaxCloseArea(aa, bb)
                ' When the closing step finds no closed area, this loop contributes nothing.
                If aa Is Nothing Then
                    Continue For
                End If
                For j As Integer = 0 To aa.Length - 1
                    Dim gh As GraphicsBlock = Nothing
                    closeClass.UnionPsToUnion(aa(j), gh)
                    ' Unioned areas whose CalcArea result is below 10.0 are dropped.
                    If gh Is Nothing OrElse gh.CalcArea() < 10.0 Then Continue For
                    aList.Add(gh)
                Next
            Catch ex As Exception

            End Try
        Next
        ' The list may be empty; Nothing is only returned earlier, for empty input or when no
        ' reference edge exists.
        Return aList
    End Function


    ''' <summary>
    ''' 点是否未定义
    ''' </summary>
    Public Shared Function IsPtDblNothing(pt As PointDouble) As Boolean
        ' A point counts as undefined when both coordinates are within PRECISION of zero, which is
        ' also the value ConstructPointByXYZ returns on a failed projection.
        If Math.Abs(pt.X) < PRECISION AndAlso Math.Abs(pt.Y) < PRECISION Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 将3d面的轮廓线转换为2d的闭合图形
    ''' </summary>
    Public Shared Overloads Function Transform3DTo2DGraphy(ByVal face As Autodesk.Revit.DB.Face) As CadLib.GraphicsBlock
        If (face Is Nothing) Then Return Nothing

        ' The face's edges are gathered into one CurveArray and drawn as a single closed area.
        Dim curveArr As CurveArray = GetFaceEdgesToCurveArray(face) ' 转换为   边缘

        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return Nothing
        ' 获取其它外环的法向量
        Dim normal1 As XYZ = XYZ.BasisZ
        ' The normal comes from the face: a planar face's normal at UV (0.5,0.5), or for a
        ' cylindrical face the cross product of two edges of the first triangle of its
        ' triangulation. Other faces keep BasisZ.
        If TypeOf face Is PlanarFace Then
            normal1 = (CType(face, PlanarFace)).ComputeNormal(New UV(0.5, 0.5))
        ElseIf TypeOf face Is CylindricalFace Then
            Dim facen As CylindricalFace = face
            Dim meshs As Mesh = facen.Triangulate()
            Dim vtxX As List(Of XYZ) = meshs.Vertices
            If vtxX.Count >= 3 Then
                ' Example: vertices (0,0,0), (1,0,0), (1,1,0) give v1 = (1,0,0) and v2 = (0,-1,0),
                ' whose cross product is (0,0,-1).
                Dim v1 = vtxX(1) - vtxX(0)
                Dim v2 = vtxX(1) - vtxX(2)
                normal1 = v1.CrossProduct(v2)
            End If
        End If

        ' The reference edge is chosen as in the loop-array overload: the first curve whose
        ' endpoints differ in X or Y beyond PRECISION.
        Dim curve As Curve = Nothing
        For Each itCurve As Curve In curveArr
            If Math.Abs(itCurve.GetEndPoint(0).X - itCurve.GetEndPoint(1).X) >= PRECISION OrElse Math.Abs(itCurve.GetEndPoint(0).Y - itCurve.GetEndPoint(1).Y) >= PRECISION Then
                curve = itCurve
                Exit For
            End If
        Next

        ' 都用一条直线
        Dim line_Dim As Line = Line.CreateBound(curve.GetEndPoint(0), curve.GetEndPoint(1))
        Dim ts1 As Transform = Transform.CreateRotationAtPoint(normal1, Math.PI / 2, curve.GetEndPoint(0))
        Dim tsL As Line = CType(line_Dim.CreateTransformed(ts1), Line)

        Dim zRef As Double = curve.GetEndPoint(0).Z
        Dim xRef As Double = curve.GetEndPoint(0).X
        Dim xyzRef = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)

        If Math.Abs(curve.GetEndPoint(0).X - curve.GetEndPoint(1).X) < PRECISION AndAlso Math.Abs(curve.GetEndPoint(0).Y - curve.GetEndPoint(1).Y) < PRECISION Then
            xRef = curve.GetEndPoint(0).Z
            xyzRef = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(79374)
        ElseIf Math.Abs(curve.GetEndPoint(0).X - curve.GetEndPoint(1).X) < PRECISION Then
            xRef = curve.GetEndPoint(0).Y
            xyzRef = btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(79362)
        End If

        Dim startPt As XYZ = Nothing
        Dim endPt As XYZ = Nothing
        Dim startPt2 As New PointDouble
        Dim endPt2 As New PointDouble
        Dim arcCenterPt2 As New PointDouble
        Dim arcCenterPt As New PointDouble
        Dim polyLines() As PolyLineBlock = Nothing
        Dim arcBlk() As ArcBlock = Nothing
        For j As Integer = 0 To curveArr.Size - 1
            curve = curveArr(j)
            If curve Is Nothing Then Continue For
            If TypeOf curve Is Arc Then
                Dim arc As Arc = curve
                Dim center3d As XYZ = arc.Center
                Dim radius As Double = arc.Radius * 304.8
                arcCenterPt = ConstructPointByXYZ(center3d, line_Dim, tsL, zRef, xRef, xyzRef)
                If Math.Abs(arc.Normal.X) > PRECISION Then
                    If arc.Normal.X > 0 Then
                        startPt = curve.GetEndPoint(0)
                        endPt = curve.GetEndPoint(1)
                    Else
                        startPt = curve.GetEndPoint(1)
                        endPt = curve.GetEndPoint(0)
                    End If
                End If
                If Math.Abs(arc.Normal.Y) > PRECISION Then
                    If arc.Normal.Y < 0 Then
                        startPt = curve.GetEndPoint(0)
                        endPt = curve.GetEndPoint(1)
                    Else
                        startPt = curve.GetEndPoint(1)
                        endPt = curve.GetEndPoint(0)
                    End If
                End If
                If Math.Abs(arc.Normal.Z) > PRECISION Then
                    If arc.Normal.Z > 0 Then
                        startPt = curve.GetEndPoint(0)
                        endPt = curve.GetEndPoint(1)
                    Else
                        startPt = curve.GetEndPoint(1)
                        endPt = curve.GetEndPoint(0)
                    End If
                End If
                startPt2 = ConstructPointByXYZ(startPt, line_Dim, tsL, zRef, xRef, xyzRef)
                endPt2 = ConstructPointByXYZ(endPt, line_Dim, tsL, zRef, xRef, xyzRef)
                Dim start_angle As Double = ComponentMath.GetLineAngle(startPt2, arcCenterPt)
                Dim end_angle As Double = ComponentMath.GetLineAngle(endPt2, arcCenterPt)
                If arcBlk Is Nothing Then
                    ReDim arcBlk(0)
                Else
                    ReDim Preserve arcBlk(arcBlk.Length)
                End If
                arcBlk(arcBlk.Length - 1) = LayerObjectClass.ConstructGraphy1(arcCenterPt, radius, start_angle, end_angle)
            Else
                startPt = curve.GetEndPoint(0)
                endPt = curve.GetEndPoint(1)
                startPt2 = ConstructPointByXYZ(startPt, line_Dim, tsL, zRef, xRef, xyzRef)
                endPt2 = ConstructPointByXYZ(endPt, line_Dim, tsL, zRef, xRef, xyzRef)
                ' Origin results are replaced by (0.01,0.01) as in the other overload, but the
                ' check used here is the one on ComponentMath.
                If ComponentMath.IsPtDblNothing(startPt2) Then
                    startPt2 = New PointDouble(0.01, 0.01)
                End If
                If ComponentMath.IsPtDblNothing(endPt2) Then
                    endPt2 = New PointDouble(0.01, 0.01)
                End If
                If polyLines Is Nothing Then
                    ReDim polyLines(0)
                Else
                    ReDim Preserve polyLines(polyLines.Length)
                End If
                polyLines(polyLines.Length - 1) = LayerObjectClass.ConstructGraphy(startPt2, endPt2)
            End If
        Next
        ' 画面
        Dim tmp_closedGraphyBlock As GraphicsBlock = Nothing
        Try
            ' ConstructAreaGraphy joins the segments and arcs into one closed block; if it throws,
            ' the method returns Nothing.
            tmp_closedGraphyBlock = LayerObjectClass.ConstructAreaGraphy(polyLines, arcBlk)
        Catch ex As Exception

        End Try
        Return tmp_closedGraphyBlock
    End Function

    ''' <summary>
    ''' 通过3d点在立面上的投影点
    ''' </summary>
    Public Shared Function ConstructPointByXYZ(sourcePt As XYZ, axisX_3D As Line, axisY_3D As Line, yRef As Double, xRef As Double, xyzRef As String) As PointDouble

        ' This (0,0) is what the method returns whenever either projection fails.
        Dim dimPt As New PointDouble(0, 0)

        ' MakeUnbound changes the lines passed in, so the callers' reference lines stay unbound
        ' after the first call. Project then gives the foot of the perpendicular on the infinite
        ' line instead of a point clamped to the segment.
        axisX_3D.MakeUnbound()
        axisY_3D.MakeUnbound()

        Dim sourceVal As Double = 0.0
        Dim sourceVal1 As Double = 0.0

        ' The distance to the first axis becomes the vertical coordinate and the distance to the
        ' second axis the horizontal one, both converted to millimetres.
        Dim projectDis As IntersectionResult = axisX_3D.Project(sourcePt)
        If projectDis Is Nothing Then Return dimPt
        Dim project_pt As XYZ = projectDis.XYZPoint
        If project_pt Is Nothing Then Return dimPt
        sourceVal1 = project_pt.DistanceTo(sourcePt) * 304.8
        Dim offsetY As XYZ = sourcePt - project_pt

        projectDis = axisY_3D.Project(sourcePt)
        If projectDis Is Nothing Then Return dimPt
        project_pt = projectDis.XYZPoint
        If project_pt Is Nothing Then Return dimPt
        sourceVal = project_pt.DistanceTo(sourcePt) * 304.8
        Dim offsetX As XYZ = sourcePt - project_pt

        ' When both axes are level, the signs come from the side of each axis, measured along
        ' the other axis direction.
        If Math.Abs(axisX_3D.Direction.Z) < PRECISION AndAlso Math.Abs(axisY_3D.Direction.Z) < PRECISION Then
            ' Example: first axis along X through the origin, second along Y, point (3,2,0) in
            ' feet. The projections are (3,0,0) and (0,2,0), the distances become 609.6 and 914.4
            ' mm, both dot products are positive, and the result is (914.4, 609.6).
            If offsetY.DotProduct(axisY_3D.Direction) < -PRECISION Then
                sourceVal1 = -sourceVal1
            End If
            If offsetX.DotProduct(axisX_3D.Direction) < -PRECISION Then
                sourceVal = -sourceVal
            End If
            dimPt = New PointDouble(sourceVal, sourceVal1)
            Return dimPt
        End If

        ' For tilted axes the vertical coordinate is negated only when the point lies more than
        ' PRECISION below yRef.
        If sourcePt.Z < yRef AndAlso Math.Abs(sourcePt.Z - yRef) > PRECISION Then
            sourceVal1 = -sourceVal1
        End If


        ' The horizontal sign compares the point's X, Y or Z with xRef, depending on which key
        ' string the caller chose. A key that matches no case leaves the distance positive.
        Select Case xyzRef
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)

                If sourcePt.X < xRef AndAlso Math.Abs(sourcePt.X - xRef) > PRECISION Then
                    sourceVal = -sourceVal
                End If
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(79362)


                If sourcePt.Y < xRef AndAlso Math.Abs(sourcePt.Y - xRef) > PRECISION Then
                    sourceVal = -sourceVal
                End If
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(79374)
                If sourcePt.Z < xRef AndAlso Math.Abs(sourcePt.Z - xRef) > PRECISION Then
                    sourceVal = -sourceVal
                End If
        End Select

        dimPt = New PointDouble(sourceVal, sourceVal1)
        Return dimPt



    End Function


    ''' <summary>
    ''' 通过3d点在立面上的投影点
    ''' </summary>
    Public Shared Function ConstructPointByXYZ_Backup(sourcePt As XYZ, axisX_3D As Line, axisY_3D As Line, yRef As Double, xRef As Double, xyzRef As String) As PointDouble
        ' Uses the same projections and millimetre scaling as ConstructPointByXYZ, but it has no
        ' level-axis case and its sign tests are exact comparisons without PRECISION.
        Dim dimPt As New PointDouble(0, 0)

        axisX_3D.MakeUnbound()
        axisY_3D.MakeUnbound()

        Dim sourceVal As Double = 0.0
        Dim sourceVal1 As Double = 0.0

        Dim projectDis As IntersectionResult = axisX_3D.Project(sourcePt)
        If projectDis Is Nothing Then Return dimPt
        Dim project_pt As XYZ = projectDis.XYZPoint
        If project_pt Is Nothing Then Return dimPt
        sourceVal1 = project_pt.DistanceTo(sourcePt) * 304.8


        projectDis = axisY_3D.Project(sourcePt)
        If projectDis Is Nothing Then Return dimPt
        project_pt = projectDis.XYZPoint
        If project_pt Is Nothing Then Return dimPt
        sourceVal = project_pt.DistanceTo(sourcePt) * 304.8

        Select Case xyzRef
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(6834)
                If sourcePt.X < xRef Then
                    sourceVal = -sourceVal
                End If

                ' project_pt now holds the projection onto the second axis. When the point has the
                ' same height, the vertical sign compares X with yRef instead of Z.
                If Math.Abs(sourcePt.Z - project_pt.Z) < PRECISION Then
                    If sourcePt.X < yRef Then
                        sourceVal1 = -sourceVal1
                    End If
                Else
                    If sourcePt.Z < yRef Then
                        sourceVal1 = -sourceVal1
                    End If
                End If

            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(79362)


                If sourcePt.Y < xRef Then
                    sourceVal = -sourceVal
                End If

                ' Same rule as the first key, with Y in place of X for both the horizontal sign
                ' and the equal-height vertical test.
                If Math.Abs(sourcePt.Z - project_pt.Z) < PRECISION Then
                    If sourcePt.Y < yRef Then
                        sourceVal1 = -sourceVal1
                    End If
                Else
                    If sourcePt.Z < yRef Then
                        sourceVal1 = -sourceVal1
                    End If
                End If
            Case btFy13pd5uf4WC4h18.kgbOBx7BanbFa22Hp9.ol99ukmDA(79374)
                ' With this key both signs come from Z, compared against xRef and yRef
                ' respectively.
                If sourcePt.Z < xRef Then
                    sourceVal = -sourceVal
                End If

                If sourcePt.Z < yRef Then
                    sourceVal1 = -sourceVal1
                End If
        End Select

        dimPt = New PointDouble(sourceVal, sourceVal1)
        Return dimPt
    End Function

End Class
