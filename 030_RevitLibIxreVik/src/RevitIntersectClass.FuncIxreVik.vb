Imports Autodesk.Revit.DB

' The member of RevitIntersectClass that 024 FuncIxreVik calls (040's MEPCurveSupportBLL holds the same).
Partial Public Class RevitIntersectClass
    ''' <summary>
    ''' 获取包围盒内的所有元素: of the given elements, those whose bounding box meets the box. Empty when none are
    ''' given.
    ''' </summary>
    Public Shared Function GetElementByBox(ByVal doc As Document, ByVal Box As BoundingBoxXYZ, ByVal InElemIds As List(Of ElementId)) As IList(Of Element)
        If InElemIds Is Nothing OrElse InElemIds.Count = 0 Then Return New List(Of Element)
        Dim filter As New BoundingBoxIntersectsFilter(New Outline(Box.Min, Box.Max))
        Return New FilteredElementCollector(doc, InElemIds).WherePasses(filter).ToElements()
    End Function
End Class
