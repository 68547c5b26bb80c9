Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 楼板拆分 (SplitFloorClass), behind its licence check: what the command runs once the check has passed: a
''' slab picked whose sketch holds separate outlines becomes one slab of its type, level and offset per outline, and
''' the picked slab goes.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SplitFloorTests
    <Test>
    Public Sub SplitFloor_ASlabOfTwoOutlinesBecomesTwoSlabs()
        ' one slab, 300 mm above F1, sketched as two separate rectangles
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="2" offset="300">
                    <Line from="0,0,0" to="3000,0,0"/><Line from="3000,0,0" to="3000,4000,0"/>
                    <Line from="3000,4000,0" to="0,4000,0"/><Line from="0,4000,0" to="0,0,0"/>
                    <Line from="5000,0,0" to="8000,0,0"/><Line from="8000,0,0" to="8000,4000,0"/>
                    <Line from="8000,4000,0" to="5000,4000,0"/><Line from="5000,4000,0" to="5000,0,0"/>
                </Floor>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(8))
        Using boxes As New MessageBoxWatcher()
            Assert.That(SplitFloors(New ExternalCommandData(ui)), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim floors = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().ToList()
        Assert.That(floors.Select(Function(f) f.Id.IntegerValue), Has.No.Member(8))
        Assert.That(floors.All(Function(f) f.GetTypeId().IntegerValue = 7 AndAlso f.LevelId.IntegerValue = 2))
        Assert.That(floors.Select(Function(f) Math.Round(f.Parameter(BuiltInParameter.FLOOR_HEIGHTABOVELEVEL_PARAM).AsDouble() / Mm)), [Is].EqualTo({300, 300}))
        Dim spans = floors.Select(Function(f) f.BoundingBox(Nothing)).
            Select(Function(b) String.Format("{0:0}-{1:0},{2:0}-{3:0}", b.Min.X / Mm, b.Max.X / Mm, b.Min.Y / Mm, b.Max.Y / Mm)).OrderBy(Function(t) t).ToList()
        Assert.That(spans, [Is].EqualTo({"0-3000,0-4000", "5000-8000,0-4000"}))
    End Sub

    <Test>
    Public Sub SplitFloor_AHoleIsCutOnlyInTheSlabOfItsOwnOutline()
        ' the same two rectangles, the second with a 1000 mm square hole
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="2" offset="0">
                    <Line from="0,0,0" to="3000,0,0"/><Line from="3000,0,0" to="3000,4000,0"/>
                    <Line from="3000,4000,0" to="0,4000,0"/><Line from="0,4000,0" to="0,0,0"/>
                    <Line from="5000,0,0" to="8000,0,0"/><Line from="8000,0,0" to="8000,4000,0"/>
                    <Line from="8000,4000,0" to="5000,4000,0"/><Line from="5000,4000,0" to="5000,0,0"/>
                    <Line from="6000,1000,0" to="7000,1000,0"/><Line from="7000,1000,0" to="7000,2000,0"/>
                    <Line from="7000,2000,0" to="6000,2000,0"/><Line from="6000,2000,0" to="6000,1000,0"/>
                </Floor>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(8))
        Assert.That(SplitFloors(New ExternalCommandData(ui)), [Is].EqualTo(Result.Succeeded))
        Dim hosts = New FilteredElementCollector(doc).OfClass(GetType(Opening)).Cast(Of Opening)().
            Select(Function(o) o.Host.BoundingBox(Nothing)).Select(Function(b) String.Format("{0:0}-{1:0}", b.Min.X / Mm, b.Max.X / Mm)).ToList()
        Assert.That(hosts, [Is].EqualTo({"5000-8000"}))
    End Sub

    ''' <summary>What Execute runs once its licence check has passed (the command's own private method).</summary>
    Private Shared Function SplitFloors(data As ExternalCommandData) As Result
        Return CType(GetType(SplitFloorClass).GetMethod("SplitFloors", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(New SplitFloorClass(), {data}), Result)
    End Function
End Class
