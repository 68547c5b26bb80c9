' Holds descriptive text fields and an element id for one Revit element, each starting empty. It
' also provides a Revit selection filter that lets the user pick any element except rebar. The two
' classes share no state.
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure

Namespace NewUserControlProjectGongJinag
Public Class ElemInfo
    Public Name As String
    Public ClassName As String
    Public FamilyName As String
    Public Description As String
    Public WallMaterial As String
    Public ElemId As ElementId
    Public DocName As String
    Public Sub New()
        Name = ""
        ClassName = ""
        FamilyName = ""
        Description = ""
        WallMaterial = ""
        ' -1 is Revit's invalid element id, so a record that has not been filled in points to no
        ' element.
        ElemId = New ElementId(-1)
        DocName = ""
    End Sub

End Class


Public Class TJSelectFilter
    Implements Autodesk.Revit.UI.Selection.ISelectionFilter
    Public Sub New()

    End Sub
    Public Function AllowElement(elem As Element) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowElement
        ' Only rebar is refused, so interactive picking can never select a bar, while every other
        ' element passes.
        If TypeOf elem Is Rebar Then Return False

        Return True
    End Function

    Public Function AllowReference(reference As Reference, position As XYZ) As Boolean Implements Autodesk.Revit.UI.Selection.ISelectionFilter.AllowReference
        Return True
    End Function
End Class
End Namespace
