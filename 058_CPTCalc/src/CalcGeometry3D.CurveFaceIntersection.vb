' Geometry helpers on Revit DB types: intersecting curves with curves, faces and solids, finding
' the shared stretch of two curves, offsetting a set of lines and arcs to both sides within a
' plane, measuring point-to-plane and face-to-face distances, testing whether a point lies in a
' solid, and checking whether faces are parallel. Most methods wrap a Revit Intersect call and
' turn its IntersectionResultArray into points, curves or a Boolean; on no result they give
' Nothing, False or an empty CurveArray depending on the method. Several build on one another:
' ScaleCurveArray probes sides with IsTwoCurveIntersect, IsCurveFaceIntersect tries
' GetLineIntersectionPlanarFace before GetCurveFaceIntersection, and the instance
' GetCurveFaceCovering chains GetCurveSolidIntersection with GetCurveCurveIntersection.
' Coordinates stay in Revit's internal feet, and the Calc... methods multiply by 304.8 to report
' millimetres. No fields are written, so calls can come in any order.
Imports Autodesk.Revit.DB
Imports ComponentLib

Partial Public Class CalcGeometry3D

#Region "线增减成片"
    ''' <summary>
    ''' 获取线组增减成片的两个面
    ''' </summary>
    ''' <param name="pf">指定的平面</param>
    ''' <param name="curveArr">候选线集合</param>
    ''' <param name="extendLen">线的延长量</param>
    ''' <param name="expandCurveArr">面外线的延长</param>
    ''' <param name="narrowCurveArr">面内线反方向的延长</param>
    Public Shared Sub ScaleCurveArray(ByVal pf As PlanarFace,
                                         ByVal curveArr As CurveArray,
                                         ByVal extendLen As Double,
                                         ByRef expandCurveArr As CurveArray, ByRef narrowCurveArr As CurveArray)
        ' On Nothing or an empty input the ByRef outputs are not reassigned, so the caller keeps
        ' whatever arrays it passed in; otherwise both are replaced by fresh arrays.
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Exit Sub
        expandCurveArr = New CurveArray
        narrowCurveArr = New CurveArray
        Dim centerLine As Curve = Nothing
        ' Only Line and Arc members are handled; any other curve type adds nothing to either
        ' output.
        For Each crv As Curve In curveArr
            Dim pt0 As XYZ = crv.GetEndPoint(0)
            Dim dir As XYZ = crv.GetEndPoint(1) - pt0
            If TypeOf crv Is Line Then
                Dim rotated As Curve = Nothing
                ' Turning the line a quarter turn about the face normal at its midpoint gives a
                ' direction lying in the face plane and perpendicular to the line; for a planar
                ' face the normal is the same at any UV, so (0.5, 0.5) is just a sample point.
                Dim trans As Transform = Transform.CreateRotationAtPoint(pf.ComputeNormal(New UV(0.5, 0.5)), Math.PI / 2, GeometryMath.GetCenterPtForCurve(crv))
                rotated = crv.CreateTransformed(trans)
                If rotated IsNot Nothing Then
                    dir = rotated.GetEndPoint(1) - rotated.GetEndPoint(0)
                    dir = dir.Normalize
                    ' 5 / 304.8 converts 5 mm to feet, about 0.0164 ft, so centerLine is a copy of
                    ' the line nudged 5 mm to one side as a probe.
                    trans = Transform.CreateTranslation(dir * 5 / 304.8)
                    centerLine = crv.CreateTransformed(trans)
                    Dim boolA = False
                    ' If the nudged copy touches any curve of the set, that side of the line faces
                    ' other members of the set; this decides which output each shifted copy goes
                    ' to.
                    For Each tmpcurve As Curve In curveArr
                        If IsTwoCurveIntersect(centerLine, tmpcurve) Then
                            boolA = True
                            Exit For
                        End If
                    Next
                    ' Both copies come from the same GeometryMath.ExtendCurve call, once with
                    ' +extendLen and once with -extendLen; the later translations then place them
                    ' on opposite sides.
                    Dim line1 = GeometryMath.ExtendCurve(crv, extendLen, 2, -9999)
                    Dim line2 = GeometryMath.ExtendCurve(crv, -extendLen, 2, -9999)
                    ' In both branches the expand copy moves away from the side where the probe
                    ' hit something and the narrow copy moves toward it. With extendLen = 1 and a
                    ' hit on the +dir side, narrow receives line2 shifted by +1 ft along dir and
                    ' expand receives line1 shifted by -1 ft.
                    If boolA = True Then
                        Dim vec As XYZ = dir * extendLen
                        trans = Transform.CreateRotationAtPoint(pf.ComputeNormal(New UV(0.5, 0.5)), Math.PI / 2, GeometryMath.GetCenterPtForCurve(crv))
                        ' Only this translation is applied; the rotation built on the line before
                        ' is replaced here.
                        trans = Transform.CreateTranslation(vec)
                        narrowCurveArr.Append(line2.CreateTransformed(trans))
                        Dim vec1 As XYZ = dir.Negate * extendLen
                        trans = Transform.CreateRotationAtPoint(pf.ComputeNormal(New UV(0.5, 0.5)), Math.PI / 2, GeometryMath.GetCenterPtForCurve(crv))
                        trans = Transform.CreateTranslation(vec1)
                        expandCurveArr.Append(line1.CreateTransformed(trans))
                    Else
                        Dim vec As XYZ = dir * extendLen
                        trans = Transform.CreateRotationAtPoint(pf.ComputeNormal(New UV(0.5, 0.5)), Math.PI / 2, GeometryMath.GetCenterPtForCurve(crv))
                        trans = Transform.CreateTranslation(vec)
                        expandCurveArr.Append(line1.CreateTransformed(trans))

                        Dim vec1 As XYZ = dir.Negate * extendLen
                        trans = Transform.CreateRotationAtPoint(pf.ComputeNormal(New UV(0.5, 0.5)), Math.PI / 2, GeometryMath.GetCenterPtForCurve(crv))
                        trans = Transform.CreateTranslation(vec1)
                        narrowCurveArr.Append(line2.CreateTransformed(trans))
                    End If

                End If
            ElseIf TypeOf crv Is Arc Then
                Dim arcCurve As Arc = crv
                Dim cpt As XYZ = arcCurve.Center
                ' This vector is normalized, so the shift equals extendLen.
                ' The arc branch makes no inner-side test: expand always moves along this vector
                ' and narrow always moves against it.
                Dim vec As XYZ = (GeometryMath.GetCenterPtForCurve(arcCurve) - cpt).Normalize * extendLen
                Dim trans As Transform = Transform.CreateTranslation(vec)
                ' Arcs are extended the same way as lines, with +extendLen for the expand copy and
                ' -extendLen for the narrow copy.
                Dim line1 = GeometryMath.ExtendCurve(crv, extendLen, 2, -9999)
                Dim line2 = GeometryMath.ExtendCurve(crv, -extendLen, 2, -9999)
                expandCurveArr.Append(line1.CreateTransformed(trans))
                trans = Transform.CreateTranslation(vec.Negate)
                narrowCurveArr.Append(line2.CreateTransformed(trans))
            End If
        Next

    End Sub
