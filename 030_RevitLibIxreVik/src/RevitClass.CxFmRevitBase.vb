Imports Autodesk.Revit.DB

' The member of RevitClass that 066 CxFmRevitBase calls.
Partial Public Class RevitClass
    ''' <summary>
    ''' A mirrored copy of the element, mirrored in the vertical plane through origin that faces X (left and right
    ''' change places about origin's X); the element itself stays. Gives the copy. Needs an open transaction.
    ''' </summary>
    Public Shared Function MirrorElement(ByVal doc As Document, ByVal elem As Element, ByVal origin As XYZ) As Element
        Dim before As New HashSet(Of ElementId)(New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElementIds())
        ElementTransformUtils.MirrorElement(doc, elem.Id, RevitVersionClass.CreateByNormalAndOrigin(XYZ.BasisX, origin))
        For Each id As ElementId In New FilteredElementCollector(doc).WhereElementIsNotElementType().ToElementIds()
            If Not before.Contains(id) Then Return doc.GetElement(id)
        Next
        Return Nothing
    End Function
End Class
