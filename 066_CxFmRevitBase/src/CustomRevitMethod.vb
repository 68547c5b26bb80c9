Imports Autodesk.Revit.DB

''' <summary>
''' Changes to placed elements that the modelling module makes after creating them.
''' </summary>
Public Class CustomRevitMethod
    ''' <summary>
    ''' Turns the element by angle (radians, counterclockwise) about the vertical line through its location: its
    ''' point, or the middle of its curve. Needs an open transaction.
    ''' </summary>
    Public Shared Sub RotateElement(ByVal doc As Document, ByVal elem As Element, ByVal angle As Double)
        If elem Is Nothing OrElse angle = 0 Then Return
        Dim pt As XYZ = XYZ.Zero
        If TypeOf elem.Location Is LocationPoint Then
            pt = CType(elem.Location, LocationPoint).Point
        ElseIf TypeOf elem.Location Is LocationCurve Then
            pt = CType(elem.Location, LocationCurve).Curve.Evaluate(0.5, True)
        End If
        Dim axis As Line = Line.CreateBound(New XYZ(pt.X, pt.Y, 0), New XYZ(pt.X, pt.Y, 10))
        ElementTransformUtils.RotateElement(doc, elem.Id, axis, angle)
    End Sub
End Class
