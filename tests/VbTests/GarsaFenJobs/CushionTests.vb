Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 垫层 (BaseDC), behind its licence check: what the command runs once the check has passed (BaseDraw's
''' session, its window's Init), then the window's 手选布置 on a picked slab: a cushion type "DC-100" and, under the
''' slab, a cushion floor reaching 100 mm beyond its outline, shaped to the slab's underside.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class CushionTests
    <Test>
    Public Sub Cushion_APickedSlabGetsACushionReachingBeyondItsOutline()
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <FloorType id="7" name="筏板400" thickness="400"/>
                <Floor id="8" type="7" level="2" offset="0">
                    <Line from="0,0,0" to="4000,0,0"/><Line from="4000,0,0" to="4000,3000,0"/>
                    <Line from="4000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                </Floor>
            </Model>)
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        Dim data As New ExternalCommandData(ui)
        BaseDraw.m_revit = data
        BaseDraw.m_app = doc.Application
        BaseDraw.m_uiapp = ui
        BaseDraw.m_activeDoc = doc
        ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {New ElementId(8)})

        Dim form As New BaseDCForm()
        Using boxes As New MessageBoxWatcher()
            Try
                form.Init(doc, doc.Application)
                form.Show()
                CType(form.Controls.Find("BtnPick", True).Single(), Windows.Forms.Button).PerformClick()
            Finally
                form.Close()
            End Try
            Assert.That(boxes.Texts, [Is].Empty)
        End Using
        Dim cushion = New FilteredElementCollector(doc).OfClass(GetType(Floor)).Cast(Of Floor)().Where(Function(f) f.Id.IntegerValue <> 8).ToList()
        Assert.That(cushion.Select(Function(f) f.FloorType.Name), [Is].EqualTo({"DC-100"}))
        Dim box = cushion(0).BoundingBox(Nothing)
        Assert.That({box.Min.X, box.Min.Y, box.Max.X, box.Max.Y}.Select(Function(v) Math.Round(v / Mm)), [Is].EqualTo({-100, -100, 4100, 3100}))
        ' its shape follows the slab's underside
        Assert.That(cushion(0).SlabShapeEditor.SlabShapeVertices.Cast(Of SlabShapeVertex)().Select(Function(v) Math.Round(v.Position.Z / Mm)).Distinct(), [Is].EqualTo({-400}))
    End Sub
End Class
