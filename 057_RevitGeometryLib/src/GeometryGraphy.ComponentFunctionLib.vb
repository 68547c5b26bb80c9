Imports Autodesk.Revit.DB

' What 056 ComponentFunctionLib calls on GeometryGraphy, written from its calls.
Partial Public Class GeometryGraphy
    ''' <summary>The bound line between the two points.</summary>
    Public Shared Function CreateLine(ByVal pt1 As XYZ, ByVal pt2 As XYZ) As Line
        Return Line.CreateBound(pt1, pt2)
    End Function

    ''' <summary>The arc from pt1 to pt2 through ptOnArc (a point of the arc between them, as GetCenterPtForCurve gives).</summary>
    Public Shared Function CreateArcWithVertex(ByVal pt1 As XYZ, ByVal pt2 As XYZ, ByVal ptOnArc As XYZ) As Arc
        Return Arc.Create(pt1, pt2, ptOnArc)
    End Function

    ''' <summary>The element's location point (instances, groups, notes); Nothing for an element placed along a line.</summary>
    Public Shared Function GetLocationPoint(ByVal elem As Element) As XYZ
        Dim lp As LocationPoint = TryCast(elem.Location, LocationPoint)
        If lp Is Nothing Then Return Nothing
        Return lp.Point
    End Function
End Class
