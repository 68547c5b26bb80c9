' Plain holder for two Revit elements, an element id list and a string.
Imports Autodesk.Revit.DB

Public Class DJRebar
    Public ele As Element = Nothing
    Public leftEle As Element = Nothing
    Public listEleId As List(Of ElementId) = New List(Of ElementId)
    Public gjxx As String = ""

End Class
