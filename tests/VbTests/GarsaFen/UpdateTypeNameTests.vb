Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 类型改名 (UpdateTypeName): the selected elements' type names are listed in its window (ChangeE); with a
''' prefix typed and 确定 pressed each listed element moves to a copy of its type named with the prefix.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class UpdateTypeNameTests
    <Test>
    Public Sub UpdateTypeName_SelectedWallsMoveToARenamedCopyOfTheirType()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5)})

        Assert.That(New UpdateTypeName().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
        Dim form = OpenFormsNow().OfType(Of ChangeE)().Single()
        Try
            Assert.That(form.GridView1.RowCount, [Is].EqualTo(1))
            Assert.That(form.GridView1.GetDataRow(0)("ElemName").ToString(), [Is].EqualTo("200"))
            form.txt1.Text = "外墙-"
            Using boxes As New MessageBoxWatcher()
                form.btn2.PerformClick()
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try

        Dim moved = CType(doc.GetElement(New ElementId(5)), Wall)
        Assert.That(moved.WallType.Name, [Is].EqualTo("外墙-200"))
        Assert.That(moved.WallType.Width / Mm, [Is].EqualTo(200).Within(0.001))
        Assert.That(CType(doc.GetElement(New ElementId(6)), Wall).WallType.Name, [Is].EqualTo("200"))
    End Sub
End Class
