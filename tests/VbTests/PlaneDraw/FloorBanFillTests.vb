Imports Autodesk.Revit.DB
Imports Newtonsoft.Json
Imports NUnit.Framework
Imports PlaneDrawLib
Imports VbTests.RevitModels

''' <summary>
''' 055's 楼板填充 (FloorBanFillClass → FloorBanFill; the command's dongle check refuses here, so the test opens the
''' window it opens): 应用到当前视图 gives the plan one view filter per row of the settings, "楼板偏移填充# 偏移" and the
''' offset, that takes the slabs at that offset above their level and fills them with the row's colour and pattern.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class FloorBanFillTests
    <Test>
    Public Sub FloorFill_AppliedToThePlan_FillsTheSlabsAtTheOffset()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="7" name="120" thickness="120"/>
                <Floor id="8" type="7" level="2" offset="-50">
                    <Line from="0,0,0" to="4000,0,0"/><Line from="4000,0,0" to="4000,3000,0"/>
                    <Line from="4000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Floor>
                <Floor id="9" type="7" level="2" offset="0">
                    <Line from="5000,0,0" to="9000,0,0"/><Line from="9000,0,0" to="9000,3000,0"/>
                    <Line from="9000,3000,0" to="5000,3000,0"/><Line from="5000,3000,0" to="5000,0,0"/>
                </Floor>
                <ViewPlan id="22" name="F1" level="2"/>
            </Model>)
        ' the project's data set (工匠数据集) with the window's entry, as the add-in's property classes give it
        ShippedPropertyClasses(doc)
        Dim hatch As FillPatternElement = Nothing
        Change(doc, Sub() hatch = FillPatternElement.Create(doc, New FillPattern("斜线", FillPatternTarget.Model, FillPatternHostOrientation.ToHost, Math.PI / 4, 0.01, 0.01)))
        ' the window's settings, as its 保存 keeps them in the model
        Dim settings As New Dictionary(Of String, List(Of FloorClass)) From {
            {"偏移值", New List(Of FloorClass) From {New FloorClass With {.Offset = "-50", .Fillcolor = Drawing.Color.FromArgb(255, 0, 0), .Fillstyle = "斜线"}}}}
        Change(doc, Sub() Call New RevitLibIxreVik.DataSaveInDataStorage(doc).SetPropertyValue("楼板填充设置", JsonConvert.SerializeObject(settings)))

        Dim form As New FloorBanFill With {.doc = doc}
        Using boxes As New MessageBoxWatcher()
            Try
                form.Show()
                CType(form.Controls.Find("MutiView", True).Single(), Button).PerformClick()
                Application.DoEvents()
            Finally
                form.Close()
            End Try
            Assert.That(boxes.Texts, [Is].EqualTo({"应用成功"}))
        End Using

        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        Dim filter = CType(doc.GetElement(plan.GetFilters().Single()), ParameterFilterElement)
        Assert.That(filter.Name, [Is].EqualTo("楼板偏移填充# 偏移-50"))
        Assert.That(filter.GetCategories(), [Is].EqualTo({New ElementId(BuiltInCategory.OST_Floors)}))
        Assert.That(filter.GetElementFilter().PassesElement(doc.GetElement(New ElementId(8))), [Is].True)
        Assert.That(filter.GetElementFilter().PassesElement(doc.GetElement(New ElementId(9))), [Is].False)
        Dim look = plan.GetFilterOverrides(filter.Id)
        Assert.That({look.ProjectionFillColor.Red, look.ProjectionFillColor.Green, look.CutFillColor.Red}, [Is].EqualTo({255, 0, 255}))
        Assert.That({look.ProjectionFillPatternId, look.CutFillPatternId}, [Is].EqualTo({hatch.Id, hatch.Id}))
        Assert.That(plan.GetFilterVisibility(filter.Id), [Is].True)
        Assert.That(plan.DisplayStyle, [Is].EqualTo(DisplayStyle.ShadingWithEdges))
    End Sub
End Class
