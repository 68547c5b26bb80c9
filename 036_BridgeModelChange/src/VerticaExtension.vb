' Helpers for Revit curves that find the horizontal direction perpendicular to the tangent at a
' normalized parameter, and offset a curve point along it.
Imports Autodesk.Revit.DB

Module VerticaExtension

    Public Function GetXyzOffsetOnCurve(curve As Curve, parameter As Double, offsetValue As String) As XYZ
        '获取该点的法向量
        Dim originalDirection = curve.ComputeDerivatives(parameter, True).BasisX.Normalize()
        Dim point As XYZ = curve.Evaluate(parameter, True)
        Dim zVector As XYZ = New XYZ(0, 0, 1)
        ' The tangent crossed with +Z points to the right of the direction of travel: a tangent of
        ' (1,0,0) gives (0,-1,0).
        Dim direction = originalDirection.CrossProduct(zVector).Normalize()

        ' The offset text is parsed with CDbl and divided by 304.8, converting millimetres to
        ' Revit's internal feet; a positive offset moves the point to the right of travel.
        Dim resultPoint = point + direction * (CDbl(offsetValue) / 304.8)
        Return resultPoint

    End Function

    ''' <summary>
    ''' 获取该点的法向量
    ''' </summary>
    ''' <param name="curve"></param>
    ''' <param name="parameter"></param>
    ''' <returns></returns>
    Public Function GetDirectionOnCurve(curve As Curve, parameter As Double) As XYZ
        Dim originalDirection = curve.ComputeDerivatives(parameter, True).BasisX.Normalize()
        Dim zVector As XYZ = New XYZ(0, 0, 1)
        Dim direction = originalDirection.CrossProduct(zVector).Normalize()
        Return direction
    End Function


End Module
