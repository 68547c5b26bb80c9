Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 梁合并 (MergeBeamClass), behind its licence check: what the command runs once the check has passed
''' (IsolateBeamAndMerge): two collinear beams of one type and level that meet, picked one after the other, become one
''' beam of that type along both; the pick after them is cancelled, which ends the command.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class MergeBeamTests
    <Test>
    Public Sub MergeBeam_TwoCollinearBeamsThatMeetBecomeOne()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F2" level="3" type="25"/>
                <Family id="6" name="矩形梁" category="OST_StructuralFraming">
                    <Symbol id="7" name="KL-300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                </Family>
                <Beam id="20" symbol="7" level="3" from="0,0,3000" to="4000,0,3000"/>
                <Beam id="21" symbol="7" level="3" from="4000,0,3000" to="9000,0,3000"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(20), New ElementId(21))
        Using boxes As New MessageBoxWatcher()
            Call New MergeBeamClass().IsolateBeamAndMerge(New ExternalCommandData(ui))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim beams = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).OfCategory(BuiltInCategory.OST_StructuralFraming).Cast(Of FamilyInstance)().ToList()
        Assert.That(beams.Count, [Is].EqualTo(1))
        Assert.That(beams(0).Id.IntegerValue, [Is].Not.EqualTo(20).And.Not.EqualTo(21))
        Assert.That(beams(0).Symbol.Id.IntegerValue, [Is].EqualTo(7))
        Dim line = CType(beams(0).Location, LocationCurve).Curve
        Dim xs = {line.GetEndPoint(0).X, line.GetEndPoint(1).X}.Select(Function(v) Math.Round(v / Mm)).OrderBy(Function(v) v)
        Assert.That(xs, [Is].EqualTo({0, 9000}))
    End Sub

    <Test>
    Public Sub MergeBeam_BeamsOfOtherOffsetsAreLeftAsTheyAre()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F2" level="3" type="25"/>
                <Family id="6" name="矩形梁" category="OST_StructuralFraming">
                    <Symbol id="7" name="KL-300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                </Family>
                <Beam id="20" symbol="7" level="3" from="0,0,3000" to="4000,0,3000"/>
                <Beam id="21" symbol="7" level="3" from="4000,0,3000" to="9000,0,3000"/>
            </Model>)
        ' the second beam's start 100 mm higher than the first's
        Change(doc, Sub() doc.GetElement(New ElementId(21)).get_Parameter(BuiltInParameter.STRUCTURAL_BEAM_END_Z_OFFSET_PARAM).Set(100 * Mm))
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(20), New ElementId(21))
        Using boxes As New MessageBoxWatcher()
            Call New MergeBeamClass().IsolateBeamAndMerge(New ExternalCommandData(ui))
            Assert.That(boxes.Texts, [Is].EqualTo({"两根梁的偏移值不一致，不支持合并梁，请重新选择结构框架梁进行合并。"}))
        End Using
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Select(Function(b) b.Id.IntegerValue), [Is].EquivalentTo({20, 21}))
    End Sub

    <Test>
    Public Sub MergeBeam_BeamsApartAreLeftAsTheyAre()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F2" level="3" type="25"/>
                <Family id="6" name="矩形梁" category="OST_StructuralFraming">
                    <Symbol id="7" name="KL-300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                </Family>
                <Beam id="20" symbol="7" level="3" from="0,0,3000" to="4000,0,3000"/>
                <Beam id="21" symbol="7" level="3" from="5000,0,3000" to="9000,0,3000"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(20), New ElementId(21))
        Using boxes As New MessageBoxWatcher()
            Call New MergeBeamClass().IsolateBeamAndMerge(New ExternalCommandData(ui))
            Assert.That(boxes.Texts, [Is].EqualTo({"两根梁相离，不支持合并梁，请重新选择结构框架梁进行合并。"}))
        End Using
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Select(Function(b) b.Id.IntegerValue), [Is].EquivalentTo({20, 21}))
    End Sub
End Class
