' Geometry helpers for Revit curves: tolerance comparisons, reversing and merging curves, chaining
' loose curves into closed loops, flattening curves to a height or a plane, cutting curves at
' intersection points, offsetting closed profiles and testing points against polygons. Two shared
' tolerances, Precision and Precision2, feed double_equals, IsSameXYZ and most distance checks, so
' changing either one shifts the behavior of many methods. Loop building depends on IsJoinCurves,
' whose ByRef second argument can come back as a copy with one end snapped onto the first curve.
' Offsetting runs in a fixed order: each edge is extended, then shifted, then PruneCurves trims
' neighbours at their crossings and removes self-crossing parts. Cutting is layered:
' CutCurve(curve, points) splits one curve, and CutCurve(curve, profile), CutCurveArr and
' MergerCurves add inside and outside tests on top of it.
Imports Autodesk.Revit.DB
Imports CadLib
Imports GraphicsMathLib
Imports RevitCXConversionLib
Imports RevitLibIxreVik
Imports CXSolidClass
Imports RevitGeometryLib

''' <summary>
''' Every member is Shared except CheckCurveloop, TransformEdgeArrayToCurveArray and
''' IsSameCurveArray, which need an instance. The class keeps no state apart from the two tolerance
''' fields.
''' </summary>
Public Class GeometryMath
    '默认精度
    Public Shared Precision As Double = 0.0001
    '默认精度
    Public Shared Precision2 As Double = 0.00263

    ''' <summary>
    ''' 判断两个点是否相同
    ''' </summary>
    ''' <param name="pt1"></param>
    ''' <param name="pt2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsSameXYZ(ByVal pt1 As XYZ, ByVal pt2 As XYZ) As Boolean
        ' Uses the full 3D distance, so points that coincide in plan but differ in height are not
        ' the same. The test is strict, so a gap of exactly Precision counts as different.
        If pt1.DistanceTo(pt2) < Precision Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' 2线平行
    ''' </summary>
    ''' <param name="curve1"></param>
    ''' <param name="curve2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsParallelLine(ByVal curve1 As Curve, ByVal curve2 As Curve) As Boolean
        ' Runtime type names are compared, so a Line and an Arc are never parallel. Two curves of
        ' another type, such as two splines, pass this check but match neither branch below and
        ' return False.
        Dim strType1 As String = curve1.GetType().ToString
        Dim strType2 As String = curve2.GetType().ToString
        If strType1 <> strType2 Then
            Return False
        End If
        If TypeOf curve1 Is Line Then
            Dim v1 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
            Dim v2 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
            ' AngleTo gives a value from 0 to π, so testing both 0 and π accepts same and opposite
            ' directions. Position is not checked: two lines one unit apart still count as
            ' parallel.
            If double_equals(v1.AngleTo(v2), 0.0) OrElse double_equals(v1.AngleTo(v2), Math.PI) Then
                Return True
            End If
        ElseIf TypeOf curve1 Is Arc Then
            Dim ac1 As Arc = curve1
            Dim ac2 As Arc = curve2
            ' Arcs count as parallel when their centers match within Precision. Radius and sweep
            ' are ignored, so concentric arcs of different size pass.
            If IsSameXYZ(ac1.Center, ac2.Center) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Stricter form of IsParallelLine: lines must also lie on one infinite line, and arcs must
    ''' share both center and radius. Neither check requires the curves to overlap or touch.
    ''' </summary>
    Public Shared Function IsParallelAndEqualLine(ByVal curve1 As Curve, ByVal curve2 As Curve) As Boolean
        Dim strType1 As String = curve1.GetType().ToString
        Dim strType2 As String = curve2.GetType().ToString
        If strType1 <> strType2 Then
            Return False
        End If
        If TypeOf curve1 Is Line Then
            Dim v1 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
            Dim v2 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
            If double_equals(v1.AngleTo(v2), 0.0) OrElse double_equals(v1.AngleTo(v2), Math.PI) Then
                Dim c1 As XYZ = GeometryGraphy.GetCenterPtForCurve(curve1)
                Dim c2 As XYZ = GeometryGraphy.GetCenterPtForCurve(curve2)
                ' The vector between the two midpoints must run along the lines. Example: two
                ' lines along X at y = 0 and y = 1 give a vector with a Y part and an angle near
                ' π/2, so the result is False.
                Dim vc As XYZ = c2 - c1
                If double_equals(vc.AngleTo(v2), 0.0) OrElse double_equals(vc.AngleTo(v2), Math.PI) Then
                    Return True
                End If
            End If
        ElseIf TypeOf curve1 Is Arc Then
            Dim ac1 As Arc = curve1
            Dim ac2 As Arc = curve2
            If IsSameXYZ(ac1.Center, ac2.Center) AndAlso double_equals(ac1.Radius, ac2.Radius) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' 反转线
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReverseCurve(ByVal curve As Curve) As Curve
        ' Only Line and Arc are handled; any other curve type returns Nothing, which callers such
        ' as GetCloseCurveArr_RoomFloor check before appending.
        Dim tmpCurve As Curve = Nothing
        If TypeOf curve Is Line Then
            Dim line1 As Line = GeometryClass.CreateLine(curve.GetEndPoint(1), curve.GetEndPoint(0))
            tmpCurve = line1
        ElseIf TypeOf curve Is Arc Then
            Dim srcArc As Arc = curve
            Dim pt0 As XYZ = srcArc.GetEndPoint(1)
            Dim pt1 As XYZ = srcArc.GetEndPoint(0)
            ' The arc is rebuilt through its own parametric middle point, so swapping the ends
            ' keeps it on the same circle and on the same side of its chord.
            Dim ptc As XYZ = GeometryGraphy.GetCenterPtForCurve(curve)
            Dim arc1 As Arc = Nothing
            arc1 = Arc.Create(pt0, pt1, ptc)
            tmpCurve = arc1
        End If
        Return tmpCurve
    End Function

    '''<summary>
    '''根据CurveArr获取所有可能闭合的CurveArr
    '''</summary>
    '''<param name="CurveArr"></param>
    '''<returns></returns>
    '''<remarks></remarks>
    Public Shared Function GetCloseCurveArrEx(ByVal CurveArr As CurveArray, Optional ByVal bStandard As Boolean = True) As CurveArrArray
        ' Greedy chaining: a curve seeds a chain, and unused curves that touch the chain's last
        ' curve are appended. Once the chain has more than two curves and its first and last
        ' curves touch, it is stored as a closed loop. Chains that never close are dropped, so an
        ' empty result means no loop was found.
        Dim rtnCloseCurveArr As CurveArrArray = New CurveArrArray
        Dim listCurve As CurveArray
        Dim usedList As New List(Of Integer)
        listCurve = New CurveArray
        ' Two curves close only when their ends pair up in either orientation. Only arc plus arc
        ' and line plus arc pairs are tested, so two lines always give an empty result. The pair
        ' keeps its input order.
        If CurveArr.Size = 2 Then
            Dim curve11 As Curve = CurveArr.Item(0)
            Dim curve12 As Curve = CurveArr.Item(1)
            If TypeOf curve11 Is Arc AndAlso TypeOf curve12 Is Arc Then
                Dim pt11 As XYZ = curve11.GetEndPoint(0)
                Dim pt12 As XYZ = curve11.GetEndPoint(1)
                Dim pt13 As XYZ = curve12.GetEndPoint(0)
                Dim pt14 As XYZ = curve12.GetEndPoint(1)
                If (IsSameXYZ(pt11, pt13) AndAlso IsSameXYZ(pt12, pt14)) Then
                    listCurve.Append(curve11)
                    listCurve.Append(curve12)
                    rtnCloseCurveArr.Append(listCurve)
                ElseIf (IsSameXYZ(pt11, pt14) AndAlso IsSameXYZ(pt12, pt13)) Then
                    listCurve.Append(curve11)
                    listCurve.Append(curve12)
                    rtnCloseCurveArr.Append(listCurve)
                End If
            End If
            If (TypeOf curve11 Is Line AndAlso TypeOf curve12 Is Arc) OrElse (TypeOf curve11 Is Arc AndAlso TypeOf curve12 Is Line) Then
                Dim pt11 As XYZ = curve11.GetEndPoint(0)
                Dim pt12 As XYZ = curve11.GetEndPoint(1)
                Dim pt13 As XYZ = curve12.GetEndPoint(0)
                Dim pt14 As XYZ = curve12.GetEndPoint(1)
                If (IsSameXYZ(pt11, pt13) AndAlso IsSameXYZ(pt12, pt14)) Then
                    listCurve.Append(curve11)
                    listCurve.Append(curve12)
                    rtnCloseCurveArr.Append(listCurve)
                ElseIf (IsSameXYZ(pt11, pt14) AndAlso IsSameXYZ(pt12, pt13)) Then
                    listCurve.Append(curve11)
                    listCurve.Append(curve12)
                    rtnCloseCurveArr.Append(listCurve)
                End If
            End If
            Return rtnCloseCurveArr
        End If
        ' Seed steps happen only while the chain is empty. Every other step runs the inner loop,
        ' which scans the whole input again for unused curves.
        For i As Integer = 0 To CurveArr.Size - 1
            If listCurve.Size = 0 Then
                If usedList.Contains(i) Then
                    Continue For
                End If
                listCurve.Append(CurveArr.Item(i))
                usedList.Add(i)
            Else
                ' j tracks the position of _curve in CurveArr so that usedList can hold indexes.
                ' It must advance on the skip path too, or later indexes would shift.
                Dim j As Integer = 0
                For Each _curve As Curve In CurveArr
                    If usedList.Contains(j) Then
                        j += 1
                        Continue For
                    End If
                    Dim curve1 As Curve = listCurve.Item(listCurve.Size - 1)
                    ' addValue 0 leaves the join tolerance at Precision2. bAdjust True lets
                    ' IsJoinCurves hand back a copy with one end moved onto the chain's curve. The
                    ' test accepts any pair of ends, including the chain curve's start.
                    If GeometryMath.IsJoinCurves(curve1, _curve, True, 0) Then
                        If _curve Is Nothing Then
                            usedList.Add(j)
                            Exit For
                        End If
                        ' bStandard keeps the chain head-to-tail: a curve touching by its end is
                        ' reversed, and one touching by its start is kept as is. This branch has
                        ' no Exit For, so the scan goes on against the newly appended curve and
                        ' can append several curves in one pass.
                        If bStandard Then
                            Dim tmpCurve As Curve = Nothing
                            If curve1.GetEndPoint(1).DistanceTo(_curve.GetEndPoint(1)) < GeometryMath.Precision2 Then
                                tmpCurve = ReverseCurve(_curve)
                                listCurve.Append(tmpCurve)
                                usedList.Add(j)
                            ElseIf curve1.GetEndPoint(1).DistanceTo(_curve.GetEndPoint(0)) < GeometryMath.Precision2 Then
                                tmpCurve = _curve
                                listCurve.Append(tmpCurve)
                                usedList.Add(j)
                            End If
                        Else
                            listCurve.Append(_curve)
                            usedList.Add(j)
                            Exit For
                        End If

                    End If
                    j += 1
                Next
                ' Closure is tested between the first and last curve without snapping. A closed
                ' chain is stored, a fresh chain begins, and i is set back so the outer loop looks
                ' again for unused seeds.
                If listCurve.Size > 2 Then
                    Dim curve3 As Curve = listCurve.Item(0)
                    If GeometryMath.IsJoinCurves(curve3, listCurve.Item(listCurve.Size - 1), False, 0) Then
                        rtnCloseCurveArr.Append(listCurve)
                        listCurve = New CurveArray
                        i = 0
                    End If
                End If
            End If
        Next
        Return rtnCloseCurveArr
    End Function

    ''' <summary>
    ''' 根据CurveArr获取所有可能闭合的CurveArr
    ''' </summary>
    ''' <param name="CurveArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCloseCurveArr(ByVal CurveArr As CurveArray, Optional ByVal bStandard As Boolean = True) As CurveArrArray
        ' Variant that returns at most one loop: the main path builds a single chain and tests
        ' closure once, after all passes. Joining uses a wider tolerance of 0.006561679790026247
        ' plus Precision2. Consecutive collinear lines, or arcs on the same circle, are fused into
        ' one curve instead of being appended.
        Dim rtnCloseCurveArr As CurveArrArray = New CurveArrArray
        Dim listCurve As CurveArray
        Dim usedList As New List(Of Integer)
        listCurve = New CurveArray
        If CurveArr.Size = 2 Then
            Dim curve11 As Curve = CurveArr.Item(0)
            Dim curve12 As Curve = CurveArr.Item(1)
            If TypeOf curve11 Is Arc AndAlso TypeOf curve12 Is Arc Then
                Dim pt11 As XYZ = curve11.GetEndPoint(0)
                Dim pt12 As XYZ = curve11.GetEndPoint(1)
                Dim pt13 As XYZ = curve12.GetEndPoint(0)
                Dim pt14 As XYZ = curve12.GetEndPoint(1)
                If (IsSameXYZ(pt11, pt13) AndAlso IsSameXYZ(pt12, pt14)) Then
                    listCurve.Append(curve11)
                    listCurve.Append(curve12)
                    rtnCloseCurveArr.Append(listCurve)
                ElseIf (IsSameXYZ(pt11, pt14) AndAlso IsSameXYZ(pt12, pt13)) Then
                    listCurve.Append(curve11)
                    listCurve.Append(curve12)
                    rtnCloseCurveArr.Append(listCurve)
                End If
            End If
            If (TypeOf curve11 Is Line AndAlso TypeOf curve12 Is Arc) OrElse (TypeOf curve11 Is Arc AndAlso TypeOf curve12 Is Line) Then
                Dim pt11 As XYZ = curve11.GetEndPoint(0)
                Dim pt12 As XYZ = curve11.GetEndPoint(1)
                Dim pt13 As XYZ = curve12.GetEndPoint(0)
                Dim pt14 As XYZ = curve12.GetEndPoint(1)
                If (IsSameXYZ(pt11, pt13) AndAlso IsSameXYZ(pt12, pt14)) Then
                    listCurve.Append(curve11)
                    listCurve.Append(curve12)
                    rtnCloseCurveArr.Append(listCurve)
                ElseIf (IsSameXYZ(pt11, pt14) AndAlso IsSameXYZ(pt12, pt13)) Then
                    listCurve.Append(curve11)
                    listCurve.Append(curve12)
                    rtnCloseCurveArr.Append(listCurve)
                End If
            End If
            Return rtnCloseCurveArr
        End If
        ' After the first seed, the chain is never emptied inside this loop. Each later i is
        ' therefore one scan pass that adds or fuses at most one curve. With n curves there are n
        ' - 1 passes, which uses all of them only when every pass finds a match.
        For i As Integer = 0 To CurveArr.Size - 1
            If listCurve.Size = 0 Then
                If usedList.Contains(i) Then
                    Continue For
                End If
                listCurve.Append(CurveArr.Item(i))
                usedList.Add(i)
            Else
                Dim j As Integer = 0
                For Each _curve As Curve In CurveArr
                    If usedList.Contains(j) Then
                        j += 1
                        Continue For
                    End If
                    Dim curve1 As Curve = listCurve.Item(listCurve.Size - 1)
                    Dim IsAdjust As Boolean = True
                    ' Curves shorter than the join tolerance plus Precision2 are not snapped,
                    ' because moving one of their ends by up to that tolerance could collapse or
                    ' flip them.
                    If _curve.Length < 0.006561679790026247 + GeometryMath.Precision2 Then
                        IsAdjust = False
                    End If
                    ' Passing the wider tolerance as addValue makes IsJoinCurves accept gaps up to
                    ' 0.006561679790026247 + Precision2.
                    If GeometryMath.IsJoinCurves(curve1, _curve, IsAdjust, 0.006561679790026247) Then
                        If _curve Is Nothing Then
                            usedList.Add(j)
                            Exit For
                        End If
                        If bStandard Then
                            Dim tmpCurve As Curve = Nothing
                            ' Orientation is decided against the chain's last end only. If
                            ' IsJoinCurves matched the chain curve's start instead, tmpCurve stays
                            ' Nothing, the curve stays unused, and the scan moves to the next one.
                            If curve1.GetEndPoint(1).DistanceTo(_curve.GetEndPoint(1)) < 0.006561679790026247 Then
                                tmpCurve = ReverseCurve(_curve)
                            ElseIf curve1.GetEndPoint(1).DistanceTo(_curve.GetEndPoint(0)) < 0.006561679790026247 Then
                                tmpCurve = _curve
                            End If

                            If tmpCurve IsNot Nothing Then

                                ' A curve that continues the last one on the same line or circle
                                ' replaces it with one merged curve. This way a straight run split
                                ' into pieces stays a single edge of the loop.
                                If GeometryMath.IsParallelAndEqualLine(curve1, tmpCurve) Then
                                    If TypeOf tmpCurve Is Line Then
                                        Dim liner As Line = Nothing
                                        Try
                                            ' The merged line runs from the old start to the new
                                            ' end. CreateBound throws when those points are too
                                            ' close, for example when the new piece folds back to
                                            ' the start; the piece is then appended unmerged.
                                            liner = Line.CreateBound(curve1.GetEndPoint(0), tmpCurve.GetEndPoint(1))
                                            listCurve.Item(listCurve.Size - 1) = liner
                                        Catch ex As Exception
                                            listCurve.Append(tmpCurve)
                                        End Try

                                    ElseIf TypeOf tmpCurve Is Arc Then
                                        Dim a11 As Arc = tmpCurve
                                        Dim a12 As Arc = curve1
                                        Dim ptc As XYZ = a11.Center
                                        ' The merged arc spans from the previous arc's start
                                        ' to the new arc's end parameter, swapped into ascending
                                        ' order. Both are measured in the new arc's own axes,
                                        ' which the merged arc is built with.
                                        Dim v0 As XYZ = a12.GetEndPoint(0) - ptc
                                        Dim s0 As Double = Math.Atan2(v0.DotProduct(a11.YDirection), v0.DotProduct(a11.XDirection))
                                        ' These two checks move s0 by whole turns into the window
                                        ' just below the new arc's start parameter, so the merged
                                        ' sweep runs forward from the previous arc's start.
                                        ' Example: a previous arc from angle 0 to 0.5 and a new
                                        ' arc from 0.5 to 1.0 in the same axes give s0 = 0, which
                                        ' both checks keep, and a merged arc from 0 to 1.0.
                                        If s0 > a11.GetEndParameter(0) Then s0 -= 2 * Math.PI
                                        If s0 <= a11.GetEndParameter(0) - 2 * Math.PI Then s0 += 2 * Math.PI
                                        Dim s1 As Double = a11.GetEndParameter(1)
                                        Dim rdius As Double
                                        ' The swap hands Arc.Create the lower angle first.
                                        If s0 > s1 Then
                                            Dim bs As Double = 0
                                            bs = s0
                                            s0 = s1
                                            s1 = bs
                                        End If
                                        rdius = a11.Radius
                                        Dim newArc As Arc = Arc.Create(ptc, rdius, s0, s1, a11.XDirection, a11.YDirection)
                                        listCurve.Item(listCurve.Size - 1) = newArc
                                    End If

                                Else
                                    listCurve.Append(tmpCurve)
                                End If

                                usedList.Add(j)
                                Exit For
                            End If

                        Else
                            listCurve.Append(_curve)
                            usedList.Add(j)
                            Exit For
                        End If

                    End If
                    j += 1
                Next
            End If
        Next
        ' Closure is tested once, after every pass. A chain of only two curves, or one whose ends
        ' do not meet within the wide tolerance, leaves the result empty.
        If listCurve.Size > 2 Then

            Dim curve3 As Curve = listCurve.Item(0)
            If GeometryMath.IsJoinCurves(curve3, listCurve.Item(listCurve.Size - 1), False, 0.006561679790026247) Then
                rtnCloseCurveArr.Append(listCurve)
                listCurve = New CurveArray
            End If
        End If
        Return rtnCloseCurveArr
    End Function
    ''' <summary>
    ''' Closes plan gaps in a loop taken in order. When a curve's end differs in X or Y from the
    ''' next curve's start, the curve is replaced by one from its own start to that next start; the
    ''' last curve is compared with the first. Coordinates are compared exactly, with no tolerance,
    ''' and a difference only in Z is left alone.
    ''' </summary>
    Public Function CheckCurveloop(ByVal cl As CurveArray) As CurveArray
        Dim _curvelooptmp As New CurveArray


        For i As Integer = 0 To cl.Size - 1
            ' ElementAtOrDefault gives Nothing outside the range, but i and i + 1 stay inside it,
            ' with the last curve wrapping to index 0.
            Dim curvec As Curve = cl.Cast(Of Object)().ElementAtOrDefault(i)
            Dim curvecNext As Curve = Nothing
            If i = cl.Size - 1 Then
                curvecNext = cl.Cast(Of Object)().ElementAtOrDefault(0)
            Else
                curvecNext = cl.Cast(Of Object)().ElementAtOrDefault(i + 1)
            End If

            Dim p1 As XYZ = curvec.GetEndPoint(1)
            Dim p2 As XYZ = curvecNext.GetEndPoint(0)
            If p1.X <> p2.X OrElse p1.Y <> p2.Y Then
                ' IsCyclic is True for arcs. The replacement arc passes through the old arc's
                ' parametric middle, so it keeps its bulge while its end moves to the next start.
                If curvec.IsCyclic Then

                    Dim farc As Arc = Arc.Create(curvec.GetEndPoint(0), p2, CType(curvec, Arc).Evaluate(0.5, True))
                    _curvelooptmp.Append(farc)
                Else
                    ' A curve that is not cyclic is replaced by a straight line, so a spline that
                    ' needs correcting comes back as a line to the next start.
                    Dim fLine As Line = Line.CreateBound(curvec.GetEndPoint(0), p2)
                    _curvelooptmp.Append(fLine)
                End If
            Else
                _curvelooptmp.Append(curvec)

            End If
        Next
        Return _curvelooptmp
    End Function

    ''' <summary>
    ''' Chaining variant with no two-curve special case. At most one curve is appended per scan
    ''' pass, because every branch leaves the scan, and closure is tested after every outer step.
    ''' Closed chains are stored and a fresh chain starts; chains that never close are dropped.
    ''' </summary>
    Public Shared Function GetCloseCurveArr_RoomFloor(ByVal CurveArr As CurveArray, Optional ByVal bStandard As Boolean = True) As CurveArrArray
        Dim rtnCloseCurveArr As CurveArrArray = New CurveArrArray
        Dim listCurve As CurveArray
        Dim usedList As New List(Of Integer)
        listCurve = New CurveArray
        For i As Integer = 0 To CurveArr.Size - 1
            If listCurve.Size = 0 Then
                If usedList.Contains(i) Then
                    Continue For
                End If
                listCurve.Append(CurveArr.Item(i))
                usedList.Add(i)
            Else
                Dim j As Integer = 0
                For Each _curve As Curve In CurveArr
                    If usedList.Contains(j) Then
                        j += 1
                        Continue For
                    End If
                    Dim curve1 As Curve = listCurve.Item(listCurve.Size - 1)
                    ' The tolerance is Precision2 with snapping on, so the snapped copy returned
                    ' through ByRef is the one that gets appended.
                    If GeometryMath.IsJoinCurves(curve1, _curve, True, 0) Then
                        If _curve Is Nothing Then
                            usedList.Add(j)
                            Exit For
                        End If
                        If bStandard Then

                            If curve1.GetEndPoint(1).DistanceTo(_curve.GetEndPoint(1)) < GeometryMath.Precision2 Then
                                Dim tmpCurve As Curve = ReverseCurve(_curve)
                                ' ReverseCurve returns Nothing for types other than Line and Arc.
                                ' Such a curve is still marked used, so it is left out of every
                                ' chain.
                                If tmpCurve IsNot Nothing Then listCurve.Append(tmpCurve)
                                usedList.Add(j)
                                Exit For
                            ElseIf curve1.GetEndPoint(1).DistanceTo(_curve.GetEndPoint(0)) < GeometryMath.Precision2 Then
                                listCurve.Append(_curve)
                                usedList.Add(j)
                                Exit For
                            End If
                        Else
                            listCurve.Append(_curve)
                            usedList.Add(j)
                            Exit For
                        End If
                    End If
                    j += 1
                Next
            End If
            ' The closure check also runs on seed steps, but a fresh chain of one curve never
            ' passes the size test.
            If listCurve.Size > 2 Then
                Dim curve3 As Curve = listCurve.Item(0)
                If GeometryMath.IsJoinCurves(curve3, listCurve.Item(listCurve.Size - 1), False, 0) Then
                    rtnCloseCurveArr.Append(listCurve)
                    listCurve = New CurveArray
                    i = 0
                End If
            End If
        Next

        Return rtnCloseCurveArr
    End Function

    ''' <summary>
    ''' Grows one line to cover a list of lines lying along it. A line with both ends within 0.001
    ''' of the current line changes nothing. Otherwise, its end farther from the current line
    ''' becomes a new end, paired with whichever current end is farther from it. Example: current
    ''' (0,0)-(5,0) and next (4,0)-(8,0) give distances 0 and 3, so (8,0) is taken and paired with
    ''' (0,0). An empty list returns Nothing.
    ''' </summary>
    Public Shared Function MergerLines(ByVal lines As List(Of Line)) As Line
        Dim mainLine As Line = Nothing

        For Each curLine As Line In lines
            If mainLine Is Nothing Then
                mainLine = curLine
            Else
                Dim pt0 As XYZ = curLine.GetEndPoint(0)
                Dim pt1 As XYZ = curLine.GetEndPoint(1)
                Dim dis0 As Double = mainLine.Distance(pt0)
                Dim dis1 As Double = mainLine.Distance(pt1)
                If dis0 > 0.001 OrElse dis1 > 0.001 Then
                    Dim ptx As XYZ = XYZ.Zero
                    If dis0 > dis1 Then
                        ptx = pt0
                    Else
                        ptx = pt1
                    End If
                    Dim pt2 As XYZ = mainLine.GetEndPoint(0)
                    Dim pt3 As XYZ = mainLine.GetEndPoint(1)
                    If (pt2.DistanceTo(ptx) > pt3.DistanceTo(ptx)) Then
                        mainLine = Line.CreateBound(pt2, ptx)
                    Else
                        mainLine = Line.CreateBound(pt3, ptx)
                    End If
                End If
            End If
        Next

        Return mainLine
    End Function
    ''' <summary>
    ''' Same merge for a list of Curve: the For Each converts each item to Line, so every item must
    ''' be a Line or the loop throws. NewCutCurve relies on this overload.
    ''' </summary>
    Public Shared Function MergerLines(ByVal lines As List(Of Curve)) As Curve
        Dim mainLine As Line = Nothing

        For Each tmpline As Line In lines
            If mainLine Is Nothing Then
                mainLine = tmpline
            Else
                Dim pt0 As XYZ = tmpline.GetEndPoint(0)
                Dim pt1 As XYZ = tmpline.GetEndPoint(1)
                Dim dis0 As Double = mainLine.Distance(pt0)
                Dim dis1 As Double = mainLine.Distance(pt1)
                If dis0 > 0.001 OrElse dis1 > 0.001 Then
                    Dim ptx As XYZ = XYZ.Zero
                    If dis0 > dis1 Then
                        ptx = pt0
                    Else
                        ptx = pt1
                    End If
                    Dim pt2 As XYZ = mainLine.GetEndPoint(0)
                    Dim pt3 As XYZ = mainLine.GetEndPoint(1)
                    If (pt2.DistanceTo(ptx) > pt3.DistanceTo(ptx)) Then
                        mainLine = Line.CreateBound(pt2, ptx)
                    Else
                        mainLine = Line.CreateBound(pt3, ptx)
                    End If
                End If
            End If
        Next

        Return mainLine
    End Function

    ''' <summary>
    ''' Adds the part of closed loop curveArr2 that lies outside closed loop curveArr1, and replaces
    ''' curveArr1 with the merged boundary through the ByRef argument. It returns False and leaves
    ''' curveArr1 untouched in these cases: curveArr2 lies inside curveArr1; nothing of curveArr2 is
    ''' outside; nothing of curveArr1 survives; the walk runs too long; or the merged loop has fewer
    ''' curves than curveArr1.
    ''' </summary>
    Public Shared Function MergerCurves(ByRef curveArr1 As CurveArray, ByVal curveArr2 As CurveArray) As Boolean
        Dim newCurveArr As New CurveArray
        ' Boundary points count as outside here, so curveArr2 is skipped only when every curve
        ' start lies strictly inside curveArr1.
        If CurveArrInCurveArr(curveArr2, curveArr1) Then
            Return False
        End If
        Dim pt1z As Double = curveArr1.Item(0).GetEndPoint(0).Z
        Dim pt2z As Double = curveArr2.Item(0).GetEndPoint(0).Z
        ' curveArr2 is moved to curveArr1's height, read from the start of each array's first
        ' curve, so the cuts and polygon tests compare flat profiles at one Z.
        Dim moveZ As Double = pt1z - pt2z
        Dim newcurveArr2_ As New CurveArray
        If Math.Abs(moveZ) > GeometryMath.Precision Then
            Dim vertical As XYZ = New XYZ(0, 0, moveZ)
            Dim trans As Transform = Transform.CreateTranslation(vertical)
            For Each _curve As Curve In curveArr2
                Dim _curve_ As Curve = _curve.CreateTransformed(trans)
                newcurveArr2_.Append(_curve_)

            Next
        Else
            newcurveArr2_ = curveArr2
        End If

        '求所有交点
        Dim newcurveArr11 As CurveArray = New CurveArray
        Dim newcurveArr12 As CurveArray = New CurveArray
        ' These calls give the pieces of curveArr1 that are outside curveArr2 and not lying on it,
        ' then the pieces of curveArr2 that are outside curveArr1. Passing False for bDelEquals
        ' keeps curveArr2 pieces that lie on curveArr1's boundary.
        newcurveArr11 = CutCurveArr(curveArr1, newcurveArr2_)
        newcurveArr12 = CutCurveArr(newcurveArr2_, curveArr1, False)
        If newcurveArr12.Size = 0 Then
            Return False
        End If

        Dim newcurveArr21 As CurveArray = New CurveArray
        For Each _curve1 As Curve In newcurveArr11
            Dim bIn As Boolean = False
            For Each _curve2 As Curve In newcurveArr12
                ' Equal means the two pieces are the same curve, so boundary pieces shared by both
                ' loops are removed from the curveArr1 side.
                Dim setcom As SetComparisonResult = _curve1.Intersect(_curve2)
                If setcom = SetComparisonResult.Equal Then
                    bIn = True
                    Exit For
                End If
            Next
            If bIn = False Then
                newcurveArr21.Append(_curve1)
            End If
        Next

        If newcurveArr21.Size = 0 Then
            Return False
        End If
        Dim brk As Boolean = False
        Dim iiii = 0
        ' The loop runs one step past the end. On that step _curve1 is Nothing, so the walk can
        ' only bridge from the last piece and close the loop through curveArr2, unless brk already
        ' shows every bridge piece is used.
        For i As Integer = 0 To newcurveArr21.Size
            Dim _curve1 As Curve = Nothing
            If i = newcurveArr21.Size Then
                If brk Then
                    Exit For
                End If
            Else
                _curve1 = newcurveArr21.Item(i)
            End If
            If i = 0 Then
                newcurveArr.Append(_curve1)
            Else
                Dim endPt1 As XYZ = newcurveArr.Item(newcurveArr.Size - 1).GetEndPoint(1)
                ' A piece that starts where the merged chain ends is appended directly. Otherwise
                ' the chain has reached a gap that curveArr2 pieces must bridge.
                If _curve1 IsNot Nothing AndAlso endPt1.DistanceTo(_curve1.GetEndPoint(0)) < GeometryMath.Precision Then
                    newcurveArr.Append(_curve1)
                Else
                    If brk = False Then

                        ' Each k pass appends at most one bridge piece, and the next pass starts
                        ' from it. A bridge of several pieces is therefore built one piece per
                        ' pass, up to newcurveArr12.Size pieces.
                        For k = 0 To newcurveArr12.Size - 1
                            Dim endPt3 As XYZ = newcurveArr.Item(newcurveArr.Size - 1).GetEndPoint(1)
                            For Each _curve3 As Curve In newcurveArr12
                                Dim setcom2 As SetComparisonResult = newcurveArr.Item(newcurveArr.Size - 1).Intersect(_curve3)
                                ' A bridge piece must touch or cross the chain's last curve
                                ' (Overlap) or lie within it (Subset), and must start or end at
                                ' its end. A piece met end-first is reversed so the chain stays
                                ' head-to-tail.
                                If setcom2 = SetComparisonResult.Overlap OrElse setcom2 = SetComparisonResult.Subset Then
                                    If endPt3.DistanceTo(_curve3.GetEndPoint(0)) < GeometryMath.Precision Then
                                        newcurveArr.Append(_curve3)
                                        Exit For
                                    ElseIf endPt3.DistanceTo(_curve3.GetEndPoint(1)) < GeometryMath.Precision Then
                                        Dim _curveT As Curve = ReverseCurve(_curve3)
                                        newcurveArr.Append(_curveT)
                                        Exit For
                                    End If
                                End If

                            Next
                        Next

                        ' newcurveArr holds the pieces of newcurveArr21 chained so far plus the
                        ' bridges, so Size minus i counts the bridges. When that count reaches
                        ' newcurveArr12.Size, every outside piece of curveArr2 has been used and
                        ' the closing step at the end is skipped.
                        If newcurveArr.Size - i = newcurveArr12.Size Then
                            brk = True
                        End If
                        ' Stepping i back cancels the Next increment, so the same piece is tried
                        ' again against the bridged end.
                        i -= 1
                    End If
                End If
                iiii = iiii + 1
                ' Each step adds to iiii. More steps than both piece lists together means the
                ' pieces cannot be chained, and the merge is abandoned.
                If iiii > newcurveArr21.Size + newcurveArr12.Size Then
                    Return False
                End If
            End If

        Next
        ' A merged loop with fewer curves than curveArr1 is rejected.
        If newcurveArr.Size < curveArr1.Size Then
            Return False
        Else
            curveArr1 = newcurveArr


            Return True
        End If
    End Function

    ''' <summary>
    ''' Projects pt onto the plane along its normal. The normal is flipped to point from pt toward
    ''' the plane, and the step length is the distance to the plane's origin times the cosine of the
    ''' angle between them. Example: plane z = 0 with normal +Z and pt (1,2,5): v = (-1,-2,-5) is
    ''' more than π/2 from +Z, so vec = -Z, the step is 5, and the result is (1,2,0).
    ''' </summary>
    Public Shared Function PtToPlane(ByVal pt As XYZ, ByVal plane As Plane) As XYZ
        Dim ptPlane As XYZ = plane.Origin
        Dim vecPlane As XYZ = plane.Normal
        Dim v As XYZ = ptPlane - pt
        Dim vec As XYZ = vecPlane
        Dim aglRd As Double = v.AngleTo(vecPlane)
        If aglRd > Math.PI / 2 Then
            vec = -vecPlane
            aglRd = Math.PI - aglRd
        End If
        Dim dist As Double = pt.DistanceTo(ptPlane)
        Dim factor As Double = Math.Cos(aglRd) * dist
        ' Points within 0.000001 of the plane come back unchanged.
        If factor < 0.000001 Then
            Return pt
        Else
            Return pt + vec * factor
        End If
    End Function

    ''' <summary>
    ''' Maps a Line or an Arc onto the plane through its projected ends and its projected middle
    ''' point. Any exception while building the curve is swallowed and Nothing is returned; for
    ''' example, an arc seen edge-on projects to three points on one line, which Arc.Create rejects.
    ''' Other curve types also give Nothing.
    ''' </summary>
    Public Shared Function CurveToPlane(ByVal curve As Curve, ByVal plane As Plane) As Curve
        Dim newcurve As Curve = Nothing
        Dim pt0 As XYZ = PtToPlane(curve.GetEndPoint(0), plane)
        Dim pt1 As XYZ = PtToPlane(curve.GetEndPoint(1), plane)
        Dim pt2 As XYZ = PtToPlane(GeometryMath.GetCenterPtForCurve(curve), plane)
        Try
            If TypeOf curve Is Line Then
                newcurve = GeometryClass.CreateLine(pt0, pt1)
            ElseIf TypeOf curve Is Arc Then
                newcurve = Arc.Create(pt0, pt1, pt2)
            End If
        Catch ex As Exception

        End Try

        Return newcurve
    End Function
    ''' <summary>
    ''' Curves that fail to project are skipped, so the result can be shorter than the input and no
    ''' longer closed.
    ''' </summary>
    Public Shared Function CurveArrToPlane(ByVal CurveArr As CurveArray, ByVal plane As Plane) As CurveArray
        Dim newCurveArr As New CurveArray
        For Each _curve As Curve In CurveArr
            Dim newcurve As Curve = CurveToPlane(_curve, plane)
            If newcurve Is Nothing Then
                Continue For
            Else
                newCurveArr.Append(newcurve)
            End If
        Next
        Return newCurveArr
    End Function

    ''' <summary>
    ''' Raises each curve by Z on top of its own end heights. The arc's third point takes the start
    ''' height plus Z, so a sloped arc is rebuilt through a middle point at its start level. Types
    ''' other than Line and Arc reach Append as Nothing.
    ''' </summary>
    Public Shared Function CurveArrVerticalToZUp(ByVal curveArr As CurveArray, ByVal Z As Double) As CurveArray
        Dim newCurveArr As New CurveArray
        For Each _curve As Curve In curveArr
            Dim newcurve As Curve = Nothing
            Dim pt0Z As Double = _curve.GetEndPoint(0).Z
            Dim pt1Z As Double = _curve.GetEndPoint(1).Z
            Dim pt0 As XYZ = _curve.GetEndPoint(0)
            Dim pt1 As XYZ = _curve.GetEndPoint(1)
            Dim ptc As XYZ = GetCenterPtForCurve(_curve)
            If TypeOf _curve Is Line Then
                newcurve = GeometryClass.CreateLine(New XYZ(pt0.X, pt0.Y, pt0Z + Z), New XYZ(pt1.X, pt1.Y, pt1Z + Z))
            ElseIf TypeOf _curve Is Arc Then
                newcurve = Arc.Create(New XYZ(pt0.X, pt0.Y, pt0Z + Z), New XYZ(pt1.X, pt1.Y, pt1Z + Z), New XYZ(ptc.X, ptc.Y, pt0Z + Z))
            End If
            newCurveArr.Append(newcurve)
        Next
        Return newCurveArr
    End Function
    ''' <summary>
    ''' Flattens lines, arcs and Hermite splines onto height Z. If any of them fails to rebuild, the
    ''' whole result is cleared, so callers get either every supported curve or an empty array.
    ''' Curves of other types are left out without clearing.
    ''' </summary>
    Public Shared Function CurveArrVerticalToZ(ByVal curveArr As CurveArray, ByVal Z As Double) As CurveArray
        Dim newCurveArr As New CurveArray
        Dim b As Boolean = False
        Dim mapDic As New Dictionary(Of Integer, Curve)
        Dim ix As Integer = 0
        For Each _curve As Curve In curveArr
            Dim newcurve As Curve = Nothing

            Dim pt0 As XYZ = _curve.GetEndPoint(0)
            Dim pt1 As XYZ = _curve.GetEndPoint(1)
            Dim ptc As XYZ = GetCenterPtForCurve(_curve)
            If TypeOf _curve Is Line Then
                Try
                    newcurve = GeometryClass.CreateLine(New XYZ(pt0.X, pt0.Y, Z), New XYZ(pt1.X, pt1.Y, Z))
                Catch ex As Exception
                    b = True
                    mapDic.Add(ix, _curve)
                End Try

            ElseIf TypeOf _curve Is Arc Then
                Try
                    newcurve = Arc.Create(New XYZ(pt0.X, pt0.Y, Z), New XYZ(pt1.X, pt1.Y, Z), New XYZ(ptc.X, ptc.Y, Z))
                Catch ex As Exception

                    b = True
                    mapDic.Add(ix, _curve)
                End Try
            ElseIf TypeOf _curve Is HermiteSpline Then
                Try
                    Dim spline As HermiteSpline = CType(_curve, HermiteSpline)
                    ' The spline is rebuilt from its flattened control points alone, as a
                    ' non-periodic spline; the original end tangents are not passed on.
                    Dim lst As List(Of XYZ) = spline.ControlPoints.ToList().Select(Function(x) New XYZ(x.X, x.Y, Z)).ToList()
                    newcurve = HermiteSpline.Create(lst, False)
                Catch ex As Exception

                    b = True
                    mapDic.Add(ix, _curve)
                End Try

            End If
            If newcurve IsNot Nothing Then
                newCurveArr.Append(newcurve)
            End If
            ix = ix + 1
        Next
        If b Then
            newCurveArr.Clear()
        End If
        Return newCurveArr
    End Function
    ''' <summary>
    ''' Same flattening as CurveArrVerticalToZ for a list, but without error handling: an exception
    ''' from building a curve reaches the caller. Types other than Line and Arc reach Append as
    ''' Nothing.
    ''' </summary>
    Public Shared Function CurveListVerticalToZ(ByVal curveArr As List(Of Curve), ByVal Z As Double) As CurveArray
        Dim newCurveArr As New CurveArray
        For Each _curve As Curve In curveArr
            Dim newcurve As Curve = Nothing

            Dim pt0 As XYZ = _curve.GetEndPoint(0)
            Dim pt1 As XYZ = _curve.GetEndPoint(1)
            Dim ptc As XYZ = GetCenterPtForCurve(_curve)
            If TypeOf _curve Is Line Then
                newcurve = GeometryClass.CreateLine(New XYZ(pt0.X, pt0.Y, Z), New XYZ(pt1.X, pt1.Y, Z))
            ElseIf TypeOf _curve Is Arc Then
                newcurve = Arc.Create(New XYZ(pt0.X, pt0.Y, Z), New XYZ(pt1.X, pt1.Y, Z), New XYZ(ptc.X, ptc.Y, Z))
            End If
            newCurveArr.Append(newcurve)
        Next
        Return newCurveArr
    End Function
    ''' <summary>
    ''' A curve with level ends (within Precision) is moved by a translation, which keeps its exact
    ''' shape and works for any type. Example: ends at height 3 with Z = 0 give a move of -3. Sloped
    ''' curves are rebuilt flat for Line and Arc only; other types return Nothing.
    ''' </summary>
    Public Shared Function CurveVerticalToZ(ByVal curve As Curve, ByVal Z As Double) As Curve
        Dim newcurve As Curve = Nothing
        Dim pt0z As Double = curve.GetEndPoint(0).Z
        Dim pt1z As Double = curve.GetEndPoint(1).Z
        If double_equals(pt0z, pt1z) Then
            newcurve = curve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, Z - pt0z)))
        Else
            Dim pt0 As XYZ = curve.GetEndPoint(0)
            Dim pt1 As XYZ = curve.GetEndPoint(1)
            Dim ptc As XYZ = GetCenterPtForCurve(curve)
            If TypeOf curve Is Line Then
                newcurve = GeometryClass.CreateLine(New XYZ(pt0.X, pt0.Y, Z), New XYZ(pt1.X, pt1.Y, Z))
            ElseIf TypeOf curve Is Arc Then
                newcurve = Arc.Create(New XYZ(pt0.X, pt0.Y, Z), New XYZ(pt1.X, pt1.Y, Z), New XYZ(ptc.X, ptc.Y, Z))
            End If
        End If

        Return newcurve
    End Function
    ''' <summary>
    ''' Same logic as CurveVerticalToZ for the CxCurve types. It reads the ends at Evaluate(0) and
    ''' Evaluate(1) and the arc's third point at Evaluate(0.5).
    ''' </summary>
    Public Shared Function CurveVerticalToZ1(ByVal curve As CxCurve, ByVal Z As Double) As CxCurve
        Dim newcurve As CxCurve = Nothing
        Dim pt0z As Double = curve.Evaluate(0).Z
        Dim pt1z As Double = curve.Evaluate(1).Z
        If double_equals(pt0z, pt1z) Then
            newcurve = curve.CreateTransformed(CxTransform.TranslateTranform(New CxXYZ(0, 0, Z - pt0z)))
        Else
            Dim pt0 As CxXYZ = curve.Evaluate(0)
            Dim pt1 As CxXYZ = curve.Evaluate(1)
            Dim ptc As CxXYZ = curve.Evaluate(0.5)
            If TypeOf curve Is CxLine Then
                newcurve = New CxLine(New CxXYZ(pt0.X, pt0.Y, Z), New CxXYZ(pt1.X, pt1.Y, Z))
            ElseIf TypeOf curve Is CxArc Then
                newcurve = New CxArc(New CxXYZ(pt0.X, pt0.Y, Z), New CxXYZ(pt1.X, pt1.Y, Z), New CxXYZ(ptc.X, ptc.Y, Z))
            End If
        End If

        Return newcurve
    End Function
    ''' <summary>
    ''' Collects the parts of curve that each solid of elem reports from IntersectWithCurve with
    ''' default options. Results from all solids are appended in turn, so solids that share space
    ''' can add overlapping parts. No solids gives an empty array.
    ''' </summary>
    Public Shared Function GetCurvesInElem(ByVal doc As Document, ByVal curve As Curve, ByVal elem As Element) As CurveArray
        Dim curveArrRtn As New CurveArray
        Dim solids As List(Of Solid) = GeometryClass.GetSolidFromInstance(doc, elem)
        If solids.Count = 0 Then
            Return curveArrRtn
        End If
        For Each elemSolid As Solid In solids
            Dim scIntersect As SolidCurveIntersection = elemSolid.IntersectWithCurve(curve, Nothing)
            If scIntersect.SegmentCount = 0 Then
                Continue For
            Else
                For Each cv As Curve In scIntersect
                    curveArrRtn.Append(cv)
                Next
            End If
        Next
        Return curveArrRtn
    End Function

    ''' <summary>
    ''' Lays curve onto the floor's top face (UpOrDown = 1) or bottom face (-1); UpOrDown must be
    ''' one of these two values. The curve is moved to the outline height, trimmed to the outline,
    ''' and cut where it crosses the loops returned in curveArr2. Each piece whose middle lies over
    ''' the chosen face is then replaced by a line between the face points found above or below its
    ''' ends.
    ''' </summary>
    Public Shared Function CurveVerticalToFloor(ByVal doc As Document, ByVal curve As Curve, ByVal floor As Floor, ByVal UpOrDown As Integer) As CurveArray
        Dim curveArrRtn As New CurveArray
        'UpOrDown -1 :FaceDOWN
        '         1 :FaceUP
        Dim listCurve As New List(Of Curve)
        Dim curveArr As New CurveArray
        Dim curveArr2 As New CurveArrArray
        GeometryClass.GetPmCurveArrFromFloor(doc, doc.Application, floor, curveArr, curveArr2, 0, False)

        ' The outline height is read from the start of the outline's first curve; the move keeps
        ' the curve's shape.
        Dim trans_ As Transform = Transform.CreateTranslation(New XYZ(0, 0, curveArr.Item(0).GetEndPoint(0).Z - curve.GetEndPoint(0).Z))
        Dim curve4 As Curve = curve.CreateTransformed(trans_)
        ' The ByRef form leaves curve4 as its piece inside or on the outline, or Nothing when
        ' there is none. The outside pieces in the returned list are discarded.
        CutCurve(curve4, curveArr)
        If curve4 Is Nothing Then
            Return curveArrRtn
        End If

        Dim listPt As New List(Of XYZ)
        For Each _curveArr3 As CurveArray In curveArr2
            For Each _curve As Curve In _curveArr3
                Dim _curve1 As Curve = _curve
                Dim changeZZ As Double = curve4.GetEndPoint(0).Z - _curve.GetEndPoint(0).Z
                Dim changeZZ1 As Double = curve4.GetEndPoint(0).Z - _curve.GetEndPoint(1).Z
                ' Loop curves at another height are rebuilt flat at curve4's height, so Intersect
                ' can find plan crossings. Because the comparison with 0 is exact, any height
                ' difference triggers the rebuild.
                If Math.Abs(changeZZ) > 0 OrElse Math.Abs(changeZZ1) > 0 Then
                    Dim pt0 As XYZ = _curve.GetEndPoint(0)
                    Dim pt1 As XYZ = _curve.GetEndPoint(1)
                    Dim ptc As XYZ = GetCenterPtForCurve(_curve)


                    Dim cH As Double = curve4.GetEndPoint(0).Z
                    If TypeOf _curve Is Line Then
                        _curve1 = GeometryClass.CreateLine(New XYZ(pt0.X, pt0.Y, cH), New XYZ(pt1.X, pt1.Y, cH))
                    ElseIf TypeOf _curve Is Arc Then
                        _curve1 = Arc.Create(New XYZ(pt0.X, pt0.Y, cH), New XYZ(pt1.X, pt1.Y, cH), New XYZ(ptc.X, ptc.Y, cH))
                    End If
                End If

                Dim setCom As SetComparisonResult
                Dim curveArr4 As IntersectionResultArray = Nothing

                setCom = curve4.Intersect(_curve1, curveArr4)


                If curveArr4 Is Nothing Then
                    Continue For
                End If
                For i As Integer = 0 To curveArr4.Size - 1
                    Dim pt As XYZ = curveArr4.Item(i).XYZPoint
                    listPt.Add(pt)
                Next

            Next
        Next
        ' With no crossings, the trimmed curve is the only piece.
        If listPt.Count = 0 Then
            listCurve.Add(curve4)
        Else
            If listPt.Count <> 0 Then
                ' Cutting at every crossing produces pieces that the face test below keeps or
                ' drops one by one.
                listCurve = CutCurve(curve4, listPt)
            End If
        End If
        Dim listFace As List(Of PlanarFace) = Nothing
        Dim floorFace As PlanarFace = Nothing
        If UpOrDown = 1 Then
            listFace = GeometryClass.GetUFaceFromInstance(doc, doc.Application, floor)
        ElseIf UpOrDown = -1 Then
            listFace = GeometryClass.GetDFaceFromInstance(doc, doc.Application, floor)
        End If
        If listFace.Count = 0 Then
            Return curveArrRtn
        End If
        floorFace = listFace.Item(0)

        For Each _curve As Curve In listCurve

            ' Probe lines reach 65 above and below each end and the middle of a piece. The middle
            ' probe decides whether the piece lies over the face at all. Only the first face in
            ' the list is used.
            Dim upVector As New XYZ(0, 0, 65)
            Dim line0 As Line = GeometryClass.CreateLine(_curve.GetEndPoint(0) - upVector, _curve.GetEndPoint(0) + upVector)
            Dim line1 As Line = GeometryClass.CreateLine(_curve.GetEndPoint(1) - upVector, _curve.GetEndPoint(1) + upVector)
            Dim line2 As Line = GeometryClass.CreateLine(GetCenterPtForCurve(_curve) - upVector, GetCenterPtForCurve(_curve) + upVector)
            Dim iresults2 As IntersectionResultArray = Nothing
            floorFace.Intersect(line2, iresults2)
            If iresults2 Is Nothing OrElse iresults2.Size = 0 Then
                Continue For
            End If
            Dim iresults0 As IntersectionResultArray = Nothing
            floorFace.Intersect(line0, iresults0)
            Dim iresults1 As IntersectionResultArray = Nothing
            floorFace.Intersect(line1, iresults1)
            Dim curveT As Curve
            ' If either end probe misses the face, the flat piece is kept unchanged. Otherwise a
            ' straight line joins the two face hits, so an arc piece comes back as a line on the
            ' face.
            If iresults0 Is Nothing OrElse iresults1 Is Nothing Then
                curveT = _curve
            Else
                curveT = GeometryClass.CreateLine(iresults0.Item(0).XYZPoint, iresults1.Item(0).XYZPoint)
            End If
            If curveT IsNot Nothing Then
                curveArrRtn.Append(curveT)
            End If
        Next
        Return curveArrRtn
    End Function

    ''' <summary>
    ''' Splits a Line or an Arc at the given points. Each point is inserted into the span of the
    ''' running point list that it lies on, so the list stays ordered along the curve and points off
    ''' the curve are ignored. Example: line (0,0)-(10,0) with points (7,0) and (3,0) gives [0,10],
    ''' then [0,7,10], then [0,3,7,10], and so three lines. Other curve types return an empty list.
    ''' </summary>
    Public Shared Function CutCurve(ByVal curve As Curve, ByVal pts As List(Of XYZ)) As List(Of Curve)
        Dim listCurve As New List(Of Curve)
        Dim pt0 As XYZ = curve.GetEndPoint(0)
        Dim pt1 As XYZ = curve.GetEndPoint(1)
        If TypeOf curve Is Line Then
            Dim ptList As New List(Of XYZ)
            ptList.Add(pt0)
            ptList.Add(pt1)
            For Each _pt As XYZ In pts
                ' Points within Precision2 of either original end are skipped; the first and last
                ' list items always remain the curve's own ends.
                If _pt.DistanceTo(ptList.Item(0)) < GeometryMath.Precision2 Or _pt.DistanceTo(ptList.Item(ptList.Count - 1)) < GeometryMath.Precision2 Then
                    Continue For
                End If
                For i As Integer = 0 To ptList.Count - 2
                    Dim pt11 As XYZ = ptList.Item(i)
                    Dim pt12 As XYZ = ptList.Item(i + 1)
                    Dim d1c As Double = pt11.DistanceTo(pt12)
                    Dim d11 As Double = pt11.DistanceTo(_pt)
                    Dim d12 As Double = pt12.DistanceTo(_pt)
                    ' A point lies on a span when its distances to the two span ends add up to the
                    ' span length within Precision.
                    If GeometryMath.double_equals(d1c, d11 + d12) Then
                        ptList.Insert(i + 1, _pt)

                        Exit For
                    End If
                Next
            Next


            For i As Integer = 0 To ptList.Count - 2
                Dim pt00 As XYZ = ptList.Item(i)
                Dim pt01 As XYZ = ptList.Item(i + 1)
                ' Spans shorter than Precision2, which come from points that nearly coincide,
                ' produce no line.
                If pt00.DistanceTo(pt01) < GeometryMath.Precision2 Then
                    Continue For
                End If
                Dim line1 As Line = Nothing
                ' When the line cannot be built, the span is joined with the next one, and i += 1
                ' skips the next point.
                Try
                    line1 = GeometryClass.CreateLine(pt00, pt01)
                Catch ex As Exception
                    pt01 = ptList.Item(i + 2)
                    line1 = GeometryClass.CreateLine(pt00, pt01)
                    i += 1
                End Try
                If line1 IsNot Nothing Then
                    listCurve.Add(line1)
                End If

            Next
        End If
        If TypeOf curve Is Arc Then
            ' Arcs longer than half their circle return an empty list. The span test below uses
            ' AngleTo, which never exceeds π, so a wider span could not be measured.
            If curve.Length > Math.PI * (CType(curve, Arc).Radius) Then
                Return listCurve
            End If
            Dim srcArc As Arc = curve
            Dim pt As XYZ = srcArc.Center
            Dim r As Double = srcArc.Radius
            Dim ang0 As Double = srcArc.GetEndParameter(0)
            Dim ang1 As Double = srcArc.GetEndParameter(1)
            Dim ptList As New List(Of XYZ)
            Dim angS As Double
            Dim angE As Double
            ptList.Add(pt0)
            ptList.Add(pt1)
            For Each _pt As XYZ In pts
                If _pt.DistanceTo(ptList.Item(0)) < GeometryMath.Precision Or _pt.DistanceTo(ptList.Item(ptList.Count - 1)) < GeometryMath.Precision Then
                    Continue For
                End If
                For i As Integer = 0 To ptList.Count - 2
                    Dim pt11 As XYZ = ptList.Item(i)
                    Dim pt12 As XYZ = ptList.Item(i + 1)
                    Dim v1 As XYZ = pt11 - pt
                    Dim v2 As XYZ = pt12 - pt
                    Dim accValue As Double = v1.AngleTo(v2)
                    Dim v11 As XYZ = _pt - pt
                    Dim dis11 As Double = v11.AngleTo(v1)
                    Dim dis12 As Double = v11.AngleTo(v2)
                    ' A point lies in a span when the angles from the center to it and to both
                    ' span ends add up to the span's angle, within Precision.
                    If GeometryMath.double_equals(dis11 + dis12, accValue) Then
                        ptList.Insert(i + 1, _pt)
                        Exit For
                    End If
                Next
            Next


            ' Pieces are rebuilt one after another from the arc's start parameter, each sweep
            ' being the angle between its two points. All pieces use the source arc's axes, so
            ' their parameters share one zero direction. Example: an arc from 0 to π/2 cut at its
            ' 45° point gives pieces from 0 to π/4 and from π/4 to π/2.
            For i As Integer = 0 To ptList.Count - 2
                Dim pt0i As XYZ = ptList.Item(i)
                Dim pt1i As XYZ = ptList.Item(i + 1)
                Dim arc1 As Arc = Nothing

                Dim v2 As XYZ = pt0i - pt
                Dim v3 As XYZ = pt1i - pt
                Dim accValue As Double = v2.AngleTo(v3)
                angS = ang0
                angE = angS + accValue
                ang0 = angE
                arc1 = Arc.Create(pt, r, angS, angE, srcArc.XDirection, srcArc.YDirection)
                listCurve.Add(arc1)
                angS = angE
            Next

        End If
        Return listCurve
    End Function
    ''' <summary>
    ''' Trims curve against a closed profile: all intersections are gathered, exact duplicates
    ''' removed, and the curve split at the rest. The ByRef curve becomes the first piece whose
    ''' midpoint is inside or on the profile, or Nothing; every other piece is returned. Without
    ''' intersections, the returned list is empty and curve is kept only when its end lies inside or
    ''' on the profile.
    ''' </summary>
    Public Shared Function CutCurve(ByRef curve As Curve, ByVal curveArr As CurveArray) As List(Of Curve)
        Dim rtnList As New List(Of Curve) ' +++++cut curve+++
        Dim listPt As New List(Of XYZ)
        For Each _curve As Curve In curveArr
            Dim iresults2 As IntersectionResultArray = Nothing
            Dim setcom As SetComparisonResult
            setcom = curve.Intersect(_curve, iresults2)
            If iresults2 Is Nothing Then
                Continue For
            End If
            For i As Integer = 0 To iresults2.Size - 1
                Dim pt As XYZ = iresults2.Item(i).XYZPoint
                listPt.Add(pt)
            Next
        Next
        Dim listPt2 As New List(Of XYZ)
        Dim listAxis As New List(Of axisData)
        ' Duplicates are compared exactly, as when the curve passes through a vertex shared by two
        ' profile curves. Points that are only nearly equal stay in the list, and CutCurve's span
        ' rules handle them.
        For i As Integer = 0 To listPt.Count - 1
            Dim x As Double = listPt(i).X
            Dim y As Double = listPt(i).Y
            Dim z As Double = listPt(i).Z

            Dim axisInt As Integer = 0

            For Each axis1 As axisData In listAxis
                If axis1.x = x AndAlso axis1.y = y AndAlso axis1.z = z Then
                    axisInt = axisInt + 1
                End If
            Next
            If axisInt = 0 Then
                listPt2.Add(listPt.Item(i))
                Dim axis As New axisData
                axis.x = x
                axis.y = y
                axis.z = z
                listAxis.Add(axis)
            End If
        Next
        ' From here on, listPt holds each intersection point once.
        listPt = listPt2
        If listPt.Count = 0 Then
            If PtInPloygon(curve.GetEndPoint(1), curveArr, True) Then
                Return rtnList
            Else
                curve = Nothing
                Return rtnList
            End If

        End If
        ' curve is cleared right after the split, so it stays Nothing unless an inside piece is
        ' found.
        Dim _list As List(Of Curve) = CutCurve(curve, listPt)
        curve = Nothing

        Dim bStandard As Boolean = False
        For Each _curve As Curve In _list
            Dim centerPt As XYZ = GeometryGraphy.GetCenterPtForCurve(_curve)
            ' Only the first inside piece becomes curve; later inside pieces are returned together
            ' with the outside ones.
            If PtInPloygon(centerPt, curveArr, True) AndAlso bStandard = False Then
                bStandard = True
                curve = _curve
            Else
                rtnList.Add(_curve)
            End If
        Next

        Return rtnList
    End Function
    ''' <summary>
    ''' Variant that keeps the pieces lying between intersection points instead of those inside the
    ''' profile. A piece stays when its midpoint lies on a segment joining any two intersection
    ''' points, and curve becomes those pieces merged into one line. Without intersections, the
    ''' start point decides as in CutCurve. The kept pieces must be lines for the merge.
    ''' </summary>
    Public Shared Function NewCutCurve(ByRef curve As Curve, ByVal curveArr As CurveArray) As List(Of Curve)
        Dim rtnList As New List(Of Curve) ' +++++cut curve+++
        Dim listPt As New List(Of XYZ)
        For Each _curve As Curve In curveArr
            Dim iresults2 As IntersectionResultArray = Nothing
            Dim setcom As SetComparisonResult
            setcom = curve.Intersect(_curve, iresults2)
            If iresults2 Is Nothing Then
                Continue For
            End If
            For i As Integer = 0 To iresults2.Size - 1
                Dim pt As XYZ = iresults2.Item(i).XYZPoint
                listPt.Add(pt)
            Next
        Next
        If listPt.Count = 0 Then
            If PtInPloygon(curve.GetEndPoint(0), curveArr, True) Then
                Return rtnList
            Else
                curve = Nothing
                Return rtnList
            End If
        End If
        ' Repeated intersection points are not removed here; for lines, CutCurve skips the
        ' near-zero spans they create.
        Dim _list As List(Of Curve) = CutCurve(curve, listPt)
        curve = Nothing

        For Each _curve As Curve In _list
            Dim centerPt As XYZ = GeometryGraphy.GetCenterPtForCurve(_curve)
            ' For a straight curve, every piece between the outermost intersection points passes,
            ' since the segment joining those two points covers it.
            If PtInPloygon(centerPt, listPt) Then
                rtnList.Add(_curve)
            End If
        Next
        ' curve becomes the kept pieces merged into one line, or Nothing when none is kept.
        curve = MergerLines(rtnList)
        Return rtnList
    End Function

    ''' <summary>
    ''' Splits each curve of curveArr1 where it crosses curveArr2, then keeps the pieces outside
    ''' curveArr2. With bDelEquals, pieces lying within curves of curveArr2 are dropped as well.
    ''' Points on curveArr2's boundary count as outside, so a piece that only touches it at its ends
    ''' stays. Neither ByRef argument is reassigned.
    ''' </summary>
    Public Shared Function CutCurveArr(ByRef curveArr1 As CurveArray, ByRef curveArr2 As CurveArray, Optional ByVal bDelEquals As Boolean = True) As CurveArray
        'get cutCurve CurveArr1
        Dim curveArr11 As New CurveArray

        For Each _curve As Curve In curveArr1
            Dim listPt As New List(Of XYZ)
            For Each _curve2 As Curve In curveArr2
                Dim iresults2 As IntersectionResultArray = Nothing
                Dim setcom As SetComparisonResult
                setcom = _curve.Intersect(_curve2, iresults2)
                If iresults2 Is Nothing Then
                    Continue For
                End If
                For i As Integer = 0 To iresults2.Size - 1
                    Dim pt As XYZ = iresults2.Item(i).XYZPoint
                    listPt.Add(pt)
                Next
            Next
            If listPt.Count = 0 Then
                curveArr11.Append(_curve)
            Else
                Dim cutList As List(Of Curve) = CutCurve(_curve, listPt)
                For Each _curve3 As Curve In cutList
                    curveArr11.Append(_curve3)
                Next
            End If
        Next
        Dim newcurveArr22 As New CurveArray
        For Each _curve4 As Curve In curveArr11
            Dim pt42 As XYZ = _curve4.GetEndPoint(0)
            Dim pt41 As XYZ = _curve4.GetEndPoint(1)

            ' CurveOnCurveArray with bIn True requires the piece's ends and middle to lie on a
            ' single curve of curveArr2.
            If bDelEquals AndAlso CurveOnCurveArray(_curve4, curveArr2, True) Then
                Continue For
            End If

            ' The chord midpoint is tested, not the curve's middle, together with both ends. Any
            ' of the three lying strictly inside curveArr2 removes the piece.
            Dim ptCZ As XYZ = (pt42 + pt41) / 2
            If (PtInPloygon(ptCZ, curveArr2, False)) OrElse PtInPloygon(pt42, curveArr2, False) OrElse PtInPloygon(pt41, curveArr2, False) Then
                Continue For
            End If
            newcurveArr22.Append(_curve4)
        Next
        Return newcurveArr22
    End Function

    ''' <summary>
    ''' Center of the bounding box of all curve ends; arc bulges are ignored. The first curve seeds
    ''' the minimums from its start and the maximums from its end, and every later end updates both.
    ''' An empty array returns the origin.
    ''' </summary>
    Public Shared Function GetCenterPtForCurveArr(ByVal curveArray As CurveArray) As XYZ
        Dim xmin As Double = 0
        Dim ymin As Double = 0
        Dim zmin As Double = 0
        Dim xmax As Double = 0
        Dim ymax As Double = 0
        Dim zmax As Double = 0
        Dim b As Integer = 0
        For Each _curve As Curve In curveArray
            If b = 0 Then
                xmin = _curve.GetEndPoint(0).X
                ymin = _curve.GetEndPoint(0).Y
                zmin = _curve.GetEndPoint(0).Z
                xmax = _curve.GetEndPoint(1).X
                ymax = _curve.GetEndPoint(1).Y
                zmax = _curve.GetEndPoint(1).Z
            Else
                xmin = Math.Min(_curve.GetEndPoint(0).X, xmin)
                ymin = Math.Min(_curve.GetEndPoint(0).Y, ymin)
                zmin = Math.Min(_curve.GetEndPoint(0).Z, zmin)
                xmin = Math.Min(_curve.GetEndPoint(1).X, xmin)
                ymin = Math.Min(_curve.GetEndPoint(1).Y, ymin)
                zmin = Math.Min(_curve.GetEndPoint(1).Z, zmin)

                xmax = Math.Max(_curve.GetEndPoint(0).X, xmax)
                ymax = Math.Max(_curve.GetEndPoint(0).Y, ymax)
                zmax = Math.Max(_curve.GetEndPoint(0).Z, zmax)
                xmax = Math.Max(_curve.GetEndPoint(1).X, xmax)
                ymax = Math.Max(_curve.GetEndPoint(1).Y, ymax)
                zmax = Math.Max(_curve.GetEndPoint(1).Z, zmax)
            End If
            b += 1
        Next

        Dim centerPt As XYZ = New XYZ((xmin + xmax) / 2, (ymin + ymax) / 2, (zmin + zmax) / 2)
        Return centerPt
    End Function
    ''' <summary>
    ''' Starts from the bounding-box center, then trims a 10-long probe along X and another along Y
    ''' through it to the floor outline with GetCurveInFloor. It returns the middle of the longer
    ''' surviving probe, which lies inside the outline even where the box center does not. When
    ''' neither probe survives, the box center is returned.
    ''' </summary>
    Public Shared Function GetCenterPtForCurveArr(ByVal curveArray As CurveArray, ByVal doc As Document, ByVal hostElem As Floor) As XYZ

        Dim xmin As Double = 0
        Dim ymin As Double = 0
        Dim zmin As Double = 0
        Dim xmax As Double = 0
        Dim ymax As Double = 0
        Dim zmax As Double = 0
        Dim b As Integer = 0
        For Each _curve As Curve In curveArray
            If b = 0 Then
                xmin = _curve.GetEndPoint(0).X
                ymin = _curve.GetEndPoint(0).Y
                zmin = _curve.GetEndPoint(0).Z
                xmax = _curve.GetEndPoint(1).X
                ymax = _curve.GetEndPoint(1).Y
                zmax = _curve.GetEndPoint(1).Z
            Else
                xmin = Math.Min(_curve.GetEndPoint(0).X, xmin)
                ymin = Math.Min(_curve.GetEndPoint(0).Y, ymin)
                zmin = Math.Min(_curve.GetEndPoint(0).Z, zmin)
                xmin = Math.Min(_curve.GetEndPoint(1).X, xmin)
                ymin = Math.Min(_curve.GetEndPoint(1).Y, ymin)
                zmin = Math.Min(_curve.GetEndPoint(1).Z, zmin)

                xmax = Math.Max(_curve.GetEndPoint(0).X, xmax)
                ymax = Math.Max(_curve.GetEndPoint(0).Y, ymax)
                zmax = Math.Max(_curve.GetEndPoint(0).Z, zmax)
                xmax = Math.Max(_curve.GetEndPoint(1).X, xmax)
                ymax = Math.Max(_curve.GetEndPoint(1).Y, ymax)
                zmax = Math.Max(_curve.GetEndPoint(1).Z, zmax)
            End If
            b += 1
        Next

        Dim centerPt As XYZ = New XYZ((xmin + xmax) / 2, (ymin + ymax) / 2, (zmin + zmax) / 2)

        Dim l1 As Curve = Line.CreateBound(centerPt + New XYZ(-5, 0, 0), centerPt + New XYZ(5, 0, 0))
        Dim c1 As Curve = GetCurveInFloor(doc, l1, hostElem)
        Dim l2 As Curve = Line.CreateBound(centerPt + New XYZ(0, -5, 0), centerPt + New XYZ(0, 5, 0))
        Dim c2 As Curve = GetCurveInFloor(doc, l2, hostElem)
        If c1 Is Nothing AndAlso c2 IsNot Nothing Then
            centerPt = c2.Evaluate(0.5, True)
        ElseIf c2 Is Nothing AndAlso c1 IsNot Nothing Then
            centerPt = c1.Evaluate(0.5, True)
        ElseIf c2 IsNot Nothing AndAlso c1 IsNot Nothing Then
            If c1.Length > c2.Length Then
                centerPt = c1.Evaluate(0.5, True)
            Else
                centerPt = c2.Evaluate(0.5, True)
            End If
        End If
        Return centerPt
    End Function
    ''' <summary>
    ''' Returns the part of a long line through curve that lies inside the floor outline. The curve
    ''' is moved to the outline height, extended at both ends by its length plus 50, trimmed by
    ''' CutCurve, and moved back to its original height. Example: a 10-long probe becomes 130 long
    ''' before trimming. Nothing means no part lies inside.
    ''' </summary>
    Public Shared Function GetCurveInFloor(ByVal doc As Document, ByVal curve As Curve, ByVal floor As Floor) As Curve
        Dim cv As CurveArray = New CurveArray
        GeometryClass.GetPmCurveArrFromFloor(doc, doc.Application, floor, cv, Nothing, 0, False)
        Dim z As Double = curve.GetEndPoint(0).Z
        Dim z_ As Double = cv(0).GetEndPoint(0).Z
        ' The probe is moved only when its height differs from the outline's by at least
        ' Precision; the same test decides the move back.
        If Not GeometryMath.double_equals(z - z_, 0) Then
            curve = curve.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, z_ - z)))
        End If
        Dim linea As Curve = ExtendCurve(curve, curve.Length + 50, 2, z_)

        CutCurve(linea, cv)
        ' CutCurve sets linea to Nothing when no part lies inside or on the outline.
        If linea Is Nothing Then
            Return Nothing
        End If
        If Not GeometryMath.double_equals(z - z_, 0) Then
            linea = linea.CreateTransformed(Transform.CreateTranslation(New XYZ(0, 0, z - z_)))
        End If
        Return linea
    End Function
    ''' <summary>
    ''' Point at normalized parameter 0.5, which is the middle of the length for lines and arcs.
    ''' </summary>
    Public Shared Function GetCenterPtForCurve(ByVal curve As Curve) As XYZ
        Return curve.Evaluate(0.5, True)
    End Function

    ''' <summary>
    ''' 计算如果是圆弧，则需要额外处理
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="pt0"></param>
    ''' <param name="pt1"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCenterPtForCurve(ByVal curve As Curve, ByVal pt0 As XYZ, ByVal pt1 As XYZ) As XYZ
        Dim ptC As XYZ = XYZ.Zero

        If TypeOf curve Is Line Then
            ptC = (pt0 + pt1) / 2
        ElseIf TypeOf curve Is Arc Then
            Dim preArc As Arc = curve
            Dim v01 As XYZ = pt1 - pt0
            Dim vt01 As XYZ = MeMatrix.MatrixRotationOnZ(v01, (-Math.PI / 2)).Normalize()

            ptC = preArc.Center + vt01 * preArc.Radius
        End If

        Return ptC
    End Function

    ''' <summary>
    ''' 延长一条线
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="outLength"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ExtendCurve(ByVal curve As Curve, ByVal outLength As Double, Optional ByVal extendType As Integer = 2, Optional ByVal Z As Double = -9999) As Curve
        If outLength < 0 AndAlso extendType = 2 Then
            If Math.Abs(outLength) * 2 > curve.Length Then
                Return curve
            End If
        End If
        If curve.GetType() = GetType(Line) Then
            Dim line1 As Line = TryCast(curve, Line)
            ' Line.Direction is a unit vector, so outLength is a true length along the line.
            Dim v As XYZ = line1.Direction
            Dim p0 As XYZ = XYZ.Zero
            Dim p1 As XYZ = XYZ.Zero
            If extendType = 0 Then
                p0 = line1.GetEndPoint(0) - v * outLength
                p1 = line1.GetEndPoint(1)
            ElseIf extendType = 1 Then
                p0 = line1.GetEndPoint(0)
                p1 = line1.GetEndPoint(1) + v * outLength
            ElseIf extendType = 2 Then
                p0 = line1.GetEndPoint(0) - v * outLength
                p1 = line1.GetEndPoint(1) + v * outLength
            End If
            Dim point10 As XYZ = New XYZ(p0.X, p0.Y, Z)
            Dim point11 As XYZ = New XYZ(p1.X, p1.Y, Z)
            ' -9999 keeps each end's own height; any other Z puts both ends at that height.
            If Z <> -9999 Then
                point10 = New XYZ(p0.X, p0.Y, Z)
                point11 = New XYZ(p1.X, p1.Y, Z)
            Else
                point10 = New XYZ(p0.X, p0.Y, p0.Z)
                point11 = New XYZ(p1.X, p1.Y, p1.Z)
            End If

            Dim line11 As Line = GeometryClass.CreateLine(point10, point11)
            Return line11
        ElseIf curve.GetType() = GetType(Arc) Then
            Dim arc1 As Arc = TryCast(curve, Arc)
            Dim step01 As Double = 2 * Math.PI * arc1.Radius
            ' An arc cannot be extended into a full circle: the total length is capped 0.01 short
            ' of the circumference, and the added angle is also capped at half of what is left.
            ' Example: radius 1, sweep π and outLength 5 give (2π - π - 0.01)/2 ≈ 1.5658 per end,
            ' for a new sweep of about 6.27.
            If (outLength * 2 + curve.Length > step01) Then
                outLength = (step01 - curve.Length - 0.01) / 2
            End If
            ' Dividing by the radius turns the extension length into an angle.
            Dim accAng As Double = outLength / arc1.Radius
            If accAng * 2 > 2 * Math.PI - (arc1.GetEndParameter(1) - arc1.GetEndParameter(0)) Then
                accAng = (2 * Math.PI - (arc1.GetEndParameter(1) - arc1.GetEndParameter(0))) / 2
            End If
            ' The extended arc is built with its center at height Z; Z = -9999 keeps the arc's own height.
            If Z = -9999 Then Z = arc1.Center.Z
            Dim ptCenter As XYZ = New XYZ(arc1.Center.X, arc1.Center.Y, Z)
            Dim ang1 As Double = 0
            Dim ang2 As Double = 0
            If extendType = 0 Then
                ang1 = arc1.GetEndParameter(0) - accAng
                ang2 = arc1.GetEndParameter(1)
            ElseIf extendType = 1 Then
                ang1 = arc1.GetEndParameter(0)
                ang2 = arc1.GetEndParameter(1) + accAng
            ElseIf extendType = 2 Then
                ang1 = arc1.GetEndParameter(0) - accAng
                ang2 = arc1.GetEndParameter(1) + accAng
            End If
            ' The arc keeps the source's axes, so its end parameters remain angles measured from
            ' the same zero direction.
            Dim arc11 As Arc = Arc.Create(ptCenter, arc1.Radius, ang1, ang2, arc1.XDirection, arc1.YDirection)


            Try
                ' The three-point rebuild runs only when the created arc's center height differs
                ' from Z at all. Any exception in this block returns Nothing.
                If Math.Abs(arc11.Center.Z - Z) > 0 Then
                    Dim ptC As XYZ = GeometryGraphy.GetCenterPtForCurve(arc11)
                    arc11 = Arc.Create(New XYZ(arc11.GetEndPoint(0).X, arc11.GetEndPoint(0).Y, Z), New XYZ(arc11.GetEndPoint(1).X, arc11.GetEndPoint(1).Y, Z),
                                       New XYZ(ptC.X, ptC.Y, Z))
                End If

                Return arc11
            Catch ex As Exception
                Return Nothing
            End Try


        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Turns a loop of extended, shifted curves into a closed loop. Corner points are found where
    ''' each curve meets the next, and every curve is rebuilt between its two corners. If two curves
    ''' that are not neighbours then cross, the loop is split there, and the longer part is kept and
    ''' pruned again.
    ''' </summary>
    Private Shared Function PruneCurves(ByVal sCurves As CurveArray, ByVal Curves As CurveArray, Optional ByVal bAdjust As Boolean = True) As CurveArray
        Dim listIntersect As New List(Of XYZ)
        Dim listIntersect2 As New List(Of Integer)

        For i As Integer = 0 To sCurves.Size - 1
            Dim curve1 As Curve = sCurves.Item(i)
            Dim iSize1 As Integer = -1
            Dim _curve1 As Curve = Nothing
            Dim ptEnd1 As XYZ = Nothing
            Dim ptEnd2 As XYZ = Nothing
            If i = sCurves.Size - 1 Then
                iSize1 = 0
                _curve1 = sCurves.Item(iSize1)
            Else
                iSize1 = i + 1
                _curve1 = sCurves.Item(iSize1)
            End If
            Dim interSect As IntersectionResultArray = Nothing
            ' Curve i is paired with i + 1, and the last curve with the first, so corner k is the
            ' end of curve k and the start of curve k + 1.
            Dim setCompare As SetComparisonResult = curve1.Intersect(_curve1, interSect)
            If interSect Is Nothing Then
                ' With no intersection points, Equal curves give the average of the touching ends
                ' as one corner. Other cases keep both ends as two corners with a gap between
                ' them.
                If setCompare = SetComparisonResult.Equal Then
                    ptEnd1 = (sCurves.Item(i).GetEndPoint(1) + sCurves.Item(iSize1).GetEndPoint(0)) / 2
                Else
                    ptEnd1 = sCurves.Item(i).GetEndPoint(1)
                    ptEnd2 = sCurves.Item(iSize1).GetEndPoint(0)
                End If
            Else
                If interSect.Size = 1 Then
                    ptEnd1 = interSect.Item(0).XYZPoint
                ElseIf interSect.Size = 2 Then
                    Dim ptEnd0 As XYZ = curve1.GetEndPoint(1)
                    ' Of two intersections, the one closer to the curve's end becomes the corner,
                    ' as when an arc crosses its neighbour twice.
                    If (ptEnd0.DistanceTo(interSect.Item(0).XYZPoint) < ptEnd0.DistanceTo(interSect.Item(1).XYZPoint)) Then
                        ptEnd1 = interSect.Item(0).XYZPoint
                    Else
                        ptEnd1 = interSect.Item(1).XYZPoint
                    End If
                End If
            End If
            listIntersect.Add(ptEnd1)
            If ptEnd2 IsNot Nothing Then
                listIntersect.Add(ptEnd2)
                ' The index of the second end is recorded so the rebuild loop does not build a
                ' curve across the gap from the first end to it.
                listIntersect2.Add(listIntersect.Count - 1)
            End If

        Next

        Dim curveArr As New CurveArray
        Dim listOnt As New List(Of Integer)
        For i As Integer = 0 To listIntersect.Count - 1
            If listIntersect2.Contains(i) Then
                Continue For
            End If
            Dim _curve As Curve = Nothing
            Dim pt0 As XYZ = listIntersect.Item(i)
            Dim pt1 As XYZ = Nothing
            ' Curve k is rebuilt from corner k - 1 to corner k, with corner 0 paired with the last
            ' corner. The type comes from sCurves at the running output index.
            If i = 0 Then
                pt1 = listIntersect.Item(listIntersect.Count - 1)
            Else
                pt1 = listIntersect.Item(i - 1)
            End If
            Dim curve1 As Curve = sCurves.Item(curveArr.Size)
            If TypeOf curve1 Is Line Then
                _curve = GeometryClass.CreateLine(pt1, pt0)
            ElseIf TypeOf curve1 Is Arc Then
                ' An arc is rebuilt through the middle of its shifted arc, which keeps the circle
                ' and the side of its bulge.
                Dim ptc As XYZ = GetCenterPtForCurve(curve1)
                _curve = Arc.Create(pt1, pt0, ptc)
            End If
            If _curve IsNot Nothing Then
                curveArr.Append(_curve)
            End If
            If _curve Is Nothing Then
                listOnt.Add(curveArr.Size - 1)
            Else
                Dim v0 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
                Dim v1 As XYZ = _curve.GetEndPoint(1) - _curve.GetEndPoint(0)
                Dim ang As Double = v0.AngleTo(v1)
                ' A rebuilt curve pointing opposite to its source means its two corners came in
                ' reverse order; listOnt records its index.
                If GeometryMath.double_equals(ang, Math.PI) Then
                    listOnt.Add(curveArr.Size - 1)
                End If
            End If
        Next

        Dim flag As Boolean = True
        Dim trueArr As New CurveArray
        For i As Integer = 0 To curveArr.Size - 1
            Dim c1 As Curve = curveArr.Item(i)
            If c1 Is Nothing Then
                Continue For
            End If
            Dim cn As Integer = 0
            Dim ptM As XYZ = Nothing
            For j As Integer = 0 To curveArr.Size - 1
                ' Neighbours, including the first and last pair, always share a corner, so only
                ' curves that are not neighbours are tested. Touching or crossing between them
                ' means the loop crosses itself.
                If j = i + 1 OrElse j = i - 1 Then
                    Continue For
                End If
                If i = 0 AndAlso j = curveArr.Size - 1 Then
                    Continue For
                End If
                If i = curveArr.Size - 1 AndAlso j = 0 Then
                    Continue For
                End If
                Dim c2 As Curve = curveArr.Item(j)
                If c2 Is Nothing Then
                    Continue For
                End If
                Dim curveArr4 As IntersectionResultArray = Nothing
                Dim ints As SetComparisonResult = c1.Intersect(c2, curveArr4)
                If ints = SetComparisonResult.Overlap Then
                    flag = False
                    cn = 0
                    Dim trueArr1 As New CurveArray
                    Dim trueArr2 As New CurveArray
                    Dim trueLen1 As Double = 0
                    Dim trueLen2 As Double = 0
                    ' Two chains are cut at the crossing: one from i forward to j and one from j
                    ' forward to i, wrapping past the end. Example: 6 curves with i = 1 and j = 4
                    ' give curves 1 to 4 and curves 4, 5, 0, 1. The chain with the greater total
                    ' length is kept.
                    If i > j Then
                        cn = curveArr.Size + j
                    Else
                        cn = j
                    End If
                    For k As Integer = i To cn
                        Dim cnIndex = k
                        If cnIndex >= curveArr.Size Then
                            cnIndex = cnIndex - curveArr.Size
                        End If
                        trueArr1.Append(curveArr(cnIndex))
                        trueLen1 = trueLen1 + curveArr(cnIndex).Length
                    Next
                    If j > i Then
                        cn = curveArr.Size + i
                    Else
                        cn = i
                    End If
                    For k As Integer = j To cn
                        Dim cnIndex = k
                        If cnIndex >= curveArr.Size Then
                            cnIndex = cnIndex - curveArr.Size
                        End If
                        trueArr2.Append(curveArr(cnIndex))
                        trueLen2 = trueLen2 + curveArr(cnIndex).Length
                    Next
                    If trueLen1 > trueLen2 Then
                        trueArr = trueArr1
                    Else
                        trueArr = trueArr2
                    End If
                    Exit For
                End If
            Next
            If flag = False Then
                Exit For
            End If
        Next
        If flag = False Then
            ' The kept chain starts and ends with the crossing curves, which the recursive call
            ' trims against each other. Recursion ends when no such crossing is left.
            curveArr = PruneCurves(trueArr, trueArr)
        End If
        Return curveArr

    End Function

    ''' <summary>
    ''' Offsets a closed loop by outLength. Each curve is first extended at both ends by |outLength|
    ''' × 11.5, so neighbours still meet after the shift. Lines are then moved sideways, arcs change
    ''' radius, and PruneCurves trims the result. A length below Precision returns the input array
    ''' itself.
    ''' </summary>
    Public Shared Function ScaleCurves(ByVal curves As CurveArray, ByVal outLength As Double, Optional ByVal bSN As Boolean = False) As CurveArray
        If (Math.Abs(outLength) < Precision) Then
            Return curves
        End If
        Dim newCurveArr As CurveArray = New CurveArray
        For i As Integer = 0 To curves.Size - 1
            Dim curCurve As Curve = curves.Item(i)
            Dim curve1 As Curve = Nothing
            If i = curves.Size - 1 Then
                curve1 = curves.Item(0)
            Else
                curve1 = curves.Item(i + 1)
            End If
            Dim extendLen As Double = Math.Abs(outLength * 11.5)
            Dim newcurve As Curve = Nothing
            Dim preCurve As Curve = ExtendCurve(curCurve, extendLen)
            If TypeOf preCurve Is Line Then
                Dim newline1 As Line = Line.CreateBound(curCurve.GetEndPoint(1), curCurve.GetEndPoint(0))
                Dim newline2 As Line = Line.CreateBound(curve1.GetEndPoint(0), curve1.GetEndPoint(1))
                Dim normal As XYZ = New XYZ(0, 0, -1)
                ' The angle between this line run backwards and the next curve, measured about -Z,
                ' tells on which side the next curve turns. Together with bSN, it picks whether to
                ' move toward or away from the next curve's middle.
                Dim angRd0 As Double = newline1.Direction.AngleOnPlaneTo(newline2.Direction, normal)
                Dim ptc2 As XYZ = GeometryGraphy.GetCenterPtForCurve(curve1)
                Dim p0 As Double = curCurve.GetEndParameter(0)
                Dim p1 As Double = curCurve.GetEndParameter(1)
                ' MakeUnbound changes curCurve itself, so Project gives the foot of the
                ' perpendicular even beyond the segment ends. MakeBound with the saved parameters
                ' restores the curve before its ends are read again.
                curCurve.MakeUnbound()
                Dim iresult2 As IntersectionResult = curCurve.Project(ptc2)
                Dim vTrans As New XYZ
                If bSN Then
                    If normal.Z < 0 Then
                        If angRd0 <= Math.PI OrElse (Math.Abs(angRd0 - Math.PI) < 0.001) Then
                            vTrans = ptc2 - iresult2.XYZPoint
                        Else
                            vTrans = iresult2.XYZPoint - ptc2
                        End If
                    Else
                        If angRd0 <= Math.PI OrElse (Math.Abs(angRd0 - Math.PI) < 0.001) Then
                            vTrans = iresult2.XYZPoint - ptc2
                        Else
                            vTrans = ptc2 - iresult2.XYZPoint
                        End If
                    End If
                Else
                    If normal.Z < 0 Then
                        If angRd0 <= Math.PI OrElse (Math.Abs(angRd0 - Math.PI) < 0.001) Then
                            vTrans = iresult2.XYZPoint - ptc2
                        Else
                            vTrans = ptc2 - iresult2.XYZPoint
                        End If
                    Else
                        If angRd0 <= Math.PI OrElse (Math.Abs(angRd0 - Math.PI) < 0.001) Then
                            vTrans = ptc2 - iresult2.XYZPoint
                        Else
                            vTrans = iresult2.XYZPoint - ptc2
                        End If
                    End If

                End If
                ' The direction is the normalized vector between the next curve's middle and its
                ' foot on this line; the sign chosen above decides toward or away.
                vTrans = vTrans.Normalize()
                '为了取方向
                curCurve.MakeBound(p0, p1)
                Dim vTrans1 As XYZ = vTrans * outLength
                ' The extended line is shifted, not the original, so the offset edge is long
                ' enough to reach its neighbours.
                newcurve = GeometryClass.CreateLine(preCurve.GetEndPoint(0) + vTrans1, preCurve.GetEndPoint(1) + vTrans1)
            ElseIf TypeOf preCurve Is Arc Then
                ' Arcs change radius instead of moving. vc01 is the chord turned by π/2, negated
                ' unless bSN, and iSN is +1 when the arc bulges on that side (angle up to π/2).
                ' Arcs wider than π flip the sign. Example: radius 5, outLength 0.2 and iSN -1
                ' give radius 4.8.
                Dim vc01 As XYZ = curCurve.GetEndPoint(1) - curCurve.GetEndPoint(0)
                vc01 = MeMatrix.MatrixRotationOnZ(vc01, Math.PI / 2).Normalize()
                If bSN = False Then
                    vc01 = -vc01
                End If
                Dim cen As XYZ = GeometryGraphy.GetCenterPtForCurve(preCurve)
                Dim vCac As XYZ = cen - DirectCast(preCurve, Arc).Center
                Dim iSN As Integer = 1
                If vc01.AngleTo(vCac) > Math.PI / 2 Then
                    iSN = -1
                End If
                If Math.Abs(DirectCast(preCurve, Arc).GetEndParameter(1) - DirectCast(preCurve, Arc).GetEndParameter(0)) > Math.PI Then
                    iSN = -iSN
                End If
                Dim preArc As Arc = TryCast(preCurve, Arc)
                newcurve = Arc.Create(preArc.Center, preArc.Radius + iSN * outLength, preArc.GetEndParameter(0), preArc.GetEndParameter(1), preArc.XDirection, preArc.YDirection)

            End If
            If newcurve IsNot Nothing Then
                newCurveArr.Append(newcurve)
            End If
        Next
        '剪线
        Return PruneCurves(newCurveArr, curves)
    End Function

    ''' <summary>
    ''' Older offset: a line moves along its chord turned by π/2 (negated unless bSN), so the side
    ''' depends only on the line's own direction. Every curve must therefore run the same way round
    ''' the loop. Arcs follow the same radius rule as ScaleCurves.
    ''' </summary>
    Public Shared Function ScaleCurvesOld(ByVal curves As CurveArray, ByVal outLength As Double, Optional ByVal bSN As Boolean = False) As CurveArray
        If (Math.Abs(outLength) < Precision) Then
            Return curves
        End If
        Dim newCurveArr As CurveArray = New CurveArray
        For i As Integer = 0 To curves.Size - 1
            Dim curCurve As Curve = curves.Item(i)
            Dim extendLen As Double = Math.Abs(outLength * 11.5)
            Dim newcurve As Curve = Nothing
            Dim preCurve As Curve = ExtendCurve(curCurve, extendLen)
            If TypeOf preCurve Is Line Then
                Dim vc01 As XYZ = curCurve.GetEndPoint(1) - curCurve.GetEndPoint(0)
                vc01 = MeMatrix.MatrixRotationOnZ(vc01, Math.PI / 2).Normalize()
                If bSN = False Then
                    vc01 = -vc01
                End If
                Dim vTrans As XYZ = vc01 * outLength
                newcurve = GeometryClass.CreateLine(preCurve.GetEndPoint(0) + vTrans, preCurve.GetEndPoint(1) + vTrans)

            ElseIf TypeOf preCurve Is Arc Then
                Dim vc01 As XYZ = curCurve.GetEndPoint(1) - curCurve.GetEndPoint(0)
                vc01 = MeMatrix.MatrixRotationOnZ(vc01, Math.PI / 2).Normalize()
                If bSN = False Then
                    vc01 = -vc01
                End If
                Dim cen As XYZ = GeometryGraphy.GetCenterPtForCurve(preCurve)
                Dim vCac As XYZ = cen - DirectCast(preCurve, Arc).Center
                Dim iSN As Integer = 1
                If vc01.AngleTo(vCac) > Math.PI / 2 Then
                    iSN = -1
                End If
                If Math.Abs(DirectCast(preCurve, Arc).GetEndParameter(1) - DirectCast(preCurve, Arc).GetEndParameter(0)) > Math.PI Then
                    iSN = -iSN
                End If
                Dim preArc As Arc = TryCast(preCurve, Arc)
                newcurve = Arc.Create(preArc.Center, preArc.Radius + iSN * outLength, preArc.GetEndParameter(0), preArc.GetEndParameter(1), preArc.XDirection, preArc.YDirection)

            End If
            If newcurve IsNot Nothing Then
                newCurveArr.Append(newcurve)
            End If
        Next
        '剪线
        Return PruneCurves(newCurveArr, curves)
    End Function

    ''' <summary>
    ''' Like ScaleCurvesOld, but a curve is extended only at ends that meet a neighbour. ilong is 3
    ''' when the curve meets both the previous and the next curve, 1 for the previous only (start
    ''' extended), 2 for the next only (end extended), and 0 for neither (no extension).
    ''' </summary>
    Public Shared Function ScaleCurvesEx(ByVal curves As CurveArray, ByVal outLength As Double, Optional ByVal bSN As Boolean = False) As CurveArray
        If (Math.Abs(outLength) < Precision) Then
            Return curves
        End If
        Dim newCurveArr As CurveArray = New CurveArray
        For i As Integer = 0 To curves.Size - 1
            Dim curCurve As Curve = curves.Item(i)
            Dim curve0 As Curve = Nothing
            Dim curve1 As Curve = Nothing
            If i = 0 Then
                curve0 = curves.Item(curves.Size - 1)
            Else
                curve0 = curves.Item(i - 1)
            End If
            If i = curves.Size - 1 Then
                curve1 = curves.Item(0)
            Else
                curve1 = curves.Item(i + 1)
            End If
            Dim extendLen As Double = Math.Abs(outLength * 11.5)
            Dim ilong As Integer = 0
            Dim iresult0 As IntersectionResultArray = Nothing
            Dim setRes1 As SetComparisonResult = curCurve.Intersect(curve0, iresult0)
            Dim iresult1 As IntersectionResultArray = Nothing
            Dim setRes2 As SetComparisonResult = curCurve.Intersect(curve1, iresult1)
            If setRes1 <> SetComparisonResult.Disjoint AndAlso setRes2 <> SetComparisonResult.Disjoint AndAlso
                    iresult0 IsNot Nothing AndAlso iresult1 IsNot Nothing Then
                ilong = 3
            ElseIf setRes1 <> SetComparisonResult.Disjoint AndAlso iresult0 IsNot Nothing Then
                ilong = 1
            ElseIf setRes2 <> SetComparisonResult.Disjoint AndAlso iresult1 IsNot Nothing Then
                ilong = 2
            End If

            Dim newcurve As Curve = Nothing
            Dim preCurve As Curve = Nothing
            If ilong = 0 Then
                preCurve = curCurve
            ElseIf ilong = 1 Then
                preCurve = ExtendCurve(curCurve, extendLen, 0)
            ElseIf ilong = 2 Then
                preCurve = ExtendCurve(curCurve, extendLen, 1)
            ElseIf ilong = 3 Then
                preCurve = ExtendCurve(curCurve, extendLen)
            End If
            If TypeOf preCurve Is Line Then
                Dim vc01 As XYZ = curCurve.GetEndPoint(1) - curCurve.GetEndPoint(0)
                vc01 = MeMatrix.MatrixRotationOnZ(vc01, Math.PI / 2).Normalize()
                If bSN = False Then
                    vc01 = -vc01
                End If
                Dim vTrans As XYZ = vc01 * outLength
                newcurve = GeometryClass.CreateLine(preCurve.GetEndPoint(0) + vTrans, preCurve.GetEndPoint(1) + vTrans)

            ElseIf TypeOf preCurve Is Arc Then
                Dim vc01 As XYZ = curCurve.GetEndPoint(1) - curCurve.GetEndPoint(0)
                vc01 = MeMatrix.MatrixRotationOnZ(vc01, Math.PI / 2).Normalize()
                If bSN = False Then
                    vc01 = -vc01
                End If
                Dim cen As XYZ = GeometryGraphy.GetCenterPtForCurve(preCurve)
                Dim vCac As XYZ = cen - DirectCast(preCurve, Arc).Center
                Dim iSN As Integer = 1
                If vc01.AngleTo(vCac) > Math.PI / 2 Then
                    iSN = -1
                End If
                ' The sweep and π are compared after rounding to 4 decimals, so a half circle
                ' whose sweep differs from π only by rounding noise does not flip the sign.
                If Math.Round(Math.Abs(DirectCast(preCurve, Arc).GetEndParameter(1) - DirectCast(preCurve, Arc).GetEndParameter(0)), 4) > Math.Round(Math.PI, 4) Then
                    iSN = -iSN
                End If
                Dim preArc As Arc = TryCast(preCurve, Arc)
                newcurve = Arc.Create(preArc.Center, preArc.Radius + iSN * outLength, preArc.GetEndParameter(0), preArc.GetEndParameter(1), preArc.XDirection, preArc.YDirection)

            End If
            If newcurve IsNot Nothing Then
                newCurveArr.Append(newcurve)
            End If
        Next
        '剪线
        Return PruneCurves(newCurveArr, curves)
    End Function

    ''' <summary>
    ''' Offsets only the curves parallel to the beam's location curve. The others are just extended
    ''' by |outLength| × 11.5, so the offset curves can be trimmed against them in PruneCurves.
    ''' Parallel lines move toward or away from the next curve's middle as in ScaleCurves, and are
    ''' extended after the move.
    ''' </summary>
    Public Shared Function ScaleCurves_ForBeam(ByVal beam As Element, ByVal curves As CurveArray, ByVal outLength As Double, Optional ByVal bSN As Boolean = False) As CurveArray
        If (Math.Abs(outLength) < Precision) Then
            Return curves
        End If
        Dim beamCurve As Curve = GeometryGraphy.GetLocationCurve(beam)
        ' The beam curve is moved to the profile's height, taken from the first curve's start,
        ' because IsParallelLine compares arc centers in 3D.
        Dim vertical As XYZ = New XYZ(0, 0, curves(0).GetEndPoint(0).Z - beamCurve.GetEndPoint(0).Z)
        Dim trans1 As Transform = Transform.CreateTranslation(vertical)

        Dim beamCurve1 As Curve = beamCurve.CreateTransformed(trans1)

        Dim newCurveArr As CurveArray = New CurveArray
        For i As Integer = 0 To curves.Size - 1
            Dim curCurve As Curve = curves.Item(i)
            Dim curve1 As Curve = Nothing
            If i = curves.Size - 1 Then
                curve1 = curves.Item(0)
            Else
                curve1 = curves.Item(i + 1)
            End If
            Dim extendLen As Double = Math.Abs(outLength * 11.5)
            ' IsParallelLine also accepts an arc that shares its center with the moved beam arc.
            If IsParallelLine(curCurve, beamCurve1) = False Then
                Dim newcurve0 As Curve = ExtendCurve(curCurve, extendLen)
                newCurveArr.Append(newcurve0)
                Continue For
            End If

            Dim newcurve As Curve = Nothing
            If TypeOf curCurve Is Line Then
                Dim newline1 As Line = Line.CreateBound(curCurve.GetEndPoint(1), curCurve.GetEndPoint(0))
                Dim newline2 As Line = Line.CreateBound(curve1.GetEndPoint(0), curve1.GetEndPoint(1))
                Dim normal As XYZ = New XYZ(0, 0, -1)
                Dim angRd0 As Double = newline1.Direction.AngleOnPlaneTo(newline2.Direction, normal)
                Dim ptc2 As XYZ = GeometryGraphy.GetCenterPtForCurve(curve1)
                Dim p0 As Double = curCurve.GetEndParameter(0)
                Dim p1 As Double = curCurve.GetEndParameter(1)
                curCurve.MakeUnbound()
                Dim iresult2 As IntersectionResult = curCurve.Project(ptc2)
                Dim vTrans As New XYZ
                If bSN Then
                    If normal.Z < 0 Then
                        If angRd0 <= Math.PI OrElse (Math.Abs(angRd0 - Math.PI) < 0.001) Then
                            vTrans = ptc2 - iresult2.XYZPoint
                        Else
                            vTrans = iresult2.XYZPoint - ptc2
                        End If
                    Else
                        If angRd0 <= Math.PI OrElse (Math.Abs(angRd0 - Math.PI) < 0.001) Then
                            vTrans = iresult2.XYZPoint - ptc2
                        Else
                            vTrans = ptc2 - iresult2.XYZPoint
                        End If
                    End If
                Else
                    If normal.Z < 0 Then
                        If angRd0 <= Math.PI OrElse (Math.Abs(angRd0 - Math.PI) < 0.001) Then
                            vTrans = iresult2.XYZPoint - ptc2
                        Else
                            vTrans = ptc2 - iresult2.XYZPoint
                        End If
                    Else
                        If angRd0 <= Math.PI OrElse (Math.Abs(angRd0 - Math.PI) < 0.001) Then
                            vTrans = ptc2 - iresult2.XYZPoint
                        Else
                            vTrans = iresult2.XYZPoint - ptc2
                        End If
                    End If

                End If
                vTrans = vTrans.Normalize()
                '为了取方向
                curCurve.MakeBound(p0, p1)
                Dim vTrans1 As XYZ = vTrans * outLength
                newcurve = GeometryClass.CreateLine(curCurve.GetEndPoint(0) + vTrans1, curCurve.GetEndPoint(1) + vTrans1)
            ElseIf TypeOf curCurve Is Arc Then
                Dim vc01 As XYZ = curCurve.GetEndPoint(1) - curCurve.GetEndPoint(0)
                vc01 = MeMatrix.MatrixRotationOnZ(vc01, Math.PI / 2).Normalize()
                If bSN = False Then
                    vc01 = -vc01
                End If
                Dim cen As XYZ = GeometryGraphy.GetCenterPtForCurve(curCurve)
                Dim vCac As XYZ = cen - DirectCast(curCurve, Arc).Center
                Dim iSN As Integer = 1
                ' Here iSN is -1 when the angle is below π/2, the opposite test to ScaleCurves,
                ' before the same flip for arcs wider than π.
                If vc01.AngleTo(vCac) < Math.PI / 2 Then
                    iSN = -1
                End If
                If Math.Abs(DirectCast(curCurve, Arc).GetEndParameter(1) - DirectCast(curCurve, Arc).GetEndParameter(0)) > Math.PI Then
                    iSN = -iSN
                End If
                Dim curArc As Arc = TryCast(curCurve, Arc)
                newcurve = Arc.Create(curArc.Center, curArc.Radius + iSN * outLength, curArc.GetEndParameter(0), curArc.GetEndParameter(1), curArc.XDirection, curArc.YDirection)

            End If
            If newcurve IsNot Nothing Then
                ' After the shift, the offset curve is extended by the same |outLength| × 11.5, so
                ' it still reaches the extended curves that were not offset.
                Dim newcurve2 As Curve = ExtendCurve(newcurve, extendLen)
                newCurveArr.Append(newcurve2)
            End If
        Next
        '剪线
        Return PruneCurves(newCurveArr, curves)
    End Function

    ''' <summary>
    ''' Older beam variant: parallel lines move along their chord turned by π/2, and an offset curve
    ''' is then extended by outLength × 2.5. That value is signed, so a negative outLength shortens
    ''' the curve. Curves that are not parallel are extended by |outLength| × 11.5.
    ''' </summary>
    Public Shared Function ScaleCurves_ForBeamOld(ByVal beam As Element, ByVal curves As CurveArray, ByVal outLength As Double, Optional ByVal bSN As Boolean = False) As CurveArray
        If (Math.Abs(outLength) < Precision) Then
            Return curves
        End If
        Dim beamCurve As Curve = GeometryGraphy.GetLocationCurve(beam)
        Dim vertical As XYZ = New XYZ(0, 0, curves(0).GetEndPoint(0).Z - beamCurve.GetEndPoint(0).Z)
        Dim trans1 As Transform = Transform.CreateTranslation(vertical)

        Dim beamCurve1 As Curve = beamCurve.CreateTransformed(trans1)

        Dim newCurveArr As CurveArray = New CurveArray
        For i As Integer = 0 To curves.Size - 1
            Dim curCurve As Curve = curves.Item(i)
            Dim extendLen As Double = Math.Abs(outLength * 11.5)
            If IsParallelLine(curCurve, beamCurve1) = False Then
                Dim newcurve0 As Curve = ExtendCurve(curCurve, extendLen)
                newCurveArr.Append(newcurve0)
                Continue For
            End If

            Dim newcurve As Curve = Nothing
            If TypeOf curCurve Is Line Then
                Dim vc01 As XYZ = curCurve.GetEndPoint(1) - curCurve.GetEndPoint(0)
                vc01 = MeMatrix.MatrixRotationOnZ(vc01, Math.PI / 2).Normalize()
                If bSN = False Then
                    vc01 = -vc01
                End If
                Dim vTrans As XYZ = vc01 * outLength
                newcurve = GeometryClass.CreateLine(curCurve.GetEndPoint(0) + vTrans, curCurve.GetEndPoint(1) + vTrans)
            ElseIf TypeOf curCurve Is Arc Then
                Dim vc01 As XYZ = curCurve.GetEndPoint(1) - curCurve.GetEndPoint(0)
                vc01 = MeMatrix.MatrixRotationOnZ(vc01, Math.PI / 2).Normalize()
                If bSN = False Then
                    vc01 = -vc01
                End If
                Dim cen As XYZ = GeometryGraphy.GetCenterPtForCurve(curCurve)
                Dim vCac As XYZ = cen - DirectCast(curCurve, Arc).Center
                Dim iSN As Integer = 1
                If vc01.AngleTo(vCac) < Math.PI / 2 Then
                    iSN = -1
                End If
                If Math.Abs(DirectCast(curCurve, Arc).GetEndParameter(1) - DirectCast(curCurve, Arc).GetEndParameter(0)) > Math.PI Then
                    iSN = -iSN
                End If
                Dim curArc As Arc = TryCast(curCurve, Arc)
                newcurve = Arc.Create(curArc.Center, curArc.Radius + iSN * outLength, curArc.GetEndParameter(0), curArc.GetEndParameter(1), curArc.XDirection, curArc.YDirection)

            End If
            If newcurve IsNot Nothing Then
                extendLen = outLength * 2.5
                Dim newcurve2 As Curve = ExtendCurve(newcurve, extendLen)
                newCurveArr.Append(newcurve2)
            End If
        Next
        '剪线
        Return PruneCurves(newCurveArr, curves)
    End Function

    ''' <summary>
    ''' Reports which side of the first curve the loop lies on. A point 0.06 from the curve's
    ''' middle, on the side of its chord turned by π/2 with MeMatrix.MatrixRotationOnZ, is tested;
    ''' False means that point is inside.
    ''' </summary>
    Public Shared Function PloygonSN(ByVal curveArray As CurveArray) As Boolean
        Dim bSN As Boolean = True
        Dim cenptOut As XYZ = XYZ.Zero
        Dim c0 As Curve = curveArray.Item(0)
        Dim v01 As XYZ = c0.GetEndPoint(1) - c0.GetEndPoint(0)
        v01 = MeMatrix.MatrixRotationOnZ(v01, Math.PI / 2).Normalize() * 0.06
        cenptOut = GetCenterPtForCurve(c0) + v01
        If PtInPloygon(cenptOut, curveArray) Then
            bSN = False
        End If
        Return bSN
    End Function

    ''' <summary>
    ''' 获取点是否 Ploygon内
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="edgeArray"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PtInPloygon(ByVal pt As XYZ, ByVal edgeArray As EdgeArray, Optional ByVal bOnCurve As Boolean = False) As Boolean
        ' A point on any edge, checked in plan, counts as outside.
        For Each _edge As Edge In edgeArray
            Dim curve1 As Curve = _edge.AsCurve
            If PtOnCurve_2D(pt, curve1) Then
                Return False
            End If
        Next


        '射线法
        Dim res As Boolean = False
        ' Even-odd test on a polygon made of each edge's start point, so arcs count as straight
        ' sides. A side with one end below pt's Y and the other at or above it toggles the result
        ' when it crosses that horizontal line left of pt. Example: square (0,0),(2,0),(2,2),(0,2)
        ' with pt (1,1): only the side x = 0 crosses left of pt, so one toggle gives True.
        Dim ptArray As List(Of XYZ) = New List(Of XYZ)
        Dim iofSize As Integer
        For Each _edge As Edge In edgeArray
            ptArray.Add(_edge.AsCurve.GetEndPoint(0))
        Next
        iofSize = edgeArray.Size - 1

        For i As Integer = 0 To edgeArray.Size - 1
            If ((ptArray(i).Y < pt.Y AndAlso ptArray(iofSize).Y >= pt.Y) OrElse
                (ptArray(iofSize).Y < pt.Y AndAlso ptArray(i).Y >= pt.Y)) Then
                If (ptArray(i).X <= pt.X OrElse ptArray(iofSize).X <= pt.X) Then
                    res = res Xor (ptArray(i).X + (pt.Y - ptArray(i).Y) / (ptArray(iofSize).Y - ptArray(i).Y) * (ptArray(iofSize).X - ptArray(i).X) < pt.X)
                End If
            End If
            ' iofSize trails i by one and starts at the last point, so the sides are (last, 0),
            ' (0, 1) and so on.
            iofSize = i
        Next
        Return res
    End Function

    ''' <summary>
    ''' 曲线array是否被曲线array全包围
    ''' </summary>
    ''' <param name="parentCurveArr"></param>
    ''' <param name="childrenCurveArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsCurveArrayFullContain(ByVal parentCurveArr As CurveArray, ByVal childrenCurveArr As CurveArray) As Boolean
        If parentCurveArr Is Nothing OrElse parentCurveArr.Size = 0 OrElse childrenCurveArr Is Nothing OrElse childrenCurveArr.Size = 0 Then Return False
        Dim verticeHt As Dictionary(Of String, XYZ) = GetCurveArrayVertex(childrenCurveArr)
        If verticeHt Is Nothing OrElse verticeHt.Count = 0 Then Return False
        Dim fullContainVerticeCount As Integer = 0
        For Each _xyz As XYZ In verticeHt.Values
            If IsPointInCurveArray(_xyz, parentCurveArr) Then
                fullContainVerticeCount += 1
            End If
        Next
        If fullContainVerticeCount = verticeHt.Count Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' 获取曲线集的二维顶点集
    ''' </summary>
    ''' <param name="curveArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCurveArrayVertex(ByVal curveArr As CurveArray) As Dictionary(Of String, XYZ)
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return Nothing
        Dim verticeHt As Dictionary(Of String, XYZ) = New Dictionary(Of String, XYZ)()
        For Each _curve As Curve In curveArr
            Dim point As XYZ = _curve.GetEndPoint(0)
            Dim round As String = Math.Round(point.X, 5).ToString() + "," + Math.Round(point.Y, 5).ToString() + "," + Math.Round(point.Z, 5).ToString()
            If Not verticeHt.ContainsKey(round) Then
                verticeHt.Add(round, point)
            End If
            point = _curve.GetEndPoint(1)
            round = Math.Round(point.X, 5).ToString() + "," + Math.Round(point.Y, 5).ToString() + "," + Math.Round(point.Z, 5).ToString()
            If Not verticeHt.ContainsKey(round) Then
                verticeHt.Add(round, point)
            End If

        Next

        Return verticeHt
    End Function
    ''' <summary>
    ''' 获取点是否在曲线集合内
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="curveArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsPointInCurveArray(ByVal pt As XYZ, ByVal curveArr As CurveArray) As Boolean
        If curveArr Is Nothing OrElse curveArr.Size = 0 Then Return False
        Dim ptOnCurve As XYZ = Nothing
        For Each tmpCurve As Curve In curveArr
            If tmpCurve.Distance(pt) > Precision Then
                ptOnCurve = tmpCurve.Evaluate(0.5, True)
                Exit For
            End If
        Next
        Dim dsub As XYZ = ptOnCurve.Subtract(pt).Normalize()
        Dim rayLine As Line = Line.CreateBound(pt, ptOnCurve + dsub * 100000)
        Dim bIsContain As Boolean = False
        For Each tmpCurve As Curve In curveArr
            Dim iscompare As SetComparisonResult = tmpCurve.Intersect(rayLine)
            If iscompare = SetComparisonResult.Overlap Then
                bIsContain = Not bIsContain
            End If
        Next
        Return bIsContain
    End Function
    ''' <summary>
    ''' One curve per edge, in edge order; Nothing in gives Nothing out.
    ''' </summary>
    Public Function TransformEdgeArrayToCurveArray(ByVal edgeArr As EdgeArray) As CurveArray
        If edgeArr Is Nothing Then Return Nothing
        Dim curveArr As CurveArray = New CurveArray()
        For Each _edge As Edge In edgeArr
            curveArr.Append(_edge.AsCurve())
        Next
        Return curveArr


    End Function
    ''' <summary>
    ''' 判断源曲线集与目标曲线集的所有曲线是否完全一样
    ''' </summary>
    ''' <param name="sourceCurveArr"></param>
    ''' <param name="destCurveArr"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IsSameCurveArray(ByVal sourceCurveArr As CurveArray, ByVal destCurveArr As CurveArray) As Boolean
        If sourceCurveArr Is Nothing OrElse sourceCurveArr.Size = 0 OrElse destCurveArr Is Nothing OrElse destCurveArr.Size = 0 Then
            Return False
        End If
        For Each sourceCurve As Curve In sourceCurveArr
            Dim bIsContain As Boolean = False
            Dim pt1 As XYZ = sourceCurve.GetEndPoint(0)
            Dim pt2 As XYZ = sourceCurve.Evaluate(0.5, True)
            Dim pt3 As XYZ = sourceCurve.GetEndPoint(1)

            For Each destCurve As Curve In destCurveArr
                Dim pt11 As XYZ = destCurve.GetEndPoint(0)
                Dim pt21 As XYZ = destCurve.Evaluate(0.5, True)
                Dim pt31 As XYZ = destCurve.GetEndPoint(1)
                ' The middles must agree first; the ends may then match directly or crossed, so a
                ' reversed curve still counts.
                If Not pt2.IsAlmostEqualTo(pt21, Precision) Then
                    Continue For
                Else
                    If pt1.IsAlmostEqualTo(pt11, Precision) AndAlso pt3.IsAlmostEqualTo(pt31, Precision) OrElse (pt1.IsAlmostEqualTo(pt31, Precision) AndAlso pt3.IsAlmostEqualTo(pt11, Precision)) Then
                        bIsContain = True
                        Exit For
                    End If
                End If
            Next
            If Not bIsContain Then
                Return False
            End If
        Next
        Return True

    End Function
    ''' <summary>
    ''' 获取点是否 在曲线集合内(包括线上)
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="curveArray"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PtInPloygon(ByVal pt As XYZ, ByVal curveArray As CurveArray, Optional ByVal bOnCurve As Boolean = False) As Boolean
        For Each _curve As Curve In curveArray
            If (PtOnCurve_2D(pt, _curve)) Then
                If (bOnCurve) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Next
        Dim res As Boolean = False
        Dim listLine As New List(Of XYZ)

        Dim polygon1 As GraphicsBlock() = Nothing
        For Each _curve As Curve In curveArray

            Dim p0 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(_curve.GetEndPoint(0))
            Dim p1 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(_curve.GetEndPoint(1))
            Dim p10 As PolyLineBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(p0, p1)
            If polygon1 Is Nothing Then
                ReDim polygon1(0)
            Else
                ' The array grows by one slot per curve and keeps the earlier sides.
                ReDim Preserve polygon1(polygon1.Length)
            End If
            polygon1(polygon1.Length - 1) = p10
        Next
        Dim pl1 As CadLib.GraphicsBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(polygon1)
        Dim pt1 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(pt)
        Dim bIn As Boolean = GraphicsMathLib.LayerObjectClass.IsVisible(pl1, pt1)
        If (bIn) Then
            Return True
        Else
            Return res
        End If

    End Function
    ''' <summary>
    ''' Returns True when pt lies on the segment joining any two of the points. The test runs in
    ''' CadLib's plan coordinates through ComponentMath.IsOnSect; n points give n(n-1)/2 pairs.
    ''' </summary>
    Public Shared Function PtInPloygon(ByVal pt As XYZ, ByVal intersectPts As List(Of XYZ)) As Boolean

        For i As Integer = 0 To intersectPts.Count - 1
            For j As Integer = i + 1 To intersectPts.Count - 1
                Dim p0 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(intersectPts(i))
                Dim p1 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(intersectPts(j))
                Dim pl1 As CadLib.PolyLineBlock = GraphicsMathLib.LayerObjectClass.ConstructGraphy(p0, p1)
                Dim pt1 As CadLib.PointDouble = TransformGraphy.XYToPointDouble(pt)
                If (GraphicsMathLib.ComponentMath.IsOnSect(pt1, p0, p1)) Then
                    Return True
                End If
            Next
        Next
        Return False

    End Function

    ''' <summary>
    ''' Angle from V1 to V2 turning clockwise in plan, from 0 up to but not including 2π. Each
    ''' vector's angle from +X becomes 2π minus itself when its Y is positive, the difference is
    ''' wrapped, and a result within Precision of 2π becomes 0. Example: V1 = +X and V2 = -Y give
    ''' π/2. AngleTo works in 3D, so any Z part changes the angles.
    ''' </summary>
    Public Shared Function GetAngleCW(ByVal V1 As XYZ, ByVal V2 As XYZ) As Double
        Dim ang0 As Double = XYZ.BasisX.AngleTo(V1)
        If V1.Y > 0 Then
            ang0 = Math.PI * 2 - ang0
        End If
        Dim ang1 As Double = XYZ.BasisX.AngleTo(V2)
        If V2.Y > 0 Then
            ang1 = Math.PI * 2 - ang1
        End If
        Dim accValue As Double = ang1 - ang0
        If accValue < 0 Then
            accValue = Math.PI * 2 + accValue
        End If
        If double_equals(accValue, 2 * Math.PI) Then
            accValue = 0
        End If
        Return accValue
    End Function
    ''' <summary>
    ''' Counterclockwise counterpart of GetAngleCW: here angles are flipped when Y is negative.
    ''' Example: V1 = +X and V2 = +Y give π/2, while V1 = +Y and V2 = +X give 3π/2.
    ''' </summary>
    Public Shared Function GetAngleCCW(ByVal V1 As XYZ, ByVal V2 As XYZ) As Double
        Dim ang0 As Double = XYZ.BasisX.AngleTo(V1)
        If V1.Y < 0 Then
            ang0 = Math.PI * 2 - ang0
        End If
        Dim ang1 As Double = XYZ.BasisX.AngleTo(V2)
        If V2.Y < 0 Then
            ang1 = Math.PI * 2 - ang1
        End If
        Dim accValue As Double = ang1 - ang0
        If accValue < 0 Then
            accValue = Math.PI * 2 + accValue
        End If
        If double_equals(accValue, 2 * Math.PI) Then
            accValue = 0
        End If
        Return accValue
    End Function

    ''' <summary>
    ''' Intersects two curves as if both lay at one height. If any end or middle point differs from
    ''' the mid height of all six points, both curves are rebuilt at that height. Each is then
    ''' extended by 0.001 at both ends so touching ends register, and intersectArray receives the
    ''' points of these rebuilt curves. Example: one line at height 0 and one at height 2 are both
    ''' rebuilt at height 1. A Nothing curve returns the enum's default value.
    ''' </summary>
    Public Shared Function CurveIntersect(ByVal curve1 As Curve, ByVal curve2 As Curve, Optional ByRef intersectArray As IntersectionResultArray = Nothing) As SetComparisonResult
        Dim sertcom As SetComparisonResult = SetComparisonResult.Disjoint
        If curve1 Is Nothing OrElse curve2 Is Nothing Then
            Return Nothing
        End If
        Dim pt0 As XYZ = curve1.GetEndPoint(0)
        Dim pt1 As XYZ = curve1.GetEndPoint(1)
        Dim ptc1 As XYZ = GetCenterPtForCurve(curve1)

        Dim pt2 As XYZ = curve2.GetEndPoint(0)
        Dim pt3 As XYZ = curve2.GetEndPoint(1)
        Dim ptc2 As XYZ = GetCenterPtForCurve(curve2)

        Dim bhasDiff As Boolean = False
        Dim minZ As Double = 9999
        Dim maxZ As Double = -9999
        minZ = Math.Min(minZ, pt0.Z)
        minZ = Math.Min(minZ, pt1.Z)
        minZ = Math.Min(minZ, ptc1.Z)

        minZ = Math.Min(minZ, pt2.Z)
        minZ = Math.Min(minZ, pt3.Z)
        minZ = Math.Min(minZ, ptc2.Z)

        maxZ = Math.Max(maxZ, pt0.Z)
        maxZ = Math.Max(maxZ, pt1.Z)
        maxZ = Math.Max(maxZ, ptc1.Z)

        maxZ = Math.Max(maxZ, pt2.Z)
        maxZ = Math.Max(maxZ, pt3.Z)
        maxZ = Math.Max(maxZ, ptc2.Z)
        If maxZ - minZ > 0.001 Then
            sertcom = curve1.Intersect(curve2, intersectArray)
        End If

        Dim r0 As Double = (maxZ + minZ) / 2
        ' The comparison with r0 is exact, so any height difference, however small, triggers the
        ' rebuild.
        If Not (Math.Abs(r0 - pt0.Z) = 0 AndAlso Math.Abs(r0 - pt1.Z) = 0 AndAlso Math.Abs(r0 - ptc1.Z) = 0 AndAlso
            Math.Abs(r0 - pt2.Z) = 0 AndAlso Math.Abs(r0 - pt3.Z) = 0 AndAlso
            Math.Abs(r0 - ptc2.Z) = 0) Then
            bhasDiff = True
        End If

        Dim curveTemp1 As Curve = curve1
        Dim curveTemp2 As Curve = curve2
        If bhasDiff Then
            pt0 = New XYZ(pt0.X, pt0.Y, r0)
            pt1 = New XYZ(pt1.X, pt1.Y, r0)
            ptc1 = New XYZ(ptc1.X, ptc1.Y, r0)
            pt2 = New XYZ(pt2.X, pt2.Y, r0)
            pt3 = New XYZ(pt3.X, pt3.Y, r0)
            ptc2 = New XYZ(ptc2.X, ptc2.Y, r0)
            If TypeOf curve1 Is Line Then
                curveTemp1 = Line.CreateBound(pt0, pt1)
            Else
                curveTemp1 = Arc.Create(pt0, pt1, ptc1)
            End If
            If TypeOf curve2 Is Line Then
                curveTemp2 = Line.CreateBound(pt2, pt3)

            Else
                curveTemp2 = Arc.Create(pt2, pt3, ptc2)
            End If
        End If
        curveTemp1 = ExtendCurve(curveTemp1, 0.001)
        curveTemp2 = ExtendCurve(curveTemp2, 0.001)
        sertcom = curveTemp1.Intersect(curveTemp2, intersectArray)
        Return sertcom
    End Function
    ''' <summary>
    ''' 判断两条线是否能组合为一条线
    ''' </summary>
    ''' <param name="curve1"></param>
    ''' <param name="curve2"></param>
    ''' <param name="bAdjust"></param>
    ''' <param name="addValue"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsJoinCurves(ByVal curve1 As Curve, ByRef curve2 As Curve, Optional ByVal bAdjust As Boolean = False, Optional ByVal addValue As Double = 0) As Boolean
        Dim bValue As Boolean = False
        Try


            Dim pt0 As XYZ = curve1.GetEndPoint(0)
            Dim pt1 As XYZ = curve1.GetEndPoint(1)
            Dim pt2 As XYZ = curve2.GetEndPoint(0)
            Dim pt3 As XYZ = curve2.GetEndPoint(1)
            If pt0.DistanceTo(pt2) < addValue + GeometryMath.Precision2 Then
                bValue = True
                ' Gaps at or below Precision are accepted without rebuilding curve2.
                If bAdjust AndAlso pt0.DistanceTo(pt2) > GeometryMath.Precision Then
                    pt2 = pt0
                    If TypeOf curve2 Is Line Then
                        curve2 = GeometryClass.CreateLine(pt2, pt3)
                    ElseIf TypeOf curve2 Is Arc Then
                        Dim arc2 As Arc = TryCast(curve2, Arc)
                        Dim iang As Double = curve2.GetEndParameter(1) - curve2.GetEndParameter(0)
                        Dim bValue1 As Integer = 1
                        ' The last argument to GeometryClass.CreateArc is -1 when the arc sweeps
                        ' more than π and 1 otherwise.
                        If iang > Math.PI Then
                            bValue1 = -1
                        End If
                        curve2 = GeometryClass.CreateArc(arc2.Center, arc2.Radius, pt2, pt3, bValue1)
                    End If
                End If
            ElseIf pt0.DistanceTo(pt3) < addValue + GeometryMath.Precision2 Then
                bValue = True
                If bAdjust AndAlso pt0.DistanceTo(pt3) > GeometryMath.Precision Then
                    pt3 = pt0
                    If TypeOf curve2 Is Line Then
                        curve2 = GeometryClass.CreateLine(pt2, pt3)
                    ElseIf TypeOf curve2 Is Arc Then
                        Dim arc2 As Arc = TryCast(curve2, Arc)
                        Dim iang As Double = curve2.GetEndParameter(1) - curve2.GetEndParameter(0)
                        Dim bValue1 As Integer = 1
                        If iang > Math.PI Then
                            bValue1 = -1
                        End If
                        curve2 = GeometryClass.CreateArc(arc2.Center, arc2.Radius, pt2, pt3, bValue1)
                    End If
                End If
            ElseIf pt1.DistanceTo(pt2) < addValue + GeometryMath.Precision2 Then
                bValue = True
                If bAdjust AndAlso pt1.DistanceTo(pt2) > GeometryMath.Precision Then
                    pt2 = pt1
                    If TypeOf curve2 Is Line Then
                        curve2 = GeometryClass.CreateLine(pt2, pt3)
                    ElseIf TypeOf curve2 Is Arc Then
                        Dim arc2 As Arc = TryCast(curve2, Arc)
                        Dim iang As Double = curve2.GetEndParameter(1) - curve2.GetEndParameter(0)
                        Dim bValue1 As Integer = 1
                        If iang > Math.PI Then
                            bValue1 = -1
                        End If
                        curve2 = GeometryClass.CreateArc(arc2.Center, arc2.Radius, pt2, pt3, bValue1)
                    End If
                End If
            ElseIf pt1.DistanceTo(pt3) < addValue + GeometryMath.Precision2 Then
                bValue = True
                If bAdjust AndAlso pt1.DistanceTo(pt3) > GeometryMath.Precision Then
                    pt3 = pt1
                    If TypeOf curve2 Is Line Then
                        curve2 = GeometryClass.CreateLine(pt2, pt3)
                    ElseIf TypeOf curve2 Is Arc Then
                        Dim arc2 As Arc = TryCast(curve2, Arc)
                        Dim iang As Double = curve2.GetEndParameter(1) - curve2.GetEndParameter(0)
                        Dim bValue1 As Integer = 1
                        If iang > Math.PI Then
                            bValue1 = -1
                        End If
                        curve2 = GeometryClass.CreateArc(arc2.Center, arc2.Radius, pt2, pt3, bValue1)
                    End If
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        Return bValue
    End Function

    ''' <summary>
    ''' 组成一个线
    ''' </summary>
    ''' <param name="curve1"></param>
    ''' <param name="curve2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function MergeTwoCurve(ByVal curve1 As Curve, ByVal curve2 As Curve) As Curve
        If IsJoinCurves(curve1, curve2, False) Then
            Dim v0 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
            Dim v1 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
            If double_equals(v0.AngleTo(v1), 0) OrElse double_equals(v0.AngleTo(v1), Math.PI) Then
                Dim pt0 As XYZ = XYZ.Zero
                Dim pt1 As XYZ = XYZ.Zero
                Dim pt2 As XYZ = XYZ.Zero
                Dim cpt11 As XYZ = curve1.GetEndPoint(0)
                Dim cpt12 As XYZ = curve1.GetEndPoint(1)
                Dim cpt21 As XYZ = curve2.GetEndPoint(0)
                Dim cpt22 As XYZ = curve2.GetEndPoint(1)

                ' The shared end is found with the tighter Precision, in the same pair order as
                ' IsJoinCurves uses.
                If IsSameXYZ(cpt11, cpt21) Then
                    pt2 = cpt11
                    pt0 = cpt12
                    pt1 = cpt22
                ElseIf IsSameXYZ(cpt11, cpt22) Then
                    pt2 = cpt11
                    pt0 = cpt12
                    pt1 = cpt21
                ElseIf IsSameXYZ(cpt12, cpt21) Then
                    pt2 = cpt12
                    pt0 = cpt11
                    pt1 = cpt22
                ElseIf IsSameXYZ(cpt12, cpt22) Then
                    pt2 = cpt12
                    pt0 = cpt11
                    pt1 = cpt21
                End If
                Dim cu As Curve = Nothing
                If TypeOf curve1 Is Line Then
                    cu = GeometryClass.CreateLine(pt0, pt1)
                ElseIf TypeOf curve1 Is Arc Then
                    cu = Arc.Create(pt0, pt1, pt2)
                End If
                Return cu
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Merges two parallel curves that touch or overlap, without needing a shared end. pt0 is the
    ''' end of curve1 farther than 0.0032808 from curve2, and pt1 is the end of curve2 farther than
    ''' that from curve1. Example: (0,0)-(4,0) and (3,0)-(6,0): (0,0) is 3 off curve2 and (6,0) is 2
    ''' off curve1, giving (0,0)-(6,0). Nothing is returned when either curve has both ends off the
    ''' other, or when the chords are not parallel.
    ''' </summary>
    Public Shared Function MergeTwoCurve1(ByVal curve1 As Curve, ByVal curve2 As Curve) As Curve
        Dim v0 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
        Dim v1 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)

        If double_equals(v0.AngleTo(v1), 0) OrElse double_equals(v0.AngleTo(v1), Math.PI) Then
            Dim pt0 As XYZ = XYZ.Zero
            Dim pt1 As XYZ = XYZ.Zero
            Dim pt2 As XYZ = XYZ.Zero
            Dim cpt11 As XYZ = curve1.GetEndPoint(0)
            Dim cpt12 As XYZ = curve1.GetEndPoint(1)
            Dim cpt21 As XYZ = curve2.GetEndPoint(0)
            Dim cpt22 As XYZ = curve2.GetEndPoint(1)

            If curve2.Distance(cpt11) > 0.0032808 AndAlso curve2.Distance(cpt12) > 0.0032808 Then
                Return Nothing
            End If
            If curve2.Distance(cpt11) > 0.0032808 Then
                pt0 = cpt11
                pt2 = cpt12
            Else
                pt0 = cpt12
                pt2 = cpt11
            End If

            If curve1.Distance(cpt21) > 0.0032808 AndAlso curve1.Distance(cpt22) > 0.0032808 Then
                Return Nothing
            End If
            If curve1.Distance(cpt21) > 0.0032808 Then
                pt1 = cpt21
            Else
                pt1 = cpt22
            End If
            Dim cu As Curve = Nothing
            If TypeOf curve1 Is Line Then
                cu = GeometryClass.CreateLine(pt0, pt1)
            ElseIf TypeOf curve1 Is Arc Then
                cu = Arc.Create(pt0, pt1, pt2)
            End If
            Return cu

        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Same merge as MergeTwoCurve1 for the CxCurve types, using GetTowVectorAngle for the chord
    ''' angle and GetProjectDistance for the distance to the other curve.
    ''' </summary>
    Public Shared Function MergeTwoCXCurve(ByVal curve1 As CxCurve, ByVal curve2 As CxCurve) As CxCurve
        Dim v0 As CxXYZ = curve1.Evaluate(1) - curve1.Evaluate(0)
        Dim v1 As CxXYZ = curve2.Evaluate(1) - curve2.Evaluate(0)

        If double_equals(v0.GetTowVectorAngle(v1), 0) OrElse double_equals(v0.GetTowVectorAngle(v1), Math.PI) Then
            Dim pt0 As CxXYZ = CxXYZ.Zero
            Dim pt1 As CxXYZ = CxXYZ.Zero
            Dim pt2 As CxXYZ = CxXYZ.Zero
            Dim cpt11 As CxXYZ = curve1.Evaluate(0)
            Dim cpt12 As CxXYZ = curve1.Evaluate(1)
            Dim cpt21 As CxXYZ = curve2.Evaluate(0)
            Dim cpt22 As CxXYZ = curve2.Evaluate(1)

            If curve2.GetProjectDistance(cpt11) > 0.0032808 AndAlso curve2.GetProjectDistance(cpt12) > 0.0032808 Then
                Return Nothing
            End If
            If curve2.GetProjectDistance(cpt11) > 0.0032808 Then
                pt0 = cpt11
                pt2 = cpt12
            Else
                pt0 = cpt12
                pt2 = cpt11
            End If

            If curve1.GetProjectDistance(cpt21) > 0.0032808 AndAlso curve1.GetProjectDistance(cpt22) > 0.0032808 Then
                Return Nothing
            End If
            If curve1.GetProjectDistance(cpt21) > 0.0032808 Then
                pt1 = cpt21
            Else
                pt1 = cpt22
            End If
            Dim cu As CxCurve = Nothing
            If TypeOf curve1 Is CxLine Then
                cu = New CxLine(pt0, pt1)
            ElseIf TypeOf curve1 Is CxArc Then
                cu = New CxArc(pt0, pt1, pt2)
            End If
            Return cu

        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' True when both ends and the middle of edge lie within 0.0001 of a single edge of the array;
    ''' the test is in 3D.
    ''' </summary>
    Public Shared Function EdgeOnEdgeArray(ByVal edge As Edge, ByVal edgeArr As EdgeArray) As Boolean
        Dim cpt1 As XYZ = edge.AsCurve.GetEndPoint(0)
        Dim cpt2 As XYZ = edge.AsCurve.GetEndPoint(1)

        Dim cptc As XYZ = GeometryGraphy.GetCenterPtForCurve(edge.AsCurve)
        For Each edge1 As Edge In edgeArr
            If PtOnCurve(cpt1, edge1.AsCurve) AndAlso PtOnCurve(cpt2, edge1.AsCurve) AndAlso PtOnCurve(cptc, edge1.AsCurve) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 曲线在曲线上
    ''' </summary>
    ''' <param name="curve1"></param>
    ''' <param name="curve2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CurveOnCurve(ByVal curve1 As Curve, ByVal curve2 As Curve, Optional ByVal bIn As Boolean = False) As Boolean
        If curve1.Length < GeometryMath.Precision2 OrElse curve2.Length < GeometryMath.Precision2 Then Return False
        Dim strType1 As String = curve1.GetType().ToString
        Dim strType2 As String = curve2.GetType().ToString
        If strType1 <> strType2 Then
            Return False
        End If
        If TypeOf curve1 Is Line Then
            Dim v1 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
            Dim v2 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
            Dim ang1 As Double = v1.AngleTo(v2)
            If (Not (double_equals(ang1, 0) OrElse double_equals(ang1, Math.PI))) Then
                Return False
            End If
        ElseIf TypeOf curve1 Is Arc Then
            Dim arc1 As Arc = curve1
            Dim arc2 As Arc = curve2
            Dim acc As Double = arc1.Center.DistanceTo(arc2.Center)
            If (Not double_equals(acc, 0)) Then
                Return False
            End If
            If (Not double_equals(arc1.Radius, arc2.Radius)) Then
                Return False
            End If
        End If
        Dim pt0 As XYZ = curve1.GetEndPoint(0)
        Dim pt1 As XYZ = curve1.GetEndPoint(1)
        Dim ptc0 As XYZ = GeometryGraphy.GetCenterPtForCurve(curve1)

        Dim dis0 As Double = curve2.Distance(pt0)
        Dim dis1 As Double = curve2.Distance(pt1)
        Dim disc0 As Double = curve2.Distance(ptc0)
        If bIn Then
            If dis0 < GeometryMath.Precision AndAlso dis1 < GeometryMath.Precision AndAlso disc0 < GeometryMath.Precision Then
                Return True
            End If
            Return False
        End If

        Dim curveC1 As Curve = curve1
        Dim curveC2 As Curve = curve2
        If curve2.Length < curve1.Length Then
            curveC1 = curve2
            curveC2 = curve1
            pt0 = curveC1.GetEndPoint(0)
            pt1 = curveC1.GetEndPoint(1)
            ptc0 = GeometryGraphy.GetCenterPtForCurve(curveC1)
            dis0 = curveC2.Distance(pt0)
            dis1 = curveC2.Distance(pt1)
            disc0 = curveC2.Distance(ptc0)
        End If
        ' Precision2 divided by the length is the normalized parameter at distance Precision2
        ' along the curve. Example: short line (0,0)-(1,0) and long line (0.5,0)-(5,0): the start
        ' is 0.5 off, but the end (1,0) and the point at parameter 0.99737 both lie on the long
        ' line, so the result is True.
        Dim double0 As Double = GeometryMath.Precision2 / curveC1.Length
        Dim double1 As Double = 1 - double0
        Dim ptc01 As XYZ = curveC1.Evaluate(double0, True)
        Dim ptc11 As XYZ = curveC1.Evaluate(double1, True)
        Dim dis00 As Double = curveC2.Distance(ptc01)
        Dim dis11 As Double = curveC2.Distance(ptc11)
        If dis0 < GeometryMath.Precision AndAlso dis00 < GeometryMath.Precision Then
            Return True
        Else
            If dis1 < GeometryMath.Precision AndAlso dis11 < GeometryMath.Precision Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' 获取曲线曲线集合上的曲线
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="curveArr"></param>
    ''' <param name="bIn"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CurveOnCurveArray(ByVal curve As Curve, ByVal curveArr As CurveArray, Optional ByVal bIn As Boolean = False) As Boolean
        For Each curve1 As Curve In curveArr
            If (CurveOnCurve(curve, curve1, bIn)) Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns that first matching array curve instead of a flag, or Nothing.
    ''' </summary>
    Public Shared Function GetCurveOnCurveArray(ByVal curve As Curve, ByVal curveArr As CurveArray, Optional ByVal bIn As Boolean = False) As Curve
        For Each curve1 As Curve In curveArr
            If (CurveOnCurve(curve, curve1, bIn)) Then
                Return curve1
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' 点到线的距离
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="curve"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PtToLine(ByVal pt As XYZ, ByVal curve As Curve) As Double
        Dim ptA As XYZ = curve.GetEndPoint(0)
        Dim ptB As XYZ = curve.GetEndPoint(1)
        If (double_equals(ptA.X, ptB.X)) Then
            Return Math.Abs(pt.X - ptA.X)
        ElseIf (double_equals(ptA.Y, ptB.Y)) Then
            Return Math.Abs(pt.Y - ptA.Y)
        Else
            Dim tempA As Double = ptA.Y - ptB.Y
            Dim tempB As Double = ptA.X - ptB.X
            Return CType(Math.Abs(tempA * pt.X - tempB * pt.Y - tempA * ptA.X + tempB * ptA.Y) / Math.Sqrt(tempA * tempA + tempB * tempB), Double)
        End If
    End Function

    ''' <summary>
    ''' 点到线的距离XYZ
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="line"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PtToLineXYZ(ByVal pt As XYZ, ByVal line As Line) As XYZ
        ' Returns the foot of the perpendicular from pt on the infinite 3D line through the ends,
        ' not a distance; the foot can fall beyond the segment. Example: A (0,0,0), B (10,0,0) and
        ' pt (3,4,0) give _r = (3 × -10) / 100 = -0.3, and A + _r × (A - B) = (3,0,0). Ends closer
        ' than 0.00000001 on every axis return A.
        Dim res As XYZ = New XYZ
        Dim A As XYZ = line.GetEndPoint(0)
        Dim B As XYZ = line.GetEndPoint(1)

        ' 线段ab的长度  
        Dim _dx As Double = A.X - B.X
        Dim _dy As Double = A.Y - B.Y
        Dim _dz As Double = A.Z - B.Z

        If Math.Abs(_dx) < 0.00000001 AndAlso Math.Abs(_dy) < 0.00000001 AndAlso Math.Abs(_dz) < 0.00000001 Then ' A, B是同一点 
            res = A
            Return res
        End If

        ' 根据向量叉乘和点到直线距离公式 
        ' 推导得到下面公式是根据A, B, C坐标求点C到直线AB距离的公式 
        Dim _r As Double = (pt.X - A.X) * (A.X - B.X) + (pt.Y - A.Y) * (A.Y - B.Y) + (pt.Z - A.Z) * (A.Z - B.Z)
        _r /= (_dx * _dx + _dy * _dy + _dz * _dz)

        res = New XYZ(A.X + _r * _dx,
                             A.Y + _r * _dy,
                             A.Z + _r * _dz)
        Return res
    End Function

    ''' <summary>
    ''' Plan test: the point is dropped to Z 0, and the curve is projected onto the Z 0 plane
    ''' through CurveToPlane. A curve that cannot be projected, such as an arc seen edge-on, comes
    ''' back as Nothing, and PtOnCurve then returns False.
    ''' </summary>
    Public Shared Function PtOnCurve_2D(ByVal pt As XYZ, ByVal curve As Curve) As Boolean
        Dim plane1 As Plane = RevitVersionClass.NewPlane(XYZ.BasisZ, New XYZ(0, 0, 0))
        Dim pt1 As XYZ = New XYZ(pt.X, pt.Y, 0)
        Dim curve1 = GeometryMath.CurveToPlane(curve, plane1)
        Return PtOnCurve(pt1, curve1)
    End Function
    ''' <summary>
    ''' Checks that the 3D distance from pt to the bounded curve is within 0.0001. That literal
    ''' matches the default Precision but does not follow changes to it. A Nothing curve gives
    ''' False.
    ''' </summary>
    Public Shared Function PtOnCurve(ByVal pt As XYZ, ByVal curve As Curve) As Boolean

        If curve Is Nothing Then

            Return False
        End If

        If (curve.Distance(pt) > 0.0001) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Takes Z from the plan distances to the curve's ends, with the ends flattened to 0, so Pt is
    ''' expected at Z 0. A point between the ends takes the height in proportion to its distances,
    ''' and the other formula is exact for points on the line beyond either end. For example,
    ''' ends at heights 0 and 10, 10 apart, and Pt 15 from the first end and 5 from the second, give
    ''' (15*10 - 5*0)/10 = 15. Equal distances give the average height.
    ''' </summary>
    Public Shared Function ChangePtOnCurve(ByVal Pt As XYZ, ByVal curve As Curve) As XYZ
        Dim pt0 As XYZ = New XYZ(curve.GetEndPoint(0).X, curve.GetEndPoint(0).Y, 0)
        Dim pt1 As XYZ = New XYZ(curve.GetEndPoint(1).X, curve.GetEndPoint(1).Y, 0)
        Dim dis0 As Double = Pt.DistanceTo(pt0)
        Dim dis1 As Double = Pt.DistanceTo(pt1)
        Dim z0 As Double = curve.GetEndPoint(0).Z
        Dim z1 As Double = curve.GetEndPoint(1).Z
        Dim z As Double
        If GeometryMath.double_equals(dis0 - dis1, 0) Then
            z = (z0 + z1) / 2
        ElseIf GeometryMath.double_equals(dis0 + dis1, pt0.DistanceTo(pt1)) Then
            z = (dis1 * z0 + dis0 * z1) / (dis0 + dis1)
        Else
            ' The first branch has already taken the case of dis0 equal to dis1 within Precision,
            ' which keeps this division away from zero.
            z = (dis0 * z1 - dis1 * z0) / (dis0 - dis1)
        End If
        Dim pt2 As XYZ = New XYZ(Pt.X, Pt.Y, z)
        Return pt2
    End Function
    ''' <summary>
    ''' 判断点是否在box内
    ''' </summary>
    ''' <param name="pt"></param>
    ''' <param name="minPt"></param>
    ''' <param name="maxPt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function PtInBox(ByVal pt As XYZ, ByVal minPt As XYZ, ByVal maxPt As XYZ) As Boolean
        Dim mind As Double = minPt.Z
        Dim maxd As Double = maxPt.Z
        If (pt.Z > maxd OrElse pt.Z < mind OrElse double_equals(pt.Z, maxd) OrElse double_equals(pt.Z, mind)) Then
            Return False
        End If
        mind = minPt.X
        maxd = maxPt.X
        If (pt.X > maxd OrElse pt.X < mind OrElse double_equals(pt.X, maxd) OrElse double_equals(pt.X, mind)) Then
            Return False
        End If
        mind = minPt.Y
        maxd = maxPt.Y

        If (pt.Y > maxd OrElse pt.Y < mind OrElse double_equals(pt.Y, maxd) OrElse double_equals(pt.Y, mind)) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' edgeArr是否在box内
    ''' </summary>
    ''' <param name="edgeArr"></param>
    ''' <param name="minPt"></param>
    ''' <param name="maxPt"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function EdgeArrInBox(ByVal edgeArr As EdgeArray, ByVal minPt As XYZ, ByVal maxPt As XYZ) As Boolean
        For Each edgeItem As Edge In edgeArr
            If (Not (PtInBox(edgeItem.AsCurve.GetEndPoint(0), minPt, maxPt))) Then
                Return False
            End If
            If (Not (PtInBox(edgeItem.AsCurve.GetEndPoint(1), minPt, maxPt))) Then
                Return False
            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' True when each curve's start point lies strictly inside curveArray2, with points on its
    ''' boundary counting as outside; an empty curveArray1 gives True.
    ''' </summary>
    Public Shared Function CurveArrInCurveArr(ByVal curveArray1 As CurveArray, ByVal curveArray2 As CurveArray) As Boolean
        For Each tcurve As Curve In curveArray1
            Dim tpt1 As XYZ = tcurve.GetEndPoint(0)
            Dim tpt2 As XYZ = tcurve.GetEndPoint(0)
            If Not (PtInPloygon(tpt1, curveArray2, False)) Then
                If Not (PtInPloygon(tpt2, curveArray2, False)) Then
                    Return False
                End If

            End If
        Next
        Return True
    End Function
    ''' <summary>
    ''' True as soon as one start point lies inside or on curveArray2; an empty curveArray1 gives
    ''' False.
    ''' </summary>
    Public Shared Function CurveArrInCurveArr1(ByVal curveArray1 As CurveArray, ByVal curveArray2 As CurveArray) As Boolean
        For Each tcurve As Curve In curveArray1
            Dim tpt1 As XYZ = tcurve.GetEndPoint(0)
            Dim tpt2 As XYZ = tcurve.GetEndPoint(0)
            If PtInPloygon(tpt1, curveArray2, True) OrElse PtInPloygon(tpt2, curveArray2, True) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' 获取弧线终点的方向线
    ''' </summary>
    ''' <param name="arc"></param>
    ''' <param name="index"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetArcEndTangent(ByVal arc As Arc, ByVal index As Integer) As XYZ
        Dim preArc As Arc = arc
        Dim pt0 As XYZ = preArc.GetEndPoint(0)
        Dim pt1 As XYZ = preArc.GetEndPoint(1)
        Dim ptc As XYZ = GeometryGraphy.GetCenterPtForCurve(preArc)
        Dim ptCr As XYZ = preArc.Center
        Dim ang1 As Double = preArc.GetEndParameter(1) - preArc.GetEndParameter(0)
        Dim ang3 As Double = Math.PI - ang1 / 2
        Dim ang4 As Double = (ang3) / 2 + Math.PI / 2
        Dim line0 As Line = Line.CreateBound(pt0, ptc)
        Dim line1 As Line = Line.CreateBound(pt1, ptc)
        Dim line01 As Line = line0.CreateTransformed(Transform.CreateRotationAtPoint(preArc.Normal, ang4, pt0))
        Dim line11 As Line = line1.CreateTransformed(Transform.CreateRotationAtPoint(preArc.Normal, -ang4, pt1))
        If index = 0 Then
            Return line01.Direction
        Else
            Return line11.Direction
        End If
    End Function

    ''' <summary>
    ''' True when the absolute difference is below Precision. It is used for lengths and for angles
    ''' in radians alike, so the default angle tolerance is 0.0001 rad.
    ''' </summary>
    Public Shared Function double_equals(ByVal a As Double, ByVal b As Double) As Boolean
        If Math.Abs(a - b) < GeometryMath.Precision = True Then
            Return True
        Else
            Return False
        End If
    End Function

End Class
''' <summary>
''' Exact coordinates of a point already kept, used by CutCurve to drop repeated intersection
''' points.
''' </summary>
Public Structure axisData
    Dim x As Double
    Dim y As Double
    Dim z As Double
End Structure
