Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports NewUserControlProjectLorleRel
Imports VbTests.NewUserControlModels

''' <summary>
''' 045 ViewRangeHandler (015's 视图范围 command, through ViewRangeForm): the plan keeps three view-range presets
''' (openings, beams and slabs, foundations) as "top;cut;bottom;depth" in millimetres, and choosing one sets every
''' plane of the plan's view range that far from the plan's own level.
''' </summary>
<TestFixture>
Public Class ViewRangeTests
    <Test>
    Public Sub PresetsAreStoredOnThePlanAndSetItsViewRange()
        Dim doc As Document = Open()
        Dim plan As ViewPlan = CType(doc.GetElement(New ElementId(PlanView)), ViewPlan)
        Dim handler As New ViewRangeHandler With {
            .m_ViewPlan = plan,
            .top1 = 3000, .cut1 = 2100, .btm1 = 0, .det1 = 0,
            .top2 = 3001, .cut2 = 3000, .btm2 = 0, .det2 = 0,
            .top3 = 3000, .cut3 = 2100, .btm3 = 0, .det3 = -3000}
        Dim ui As New UIApplication(doc.Application)

        handler.m_Event = EnumViewRangeEvent.AddP
        handler.Execute(ui)
        Assert.That({"门窗范围", "梁板范围", "基础范围"}.Select(Function(p) RevitDBOClass.GetPropertyValue(plan, p, doc)),
                    [Is].EqualTo({"3000;2100;0;0", "3001;3000;0;0", "3000;2100;0;-3000"}))

        handler.m_Event = EnumViewRangeEvent.BeamFloor
        handler.Execute(ui)
        Dim range As PlanViewRange = plan.GetViewRange()
        Dim offsets = {PlanViewPlane.TopClipPlane, PlanViewPlane.CutPlane, PlanViewPlane.BottomClipPlane, PlanViewPlane.ViewDepthPlane}.Select(Function(p) Math.Round(range.GetOffset(p) * 304.8, 6))
        Assert.That(offsets, [Is].EqualTo({3001.0, 3000.0, 0.0, 0.0}))
        Assert.That(range.GetLevelId(PlanViewPlane.ViewDepthPlane), [Is].EqualTo(plan.GenLevel.Id))

        ' 重新设置范围: the form's choice is applied again with the new values, and all three presets are stored
        handler.m_Form = New ViewRangeForm() With {.m_SelectType = 3}
        handler.det3 = -1500
        handler.m_Event = EnumViewRangeEvent.ReSetting
        handler.Execute(ui)
        Assert.That(plan.GetViewRange().GetOffset(PlanViewPlane.ViewDepthPlane) * 304.8, [Is].EqualTo(-1500.0).Within(0.000001))
        Assert.That(RevitDBOClass.GetPropertyValue(plan, "基础范围", doc), [Is].EqualTo("3000;2100;0;-1500"))
        handler.m_Form.Dispose()
    End Sub
End Class
