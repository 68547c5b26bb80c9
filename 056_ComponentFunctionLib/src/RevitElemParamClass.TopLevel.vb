Imports Autodesk.Revit.DB

' GetTopLevel, which RevitElemParamClass's GetTopHeight and element heights (and PDataBase) call beside its own
' GetBotLevel and the file lacks: the same rule as 024's UpDownHeightClass.GetTopLevel, which stands.
Partial Public Class RevitElemParamClass
    ''' <summary>The element's top elevation in millimetres (FuncIxreVik.UpDownHeightClass.GetTopLevel).</summary>
    Public Shared Function GetTopLevel(doc As Document, elem As Element) As Double
        Return FuncIxreVik.UpDownHeightClass.GetTopLevel(doc, elem)
    End Function
End Class
