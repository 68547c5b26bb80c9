Imports Autodesk.Revit.DB

' The members of RevitClass that 015 GarsaFen (its view, hide, ring-beam and finish commands) calls; the first commit
' lacks them.
Partial Public Class RevitClass
    ''' <summary>
    ''' Shows again the elements hidden in the view, inside the caller's transaction (the counterpart of HideElements).
    ''' </summary>
    Public Shared Sub UnhideElements(ByVal doc As Document, ByVal view As View, ByVal elemIds As ICollection(Of ElementId))
        If elemIds Is Nothing OrElse elemIds.Count = 0 Then Return
        view.UnhideElements(elemIds)
    End Sub

    ''' <summary>
    ''' 获取墙的高度 (feet): from its base (base level and offset) to its top (top level and offset, or for an
    ''' unconnected top its unconnected height).
    ''' </summary>
    Public Shared Function GetWallHeight(ByVal doc As Document, ByVal wall As Wall) As Double
        Dim baseLevel As Level = Nothing, topLevel As Level = Nothing
        Dim baseOffset As Double = 0, topOffset As Double = 0
        GetWallHeightParameter(doc, wall, baseLevel, topLevel, baseOffset, topOffset)
        If topLevel Is Nothing OrElse baseLevel Is Nothing Then Return topOffset
        Return topLevel.Elevation + topOffset - (baseLevel.Elevation + baseOffset)
    End Function
End Class