#End Region

#Region "获取指定面与曲线的相交的线 "
    ''' <summary>
    ''' 获取指定面与曲线的相交的线 
    ''' </summary>
    ''' <param name="c"></param>
    ''' <param name="f"></param>
    ''' <returns></returns>
    Public Shared Function GetCurveFaceCovering(ByVal c As Curve, ByVal f As Face) As CurveArray
        Dim returnArray As New CurveArray
        Dim interResultArray As New IntersectionResultArray
        ' Face.Intersect fills the array only when the curve meets the face; the Nothing check
        ' also covers a call that leaves it unset.
        f.Intersect(c, interResultArray)
        If interResultArray Is Nothing OrElse interResultArray.Size = 0 Then Return returnArray
        For Each ir As IntersectionResult In interResultArray
            ' Only results that carry an edge contribute, and each adds the whole curve of that
            ' edge from AsCurve, not just a point. The result is never Nothing, only possibly
            ' empty.
            If ir.EdgeObject IsNot Nothing Then returnArray.Append(ir.EdgeObject.AsCurve)
        Next
        Return returnArray
    End Function
#End Region

#Region "获取指定面与曲线的相交点集合"
    ''' <summary>
    ''' 获取指定面与曲线的相交点集合
    ''' </summary>
    ''' <param name="c"></param>
    ''' <param name="f"></param>
    ''' <returns></returns>
    Public Shared Function GetCurveFaceIntersection(ByVal c As Curve, ByVal f As Face) As XYZ()
        ' Returns Nothing rather than an empty array when there is no hit, which
        ' IsCurveFaceIntersect relies on.
        Dim returnValue As XYZ() = Nothing
        Dim interResultArray As New IntersectionResultArray
        f.Intersect(c, interResultArray)
        If interResultArray Is Nothing OrElse interResultArray.Size = 0 Then Return returnValue
        For Each ir As IntersectionResult In interResultArray
            If returnValue Is Nothing Then
                ReDim returnValue(0)
            Else
                ' The array grows by one slot per result, keeping the points in the order Revit
                ' reports them.
                ReDim Preserve returnValue(returnValue.Length)
            End If
            returnValue(returnValue.Length - 1) = ir.XYZPoint
        Next
        Return returnValue
    End Function
