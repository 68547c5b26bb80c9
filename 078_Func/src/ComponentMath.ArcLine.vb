Imports CadLib

Partial Public Class ComponentMath
    ''' <summary>
    ''' 直线与圆弧所在圆的交点. Ps gets the points where the line through pt1 and pt2 (extended both ways)
    ''' meets the circle about OriginPt: Nothing when it misses the circle or pt1 and pt2 coincide, one
    ''' point when it touches it (within 0.1, as GetTowArcIntersectPt counts a tangent), otherwise two,
    ''' in the order met going from pt1 towards pt2. The callers keep the points that lie on their arc
    ''' and segment themselves (IsArcLineBreak, IsBreakArc), so StartAngle and EndAngle, the arc's range,
    ''' don't filter here.
    ''' </summary>
    Public Shared Sub GetArcLineIntersectPt(ByVal pt1 As PointDouble, ByVal pt2 As PointDouble, ByVal OriginPt As PointDouble, ByVal Radius As Double,
                                            ByVal StartAngle As Double, ByVal EndAngle As Double, ByRef Ps() As PointDouble)
        Ps = Nothing
        Dim len As Double = CalcDistance(pt1, pt2)
        If len = 0 Then Exit Sub
        ' unit direction of the line, and the foot of the perpendicular from the centre
        Dim ux As Double = (pt2.X - pt1.X) / len
        Dim uy As Double = (pt2.Y - pt1.Y) / len
        Dim t As Double = (OriginPt.X - pt1.X) * ux + (OriginPt.Y - pt1.Y) * uy
        Dim foot As New PointDouble(pt1.X + ux * t, pt1.Y + uy * t)
        Dim dist As Double = CalcDistance(foot, OriginPt)
        If dist - Radius > 0.1 Then Exit Sub
        If Math.Abs(dist - Radius) < 0.1 Then
            Ps = New PointDouble() {foot}
            Exit Sub
        End If
        Dim h As Double = Math.Sqrt(Radius * Radius - dist * dist)
        Ps = New PointDouble() {New PointDouble(foot.X - ux * h, foot.Y - uy * h), New PointDouble(foot.X + ux * h, foot.Y + uy * h)}
    End Sub
End Class
