Imports Autodesk.Revit.DB

' The member of RevitIntersectClass that 015 GarsaFen calls without a list of elements to search.
Partial Public Class RevitIntersectClass
    ''' <summary>
    ''' 获取包围盒内的所有元素: the model's elements (not types) whose bounding box meets the box. Empty when there is
    ''' no box.
    ''' </summary>
    Public Shared Function GetElementByBox(ByVal doc As Document, ByVal Box As BoundingBoxXYZ) As IList(Of Element)
        If Box Is Nothing Then Return New List(Of Element)
        Dim filter As New BoundingBoxIntersectsFilter(New Outline(Box.Min, Box.Max))
        Return New FilteredElementCollector(doc).WhereElementIsNotElementType().WherePasses(filter).ToElements()
    End Function
End Class
