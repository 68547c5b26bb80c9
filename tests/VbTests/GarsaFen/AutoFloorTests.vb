Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 自动生成楼板 (AutoFloorClass), behind its licence check: the command's window (AutoFloorForm, for the
''' cast-in-place slab class) lists the slab types, and its 新建 goes through the window's event (AutoFloorEx) to make a
''' new slab type of the class, which the list then shows selected.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class AutoFloorTests
    ''' <summary>One 120 mm slab type of the class 现浇板.</summary>
    Private Shared Function Model() As Document
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="9" name="XJB-120" thickness="120"/>
            </Model>)
        ' the class's property set, whose 构件类型 starts as the class name
        ShippedPropertyClasses(doc)
        Dim slab As Element = doc.GetElement(New ElementId(9))
        Change(doc, Sub()
                        RevitDBOClass.AddProperty(slab, RevitDBOClass.GetEntity("现浇板", doc))
                        RevitDBOClass.SetPropertyValue(slab, "构件类型", "现浇板", doc)
                    End Sub)
        Return doc
    End Function

    <Test>
    Public Sub AutoFloor_NewMakesASlabTypeOfTheClassThatTheListShowsSelected()
        Dim doc = Model()
        Dim ui As New UIApplication(doc.Application)
        Dim form As New AutoFloorForm
        FuncIxreVik.PubModule.m_Handler.m_Form = form
        form.Init(doc, Decorate.floorClassid)
        form.Show()
        Try
            Assert.That(form.TypeGrid.Rows.Count, [Is].EqualTo(1))
            Assert.That(form.TextBox1.Text, [Is].EqualTo("XJB-120"))
            Dim add = form.Controls.OfType(Of Button)().First(Function(b) b.Text = "新建")
            Using boxes As New MessageBoxWatcher()
                add.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
            Dim types = New FilteredElementCollector(doc).OfClass(GetType(FloorType)).ToElements()
            Assert.That(types.Count, [Is].EqualTo(2))
            Dim made = types.First(Function(t) t.Id.IntegerValue <> 9)
            Assert.That(RevitDBOClass.GetPropertyValue(made, "构件类型", doc), [Is].EqualTo("现浇板"))
            Assert.That(form.TypeGrid.Rows.Count, [Is].EqualTo(2))
            Assert.That(form.m_SelectTypeId, [Is].EqualTo(made.Id))
            Assert.That(form.TextBox1.Text, [Is].EqualTo(made.Name))
        Finally
            form.Close()
            form.Dispose()
        End Try
        ' closing the window frees the floor commands again
        Assert.That(FuncIxreVik.PubModule.m_Handler.m_Form, [Is].Null)
    End Sub
End Class
