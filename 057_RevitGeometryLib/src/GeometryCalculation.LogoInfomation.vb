Imports Autodesk.Revit.DB

' The member of GeometryCalculation that 068 LogoInfomation calls, written from its calls.
Partial Public Class GeometryCalculation
    ''' <summary>
    ''' Whether two lines run parallel (same or opposite direction); other curves are not.
    ''' </summary>
    Public Shared Function IsParallelLine(ByVal curve1 As Curve, ByVal curve2 As Curve) As Boolean
        If Not TypeOf curve1 Is Line OrElse Not TypeOf curve2 Is Line Then Return False
        Return IsParallel(curve1.GetEndPoint(1) - curve1.GetEndPoint(0), curve2.GetEndPoint(1) - curve2.GetEndPoint(0))
    End Function
End Class
