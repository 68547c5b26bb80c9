' Geometry helpers for relating drawing components: text extents measured with a GDI+
' GraphicsPath, tolerance tests for perpendicular, parallel and collinear lines, overlap of
' parallel segments, and merging and point tests for arcs around a shared centre. Every method is
' shared and keeps no state, relying on ComponentMath for distances, angles, projections and
' on-segment checks. ArcProjectionArc builds its merged span through GetMaxARC, whose
' End-above-Start form is what PtIsOnThenArc expects.
Imports CadLib
Imports Func
''' <summary> 构件几何计算类 </summary>
Partial Public Class CADComponentMath
    '文字与文字左下角之间的最小距离
   Public Shared Function GetTextToTextLen(ByVal text As ComText, ByVal text1 As ComText) As Double
        ' The width comes from the bounds of the string's outline in italic Arial (style 2) at the
        ' text's TextSize.
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
        Dim ff As New System.Drawing.FontFamily("arial")
        gp.AddString(text.str, ff, 2, text.textObj.TextSize, New System.Drawing.Point(0, 0), System.Drawing.StringFormat.GenericDefault)
        Dim r As System.Drawing.RectangleF = gp.GetBounds()
        gp.Dispose()
        ff.Dispose()
        ' The text is treated as a segment that runs from its insertion point along its angle for
        ' that width, and text1's insertion point is measured against it.
        Dim textminpt As PointDouble = ComponentMath.GetExtendPt(text.pt, text.angle, r.Width)
        Return ComponentMath.GetMinPtToLine(text1.pt, text.pt, textminpt)
   End Function

    '点到一个矩形文字与线条之间的距离，以与文字的最小距离计算
    '文字要旋转到平行于线条，所以以线条为基准
    Public Shared Function GetPtToTextMinlen(ByVal comtext As ComText, ByVal linept1 As PointDouble, ByVal linept2 As PointDouble) As Double
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath()
        Dim ff As New System.Drawing.FontFamily("arial")
        gp.AddString(comtext.str, ff, 2, comtext.textObj.TextSize, New System.Drawing.Point(0, 0), System.Drawing.StringFormat.GenericDefault)
        Dim r As System.Drawing.RectangleF = gp.GetBounds()
        gp.Dispose()
        ff.Dispose()
        ' The array has five entries: the text box corners, using angle for the width and angle -
        ' 90 for the height, with pts(4) repeating pts(0) to close the outline.
        Dim pts(4) As PointDouble
        pts(0) = comtext.pt
        pts(1) = ComponentMath.GetExtendPt(pts(0), comtext.angle, r.Width)
        pts(2) = ComponentMath.GetExtendPt(pts(1), comtext.angle - 90, r.Height)
        pts(3) = ComponentMath.GetExtendPt(pts(0), comtext.angle - 90, r.Height)
        pts(4) = pts(0)
        Return ComponentMath.GetLineToPsMinlen(linept1, linept2, pts)
    End Function


#Region "是否垂直"
    ''' <summary> 判断两个角度在误差范围内是否垂直 </summary>
    Public Shared Function IsWuchaCh(ByVal angle1 As Double, ByVal angle2 As Double, ByVal wuchaNum As Integer) As Boolean
        ' Negative angles are lifted once by 360. For example, 10 and -85 become 10 and 275, a
        ' difference of 265, which is accepted for wuchaNum 6 since |265 - 270| = 5.
        If angle1 < 0 Then angle1 += 360
        If angle2 < 0 Then angle2 += 360
        If (Math.Abs(Math.Abs(angle1 - angle2) - 90) < wuchaNum) OrElse (Math.Abs(Math.Abs(angle1 - angle2) - 270) < wuchaNum) Then
            Return True
        End If
        Return False
    End Function
#End Region

