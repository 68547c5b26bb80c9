' RebarFunc.RebarGeometry.CreateBoxByPoint: the small box around a point that 031 VerticalJointForm asks for (a bar
' end and any other bar touching it), written from that call: halfWidth on X and Y and halfHeight on Z, in feet.
Imports Autodesk.Revit.DB

Partial Public Class RebarGeometry
    ''' <summary>A new BoundingBoxXYZ from pt - (halfWidth, halfWidth, halfHeight) to pt + (halfWidth, halfWidth, halfHeight).</summary>
    Public Shared Function CreateBoxByPoint(ByVal pt As XYZ, ByVal halfWidth As Double, ByVal halfHeight As Double) As BoundingBoxXYZ
        Dim result As New BoundingBoxXYZ
        result.Min = New XYZ(pt.X - halfWidth, pt.Y - halfWidth, pt.Z - halfHeight)
        result.Max = New XYZ(pt.X + halfWidth, pt.Y + halfWidth, pt.Z + halfHeight)
        Return result
    End Function
End Class
