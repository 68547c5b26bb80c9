' Provides geometry helpers for a Revit add-in: projecting points and curves onto planes and
' faces, comparing and rebuilding curves, and collecting faces, edges and vertices from element
' geometry. Curves are usually rebuilt from three samples (both ends and the parameter midpoint).
' A Line becomes a new Line, and an Arc, or sometimes a HermiteSpline, becomes an Arc through
' those three points. Face collection starts at GetFaceFromElement, which reads geometry with
' references computed and passes it to GetFaceFromGeometryElement. That routine sorts solids from
' family instances and relies on the symbol and instance walkers plus GetPlanFaceFormSolid for the
' normal-direction filter. The methods share no state apart from the PRECISION constant.
Imports Autodesk.Revit.ApplicationServices
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices
Imports System.Math
Imports RevitGeometryLib
Imports RevitLibIxreVik
Imports AdWin
Imports Autodesk.Revit.UI.Events
Imports Autodesk.Revit
''' <summary>
''' All members are shared except GetSimilarPoints and GetGeometryObjectVertex, which are private
''' instance methods and so need an instance of this class.
''' </summary>
Public Class RevitGeometryClass
    ''' <summary>
    ''' Distance tolerance, in Revit internal length units, below which IsSameXYZ treats two points
    ''' as one.
    ''' </summary>
    Friend Const PRECISION As Double = 0.00001

    ''' <summary>
    ''' 获取垂直向下的向量
    ''' </summary>
    ''' <param name="m_doc"></param>
    ''' <param name="cur"></param>
    ''' <returns></returns>
    Public Shared Function liverticalne(m_doc As Document, cur As Curve) As XYZ
        ' Gives a unit vector at right angles to the curve within the active view. Curves parallel
        ' to the view's right direction get the view's up direction as is.
        Dim directYxz As XYZ
        ' The reference Line runs from RightDirection to its negative, so only its direction
        ' matters. Arcs never match it because IsParallelLine first compares curve types.
        If RevitGeometryClass.IsParallelLine(cur, Autodesk.Revit.DB.Line.CreateBound(m_doc.ActiveView.RightDirection, m_doc.ActiveView.RightDirection * -1)) Then
            directYxz = m_doc.ActiveView.UpDirection
        Else
            ' Shifts a copy of the curve one unit along the view's right direction. The closest
            ' point on that copy to the original midpoint then lies off to the side of the curve.
            Dim liv8 As Curve = cur.CreateTransformed(Autodesk.Revit.DB.Transform.CreateTranslation(m_doc.ActiveView.RightDirection))
            ' Subtracts that projected point from the midpoint and normalizes. For a vertical line
            ' (0,0,0)-(0,10,0) with right (1,0,0), the copy lies at x=1 and the midpoint (0,5,0)
            ' projects to (1,5,0), so the result is (-1,0,0).
            directYxz = cur.Evaluate(0.5, True).Subtract(liv8.Project(cur.Evaluate(0.5, True)).XYZPoint).Normalize()
        End If

        Return directYxz
    End Function


    ''' <summary>
    ''' 判断两条线是否平行
    ''' </summary>
    ''' <param name="curve1">线1</param>
    ''' <param name="curve2">线2</param>
    ''' <returns></returns>
    Public Shared Function IsParallelLine(curve1 As Curve, curve2 As Curve) As Boolean
        ' Curves of different runtime types are never reported as parallel, so a Line and an Arc
        ' always return False.
        If curve1.GetType().ToString() <> curve2.GetType().ToString() Then
            Return False
        End If

        If TypeOf curve1 Is Line Then
            Dim vectLine1 As XYZ = (curve1.GetEndPoint(1) - curve1.GetEndPoint(0))
            Dim vectLine2 As XYZ = (curve2.GetEndPoint(1) - curve2.GetEndPoint(0))
            ' Lines count as parallel whether they point the same way (angle 0) or opposite ways
            ' (angle π), as judged by GeometryGraphy.double_equals.
            If GeometryGraphy.double_equals(vectLine1.AngleTo(vectLine2), 0) OrElse GeometryGraphy.double_equals(vectLine1.AngleTo(vectLine2), Math.PI) Then
                Return True
            End If
        ElseIf TypeOf curve1 Is Arc Then
            Dim arc1 As Arc = CType(curve1, Arc)
            Dim arc2 As Arc = CType(curve2, Arc)
            ' For arcs, being "parallel" means being concentric: the centers coincide under
            ' RevitClass.IsSameXYZ. Radius and plane are not compared.
            If RevitClass.IsSameXYZ(arc1.Center, arc2.Center) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' 相似三角形对应的点
    ''' </summary>
    ''' <param name="line1Pt1"></param>
    ''' <param name="line1Pt2"></param>
    ''' <param name="line2Pt1"></param>
    ''' <param name="line2Pt2"></param>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    Private Function GetSimilarPoints(line1Pt1 As XYZ, line1Pt2 As XYZ, line2Pt1 As XYZ, line2Pt2 As XYZ, pt As XYZ) As XYZ
        Dim vect1 As XYZ = line1Pt2 - line1Pt1
        Dim vect2 As XYZ = line2Pt2 - line2Pt1
        Dim tempPt1 As XYZ = Nothing
        If vect1.DotProduct(vect2) > 0 Then
            tempPt1 = line2Pt1
        Else
            tempPt1 = line2Pt2
            vect2 = line2Pt1 - line2Pt2
        End If
        Dim distance1 As Double
        ' The ratio uses straight distances from line1Pt1. For the example above, with pt (2,0,0),
        ' the ratio is 0.2, and 0.2 times the length 5 along (0,1,0) gives (0,1,0).
        distance1 = line1Pt1.DistanceTo(pt) / line1Pt1.DistanceTo(line1Pt2)
        Dim distance2 = line2Pt1.DistanceTo(line2Pt2) * distance1 * vect2.Normalize()
        Return tempPt1 + distance2
    End Function

    ''' <summary>
    ''' 获取几何形体点集合
    ''' </summary>
    ''' <param name="geometryObj">几何形体</param>
    ''' <param name="listVertex">点集合</param>
    ''' <remarks></remarks>
    Private Sub GetGeometryObjectVertex(geometryObj As GeometryObject, ByRef listVertex As List(Of XYZ))
        ' Appends to the caller's list without clearing it. Edges that meet at a corner each add
        ' their own endpoints, so shared corners appear more than once.
        If geometryObj Is Nothing Then Return
        If TypeOf geometryObj Is Solid Then '实体
            Dim geoSolid As Solid = TryCast(geometryObj, Solid)
            If geoSolid.Faces.Size > 0 Then
                For Each geoFace As Face In geoSolid.Faces
                    Dim curveLoops As List(Of CurveLoop) = geoFace.GetEdgesAsCurveLoops()
                    For Each curveLoop As CurveLoop In curveLoops
                        For Each curve As Curve In curveLoop
                            ' Lines give their two endpoints; arcs also give their parameter
                            ' midpoint. Other curve types add nothing.
                            If TypeOf curve Is Line Then
                                listVertex.Add(curve.GetEndPoint(0))
                                listVertex.Add(curve.GetEndPoint(1))
                            ElseIf TypeOf curve Is Arc Then
                                listVertex.Add(curve.GetEndPoint(0))
                                listVertex.Add(curve.Evaluate(0.5, True))
                                listVertex.Add(curve.GetEndPoint(1))
                            End If
                        Next
                    Next
                Next
            End If
        ElseIf TypeOf geometryObj Is GeometryInstance Then '几何实例，门窗等非系统族
            Dim geometryInstance As GeometryInstance = TryCast(geometryObj, GeometryInstance)
            ' Nested instances recurse through their transformed geometry, so the points come out
            ' in model coordinates.
            Dim geoEles As GeometryElement = geometryInstance.GetInstanceGeometry()
            For Each insGeo As GeometryObject In geoEles
                GetGeometryObjectVertex(insGeo, listVertex)
            Next
        End If
    End Sub
    ''' <summary>
    ''' 计算向量
    ''' </summary>
    ''' <param name="targetXyz">目标点</param>
    ''' <param name="nowXyz">当前点</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CalculationVector(targetXyz As XYZ, nowXyz As XYZ) As XYZ
        ' Equals targetXyz minus nowXyz: the vector that points from the current point to the
        ' target.
        Dim cVector As New XYZ(targetXyz.X - nowXyz.X, targetXyz.Y - nowXyz.Y, targetXyz.Z - nowXyz.Z)
        Return cVector
    End Function

    ''' <summary>
    ''' 线投影到直面上
    ''' </summary>
    ''' <param name="curve">线</param>
    ''' <param name="face">平面</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CurveProjectFace(curve As Curve, face As Face) As Curve
        Dim tempcurve As Curve = Nothing
        ' A non-null Plane from RevitVersionClass.GetSurface means the face is planar. Otherwise
        ' the method falls back to CurveOnFace, which uses face projection instead.
        Dim geomPlane As Plane = RevitVersionClass.GetSurface(face)
        If geomPlane IsNot Nothing Then
            Dim zpt1 As Double, zpt2 As Double, zpt3 As Double
            ' Solves the plane equation for Z at the point's X and Y, so each point moves straight
            ' along Z onto the plane. This divides by Normal.Z, so the plane must not be vertical.
            zpt1 = geomPlane.Origin.Z - (geomPlane.Normal.X * (curve.GetEndPoint(0).X - geomPlane.Origin.X) + geomPlane.Normal.Y * (curve.GetEndPoint(0).Y - geomPlane.Origin.Y)) / geomPlane.Normal.Z
            zpt2 = geomPlane.Origin.Z - (geomPlane.Normal.X * (curve.GetEndPoint(1).X - geomPlane.Origin.X) + geomPlane.Normal.Y * (curve.GetEndPoint(1).Y - geomPlane.Origin.Y)) / geomPlane.Normal.Z
            Dim arcave As XYZ = curve.Evaluate(0.5, True)
            zpt3 = geomPlane.Origin.Z - (geomPlane.Normal.X * (arcave.X - geomPlane.Origin.X) + geomPlane.Normal.Y * (arcave.Y - geomPlane.Origin.Y)) / geomPlane.Normal.Z
            Dim Pt1 As New XYZ(curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, zpt1)
            Dim Pt2 As New XYZ(curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, zpt2)
            Dim Pt3 As New XYZ(arcave.X, arcave.Y, zpt3)
            ' Curve types other than Line, Arc and HermiteSpline yield Nothing. A HermiteSpline is
            ' replaced by the Arc through its ends and midpoint.
            If TypeOf curve Is Line Then
                tempcurve = Line.CreateBound(Pt1, Pt2)
            ElseIf TypeOf curve Is Arc OrElse TypeOf curve Is HermiteSpline Then
                tempcurve = Arc.Create(Pt1, Pt2, Pt3)
            End If
        Else
            tempcurve = RevitGeometryClass.CurveOnFace(curve, face)
        End If
        Return tempcurve
    End Function

    ''' <summary>
    ''' 直线在面上
    ''' </summary>
    ''' <param name="curve">线</param>
    ''' <param name="plan">面</param>
    ''' <returns></returns>
    Public Shared Function CurveOnFace(curve As Curve, plan As Face) As Curve
        Dim pt1 As XYZ = curve.GetEndPoint(0)
        Dim pt2 As XYZ = curve.GetEndPoint(1)
        Dim pt3 As XYZ = curve.Evaluate(0.5, True)
        Dim rtz1 As IntersectionResult = Nothing
        ' Face.Project returns Nothing when the point has no projection onto the face. In that
        ' case the original curve is returned unchanged rather than partly projected.
        rtz1 = plan.Project(pt1)
        If rtz1 Is Nothing Then
            Return curve
        End If
        Dim rtz2 As IntersectionResult = plan.Project(pt2)
        If rtz2 Is Nothing Then
            Return curve
        End If
        Dim rtz3 As IntersectionResult = plan.Project(pt3)
        If rtz3 Is Nothing Then
            Return curve
        End If
        pt1 = rtz1.XYZPoint
        pt2 = rtz2.XYZPoint
        pt3 = rtz3.XYZPoint
        ' Reassigns only the local parameter. Curve types other than Line, Arc and HermiteSpline
        ' come back as the original curve, even after all three projections succeed.
        If TypeOf curve Is Line Then
            curve = Line.CreateBound(pt1, pt2)
        ElseIf TypeOf curve Is Arc OrElse TypeOf curve Is HermiteSpline Then
            curve = Arc.Create(pt1, pt2, pt3)
        End If
        Return curve
    End Function
    ''' <summary>
    ''' 直线投影到平面上
    ''' </summary>
    ''' <param name="plane">平面</param>
    ''' <param name="curve">直线</param>
    ''' <returns></returns>
    Public Shared Function ProjectLineOntoPlane(plane As Plane, curve As Curve) As Curve
        ' Builds a frame whose axes are the plane's X, Y and normal vectors, with the plane's
        ' origin as its origin. The inverse takes model points into that frame.
        Dim tf As Transform = Transform.Identity
        tf.BasisX = plane.XVec
        tf.BasisY = plane.YVec
        tf.BasisZ = plane.Normal
        tf.Origin = plane.Origin
        Dim tfPt0 As XYZ = tf.Inverse.OfPoint(curve.GetEndPoint(0))
        ' Zeroing the local Z drops the component along the normal, and mapping back gives the
        ' orthogonal projection. For example, local (2,3,7) becomes (2,3,0) on the plane.
        tfPt0 = New XYZ(tfPt0.X, tfPt0.Y, 0)
        Dim ptStart As XYZ = tf.OfPoint(tfPt0)
        Dim tfPt1 As XYZ = tf.Inverse.OfPoint(curve.GetEndPoint(1))
        tfPt1 = New XYZ(tfPt1.X, tfPt1.Y, 0)
        Dim ptEnd As XYZ = tf.OfPoint(tfPt1)
        Dim tfPt2 As XYZ = tf.Inverse.OfPoint(curve.Evaluate(0.5, True))
        tfPt2 = New XYZ(tfPt2.X, tfPt2.Y, 0)
        Dim Pt3 As XYZ = tf.OfPoint(tfPt2)
        Dim curve2d As Curve = Nothing
        ' Other curve types return Nothing.
        If TypeOf curve Is Line Then
            curve2d = Line.CreateBound(ptStart, ptEnd)
        ElseIf TypeOf curve Is Arc OrElse TypeOf curve Is HermiteSpline Then
            curve2d = Arc.Create(ptStart, ptEnd, Pt3)
        End If
        Return curve2d
    End Function
    ''' <summary>
    ''' 获取element的两个对面
    ''' </summary>
    ''' <param name="elem">构件</param>
    ''' <param name="faceDirection"></param>
    ''' <returns></returns>
    Public Shared Function GetFaceFromElement(elem As Element, faceDirection As String) As Dictionary(Of Reference, PlanarFace)
        Dim geoOptions As Options = New Options()
        ' References must be computed, because faces are keyed by their Reference; faces without
        ' one are skipped in GetPlanFaceFormSolid. Non-visible objects are included so hidden
        ' solids also count.
        geoOptions.ComputeReferences = True
        geoOptions.DetailLevel = ViewDetailLevel.Fine
        geoOptions.IncludeNonVisibleObjects = True
        Dim geoElem As GeometryElement = elem.get_Geometry(geoOptions)
        Dim dic As New Dictionary(Of Reference, PlanarFace)

        GetFaceFromGeometryElement(geoElem, dic, faceDirection)
        Return dic
    End Function

    ''' <summary>
    ''' 从GeometryElement中抽取面
    ''' </summary>
    ''' <param name="geoElem">GeometryElement</param>
    ''' <param name="dic">获取的面集合</param>
    ''' <param name="faceDirection">需要获取的面方向</param>
    Public Shared Sub GetFaceFromGeometryElement(geoElem As GeometryElement, ByRef dic As Dictionary(Of Reference, PlanarFace), faceDirection As String)
        Dim tempDic As List(Of PlanarFace) = New List(Of PlanarFace)()
        ' The caller's dictionary is filled, not replaced. Dictionary.Add throws if the same
        ' Reference is met twice.
        For Each geoObject As GeometryObject In geoElem
            If TypeOf geoObject Is Solid Then '实体
                Dim geoSolid As Solid = TryCast(geoObject, Solid)
                Dim planarFaces As List(Of PlanarFace) = GetPlanFaceFormSolid(geoSolid, faceDirection)

                For Each pf As PlanarFace In planarFaces
                    dic.Add(pf.Reference, pf)
                Next
            ElseIf TypeOf geoObject Is GeometryInstance '几何实例，门窗等非系统族
                Dim geoIns As GeometryInstance = TryCast(geoObject, GeometryInstance)
                ' Symbol-geometry faces supply the Reference keys, while the matching
                ' instance-geometry faces supply the transformed coordinates stored as values.
                Dim geoEleInSym As GeometryElement = geoIns.GetSymbolGeometry() '族定义
                Dim pfInSymList As List(Of PlanarFace) = GetPlanarFaceFromSymbolGeometry(geoEleInSym, faceDirection)
                If pfInSymList.Count = 0 Then
                    Continue For
                End If
                Dim geoEleInIns As GeometryElement = geoIns.GetInstanceGeometry() '族实例变换之后的几何形体
                Dim pfInInsList As List(Of PlanarFace) = GetPlanarFaceFromInstanceGeometry(geoEleInIns, faceDirection)
                ' Pairing works by index alone, so both walks must return the same number of faces
                ' in the same order. When the counts differ, the whole instance is skipped.
                If pfInInsList.Count <> pfInSymList.Count Then
                    Continue For
                End If
                For i = 0 To pfInSymList.Count - 1
                    dic.Add(pfInSymList(i).Reference, pfInInsList(i))
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' 从symbol获取平面
    ''' </summary>
    ''' <param name="geoElem"></param>
    ''' <param name="faceDirection"></param>
    ''' <returns></returns>
    Public Shared Function GetPlanarFaceFromSymbolGeometry(geoElem As GeometryElement, faceDirection As String) As List(Of PlanarFace)
        Dim findPlanarFace As List(Of PlanarFace) = New List(Of PlanarFace)()

        For Each geoObject As GeometryObject In geoElem
            If TypeOf geoObject Is Solid Then '实体
                Dim geoSolid As Solid = TryCast(geoObject, Solid)
                Dim planarFaces As List(Of PlanarFace) = GetPlanFaceFormSolid(geoSolid, faceDirection)

                findPlanarFace.AddRange(planarFaces)
            ElseIf TypeOf geoObject Is GeometryInstance '几何实例，门窗等非系统族
                Dim geoIns As GeometryInstance = TryCast(geoObject, GeometryInstance)
                Dim geoEleInSym As GeometryElement = geoIns.GetSymbolGeometry() '族定义

                ' Nested instances recurse through their symbol geometry, so every face returned
                ' is in family coordinates.
                Dim pfInSymList As List(Of PlanarFace) = GetPlanarFaceFromSymbolGeometry(geoEleInSym, faceDirection)
                If pfInSymList.Count = 0 Then
                    Continue For
                End If
                findPlanarFace.AddRange(pfInSymList)
            End If
        Next
        Return findPlanarFace
    End Function

    ''' <summary>
    ''' 从InstanceGeometry中抽取面
    ''' 还有缺陷，当实体中含有多个面满足高度要求时，该函数不知道该返回哪个面。
    ''' </summary>
    ''' <param name="geoElem">族实例变换之后的几何形体</param>
    ''' <param name="faceDirection">需要获取的面方向</param>
    ''' <returns>获取的面集合</returns>
    Public Shared Function GetPlanarFaceFromInstanceGeometry(geoElem As GeometryElement, faceDirection As String) As List(Of PlanarFace)
        Dim findPlanarFace As List(Of PlanarFace) = New List(Of PlanarFace)()

        For Each geoObject In geoElem
            If TypeOf geoObject Is Solid Then '实体
                Dim geoSolid As Solid = TryCast(geoObject, Solid)
                ' Mirrors the symbol walker but recurses through GetInstanceGeometry, so the faces
                ' are already transformed into the model.
                Dim planarFaces As List(Of PlanarFace) = GetPlanFaceFormSolid(geoSolid, faceDirection)
                If planarFaces.Count = 0 Then
                    Continue For
                End If
                findPlanarFace.AddRange(planarFaces)
            ElseIf TypeOf geoObject Is GeometryInstance '几何实例，门窗等非系统族
                Dim geoIns As GeometryInstance = TryCast(geoObject, GeometryInstance)
                Dim geoEleInIns As GeometryElement = geoIns.GetInstanceGeometry() '族实例变换之后的几何形体
                Dim pfInInsList As List(Of PlanarFace) = GetPlanarFaceFromInstanceGeometry(geoEleInIns, faceDirection)
                If pfInInsList.Count = 0 Then
                    Continue For
                End If
                findPlanarFace.AddRange(pfInInsList)
            End If
        Next
        Return findPlanarFace
    End Function

    ''' <summary>
    ''' 从实体Solid中获取面
    ''' </summary>
    ''' <param name="solid">实体</param>
    ''' <param name="faceDirection">返回的面方向类型</param>
    ''' <returns></returns>
    Public Shared Function GetPlanFaceFormSolid(Solid As Solid, faceDirection As String) As List(Of PlanarFace)
        Dim findPlanarFace As List(Of PlanarFace) = New List(Of PlanarFace)()
        ' A Nothing solid, or one without faces, gives an empty list.
        If Solid Is Nothing OrElse Solid.Faces.Size <= 0 Then Return findPlanarFace
        For Each f As Face In Solid.Faces
            If TypeOf f Is PlanarFace Then
                Dim pf As PlanarFace = TryCast(f, PlanarFace)
                ' Faces without a Reference are dropped: they cannot serve as dictionary keys in
                ' GetFaceFromGeometryElement.
                If pf.Reference Is Nothing Then
                    Continue For
                End If
                ' "top" and "bottom" accept any face whose normal has an upward or downward Z
                ' component, so sloped faces count too. "side" needs Z exactly zero. Any other
                ' string returns an empty list.
                Select Case faceDirection
                    Case "top"
                        If pf.FaceNormal.Z > 0 Then
                            findPlanarFace.Add(pf) '排除组的影响，通过Reference.Element.Id.IntegerValue可查元素的Id
                        End If
                    Case "bottom"
                        If pf.FaceNormal.Z < 0 Then
                            findPlanarFace.Add(pf) '排除组的影响，通过Reference.Element.Id.IntegerValue可查元素的Id
                        End If
                    Case "side"
                        If pf.FaceNormal.Z = 0 Then
                            findPlanarFace.Add(pf) '排除组的影响，通过Reference.Element.Id.IntegerValue可查元素的Id
                        End If
                End Select
            End If
        Next
        Return findPlanarFace
    End Function

    ''' <summary>
    ''' 获取线的中点
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    Public Shared Function GetCenterPtForCurve(curve As Curve) As XYZ
        ' Uses the normalized parameter 0.5, which is the parameter midpoint; for an arc this is
        ' the middle of its span.
        Return curve.Evaluate(0.5, True)
    End Function

    ''' <summary>
    ''' 创建面上的线
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    Public Shared Function GetNewCurve(pt As XYZ, curve As Curve) As Curve
        Dim pt1 As XYZ = curve.GetEndPoint(0)
        Dim pt2 As XYZ = curve.GetEndPoint(1)
        ' A point already on the curve, as judged by
        ' ComponentFunctionLib.GeometryMath.PtOnCurve_2D, returns the same curve object.
        If Not ComponentFunctionLib.GeometryMath.PtOnCurve_2D(pt, curve) Then
            Dim _pt1 As XYZ = XYZ.Zero
            Dim _pt2 As XYZ = XYZ.Zero
            Dim _pt3 As XYZ = XYZ.Zero
            ' Replaces the endpoint nearer to pt with pt. For line (0,0,0)-(10,0,0) and pt
            ' (12,0,0), the distances are 12 and 2, so the result is (0,0,0)-(12,0,0).
            If (pt.DistanceTo(pt1) < pt.DistanceTo(pt2)) Then
                _pt1 = pt
                _pt2 = pt2
                _pt3 = pt1
            Else
                _pt1 = pt1
                _pt2 = pt
                _pt3 = pt2
            End If
            Dim nloopcurve As Curve = Nothing
            If TypeOf curve Is Line Then
                nloopcurve = CreateDetailElement.CreateLine(_pt1, _pt2)
            ElseIf TypeOf curve Is Arc Then
                ' For an arc, the replaced endpoint becomes the interior point the new arc must
                ' pass through, so the arc is stretched out to pt.
                nloopcurve = Arc.Create(_pt1, _pt2, _pt3)
            End If
            ' Curve types other than Line and Arc yield Nothing.
            Return nloopcurve
        Else
            Return curve
        End If
    End Function


    ''' <summary>
    '''判断此线是否在此面上
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="plan"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CurveIsOnPlan(curve As Curve, plan As Face) As Boolean
        Dim pt1 As XYZ = curve.GetEndPoint(0)
        Dim pt2 As XYZ = curve.GetEndPoint(1)
        Dim pt3 As XYZ = curve.Evaluate(0.5, True)
        Dim rtz1 As IntersectionResult = Nothing
        ' True only when both ends and the midpoint all project onto the face. The distance to the
        ' face is not checked, so a curve lying above the face also passes.
        rtz1 = plan.Project(pt1)
        If rtz1 Is Nothing Then
            Return False
        End If
        rtz1 = plan.Project(pt2)
        If rtz1 Is Nothing Then
            Return False
        End If
        rtz1 = plan.Project(pt3)
        If rtz1 Is Nothing Then
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 点到面
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="plane"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PtToPlane(pt As XYZ, plane As Plane) As XYZ
        Dim planepoint As XYZ = plane.Origin
        Dim planenormal As XYZ = plane.Normal
        ' Measures the angle between the normal and the vector from pt to the plane origin. When
        ' that angle is over 90°, the normal is flipped so that it points from pt toward the
        ' plane.
        Dim vect As XYZ = planepoint - pt
        Dim newnormal As XYZ = planenormal
        Dim angle As Double = vect.AngleTo(planenormal)
        If angle > Math.PI / 2 Then
            newnormal = -planenormal
            angle = Math.PI - angle
        End If
        Dim distance As Double = pt.DistanceTo(planepoint)
        ' Cosine times distance is the perpendicular distance to the plane. For origin (0,0,0),
        ' normal (0,0,1) and pt (3,0,4), the flipped normal is (0,0,-1), d2 = 0.8 × 5 = 4, and the
        ' result is (3,0,0).
        Dim d2 As Double = Math.Cos(angle) * distance
        ' Points within 1e-6 of the plane are returned as the same object, unmoved.
        If d2 < 0.000001 Then
            Return pt
        End If
        Return pt + newnormal * d2
    End Function
    ''' <summary>
    ''' 线到面
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="plane"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CurveToPlane(curve As Curve, plane As Plane) As Curve
        ' Projects both ends and the parameter midpoint with PtToPlane, then rebuilds the curve
        ' from them.
        Dim pt1 As XYZ = PtToPlane(curve.GetEndPoint(0), plane)
        Dim pt2 As XYZ = PtToPlane(curve.GetEndPoint(1), plane)
        Dim pt3 As XYZ = PtToPlane(GetCenterPtForCurve(curve), plane)
        Dim nlinemove As Curve = Nothing
        ' Any exception while building the curve is swallowed, and the method returns Nothing.
        ' Other curve types also return Nothing.
        Try
            If TypeOf curve Is Line Then
                nlinemove = CreateDetailElement.CreateLine(pt1, pt2)
            ElseIf TypeOf curve Is Arc Then
                nlinemove = Arc.Create(pt1, pt2, pt3)
            End If
        Catch ex As Exception
        End Try
        Return nlinemove
    End Function

    ''' <summary>
    ''' 获取相交的楼板和相交点
    ''' </summary>
    ''' <param name="point">相交点</param>
    ''' <param name="app">application</param>
    ''' <param name="m_doc">文档</param>
    ''' <param name="hostElem">Ojbect</param>
    Public Shared Sub GetFloorAndXyz(m_doc As Document, app As Autodesk.Revit.ApplicationServices.Application, ByRef point As XYZ, hostElem As Element)
        Dim listFaceArraysIt2 As EdgeArrayArray = Nothing

        ' References are computed here just as in GetFaceFromElement.
        Dim opt As Options = app.Create.NewGeometryOptions()
        opt.ComputeReferences = True
        Dim ret1 As IntersectionResult = Nothing
        Dim rettmp As IntersectionResult = Nothing
        Dim plane As Face = Nothing
        Dim pt1xyz As XYZ = Nothing
        Dim pt2XYZ As XYZ = Nothing
        Dim setperXYZ As XYZ = Nothing
        Dim projectxyz As XYZ = Nothing
        Dim XYZListtmp As List(Of XYZ) = New List(Of XYZ)()
        Dim stline As ComponentLib.line = Nothing
        Dim vectY As XYZ = m_doc.ActiveView.UpDirection() 'Y轴临时向量




        Dim geoElem As GeometryElement = hostElem.get_Geometry(opt) '
        ' With no face found, the method returns early and point keeps its incoming value.
        plane = GeometryGraphy.GetPlanarFaceFromGeometryObject(geoElem)
        If plane Is Nothing Then Return

        Dim ret As IntersectionResult = Nothing
        ret = plane.Project(point) '不能直接点到面，要看是否投影
        ' When the face projection fails, point is also left as it came in; it is only overwritten
        ' on success.
        If ret IsNot Nothing Then point = ret.XYZPoint

    End Sub
    ''' <summary>
    ''' 获取face的所有边线,如果超过一个，去第一个
    ''' </summary>
    ''' <param name="face"></param>
    ''' <returns></returns>
    Public Shared Function GetFaceEdgesToLineArc(face As Face) As Collection
        Dim reList As New Collection
        ' Walks the edge loops in order and returns the curves of the first loop that yields at
        ' least one Line, Arc or HermiteSpline. Loops with none of these are skipped.
        Dim cliter As EdgeArrayArrayIterator = face.EdgeLoops.ForwardIterator
        Do While cliter.MoveNext
            If TypeOf cliter.Current Is EdgeArray Then
                Dim cedgearray As EdgeArray = cliter.Current
                If cedgearray IsNot Nothing Then
                    For Each cedge As Edge In cedgearray
                        Dim c1 As Curve = cedge.AsCurve()
                        If TypeOf c1 Is Line Then
                            reList.Add(CType(c1, Line))
                        ElseIf TypeOf c1 Is Arc Then
                            reList.Add(CType(c1, Arc))
                        ElseIf TypeOf c1 Is HermiteSpline Then
                            reList.Add(CType(c1, HermiteSpline))
                        End If
                    Next
                End If
            End If
            If reList.Count > 0 Then Return reList
        Loop
        Return reList
    End Function

    ''' <summary>
    ''' 获取面
    ''' </summary>
    ''' <param name="elem"></param>
    Public Shared Function GetHostObjectFace(elem As Element) As List(Of Face)
        Dim relist As New List(Of Face)


        ' Only floors, ceilings, footprint roofs and extrusion roofs are handled. Any other
        ' element gives an empty list.
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
            Dim refList As IList(Of Reference) = Nothing

            ' Bottom faces are added before top faces, so callers can rely on that order in the
            ' result.
            refList = HostObjectUtils.GetBottomFaces(CType(elem, HostObject))


            If refList IsNot Nothing AndAlso refList.Count > 0 Then
                For Each cref As Reference In refList
                    Dim cface As Face = elem.GetGeometryObjectFromReference(cref)
                    If cface IsNot Nothing Then relist.Add(cface)
                Next
            End If
            refList = HostObjectUtils.GetTopFaces(CType(elem, HostObject))

            If refList IsNot Nothing AndAlso refList.Count > 0 Then
                For Each cref As Reference In refList
                    Dim cface As Face = elem.GetGeometryObjectFromReference(cref)
                    If cface IsNot Nothing Then relist.Add(cface)
                Next
            End If
        End If


        Return relist
    End Function

    ''' <summary>
    ''' 获取面
    ''' </summary>
    ''' <param name="elem"></param>
    Public Shared Function GetHostObjectBottomFace(elem As Element) As List(Of Face)
        Dim relist As New List(Of Face)


        ' Uses the same element filter as GetHostObjectFace but collects bottom faces only.
        If TypeOf elem Is Floor OrElse TypeOf elem Is Ceiling OrElse TypeOf elem Is FootPrintRoof OrElse TypeOf elem Is ExtrusionRoof Then
            Dim refList As IList(Of Reference) = Nothing

            refList = HostObjectUtils.GetBottomFaces(CType(elem, HostObject))


            If refList IsNot Nothing AndAlso refList.Count > 0 Then
                For Each cref As Reference In refList
                    Dim cface As Face = elem.GetGeometryObjectFromReference(cref)
                    If cface IsNot Nothing Then relist.Add(cface)
                Next
            End If

        End If


        Return relist
    End Function
    ''' <summary>
    ''' 通过boundingbox获取线集合
    ''' </summary>
    ''' <param name="boundingbox"></param>
    ''' <param name="dataCol"></param>
    Public Shared Sub GetLinesByBoundingBox(boundingbox As Autodesk.Revit.DB.BoundingBoxXYZ, ByRef dataCol As Collection)
        ' Replaces whatever Collection the caller passed in with a new one.
        dataCol = New Collection
        ' All points lie at Max.Z, and Min and Max are used without the box's Transform, so the
        ' lines lie in the box's own coordinates.
        Dim pt1 As New XYZ(boundingbox.Min.X, boundingbox.Max.Y, boundingbox.Max.Z)
        Dim pt2 As New XYZ(boundingbox.Max.X, boundingbox.Max.Y, boundingbox.Max.Z)
        Dim pt3 As New XYZ(boundingbox.Max.X, boundingbox.Max.Y, boundingbox.Max.Z)
        Dim pt4 As New XYZ(boundingbox.Max.X, boundingbox.Min.Y, boundingbox.Max.Z)
        Dim pt5 As New XYZ(boundingbox.Max.X, boundingbox.Min.Y, boundingbox.Max.Z)
        Dim pt6 As New XYZ(boundingbox.Min.X, boundingbox.Min.Y, boundingbox.Max.Z)
        Dim pt7 As New XYZ(boundingbox.Min.X, boundingbox.Min.Y, boundingbox.Max.Z)
        Dim pt8 As New XYZ(boundingbox.Min.X, boundingbox.Max.Y, boundingbox.Max.Z)
        ' The four lines run (minX,maxY)→(maxX,maxY)→(maxX,minY)→(minX,minY)→(minX,maxY),
        ' outlining the box's top rectangle as one closed loop in that order.
        dataCol.Add(CreateDetailElement.CreateLine(pt1, pt2))
        dataCol.Add(CreateDetailElement.CreateLine(pt3, pt4))
        dataCol.Add(CreateDetailElement.CreateLine(pt5, pt6))
        dataCol.Add(CreateDetailElement.CreateLine(pt7, pt8))
    End Sub
    ''' <summary>
    ''' 判读点是否相等
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsSameXYZ(pt1 As XYZ, pt2 As XYZ) As Boolean
        ' Points count as the same when their distance is strictly less than PRECISION; 1e-5 apart
        ' is already different.
        If pt1.DistanceTo(pt2) < PRECISION Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