#End Region

#Region "获取曲线和曲线相交的点 20160407"
    Public Shared Function GetCurveCurveIntersection(ByVal c1 As Curve, ByVal c2 As Curve) As XYZ
        Dim returnValue As XYZ = Nothing
        Dim interResultArray As New IntersectionResultArray
        c1.Intersect(c2, interResultArray)
        If interResultArray Is Nothing OrElse interResultArray.Size = 0 Then Return returnValue
        Dim ir As IntersectionResult
        ' With several hits only the last reported point is kept.
        For Each ir In interResultArray
            returnValue = ir.XYZPoint
        Next
        Return returnValue
    End Function
#End Region

#Region "曲线和面是否有相交点 20160420"
    ''' <summary>
    ''' 曲线和面是否有相交点)
    ''' </summary>
    ''' <param name="c"></param>
    ''' <param name="f"></param>
    ''' <returns></returns>
    Public Shared Function IsCurveFaceIntersect(ByVal c As Curve, ByVal f As Face) As Boolean
        ' For a line and a planar face the hit is first taken on the unbounded plane and the infinite line.
        ' It counts only when that point lies on the bounded face and on the line itself.
        If TypeOf f Is PlanarFace AndAlso TypeOf c Is Line Then
            Dim tempP = GetLineIntersectionPlanarFace(c, f)
            If tempP Is Nothing Then
                Return False
            Else
                ' Project yields Nothing when the point does not fall on the face, so the plane
                ' hit must lie inside the face boundary within Precision2, and c.Distance limits
                ' it to the bounded line rather than its infinite extension.
                Dim proj = f.Project(tempP)
                Return proj IsNot Nothing AndAlso proj.Distance <= GeometryMath.Precision2 AndAlso c.Distance(tempP) <= GeometryMath.Precision2
            End If
        End If
        ' Every other curve and face combination counts as intersecting as soon as Revit reports
        ' at least one result.
        Dim pts = GetCurveFaceIntersection(c, f)
        If pts Is Nothing Then Return False

        Return True
    End Function
#End Region

