Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NUnit.Framework
Imports PlaneDrawLib
Imports VbTests.RevitModels

''' <summary>
''' 055's 层高表 (FloorHeightTableClass): in a floor plan, the table of the project's floors is drawn at the picked
''' point, highest floor first: number, elevation and storey height in metres, and the concrete grade, under a header.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FloorHeightTableTests
    <Test>
    Public Sub FloorHeightTable_IsDrawnInThePlanAtThePickedPoint()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <Level id="4" name="F3" elevation="7500"/>
                <TextNoteType id="21" name="3.5_仿宋_cx_0.7"/>
                <ViewPlan id="22" name="F1" level="2"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(1000 * Mm, 2000 * Mm, 0))

        Assert.That(New FloorHeightTableClass().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of FloorTableCreateForm)().Single()
        Try
            CType(form.Controls.Find("rdoPoleWall", True).Single(), RadioButton).Checked = True
            CType(form.Controls.Find("btnPickSingle", True).Single(), Button).PerformClick()
        Finally
            form.Close()
        End Try

        Dim notes = New FilteredElementCollector(doc).OfClass(GetType(TextNote)).Cast(Of TextNote)().Where(Function(n) n.OwnerViewId.IntegerValue = 22).ToList()
        ' rows from the top: floor 3 (no storey above it), 2, 1; then the header
        Dim row = Function(text As String) notes.Where(Function(n) n.Text = text).Select(Function(n) Math.Round(n.Coord.Y / Mm)).ToList()
        Assert.That(row("3"), [Is].EqualTo({2000 - 800 + 100}))
        Assert.That(row("7.500"), [Is].EqualTo({2000 - 800 + 100}))
        Assert.That(row("4.50"), [Is].EqualTo({2000 - 1600 + 100}))
        Assert.That(row("3.000"), [Is].EqualTo({2000 - 1600 + 100}))
        Assert.That(row("3.00"), [Is].EqualTo({2000 - 2400 + 100}))
        Assert.That(row("0.000"), [Is].EqualTo({2000 - 2400 + 100}))
        Assert.That(row("层号"), [Is].EqualTo({2000 - 3500 + 100}))
        Assert.That(row("墙柱砼"), [Is].EqualTo({2000 - 3500 + 100 + 400}))
        Assert.That(notes.Where(Function(n) n.Text = "层号").Single().Coord.X / Mm, [Is].EqualTo(1000 + 750).Within(0.001))
        ' 2 outer lines, 4 column lines and 4 row lines
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(CurveElement)).Cast(Of CurveElement)().Count(Function(c) c.OwnerViewId.IntegerValue = 22), [Is].EqualTo(10))
    End Sub
End Class
