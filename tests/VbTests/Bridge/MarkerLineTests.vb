Imports System.Threading
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports BridgeModelChange
Imports NUnit.Framework

''' <summary>
''' 标线建模 (MarkerLineModelChangeCmd, MarkerLineModelFrm): a line picked in an imported drawing becomes road markings
''' on the floors (road surfaces) under it.
''' </summary>
<TestFixture, Apartment(ApartmentState.STA)>
Public Class MarkerLineTests
    Private Const M As Double = 1000 / 304.8

    ''' <summary>
    ''' 虚线标线 every 5000 mm along a 20 m line of the drawing, over a road surface 22 m long: a dash (the parking-category
    ''' family) at 0, 5, 10, 15 and 20 m on the surface's top face, hosted by it and turned along the line; the next point,
    ''' 5 m past the line's end, lies off the surface and gets none.
    ''' </summary>
    <Test>
    Public Sub MarkerLine_DashedMarkingsAlongThePickedDrawingLineOnTheRoad()
        Using project As New BridgeProject(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewPlan id="7" name="F1" level="2"/>
                <FloorType id="3" name="路面" thickness="200"/>
                <Floor id="4" type="3" level="2" offset="0">
                    <Line from="-2000,-5000,0" to="22000,-5000,0"/><Line from="22000,-5000,0" to="22000,5000,0"/>
                    <Line from="22000,5000,0" to="-2000,5000,0"/><Line from="-2000,5000,0" to="-2000,-5000,0"/>
                </Floor>
                <Family id="5" name="车道虚线" category="OST_Parking">
                    <Symbol id="6" name="虚线6-9"><Param name="b" type="Length" value="2000"/><Param name="h" type="Length" value="150"/><Param name="H" type="Length" value="5"/></Symbol>
                </Family>
            </Model>)
            Dim drawing = project.ImportDrawing(BridgeProject.DrawingLine("标线", 0, 0, 20000, 0))
            ' the user picks the drawing's line, then presses Esc
            project.CommandData.Application.ActiveUIDocument.Selection.QueuePicks(drawing.Id)
            Using boxes As New MessageBoxWatcher()
                Assert.That(New MarkerLineModelChangeCmd().Execute(project.CommandData, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                Dim form = OpenFormsNow().OfType(Of MarkerLineModelFrm)().Single()
                form.rbDashedLine.Checked = True
                Assert.That(form.cbeDashedLine.Text, [Is].EqualTo("虚线6-9"))
                Assert.That(form.tbDiatance.Text, [Is].EqualTo("5000"))
                form.btnPickCurve.PerformClick()
                Assert.That(boxes.Texts, [Is].EqualTo({"生成成功"}))
            End Using

            Dim dashes = project.InstancesOf("车道虚线").OrderBy(Function(i) CType(i.Location, LocationPoint).Point.X).ToList()
            Assert.That(dashes.Count, [Is].EqualTo(5))
            For k As Integer = 0 To 4
                RouteCurveTests.AssertPoint(CType(dashes(k).Location, LocationPoint).Point, New XYZ(k * 5 * M, 0, 0))
                Assert.That(dashes(k).Host.Id.IntegerValue, [Is].EqualTo(4))
                Dim turn = CType(dashes(k).Location, LocationPoint).Rotation
                Assert.That(Math.Abs(Math.Sin(turn)), [Is].LessThan(0.000001))
            Next
        End Using
    End Sub
End Class
