Imports Autodesk.Revit.DB

' The member of the 2016+ version layer that 030's RevitVersionClass.IndependentTagCreate hands a tag of a reference on
' to (for 069 CADIntoLibIxreVik's 名称标记 through 056's TagCreateClass), written from its callers: these releases tag
' the referenced element with NewTag.
Partial Public Class Version2016
    ''' <summary>Tags the element the reference points at, in the view of that id, at the point.</summary>
    Public Shared Function IndependentTagCreate(document As Document, ownerDBViewId As ElementId, referenceToTag As Reference, addLeader As Boolean, tagMode As TagMode, tagOrientation As TagOrientation, pnt As XYZ) As IndependentTag
        Return document.Create.NewTag(CType(document.GetElement(ownerDBViewId), View), document.GetElement(referenceToTag), addLeader, tagMode, tagOrientation, pnt)
    End Function
End Class
