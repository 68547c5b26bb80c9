Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 手动断梁 (CutOnlyBeamManualClass, no licence check): the user picks a beam, then two points on it, and names the
''' single beam's type; the beam is split at the two points and the middle piece takes a copy of its type under that name.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ManualSingleBeamTests
    <Test>
    Public Sub ManualSingleBeam_TheBeamBetweenTwoPickedPointsTakesTheNamedType()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F2" level="3" type="25"/>
                <Family id="6" name="矩形梁" category="OST_StructuralFraming">
                    <Symbol id="7" name="KL-300x600"><Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/></Symbol>
                </Family>
                <Beam id="20" symbol="7" level="3" from="0,0,3000" to="6000,0,3000">
                    <Param builtIn="STRUCTURAL_BEAM_END0_ELEVATION" type="Length" value="0"/>
                    <Param builtIn="STRUCTURAL_BEAM_END1_ELEVATION" type="Length" value="0"/>
                </Beam>
            </Model>)
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        ' the user has the beam selected and clicks two points on it
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(20)})
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(2000 * Mm, 0, 3000 * Mm), New XYZ(4000 * Mm, 0, 3000 * Mm))
        Using name As New ModalFormDriver(Of CutBeamForm)(Sub(f)
                                                              Assert.That(f.TextBox1.Text, [Is].EqualTo("KL-300x600-单"))
                                                              f.AcceptButton.PerformClick()
                                                          End Sub)
            Using boxes As New MessageBoxWatcher()
                Assert.That(New CutOnlyBeamManualClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Assert.That(name.Seen, [Is].True)
            If name.Failure IsNot Nothing Then Throw name.Failure
        End Using
        ' three beams on F2 in place of the one: the middle one of the new type, the ends of the old; the helper lines gone
        Dim beams = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().
            Select(Function(b) b.Symbol.Name & " " & String.Join("-", {0, 1}.Select(Function(i) Math.Round(CType(b.Location, LocationCurve).Curve.GetEndPoint(i).X / Mm))) & " " & b.LevelId.IntegerValue)
        Assert.That(beams, [Is].EquivalentTo({"KL-300x600-单 2000-4000 3", "KL-300x600 0-2000 3", "KL-300x600 4000-6000 3"}))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(CurveElement)).ToElements(), [Is].Empty)
    End Sub
End Class
