' Draws a wall segment as a closed outline built from its centre line and its left and right
' widths. A zero angle gives a straight wall, where both ends are offset sideways to form four
' edges. A non-zero angle is the arc's central angle in degrees. For an arc, lwpolylineToArc
' recovers the centre and radius from the chord, and the outline becomes two concentric arcs
' joined by two end lines. Either way the pieces are added to the CadCore as one union record with
' the next cadfid.
Imports CADImport
Imports Func.ComponentMath
Imports Func.GraphyClass
Imports Func.GraphyEdit
Imports System.Math

Public Class TCH_WALL : Inherits DXFEntity
    ''' <summary>
    ''' Centre-line end points in drawing units.
    ''' </summary>
    Public X1, Y1, X2, Y2 As Double
    ''' <summary>
    ''' Distances from the centre line to each face; multiplied by Scaling when drawn.
    ''' </summary>
    Public leftWidth, rightWidth As Double
    ''' <summary>
    ''' 0 means straight; any other value is the central angle in degrees, and its sign decides
    ''' which candidate centre lwpolylineToArc keeps.
    ''' </summary>
    Public angle As Double

    Public name As String

    Public Sub New()

    End Sub


    Public Overrides Sub draw(ByVal cad As CadLib.CadCore, ByVal dx As Double, ByVal dy As Double, ByVal Scaling As Double)
        Dim wallBegin As New CadLib.PointDouble(X1 * Scaling + dx, Y1 * Scaling + dy)
        Dim wallEnd As New CadLib.PointDouble(X2 * Scaling + dx, Y2 * Scaling + dy)

        Dim fno As Integer
        If fnos.Contains(layerName) Then
            fno = CInt(fnos(layerName))
        Else
            Return
        End If

        Dim cadPen As Integer = 1
        If SetSrcGraphPen(cad, fno, R, G, B, objWidth, cadPen) = False Then Return

        If angle = 0 Then
            ' Direction taken from wallEnd to wallBegin; the left points use +90 and the right
            ' points -90 from it.
            Dim Tangle As Double = GetLineAngle(wallEnd, wallBegin)
            Dim lineObjs(3) As CadLib.PolyLineBlock

            Dim leftPts(1), rightPts(1) As CadLib.PointDouble
            leftPts(0) = GetExtendPt(wallBegin, Tangle + 90, leftWidth * Scaling)
            leftPts(1) = GetExtendPt(wallEnd, Tangle + 90, leftWidth * Scaling)
            rightPts(0) = GetExtendPt(wallBegin, Tangle - 90, rightWidth * Scaling)
            rightPts(1) = GetExtendPt(wallEnd, Tangle - 90, rightWidth * Scaling)
            ' Edges run left side, end cap, right side, start cap, ending back at leftPts(0) to
            ' close the outline.
            lineObjs(0) = LineObj(leftPts(0), leftPts(1))
            lineObjs(1) = LineObj(leftPts(1), rightPts(1))
            lineObjs(2) = LineObj(rightPts(1), rightPts(0))
            lineObjs(3) = LineObj(rightPts(0), leftPts(0))

            Dim cadInfo As New CadLib.GraphyRec()
            cadfid += 1
            cadInfo.fid = cadfid
            cadInfo.status = 0
            AddUnion(fno, cadInfo, cad, lineObjs, Nothing, cadPen, 0)
        Else
            Dim CenterPoint As CadLib.PointDouble
            Dim radius As Double
            ' Both end points are already scaled, so the centre and radius come out in output
            ' units, matching the widths multiplied by Scaling below.
            lwpolylineToArc(wallBegin, wallEnd, angle, CenterPoint, radius)

            Dim startAngle, endAngle As Double
            startAngle = GetLineAngle(wallBegin, CenterPoint)
            endAngle = GetLineAngle(wallEnd, CenterPoint)
            Dim arcObjs(1) As CadLib.ArcBlock
            ' Both faces share the centre and angle span; leftWidth adds to the radius and
            ' rightWidth subtracts from it.
            arcObjs(0) = ArcObj(CenterPoint, radius + leftWidth * Scaling, startAngle, endAngle)
            arcObjs(1) = ArcObj(CenterPoint, radius - rightWidth * Scaling, startAngle, endAngle)

            Dim lineObjs(1) As CadLib.PolyLineBlock
            Dim leftArcPts(1), rightArcPts(1) As CadLib.PointDouble
            ' GetArcTowPs gives each face arc's two end points; points with matching indices are
            ' joined below, one cap line per end.
            GetArcTowPs(CenterPoint, radius + leftWidth * Scaling, startAngle, endAngle, leftArcPts)
            GetArcTowPs(CenterPoint, radius - rightWidth * Scaling, startAngle, endAngle, rightArcPts)
            lineObjs(0) = LineObj(leftArcPts(0), rightArcPts(0))
            lineObjs(1) = LineObj(leftArcPts(1), rightArcPts(1))

            Dim cadInfo As New CadLib.GraphyRec()
            cadfid += 1
            cadInfo.fid = cadfid
            cadInfo.status = 0
            AddUnion(fno, cadInfo, cad, lineObjs, arcObjs, cadPen, 0)
        End If

    End Sub

    ''' <summary>
    ''' Finds the arc centre for two points and a central angle in degrees. With chord c, radius =
    ''' (c/2) / sin(angle/2), and the centre lies on the chord's perpendicular bisector,
    ''' sqrt(radius² - c²/4) from the midpoint. Example: c = 10 and angle 90 give a radius of about
    ''' 7.071 and a distance of 5.
    ''' </summary>
    Private Sub lwpolylineToArc(ByVal BeginPoint As CadLib.PointDouble, ByVal EndPoint As CadLib.PointDouble, ByVal centerAngle As Double, ByRef CenterPoint As CadLib.PointDouble, ByRef radius As Double)
        Dim tmpAngle, BeginEndAngle, CenterLength, tradius, tangle As Double
        tmpAngle = CalcDistance(BeginPoint, EndPoint)
        radius = 0.5 * tmpAngle / Sin(0.5 * centerAngle * PI / 180)
        ' Because |sin| is at most 1, radius² is at least c²/4, so the square-root argument is not
        ' negative apart from rounding.
        CenterLength = Sqrt(radius * radius - 0.25 * tmpAngle * tmpAngle)
        BeginEndAngle = GetLineAngle(BeginPoint, EndPoint)
        Dim MidPoint, pt1, pt2 As CadLib.PointDouble

        MidPoint = New CadLib.PointDouble(0.5 * (BeginPoint.X + EndPoint.X), 0.5 * (BeginPoint.Y + EndPoint.Y))
        ' pt1 and pt2 are the two candidate centres, one on each side of the chord.
        pt1 = GetExtendPt(MidPoint, BeginEndAngle + 90, CenterLength)
        pt2 = GetExtendPt(MidPoint, BeginEndAngle - 90, CenterLength)
        tangle = GetLineAngle(BeginPoint, pt1)
        tradius = GetLineAngle(EndPoint, pt1)
        ' Angle between the directions to the two end points as seen from pt1. When it matches the
        ' central angle, pt1 is kept for positive angles, and the choice is reversed for negative
        ' angles.
        Dim halfAngle = tradius - tangle
        If centerAngle > 0 Then
            If IsSameAngle1(halfAngle, centerAngle) Then
                CenterPoint = pt1
            Else
                CenterPoint = pt2
            End If
        Else
            If IsSameAngle1(halfAngle, centerAngle) Then
                CenterPoint = pt2
            Else
                CenterPoint = pt1
            End If
        End If
    End Sub

End Class
