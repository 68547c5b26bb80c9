Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 图元变色 (ColorChangeClass): in a floor plan, each element picked until Esc is drawn in solid red in that
''' view (red lines, a red solid fill, cut lines of weight 3); elements not picked keep their look.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ColorChangeTests
    <Test>
    Public Sub ColorChange_PickedElementsAreDrawnInSolidRedInThePlan()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
                <Wall id="7" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="4000,4000,0"/></Wall>
            </Model>)
        Dim solid As FillPatternElement = Nothing
        Change(doc, Sub() solid = FillPatternElement.Create(doc, New FillPattern("实体填充", True)))
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5), New ElementId(7))

        Assert.That(New ColorChangeClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))

        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        For Each id In {5, 7}
            Dim osg = plan.GetElementOverrides(New ElementId(id))
            Assert.That(osg.ProjectionLineColor.Red, [Is].EqualTo(255))
            Assert.That(osg.ProjectionLineColor.Green, [Is].EqualTo(0))
            Assert.That(osg.CutLineColor.Red, [Is].EqualTo(255))
            Assert.That(osg.CutLineWeight, [Is].EqualTo(3))
            Assert.That(osg.ProjectionFillPatternId, [Is].EqualTo(solid.Id))
        Next
        Assert.That(plan.GetElementOverrides(New ElementId(6)).CutLineWeight, [Is].EqualTo(-1))
        Assert.That(plan.DisplayStyle, [Is].EqualTo(DisplayStyle.ShadingWithEdges))
    End Sub
End Class
