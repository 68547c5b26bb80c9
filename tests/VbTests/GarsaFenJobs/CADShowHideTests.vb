Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports VbTests.RevitModels

''' <summary>
''' 015's 图纸显示隐藏 (CADShowHide, no licence check): the command's window lists the drawings linked into the model under
''' their storeys; a click on a storey hides its drawings in the active view, and a second click shows them again.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class CADShowHideTests
    <Test>
    Public Sub CADShowHide_AClickOnAStoreyHidesItsDrawingAndASecondShowsIt()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <ViewFamilyType id="25" name="楼层平面" family="FloorPlan"/>
                <ViewPlan id="22" name="F1" level="2" type="25"/>
            </Model>)
        Dim ui As New UIApplication(doc.Application)
        Dim plan = CType(doc.GetElement(New ElementId(22)), View)
        ui.ActiveUIDocument.ActiveView = plan
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "cad-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(IO.Path.Combine(folder, "plan.dxf"),
                             String.Join(vbCrLf, {"0", "SECTION", "2", "ENTITIES", "0", "LINE", "8", "WALL", "10", "0", "20", "0", "30", "0",
                                                  "11", "1000", "21", "0", "31", "0", "0", "ENDSEC", "0", "EOF", ""}))
        Dim importId As ElementId = Nothing
        Change(doc, Sub() doc.Import(folder & "\plan.dxf", New DWGImportOptions(), plan, importId))
        Dim drawing = doc.GetElement(importId)

        Dim form As CADListForm = Nothing
        Using boxes As New MessageBoxWatcher()
            Try
                Assert.That(New CADShowHide().Execute(New ExternalCommandData(ui), "", New ElementSet()), [Is].EqualTo(Result.Succeeded))
                form = OpenFormsNow().OfType(Of CADListForm)().Single()
                Dim tree = CType(form.Controls.Find("TreeView1", True).Single(), Windows.Forms.TreeView)
                Assert.That(tree.Nodes.Cast(Of Windows.Forms.TreeNode)().Select(Function(n) n.Text & ":" & String.Join(",", n.Nodes.Cast(Of Windows.Forms.TreeNode)().Select(Function(c) c.Name))),
                            [Is].EqualTo({"F1:" & importId.ToString()}))
                form.ChangeStatu(tree.Nodes(0))
                Assert.That(drawing.IsHidden(plan), [Is].True)
                form.ChangeStatu(tree.Nodes(0))
                Assert.That(drawing.IsHidden(plan), [Is].False)
            Finally
                If form IsNot Nothing Then form.Close()
            End Try
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
    End Sub
End Class
