Imports Autodesk.Revit.DB

''' <summary>
''' Changes to curves (written from the callers in 066 CxFmRevitBase; 056's GeometryMath.ExtendCurve does the same).
''' </summary>
Public Class GeometryOperation
    ''' <summary>
    ''' The curve made longer by outLength (feet) at its start (extendType 0), its end (1) or both ends (2); a
    ''' negative outLength shortens it (at both ends: the curve itself when it would vanish). Z = -9999 keeps each
    ''' end's height, any other Z puts the curve at that height (an arc's centre always goes to Z). An arc grows
    ''' along its circle, at most to just short of the full circle. Nothing for a curve that is neither a line
    ''' nor an arc.
    ''' </summary>
    Public Shared Function ExtendCurve(ByVal curve As Curve, ByVal outLength As Double, Optional ByVal extendType As Integer = 2, Optional ByVal Z As Double = -9999) As Curve
        If outLength < 0 AndAlso extendType = 2 Then
            If Math.Abs(outLength) * 2 > curve.Length Then
                Return curve
            End If
        End If
        If TypeOf curve Is Line Then
            Dim line1 As Line = CType(curve, Line)
            Dim v As XYZ = line1.Direction
            Dim p0 As XYZ = line1.GetEndPoint(0)
            Dim p1 As XYZ = line1.GetEndPoint(1)
            If extendType = 0 OrElse extendType = 2 Then p0 = p0 - v * outLength
            If extendType = 1 OrElse extendType = 2 Then p1 = p1 + v * outLength
            If Z <> -9999 Then
                p0 = New XYZ(p0.X, p0.Y, Z)
                p1 = New XYZ(p1.X, p1.Y, Z)
            End If
            Return Line.CreateBound(p0, p1)
        ElseIf TypeOf curve Is Arc Then
            Dim arc1 As Arc = CType(curve, Arc)
            Dim circle As Double = 2 * Math.PI * arc1.Radius
            If outLength * 2 + curve.Length > circle Then
                outLength = (circle - curve.Length - 0.01) / 2
            End If
            Dim accAng As Double = outLength / arc1.Radius
            Dim ang1 As Double = arc1.GetEndParameter(0)
            Dim ang2 As Double = arc1.GetEndParameter(1)
            If extendType = 0 OrElse extendType = 2 Then ang1 -= accAng
            If extendType = 1 OrElse extendType = 2 Then ang2 += accAng
            Dim center As XYZ = arc1.Center
            If Z <> -9999 Then center = New XYZ(center.X, center.Y, Z)
            Try
                Return Arc.Create(center, arc1.Radius, ang1, ang2, arc1.XDirection, arc1.YDirection)
            Catch ex As Exception
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function
End Class
