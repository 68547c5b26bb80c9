' RebarFunc.RebarGeometry: the bounding-box helpers that CxToolClass calls, written from those calls. The class's
' other members, which 019's beam files and 027/031/055 call, are not in the tree. Partial, so they can stand beside
' it in files of their own.
Imports Autodesk.Revit.DB

Partial Public Class RebarGeometry
    ''' <summary>The element's box in the model (feet), as a new BoundingBoxXYZ; Nothing when it has none.</summary>
    Public Shared Function CreateBoundingBoxXYZByElement(ByVal elem As Element) As BoundingBoxXYZ
        Dim box As BoundingBoxXYZ = elem.BoundingBox(Nothing)
        If box Is Nothing Then Return Nothing
        Dim result As New BoundingBoxXYZ
        result.Min = box.Min
        result.Max = box.Max
        Return result
    End Function

    ''' <summary>The box widened by dist (mm) on every side, as a new BoundingBoxXYZ.</summary>
    Public Shared Function ExpandBoundingBoxXYZ(ByVal box As BoundingBoxXYZ, ByVal dist As Double) As BoundingBoxXYZ
        Dim d As Double = dist / 304.8
        Dim result As New BoundingBoxXYZ
        result.Min = New XYZ(box.Min.X - d, box.Min.Y - d, box.Min.Z - d)
        result.Max = New XYZ(box.Max.X + d, box.Max.Y + d, box.Max.Z + d)
        Return result
    End Function
End Class
