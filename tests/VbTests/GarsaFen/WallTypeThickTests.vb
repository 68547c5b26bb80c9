Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 墙类型厚度管理 (WallTypeThickManage; the command has no licence check): its window lists the wall types
''' with their thickness, and a thickness typed in becomes the type's width through the add-in's external event.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class WallTypeThickTests
    <Test>
    Public Sub WallTypeThick_ATypedThicknessBecomesTheTypesWidth()
        Dim doc = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="砖墙200" width="200"/>
                <WallType id="5" name="砼墙300" width="300"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        RevitDevHelper.ExterEventHandler.Register()
        Dim form As New WallTypeThickManageForm(doc)
        form.Show()
        Try
            Dim rows = form.TypeGrid.Rows.Cast(Of DataGridViewRow)().ToDictionary(Function(r) r.Cells(1).Value.ToString(), Function(r) r)
            Assert.That(rows.Keys, [Is].EquivalentTo({"砖墙200", "砼墙300"}))
            Assert.That(rows("砼墙300").Cells(2).Value, [Is].EqualTo("300"))
            Using boxes As New MessageBoxWatcher()
                rows("砖墙200").Cells(2).Value = "240"
                Assert.That(boxes.Texts, [Is].Empty)
            End Using
        Finally
            form.Close()
            form.Dispose()
        End Try
        Assert.That(CType(doc.GetElement(New ElementId(4)), WallType).Width / Mm, [Is].EqualTo(240).Within(0.001))
        Assert.That(CType(doc.GetElement(New ElementId(5)), WallType).Width / Mm, [Is].EqualTo(300).Within(0.001))
    End Sub
End Class
