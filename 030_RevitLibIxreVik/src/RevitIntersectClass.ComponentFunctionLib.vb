Imports Autodesk.Revit.DB

' What 056 ComponentFunctionLib calls on RevitIntersectClass, written from its calls.
Partial Public Class RevitIntersectClass
    ''' <summary>
    ''' 获取包围盒内的元素: of the given elements, the ids of those whose bounding box meets the box.
    ''' </summary>
    Public Shared Function GetElementIdByBox(ByVal doc As Document, ByVal Box As BoundingBoxXYZ, ByVal InElemIds As ICollection(Of ElementId)) As List(Of ElementId)
        If Box Is Nothing OrElse InElemIds Is Nothing OrElse InElemIds.Count = 0 Then Return New List(Of ElementId)
        Dim filter As New BoundingBoxIntersectsFilter(New Outline(Box.Min, Box.Max))
        Return New FilteredElementCollector(doc, InElemIds).WherePasses(filter).ToElementIds().ToList()
    End Function

    ''' <summary>
    ''' 获取与实体相交的构件: the elements (of InElemIds, or of the whole model when it is Nothing) whose body shares
    ''' volume with the solid, into Elems; True when there is any.
    ''' </summary>
    Public Shared Function GetElementByInteserct(ByVal doc As Document, ByVal solid As Solid, ByRef Elems As IList(Of Element), ByVal InElemIds As ICollection(Of ElementId)) As Boolean
        Elems = IntersectingElements(doc, solid, InElemIds, Nothing, Nothing)
        Return Elems.Count > 0
    End Function

    ''' <summary>
    ''' The elements (of InElemIds, or of the whole model when it is Nothing; of the class and category when given)
    ''' whose body shares volume with the solid; empty when there is no solid or InElemIds is empty. Every
    ''' GetElementByInteserct form answers through this.
    ''' </summary>
    Private Shared Function IntersectingElements(ByVal doc As Document, ByVal solid As Solid, ByVal InElemIds As ICollection(Of ElementId), ByVal elemType As Type, ByVal category As BuiltInCategory?) As List(Of Element)
        If solid Is Nothing OrElse (InElemIds IsNot Nothing AndAlso InElemIds.Count = 0) Then Return New List(Of Element)
        Dim collector As FilteredElementCollector = If(InElemIds Is Nothing, New FilteredElementCollector(doc), New FilteredElementCollector(doc, InElemIds))
        If elemType IsNot Nothing Then collector = collector.OfClass(elemType)
        If category.HasValue Then collector = collector.OfCategory(category.Value)
        Return collector.WhereElementIsNotElementType().WherePasses(New ElementIntersectsSolidFilter(solid)).ToElements().ToList()
    End Function
End Class
