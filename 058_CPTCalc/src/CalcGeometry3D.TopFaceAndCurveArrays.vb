' Collects faces and edge loops from Revit element geometry for quantity calculation. The
' host-object helpers resolve the top-face references of floors, ceilings and roofs into faces.
' GetCuttingFace moves a linear element's location line or arc to the mid-height of its merged
' solid, then picks an end face or a side face from that solid. The directional helpers fetch
' element geometry with references and hand it to GetGeometryCurveArray, which walks solids and
' nested instances and calls GetFaceCurveArray. GetFaceCurveArray lets the first face whose normal
' points along the requested axis and sign supply the face and its edge array. Results come back
' through ByRef arguments, where an empty array or Nothing means no match.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.UI.Selection

Partial Public Class CalcGeometry3D
#Region "获取主体内表面"
    '获取结构楼面的顶面表面
    Public Shared Function GetHostObjectTopFace(ByVal elem As Element) As Face

        ' Only floors, ceilings, extrusion roofs and footprint roofs are examined, and any other
        ' element returns Nothing. Among the resolved top faces the largest by area wins. Because
        ' the comparison is strict, the first face found keeps its place on a tie.
        Dim outFace As Face = Nothing
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling _
            OrElse TypeOf elem Is ExtrusionRoof OrElse TypeOf elem Is FootPrintRoof Then
            Dim listRefer As List(Of Reference) = HostObjectUtils.GetTopFaces(TryCast(elem, HostObject))
            If listRefer IsNot Nothing AndAlso listRefer.Count > 0 Then
                For Each refer As Reference In listRefer
                    Dim face1 As Face = CType(elem.GetGeometryObjectFromReference(refer), Face)
                    If face1 IsNot Nothing Then
                        '取面积最大的面
                        If outFace Is Nothing Then
                            outFace = face1
                        Else
                            If outFace.Area < face1.Area Then
                                outFace = face1
                            End If
                        End If
                    End If
                Next
            End If
        End If
        Return outFace
    End Function

    '获取主体的上面所有面
    Public Shared Function GetHostObjectTopListFace(ByVal elem As Element) As List(Of Face)
        ' Uses the same type filter and reference resolution as GetHostObjectTopFace, but keeps
        ' every resolved top face in reference order. Unsupported elements or missing references
        ' give an empty list, not Nothing.
        Dim listFace As New List(Of Face)
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling _
            OrElse TypeOf elem Is ExtrusionRoof OrElse TypeOf elem Is FootPrintRoof Then
            Dim listRefer As List(Of Reference) = HostObjectUtils.GetTopFaces(TryCast(elem, HostObject))
            If listRefer IsNot Nothing AndAlso listRefer.Count > 0 Then
                For Each refer As Reference In listRefer
                    Dim face1 As Face = CType(elem.GetGeometryObjectFromReference(refer), Face)
                    If face1 IsNot Nothing Then
                        listFace.Add(face1)
                    End If
                Next
            End If
        End If
        Return listFace
    End Function
