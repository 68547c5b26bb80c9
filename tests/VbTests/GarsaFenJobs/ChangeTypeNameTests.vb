Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 添加名称后缀 (ChangeTypeName; no licence check): the selected components of the listed categories move to a
''' copy of their type named "type-suffix" (the suffix typed in ChangeTypeNameFrm); a copy of that name already there is
''' reused, and components of other categories keep their type.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ChangeTypeNameTests
    <Test>
    Public Sub ChangeTypeName_SelectedWallsMoveToACopyOfTheirTypeWithTheSuffixAndARunAgainReusesIt()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
                <Grid id="8" name="1" from="0,-1000,0" to="0,5000,0" bottom="0" top="3000"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        For Each wallId In {5, 6}
            ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(wallId), New ElementId(8)})
            Using window As New ModalFormDriver(Of ChangeTypeNameFrm)(
                Sub(f)
                    f.TextBox1.Text = "A"
                    f.Button1.PerformClick()
                End Sub), boxes As New MessageBoxWatcher()
                Assert.That(New ChangeTypeName().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                If window.Failure IsNot Nothing Then Throw window.Failure
                ' the grid is not of a listed category: counted as not changed
                Assert.That(boxes.Texts.Single(), Does.StartWith("已成功修改的构件个数：1" & vbCrLf & "未修改的构件个数：1"))
            End Using
        Next
        Dim copies = New FilteredElementCollector(doc).OfClass(GetType(WallType)).Where(Function(t) t.Name = "200-A").ToList()
        Assert.That(copies.Count, [Is].EqualTo(1))
        For Each id In {5, 6}
            Assert.That(CType(doc.GetElement(New ElementId(id)), Wall).WallType.Id, [Is].EqualTo(copies(0).Id))
        Next
        Assert.That(doc.GetElement(New ElementId(4)).Name, [Is].EqualTo("200"))
    End Sub
End Class
