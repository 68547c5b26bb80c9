' Selection filter that lets the user pick only structural framing elements, matched by category
' id; every reference is accepted.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI.Selection

Public Class BeamSelectFilter
    Implements ISelectionFilter

    Function AllowElement(elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        '如果是其他的图元,直接返回 --不是结构梁图元
        If elem.Category Is Nothing Then
            Return False
        End If
        If elem.Category.Id.IntegerValue = BuiltInCategory.OST_StructuralFraming Then  '选择结构梁
            Return True
        End If

        Return False
    End Function
    Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return True
    End Function
End Class
