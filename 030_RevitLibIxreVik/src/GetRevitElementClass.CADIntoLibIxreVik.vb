Imports Autodesk.Revit.DB

' What 069 CADIntoLibIxreVik (RevitCPUClass) calls on GetRevitElementClass, written from the callers: the elements of a
' class on a level, the ids of a class that a view shows, and the instances of a type.
Partial Public Class GetRevitElementClass
    ''' <summary>The elements of class className (property 构件类型) that stand on the level.</summary>
    Public Shared Function GetElementByClassName(doc As Document, className As String, level As Level) As IList(Of Element)
        Dim list As New List(Of Element)
        If level Is Nothing Then Return list
        For Each elem As Element In GetElementByClassName(doc, className)
            If elem.LevelId = level.Id Then list.Add(elem)
        Next
        Return list
    End Function

    ''' <summary>The ids of the elements of class className that the view shows.</summary>
    Public Shared Function GetElementIdByClassName(doc As Document, className As String, view As View) As ICollection(Of ElementId)
        Return GetElementByClassName(doc, className, view).Select(Function(e) e.Id).ToList()
    End Function

    ''' <summary>The elements whose type is typeId.</summary>
    Public Shared Function GetElementByTypeId(doc As Document, typeId As ElementId) As IList(Of Element)
        Dim list As New List(Of Element)
        For Each elem As Element In New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()
            If elem.GetTypeId() = typeId Then list.Add(elem)
        Next
        Return list
    End Function
End Class
