Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports GarsaFen
Imports NUnit.Framework
Imports RevitLibIxreVik
Imports VbTests.RevitModels

''' <summary>
''' 015's 砖模 (BaseZM), behind its licence check: what the command runs once the check has passed (BaseDraw's
''' session, its window's Init), then the window's 手选布置 on a picked pad footing: a wall type "ZM-100" and brick
''' formwork walls around the footing, their inner faces on its sides, as high as the footing.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class BrickFormworkTests
    <Test>
    Public Sub BrickFormwork_APickedFootingGetsWallsAroundItsSides()
        ' (the footing's level parameter as the host's Chinese interface names it, which the job reads by name)
        Dim doc As Document = Open(
            <Model version="2019">
                <Level id="2" name="F1" elevation="0"/>
                <WallType id="4" name="常规-200mm" width="200"/>
                <Family id="9" name="独立基础" category="OST_StructuralFoundation">
                    <Symbol id="10" name="J-1">
                        <Param name="b" type="Length" value="2000"/><Param name="h" type="Length" value="1500"/><Param name="H" type="Length" value="600"/>
                    </Symbol>
                </Family>
                <FamilyInstance id="11" symbol="10" level="2" at="0,0,-600" rotation="0"><Param name="标高" type="ElementId" value="2"/></FamilyInstance>
            </Model>)
        ShippedPropertyClasses(doc)
        Dim ui As New UIApplication(doc.Application)
        FuncIxreVik.PubModule.doc = doc
        BaseDraw.m_revit = New ExternalCommandData(ui)
        BaseDraw.m_app = doc.Application
        BaseDraw.m_uiapp = ui
        BaseDraw.m_activeDoc = doc
        ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {New ElementId(11)})

        Dim form As New BaseZMForm()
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
        Dim walls = New FilteredElementCollector(doc).OfClass(GetType(Wall)).Cast(Of Wall)().ToList()
        Assert.That(walls.Select(Function(w) w.WallType.Name).Distinct(), [Is].EqualTo({"ZM-100"}))
        ' the 2 x 1.5 m footing stands 600 mm under F1: 100 mm walls outside its four sides, as high as it
        Assert.That(walls.Select(Function(w)
                                     Dim b = w.BoundingBox(Nothing)
                                     Return String.Join(",", {b.Min.X, b.Min.Y, b.Min.Z, b.Max.X, b.Max.Y, b.Max.Z}.Select(Function(v) Math.Round(v / Mm)))
                                 End Function), [Is].EquivalentTo(
                    {"-1050,750,-600,1050,850,0", "1000,-800,-600,1100,800,0", "-1050,-850,-600,1050,-750,0", "-1100,-800,-600,-1000,800,0"}))
    End Sub
End Class
