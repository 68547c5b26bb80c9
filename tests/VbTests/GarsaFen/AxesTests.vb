Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 轴网 (Axes), behind its licence check: its window (CreateAxesForm, modal, with the icon of its .resx)
''' opens on the default spacings and 布置 closes it with OK; the insertion point is picked, and the orthogonal builder
''' draws a grid per label of each side at the side's running distances from the point, named by the labels.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AxesTests
    <Test>
    Public Sub Axes_TheWindowOpensAndItsDefaultGridsStandFromThePickedPoint()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        ' the program's data set in the document, where the window keeps its spacings
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(1000 * Mm, 2000 * Mm, 0))
        Dim job = GetType(Axes).GetMethod("CreateAxes", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Using window As New ModalFormDriver(Of CreateAxesForm)(
            Sub(f)
                ' the defaults: one 3000 mm bay below (1-2) and on the left (A-B)
                Assert.That(f.Icon, [Is].Not.Null)
                Assert.That(f.grdDown.Rows(0).Cells(1).Value, [Is].EqualTo(3000))
                f.BtnOk.PerformClick()
            End Sub), boxes As New MessageBoxWatcher()
            Assert.That(job.Invoke(New Axes(), {New ExternalCommandData(ui)}), [Is].EqualTo(Result.Succeeded))
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen)
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        ' the grids placed, the command lets go of the shared handler, so the next command can start
        Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].Null)

        Dim grids = New FilteredElementCollector(doc).OfClass(GetType(Grid)).Cast(Of Grid)().ToDictionary(Function(g) g.Name)
        Assert.That(grids.Keys, [Is].EquivalentTo({"A", "B", "1", "2"}))
        ' A and B run along X at y = 2000 and 5000 mm; 1 and 2 along Y at x = 1000 and 4000 mm
        Assert.That(grids("B").Curve.GetEndPoint(0).Y / Mm, [Is].EqualTo(5000).Within(0.01))
        Assert.That(grids("B").Curve.GetEndPoint(1).Y / Mm, [Is].EqualTo(5000).Within(0.01))
        Assert.That(grids("1").Curve.GetEndPoint(0).X / Mm, [Is].EqualTo(1000).Within(0.01))
        Assert.That(grids("2").Curve.GetEndPoint(1).X / Mm, [Is].EqualTo(4000).Within(0.01))
    End Sub
End Class
