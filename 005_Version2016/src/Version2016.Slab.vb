Imports Autodesk.Revit.DB

' The slab members of the 2016+ version layer that 030's RevitVersionClass hands on to, written from their callers:
' NewFoundationSlab (015's 自动底板装饰 through 056, 015's floor splits and cuts, 066's DrawRFBoard) and NewSlab (a slab
' along a slope arrow: 015's finishes, 066's ramps). The releases before 2022 make both with Document.Create; NewSlab
' there takes no type, so the slab made is given the caller's type.
Partial Public Class Version2016
    Public Function NewFoundationSlab(ByVal doc As Document, ByVal profile As CurveArray, ByVal floorType As FloorType, ByVal level As Level, ByVal [structural] As Boolean, ByVal normal As XYZ) As Floor
        Return doc.Create.NewFoundationSlab(profile, floorType, level, [structural], normal)
    End Function

    Public Function NewSlab(ByVal doc As Document, ByVal profile As CurveArray, ByVal level As Level, ByVal floorType As FloorType, ByVal slopedArrow As Line, ByVal slope As Double, ByVal isStructural As Boolean) As Floor
        Dim slab As Floor = doc.Create.NewSlab(profile, level, slopedArrow, slope, isStructural)
        If slab IsNot Nothing AndAlso floorType IsNot Nothing Then slab.ChangeTypeId(floorType.Id)
        Return slab
    End Function
End Class