#Region "曲线和曲线是否有相交点 20160428"
    ''' <summary>
    ''' Used by ScaleCurveArray to probe whether the nudged copy of a line touches another curve.
    ''' </summary>
    Public Shared Function IsTwoCurveIntersect(ByVal c1 As Curve, ByVal c2 As Curve) As Boolean
        Dim returnValue As XYZ = Nothing
        Dim interResultArray As New IntersectionResultArray
        c1.Intersect(c2, interResultArray)
        If interResultArray Is Nothing OrElse interResultArray.Size = 0 Then Return False
        Dim ir As IntersectionResult
        For Each ir In interResultArray
            returnValue = ir.XYZPoint
        Next
        ' True needs at least one result with a point.
        If returnValue Is Nothing Then
            Return False
        End If
        Return True
    End Function
#End Region

#Region "曲线和曲线覆盖的曲线"
    Public Shared Function GetCurveCurveCovering(ByVal c1 As Curve, ByVal c2 As Curve) As Curve
        Dim pts As List(Of XYZ) = New List(Of XYZ) From
            {c1.GetEndPoint(0), c1.GetEndPoint(1), c2.GetEndPoint(0), c2.GetEndPoint(1)}
        ' All four endpoints are ordered along c1 with ComparePointByLine, so each adjacent pair
        ' bounds a candidate stretch that may belong to one curve, both curves or neither.
        Dim comparer As New ComparePointByLine With {.Curve = c1}
        pts.Sort(comparer)

        For i As Integer = 0 To pts.Count - 2
            Dim num As Integer = 0 '相同点的数目
            ' Coincident neighbours bound no stretch and are skipped.
            If pts(i).DistanceTo(pts(i + 1)) <= GeometryMath.Precision2 Then
                Continue For
            End If
            Dim tempPts As List(Of XYZ) = New List(Of XYZ) From {c1.GetEndPoint(0), c1.GetEndPoint(1)}
            tempPts.Sort(comparer)
            ' A curve counts pts(i) as covered when it is that curve's lower endpoint in the same
            ' ordering, or when it lies on the curve within 0.0003 but is not its upper endpoint;
            ' so pts(i) begins a stretch of that curve.
            If pts(i).DistanceTo(tempPts(0)) <= GeometryMath.Precision2 Then
                num += 1
            ElseIf (pts(i).DistanceTo(tempPts(1)) > GeometryMath.Precision2) AndAlso (c1.Distance(pts(i)) < 0.0003) Then
                num += 1
            End If

            tempPts = New List(Of XYZ) From {c2.GetEndPoint(0), c2.GetEndPoint(1)}
            tempPts.Sort(comparer)
            If pts(i).DistanceTo(tempPts(0)) <= GeometryMath.Precision2 Then
                num += 1
            ElseIf (pts(i).DistanceTo(tempPts(1)) > GeometryMath.Precision2) AndAlso (c2.Distance(pts(i)) < 0.0003) Then
                num += 1
            End If
            ' num = 2 means both curves continue from pts(i), so pts(i) to pts(i + 1) is their
            ' common part. Example: c1 on x from 0 to 10, c2 from 4 to 15; the sorted points are
            ' 0, 4, 10, 15. At 0 only c1 counts, and at 4 both count, so the line from 4 to 10 is
            ' returned. Curves that only touch at one point give Nothing.
            If num = 2 Then
                If TypeOf (c1) Is Line Then
                    Return Line.CreateBound(pts(i), pts(i + 1))
                Else
                    ' For an arc the chord midpoint is pushed out from the centre to the radius,
                    ' giving a third point on c1's circle between the two ends for Arc.Create.
                    Dim arcCurve As Arc = DirectCast(c1, Arc)
                    Dim v1 As XYZ = (pts(i) + pts(i + 1)) / 2 - arcCurve.Center
                    Dim pt As XYZ = arcCurve.Center + v1.Normalize * arcCurve.Radius
                    Return Arc.Create(pts(i), pts(i + 1), pt)
                End If
            End If
        Next
        ' No stretch is shared by both curves.
        Return Nothing
    End Function
#End Region

#Region "面和面的相交线"
    Public Shared Function GetFaceFaceIntersection(ByVal f1 As Face, ByVal f2 As Face) As Curve
        Dim result As Curve = Nothing
        Dim interResultArray As New IntersectionResultArray
        ' Face.Intersect with a Curve output leaves result as Nothing when the faces do not meet
        ' in a curve.
        f1.Intersect(f2, result)
        Return result
    End Function
#End Region

#Region "面和面覆盖面(一般用于面包含面)"
    Public Shared Function GetFaceFaceCovering(ByVal f1 As Face, ByVal f2 As Face) As Face
        Return Nothing
    End Function
#End Region

#Region "实体和曲线相交得到的所有线"
    Public Shared Function GetCurveSolidIntersection(ByVal c As Curve, ByVal s As Solid) As CurveArray
        Dim caResult = New CurveArray
        Dim scio As New SolidCurveIntersectionOptions
        ' CurveSegmentsInside keeps only the parts of the curve inside the solid; with no such
        ' part the returned array is empty rather than Nothing.
        scio.ResultType = SolidCurveIntersectionMode.CurveSegmentsInside
        Dim result As SolidCurveIntersection = s.IntersectWithCurve(c, scio)
        If result IsNot Nothing AndAlso result.SegmentCount > 0 Then
            For i As Integer = 0 To result.SegmentCount - 1
                caResult.Append(result.GetCurveSegment(i))
            Next
        End If
        Return caResult
    End Function
#End Region

#Region "判断是否有曲线和实体面共面"
    Public Shared Function IsCurveCoincidentSolidFace(ByVal c As Curve, ByVal s As Solid) As Boolean
        For Each f As Face In s.Faces
            ' Subset means the curve lies within this face; the first face found ends the search.
            If f.Intersect(c) = SetComparisonResult.Subset Then Return True
        Next
        Return False
    End Function
#End Region

#Region "获取曲线和面的覆盖线"
    ''' <summary>
    ''' 获取曲线和面的覆盖线
    ''' </summary>
    ''' <param name="c"></param>
    ''' <param name="f"></param>
    ''' <returns></returns>
    Public Function GetCurveFaceCovering(ByVal c As Curve, ByVal f As Face, ByVal s As Solid) As Curve
        Dim caResult = GetCurveSolidIntersection(c, s)
        ' When the curve passes through the solid, only the first inside segment is returned.
        If caResult.Size > 0 Then Return caResult.Item(0)

        '直接求会得到一个端点，现在只能把所有端点都求出来了，再求最值
        Dim pts As XYZ() = Nothing
        If caResult.Size = 0 Then
            '如果曲线没有在实体内（例如曲线是实体其中一面的外轮廓线），遍历面的所有线，求相交点
            Dim caEdges = GetFaceEdgesToCurveArray(f)
            For Each cur1 As Curve In caEdges
                Dim pt As XYZ = GetCurveCurveIntersection(cur1, c)
                If pt Is Nothing Then Continue For
                If pts Is Nothing Then
                    ReDim pts(0)
                Else
                    ReDim Preserve pts(pts.Length)
                End If
                pts(pts.Length - 1) = pt
            Next
        End If
        Dim line1 As Line = Nothing
        ' The line joins the two points found farthest apart, and needs at least two of
        ' them. Otherwise Nothing is returned.
        If Not pts Is Nothing AndAlso pts.Length > 1 Then
            ' Every pair is tried and the farthest pair wins. Example: points at x = 0, 5, 2 start
            ' with the pair (0, 2), distance 2, and end with (0, 5), distance 5.
            Dim ptA As XYZ = pts(0)
            Dim ptB As XYZ = pts(pts.Length - 1)
            For Each p As XYZ In pts
                For Each q As XYZ In pts
                    If p.DistanceTo(q) > ptA.DistanceTo(ptB) Then ptA = p : ptB = q
                Next
            Next
            line1 = Line.CreateBound(ptA, ptB)
        End If
        Return line1
    End Function
#End Region

#Region "获取线和面的交点 20160412"
#Region "获取线和面的交点"
    ''' <summary>
    ''' 获取线和面的交点
    ''' </summary>
    ''' <param name="l">线</param>
    ''' <param name="face">面</param>
    ''' <returns></returns>
    Public Shared Function GetLineIntersectionPlanarFace(ByVal l As Autodesk.Revit.DB.Line, ByVal face As PlanarFace) As XYZ
        Dim result As XYZ
        ' The plane is written as n·x + w = 0 with w = -n·origin, and the line as pt1 + k·vec1.
        Dim faceVec1 As XYZ = face.ComputeNormal(New UV(0.5, 0.5)).Normalize
        Dim pt1 As XYZ = l.Origin
        Dim vec1 As XYZ = l.Direction
        Dim dotResult1 As Double = vec1.DotProduct(faceVec1)
        ' Line.Direction is unit length, so this dot product is the cosine between line and
        ' normal; below 0.0001 the line counts as parallel to the plane and Nothing is returned.
        If Math.Abs(dotResult1) < 0.0001 Then Return Nothing
        Dim w As Double = -(faceVec1.DotProduct(face.Origin))
        ' Solving n·(pt1 + k·vec1) + w = 0 gives k = -(n·pt1 + w) / (n·vec1). Example: normal
        ' (0,0,1), face origin (0,0,3), line from (1,1,0) with direction (0,0,1) gives w = -3, k =
        ' 3 and the point (1,1,3). The point may lie outside both the face boundary and the line's
        ' end points.
        Dim k As Double = -(faceVec1.DotProduct(pt1) + w)
        k = k / dotResult1
        result = pt1 + (k * vec1)
        Return result
    End Function
#End Region

#Region "获取线和扭曲面的交点"
    Public Shared Function GetLineIntersectionRuledFace(ByVal l As Autodesk.Revit.DB.Line, ByVal face As RuledFace)
        'RUled面是通过两条曲线构成的面
        Dim c1 = face.Curve(0)
        Dim c2 = face.Curve(1) '默认是两条边

        ' Each bounding curve is replaced by its chord, so a point at parameter t is pt0 + t·v for
        ' t from 0 to 1.
        Dim c1pt0 = c1.GetEndPoint(0)
        Dim c1v = c1.GetEndPoint(1) - c1pt0
        Dim c2pt0 = c2.GetEndPoint(0)
        Dim c2v = c2.GetEndPoint(1) - c2pt0

        Dim pt0 = (l).GetEndPoint(0)
        Dim v0 = (l).GetEndPoint(1) - pt0

        'pt1= p1+t1*v1
        'pt2=p2+t2*v2

        Dim v1 = c1pt0 - c2pt0
        ' The ruling at t runs from c1pt0 + t·c1v to c2pt0 + t·c2v; its direction is v1 + t·v3,
        ' and v2 + t·c1v is the offset from the line's start to the ruling's c1 end.
        Dim v2 = c1pt0 - pt0
        Dim v3 = c1v - c2v

        ' The line meets that ruling when det(v0, v1 + t·v3, v2 + t·c1v) = 0; expanding gives mix0
        ' + t·(mix1 + mix2) + t²·mix3 = 0, a quadratic in t.
        Dim mix0 = Determinant(v0, v1, v2)
        Dim mix1 = Determinant(v0, v1, c1v)
        Dim mix2 = Determinant(v0, v3, v2)
        Dim mix3 = Determinant(v0, v3, c1v)

        Dim a = mix1 + mix2
        Dim b = mix0
        Dim c = Math.Pow(a, 2) - 4 * mix3 * b

        ' Both roots of mix3·t² + a·t + b = 0. A negative c gives NaN roots and a zero mix3 gives
        ' infinite or NaN ones; no branch tests either case.
        Dim t0 = (-a + Math.Sqrt(c)) / (2 * mix3)
        Dim t1 = (-a - Math.Sqrt(c)) / (2 * mix3)

        Dim checkpt = c1pt0 + t0 * c1v
        Dim avgv = c2pt0 + t0 * c2v - checkpt

        ' If the line runs parallel to the ruling at t0, the ruling at t1 is taken instead.
        If v0.CrossProduct(avgv).GetLength < GeometryMath.Precision2 Then
            checkpt = c1pt0 + t1 * c1v
            avgv = c2pt0 + t1 * c2v - checkpt
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The 3×3 determinant with the three vectors as rows, which equals the scalar triple product
    ''' pt1·(pt2 × pt3); it is zero when the three are coplanar.
    ''' </summary>
    Private Shared Function Determinant(ByVal pt1 As XYZ, ByVal pt2 As XYZ, ByVal pt3 As XYZ) As Double
        Dim mix01, mix02, mix03 As Double
        mix01 = pt1.X * pt2.Y * pt3.Z - pt1.X * pt3.Y * pt2.Z
        mix02 = pt2.X * pt1.Y * pt3.Z - pt2.X * pt3.Y * pt1.Z
        mix03 = pt3.X * pt1.Y * pt2.Z - pt3.X * pt2.Y * pt1.Z

        Return mix01 - mix02 + mix03
    End Function
#End Region

#Region "获取点到平面的距离"
    ''' <summary>
    ''' 获取点到平面的距离
    ''' </summary>
    ''' <param name="pt">点</param>
    ''' <param name="face">平面</param>
    ''' <returns></returns>
    Public Shared Function GetPointToPlanarFace(ByVal pt As XYZ, ByVal face As PlanarFace) As Double
        Dim result As Double
        Dim normal1 As XYZ = face.ComputeNormal(New UV(0.5, 0.5)).Normalize
        Dim origin1 As XYZ = face.Origin
        ' The normal is normalised first, so the absolute dot product is the unsigned distance
        ' from the point to the face's unbounded plane, in feet.
        Dim dotResult As Double = normal1.DotProduct(pt - origin1)
        result = Math.Abs(dotResult)
        Return result
    End Function
    Public Shared Function GetPointToPlaneDistance(ByVal pt As XYZ, ByVal origin As XYZ, ByVal normal As XYZ)
        ' Same measure as GetPointToPlanarFace, with the plane given by origin and normal; normal
        ' need not be unit length.
        Dim dotResult As Double = normal.Normalize.DotProduct(pt - origin)
        Return Math.Abs(dotResult)
    End Function
#End Region

#Region "获取点到平面的距离"
    ''' <summary>
    ''' 获取点到平面的距离
    ''' </summary>
    ''' <param name="pt">点</param>
    ''' <param name="plane">平面</param>
    ''' <returns></returns>
    Public Shared Function GetPointToPlaneDistance(ByVal pt As XYZ, ByVal plane As Plane)
        Dim dotResult As Double = plane.Normal.Normalize.DotProduct(pt - plane.Origin)
        Return Math.Abs(dotResult)
    End Function
#End Region

#Region "点在实体外(暂时用于拉起梯边板的实体) 20160422"
    ''' <summary>
    ''' 点在实体外(暂时用于拉起梯边板的实体)
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="solid"></param>
    ''' <returns></returns>
    Public Shared Function IsPointOnSolid(ByVal pt As XYZ, ByVal solid As Solid) As Boolean
        ' A ray 100 ft long along +X is cast from the point; the nearest face it crosses decides
        ' the answer.
        Dim tempv1 As New XYZ(100, 0, 0)
        Dim tempL = Line.CreateBound(pt, pt + tempv1)
        Dim targetFace As Face = Nothing
        Dim targetDot As Double
        Dim minDis As Double = Double.MaxValue
        For Each solidFace As Face In solid.Faces
            Dim interResultArray As IntersectionResultArray = Nothing
            Dim proResult = solidFace.Project(pt)
            If proResult IsNot Nothing Then
                ' Within 1 mm of any face (feet times 304.8) counts as on the solid and returns
                ' True at once.
                If (proResult.Distance * 304.8) < 1 Then
                    Return True
                End If
            End If

            ' Only faces the ray actually crosses are examined.
            If solidFace.Intersect(tempL, interResultArray) <> SetComparisonResult.Overlap Then Continue For
            If interResultArray Is Nothing Then Continue For
            For Each result As IntersectionResult In interResultArray
                Dim singleDot = solidFace.ComputeNormal(result.UVPoint).DotProduct(tempv1)
                Dim singleDis = (result.XYZPoint - pt).GetLength
                ' Hits at the start point itself, and faces grazed edge-on by the ray, are
                ' ignored.
                If Math.Abs(singleDis) <= 0.00001 Then Continue For
                If Math.Abs(singleDot) <= 0.00001 Then Continue For
                If singleDis < minDis Then
                    minDis = singleDis
                    targetFace = solidFace
                    targetDot = singleDot
                End If
            Next
        Next
        ' No usable hit means the ray never leaves the solid through a face, so the point is
        ' treated as outside.
        If targetFace Is Nothing Then
            Return False
        ElseIf targetDot > 0.00001 Then
            Return True
        ElseIf targetDot < -0.00001 Then
            Return False
        End If
        Return Nothing
    End Function
