Imports Autodesk.Revit.DB

' Intersect's fields that the solid union, intersection and difference (Intersect.IntersectAndUnionSolid/.DifferenceSolidAndCustomBox) read, moved whole from
' Intersect.vb (left out with the rest of the group).
Partial Public Class Intersect

    '查找碰撞点时选中的元素
    Public Shared s_curCalcElem As Element = Nothing

    '查找碰撞点时循环次数
    Private Shared LoopNum As Integer = 10

End Class
