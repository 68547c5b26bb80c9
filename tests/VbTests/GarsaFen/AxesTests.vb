Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 轴网 (Axes, G07), behind its licence check: what the command runs once the axis window is filled and the
''' insertion point picked, in its transaction: the orthogonal builder (CreateOrthogonalGridsData) draws a grid per
''' label of each side at the side's running distances from the point, named by the labels.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AxesTests
    <Test>
    Public Sub Axes_OrthogonalGridsStandAtTheRunningDistancesAndCarryTheLabels()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ' what the window (CreateAxesForm.SetSqlData) hands on: labels and running distances (feet) of each side
        Dim order As New AxesOrderClass With {.ZHAngle = Math.PI / 2, .InsertIndex = 1}
        order.AxesLeft.AddRange({"A", "B"}) : order.FxAxesLeft.AddRange({"A", "B"}) : order.LeftValue.AddRange({0.0, 6000 * Mm})
        order.AxesRight.AddRange({"A", "B"}) : order.FxAxesRight.AddRange({"A", "B"}) : order.RightValue.AddRange({0.0, 6000 * Mm})
        order.Down.AddRange({"1", "2", "3"}) : order.FxDown.AddRange({"1", "2", "3"}) : order.DownValue.AddRange({0.0, 3000 * Mm, 7000 * Mm})
        order.Up.AddRange({"1", "2", "3"}) : order.FxUp.AddRange({"1", "2", "3"}) : order.UpValue.AddRange({0.0, 3000 * Mm, 7000 * Mm})

        Using boxes As New MessageBoxWatcher()
            Change(doc, Sub()
                            Dim data As New CreateOrthogonalGridsData(ui, New ArrayList())
                            data.XOrigin = 1000 * Mm
                            data.YOrigin = 2000 * Mm
                            data.InitData(order)
                            data.CreateGrids()
                        End Sub)
            Assert.That(boxes.Texts, [Is].Empty)
        End Using

        Dim grids = New FilteredElementCollector(doc).OfClass(GetType(Grid)).Cast(Of Grid)().ToDictionary(Function(g) g.Name)
        Assert.That(grids.Keys, [Is].EquivalentTo({"A", "B", "1", "2", "3"}))
        ' A and B run along X at y = 2000 and 8000 mm; 1, 2, 3 along Y at x = 1000, 4000, 8000 mm
        Assert.That(grids("B").Curve.GetEndPoint(0).Y / Mm, [Is].EqualTo(8000).Within(0.01))
        Assert.That(grids("B").Curve.GetEndPoint(1).Y / Mm, [Is].EqualTo(8000).Within(0.01))
        Assert.That(grids("3").Curve.GetEndPoint(0).X / Mm, [Is].EqualTo(8000).Within(0.01))
        Assert.That(grids("2").Curve.GetEndPoint(1).X / Mm, [Is].EqualTo(4000).Within(0.01))
    End Sub
End Class
