Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports CheckRvt
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 025 CheckRvt, locating a checked element (CenterElemClass, 定位): the plan view of the element's level is made
''' active, the element selected, and the view range moved to the element's top.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class CenterElemTests
    <Test>
    Public Sub LocatingAnElementOpensItsLevelsPlanCutAtTheElementsTop()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewPlan id="21" name="一层平面" level="2"/>
                <ViewPlan id="22" name="二层平面" level="3"/>
                <WallType id="4" name="墙200" width="200"/>
                <Wall id="5" type="4" baseLevel="3" baseOffset="0" height="2500"><Line from="0,0,3000" to="4000,0,3000"/></Wall>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        Dim handler As New CenterElemClass With {.doc = doc, .m_fs = "定位", .m_levelName = "F2"}
        handler.selectElems.Add(New ElementId(5))
        handler.Execute(ui)

        Dim plan = CType(ui.ActiveUIDocument.ActiveView, ViewPlan)
        Assert.That(plan.Id.IntegerValue, [Is].EqualTo(22))
        Assert.That(ui.ActiveUIDocument.Selection.GetElementIds().Select(Function(i) i.IntegerValue), [Is].EqualTo({5}))
        Dim range = plan.GetViewRange()
        Assert.That(range.GetOffset(PlanViewPlane.CutPlane) * 304.8, [Is].EqualTo(2500).Within(0.001))
        ' the top of the range lies above the cut plane, as a valid view range must
        Assert.That(range.GetOffset(PlanViewPlane.TopClipPlane) * 304.8, [Is].EqualTo(2501).Within(0.001))
        Assert.That(range.GetOffset(PlanViewPlane.ViewDepthPlane) * 304.8, [Is].EqualTo(1500).Within(0.001))
    End Sub
End Class
