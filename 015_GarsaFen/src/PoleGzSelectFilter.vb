' This selection filter restricts interactive picking to structural columns whose "构件类型" parameter
' reads "构造柱". It looks up the category through the shared PubModule.doc, so that document must be
' set before picking starts.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection
Imports FuncIxreVik
Imports RevitLibIxreVik

Public Class PoleGzSelectFilter
    Implements ISelectionFilter
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If elem.Category.Id = Category.GetCategory(PubModule.doc, BuiltInCategory.OST_StructuralColumns).Id Then
            If RevitDBOClass.GetProperValue(elem, PubModule.doc, "构件类型") = "构造柱" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Public Function AllowReference(ByVal reference As Reference, ByVal position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        ' Picking by reference is never allowed, so only whole elements can be chosen.
        Return False
    End Function
End Class
