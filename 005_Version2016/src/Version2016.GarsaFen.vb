Imports Autodesk.Revit.DB

' The members of the 2016+ version layer that 030's RevitVersionClass hands on to for 015 GarsaFen, written from their
' callers: NewFloor (its finishes; the releases before 2022 make a slab with Document.Create.NewFloor) and
' TaggedLoaclElementid (按标注选择构件; before 2022 a tag names the one element it tags by TaggedLocalElementId).
Partial Public Class Version2016
    Public Function NewFloor(ByVal doc As Document, ByVal profile As CurveArray, ByVal floorType As FloorType, ByVal level As Level, ByVal [structural] As Boolean) As Floor
        Return doc.Create.NewFloor(profile, floorType, level, [structural])
    End Function

    Public Function TaggedLoaclElementid(ByVal tag As IndependentTag) As ElementId
        Return tag.TaggedLocalElementId
    End Function
End Class
