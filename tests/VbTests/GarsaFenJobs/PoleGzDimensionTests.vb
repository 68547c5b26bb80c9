Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 构造柱尺寸标注 (PoleGzDimensionCreate), behind its licence check: in the active plan, what the command runs
''' for the constructional columns picked (DimensionPoleGzForm.SelectPoleGzNewDimension): each gets a dimension along
''' its top face's upper and left edges, of a dimension type 构造柱尺寸标注 made from the diagonal linear style.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PoleGzDimensionTests
    <Test>
    Public Sub PoleGzDimension_APickedConstructionalColumnIsDimensionedAcrossAndAlong()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3000"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
                <DimensionType id="30" name="对角线 - 3mm" family="线性尺寸标注样式"/>
                <Family id="9" name="矩形柱" category="OST_StructuralColumns">
                    <Symbol id="10" name="GZ"><Param name="b" type="Length" value="240"/><Param name="h" type="Length" value="370"/></Symbol>
                </Family>
                <Column id="11" symbol="10" at="1000,1000,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
                <Column id="12" symbol="10" at="5000,1000,0" rotation="0" baseLevel="2" baseOffset="0" topLevel="3" topOffset="0"/>
            </Model>)
        ShippedPropertyClasses(doc)
        ' column 11 is a constructional column of the program; 12 is a plain column
        Dim column = doc.GetElement(New ElementId(11))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(column, RevitDBOClass.GetEntity("构造柱", doc))
                        RevitDBOClass.SetPropertyValue(column, "构件类型", "构造柱", doc)
                    End Sub)
        FuncIxreVik.PubModule.doc = doc
        Dim ui As New UIApplication(doc.Application)
        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.ActiveView = plan
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(11), New ElementId(12))

        RevitDevHelper.ExterEventHandler.Register()
        Using boxes As New MessageBoxWatcher()
            Dim form As New DimensionPoleGzForm(doc)
            form.SelectPoleGzNewDimension(ui)
            form.Dispose()
            Assert.That(boxes.Texts, [Is].Empty)
        End Using

        Dim dims = New FilteredElementCollector(doc).OfClass(GetType(Dimension)).Cast(Of Dimension)().ToList()
        Assert.That(dims.Select(Function(d) Math.Round(d.Value.Value / Mm)), [Is].EquivalentTo({240, 370}))
        Assert.That(dims.Select(Function(d) d.DimensionType.Name), [Is].EqualTo({"构造柱尺寸标注", "构造柱尺寸标注"}))
        ' beside column 11 (at x = 1000), not the plain column 12 (at x = 5000)
        Assert.That(dims.All(Function(d) Math.Abs(d.Curve.Evaluate(0.5, True).X / Mm - 1000) < 1000), [Is].True)
    End Sub
End Class
