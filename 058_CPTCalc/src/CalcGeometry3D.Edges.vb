Imports Autodesk.Revit.DB

' CalcGeometry3D's members that CalcGeometry2D (GetLowestTopestAreaGraphy, ConstructUserDefinedAreaGraphy ...) uses, and
' what they use, moved whole from CalcGeometry3D.TopFaceAndCurveArrays.vb, .SolidAndWallFaces, .AppointFaceAndLineArc and .Transform2DTo3DGraphyAndExtendSolid (left out with the rest of the group).
Partial Public Class CalcGeometry3D
    Public Shared Function GetAllTopBottomEdgeColCol(ByVal doc As Document, ByVal s As Solid) As Collection
        Dim eGeo As New Collection
        Dim listPlanarFace As List(Of PlanarFace) = GetAllTopBottomPlanarFacesList(s)
        For Each fFace As PlanarFace In listPlanarFace
            Dim edgeCol = CalcTransform.TransformCurveArrayToLineArcCollection(GetFaceEdgesToCurveArray(fFace))
            ' The result is a 1-based VB Collection holding one converted edge collection per
            ' face, in face order.
            eGeo.Add(edgeCol)
        Next
        Return eGeo
    End Function

    ''' <summary>
    ''' 获取新版结构布置钢筋的所有面边集合（包括弧线）
    ''' </summary>
    ''' <param name="doc">文件</param>
    ''' <param name="elm">元素</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllTopBottomEdgeColCol(ByVal doc As Document, ByVal elm As Element) As Collection
        Dim eGeo As New Collection
        Dim faces As FaceArray = GetAllTopBottomPlanarFaces(elm)
        For Each fFace As Face In faces
            Dim edgeCol = CalcTransform.TransformCurveArrayToLineArcCollection(GetFaceEdgesToCurveArray(fFace))
            eGeo.Add(edgeCol)
        Next
        Return eGeo
    End Function

    ''' <summary>
    ''' 获取image及elm的所有图边集合（包括弧线法）
    ''' 解决斜板的情况
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllTopBottomPlanarFaces(ByVal elem As Element) As FaceArray
        Dim retFaces As New FaceArray
        Dim faces As FaceArray = GetSolidsFaces(GetSolids(elem, False, ViewDetailLevel.Fine))
        For Each fFace As Face In faces
            ' This excludes faces whose normal Z is exactly zero and keeps normals within 60° of
            ' up or down, with the boundary admitted within PRECISION. A slab sloped 45° is kept,
            ' while a face tilted 70° is rejected.
            If fFace IsNot Nothing AndAlso TypeOf fFace Is PlanarFace AndAlso _
                (fFace.ComputeNormal(New UV(0.5, 0.5)).Z < 0.0 OrElse fFace.ComputeNormal(New UV(0.5, 0.5)).Z > 0.0) AndAlso
                (fFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) < Math.PI / 3 _
                        OrElse fFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) > Math.PI * 2 / 3 _
                        OrElse Math.Abs(fFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI / 3) < PRECISION _
                        OrElse Math.Abs(fFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI * 2 / 3) < PRECISION) Then  '上下立面
                retFaces.Append(fFace)
            End If
        Next
        Return retFaces
    End Function

    ''' <summary>
    ''' 获取标准钢筋的所有面边集合（包括弧线和直角方法）
    ''' 解决水平标准钢筋的情况
    ''' </summary>
    ''' <param name="doc">文件</param>
    ''' <param name="elm">元素</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllTopBottomPlanarFacesList(ByRef solid As Solid) As List(Of PlanarFace)
        Dim retListPlanarFaces As New List(Of PlanarFace)
        Dim faces As FaceArray = solid.Faces
        For Each fFace As Face In faces
            If Not fFace Is Nothing AndAlso TypeOf fFace Is PlanarFace AndAlso _
                (fFace.ComputeNormal(New UV(0.5, 0.5)).Z < 0.0 OrElse fFace.ComputeNormal(New UV(0.5, 0.5)).Z > 0.0) AndAlso
                (Math.Abs(fFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)) < PRECISION _
                        OrElse Math.Abs(fFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI) < PRECISION) Then  '上下立面
                retListPlanarFaces.Add(fFace)
            End If
        Next
        Return retListPlanarFaces
    End Function

    ''' <summary>
    ''' 获取面边界曲线组
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetFaceEdgesToCurveArray(face As Face) As CurveArray
        Dim res As New CurveArray
        Dim itr As EdgeArrayArrayIterator = face.EdgeLoops.ForwardIterator
        Do While itr.MoveNext
            If TypeOf (itr.Current) Is EdgeArray Then
                '将EdgeArray转化成CurveArray
                Dim eA As EdgeArray = itr.Current
                If eA IsNot Nothing Then
                    For Each e As Edge In eA
                        Dim c As Curve = e.AsCurve
                        res.Append(c)
                    Next
                End If
            End If
            ' Returns after the first loop that yields any curve, so later loops of the face are
            ' not included. A loop that yields nothing is passed over.
            If res.Size > 0 Then
                Return res
            End If
        Loop
        Return res
    End Function

    ''' <summary>
    ''' 获取面边界曲线组
    ''' </summary>
    ''' <returns>Line ,Arc,HermiteSpline</returns>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Shared Function GetFaceEdgesToLineArc(face As Face) As Collection
        Dim res As New Collection

        Dim itr As EdgeArrayArrayIterator = face.EdgeLoops.ForwardIterator
        Do While itr.MoveNext
            If TypeOf (itr.Current) Is EdgeArray Then
                '将EdgeArray转化成CurveArray
                Dim eA As EdgeArray = itr.Current
                If eA IsNot Nothing Then
                    For Each e As Edge In eA
                        Dim c As Curve = e.AsCurve
                        If TypeOf (c) Is Line Then
                            res.Add(CType(c, Line))
                        ElseIf TypeOf (c) Is Arc Then
                            res.Add(CType(c, Arc))
                        ElseIf TypeOf (c) Is HermiteSpline Then
                            res.Add(CType(c, HermiteSpline))
                        End If
                    Next
                End If
            End If
            ' Only the first loop that yields curves is kept, as in the curve array version. Edges
            ' of other curve types are left out, so that loop can come back with fewer edges than
            ' the face has.
            If res.Count > 0 Then
                Return res
            End If
        Loop
        Return res
    End Function

    Public Shared Function GetSolidsFaces(ByVal solids As Solid()) As FaceArray

        Dim faces As New FaceArray

        If solids Is Nothing OrElse solids.Length = 0 Then Return faces

        For Each s As Solid In solids

            If s Is Nothing OrElse s.Faces.Size = 0 Then Continue For

            For Each f As Face In s.Faces
                faces.Append(f)
            Next
        Next
        Return faces
    End Function

    Public Shared Sub GetBoundingBoxMaxMin(ByVal doc As Document, ByVal elem As Element, ByRef max As XYZ, ByRef min As XYZ)
        Dim bounding As BoundingBoxXYZ = Nothing
        If TypeOf (elem) Is Panel Then '面层
        Else
            ' For a model element OwnerViewId is invalid, GetElement returns Nothing, and the
            ' model-space box is read.
            bounding = elem.get_BoundingBox(doc.GetElement(elem.OwnerViewId))
        End If

        ' For a Panel, or an element with no box, max and min are left as the caller passed them.
        If Not bounding Is Nothing Then
            max = bounding.Max
            min = bounding.Min
        End If
    End Sub
End Class
