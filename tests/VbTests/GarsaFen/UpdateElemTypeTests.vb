Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 构件更换 (UpdateElemType), behind its licence check: what the command runs once 按类型更换 is chosen: the
''' elements of the reference type are handed to its type window (SelectChangedFrm), which lists the category's types
''' and, with one chosen and 确定 pressed, gives those elements that type.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class UpdateElemTypeTests
    <Test>
    Public Sub UpdateElemType_TheElementsOfTheTypeTakeTheChosenType()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="200" width="200"/>
                <WallType id="3" name="300" width="300"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
                <Wall id="7" type="3" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="4000,4000,0"/></Wall>
            </Model>)
        Dim type = CType(doc.GetElement(New ElementId(4)), ElementType)
        Dim elems As New List(Of Element) From {doc.GetElement(New ElementId(5)), doc.GetElement(New ElementId(6))}
        Using window As New ModalFormDriver(Of SelectChangedFrm)(
            Sub(f)
                Assert.That(f.ListBox1.Items.Count, [Is].EqualTo(2))
                Assert.That(f.ListBox1.SelectedItem.ToString(), Does.EndWith(": 200"))
                f.ListBox1.SelectedIndex = f.ListBox1.Items.Cast(Of Object)().ToList().FindIndex(Function(i) i.ToString().EndsWith(": 300"))
                f.Button1.PerformClick()
            End Sub)
            Dim frm1 As New SelectChangedFrm
            frm1.init(type, doc, elems)
            Assert.That(frm1.ShowDialog(), [Is].EqualTo(DialogResult.OK))
            If window.Failure IsNot Nothing Then Throw window.Failure
        End Using
        For Each id In {5, 6}
            Assert.That(CType(doc.GetElement(New ElementId(id)), Wall).WallType.Name, [Is].EqualTo("300"))
        Next
    End Sub
End Class
