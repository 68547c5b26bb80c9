Imports Autodesk.Revit.DB

' The form of GetRevitElementClass.GetElementByClassName that 015 GarsaFen calls, written from its calls.
Partial Public Class GetRevitElementClass
    ''' <summary>
    ''' Of the given elements, those whose property 构件类型 is className.
    ''' </summary>
    Public Shared Function GetElementByClassName(doc As Document, className As String, elemIds As ICollection(Of ElementId)) As IList(Of Element)
        Dim list As New List(Of Element)
        If elemIds Is Nothing OrElse elemIds.Count = 0 Then Return list
        For Each elem As Element In New FilteredElementCollector(doc, elemIds).WhereElementIsNotElementType().ToElements()
            If RevitDBOClass.GetPropertyValue(elem, "构件类型", doc) = className Then list.Add(elem)
        Next
        Return list
    End Function
    ''' <summary>
    ''' The ids of the elements (not types) of the element type elemType (015's AutoFloorEx: what deleting the type takes).
    ''' </summary>
    Public Shared Function GetElementIdByType(doc As Document, elemType As Element) As ICollection(Of ElementId)
        Return GetElementByType(doc, TryCast(elemType, ElementType)).Select(Function(e) e.Id).ToList()
    End Function
End Class

''' <summary>
''' GetRevitElementClass.GetElementIdByClassName called on the document, as 015 GarsaFen's storey 3D view does.
''' </summary>
Public Module GetRevitElementClassExtension
    <System.Runtime.CompilerServices.Extension()>
    Public Function GetElementIdByClassName(doc As Document, className As String, view As View) As ICollection(Of ElementId)
        Return GetRevitElementClass.GetElementIdByClassName(doc, className, view)
    End Function
End Module
