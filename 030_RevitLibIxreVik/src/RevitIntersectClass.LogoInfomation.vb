Imports Autodesk.Revit.DB

' The members of RevitIntersectClass that 068 LogoInfomation calls, written from its calls.
Partial Public Class RevitIntersectClass
    ''' <summary>
    ''' 按包围盒和类别获取元素: the elements of the category whose bounding box meets the box.
    ''' </summary>
    Public Shared Function GetElementByBoxAndCategory(ByVal doc As Document, ByVal category As BuiltInCategory, ByVal box As BoundingBoxXYZ) As List(Of Element)
        If box Is Nothing Then Return New List(Of Element)
        Dim filter As New BoundingBoxIntersectsFilter(New Outline(box.Min, box.Max))
        Return New FilteredElementCollector(doc).OfCategory(category).WhereElementIsNotElementType().WherePasses(filter).ToElements().ToList()
    End Function

    ''' <summary>
    ''' 获取与构件相交的图元: the elements of the view (other than the element) whose bounding box meets the
    ''' element's, added to the list.
    ''' </summary>
    Public Shared Sub GetElementByInteserct(ByVal doc As Document, ByVal viewId As ElementId, ByVal elem As Element, ByRef listElems As List(Of Element))
        If elem Is Nothing Then Return
        Dim box As BoundingBoxXYZ = elem.BoundingBox(Nothing)
        If box Is Nothing Then Return
        Dim filter As New BoundingBoxIntersectsFilter(New Outline(box.Min, box.Max))
        For Each e As Element In New FilteredElementCollector(doc, viewId).WhereElementIsNotElementType().WherePasses(filter).ToElements()
            If e.Id <> elem.Id AndAlso Not IsListContainElem(listElems, e) Then listElems.Add(e)
        Next
    End Sub
End Class
