Imports Autodesk.Revit.DB

' The member of RevitClass that 036 BridgeModelChange calls (025, 055, 068 and 069 call the same).
Partial Public Class RevitClass
    ''' <summary>Whether the two points lie closer together than Precision (feet).</summary>
    Public Shared Function IsSameXYZ(ByVal pt1 As XYZ, ByVal pt2 As XYZ) As Boolean
        Return pt1.DistanceTo(pt2) < Precision
    End Function
End Class
