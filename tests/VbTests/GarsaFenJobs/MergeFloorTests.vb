Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 板合并 (MergeFloorClass), behind its licence check: what the command runs once the check has passed
''' (MergeFloor with the command's context): the slabs picked, if of one type, offset, thickness and plane and
''' touching, become one slab of their type over their joint outline, and the picked slabs go.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MergeFloorTests
    <Test>
    Public Sub MergeFloor_TwoTouchingSlabsBecomeOneOverTheirJointOutline()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="2" offset="0">
                    <Line from="0,0,0" to="4000,0,0"/><Line from="4000,0,0" to="4000,3000,0"/>
                    <Line from="4000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Floor>
                <Floor id="9" type="7" level="2" offset="0">
                    <Line from="4000,0,0" to="7000,0,0"/><Line from="7000,0,0" to="7000,3000,0"/>
                    <Line from="7000,3000,0" to="4000,3000,0"/><Line from="4000,3000,0" to="4000,0,0"/>
                </Floor>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(8), New ElementId(9))
        Dim merge As New MergeFloor With {.m_uiapp = ui, .m_app = doc.Application, .m_uidoc = ui.ActiveUIDocument, .m_activeDoc = doc}
        Using boxes As New MessageBoxWatcher(DialogResult.No)
            Assert.That(merge.Execute(), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].EqualTo({"合并板成功是否继续？"}))
        End Using
        Dim floors = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().ToList()
        Assert.That(floors.Count, [Is].EqualTo(1))
        Assert.That(floors(0).Id.IntegerValue, [Is].Not.EqualTo(8).And.Not.EqualTo(9))
        Assert.That(floors(0).GetTypeId().IntegerValue, [Is].EqualTo(7))
        Dim box = floors(0).BoundingBox(Nothing)
        Assert.That({box.Min.X, box.Min.Y, box.Max.X, box.Max.Y}.Select(Function(v) Math.Round(v / Mm)), [Is].EqualTo({0, 0, 7000, 3000}))
    End Sub

    <Test>
    Public Sub MergeFloor_SlabsApartAreLeftAsTheyAre()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="2" offset="0">
                    <Line from="0,0,0" to="4000,0,0"/><Line from="4000,0,0" to="4000,3000,0"/>
                    <Line from="4000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Floor>
                <Floor id="9" type="7" level="2" offset="0">
                    <Line from="5000,0,0" to="7000,0,0"/><Line from="7000,0,0" to="7000,3000,0"/>
                    <Line from="7000,3000,0" to="5000,3000,0"/><Line from="5000,3000,0" to="5000,0,0"/>
                </Floor>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(8), New ElementId(9))
        Dim merge As New MergeFloor With {.m_uiapp = ui, .m_app = doc.Application, .m_uidoc = ui.ActiveUIDocument, .m_activeDoc = doc}
        Using boxes As New MessageBoxWatcher()
            Assert.That(merge.Execute(), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].EqualTo({"请选择相交或相切的楼板进行合并。"}))
        End Using
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(Floor)).Select(Function(f) f.Id.IntegerValue), [Is].EquivalentTo({8, 9}))
    End Sub
End Class
