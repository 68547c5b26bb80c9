' RebarFunc.GraphicOperation: the library's plane-geometry helpers. Absent from the tree; this file holds only what 027's
' NodeCalcClass calls (the node's modelling points in the other order). Partial, so the other helpers that callers in
' 019 and 009 name can stand beside it in files of their own.
Imports Autodesk.Revit.DB

Partial Public Class GraphicOperation
    ''' <summary>The points in the reverse order, as a new array (as 027's stair calculation reverses its own); Nothing
    ''' for no points.</summary>
    Public Shared Function ReverseArr(arr As XYZ()) As XYZ()
        If arr Is Nothing OrElse arr.Length = 0 Then Return Nothing
        Dim result As XYZ() = CType(arr.Clone(), XYZ())
        Array.Reverse(result)
        Return result
    End Function
End Class
