Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Structure
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports WelreMex
Imports P = VbTests.WelreMexProject

''' <summary>
''' 040 WelreMex: 拾取点 (PickPointExecute) picks points one after another until the user presses Esc; 钢筋线查看
''' (ViewRebarCurveExecute) draws the bends of the bars in the picked beam or column as detail arcs in the view.
''' </summary>
<TestFixture>
Public Class PointAndRebarCommandTests
    <Test>
    Public Sub PickPointTakesPointsUntilTheUserStops()
        Dim p As New P()
        p.UIApp.ActiveUIDocument.Selection.QueuePoints(New XYZ(1, 0, 0), New XYZ(2, 0, 0), New XYZ(3, 0, 0))
        Assert.That(New PickPointExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        ' every point queued was taken: the next pick finds none
        Assert.That(Sub() p.UIApp.ActiveUIDocument.Selection.PickPoint(), Throws.InstanceOf(Of Autodesk.Revit.Exceptions.OperationCanceledException)())
    End Sub

    ''' <summary>A bar bent up at the end of the beam (line, 100 mm bend, line) and a bar of a column not picked: one
    ''' detail arc of the bend's radius, in the active view.</summary>
    <Test>
    Public Sub RebarBendsOfThePickedBeamAreDrawnAsDetailArcs()
        Dim p As New P(<ViewPlan id="20" name="F1" level="2"/>,
                       <Family id="30" name="矩形梁" category="OST_StructuralFraming"><Symbol id="31" name="300x600"/></Family>,
                       <Family id="32" name="矩形柱" category="OST_StructuralColumns"><Symbol id="33" name="500x500"/></Family>,
                       <Beam id="40" symbol="31" level="2" from="0,0,4000" to="6000,0,4000"/>,
                       <Column id="41" symbol="33" at="0,0,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>)
        Dim pt = Function(x As Double, z As Double) New XYZ(x, 0, z) * P.Mm
        Dim bent As New List(Of Curve) From {
            Line.CreateBound(pt(0, 3500), pt(2000, 3500)),
            Arc.Create(pt(2000, 3500), pt(2100, 3600), pt(2000 + 100 * Math.Sin(Math.PI / 4), 3600 - 100 * Math.Cos(Math.PI / 4))),
            Line.CreateBound(pt(2100, 3600), pt(2100, 3900))}
        Dim column As New List(Of Curve) From {
            Line.CreateBound(pt(0, 100), pt(0, 3000)),
            Arc.Create(pt(0, 3000), pt(200, 3200), pt(200 - 200 * Math.Cos(Math.PI / 4), 3000 + 200 * Math.Sin(Math.PI / 4)))}
        Using t As New Transaction(p.Doc, "bars")
            t.Start()
            Dim barType = RebarBarType.Create(p.Doc)
            Rebar.CreateFromCurves(p.Doc, RebarStyle.Standard, barType, Nothing, Nothing, p.Element(40), XYZ.BasisY, bent, RebarHookOrientation.Left, RebarHookOrientation.Left, True, False)
            Rebar.CreateFromCurves(p.Doc, RebarStyle.Standard, barType, Nothing, Nothing, p.Element(41), XYZ.BasisY, column, RebarHookOrientation.Left, RebarHookOrientation.Left, True, False)
            t.Commit()
        End Using
        p.Pick(40)
        Assert.That(New ViewRebarCurveExecute().Execute(p.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim drawn = New FilteredElementCollector(p.Doc).OfClass(GetType(DetailCurve)).Cast(Of DetailCurve)().ToList()
        Assert.That(drawn.Count, [Is].EqualTo(1))
        Assert.That(drawn(0), [Is].InstanceOf(Of DetailArc)())
        Assert.That(drawn(0).OwnerViewId.IntegerValue, [Is].EqualTo(20))
        Assert.That(CType(drawn(0).GeometryCurve, Arc).Radius / P.Mm, [Is].EqualTo(100).Within(0.001))
    End Sub
End Class
