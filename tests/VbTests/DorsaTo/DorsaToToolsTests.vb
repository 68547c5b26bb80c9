Imports System.Reflection
Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI

''' <summary>
''' 012 DorsaTo: 开洞 (AZOpenHole: openings where runs pass walls), 卫浴设备连接 (AZWYClass), 多选方量
''' (MultiSelectExecute) and 标注 (PipeCreateTaCmd). 开洞 and 卫浴设备连接 begin with the dongle check, which refuses
''' here; their tests run what the command runs once it has passed (its window and the window's pass).
''' </summary>
<TestFixture>
Public Class DorsaToToolsTests
    ''' <summary>A 200 mm wall along X from (0,0) to (4000,0), 3000 mm high, and a DN100 pipe crossing it square at
    ''' x = 2000, 1500 mm up.</summary>
    Private Shared Function WallAndPipe() As Document
        Return DorsaToMepTests.OpenModel(<Model version="2019">
                                             <Level id="2" name="F1" elevation="0"/>
                                             <WallType id="3" name="200" width="200"/>
                                             <Wall id="4" type="3" baseLevel="2" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                                             <Pipe id="5" level="2" from="2000,-1000,1500" to="2000,1000,1500" diameter="100">
                                                 <Param builtIn="RBS_PIPE_DIAMETER_PARAM" type="Length" value="100"/>
                                             </Pipe>
                                         </Model>, "Holes")
    End Function

    <Test>
    Public Sub APipeThroughAWallGetsARoundOpeningFamilyWithTheClearance()
        Dim doc = WallAndPipe()
        ' (the round wall opening family is the one the add-in ships in RFA\2019\套管)
        Dim ui As New UIApplication(doc.Application)
        ' what AZOpenHole runs once the dongle check has passed
        Dim frm As New DorsaTo.OpenFrm(ui)
        frm._exEvent = ExternalEvent.Create(New DorsaTo.ExecuteEventOpenHole())
        Using box As New MessageBoxWatcher()
            frm.Show()
            Application.DoEvents()
            ' the user box-selects the pipe (pipes, ducts and walls are ticked by the window) and 选择构件 runs
            ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {New ElementId(5)})
            frm.GetType().GetMethod("button1_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {frm, EventArgs.Empty})
            Application.DoEvents()
            Assert.That(box.Texts, [Is].Empty)
        End Using
        Assert.That(frm.IsDisposed, [Is].True, "the window closes after its pass")

        Dim holes = New FilteredElementCollector(doc).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList()
        Assert.That(holes.Count, [Is].EqualTo(1))
        Dim hole = holes(0)
        Assert.That(hole.Symbol.Family.Name, [Is].EqualTo("墙圆形开洞"))
        Assert.That(hole.Host.Id.IntegerValue, [Is].EqualTo(4))
        ' DN100 with the window's 100 mm clearance: a 300 mm hole, its bottom 150 mm under the pipe's axis, on the
        ' wall's face the pipe crosses
        Assert.That(hole.LookupParameter("直径").AsDouble() * 304.8, [Is].EqualTo(300).Within(0.001))
        Assert.That(hole.get_Parameter(BuiltInParameter.INSTANCE_ELEVATION_PARAM).AsDouble() * 304.8, [Is].EqualTo(1350).Within(0.001))
        Dim at = CType(hole.Location, LocationPoint).Point
        Assert.That(at.X * 304.8, [Is].EqualTo(2000).Within(0.001))
        Assert.That(Math.Abs(at.Y * 304.8), [Is].EqualTo(100).Within(0.001))
    End Sub

    <Test>
    Public Sub MultiSelectSumsThePickedBodiesByCategory()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <WallType id="3" name="200" width="200"/>
                                           <Wall id="4" type="3" baseLevel="2" height="3000"><Line from="0,0,0" to="4000,0,0"/></Wall>
                                           <FloorType id="5" name="120" thickness="120"/>
                                           <Floor id="6" type="5" level="2">
                                               <Line from="0,0,0" to="2000,0,0"/><Line from="2000,0,0" to="2000,3000,0"/>
                                               <Line from="2000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                                           </Floor>
                                       </Model>, "Volumes")
        Dim ui As New UIApplication(doc.Application)
        Dim rows As List(Of String) = Nothing
        DorsaToWiringTests.RunModeless(Of DorsaTo.MultiSelectForm)(New DorsaTo.MultiSelectExecute(), New ExternalCommandData(ui),
            Sub(frm)
                ' the user box-selects the wall and the floor
                ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {New ElementId(4), New ElementId(6)})
                DorsaToWiringTests.Click(frm, "btnSelect")
                Dim grid = CType(frm.Controls.Find("dgvResult", True).Single(), DataGridView)
                rows = grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value, Globalization.CultureInfo.InvariantCulture)))).ToList()
            End Sub)
        ' 4 m x 3 m x 0.2 m of wall, 2 m x 3 m x 0.12 m of floor
        Assert.That(rows, [Is].EqualTo({"Floors|1|0.72", "Walls|1|2.4", "合计|2|3.12"}))
        AZCommInit.CommInit.ProjecDBDispose(doc)
    End Sub

    ''' <summary>标注 opens 015 GarsaFen's pipe-tag window, whose handler (015's NewCommandEventCreateTag) tags the
    ''' box-selected runs; that handler names WPF's MessageBox, which Mono lacks, so the tagging itself does not run
    ''' here: the window's own check is what can be seen.</summary>
    <Test>
    Public Sub PipeTagWindowAsksForAFieldBeforeTagging()
        Dim doc = DorsaToMepTests.OpenModel(<Model version="2019">
                                                <Level id="2" name="F1" elevation="0"/>
                                                <Pipe id="6" level="2" from="0,0,3000" to="4000,0,3000" diameter="100"/>
                                            </Model>, "Tags")
        Dim ui As New UIApplication(doc.Application)
        Dim texts As List(Of String) = Nothing
        Using box As New MessageBoxWatcher()
            Assert.That(New DorsaTo.PipeCreateTaCmd().Execute(New ExternalCommandData(ui), "", Nothing), [Is].EqualTo(Result.Succeeded))
            Dim frm = OpenFormsNow().OfType(Of GarsaFen.PipeTagCreateFrm)().Single()
            Application.DoEvents()
            ' 管道 tab with no field ticked: 框选标注 asks for one and tags nothing
            For Each cb In {frm.cb_PipeSysType, frm.cb_PipeSize, frm.cb_PipeLevel, frm.cb_VerPipeSize, frm.cb_VerPipeSysType}
                cb.Checked = False
            Next
            ui.ActiveUIDocument.Selection.SetElementIds(New List(Of ElementId) From {New ElementId(6)})
            frm.btn_PickboxTag.PerformClick()
            Application.DoEvents()
            frm.Close()
            texts = box.Texts.ToList()
        End Using
        Assert.That(texts, [Is].EqualTo({"未选择标注参数，请选择标注参数！"}))
        Assert.That(New FilteredElementCollector(doc).OfClass(GetType(IndependentTag)).GetElementCount(), [Is].EqualTo(0))
    End Sub

    ''' <summary>Gives the fixture one outlet connector at the point (the stand-in's model file holds no family
    ''' connectors).</summary>
    Private Shared Sub GiveOutlet(fixture As FamilyInstance, at As XYZ)
        Const Hidden As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim manager = Activator.CreateInstance(GetType(ConnectorManager), Hidden, Nothing, New Object() {fixture}, Nothing)
        Dim origin As Func(Of XYZ) = Function() at
        Dim outlet = CType(Activator.CreateInstance(GetType(Connector), Hidden, Nothing, New Object() {fixture, 0, origin, ConnectorProfileType.Round}, Nothing), Connector)
        GetType(Connector).GetField("Flow", Hidden).SetValue(outlet, FlowDirectionType.Out)
        Dim list = GetType(ConnectorManager).GetField("List", Hidden).GetValue(manager)
        list.GetType().GetMethod("Add").Invoke(list, {outlet})
        Dim model = Activator.CreateInstance(GetType(MEPModel), Hidden, Nothing, New Object() {manager}, Nothing)
        GetType(FamilyInstance).GetProperty("MEPModel").SetValue(fixture, model)
    End Sub

    <Test>
    Public Sub AFixtureIsPipedDownAndAcrossToTheDrainWithElbows()
        ' a basin whose outlet is 1000 mm up, 500 mm off the end of a DN100 drain on the floor
        Dim doc = DorsaToMepTests.OpenModel(<Model version="2019">
                                                <Level id="2" name="F1" elevation="0"/>
                                                <Family id="3" name="洗脸盆" category="OST_PlumbingFixtures"><Symbol id="4" name="默认"/></Family>
                                                <FamilyInstance id="5" symbol="4" level="2" at="1000,500,1000"/>
                                                <Pipe id="6" level="2" from="1000,0,0" to="4000,0,0" diameter="100"/>
                                            </Model>, "Basin")
        Dim outletAt As New XYZ(1000 / 304.8, 500 / 304.8, 1000 / 304.8)
        GiveOutlet(CType(doc.GetElement(New ElementId(5)), FamilyInstance), outletAt)
        Dim ui As New UIApplication(doc.Application)
        ' what AZWYClass runs once the dongle check has passed: pass after pass until a pick is cancelled
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5), New ElementId(6))
        Using box As New MessageBoxWatcher()
            Dim frm As New DorsaTo.WYSBFrm(ui)
            frm.Show()
            Dim passes = 0
            While frm.IsStop = False AndAlso passes < 3
                frm.OperationElement()
                passes += 1
            End While
            Assert.That(passes, [Is].EqualTo(2), "the second pass is cancelled")
            Assert.That(frm.IsDisposed, [Is].True)
            Assert.That(box.Texts, [Is].Empty)
        End Using

        Dim added = DorsaToMepTests.Pipes(doc).Where(Function(p) p.Id.IntegerValue <> 6).ToList()
        Assert.That(added.Count, [Is].EqualTo(2))
        Dim below As New XYZ(1000 / 304.8, 500 / 304.8, 0)
        Dim down = added.Single(Function(p) DorsaToMepTests.Ends(p)(0).IsAlmostEqualTo(outletAt))
        Assert.That(DorsaToMepTests.Ends(down)(1).IsAlmostEqualTo(below), [Is].True, "straight down from the outlet to the drain's height")
        Dim across = added.Single(Function(p) p IsNot down)
        Dim acrossEnds = DorsaToMepTests.Ends(across)
        Assert.That({acrossEnds(0), acrossEnds(1)}.Any(Function(e) e.IsAlmostEqualTo(below)) AndAlso
                    {acrossEnds(0), acrossEnds(1)}.Any(Function(e) e.IsAlmostEqualTo(New XYZ(1000 / 304.8, 0, 0))), [Is].True, "across to the drain's end")
        ' an elbow at the foot of the drop and one where the run meets the drain
        Dim elbows = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_PipeFitting).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().
            Select(Function(f) CType(f.Location, LocationPoint).Point).ToList()
        Assert.That(elbows.Count, [Is].EqualTo(2))
        Assert.That(elbows.Any(Function(p) p.IsAlmostEqualTo(below)) AndAlso elbows.Any(Function(p) p.IsAlmostEqualTo(New XYZ(1000 / 304.8, 0, 0))), [Is].True)
    End Sub
End Class
