' The curve helpers that 069's conversions call (LaneChange, PublicMethod) and the tree lacks, written from those
' calls: a curve's start and end point.
Imports System.Runtime.CompilerServices
Imports Autodesk.Revit.DB

Public Module CurveExtension
    ''' <summary>The point where the curve starts (GetEndPoint(0)).</summary>
    <Extension()>
    Public Function StartPoint(ByVal curve As Curve) As XYZ
        Return curve.GetEndPoint(0)
    End Function

    ''' <summary>The point where the curve ends (GetEndPoint(1)).</summary>
    <Extension()>
    Public Function EndPoint(ByVal curve As Curve) As XYZ
        Return curve.GetEndPoint(1)
    End Function
End Module