#Region "外部关系方法"
    ''' <summary>
    ''' For parallel segments, projects pt0 and pt1 onto the other line and returns True when that
    ''' span and linept0-linept1 overlap: one contains the other, or an end lies strictly inside the
    ''' other span. Spans that meet only at a shared end point fail every branch.
    ''' </summary>
    Public Shared Function LineProjectionline(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble) As Boolean
        If ComponentMath.IsParallel(pt0, pt1, linept0, linept1) Then
            Dim pt As PointDouble = ComponentMath.NormalLineInterSect(pt0, linept0, linept1)
            Dim pt2 As PointDouble = ComponentMath.NormalLineInterSect(pt1, linept0, linept1)
            If ComponentMath.IsOnSect(pt, linept0, linept1) And ComponentMath.IsOnSect(pt2, linept0, linept1) Then
                Return True
            ElseIf ComponentMath.IsOnSect(linept0, pt, pt2) And ComponentMath.IsOnSect(linept1, pt2, pt) Then
                Return True
            ElseIf ComponentMath.IsOnSect(pt, linept0, linept1) AndAlso (Not ComponentMath.IsSamePoint(pt, linept0) And Not ComponentMath.IsSamePoint(pt, linept1)) Then
                Return True
            ElseIf ComponentMath.IsOnSect(pt2, linept0, linept1) AndAlso (Not ComponentMath.IsSamePoint(pt2, linept0) And Not ComponentMath.IsSamePoint(pt2, linept1)) Then
                Return True
            ElseIf ComponentMath.IsOnSect(linept0, pt, pt2) AndAlso (Not ComponentMath.IsSamePoint(pt, linept0) And Not ComponentMath.IsSamePoint(pt2, linept0)) Then
                Return True
            ElseIf ComponentMath.IsOnSect(linept1, pt, pt2) AndAlso (Not ComponentMath.IsSamePoint(pt, linept1) And Not ComponentMath.IsSamePoint(pt2, linept1)) Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary> 判断两个线段在同一条线上 </summary>
    Public Shared Function IsOnTheSameLine(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble _
                                           , ByVal wuchaAngle As Double, ByVal wuchalen As Integer) As Boolean
        ' Only linept0's distance to the line through pt0 and pt1 is measured against wuchalen.
        If IsParallel(pt0, pt1, linept0, linept1, wuchaAngle) Then
            Dim minlen As Double = ComponentMath.GetPtToLine(pt0, pt1, linept0)
            If minlen <= wuchalen Then
                Return True
            End If
        End If
        Return False
    End Function
    Public Shared Function IsParallel(ByVal line1pt1 As PointDouble, ByVal line1pt2 As PointDouble, ByVal line2pt1 As PointDouble, ByVal line2pt2 As PointDouble, ByVal wuchaAngle As Double) As Boolean
        ' All tests are strict: same direction within wuchaAngle, wrapped (1 and 359 pass for
        ' wuchaAngle 3), or opposite (0 and 179 pass for wuchaAngle 2).
        Dim angle1 As Double = ComponentMath.GetLineAngle(line1pt1, line1pt2)
        Dim angle2 As Double = ComponentMath.GetLineAngle(line2pt1, line2pt2)
        Dim num As Double = 360 - wuchaAngle
        If (Math.Abs(angle1 - angle2) < wuchaAngle) Or (Math.Abs(angle1 - angle2) > num) Or _
            (Math.Abs(Math.Abs(angle1 - angle2) - 180) < wuchaAngle) Or (Math.Abs(Math.Abs(angle1 - angle2) - 180) > num) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary> 线段在线段上 </summary>
    ''' <remarks>可包含部分</remarks>
    Public Shared Function LineOnLine(ByVal pt0 As PointDouble, ByVal pt1 As PointDouble, ByVal linept0 As PointDouble, ByVal linept1 As PointDouble, ByVal wuchaLen As Integer) As Boolean

        ' Works like IsOnTheSameLine, but parallelism comes from ComponentMath.IsParallel without
        ' an angle tolerance.
        If ComponentMath.IsParallel(pt0, pt1, linept0, linept1) Then
            Dim len As Double = ComponentMath.GetPtToLine(pt0, pt1, linept0)
            If len <= wuchaLen Then
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary> 弧与弧之间的外部位置关系 </summary>
    Public Shared Function ArcProjectionArc(ByVal arc0 As GirderArcShape, ByVal arc1 As GirderArcShape, ByRef arc2 As GirderArcShape) As Boolean
        ' A common centre is required; the overlap test then passes arc0's centre and radius for
        ' both arcs, so only the angular spans are compared.
        If Not ComponentMath.IsSamePoint(arc0.OriginPt, arc1.OriginPt) Then
            Return False
        End If
        If Not ComponentMath.IsArcAtArc(arc0.OriginPt, arc0.Radius, arc0.StartAngle, arc0.EndAngle, arc0.OriginPt, arc0.Radius, arc1.StartAngle, arc1.EndAngle) Then
            Return False
        End If
        ' On a False return, arc2 stays as passed in; on success it takes the mean radius and the
        ' union span.
        arc2 = New GirderArcShape()
        arc2.OriginPt = arc0.OriginPt
        arc2.Radius = (arc0.Radius + arc1.Radius) / 2
        CADComponentMath.GetMaxARC(arc0.StartAngle, arc0.EndAngle, arc1.StartAngle, arc1.EndAngle, arc2.StartAngle, arc2.EndAngle)
        Return True
    End Function
    ''' <summary>
    ''' For example, 350 to 20 with 0 to 40 gives 350 to 400, and 10 to 60 with 40 to 100 gives 10
    ''' to 100.
    ''' </summary>
    Public Shared Sub GetMaxARC(ByVal startAng0 As Double, ByVal endAng0 As Double, ByVal startAng1 As Double, ByVal endAng1 As Double, ByRef MaxStart As Double, ByRef MaxEnd As Double)

        ' Differences are reduced into the range 0 to 360; VB Mod keeps the dividend's sign, hence
        ' the +360. start1 wins when it lies farther back from end0 than start0 does.
        Dim ang1 As Double = endAng0 - startAng0
        Dim ang2 As Double = endAng0 - startAng1
        ang1 = ang1 Mod 360
        ang2 = ang2 Mod 360
        If ang1 < 0 Then ang1 += 360
        If ang2 < 0 Then ang2 += 360
        If ang1 < ang2 Then
            MaxStart = startAng1
        Else
            MaxStart = startAng0
        End If
        ' Measured from the chosen start, the farther end wins, and an end below the start is
        ' lifted once by 360.
        ang1 = endAng0 - MaxStart
        ang2 = endAng1 - MaxStart
        ang1 = ang1 Mod 360
        ang2 = ang2 Mod 360
        If ang1 < 0 Then ang1 += 360
        If ang2 < 0 Then ang2 += 360
        If ang1 < ang2 Then
            MaxEnd = endAng1
        Else
            MaxEnd = endAng0
        End If
        If MaxEnd < MaxStart Then
            MaxEnd += 360
        End If

    End Sub

    ''' <summary> 点在圆弧上 </summary>
    Public Shared Function PtIsOnThenArc(ByVal OriginPt As PointDouble, ByVal Radius As Double, ByVal StartAngle As Double, ByVal EndAngle As Double _
                                         , ByVal CrossPt As PointDouble, ByVal wuchalen As Double) As Boolean
        ' The sweep is EndAngle - StartAngle, and CrossPt's angle is measured around the centre
        ' from the start point.
        Dim xpt As PointDouble = ComponentMath.GetExtendPt(OriginPt, StartAngle, Radius)
        Dim endpt As PointDouble = ComponentMath.GetExtendPt(OriginPt, EndAngle, Radius)
        Dim angle As Double = ComponentMath.GetTowLinesAngle(xpt, CrossPt, OriginPt)
        If angle <= (EndAngle - StartAngle) Then Return True
        ' Gaps of under 0.5 degree before the start or past the end pass when their arc length,
        ' gap / 360 * 2 * PI * Radius, is within wuchalen; Radius 1000 at angle 359.8 gives about
        ' 3.49.
        If 360 - angle < 0.5 Then
            Dim xhanduAng As Double = (360 - angle)

            Dim realLen As Double = xhanduAng / 360 * Math.PI * Radius * 2
            If realLen > wuchalen Then Return False
            Return True
        ElseIf angle - 0.5 < (EndAngle - StartAngle) Then
            Dim xhanduAng As Double = (angle - (EndAngle - StartAngle))
            Dim realLen As Double = xhanduAng / 360 * Math.PI * Radius * 2
            If realLen > wuchalen Then Return False
            Return True
        End If
        Return False
    End Function
#End Region

End Class
