Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 按标注选择构件 (SelectElementFromTagClass; no licence check): in a floor plan, each tag picked until Esc
''' selects the element it tags, which is shown in red while the next tag is picked and drawn as before at the end.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class SelectFromTagTests
    <Test>
    Public Sub SelectFromTag_APickedTagSelectsTheElementItTags()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
            </Model>)
        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        Dim tag As IndependentTag = Nothing
        Change(doc, Sub()
                        FillPatternElement.Create(doc, New FillPattern("实体填充", True))
                        tag = doc.Create.NewTag(plan, doc.GetElement(New ElementId(6)), False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, New XYZ(2000 * Mm, 2300 * Mm, 0))
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = plan
        ui.ActiveUIDocument.Selection.QueuePicks(tag.Id)

        Assert.That(New SelectElementFromTagClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))

        Assert.That(ui.ActiveUIDocument.Selection.GetElementIds().Select(Function(id) id.IntegerValue), [Is].EqualTo({6}))
        ' drawn as before once the picking ends
        Assert.That(plan.GetElementOverrides(New ElementId(6)).CutLineWeight, [Is].EqualTo(-1))
    End Sub

    ''' <summary>A project whose solid fill pattern bears another name (an English template's) still has the tagged element
    ''' shown in red.</summary>
    <Test>
    Public Sub SelectFromTag_TheSolidFillIsFoundWhateverItsName()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
            </Model>)
        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        Dim tag As IndependentTag = Nothing
        Change(doc, Sub()
                        FillPatternElement.Create(doc, New FillPattern("Solid fill", True))
                        tag = doc.Create.NewTag(plan, doc.GetElement(New ElementId(6)), False, TagMode.TM_ADDBY_CATEGORY, TagOrientation.Horizontal, New XYZ(2000 * Mm, 2300 * Mm, 0))
                    End Sub)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = plan
        ui.ActiveUIDocument.Selection.QueuePicks(tag.Id)

        Assert.That(New SelectElementFromTagClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Assert.That(ui.ActiveUIDocument.Selection.GetElementIds().Select(Function(id) id.IntegerValue), [Is].EqualTo({6}))
    End Sub
End Class
