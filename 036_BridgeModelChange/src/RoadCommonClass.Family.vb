Imports Autodesk.Revit.DB

' The member of RoadCommonClass that RoadChangeFrm and SuperStructureChangeFrm call and the first commit lacks,
' written from those callers.
Partial Public Class RoadCommonClass
    ''' <summary>
    ''' The curve elements (model lines) of the family's definition, read from a family document of it
    ''' (Document.EditFamily: not while a transaction is open in the project).
    ''' </summary>
    Public Shared Function GetFamilyCurveDatas(family As Family) As List(Of CurveElement)
        Dim familyDoc As Document = family.Document.EditFamily(family)
        Return New FilteredElementCollector(familyDoc).OfClass(GetType(CurveElement)).Cast(Of CurveElement).ToList()
    End Function
End Class
