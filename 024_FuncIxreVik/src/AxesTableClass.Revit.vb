Partial Public Class AxesTableClass
    ''' <summary>
    ''' The grid (or other curve element) as a drawing object in millimetres: its line or arc through
    ''' CADConvertClass.GetGraphyByElem; Nothing for an element without a curve.
    ''' </summary>
    Private Shared Function GetGraphyByElemId(ByVal doc As Autodesk.Revit.DB.Document, ByVal id As Autodesk.Revit.DB.ElementId) As CadLib.GraphicsBlock
        Dim elem As Autodesk.Revit.DB.Element = doc.GetElement(id)
        Dim curve As Autodesk.Revit.DB.Curve = Nothing
        If TypeOf elem Is Autodesk.Revit.DB.Grid Then
            curve = CType(elem, Autodesk.Revit.DB.Grid).Curve
        ElseIf elem IsNot Nothing AndAlso TypeOf elem.Location Is Autodesk.Revit.DB.LocationCurve Then
            curve = CType(elem.Location, Autodesk.Revit.DB.LocationCurve).Curve
        End If
        If curve Is Nothing Then Return Nothing
        Return CADConvertClass.GetGraphyByElem(curve)
    End Function
End Class
