Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 后浇带 (Hjd), behind its licence check: the window the command opens (HjdDrawForm, with the document's
''' data storage) shows the sizes of the chosen section type; a size typed in is kept in the document (its event,
''' HjdEx "ts") for the tab in use, 选择类型 makes the tab's strip type of that size, and the window shows the size
''' again when it is next opened: closing it lets go of the shared handler's window (m_Form), which the command sets.
''' Its size boxes take digits only, and those of a height given as a part of the member's (h/n) also "h" and "/".
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class PostCastStripTests
    Private Shared Function OpenWindow(doc As Document) As HjdDrawForm
        Dim storage As RevitLibIxreVik.DataSaveInDataStorage = Nothing
        Change(doc, Sub() storage = New RevitLibIxreVik.DataSaveInDataStorage(doc))
        Dim form As New HjdDrawForm
        form.dataSaveStorage = storage
        ' the command opens it only while no window is registered in the shared handler, and registers it
        Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].Null)
        Using boxes As New MessageBoxWatcher()
            form.Init(doc)
            FuncIxreVik.PubModule.m_Handler.m_Form = form
            form.Show()
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Return form
    End Function

    Private Shared Function Model() As Document
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        ' the program's data set in the document, with the window's settings, and the property sets of the strip types
        ShippedPropertyClasses(doc)
        FuncIxreVik.PubModule.doc = doc
        FuncIxreVik.PubModule.m_Handler.m_Form = Nothing
        Return doc
    End Function

    <Test>
    Public Sub PostCastStrip_ASizeTypedInTheWindowIsKeptAndMakesTheTabsStripType()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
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
        ' closing the window frees the commands that check the shared handler (柱墙随基础, 楼板拆分, 后浇带 again)
        Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].Null)
        Dim again = OpenWindow(doc)
        Try
            Assert.That(again.TextBox_T1_1.Text, [Is].EqualTo("800"))
        Finally
            again.Close()
            again.Dispose()
        End Try
    End Sub

    <Test>
    Public Sub PostCastStrip_SizeBoxesTakeDigitsAndTheHBoxesAlsoHOverN()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        Dim form = OpenWindow(doc)
        Try
            Dim onKeyPress = GetType(Control).GetMethod("OnKeyPress", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
            Dim refused = Function(name As String, c As Char) As Boolean
                              Dim e As New KeyPressEventArgs(c)
                              onKeyPress.Invoke(form.Controls.Find(name, True).Single(), {e})
                              Return e.Handled
                          End Function
            ' the sizes (widths, heights, slopes) of every section type: digits and Backspace only
            For Each name In {"TextBox_T1_1", "TextBox_T4_7", "TextBox_T4_8", "TextBox_T5_1", "TextBox_T5_5", "TextBox_T6_1",
                              "TextBox_T6_5", "TextBox_T6_6", "TextBox_T6_7", "TextBox_T6_8", "TextBox_T6_9", "TextBox_T7_1",
                              "TextBox_T7_4", "TextBox_T7_5", "TextBox_T7_6", "TextBox_T7_7", "TextBox_T8_1", "TextBox_T8_4",
                              "TextBox_T8_5", "TextBox_T8_6", "TextBox_T8_7"}
                Assert.That(refused(name, "5"c), [Is].False, name)
                Assert.That(refused(name, ChrW(Keys.Back)), [Is].False, name)
                Assert.That(refused(name, "a"c), [Is].True, name)
                Assert.That(refused(name, "h"c), [Is].True, name)
                Assert.That(refused(name, "."c), [Is].True, name)
            Next
            ' the heights given as a part of the member's height (Tag "h"): also "h/n"
            For Each name In {"TextBox_T4_3", "TextBox_T5_3", "TextBox_T5_4", "TextBox_T6_3", "TextBox_T6_4", "TextBox_T7_3", "TextBox_T8_3"}
                For Each c In "h/H5"
                    Assert.That(refused(name, c), [Is].False, name & " " & c)
                Next
                Assert.That(refused(name, "a"c), [Is].True, name)
            Next
        Finally
            form.Close()
            form.Dispose()
        End Try
    End Sub
End Class
