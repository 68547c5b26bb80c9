' Flattens Revit boundary geometry into 2D GraphicsBlock areas, taking either a collection of
' faces or a CurveArrArray of loops. Both overloads follow the same path. They gather one
' CurveArray per loop and pick a reference normal. The first curve of the first loop that is not
' purely vertical becomes the x direction, and a quarter turn of it about the normal gives the y
' direction. Every line and arc is then projected through ConstructPointByXYZ, and
' ConstructAreaGraphy turns each loop into one closed area.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports CadLib

Imports CPTCalc.Func
Imports GraphicsMathLib
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports CalcDef
Imports FuncLib
Partial Public Class CalcGeometry3D
#Region "转换为2DGraphic"
    ''' <summary>
    ''' 通过face集合将3D转换为2DGraphy
    ''' </summary>
    ''' <param name="faces"></param>
    ''' <returns></returns>
    Public Shared Overloads Function Transform3DTo2DGraphy(ByVal faces As Collection) As List(Of GraphicsBlock)
        ' A Nothing collection yields Nothing. A collection whose loops are all filtered out later
        ' yields an empty list, so callers must handle both results.
        If faces Is Nothing Then Return Nothing
        Dim faceEdgesCurveArrList As New List(Of Autodesk.Revit.DB.CurveArray)
        ' Each element is cast to Face, and one CurveArray is added per face in collection order.
        ' Index 0 later fixes the projection frame for all of them.
        For Each Face As Autodesk.Revit.DB.Face In faces '暂时这么转换为CurveArray 
            faceEdgesCurveArrList.Add(GetFaceEdgesToCurveArray(Face))
        Next
        '先判断面的法线情况

        Dim sideFaceNormal As XYZ = XYZ.BasisZ
        For Each face As Face In faces
            If TypeOf face Is PlanarFace Then
                ' Only the first qualifying face counts; a planar face's normal is sampled at the
                ' middle of its parametric square.
                sideFaceNormal = CType(face, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
                Exit For
            ElseIf TypeOf face Is CylindricalFace Then
                Dim vers As List(Of XYZ) = CType(face, CylindricalFace).Triangulate.Vertices
                If vers.Count >= 3 Then '半圆柱面 三个  全圆柱面 很多
                    ' With vertices v0=(0,0,0), v1=(1,0,0) and v2=(1,1,0), the vectors are (1,0,0)
                    ' and (0,-1,0), and their cross product is (0,0,-1). The sign therefore
                    ' follows the triangulation's vertex order.
                    Dim vector1st As XYZ = vers(1) - vers(0)
                    Dim vector2nd As XYZ = vers(1) - vers(2)
                    sideFaceNormal = vector1st.CrossProduct(vector2nd)
                    Exit For
                End If
            End If
        Next

        ' The frame is taken from the first loop only, so a Nothing first loop aborts the whole
        ' call even when later loops exist.
        If faceEdgesCurveArrList.Count = 0 OrElse faceEdgesCurveArrList(0) Is Nothing Then Return Nothing
        Dim sideFaceUv0Curve As Autodesk.Revit.DB.Curve = Nothing '当切片选择了沿line的方向的话 取第一个长度不为0的线
        ' A curve qualifies when its endpoints differ in X or in Y by at least PRECISION. A loop
        ' made only of edges that change in Z gives no axis, and the call returns Nothing.
        For Each crv As Autodesk.Revit.DB.Curve In faceEdgesCurveArrList(0)
            If Math.Abs(crv.GetEndPoint(0).X - crv.GetEndPoint(1).X) >= PRECISION OrElse Math.Abs(crv.GetEndPoint(0).Y - crv.GetEndPoint(1).Y) >= PRECISION Then
                sideFaceUv0Curve = crv
                Exit For
            End If
        Next
        If sideFaceUv0Curve Is Nothing Then Return Nothing
        ' Only the endpoints are used, so an arc chosen here is replaced by its chord as the x
        ' axis.
        Dim sideFaceLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(sideFaceUv0Curve.GetEndPoint(0), sideFaceUv0Curve.GetEndPoint(1)) '依次通过两个点确定一个Line 和一个法向量normal 获取该平面上的两个方向 面对我的方向是 x y分别表示 我定义的是边的方向为x 如果是 Z 法向量normal是 XYZ.BasisX

        ' The y axis is the x line turned a quarter turn about the normal through its start point.
        ' For example, normal BasisZ and an x line from (0,0,0) to (1,0,0) give lineY from (0,0,0)
        ' to (0,1,0).
        Dim yAxisRotYangle As Autodesk.Revit.DB.Transform = Transform.CreateRotationAtPoint(sideFaceNormal, Math.PI / 2, sideFaceUv0Curve.GetEndPoint(0))

        Dim lineY As Autodesk.Revit.DB.Line = sideFaceLine.CreateTransformed(yAxisRotYangle)

        ' yTrans is always the start point's Z. xTrans and the tag depend on the axis direction,
        ' and all of them go with both lines into every ConstructPointByXYZ call.
        Dim yTrans As Double = sideFaceUv0Curve.GetEndPoint(0).Z
        Dim xTrans As Double = sideFaceUv0Curve.GetEndPoint(0).X
        Dim xTransUef As String = "F"
        If Math.Abs(sideFaceUv0Curve.GetEndPoint(0).X - sideFaceUv0Curve.GetEndPoint(1).X) < PRECISION AndAlso Math.Abs(sideFaceUv0Curve.GetEndPoint(0).Y - sideFaceUv0Curve.GetEndPoint(1).Y) < PRECISION Then
            xTrans = sideFaceUv0Curve.GetEndPoint(0).Z
            xTransUef = "R"
        ElseIf Math.Abs(sideFaceUv0Curve.GetEndPoint(0).X - sideFaceUv0Curve.GetEndPoint(1).X) < PRECISION Then
            xTrans = sideFaceUv0Curve.GetEndPoint(0).Y
            xTransUef = "T"
        End If
        Dim outGraphs As New List(Of GraphicsBlock)
        For i As Integer = 0 To faceEdgesCurveArrList.Count - 1
#Region "后处理CurveArray才能构成一个闭合多边形"
            ' Each loop builds its own line and arc arrays. An array stays Nothing, and is passed
            ' to ConstructAreaGraphy that way, when the loop has no curves of that kind.
            Dim curvesArr As Autodesk.Revit.DB.CurveArray = faceEdgesCurveArrList(i)
            If curvesArr Is Nothing Then Continue For
            '循环生成区域
            Dim crv As Autodesk.Revit.DB.Curve = Nothing
            Dim currentXYZPt As XYZ = Nothing
            Dim nextXYZPt As XYZ = Nothing
            Dim polyLines() As PolyLineBlock = Nothing
            Dim arcs() As ArcBlock = Nothing
            For j As Integer = 0 To curvesArr.Size - 1
                crv = curvesArr.Item(j)
                If crv Is Nothing Then Continue For
                If TypeOf crv Is Arc Then
                    Dim arc As Arc = CType(crv, Arc)
                    Dim centerXyz As XYZ = arc.Center
                    ' Revit lengths are in feet, so multiplying by 304.8 gives the radius in
                    ' millimetres.
                    Dim radius As Double = arc.Radius * 304.8
                    Dim CenterPtDbl As PointDouble = ConstructPointByXYZ(centerXyz, sideFaceLine, lineY, yTrans, xTrans, xTransUef) '将XYZ和polies放在表示三视图的对应的轴上
                    ' Endpoint order is chosen from the normal's X, then Y, then Z component, and
                    ' each later non-negligible component overwrites the earlier choice. For
                    ' example, normal (-0.6,0,0.8) is swapped by the X test and restored by the Z
                    ' test. Normal (0,0,-1) gives current = end 1 and next = end 0.
                    If Math.Abs(arc.Normal.X) > PRECISION Then
                        If arc.Normal.X > 0 Then
                            currentXYZPt = crv.GetEndPoint(0)
                            nextXYZPt = crv.GetEndPoint(1)
                        Else
                            currentXYZPt = crv.GetEndPoint(1)
                            nextXYZPt = crv.GetEndPoint(0)
                        End If
                    End If
                    ' The Y test keeps the stored order for a negative component, the opposite
                    ' sign from the X and Z tests.
                    If Math.Abs(arc.Normal.Y) > PRECISION Then
                        If arc.Normal.Y < 0 Then
                            currentXYZPt = crv.GetEndPoint(0)
                            nextXYZPt = crv.GetEndPoint(1)
                        Else
                            currentXYZPt = crv.GetEndPoint(1)
                            nextXYZPt = crv.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arc.Normal.Z) > PRECISION Then
                        If arc.Normal.Z > 0 Then
                            currentXYZPt = crv.GetEndPoint(0)
                            nextXYZPt = crv.GetEndPoint(1)
                        Else
                            currentXYZPt = crv.GetEndPoint(1)
                            nextXYZPt = crv.GetEndPoint(0)
                        End If
                    End If
                    Dim currentPtDbl As PointDouble = ConstructPointByXYZ(currentXYZPt, sideFaceLine, lineY, yTrans, xTrans, xTransUef)
                    Dim nextPtDbl As PointDouble = ConstructPointByXYZ(nextXYZPt, sideFaceLine, lineY, yTrans, xTrans, xTransUef)
                    ' Both angles are measured from the projected center to the reordered,
                    ' projected endpoints. The swap above therefore decides the sweep passed to
                    ' ConstructGraphy1.
                    Dim angleStart As Double = GraphicsMathLib.ComponentMath.GetLineAngle(currentPtDbl, CenterPtDbl)
                    Dim angleEnd As Double = GraphicsMathLib.ComponentMath.GetLineAngle(nextPtDbl, CenterPtDbl)
                    If arcs Is Nothing Then
                        ReDim arcs(0)
                    Else
                        ' The array grows by exactly one slot per curve, so the new element always
                        ' lands at Length - 1.
                        ReDim Preserve arcs(arcs.Length)
                    End If
                    arcs(arcs.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(CenterPtDbl, radius, angleStart, angleEnd)
                Else
                    ' Any curve that is not an Arc becomes a straight segment between its
                    ' endpoints in stored order.
                    currentXYZPt = crv.GetEndPoint(0)
                    nextXYZPt = crv.GetEndPoint(1)
                    Dim currentPtDbl As PointDouble = ConstructPointByXYZ(currentXYZPt, sideFaceLine, lineY, yTrans, xTrans, xTransUef)
                    Dim nextPtDbl As PointDouble = ConstructPointByXYZ(nextXYZPt, sideFaceLine, lineY, yTrans, xTrans, xTransUef)
                    ' A projected point that IsPtDblNothing reports as empty is replaced by
                    ' (0.01,0.01), so the segment is still built.
                    If GraphicsMathLib.ComponentMath.IsPtDblNothing(currentPtDbl) Then
                        currentPtDbl = New PointDouble(0.01, 0.01)
                    End If
                    If GraphicsMathLib.ComponentMath.IsPtDblNothing(nextPtDbl) Then
                        nextPtDbl = New PointDouble(0.01, 0.01)
                    End If
                    If polyLines Is Nothing Then
                        ReDim polyLines(0)
                    Else
                        ReDim Preserve polyLines(polyLines.Length)
                    End If

                    polyLines(polyLines.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy(currentPtDbl, nextPtDbl)
                End If
            Next
            Try
                ' An exception here skips only this loop. The loop is also dropped when no block
                ' comes back or CalcArea is below 10.
                Dim tmp As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructAreaGraphy(polyLines, arcs)
                If tmp Is Nothing OrElse tmp.CalcArea < 10 Then Continue For '对于任何小切口不处理
                outGraphs.Add(tmp)
            Catch ex As Exception

            End Try
#End Region
        Next
        ' The surviving loops keep their input order.
        Return outGraphs
    End Function
    ''' <summary>
    ''' 通过CurveArr将3D转换为2DGraphy
    ''' </summary>
    ''' <param name="curveArrArr"></param>
    ''' <returns></returns>
    Public Shared Overloads Function Transform3DTo2DGraphy(ByVal curveArrArr As Autodesk.Revit.DB.CurveArrArray) As List(Of GraphicsBlock)
        ' An empty CurveArrArray also returns Nothing here, whereas the face overload checks only
        ' for Nothing.
        If curveArrArr Is Nothing OrElse curveArrArr.Size = 0 Then Return Nothing
        Dim faceEdgesCurveArrList As New List(Of Autodesk.Revit.DB.CurveArray)
        ' Copying into a list lets the rest of this overload index loops exactly as the face
        ' overload does.
        For Each item As Autodesk.Revit.DB.CurveArray In curveArrArr
            faceEdgesCurveArrList.Add(item)
        Next

        '先判断面的法线情况
        Dim sideFaceNormal As XYZ = XYZ.BasisZ
        ' The normal comes from the first loop with at least two curves that contains a chord not
        ' parallel to its first chord. If no loop has one, BasisZ stays.
        For Each curveArr As Autodesk.Revit.DB.CurveArray In faceEdgesCurveArrList
            If curveArr.Size >= 2 Then
                Dim crv1st As Autodesk.Revit.DB.Curve = curveArr.Item(0)
                Dim pt1st As XYZ = crv1st.GetEndPoint(0)
                Dim pt2nd As XYZ = crv1st.GetEndPoint(1)
                ' Arcs and lines alike are reduced to bound lines between their endpoints, so only
                ' chord directions are compared.
                Dim vector1st As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(pt1st, pt2nd)
                Dim isFind As Boolean = False
                For m As Integer = 1 To curveArr.Size - 1
                    Dim crv2nd As Autodesk.Revit.DB.Curve = curveArr.Item(m)
                    Dim pt1_2nd As XYZ = crv2nd.GetEndPoint(0)
                    Dim pt2_2nd As XYZ = crv2nd.GetEndPoint(1)
                    Dim vector2nd As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(pt1_2nd, pt2_2nd)
                    ' A chord is skipped when its angle to the first is within PRECISION of 0 or
                    ' π. For example, chords along (1,0,0) and (-1,0,0) are skipped, while (1,0,0)
                    ' with (0,1,0) gives normal (0,0,1).
                    If Math.Abs(vector1st.Direction.AngleTo(vector2nd.Direction) - Math.PI) < PRECISION OrElse Math.Abs(vector1st.Direction.AngleTo(vector2nd.Direction)) < PRECISION Then
                        Continue For
                    Else
                        sideFaceNormal = vector1st.Direction.CrossProduct(vector2nd.Direction)
                        isFind = True
                        Exit For
                    End If
                Next
                If isFind Then
                    Exit For
                End If
            End If
        Next

        Dim sideFaceUv0Curve As Autodesk.Revit.DB.Curve = Nothing '当切片选择了沿line的方向的话 取第一个长度不为0的线
        ' The x axis comes from the first loop in CurveArrArray order, using the same test for
        ' curves that are not purely vertical.
        For Each crv As Autodesk.Revit.DB.Curve In faceEdgesCurveArrList(0)
            If Math.Abs(crv.GetEndPoint(0).X - crv.GetEndPoint(1).X) >= PRECISION OrElse Math.Abs(crv.GetEndPoint(0).Y - crv.GetEndPoint(1).Y) >= PRECISION Then
                sideFaceUv0Curve = crv
                Exit For
            End If
        Next
        If sideFaceUv0Curve Is Nothing Then Return Nothing
        Dim sideFaceLine As Autodesk.Revit.DB.Line = Autodesk.Revit.DB.Line.CreateBound(sideFaceUv0Curve.GetEndPoint(0), sideFaceUv0Curve.GetEndPoint(1)) '依次通过两个点确定一个Line 和一个法向量normal 获取该平面上的两个方向 面对我的方向是 x y分别表示 我定义的是边的方向为x 如果是 Z 法向量normal是 XYZ.BasisX

        ' The y axis is built the same way as in the face overload, here turning about the
        ' chord-derived normal.
        Dim yAxisRotYangle As Autodesk.Revit.DB.Transform = Transform.CreateRotationAtPoint(sideFaceNormal, Math.PI / 2, sideFaceUv0Curve.GetEndPoint(0))

        Dim lineY As Autodesk.Revit.DB.Line = sideFaceLine.CreateTransformed(yAxisRotYangle)

        ' The offsets and tag follow the same rules as the face overload, so points from both
        ' overloads land in matching coordinates.
        Dim yTrans As Double = sideFaceUv0Curve.GetEndPoint(0).Z
        Dim xTrans As Double = sideFaceUv0Curve.GetEndPoint(0).X
        Dim xTransUef As String = "F"
        If Math.Abs(sideFaceUv0Curve.GetEndPoint(0).X - sideFaceUv0Curve.GetEndPoint(1).X) < PRECISION AndAlso Math.Abs(sideFaceUv0Curve.GetEndPoint(0).Y - sideFaceUv0Curve.GetEndPoint(1).Y) < PRECISION Then
            xTrans = sideFaceUv0Curve.GetEndPoint(0).Z
            xTransUef = "R"
        ElseIf Math.Abs(sideFaceUv0Curve.GetEndPoint(0).X - sideFaceUv0Curve.GetEndPoint(1).X) < PRECISION Then
            xTrans = sideFaceUv0Curve.GetEndPoint(0).Y
            xTransUef = "T"
        End If
        Dim outGraphs As New List(Of GraphicsBlock)
        For i As Integer = 0 To faceEdgesCurveArrList.Count - 1
