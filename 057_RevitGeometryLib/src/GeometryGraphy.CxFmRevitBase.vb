Imports Autodesk.Revit.DB

' The members of GeometryGraphy that 066 CxFmRevitBase calls (written from its callers).
Partial Public Class GeometryGraphy
    ''' <summary>
    ''' The point halfway along the curve (for an arc, on the arc).
    ''' </summary>
    Public Shared Function GetCenterPtForCurve(ByVal curve As Curve) As XYZ
        Return curve.Evaluate(0.5, True)
    End Function

    ''' <summary>
    ''' The element's location line (walls, beams, grids of the location kind); Nothing for an element placed at a
    ''' point or without a location.
    ''' </summary>
    Public Shared Function GetLocationCurve(ByVal elem As Element) As Curve
        Dim lc As LocationCurve = TryCast(elem.Location, LocationCurve)
        If lc Is Nothing Then Return Nothing
        Return lc.Curve
    End Function

    ''' <summary>
    ''' A beam's section, in feet, from its type's "b" (width) and "h" (height), the sizes of the program's
    ''' structural families; 0 for a size the type does not have.
    ''' </summary>
    Public Shared Sub GetBeamDimensionSize(ByVal doc As Document, ByVal beam As Element, ByRef width As Double, ByRef height As Double)
        width = 0
        height = 0
        Dim symbol As Element = doc.GetElement(beam.GetTypeId())
        If symbol Is Nothing Then Return
        Dim b As Parameter = symbol.LookupParameter("b")
        Dim h As Parameter = symbol.LookupParameter("h")
        If b IsNot Nothing Then width = b.AsDouble()
        If h IsNot Nothing Then height = h.AsDouble()
    End Sub
End Class
