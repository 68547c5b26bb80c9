Imports Autodesk.Revit.DB

''' <summary>
''' 点线关系: where a point lies against a line, as PipeElemCommonClass.GeometryParallelLine asks
''' it (the sorting of one curve's ends against another curve is PipeElemCommonClass.LineNearbyPt).
''' Written from its callers; the first commit lacks the class.
''' </summary>
Public NotInheritable Class PointLineClass
    ''' <summary>
    ''' Sorts the curve's two ends by their distance to pt: zjPt gets the nearer end, zyPt the
    ''' farther; on a tie end 1 is the nearer.
    ''' </summary>
    Public Shared Sub LineNearbyPt(ByVal cur As Curve, ByVal pt As XYZ, ByRef zjPt As XYZ, ByRef zyPt As XYZ)
        If cur.GetEndPoint(1).DistanceTo(pt) > cur.GetEndPoint(0).DistanceTo(pt) Then
            zjPt = cur.GetEndPoint(0)
            zyPt = cur.GetEndPoint(1)
        Else
            zjPt = cur.GetEndPoint(1)
            zyPt = cur.GetEndPoint(0)
        End If
    End Sub

    ''' <summary>
    ''' Whether pt lies on the curve's line: on the segment, or with isExtend on the line through
    ''' its ends (within 1e-6 ft).
    ''' </summary>
    Public Shared Function IsXYZInLine(ByVal cur As Curve, ByVal pt As XYZ, ByVal isExtend As Boolean) As Boolean
        If pt Is Nothing Then Return False
        Dim dLine As Line = Line.CreateBound(cur.GetEndPoint(0), cur.GetEndPoint(1))
        If isExtend Then dLine.MakeUnbound()
        Return dLine.Distance(pt) < 0.000001
    End Function
End Class
