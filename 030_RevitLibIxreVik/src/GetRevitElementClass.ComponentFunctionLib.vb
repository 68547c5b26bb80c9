Imports Autodesk.Revit.DB

' What 056 ComponentFunctionLib (and 015) call on GetRevitElementClass, written from the callers.
Partial Public Class GetRevitElementClass
    ''' <summary>
    ''' The elements (not types) whose property 构件类型 is className.
    ''' </summary>
    Public Shared Function GetElementByClassName(doc As Document, className As String) As IList(Of Element)
        Dim list As New List(Of Element)
        For Each elem As Element In New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElements()
            If RevitDBOClass.GetPropertyValue(elem, "构件类型", doc) = className Then list.Add(elem)
        Next
        Return list
    End Function

    ''' <summary>
    ''' The elements of class className that the view shows (the view's elements).
    ''' </summary>
    Public Shared Function GetElementByClassName(doc As Document, className As String, view As View) As List(Of Element)
        Dim list As New List(Of Element)
        For Each elem As Element In New FilteredElementCollector(doc, view.Id).WhereElementIsNotElementType().ToElements()
            If RevitDBOClass.GetPropertyValue(elem, "构件类型", doc) = className Then list.Add(elem)
        Next
        Return list
    End Function

    ''' <summary>
    ''' The ids of the elements of class className that stand on the level.
    ''' </summary>
    Public Shared Function GetElementIdByClassName(doc As Document, className As String, level As Level) As ICollection(Of ElementId)
        Dim ids As New List(Of ElementId)
        If level Is Nothing Then Return ids
        For Each elem As Element In GetElementByClassName(doc, className)
            If elem.LevelId = level.Id Then ids.Add(elem.Id)
        Next
        Return ids
    End Function

    ''' <summary>
    ''' The ids of the elements of class className that reach into the storey of the level: between its elevation and
    ''' the next floor level up (the top storey has no upper bound).
    ''' </summary>
    Public Shared Function GetLevelBoxElementIdByClassName(doc As Document, className As String, level As Level) As List(Of ElementId)
        Dim ids As New List(Of ElementId)
        If level Is Nothing Then Return ids
        Dim bottom As Double = level.Elevation
        Dim nextLevel As Level = RevitFloorClass.GetNextFloorLevel(doc, level)
        Dim top As Double = If(nextLevel Is Nothing OrElse nextLevel.Id = level.Id, Double.MaxValue, nextLevel.Elevation)
        For Each elem As Element In GetElementByClassName(doc, className)
            Dim box As BoundingBoxXYZ = elem.BoundingBox(Nothing)
            If box Is Nothing Then
                If elem.LevelId = level.Id Then ids.Add(elem.Id)
            ElseIf box.Max.Z > bottom + 0.000001 AndAlso box.Min.Z < top - 0.000001 Then
                ids.Add(elem.Id)
            End If
        Next
        Return ids
    End Function
End Class
