Imports System.Reflection
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 调平 (TPSBClass), behind its licence check: what the command runs once the check has passed: a slab
''' picked that has a slab of at least 80 mm of structure or beams above it is rebuilt in pieces, the closed regions of
''' its outline and the beams' lines under a slab above, each of its type on its level; the picked slab goes.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class LevelSlabTests
    <Test>
    Public Sub LevelSlab_ASlabUnderABeamAndASlabIsRebuiltInPiecesAlongTheBeam()
        ' a 50 mm slab on F1; above it a beam across its middle, under a 120 mm slab of F2 that overhangs it
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <FloorType id="7" name="B-50" thickness="50"/>
                <FloorType id="9" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="2" offset="0">
                    <Line from="0,0,0" to="6000,0,0"/><Line from="6000,0,0" to="6000,4000,0"/>
                    <Line from="6000,4000,0" to="0,4000,0"/><Line from="0,4000,0" to="0,0,0"/>
                </Floor>
                <Floor id="10" type="9" level="3" offset="0">
                    <Line from="-1000,-1000,0" to="7000,-1000,0"/><Line from="7000,-1000,0" to="7000,5000,0"/>
                    <Line from="7000,5000,0" to="-1000,5000,0"/><Line from="-1000,5000,0" to="-1000,-1000,0"/>
                </Floor>
                <Family id="16" name="矩形梁" category="OST_StructuralFraming">
                    <Symbol id="17" name="KL-300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                </Family>
                <Beam id="20" symbol="17" level="3" from="3000,0,3000" to="3000,4000,3000"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(8))
        Using boxes As New MessageBoxWatcher()
            Assert.That(LevelFloors(New ExternalCommandData(ui)), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim floors = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().Where(Function(f) f.Id.IntegerValue <> 10).ToList()
        Assert.That(floors.Select(Function(f) f.Id.IntegerValue), Has.No.Member(8))
        Assert.That(floors.All(Function(f) f.GetTypeId().IntegerValue = 7 AndAlso f.LevelId.IntegerValue = 2))
        Dim spans = floors.Select(Function(f) f.BoundingBox(Nothing)).
            Select(Function(b) String.Format("{0:0}-{1:0},{2:0}-{3:0}", b.Min.X / Mm, b.Max.X / Mm, b.Min.Y / Mm, b.Max.Y / Mm)).OrderBy(Function(t) t).ToList()
        Assert.That(spans, [Is].EqualTo({"0-3000,0-4000", "3000-6000,0-4000"}))
    End Sub

    ''' <summary>What Execute runs once its licence check has passed (the command's own private method).</summary>
    Private Shared Function LevelFloors(data As ExternalCommandData) As Result
        Return CType(GetType(TPSBClass).GetMethod("LevelFloors", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(New TPSBClass(), {data}), Result)
    End Function
End Class
