Imports Autodesk.Revit.DB

' The members of GeometryCalculation that 069 CADIntoLibIxreVik (RevitCPUClass) calls, written from its callers.
Partial Public Class GeometryCalculation
    ''' <summary>How the two curves meet; results holds the meeting points (Nothing when they don't meet).</summary>
    Public Shared Function GetCurveIntersection(ByVal curve1 As Curve, ByVal curve2 As Curve, ByRef results As IntersectionResultArray) As SetComparisonResult
        results = Nothing
        Return curve1.Intersect(curve2, results)
    End Function

    ''' <summary>
    ''' The body the two elements share: the intersection of their largest solids. Nothing when either has no solid or
    ''' they don't overlap.
    ''' </summary>
    Public Shared Function GetIntersectSolid(ByVal elem1 As Element, ByVal elem2 As Element) As Solid
        Dim opt As New Options()
        Dim solid1 As Solid = Nothing
        Dim solid2 As Solid = Nothing
        GeometryGraphy.GetMaxVolumeSolid(elem1.Geometry(opt), solid1)
        GeometryGraphy.GetMaxVolumeSolid(elem2.Geometry(opt), solid2)
        If solid1 Is Nothing OrElse solid2 Is Nothing Then Return Nothing
        Try
            Dim common As Solid = BooleanOperationsUtils.ExecuteBooleanOperation(solid1, solid2, BooleanOperationsType.Intersect)
            If common Is Nothing OrElse common.Volume <= 0 Then Return Nothing
            Return common
        Catch ex As Autodesk.Revit.Exceptions.InvalidOperationException
            Return Nothing
        End Try
    End Function
End Class
