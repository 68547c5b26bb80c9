Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NewUserControlProjectLorleRel
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 视图范围 (ViewRangeClass): on the active plan it opens the view-range window and, the first time, stores
''' the plan's three presets (openings, beams and slabs, foundations: "top;cut;bottom;depth" in millimetres), whose top
''' is the storey height up to the next floor level.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ViewRangeCommandTests
    Private Shared Function Model() As ExternalCommandData
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <Level id="3" name="F2" elevation="3600"/>
                <ViewFamilyType id="25" name="平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        ShippedPropertyClasses(doc)
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        data.Application.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(22)), View)
        Return data
    End Function

    <Test>
    Public Sub ViewRange_StoresThePresetsOfThePlanAndOpensTheWindow()
        Dim data = Model()
        Dim doc = data.Application.ActiveUIDocument.Document
        Using boxes As New MessageBoxWatcher()
            Assert.That(New ViewRangeClass().Execute(data, "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim form = OpenFormsNow().OfType(Of ViewRangeForm)().Single()
        Try
            Dim plan = doc.GetElement(New ElementId(22))
            Assert.That({"门窗范围", "梁板范围", "基础范围"}.Select(Function(p) RevitDBOClass.GetPropertyValue(plan, p, doc)),
                        [Is].EqualTo({"3600;2100;0;0", "3601;3600;0;0", "3600;2100;0;-3000"}))
        Finally
            form.Close()
            form.Dispose()
        End Try
    End Sub

    <Test>
    Public Sub ViewRange_ShowsTheStoredTopOfAPreset()
        Dim data = Model()
        Dim doc = data.Application.ActiveUIDocument.Document
        Dim plan = doc.GetElement(New ElementId(22))
        Call New ViewRangeClass().Execute(data, "", New ElementSet())
        OpenFormsNow().OfType(Of ViewRangeForm)().Single().Close()
        Using t As New Transaction(doc, "top")
            t.Start()
            RevitDBOClass.SetPropertyValue(plan, "门窗范围", "3300;2100;0;0", doc)
            t.Commit()
        End Using

        Call New ViewRangeClass().Execute(data, "", New ElementSet())
        Dim form = OpenFormsNow().OfType(Of ViewRangeForm)().Single()
        Try
            Assert.That(form.Controls.Find("TextBox1_1", True).Single().Text, [Is].EqualTo("3300"))
        Finally
            form.Close()
            form.Dispose()
        End Try
    End Sub
End Class
