Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 隐藏构件及钢筋 (HileElemsInCurrentView): the selected members, with the bars they host, are hidden in the
''' active view (RebarShowTool.HileElementAndRear); the rest stays shown.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class HideInViewTests
    <Test>
    Public Sub HideElems_TheSelectedMembersAreHiddenInTheActiveView()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})

        Assert.That(New HileElemsInCurrentView().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))

        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        Assert.That(doc.GetElement(New ElementId(5)).IsHidden(plan), [Is].True)
        Assert.That(doc.GetElement(New ElementId(6)).IsHidden(plan), [Is].False)
    End Sub
End Class
