Imports Autodesk.Revit.DB

' What 056 ComponentFunctionLib (ElementsFilterBLL) calls on VesionHelper, written from that call.
Partial Public Class VesionHelper
    ''' <summary>The rule filter of a view filter (the element filter it holds); Nothing when it has none.</summary>
    Public Shared Function GetElementFilterEx(ByVal parameterFilter As ParameterFilterElement) As ElementFilter
        If parameterFilter Is Nothing Then Return Nothing
        Return parameterFilter.GetElementFilter()
    End Function
End Class
