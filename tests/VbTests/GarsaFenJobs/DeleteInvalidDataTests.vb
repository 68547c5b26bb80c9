Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 删除无效数据 (DeleteInvalidData; no licence check): its window (DeleteElemForm) deletes the element whose
''' id is typed in; the rest of the model stays.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class DeleteInvalidDataTests
    <Test>
    Public Sub DeleteInvalidData_TheElementOfTheTypedIdIsDeleted()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="200" width="200"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        Using window As New ModalFormDriver(Of DeleteElemForm)(
            Sub(f)
                f.TextBox1.Text = "6"
                f.Button1.PerformClick()
            End Sub)
            Assert.That(New DeleteInvalidData().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen, [Is].True)
        End Using
        Assert.That(doc.GetElement(New ElementId(6)), [Is].Null)
        Assert.That(doc.GetElement(New ElementId(5)), [Is].Not.Null)
    End Sub
End Class
