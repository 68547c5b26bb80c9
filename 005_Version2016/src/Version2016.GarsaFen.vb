Imports Autodesk.Revit.DB

' The member of the 2016+ version layer that 030's RevitVersionClass.NewFloor hands on to (for 015 GarsaFen's finishes),
' written from its callers: the releases before 2022 make a slab with Document.Create.NewFloor.
Partial Public Class Version2016
    Public Function NewFloor(ByVal doc As Document, ByVal profile As CurveArray, ByVal floorType As FloorType, ByVal level As Level, ByVal [structural] As Boolean) As Floor
        Return doc.Create.NewFloor(profile, floorType, level, [structural])
    End Function
End Class
