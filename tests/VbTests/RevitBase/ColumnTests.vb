Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports VbTests.RevitModels
Imports RevitLibIxreVik

''' <summary>
''' 030 ElementClass.NewColumn: a column between two levels, with offsets, turned about its point.
''' </summary>
<TestFixture>
Public Class ColumnTests
    <Test>
    Public Sub NewColumnStandsBetweenItsLevelsTurnedAboutItsPoint()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/><Level id="3" name="F2" elevation="3600"/>
                <Family id="4" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="5" name="500x300"><Param name="b" type="Length" value="500"/><Param name="h" type="Length" value="300"/></Symbol>
                </Family>
            </Model>)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Dim id As ElementId = Nothing
        Change(doc, Sub() id = ElementClass.NewColumn(data, doc.GetElement(New ElementId(5)), New XYZ(1000 * Mm, 0, 0), Math.PI / 2,
                                                       doc.GetElement(New ElementId(2)), doc.GetElement(New ElementId(3)), 100 * Mm, -200 * Mm))
        Dim box As BoundingBoxXYZ = doc.GetElement(id).BoundingBox(Nothing)
        ' turned a quarter: the 500 side now runs along Y
        Assert.That((box.Max.X - box.Min.X) / Mm, [Is].EqualTo(300).Within(0.001))
        Assert.That((box.Max.Y - box.Min.Y) / Mm, [Is].EqualTo(500).Within(0.001))
        Assert.That((box.Min.X + box.Max.X) / 2 / Mm, [Is].EqualTo(1000).Within(0.001))
        Assert.That(box.Min.Z / Mm, [Is].EqualTo(100).Within(0.001))
        Assert.That(box.Max.Z / Mm, [Is].EqualTo(3400).Within(0.001))
        Assert.That(RevitFloorClass.GetElemFloorLevel(doc, doc.GetElement(id)).Id, [Is].EqualTo(New ElementId(2)))
    End Sub
End Class
