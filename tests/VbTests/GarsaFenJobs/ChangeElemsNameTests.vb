Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 修改类型名 (ChangeElemsName; no licence check): the picked components are listed by type in its window
''' (ChangeElemsNameFrm); a new name typed for a type moves that type's picked components to a copy of it of that
''' name, and types left blank keep theirs.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class ChangeElemsNameTests
    <Test>
    Public Sub ChangeElemsName_PickedWallsOfARenamedTypeMoveToACopyOfThatName()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="200" width="200"/>
                <WallType id="3" name="300" width="300"/>
                <Wall id="5" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                <Wall id="6" type="4" baseLevel="2" baseOffset="0" height="3000"><Line from="0,2000,0" to="4000,2000,0"/></Wall>
                <Wall id="7" type="3" baseLevel="2" baseOffset="0" height="3000"><Line from="0,4000,0" to="4000,4000,0"/></Wall>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5), New ElementId(6), New ElementId(7))
        Using window As New ModalFormDriver(Of ChangeElemsNameFrm)(
            Sub(f)
                ' one row per type, in the order picked
                Assert.That(f.DgvTypes.Rows.Cast(Of DataGridViewRow)().Where(Function(r) Not r.IsNewRow).Select(Function(r) CStr(r.Cells(2).Value)), [Is].EqualTo({"200", "300"}))
                f.DgvTypes.Rows(0).Cells(3).Value = "外墙200"
                f.Button1.PerformClick()
            End Sub)
            Assert.That(New ChangeElemsName().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(window.Seen, [Is].True)
        End Using
        For Each id In {5, 6}
            Dim wall = CType(doc.GetElement(New ElementId(id)), Wall)
            Assert.That(wall.WallType.Name, [Is].EqualTo("外墙200"))
            Assert.That(wall.WallType.Width / Mm, [Is].EqualTo(200).Within(0.001))
        Next
        Assert.That(CType(doc.GetElement(New ElementId(7)), Wall).WallType.Name, [Is].EqualTo("300"))
        Assert.That(doc.GetElement(New ElementId(4)).Name, [Is].EqualTo("200"))
    End Sub
End Class
