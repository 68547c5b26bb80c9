Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 板分割 (CutFloorClass), behind its licence check: its window (CutFloorForm) 绘线分割 picks the slab in a plan
''' view and posts the host's line command; the lines the user draws (which the line updater collects) cut the slab
''' when the drawing ends (CommandEventCutFloor), into new slabs of its type, and the old slab and the lines go.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class CutFloorTests
    <Test>
    Public Sub CutFloor_LineDrawnAcrossASlabCutsItInTwo()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="7" name="B-120" thickness="120"/>
                <Floor id="8" type="7" level="2" offset="0">
                    <Line from="0,0,0" to="6000,0,0"/><Line from="6000,0,0" to="6000,4000,0"/>
                    <Line from="6000,4000,0" to="0,4000,0"/><Line from="0,4000,0" to="0,0,0"/>
                </Floor>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.ActiveView = plan
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(8))
        Dim form As New CutFloorForm
        form.Init()
        form.Show()
        Try
            Using boxes As New MessageBoxWatcher(DialogResult.No)
                form.Controls.OfType(Of Button)().First(Function(b) b.Text = "绘线分割").PerformClick()
                ' the host's line command is posted; the user draws one line across the slab
                Assert.That(ui.PostedCommands.Count, [Is].EqualTo(1))
                Change(doc, Sub()
                                Dim drawn = doc.Create.NewDetailCurve(plan, Line.CreateBound(New XYZ(3000 * Mm, -500 * Mm, 0), New XYZ(3000 * Mm, 4500 * Mm, 0)))
                                CutFloorEx.m_LineIds.Add(drawn.Id)
                            End Sub)
                Call New CommandEventCutFloor().Execute(ui)
                Assert.That(boxes.Texts, [Is].EqualTo({"分割成功,是否继续分割板(8)？"}))
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try
        Dim floors = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().ToList()
        Assert.That(floors.Select(Function(f) f.Id.IntegerValue), Has.No.Member(8))
        Assert.That(floors.Count, [Is].EqualTo(2))
        Assert.That(floors.All(Function(f) f.GetTypeId().IntegerValue = 7))
        ' the two halves: 0-3000 and 3000-6000 mm, the whole depth each
        Dim spans = floors.Select(Function(f) f.BoundingBox(Nothing)).
            Select(Function(b) String.Format("{0:0}-{1:0},{2:0}-{3:0}", b.Min.X / Mm, b.Max.X / Mm, b.Min.Y / Mm, b.Max.Y / Mm)).OrderBy(Function(t) t).ToList()
        Assert.That(spans, [Is].EqualTo({"0-3000,0-4000", "3000-6000,0-4000"}))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(CurveElement)).GetElementCount(), [Is].EqualTo(0))
    End Sub
End Class