#End Region
    ''' <summary>
    ''' 获取切割的面
    ''' </summary>
    ''' <param name="elem"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCuttingFace(ByVal elem As Element) As Face
        Dim outFace As Face = Nothing
        ' Only elements placed by a line or an arc are handled. Point-based elements, other curve
        ' types and elements without a location return Nothing.
        If elem.Location Is Nothing OrElse TypeOf elem.Location Is LocationCurve = False Then
            Return outFace
        End If
        Dim lineCurve As Curve = TryCast(elem.Location, LocationCurve).Curve
        If (TypeOf lineCurve Is Line) = False AndAlso (TypeOf lineCurve Is Arc) = False Then
            Return outFace
        End If

        Dim outFace2 As Face = Nothing


        ' All fine-detail solids are merged into one body so faces are searched on a single solid.
        ' If there are no solids or the union yields nothing, the result is Nothing.
        Dim Solids() As Solid = GetSolids(elem, False, ViewDetailLevel.Fine)
        Dim cuttingSolid As Solid = Nothing
        If Solids IsNot Nothing Then
            cuttingSolid = Intersect.GetUnionSolid(Solids)
        End If
        If cuttingSolid Is Nothing Then
            Return outFace
        End If
        '35.修正如遇到异性钢结构的情况获取面出现变形的问题
        Dim boundXYZ As BoundingBoxXYZ = cuttingSolid.GetBoundingBox()
        ' zz is the Z of the bounding-box centre, mapped through the box transform into model
        ' coordinates. For example, a box from Z 0 to 3 with an identity transform gives 1.5.
        Dim zz As Double = boundXYZ.Transform.OfPoint(boundXYZ.Min.Add(boundXYZ.Max).Divide(2)).Z

        Dim pt2 As XYZ = lineCurve.GetEndPoint(0)
        ' The midpoint is the third point needed to rebuild an arc. Evaluate with True treats 0.5
        ' as a normalized parameter, so the point lies halfway along the curve.
        Dim pt1 As XYZ = lineCurve.Evaluate(0.5, True)
        Dim pt3 As XYZ = lineCurve.GetEndPoint(1)

        ' Moving all three points to zz runs the location curve through the middle of the solid,
        ' so it can meet the solid's faces even when the location sits at the top or bottom.
        pt2 = New XYZ(pt2.X, pt2.Y, zz)
        pt1 = New XYZ(pt1.X, pt1.Y, zz)
        pt3 = New XYZ(pt3.X, pt3.Y, zz)

        If TypeOf lineCurve Is Line Then
            lineCurve = Line.CreateBound(pt2, pt3)
        Else
            lineCurve = Arc.Create(pt2, pt3, pt1)
        End If
        ' Unbounding turns a line into an infinite line and an arc into its full circle. This lets
        ' the intersection test reach faces beyond the curve's ends, such as end faces.
        lineCurve.MakeUnbound()
        Dim fx As Face
        '取基点在曲面投影上的面
        For Each fx In cuttingSolid.Faces
            If TypeOf fx Is PlanarFace Then
                Dim psface As PlanarFace = CType(fx, PlanarFace)
                Dim Normal As XYZ = psface.ComputeNormal(New UV(0.5, 0.5))
                ' A face qualifies when the curve meets it, or when either moved end point lies
                ' closer than 2 to it.
                If IsCurveFaceIntersect(lineCurve, psface) OrElse CalcPointToFaceDistance(CType(psface, PlanarFace), pt2) < 2 _
                    OrElse CalcPointToFaceDistance(CType(psface, PlanarFace), pt3) < 2 Then
                    If TypeOf lineCurve Is Line Then
                        ' For a line, a vertical face is only remembered as a fallback, and the
                        ' last one met overwrites earlier ones. A face whose normal is parallel or
                        ' opposite to the line direction is taken at once and ends the search.
                        If Math.Abs(Normal.Z) < PRECISION Then
                            outFace2 = fx
                        End If
                        If (Math.Abs(Normal.AngleTo(CType(lineCurve, Line).Direction)) < PRECISION _
                            OrElse Math.Abs(Normal.AngleTo(CType(lineCurve, Line).Direction) - Math.PI) < PRECISION) Then
                            outFace = fx
                            Exit For
                        End If
                    ElseIf TypeOf lineCurve Is Arc Then
                        ' For an arc no direction test is made, so the first qualifying face with
                        ' a horizontal normal is returned.
                        If Math.Abs(Normal.Z) < PRECISION Then
                            outFace = fx
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        '19.修正获取面不准的问题
        If outFace Is Nothing Then
            ' When no direct match was found, the remembered vertical face is used instead. The
            ' result stays Nothing if neither was found.
            outFace = outFace2
        End If
        Return outFace
    End Function