#Region "后处理CurveArray才能构成一个闭合多边形"
            Dim curvesArr As Autodesk.Revit.DB.CurveArray = faceEdgesCurveArrList(i)
            If curvesArr Is Nothing Then Continue For
            '循环生成区域
            Dim crv As Autodesk.Revit.DB.Curve = Nothing
            Dim currentXYZPt As XYZ = Nothing
            Dim nextXYZPt As XYZ = Nothing
            Dim polyLines() As PolyLineBlock = Nothing
            Dim arcs() As ArcBlock = Nothing
            For j As Integer = 0 To curvesArr.Size - 1
                crv = curvesArr.Item(j)
                If crv Is Nothing Then Continue For
                ' Arcs get the same normal-driven endpoint ordering and millimetre radius as in
                ' the face overload.
                If TypeOf crv Is Arc Then
                    Dim arc As Arc = CType(crv, Arc)
                    Dim centerXyz As XYZ = arc.Center
                    Dim radius As Double = arc.Radius * 304.8
                    Dim CenterPtDbl As PointDouble = ConstructPointByXYZ(centerXyz, sideFaceLine, lineY, yTrans, xTrans, xTransUef) '将XYZ和polies放在表示三视图的对应的轴上
                    If Math.Abs(arc.Normal.X) > PRECISION Then
                        If arc.Normal.X > 0 Then
                            currentXYZPt = crv.GetEndPoint(0)
                            nextXYZPt = crv.GetEndPoint(1)
                        Else
                            currentXYZPt = crv.GetEndPoint(1)
                            nextXYZPt = crv.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arc.Normal.Y) > PRECISION Then
                        If arc.Normal.Y < 0 Then
                            currentXYZPt = crv.GetEndPoint(0)
                            nextXYZPt = crv.GetEndPoint(1)
                        Else
                            currentXYZPt = crv.GetEndPoint(1)
                            nextXYZPt = crv.GetEndPoint(0)
                        End If
                    End If
                    If Math.Abs(arc.Normal.Z) > PRECISION Then
                        If arc.Normal.Z > 0 Then
                            currentXYZPt = crv.GetEndPoint(0)
                            nextXYZPt = crv.GetEndPoint(1)
                        Else
                            currentXYZPt = crv.GetEndPoint(1)
                            nextXYZPt = crv.GetEndPoint(0)
                        End If
                    End If
                    Dim currentPtDbl As PointDouble = ConstructPointByXYZ(currentXYZPt, sideFaceLine, lineY, yTrans, xTrans, xTransUef)
                    Dim nextPtDbl As PointDouble = ConstructPointByXYZ(nextXYZPt, sideFaceLine, lineY, yTrans, xTrans, xTransUef)
                    Dim angleStart As Double = GraphicsMathLib.ComponentMath.GetLineAngle(currentPtDbl, CenterPtDbl)
                    Dim angleEnd As Double = GraphicsMathLib.ComponentMath.GetLineAngle(nextPtDbl, CenterPtDbl)
                    If arcs Is Nothing Then
                        ReDim arcs(0)
                    Else
                        ReDim Preserve arcs(arcs.Length)
                    End If
                    arcs(arcs.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy1(CenterPtDbl, radius, angleStart, angleEnd)
                Else
                    ' Non-arc curves again become two-point segments in stored endpoint order.
                    currentXYZPt = crv.GetEndPoint(0)
                    nextXYZPt = crv.GetEndPoint(1)
                    Dim currentPtDbl As PointDouble = ConstructPointByXYZ(currentXYZPt, sideFaceLine, lineY, yTrans, xTrans, xTransUef)
                    Dim nextPtDbl As PointDouble = ConstructPointByXYZ(nextXYZPt, sideFaceLine, lineY, yTrans, xTrans, xTransUef)
                    ' An empty projected point falls back to (0.01,0.01), as in the face overload.
                    If IsPtDblNothing(currentPtDbl) Then
                        currentPtDbl = New PointDouble(0.01, 0.01)
                    End If
                    If IsPtDblNothing(nextPtDbl) Then
                        nextPtDbl = New PointDouble(0.01, 0.01)
                    End If
                    If polyLines Is Nothing Then
                        ReDim polyLines(0)
                    Else
                        ReDim Preserve polyLines(polyLines.Length)
                    End If

                    polyLines(polyLines.Length - 1) = GraphicsMathLib.LayerObjectClass.ConstructGraphy(currentPtDbl, nextPtDbl)
                End If
            Next
            ' Failures and areas below 10 drop only the current loop, so the returned list can be
            ' empty while the input was not.
            Try
                Dim tmp As GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructAreaGraphy(polyLines, arcs)
                If tmp Is Nothing OrElse tmp.CalcArea < 10 Then Continue For '对于任何小切口不处理
                outGraphs.Add(tmp)
            Catch ex As Exception

            End Try
#End Region
        Next
        Return outGraphs
    End Function


#End Region
End Class
