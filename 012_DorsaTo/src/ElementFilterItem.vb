' Data holder for one element, its level and descriptive strings. The constructor sets only
' Element.
Imports Autodesk.Revit.DB

Public Class ElementFilterItem

    Public Property Element As Element
    Public Property Level As Level
    Public Property Specialty As String
    Public Property ClassType As String
    Public Property LoopId As String

    Public Sub New(elem As Element)
        Me.Element = elem

    End Sub

End Class
