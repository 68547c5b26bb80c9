' Computes measurements and relations for Revit curve loops and solids. CalcArea3D sums the cross
' products of each edge's end points to get the vector area of a closed loop, then adds a circular
' segment for every arc. GetAllCloseRectangle3D extends each horizontal line and intersects it
' with the other horizontal edges to get split segments. GetUnitCurve and IsBetweenStartEndPoint
' keep only the smallest of those segments, and DeleteRepeteCurve drops repeats.
' GetDoorWindowCloseCurve uses SelecteCurves to gather a connected chain and closes it with one
' extra line when it has exactly two free ends. IsTwoElementAssociation and IsTwoSolidAssociate
' test whether two solids overlap, by Boolean intersection and by edge-against-solid intersection
' respectively.
Imports Autodesk.Revit
Imports Autodesk.Revit.DB
Partial Public Class CalcGeometry3D


    ''' <summary>
    ''' 计算有闭合线构成面的面积（不含孔洞）
    ''' </summary>
    ''' <param name="closeCurve">必须已经按顺序连接形成面或体的闭合线如果返回错误，则请检查Curve的构成方向</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CalcArea3D(ByVal closeCurve As Collection) As Double
        Dim area As Double = 0.0
        Dim sumX, sumY, sumZ As Double
        ' Arcs are collected for a second pass; in the first pass each arc counts only as its
        ' chord, so its bulge is added later.
        Dim arcArr As New CurveArray
        ' i is 1 on the first curve, when prexyz is still Nothing, so the first curve is never
        ' flipped.
        Dim i As Integer = 1
        Dim prexyz As XYZ = Nothing
        For Each cuv As Curve In closeCurve
            If TypeOf cuv Is Arc Then
                arcArr.Append(cuv)
            End If
            Dim sp As XYZ = cuv.GetEndPoint(0)
            Dim ep As XYZ = cuv.GetEndPoint(1)
            Dim x1, y1, z1 As Double
            x1 = 0.0
            y1 = 0.0
            z1 = 0.0
            If (i > 1) Then
                ' If this curve's end touches the previous curve's end, it is stored reversed;
                ' swapping keeps the chain head-to-tail so every cross product has the same
                ' orientation. Only the end point is compared, so the first curve's direction sets
                ' the direction for the loop.
                If (ep.IsAlmostEqualTo(prexyz)) Then
                    Dim temp As XYZ = sp
                    sp = ep
                    ep = temp
                End If
            End If
            ' Cross product sp × ep. Summed around a closed loop it gives twice the vector area.
            ' Unit square in XY, (0,0)→(1,0)→(1,1)→(0,1)→(0,0): Z terms 0, 1, 1, 0 sum to 2, and
            ' the magnitude over 2 gives area 1.
            x1 = (sp.Y * ep.Z) - (ep.Y * sp.Z)
            y1 = (sp.Z * ep.X) - (sp.X * ep.Z)
            z1 = (sp.X * ep.Y) - (ep.X * sp.Y)
            ' The possibly swapped end becomes the reference point for the next curve's reversal
            ' test.
            prexyz = ep
            sumX += x1 : sumY += y1 : sumZ += z1
            i += 1
        Next
        ' The vector magnitude removes the sign that comes from clockwise versus counter-clockwise order.
        area = System.Math.Sqrt(sumX * sumX + sumY * sumY + sumZ * sumZ) / 2

        For Each arcItem As Arc In arcArr
            Dim radius As Double = arcItem.Radius
            ' Arc parameters are angles in radians, so their difference is the swept angle θ.
            Dim degree As Double = Math.Abs(arcItem.GetEndParameter(0) - arcItem.GetEndParameter(1))
            ' Sector area r²θ/2. The branch below removes the chord triangle so that only the
            ' segment between arc and chord is added.
            area += Math.PI * Math.Pow(radius, 2) * degree / (2 * Math.PI)
            ' For θ > π, sin(θ−π) = −sin θ, so adding r²·sin(θ−π)/2 equals subtracting r²·sin θ/2;
            ' both branches give r²(θ − sin θ)/2. At θ = π (semicircle, r = 1) the triangle is 0
            ' and π/2 is added.
            If (degree > Math.PI) Then
                degree = degree - Math.PI
                area += (Math.Pow(radius, 2) * Math.Sin(degree)) / 2
            Else
                area -= (Math.Pow(radius, 2) * Math.Sin(degree)) / 2
            End If
        Next
        Return area
    End Function

    ''' <summary>
    ''' 获取有闭合边界组成的面的所有闭合矩形单元
    ''' </summary>
    ''' <param name="closeCurve"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllCloseRectangle3D(ByVal closeCurve As Collection) As CurveArray
        ' The result starts with every source curve; the split segments are added to it and
        ' duplicates are removed at the end.
        Dim allCurveArr As New CurveArray
        For Each srcCurve As Curve In closeCurve
            allCurveArr.Append(srcCurve)
            Dim curveLength As Double = srcCurve.Length
            Dim sp As XYZ = srcCurve.GetEndPoint(0)
            Dim ep As XYZ = srcCurve.GetEndPoint(1)
            ' Only curves whose end points share a Z within PRECISION are extended; other curves
            ' stay in the result unsplit.
            If (Not (Math.Abs(sp.Z - ep.Z) < PRECISION)) Then Continue For
            Dim extendLine As Curve = Nothing
            ' v1 points backward past the start and v2 forward past the end. Each end moves out by
            ' 10 lengths, so the line (0,0)–(2,0) becomes (−20,0)–(22,0).
            Dim v1 As XYZ = New XYZ(sp.X - ep.X, sp.Y - ep.Y, sp.Z - ep.Z).Normalize()
            Dim v2 As XYZ = New XYZ(ep.X - sp.X, ep.Y - sp.Y, ep.Z - sp.Z).Normalize()
            Dim p1 As XYZ = sp + (10 * curveLength * v1)
            Dim p2 As XYZ = ep + (10 * curveLength * v2)
            ' Only Line instances are extended; arcs pass the Z test but are skipped here.
            If (TypeOf srcCurve Is Line) Then extendLine = Line.CreateBound(p1, p2)
            If (extendLine Is Nothing) Then Continue For

            Dim intersectArr As Collection = New Collection
            For Each cur As Curve In closeCurve
                Dim sp1 As XYZ = cur.GetEndPoint(0)
                Dim ep1 As XYZ = cur.GetEndPoint(1)
                ' Only horizontal curves are intersected, the same filter as for the source curve.
                If (Not (Math.Abs(sp1.Z - ep1.Z) < PRECISION)) Then Continue For
                ' A curve with the same two end points in either order is the source itself and is
                ' skipped.
                If (sp.IsAlmostEqualTo(sp1) OrElse sp.IsAlmostEqualTo(ep1)) AndAlso
                    (ep.IsAlmostEqualTo(sp1) OrElse ep.IsAlmostEqualTo(ep1)) Then
                    Continue For
                End If

                Dim intersectResultArr As IntersectionResultArray = Nothing
                ' Intersect fills the result array through its ByRef argument; Nothing or empty
                ' means no crossing.
                extendLine.Intersect(cur, intersectResultArr)
                If (intersectResultArr Is Nothing OrElse intersectResultArr.Size = 0) Then Continue For
                For Each intersectItem As IntersectionResult In intersectResultArr
                    Dim pt As XYZ = intersectItem.XYZPoint
                    Dim isDup As Boolean = False
                    ' A vertex shared by two adjacent edges is reported by both, so points within
                    ' tolerance are stored once.
                    For Each existPt As XYZ In intersectArr
                        If existPt.IsAlmostEqualTo(pt) Then
                            isDup = True
                            Exit For
                        End If
                    Next
                    If Not isDup Then intersectArr.Add(pt)
                Next
            Next

            Dim lines As New CurveArray
            ' Collection indexes start at 1. A segment is made for every pair of points, giving
            ' n(n−1)/2 lines, all on the extended line.
            For i As Integer = 1 To intersectArr.Count
                If (Not i + 1 <= intersectArr.Count) Then Continue For
                For j As Integer = i + 1 To intersectArr.Count
                    lines.Append(Line.CreateBound(intersectArr(i), intersectArr(j)))
                Next
            Next
            ' With fewer than two segments there is nothing to reduce.
            If (lines Is Nothing OrElse lines.Size <= 1) Then Continue For

            ' Points A, B, C in a row give AB, AC and BC; AC contains AB, so GetUnitCurve drops it
            ' and leaves AB and BC.
            Dim newCurArr As CurveArray = GetUnitCurve(lines)
            For Each cur As Curve In newCurArr
                allCurveArr.Append(cur)
            Next
        Next

        ' Removes curves whose ends match an earlier curve, and replaces allCurveArr through
        ' ByRef.
        DeleteRepeteCurve(allCurveArr)

        Return allCurveArr
    End Function

    ''' <summary>
    ''' 获取已经被打散的几何图形中存在重叠的独立边，且边朝同一方向
    ''' </summary>
    ''' <param name="curveArr"></param>
    ''' <returns></returns>
    ''' <remarks>打散后的矩形集会存在重叠边，方向一致，但让打散后的矩形集只保留不重叠的独立矩形单元</remarks>
    Public Shared Function GetUnitCurve(ByRef curveArr As CurveArray) As CurveArray
        ' A source curve is kept only if no other curve in the same array lies within it.
        Dim allCurve As New CurveArray
        For Each srcCurve As Curve In curveArr
            Dim sp As XYZ = srcCurve.GetEndPoint(0)
            Dim ep As XYZ = srcCurve.GetEndPoint(1)
            Dim sx As Double = sp.X
            Dim sy As Double = sp.Y
            Dim sz As Double = sp.Z
            Dim ex As Double = ep.X
            Dim ey As Double = ep.Y
            Dim ez As Double = ep.Z
            Dim flag As Boolean = False
            For Each cur As Curve In curveArr
                Dim pt1 As XYZ = cur.GetEndPoint(0)
                Dim pt2 As XYZ = cur.GetEndPoint(1)

                ' Curves with the same end points in either order, including the source curve
                ' itself, are not tested for containment.
                If (sp.IsAlmostEqualTo(pt1) OrElse sp.IsAlmostEqualTo(pt2)) AndAlso
                    (ep.IsAlmostEqualTo(pt1) OrElse ep.IsAlmostEqualTo(pt2)) Then
                    Continue For
                End If
                Dim x1 As Double = pt1.X
                Dim y1 As Double = pt1.Y
                Dim z1 As Double = pt1.Z
                Dim x2 As Double = pt2.X
                Dim y2 As Double = pt2.Y
                Dim z2 As Double = pt2.Z

                ' Both end points of cur must fall inside the source curve's axis-aligned box on
                ' every axis, with bounds included. For collinear segments this means cur lies
                ' within the source curve.
                If (IsBetweenStartEndPoint(sx, ex, x1)) AndAlso
                    (IsBetweenStartEndPoint(sx, ex, x2)) AndAlso
                    (IsBetweenStartEndPoint(sy, ey, y1)) AndAlso
                    (IsBetweenStartEndPoint(sy, ey, y2)) AndAlso
                    (IsBetweenStartEndPoint(sz, ez, z1)) AndAlso
                    (IsBetweenStartEndPoint(sz, ez, z2)) Then
                    flag = True
                    Exit For
                End If
            Next
            ' flag stays False when nothing fits inside, so the curve is a minimal unit.
            If Not flag Then allCurve.Append(srcCurve)
        Next
        Return allCurve
    End Function

    ''' <summary>
    ''' 判断目标点的某一坐标值是否位于指定线段的起始点的同一坐标值之间
    ''' </summary>
    ''' <param name="sourceBptVal">起始点的某一坐标</param>
    ''' <param name="sourceEptVal">终止点的某一坐标</param>
    ''' <param name="destPtVal">目标点的某一坐标</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsBetweenStartEndPoint(ByVal sourceBptVal As Double, ByVal sourceEptVal As Double,
                                                 ByVal destPtVal As Double) As Boolean
        ' The bounds may come in either order and both ends are inclusive. (5, 1, 3) returns True
        ' through the second clause; (1, 5, 5) returns True through the first.
        If (destPtVal <= sourceEptVal) AndAlso (destPtVal >= sourceBptVal) OrElse
            (destPtVal <= sourceBptVal) AndAlso (destPtVal >= sourceEptVal) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 删除集合中的重叠线(只保留不重叠或不被遮挡的线)
    ''' </summary>
    ''' <param name="curveArr"></param>
    ''' <remarks></remarks>
    Public Shared Sub DeleteRepeteCurve(ByRef curveArr As CurveArray)
        ' Nothing or a single curve is left as it is.
        If (curveArr Is Nothing OrElse curveArr.Size <= 1) Then Return

        Dim allCurve As New CurveArray
        For Each srcCurve As Curve In curveArr
            If (allCurve.Size = 0) Then
                allCurve.Append(srcCurve)
            Else
                Dim sp As XYZ = srcCurve.GetEndPoint(0)
                Dim ep As XYZ = srcCurve.GetEndPoint(1)

                Dim flag As Boolean = False
                For Each cur As Curve In allCurve
                    Dim pt1 As XYZ = cur.GetEndPoint(0)
                    Dim pt2 As XYZ = cur.GetEndPoint(1)
                    ' Only end points are compared, in either direction, so a later curve with the
                    ' same ends is dropped whatever its shape; the first one seen is kept.
                    If (sp.IsAlmostEqualTo(pt1) OrElse sp.IsAlmostEqualTo(pt2)) AndAlso
                        (ep.IsAlmostEqualTo(pt1) OrElse ep.IsAlmostEqualTo(pt2)) Then
                        flag = True
                        Exit For
                    End If
                Next
                If flag Then Continue For
                allCurve.Append(srcCurve)
            End If
        Next
        ' Replaces the caller's array reference with the filtered one.
        curveArr = allCurve
    End Sub

    ''' <summary>
    ''' 获取Colleciton集合中没有的唯一点,为构成闭合折线寻找遗漏的闭合线
    ''' </summary>
    ''' <param name="sourceCurve"></param>
    ''' <returns></returns>
    ''' <remarks>[注意]:这样处理后，程序逻辑会错乱，造成未知BUG危险</remarks>
    Public Shared Function GetDoorWindowCloseCurve(ByVal sourceCurve As Collection) As Collection
        Dim cvArr As New Collection
        If (sourceCurve Is Nothing OrElse sourceCurve.Count = 0) Then Return cvArr
        ' Only curves connected into a chain from the first source curve go on to the free-end
        ' search.
        Dim targetCurve As Collection = SelecteCurves(sourceCurve)
        Dim unicornPt As Collection = New Collection

        For Each cur As Curve In targetCurve
            Dim sp As XYZ = cur.GetEndPoint(0)
            Dim ep As XYZ = cur.GetEndPoint(1)
            Dim b1 As Boolean = False
            Dim b2 As Boolean = False
            For Each cura As Curve In targetCurve
                Dim c_sp As XYZ = cura.GetEndPoint(0)
                Dim c_ep As XYZ = cura.GetEndPoint(1)
                ' Another curve is compared unless it has the same ends and the same hash code as
                ' cur.
                If (Not (sp.IsAlmostEqualTo(c_sp) AndAlso ep.IsAlmostEqualTo(c_ep)) AndAlso
                    Not (sp.IsAlmostEqualTo(c_ep) AndAlso ep.IsAlmostEqualTo(c_sp))) OrElse
                    cur.GetHashCode <> cura.GetHashCode Then
                    ' b1 means cur's start touches another curve; b2 means its end does.
                    If sp.IsAlmostEqualTo(c_sp) OrElse (sp.IsAlmostEqualTo(c_ep)) Then
                        b1 = True
                    End If
                    If ep.IsAlmostEqualTo(c_sp) OrElse (ep.IsAlmostEqualTo(c_ep)) Then
                        b2 = True
                    End If
                    If b1 AndAlso b2 Then Exit For
                End If
            Next
            ' A curve touching neighbours at both ends adds no point. With only b1, the end point
            ' is free. Otherwise the start point is recorded, including when neither end touches.
            If b1 AndAlso b2 Then
                cvArr.Add(cur)
            ElseIf b1 Then
                unicornPt.Add(ep)
                cvArr.Add(cur)
            Else
                unicornPt.Add(sp)
                cvArr.Add(cur)
            End If
        Next
        ' Exactly two free points means an open chain. Three sides of a rectangle leave two free
        ' corners, and the line between them forms the fourth side.
        If unicornPt.Count = 2 Then
            'BUG:增加Collection可以对collection赋值，但是CurveArray确无法对collection赋值(体现课API的BUG多多)，只好使用一附加线进行突破的处理
            Dim tempLine As Line = Line.CreateBound(unicornPt(1), unicornPt(2))
            cvArr.Add(tempLine)
        End If
        Return cvArr
    End Function

    ''' <summary>
    ''' 采集已有闭合线，排除遮挡线，因为外墙线与其他墙线方向肯定不一致
    ''' </summary>
    ''' <param name="sourceCurve"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SelecteCurves(ByVal sourceCurve As Collection) As Collection
        Dim cvArr As New Collection
        ' Each outer pass adds at most one new curve (see Exit For below), so Count passes are
        ' enough for the chain to reach every connected source curve. Curves that never touch the
        ' chain are never added.
        For count As Integer = 1 To sourceCurve.Count
            For Each srcCurve As Curve In sourceCurve
                ' The first curve becomes the chain's seed, and the same inner pass goes on
                ' testing the remaining curves against it.
                If (cvArr.Count = 0) Then
                    cvArr.Add(srcCurve)
                Else
                    Dim sp As XYZ = srcCurve.GetEndPoint(0)
                    Dim ep As XYZ = srcCurve.GetEndPoint(1)
                    Dim overlap As Boolean = False
                    Dim invert As Boolean = False
                    For Each c As Curve In cvArr
                        Dim sp1 As XYZ = c.GetEndPoint(0)
                        Dim ep1 As XYZ = c.GetEndPoint(1)
                        If (sp.IsAlmostEqualTo(sp1) AndAlso ep.IsAlmostEqualTo(ep1)) OrElse
                            (sp.IsAlmostEqualTo(ep1) AndAlso ep.IsAlmostEqualTo(sp1)) Then
                            ' A collected curve with the same ends and the same hash code as the
                            ' candidate clears both flags and stops the scan, so that candidate is
                            ' not added twice.
                            If (c.GetHashCode = srcCurve.GetHashCode) Then
                                overlap = False : invert = False
                                Exit For
                            End If
                        End If
                        ' overlap is set when the start touches a collected curve, and invert when
                        ' only the end does. Either one adds the curve, and its direction is left
                        ' unchanged.
                        If sp.IsAlmostEqualTo(sp1) OrElse sp.IsAlmostEqualTo(ep1) Then
                            overlap = True
                        ElseIf ep.IsAlmostEqualTo(sp1) OrElse ep.IsAlmostEqualTo(ep1) Then
                            invert = True
                        End If
                    Next
                    If overlap OrElse invert Then
                        cvArr.Add(srcCurve)
                        Exit For
                    End If
                End If
            Next
        Next
        Return cvArr
    End Function

    ''' <summary>
    ''' 判断两个实体是否具有关联性
    ''' </summary>
    ''' <param name="elem1"></param>
    ''' <param name="elem2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsTwoElementAssociation(ByVal elem1 As Element, ByVal elem2 As Element) As Boolean
        'WARN:已经测试过此方法与IsTwoSolidAssociate方法在判断两个实体的关联性方面功能重复。两个方法的应用区别在于可扩展性:
        '1、如果两个实体相交面积非常小这个方法也是无法判断关联性的,而加入 DiffTesselate 的容差精度可以赋予更大的值打散 Solid来判断是否有关联性
        '2、IsTwoSolidAssociate这个方法除了可判断两个实体的关联性，同时也会尽力获取两个实体之间的关联线。

        Dim solidArr1() As Solid = GetSolids(elem1, False, ViewDetailLevel.Fine)
        Dim solidArr2() As Solid = GetSolids(elem2, False, ViewDetailLevel.Fine)
        If (solidArr1 Is Nothing Or solidArr2 Is Nothing) Then Return False
        ' Each element's solids are merged into one before the intersection test.
        Dim solid1 As Solid = Intersect.GetUnionSolid(solidArr1)
        Dim solid2 As Solid = Intersect.GetUnionSolid(solidArr2)

        If (solid1 Is Nothing OrElse solid2 Is Nothing) Then Return False
        Try
            ' Any intersection solid other than Nothing counts as association, however small.
            Dim intersectSolid As Solid = Intersect.GetIntersectSolidNotTry(solid1, solid2)
            If (intersectSolid Is Nothing) Then Return False
            Return True
        Catch ex As Exception
            'WARN:判断不到足以使元素被遮挡，但是solid却能成功进行布尔运算并获取solid的情况
            'NOTE:实际工程中不抛出这个测试异常，如果需要继续分析关联线就保持原有逻辑依然可以获取不被遮挡的关联线段
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 判断2个solid是否相关联，并获取关联线
    ''' </summary>
    ''' <param name="s1"></param>
    ''' <param name="s2"></param>
    ''' <param name="isRetriveAssociationCurves">指示是否检索关联线</param>
    ''' <param name="associationCurves"></param>
    ''' <returns></returns>
    ''' <remarks>此方法仍在测试中，未完善</remarks>
    Public Shared Function IsTwoSolidAssociate(ByVal s1 As Solid, ByVal s2 As Solid,
                                       ByVal isRetriveAssociationCurves As Boolean,
                                         ByRef associationCurves As CurveArray) As Boolean
        If (s1 Is Nothing OrElse s2 Is Nothing) Then Return False
        Dim faceList1 As FaceArray = GetSolidFaces(s1)
        Dim faceList2 As FaceArray = GetSolidFaces(s2)
        If (faceList1 Is Nothing OrElse faceList1.Size = 0 OrElse faceList2 Is Nothing OrElse
            faceList2.Size = 0) Then
            Return False
        End If

        Dim edgeHasSectionPoint As Boolean = False
        ' A new array is made only when the caller passes Nothing; otherwise segments are appended
        ' to what the caller already holds.
        If (associationCurves Is Nothing) Then associationCurves = New CurveArray
        Dim options As New SolidCurveIntersectionOptions
        ' CurveSegmentsInside returns the parts of an edge that lie inside the other solid.
        options.ResultType = SolidCurveIntersectionMode.CurveSegmentsInside

        For Each fc As Face In faceList1
            Dim faceEdgesArr As CurveArray = GetFaceEdgesToCurveArray(fc)
            If (faceEdgesArr Is Nothing OrElse faceEdgesArr.Size = 0) Then Continue For

            For Each edgeCurve As Curve In faceEdgesArr
                Dim intersection As SolidCurveIntersection = Nothing
                Try
                    ' A failing intersection is ignored: intersection stays Nothing and that edge
                    ' is skipped.
                    intersection = s2.IntersectWithCurve(edgeCurve, options)
                Catch ex As Exception
                End Try

                If (intersection IsNot Nothing AndAlso intersection.SegmentCount <> 0) Then
                    For i As Integer = 0 To intersection.SegmentCount - 1
                        associationCurves.Append(intersection.GetCurveSegment(i))
                        edgeHasSectionPoint = True
                    Next
                End If
            Next
        Next

        ' Runs the reverse test only when s1's edges found nothing. For example, a small box
        ' wholly inside s1 has no s1 edge passing through it, but its own edges lie inside s1.
        If Not edgeHasSectionPoint Then
            For Each fc As Face In faceList2
                Dim faceEdgesArr As CurveArray = GetFaceEdgesToCurveArray(fc)
                If (faceEdgesArr Is Nothing OrElse faceEdgesArr.Size = 0) Then Continue For

                For Each edgeCurve As Curve In faceEdgesArr
                    Dim intersection As SolidCurveIntersection = Nothing
                    Try
                        intersection = s1.IntersectWithCurve(edgeCurve, options)
                    Catch ex As Exception
                    End Try

                    If (intersection IsNot Nothing AndAlso intersection.SegmentCount <> 0) Then
                        For i As Integer = 0 To intersection.SegmentCount - 1
                            associationCurves.Append(intersection.GetCurveSegment(i))
                            edgeHasSectionPoint = True
                        Next
                    End If
                Next
            Next
        End If

        ' True exactly when at least one edge segment was found inside the other solid.
        Return edgeHasSectionPoint
    End Function
End Class
