Imports Autodesk.Revit.DB

' The members of RevitIntersectClass that 015 GarsaFen calls: GetElementByBox without a list of elements to search,
' GetElementByBoxAndType (its columns),
' and the forms of GetElementByInteserct that it calls.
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

    ''' <summary>
    ''' 获取与实体相交的构件: the elements of the class and category (of InElemIds, or of the whole model when it is
    ''' Nothing) whose body shares volume with the solid, into Elems (empty when none); True when there is any.
    ''' </summary>
    Public Shared Function GetElementByInteserct(ByVal doc As Document, ByVal elemType As Type, ByVal category As BuiltInCategory, ByVal solid As Solid, ByRef Elems As IList(Of Element), Optional ByVal InElemIds As ICollection(Of ElementId) = Nothing) As Boolean
        Elems = IntersectingElements(doc, solid, InElemIds, elemType, category)
        Return Elems.Count > 0
    End Function

    ''' <summary>
    ''' The same for the elements of the class of any category.
    ''' </summary>
    Public Shared Function GetElementByInteserct(ByVal doc As Document, ByVal elemType As Type, ByVal solid As Solid, ByRef Elems As IList(Of Element), ByVal InElemIds As ICollection(Of ElementId)) As Boolean
        Elems = IntersectingElements(doc, solid, InElemIds, elemType, Nothing)
        Return Elems.Count > 0
    End Function

    ''' <summary>
    ''' The same for any element of the model.
    ''' </summary>
    Public Shared Function GetElementByInteserct(ByVal doc As Document, ByVal solid As Solid, ByRef Elems As IList(Of Element)) As Boolean
        Return GetElementByInteserct(doc, solid, Elems, Nothing)
    End Function

    ''' <summary>
    ''' The element's bounding box in the model (Nothing when it has none).
    ''' </summary>
    Public Shared Function GetElementBoundingBoxXYZ(ByVal elem As Element) As BoundingBoxXYZ
        If elem Is Nothing Then Return Nothing
        Return elem.BoundingBox(Nothing)
    End Function

    ''' <summary>
    ''' 按包围盒和类别获取元素Id: the ids of the elements of the category whose bounding box meets the box.
    ''' </summary>
    Public Shared Function GetElementIdByBoxAndCategory(ByVal doc As Document, ByVal category As BuiltInCategory, ByVal box As BoundingBoxXYZ) As IList(Of ElementId)
        Return GetElementByBoxAndCategory(doc, category, box).Select(Function(e) e.Id).ToList()
    End Function
    ''' <summary>
    ''' The same for the elements of the class that the view shows.
    ''' </summary>
    Public Shared Function GetElementByInteserct(ByVal doc As Document, ByVal viewId As ElementId, ByVal elemType As Type, ByVal solid As Solid, ByRef Elems As IList(Of Element)) As Boolean
        Elems = IntersectingElements(doc, solid, New FilteredElementCollector(doc, viewId).ToElementIds(), elemType, Nothing)
        Return Elems.Count > 0
    End Function

    ''' <summary>
    ''' The same for the elements of the class and category that the view shows.
    ''' </summary>
    Public Shared Function GetElementByInteserct(ByVal doc As Document, ByVal viewId As ElementId, ByVal elemType As Type, ByVal category As BuiltInCategory, ByVal solid As Solid, ByRef Elems As IList(Of Element)) As Boolean
        Elems = IntersectingElements(doc, solid, New FilteredElementCollector(doc, viewId).ToElementIds(), elemType, category)
        Return Elems.Count > 0
    End Function

    ''' <summary>
    ''' 获取包围盒内的元素: the ids of the model's elements (not types) whose bounding box meets the box.
    ''' </summary>
    Public Shared Function GetElementIdByBox(ByVal doc As Document, ByVal Box As BoundingBoxXYZ) As List(Of ElementId)
        Return GetElementByBox(doc, Box).Select(Function(e) e.Id).ToList()
    End Function
    ''' <summary>
    ''' The ids of the elements of the level that the view shows (the whole model without a view), of the given ids
    ''' when some are given, whose bounding box meets the box (015's model join, storey by storey).
    ''' </summary>
    Public Shared Function GetElementIdByBoxEx(ByVal doc As Document, ByVal levelId As ElementId, ByVal Box As BoundingBoxXYZ, ByVal InElemIds As ICollection(Of ElementId), ByVal view As View) As List(Of ElementId)
        Dim coll As FilteredElementCollector = If(view Is Nothing, New FilteredElementCollector(doc), New FilteredElementCollector(doc, view.Id))
        Dim filter As New BoundingBoxIntersectsFilter(New Outline(Box.Min, Box.Max))
        Dim ids As New List(Of ElementId)
        For Each elem As Element In coll.WhereElementIsNotElementType().WherePasses(filter).ToElements()
            If InElemIds IsNot Nothing AndAlso Not InElemIds.Contains(elem.Id) Then Continue For
            If levelId IsNot Nothing AndAlso elem.LevelId <> levelId Then Continue For
            ids.Add(elem.Id)
        Next
        Return ids
    End Function

    ''' <summary>
    ''' 按包围盒和类型获取元素: the elements of the class (not types) whose bounding box meets the box.
    ''' </summary>
    Public Shared Function GetElementByBoxAndType(ByVal doc As Document, ByVal elemType As Type, ByVal box As BoundingBoxXYZ) As List(Of Element)
        If box Is Nothing Then Return New List(Of Element)
        Dim filter As New BoundingBoxIntersectsFilter(New Outline(box.Min, box.Max))
        Return New FilteredElementCollector(doc).OfClass(elemType).WhereElementIsNotElementType().WherePasses(filter).ToElements().ToList()
    End Function
End Class
