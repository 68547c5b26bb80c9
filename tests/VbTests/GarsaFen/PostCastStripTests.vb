Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 后浇带 (Hjd, G07), behind its licence check: the window the command opens (HjdDrawForm, with the document's
''' data storage) shows the sizes of the chosen section type; a size typed in is kept in the document (its event,
''' HjdEx "ts") for the tab in use, 选择类型 makes the tab's strip type of that size, and the window shows the size
''' again when it is next opened.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PostCastStripTests
    Private Shared Function OpenWindow(doc As Document) As HjdDrawForm
        Dim storage As RevitLibIxreVik.DataSaveInDataStorage = Nothing
        Change(doc, Sub() storage = New RevitLibIxreVik.DataSaveInDataStorage(doc))
        Dim form As New HjdDrawForm
        form.dataSaveStorage = storage
        Using boxes As New MessageBoxWatcher()
            form.Init(doc)
            form.Show()
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Return form
    End Function

    <Test>
    Public Sub PostCastStrip_ASizeTypedInTheWindowIsKeptAndMakesTheTabsStripType()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        ' the program's data set in the document, with the window's settings, and the property sets of the strip types
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        Dim form = OpenWindow(doc)
        Try
            ' the beam tab's first type (矩形后浇带) is chosen: its panel shows the default total width
            Assert.That(form.TabControl.SelectedTab.Text, [Is].EqualTo("梁后浇带"))
            Assert.That(form.ComboBox.Text, [Is].EqualTo("矩形后浇带"))
            Assert.That(form.PanelType1.Visible, [Is].True)
            Assert.That(form.PanelType2.Visible, [Is].False)
            Assert.That(form.TextBox_T1_1.Text, [Is].EqualTo("1000"))
            Using boxes As New MessageBoxWatcher()
                form.TextBox_T1_1.Text = "800"
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            ' the beam tab is the first of the five slots
            Assert.That(form.dataSaveStorage.GetProperValue("hjd_JXHJD"), [Is].EqualTo("800,1000,1000,1000,1000"))
            ' 选择类型: the beam strips take a rectangular type of that width
            Using boxes As New MessageBoxWatcher()
                form.Button4.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Assert.That(form.TextBox_1.Text, [Is].EqualTo("矩形后浇带"))
            Dim chosen = CType(doc.GetElement(New ElementId(CInt(form.HJDLXData.Lhjd))), FamilySymbol)
            Assert.That(chosen.Name, [Is].EqualTo("L-HJD*800"))
            Assert.That(chosen.LookupParameter("总截宽").AsDouble() / Mm, [Is].EqualTo(800).Within(0.001))
        Finally
            form.Close()
            form.Dispose()
        End Try
        Dim again = OpenWindow(doc)
        Try
            Assert.That(again.TextBox_T1_1.Text, [Is].EqualTo("800"))
        Finally
            again.Close()
            again.Dispose()
        End Try
    End Sub
End Class