#End Region


#End Region

#Region "两个面是否共面"
    ''' <summary>
    ''' 两个面是否共面
    ''' </summary>
    ''' <param name="face1"></param>
    ''' <param name="face2"></param>
    ''' <returns></returns>
    Public Shared Function IsCoplanar(ByVal face1 As Face, ByVal face2 As Face) As Boolean
        If TypeOf face1 Is PlanarFace AndAlso TypeOf face2 Is PlanarFace Then
            Dim normal1 As XYZ = DirectCast(face1, PlanarFace).ComputeNormal(New UV(0.5, 0.5))
            Dim normal2 As XYZ = DirectCast(face2, PlanarFace).ComputeNormal(New UV(0.5, 0.5))

            ' Only the normal directions are compared, so parallel faces at different offsets also
            ' return True; antiparallel normals, angle near π, count too.
            Dim angle As Double = normal1.AngleTo(normal2)
            If Math.Abs(angle) < CalcGeometry3D.PRECISION OrElse Math.Abs(angle - Math.PI) < CalcGeometry3D.PRECISION Then
                Return True
            End If
        ElseIf TypeOf face1 Is CylindricalFace AndAlso TypeOf face2 Is CylindricalFace Then
            ' Radius(0) is the first radius vector of the cylinder; the tests below compare
            ' absolute X, Y and Z components of the two vectors.
            Dim vec1 As XYZ = DirectCast(face1, CylindricalFace).Radius(0)
            Dim a1 As Double = Math.Abs(vec1.X)
            Dim b1 As Double = Math.Abs(vec1.Y)
            Dim c1 As Double = Math.Abs(vec1.Z)
            Dim vec2 As XYZ = DirectCast(face2, CylindricalFace).Radius(0)
            Dim a2 As Double = Math.Abs(vec2.X)
            Dim b2 As Double = Math.Abs(vec2.Y)
            Dim c2 As Double = Math.Abs(vec2.Z)
            ' True when a nonzero component of face1's vector matches the absolute X or Y of
            ' face2's within PRECISION. Example: (0.5,0,0) against (0,0.5,0) gives a1 = b2 = 0.5
            ' and returns True.
            If Math.Abs(a1) > PRECISION Then
                If Math.Abs(a2) > PRECISION OrElse Math.Abs(b2) > PRECISION Then
                    If Math.Abs(a1 - a2) < PRECISION OrElse Math.Abs(a1 - b2) < PRECISION Then
                        Return True
                    End If
                End If
            End If
            If Math.Abs(b1) > PRECISION Then
                If Math.Abs(a2) > PRECISION OrElse Math.Abs(b2) > PRECISION Then
                    If Math.Abs(b1 - a2) < PRECISION OrElse Math.Abs(b1 - b2) < PRECISION Then
                        Return True
                    End If
                End If
            End If
            If Math.Abs(c1) > PRECISION Then
                If Math.Abs(a2) > PRECISION OrElse Math.Abs(b2) > PRECISION Then
                    If Math.Abs(c1 - a2) < PRECISION OrElse Math.Abs(c1 - b2) < PRECISION Then
                        Return True
                    End If
                End If
            End If
        End If
        ' Any other pairing of face types returns False.
        Return False
    End Function