#Region "获取Solid左侧相关方法"
    ''' <summary>
    ''' 获取左侧面的面积(平方毫米)
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLeftSideArea(ByVal doc As Document, ByVal app As Application, ByVal elm As Element, isStander As Boolean) As Double
        Dim option1 As New Options With {.ComputeReferences = True}
        Dim geoElem As GeometryElement = elm.Geometry(option1)
        If geoElem Is Nothing Then
            Return 0
        End If
        '获得Solid中面数值最小的因素(假定X轴方向为左右)
        Dim face1 As Face = Nothing
        Dim retArea As Double = 0 '面积
        ' Asking for X with IsPositive False selects the first face whose normal points toward
        ' negative X, or exactly -X when isStander is set. Only the face is kept here; the edge
        ' array is not used.
        GetGeometryCurveArray(geoElem, XYZDirection.X, False, isStander, Nothing, face1)
        If face1 IsNot Nothing Then
            ' Area comes back in square feet, and multiplying by (12 × 25.4)² = 92903.04 gives
            ' square millimetres. For example, 0.5 sq ft becomes 46451.52 mm². The result stays 0
            ' when no face matched.
            retArea = face1.Area * 12 * 25.4 * 12 * 25.4
        End If
        Return retArea
    End Function
#End Region
#Region "获取Solid上下面的所有边"

    ''' <summary>
    ''' 获取场布的所有面边集合（包括弧线和直角方法）
    ''' 解决水平场布的情况
    ''' </summary>
    ''' <param name="doc">文件</param>
    ''' <param name="elm">元素</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllTopBottomPlanarFacesList(ByRef elem As Element) As List(Of PlanarFace)
        Dim retListPlanarFaces As New List(Of PlanarFace)
        ' Faces are gathered from every fine-detail solid of the element.
        Dim faces As FaceArray = GetSolidsFaces(GetSolids(elem, False, ViewDetailLevel.Fine))
        For Each fFace As Face In faces
            ' Keeps planar faces whose normal at the face's parametric centre points straight up
            ' or straight down within PRECISION, so top and bottom faces are both returned. The
            ' nonzero-Z test drops vertical faces before the angle is measured, and the angle test
            ' drops sloped ones.
            If fFace IsNot Nothing AndAlso TypeOf fFace Is PlanarFace AndAlso _
                (fFace.ComputeNormal(New UV(0.5, 0.5)).Z < 0.0 OrElse fFace.ComputeNormal(New UV(0.5, 0.5)).Z > 0.0) AndAlso
                (Math.Abs(fFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ)) < PRECISION _
                        OrElse Math.Abs(fFace.ComputeNormal(New UV(0.5, 0.5)).AngleTo(XYZ.BasisZ) - Math.PI) < PRECISION) Then  '上下立面
                retListPlanarFaces.Add(fFace)
            End If
        Next
        Return retListPlanarFaces
    End Function

