' Merges neighbouring curves in a list, translates curves along a vector, and classifies a list by
' the kinds of curve it holds. CombineCurve joins runs of CxLine segments by comparing directions
' only. CombineCurve1 walks the list with one pending curve, uses UnionTowObj to join it with each
' next curve, and at the end tries to join the last pending curve with the first run so a closed
' loop wraps around. UnionTowObj joins two arcs on the same circle or two parallel lines that
' share an end point.
Imports CXSolidClass
Public Class CxCurveGeometry
    ''' <summary>
    ''' 将连续的线段合并
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <returns></returns>
    Public Shared Function CombineCurve(ByVal listCurve As List(Of CxCurve)) As List(Of CxCurve)
        ' orndircurve is the line being grown and orndircxxyz is the direction of its first
        ' segment. That direction is not updated on a merge, so every later segment is compared
        ' with the run's first segment.
        Dim arr = listCurve.ToArray
        Dim orndircxxyz As CxXYZ = Nothing
        Dim orndircurve As CxCurve = Nothing
        Dim ls As New List(Of CxCurve)
        For i = 0 To arr.Count - 1
            Dim curve = arr(i)
            If TypeOf curve Is CxLine Then
                Dim tdir = DirectCast(curve, CxLine).Direction
                If orndircxxyz Is Nothing Then
                    orndircurve = curve
                    orndircxxyz = tdir
                Else
                    Dim ang = tdir.GetTowVectorAngle(orndircxxyz)
                    ' NaN is treated as "same direction", as is an exact angle of 0. Only
                    ' direction is tested, not whether the segments touch. Example: (0,0)-(1,0)
                    ' followed by (1,0)-(3,0) becomes (0,0)-(3,0).
                    If Double.IsNaN(ang) OrElse ang = 0 Then
                        Dim newstart = orndircurve.Starxyz
                        Dim newEnd = curve.Endxyz
                        orndircurve = New CxLine(newstart, newEnd)
                    Else
                        ls.Add(orndircurve)
                        orndircurve = curve
                        orndircxxyz = tdir
                    End If
                End If
            Else
                ' Any non-line curve ends the current run. The run is flushed first, then the
                ' curve is copied through unchanged, so the original order is kept.
                If orndircurve IsNot Nothing Then
                    ls.Add(orndircurve)
                End If
                orndircxxyz = Nothing
                orndircurve = Nothing
                ls.Add(curve)
            End If
        Next
        ' Flushes a run that reaches the end of the list.
        If orndircurve IsNot Nothing Then
            ls.Add(orndircurve)
        End If

        Return ls
    End Function

    ''' <summary>
    ''' 将连续的线段合并 规则为：首尾 再按连续的合并成一条新的
    ''' 
    ''' </summary>
    ''' <param name="listCurve"></param>
    ''' <returns></returns>
    Public Shared Function CombineCurve1(ByVal listCurve As List(Of CxCurve)) As List(Of CxCurve)
        ' An empty list gives an empty result. A one-item list skips the loop and returns that
        ' item alone.
        Dim newCurveArray As New List(Of CxCurve)
        If listCurve.Count = 0 Then
            Return newCurveArray
        End If
        Dim starCurve As CxCurve = Nothing, tempCurve As CxCurve = Nothing
        tempCurve = listCurve(0)
        For i = 1 To listCurve.Count - 1
            Dim curve = listCurve(i)
            '将两个曲线 能拼接的 合并
            Dim newCurv As CxCurve = Nothing
            If UnionTowObj(tempCurve, curve, newCurv) Then '有合并
                If TypeOf newCurv Is CxArc Then
                    tempCurve = New CxArc(DirectCast(newCurv, CxArc).Radius, DirectCast(newCurv, CxArc).StarAngle, DirectCast(newCurv, CxArc).EndAngle, DirectCast(newCurv, CxArc).Plane)
                Else
                    tempCurve = New CxLine(newCurv.Starxyz, newCurv.Endxyz)
                End If
            Else
                ' The first curve that cannot be joined is held back in starCurve instead of being
                ' output, so it can still be joined to the last curve after the loop.
                If starCurve Is Nothing Then
                    starCurve = tempCurve
                Else
                    newCurveArray.Add(tempCurve)
                End If
                If TypeOf (curve) Is CxArc Then
                    tempCurve = New CxArc(DirectCast(curve, CxArc).Radius, DirectCast(curve, CxArc).StarAngle, DirectCast(curve, CxArc).EndAngle, DirectCast(curve, CxArc).Plane)
                Else
                    ' Any curve that is not a CxArc is rebuilt here as a CxLine from its end
                    ' points.
                    tempCurve = New CxLine(curve.Starxyz, curve.Endxyz)
                End If
            End If

        Next
        Dim hbcurve As CxCurve = Nothing
        ' When no break ever happened, starCurve is Nothing; the TypeOf tests in UnionTowObj then
        ' fail and tempCurve is added alone. After a wrap-around merge, the run that began the
        ' list comes out last.
        If UnionTowObj(tempCurve, starCurve, hbcurve) Then '有合并
            newCurveArray.Add(hbcurve)
        Else
            newCurveArray.Add(tempCurve)
            If starCurve IsNot Nothing Then
                newCurveArray.Add(starCurve)
            End If
        End If
        Return newCurveArray
    End Function

    ''' <summary>
    ''' Returns True and sets curve only when the pair can be joined; on False, curve is left
    ''' untouched. A line with an arc, or any other type, is never joined.
    ''' </summary>
    Private Shared Function UnionTowObj(ByVal curve1 As CxCurve, ByVal curve2 As CxCurve, ByRef curve As CxCurve) As Boolean
        If TypeOf curve1 Is CxArc AndAlso TypeOf curve2 Is CxArc Then
            '是否通一个圆
            Dim carc1 As CxArc = DirectCast(curve1, CxArc), carc2 As CxArc = DirectCast(curve2, CxArc)
            Dim c1center = carc1.Orig, r1 = carc1.Radius, c1start = carc1.StarAngle, c1end = carc1.EndAngle
            Dim c2center = carc2.Orig, r2 = carc2.Radius, c2start = carc2.StarAngle, c2end = carc2.EndAngle
            If carc1.IsSameCurve(carc2, False) Then '拼接弧段
                ' The angles are compared within 0.1, and a difference near 360 also counts, so 0
                ' and 360 meet. The end points are then checked in space within 0.38. Example:
                ' arc1 90→180 and arc2 0→90 meet at 90, giving one arc 0→180.
                If Math.Abs(c1start - c2end) < 0.1 OrElse Math.Abs(Math.Abs(c1start - c2end) - 360) < 0.1 Then '这时根据起点和终点 能连接一块
                    Dim t_oriP = carc1.Plane.GetExtendXyz(c1center, c1start, r1)
                    Dim e_oriP = carc2.Plane.GetExtendXyz(c2center, c2end, r2)
                    If t_oriP.IsSameXyz(e_oriP, 0.38) Then
                        curve = New CxArc(c1center, r1, c2start, c1end, carc1.Plane)
                        Return True
                    Else

                        Return False
                    End If
                ElseIf Math.Abs(c1end - c2start) < 0.1 OrElse Math.Abs(Math.Abs(c1end - c2start) - 360) < 0.1 Then
                    Dim t_oriP = carc1.Plane.GetExtendXyz(c1center, c1end, r1)
                    Dim e_oriP = carc2.Plane.GetExtendXyz(c2center, c2start, r2)
                    If t_oriP.IsSameXyz(e_oriP, 0.38) Then
                        curve = New CxArc(c1center, r1, c1start, c2end, carc1.Plane)
                        Return True
                    Else
                        Return False

                    End If
                Else '不能拼接
                    Return False

                End If
            Else '不是同一个圆 非拼接
                Return False
            End If
        ElseIf TypeOf curve1 Is CxLine AndAlso TypeOf curve2 Is CxLine Then

            ' Lines must be parallel within 0.025 and share an end point within 0.38. Each
            ' shared-point case rebuilds both vectors to point away from the shared point.
            Dim c1start = DirectCast(curve1, CxLine).Starxyz, c1end = DirectCast(curve1, CxLine).Endxyz
            Dim c2start = DirectCast(curve2, CxLine).Starxyz, c2end = DirectCast(curve2, CxLine).Endxyz
            Dim vec1 As CxXYZ = c1end - c1start
            Dim vec2 As CxXYZ = c2end - c2start
            If vec1.IsParallelVector(vec2, 0.025) Then
                If c1start.IsSameXyz(c2start, 0.38) Then
                    vec1 = c1end - c1start
                    vec2 = c2end - c2start
                    ' If both vectors point the same way from the shared point, the lines overlap
                    ' instead of continuing each other, so they are not joined.
                    If Not vec1.IsSameVector(vec2) Then

                        curve = New CxLine(c1end, c2end)
                        Return True
                    Else
                        Return False

                    End If
                ElseIf c1start.IsSameXyz(c2end, 0.38) Then
                    vec1 = c1end - c1start
                    vec2 = c2start - c2end
                    If Not vec1.IsSameVector(vec2) Then
                        curve = New CxLine(c1end, c2start)
                        Return True
                    Else
                        Return False
                    End If
                ElseIf c1end.IsSameXyz(c2start, 0.38) Then
                    ' Example: (0,0)-(2,0) and (2,0)-(5,0) share (2,0). vec1 is (-2,0) and vec2 is
                    ' (3,0), which differ, so the result is (0,0)-(5,0).
                    vec1 = c1start - c1end
                    vec2 = c2end - c2start
                    If Not vec1.IsSameVector(vec2) Then
                        curve = New CxLine(c1start, c2end)
                        Return True
                    Else
                        Return False
                    End If
                ElseIf c1end.IsSameXyz(c2end, 0.38) Then
                    vec1 = c1start - c1end
                    vec2 = c2start - c2end
                    If Not vec1.IsSameVector(vec2) Then
                        curve = New CxLine(c1start, c2start)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' 获得从一个数组中 移动后的一个新数组
    ''' </summary>
    ''' <param name="listCurve">原始的集合</param>
    ''' <param name="mVector">移动方向</param>
    ''' <param name="len">移动的长度</param>
    ''' <returns></returns>
    Public Shared Function GetMoveListCxCurve(ByVal listCurve As List(Of CxCurve), ByVal mVector As CxXYZ, ByVal len As Double) As List(Of CxCurve)
        ' Each element of the caller's list is replaced in place, and the same list object is
        ' returned.
        If listCurve Is Nothing Then Return Nothing
        For i = 0 To listCurve.Count - 1
            Dim curve = listCurve(i)
            ' The move runs from the start point to the start point plus mVector*len, so the
            ' offset is mVector scaled by len.
            listCurve(i) = curve.Move(curve.Starxyz, curve.Starxyz + mVector * len)
        Next
        Return listCurve
    End Function
    ''' <summary>
    ''' 获得从一个数组中 移动后的一个新数组
    ''' </summary>
    ''' <param name="cxCurve">原始线对象</param>
    ''' <param name="mVector">移动方向</param>
    ''' <param name="len">移动的长度</param>
    ''' <returns></returns>
    Public Shared Function GetMoveCxCurve(ByVal cxCurve As CxCurve, ByVal mVector As CxXYZ, ByVal len As Double) As CxCurve
        If cxCurve Is Nothing Then Return Nothing
        ' Only the local parameter is reassigned; the caller's variable keeps its reference, and
        ' the moved curve comes back as the return value.
        cxCurve = cxCurve.Move(cxCurve.Starxyz, cxCurve.Starxyz + mVector * len)
        Return cxCurve
    End Function

    Public Shared Function BoolCurvesType(ByVal listCurve As List(Of CxCurve)) As CxCurveTypeEnum
        Dim blline = False, blarc = False, blother = False
        For Each Curve In listCurve
            If TypeOf Curve Is CxLine Then
                blline = True
            ElseIf TypeOf Curve Is CxArc Then
                blarc = True
            Else
                blother = True
            End If
        Next
        ' Any curve that is neither a CxLine nor a CxArc forces Other. An empty list also stays
        ' Other. Lines plus arcs give LineAndCurve.
        Dim curvetype = CxCurveTypeEnum.Other
        If blother Then
            curvetype = CxCurveTypeEnum.Other
        ElseIf blline AndAlso blarc Then
            curvetype = CxCurveTypeEnum.LineAndCurve
        ElseIf blline Then
            curvetype = CxCurveTypeEnum.Line
        ElseIf blarc Then
            curvetype = CxCurveTypeEnum.Curve
        End If

        Return curvetype
    End Function

End Class
