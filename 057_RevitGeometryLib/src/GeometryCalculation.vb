Imports Autodesk.Revit.DB

''' <summary>
''' Tests between curves and vectors (written from the callers in 066 CxFmRevitBase; 056's GeometryMath holds the
''' same tests). Lengths in feet; points closer than 0.0001 ft count as one.
''' </summary>
Public Class GeometryCalculation
    Private Const Precision As Double = 0.0001

    ''' <summary>
    ''' Two lines on one straight line (parallel, and the line between their middles parallel to them too), or two
    ''' arcs on one circle. Curves of different kinds never are.
    ''' </summary>
    Public Shared Function IsParallelAndEqualLine(ByVal curve1 As Curve, ByVal curve2 As Curve) As Boolean
        If curve1 Is Nothing OrElse curve2 Is Nothing OrElse curve1.GetType() IsNot curve2.GetType() Then Return False
        If TypeOf curve1 Is Line Then
            Dim v1 As XYZ = curve1.GetEndPoint(1) - curve1.GetEndPoint(0)
            Dim v2 As XYZ = curve2.GetEndPoint(1) - curve2.GetEndPoint(0)
            If Not IsParallel(v1, v2) Then Return False
            Dim vc As XYZ = GeometryGraphy.GetCenterPtForCurve(curve2) - GeometryGraphy.GetCenterPtForCurve(curve1)
            Return vc.GetLength() < Precision OrElse IsParallel(vc, v2)
        ElseIf TypeOf curve1 Is Arc Then
            Dim a1 As Arc = CType(curve1, Arc)
            Dim a2 As Arc = CType(curve2, Arc)
            Return a1.Center.DistanceTo(a2.Center) < Precision AndAlso Math.Abs(a1.Radius - a2.Radius) < Precision
        End If
        Return False
    End Function

    ''' <summary>
    ''' Whether curve1 lies on curve2. With bIn, all of curve1 (its ends and middle) lies on curve2. Without, the
    ''' shorter of the two lies on the longer over at least 0.00263 ft from one of its ends, so two curves that only
    ''' touch at a point do not count. Curves of different kinds, or shorter than 0.00263 ft, never do.
    ''' </summary>
    Public Shared Function CurveOnCurve(ByVal curve1 As Curve, ByVal curve2 As Curve, Optional ByVal bIn As Boolean = False) As Boolean
        Const MinLength As Double = 0.00263
        If curve1 Is Nothing OrElse curve2 Is Nothing Then Return False
        If curve1.Length < MinLength OrElse curve2.Length < MinLength Then Return False
        If curve1.GetType() IsNot curve2.GetType() Then Return False
        If TypeOf curve1 Is Line Then
            If Not IsParallel(curve1.GetEndPoint(1) - curve1.GetEndPoint(0), curve2.GetEndPoint(1) - curve2.GetEndPoint(0)) Then Return False
        ElseIf TypeOf curve1 Is Arc Then
            Dim a1 As Arc = CType(curve1, Arc)
            Dim a2 As Arc = CType(curve2, Arc)
            If a1.Center.DistanceTo(a2.Center) >= Precision OrElse Math.Abs(a1.Radius - a2.Radius) >= Precision Then Return False
        End If
        If bIn Then
            Return curve2.Distance(curve1.GetEndPoint(0)) < Precision AndAlso curve2.Distance(curve1.GetEndPoint(1)) < Precision AndAlso
                   curve2.Distance(GeometryGraphy.GetCenterPtForCurve(curve1)) < Precision
        End If
        Dim shorter As Curve = curve1
        Dim longer As Curve = curve2
        If curve2.Length < curve1.Length Then
            shorter = curve2
            longer = curve1
        End If
        Dim t As Double = MinLength / shorter.Length
        If longer.Distance(shorter.GetEndPoint(0)) < Precision AndAlso longer.Distance(shorter.Evaluate(t, True)) < Precision Then Return True
        Return longer.Distance(shorter.GetEndPoint(1)) < Precision AndAlso longer.Distance(shorter.Evaluate(1 - t, True)) < Precision
    End Function

    ''' <summary>
    ''' The angle from v1 to v2 turning counterclockwise seen from above (about +Z), in [0, 2π); the vectors are
    ''' taken in plan.
    ''' </summary>
    Public Shared Function GetAngleCounterClockWise(ByVal v1 As XYZ, ByVal v2 As XYZ) As Double
        Dim a As Double = Math.Atan2(v2.Y, v2.X) - Math.Atan2(v1.Y, v1.X)
        If a < 0 Then a += 2 * Math.PI
        If a >= 2 * Math.PI Then a -= 2 * Math.PI
        Return a
    End Function

    Private Shared Function IsParallel(ByVal v1 As XYZ, ByVal v2 As XYZ) As Boolean
        Dim angle As Double = v1.AngleTo(v2)
        Return angle < Precision OrElse Math.Abs(angle - Math.PI) < Precision
    End Function
End Class