#End Region


#Region "求两个平面间的距离"
    Public Shared Function CalcFaceToFaceDistance(ByVal face1 As PlanarFace, ByVal face2 As PlanarFace) As Double
        ' Either face Nothing gives Integer.MaxValue as a "no distance" value.
        If face1 Is Nothing OrElse face2 Is Nothing Then Return Integer.MaxValue
        Dim normal As XYZ = face1.ComputeNormal(New UV(0.5, 0.5))
        Dim origin1 As XYZ = face1.Origin
        Dim origin2 As XYZ = face2.Origin
        Dim nX As Double = normal.X
        Dim nY As Double = normal.Y
        Dim nZ As Double = normal.Z
        Dim tempOrigin = New XYZ(origin1.X - origin2.X, origin1.Y - origin2.Y, origin1.Z - origin2.Z)
        ' The offset between the origins is taken along face1's normal and divided by that
        ' normal's length, so a non-unit normal still gives the true distance; ×304.8 reports
        ' millimetres. Example: normal (0,0,1) and origins at z = 0 and z = 1 ft give 304.8. Only
        ' face1's normal is used, so the result is the distance from face2's origin to face1's
        ' plane.
        Dim result As Double = Math.Abs(normal.DotProduct(tempOrigin)) / (Math.Sqrt(Math.Abs((nX * nX + nY * nY + nZ * nZ)))) * 304.8
        Return result
    End Function