#End Region
#Region "获取所有面的curveArray"
    ''' <summary>
    ''' 获取所有面的curveArray
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetRightCurveArray(ByVal doc As Document, ByVal app As Application, ByVal elm As Element, ByVal isStander As Boolean) As CurveArray
        Dim retCurveArray As New CurveArray
        Dim option1 As New Options With {.ComputeReferences = True}
        Dim geoElem As GeometryElement = elm.Geometry(option1)
        If geoElem Is Nothing Then
            Return retCurveArray
        End If
        ' Right side means the first face with a normal toward positive X. Only its edges are
        ' returned and the face itself is discarded.
        GetGeometryCurveArray(geoElem, XYZDirection.X, True, isStander, retCurveArray, Nothing)
        Return retCurveArray
    End Function
    ''' <summary>
    ''' 获取所有面的curveArray
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetLeftCurveArray(ByVal doc As Document, ByVal app As Application, ByVal elm As Element, ByVal isStander As Boolean) As CurveArray
        Dim retCurveArray As New CurveArray
        Dim option1 As New Options With {.ComputeReferences = True}
        Dim geoElem As GeometryElement = elm.Geometry(option1)
        If geoElem Is Nothing Then
            Return retCurveArray
        End If
        ' Left side means the first face with a normal toward negative X, returning only its
        ' edges.
        GetGeometryCurveArray(geoElem, XYZDirection.X, False, isStander, retCurveArray, Nothing)
        Return retCurveArray
    End Function
    ''' <summary>
    ''' 获取所有面的curveArray(上)
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetTopCurveArray(ByVal doc As Document, ByVal app As Application, ByVal elm As Element, ByVal isStander As Boolean, ByRef topFace As Face) As CurveArray
        Dim retCurveArray As New CurveArray
        Dim option1 As New Options With {.ComputeReferences = True}
        Dim geoElem As GeometryElement = elm.Geometry(option1)
        If geoElem Is Nothing Then
            Return retCurveArray
        End If
        ' Top means a normal toward +Z. The matching planar face is also handed back through
        ' topFace, which keeps its incoming value if nothing matches.
        GetGeometryCurveArray(geoElem, XYZDirection.Z, True, isStander, retCurveArray, topFace)
        Return retCurveArray
    End Function
    ''' <summary>
    ''' 获取所有面的curveArray(下)
    ''' </summary>
    ''' <param name="doc"></param>
    ''' <param name="app"></param>
    ''' <param name="elm"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetBottomCurveArray(ByVal doc As Document, ByVal app As Application, ByVal elm As Element, ByVal isStander As Boolean, ByRef bottomFace As Face) As CurveArray
        Dim retCurveArray As New CurveArray
        Dim option1 As New Options With {.ComputeReferences = True}
        Dim geoElem As GeometryElement = elm.Geometry(option1)
        If geoElem Is Nothing Then
            Return retCurveArray
        End If
        ' Bottom means a normal toward -Z, with the face handed back through bottomFace under the
        ' same rule as the top variant.
        GetGeometryCurveArray(geoElem, XYZDirection.Z, False, isStander, retCurveArray, bottomFace)
        Return retCurveArray
    End Function

    ''' <summary>
    ''' 获取所需的curveArray
    ''' </summary>
    ''' <param name="geoElem"></param>
    ''' <param name="IsPositive">True代表sign为1的y轴方向</param>
    ''' <param name="retriveCurveArr"></param>
    ''' <remarks></remarks>
    Public Shared Sub GetGeometryCurveArray(ByVal geoElem As GeometryElement, ByVal dict As XYZDirection, ByVal IsPositive As Boolean, ByVal isStander As Boolean, ByRef retriveCurveArr As CurveArray, ByRef retriveFace As Face)
        ' This Sub takes the axis before the sign, while GetFaceCurveArray takes the sign first,
        ' so keep the argument order when changing either. The walk stops as soon as a solid
        ' yields a non-empty edge array.
        For Each geoObj As GeometryObject In geoElem
            If TypeOf geoObj Is Solid Then
                GetFaceCurveArray(TryCast(geoObj, Solid), IsPositive, dict, isStander, retriveCurveArr, retriveFace)
                If Not retriveCurveArr Is Nothing AndAlso retriveCurveArr.Size > 0 Then
                    Exit For
                End If
            ElseIf TypeOf geoObj Is GeometryInstance Then
                ' Instances are searched recursively. GetInstanceGeometry returns their geometry
                ' already transformed, so returned faces and edges are in model coordinates.
                GetGeometryCurveArray(TryCast(geoObj, GeometryInstance).GetInstanceGeometry(), dict, IsPositive, isStander, retriveCurveArr, retriveFace)
            End If
        Next
    End Sub
    ''' <summary>
    ''' 获取(平面:指定方向上最大值的面)/(曲面:第一个面)的CurveArrayArray
    ''' </summary>
    ''' <param name="solid"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Sub GetFaceCurveArray(ByVal solid As Solid, ByVal IsPositive As Boolean, ByVal dict As XYZDirection, ByVal isStander As Boolean, ByRef retriveCurveArr As CurveArray, ByRef retriveFace As Face)
        If solid Is Nothing Then
            Exit Sub
        End If
        '1.确定主方向
        Dim faceSize As FaceArrayIterator = solid.Faces.ForwardIterator()
        ' Faces are scanned in the solid's own order, and the first match wins rather than the
        ' face with the largest component.
        While faceSize.MoveNext()
            Dim faceSolid As Face = CType(faceSize.Current, Face)
            If TypeOf faceSolid Is PlanarFace Then '为平行面
                Dim planeFace As PlanarFace = TryCast(faceSolid, PlanarFace)
                Dim value1 As Double = GetPlanarFaceDirectionValue(planeFace, dict)
                If IsPositive Then
                    If isStander Then '如果为标准图，则value=1
                        ' Standard mode demands a normal exactly along the axis within 0.0001.
                        ' Non-standard mode accepts any component above 0.0001 with the right
                        ' sign. For example, a normal (0.6, 0, 0.8) tested on Z gives 0.8, which
                        ' standard mode rejects and non-standard mode accepts.
                        If Math.Abs(value1 - 1) < 0.0001 Then
                            retriveFace = planeFace
                            retriveCurveArr = GetFaceEdgesToCurveArray(planeFace)
                        End If
                    Else
                        If Math.Abs(value1) > 0.0001 AndAlso value1 > 0.0 Then
                            retriveFace = planeFace
                            retriveCurveArr = GetFaceEdgesToCurveArray(planeFace)
                        End If
                    End If
                Else
                    If isStander Then '如果为标准图，则value=-1
                        If Math.Abs(value1 + 1) < 0.0001 Then
                            retriveFace = planeFace
                            retriveCurveArr = GetFaceEdgesToCurveArray(planeFace)
                        End If
                    Else
                        If Math.Abs(value1) > 0.0001 AndAlso value1 < 0.0 Then
                            retriveFace = planeFace
                            retriveCurveArr = GetFaceEdgesToCurveArray(planeFace)
                        End If
                    End If
                End If
                ' The face is stored before this check. A face whose edges produce an empty array
                ' therefore still leaves retriveFace set while the scan goes on.
                If Not retriveCurveArr Is Nothing AndAlso retriveCurveArr.Size > 0 Then
                    Exit While
                End If
            ElseIf TypeOf faceSolid Is RuledFace Then '为曲面
                Dim rulefaces As RuledFace = TryCast(faceSolid, RuledFace)
                ' A ruled face is taken regardless of axis or sign, and retriveFace is not updated
                ' for it. So a ruled face met before any matching planar face supplies the edges.
                retriveCurveArr = GetFaceEdgesToCurveArray(rulefaces)
                If Not retriveCurveArr Is Nothing AndAlso retriveCurveArr.Size > 0 Then
                    Exit While
                End If
            End If
        End While
    End Sub

    '获取平面法向在dict方向上的分量值
    Public Shared Function GetPlanarFaceDirectionValue(ByVal pf As PlanarFace, ByVal dict As XYZDirection) As Double
        ' A planar face has the same normal everywhere, so sampling at UV (0.5, 0.5) gives the
        ' face normal. A Nothing normal or an unlisted axis yields 0, which none of the sign tests
        ' accept.
        Dim normalDirection As XYZ = pf.ComputeNormal(New UV(0.5, 0.5))
        If normalDirection Is Nothing Then
            Return 0
        End If
        Dim retValue As Double = 0
        Select Case dict
            Case XYZDirection.X
                retValue = normalDirection.X
            Case XYZDirection.Y
                retValue = normalDirection.Y
            Case XYZDirection.Z
                retValue = normalDirection.Z
        End Select
        Return retValue
    End Function
#End Region

End Class
