Imports Autodesk.Revit.DB
Imports System.Collections.Generic

''' <summary>
''' 点坐标比较器，以直线为参照
''' </summary>
Public Class ComparePointByLine
    Implements IComparer(Of XYZ)
    ''' <summary>
    ''' This must be set to a Line or Arc before sorting. For any other curve, Compare returns 0.
    ''' </summary>
    Public Curve As Autodesk.Revit.DB.Curve

    Public Function Compare(x As XYZ, y As XYZ) As Integer Implements IComparer(Of XYZ).Compare
        If TypeOf Curve Is Line Then
            Dim basePt As XYZ = Curve.GetEndPoint(0)
            Dim lineVec As XYZ = Curve.GetEndPoint(1) - basePt
            ' Uses the straight distance from the start point, not a projection onto the line. A
            ' point behind the start point gets a negative distance and so sorts before it.
            Dim xLen As Double = basePt.DistanceTo(x)
            Dim xVec As XYZ = x - basePt
            If lineVec.DotProduct(xVec) < 0 Then
                xLen = xLen * (-1)
            End If
            Dim yLen As Double = basePt.DistanceTo(y)
            Dim yVec As XYZ = y - basePt
            If lineVec.DotProduct(yVec) < 0 Then
                yLen = yLen * (-1)
            End If

            Return xLen.CompareTo(yLen)

        ElseIf TypeOf Curve Is Arc Then
            Dim arc As Arc
            arc = Curve
            Dim originVec As XYZ = arc.GetEndPoint(0) - arc.Center
            Dim xVec As XYZ = x - arc.Center
            Dim yVec As XYZ = y - arc.Center
            ' The angle is measured from the arc's start direction. When the cross product does
            ' not point along the arc normal (within 0.001 rad), the angle is replaced by 2π minus
            ' the angle.
            Dim xRadian As Double = originVec.AngleTo(xVec)
            If originVec.CrossProduct(xVec).AngleTo(arc.Normal) > 0.001 Then
                xRadian = 2 * Math.PI - xRadian
            End If
            Dim yRadian As Double = originVec.AngleTo(yVec)
            If originVec.CrossProduct(yVec).AngleTo(arc.Normal) > 0.001 Then
                yRadian = 2 * Math.PI - yRadian
            End If
            Return xRadian.CompareTo(yRadian)
        End If
    End Function
End Class
