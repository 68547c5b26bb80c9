Imports Autodesk.Revit.DB

' What 045 NewUserControlProjectGongJinag (and 055, 056) call on GetRevitElementClass, written from the callers.
Partial Public Class GetRevitElementClass
    ''' <summary>
    ''' The elements (not types) of the element type elemType.
    ''' </summary>
    Public Shared Function GetElementByType(doc As Document, elemType As ElementType) As IList(Of Element)
        Dim list As New List(Of Element)
        If elemType Is Nothing Then Return list
        For Each elem As Element In New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()
            If elem.GetTypeId() = elemType.Id Then list.Add(elem)
        Next
        Return list
    End Function

    ''' <summary>
    ''' The ids of the elements and element types whose property 构件类型 is className.
    ''' </summary>
    Public Shared Function GetElementIdByClassName(doc As Document, className As String) As ICollection(Of ElementId)
        Dim ids As New List(Of ElementId)
        For Each elem As Element In New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()
            If RevitDBOClass.GetPropertyValue(elem, "构件类型", doc) = className Then ids.Add(elem.Id)
        Next
        ids.AddRange(GetElementType(doc, className).Select(Function(e) e.Id))
        Return ids
    End Function
End Class
