' Options that EditViewConfig applies to a new view: a Scale of zero or less keeps the view's own
' scale, and RangeMode "当前视图" keeps its range.
Imports Autodesk.Revit.DB
Public Class DetailViewSetting
    Public Scale As Integer
    Public DetailLevel As ViewDetailLevel
    Public DisplayStyle As DisplayStyle
    Public RangeMode As String

    Public Sub New(scale As Integer, level As ViewDetailLevel, displayStyle As DisplayStyle, rangeMode As String)
        Me.Scale = scale
        Me.DetailLevel = level
        Me.DisplayStyle = displayStyle
        Me.RangeMode = rangeMode
    End Sub
End Class
