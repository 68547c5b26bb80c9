' Lets the user pick only duct elements, whatever shape string the filter was built with; every
' reference, such as a face or an edge, is rejected, so only whole elements can be picked.
Imports Autodesk.Revit.UI.Selection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.Attributes
Imports Autodesk.Revit.DB.Mechanical

Public Class DuctSelectionFilter
    Implements ISelectionFilter
    Private _ductShape As String
    Sub New(Optional ductShape As String = "圆形")
        _ductShape = ductShape
    End Sub
    Public Function AllowElement(ByVal elem As Element) As Boolean Implements ISelectionFilter.AllowElement
        If TypeOf elem Is Duct Then  '仅选择风管对象
            Return True
        Else
            Return False
        End If
    End Function

    Public Function AllowReference(ByVal refer As Reference, ByVal point As XYZ) As Boolean Implements ISelectionFilter.AllowReference
        Return False
    End Function
End Class