#End Region

#Region "求点到面最短距离"
    ''' <summary>
    ''' 求点到面最短距离
    ''' </summary>
    ''' <param name="face"></param>
    ''' <param name="pt"></param>
    ''' <returns></returns>
    Public Shared Function CalcPointToFaceDistance(ByVal face As PlanarFace, ByVal pt As XYZ) As Double
        ' Nothing for either argument gives Integer.MaxValue.
        If face Is Nothing OrElse pt Is Nothing Then Return Integer.MaxValue
        Dim normal As XYZ = face.ComputeNormal(New UV(0.5, 0.5)).Normalize()
        Dim origin As XYZ = face.Origin
        Dim vecToPt As XYZ = pt - origin
        ' The absolute distance along the unit normal to the face's unbounded plane, converted to
        ' millimetres.
        Dim result As Double = Math.Abs(normal.DotProduct(vecToPt)) * 304.8
        Return result
    End Function

    Public Shared Function CalcFaceToFaceDistance(ByVal face1 As CylindricalFace, ByVal face2 As CylindricalFace, ByVal IsCylin As Boolean) As Double
        Dim Rad1 As XYZ
        Dim Rad2 As XYZ
        ' Either face Nothing gives 0.
        If face1 Is Nothing OrElse face2 Is Nothing Then Return 0.0R
        Rad1 = face1.Radius(0)
        Rad2 = face2.Radius(0)
        ' The distance between the tips of the two first radius vectors, in millimetres.
        Dim dist As Double = Rad1.DistanceTo(Rad2) * 304.8
        Return dist

    End Function
#End Region

End Class
