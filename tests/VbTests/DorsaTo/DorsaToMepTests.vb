Imports System.IO
Imports System.Reflection
Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI

''' <summary>
''' 012 DorsaTo, MEP modelling: 倒角 (AZChamfer), 管道/风管连接 (GDConnectPipe, FGConnectPipe), 智能避让 (ZNConnect),
''' 管线对齐 (AZAlignment) and 绘制立管 for ducts (AZDrawStandPipe). The commands begin with the dongle check, which
''' refuses here; the tests run what they run once it has passed (their window's work), on small models of runs.
''' </summary>
<TestFixture>
Public Class DorsaToMepTests
    ''' <summary>Opens the model in a new host session.</summary>
    Friend Shared Function OpenModel(model As XElement, name As String) As Document
        Dim folder As String = Path.Combine(Path.GetTempPath(), "dorsato-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        model.Save(Path.Combine(folder, name & ".rvt"))
        Dim app As New Autodesk.Revit.ApplicationServices.Application("2019")
        Dim ui As New UIApplication(app)
        Dim doc = app.OpenDocumentFile(Path.Combine(folder, name & ".rvt"))
        DorsaTo.PubModule.m_app = app
        DorsaTo.PubModule.m_doc = doc
        Return doc
    End Function

    Friend Shared Function Pipes(doc As Document) As List(Of Pipe)
        Return New FilteredElementCollector(doc).OfClass(GetType(Pipe)).Cast(Of Pipe)().ToList()
    End Function

    Friend Shared Function Ends(e As Element) As XYZ()
        Dim c = CType(e.Location, LocationCurve).Curve
        Return {c.GetEndPoint(0), c.GetEndPoint(1)}
    End Function

    ''' <summary>Two DN100 pipes meeting at a right angle at (2000, 0, 3000), joined by an elbow whose family has the
    ''' nominal radius 公称半径 (the stand-in's host-placed fittings carry no family parameters, so the test gives it
    ''' one).</summary>
    Private Shared Function Corner() As Document
        Dim doc = OpenModel(<Model version="2019">
                                <Level id="2" name="F1" elevation="0"/>
                                <Pipe id="5" level="2" from="0,0,3000" to="2000,0,3000" diameter="100">
                                    <Param builtIn="RBS_PIPE_DIAMETER_PARAM" type="Length" value="100"/>
                                </Pipe>
                                <Pipe id="6" level="2" from="2000,0,3000" to="2000,2000,3000" diameter="100">
                                    <Param builtIn="RBS_PIPE_DIAMETER_PARAM" type="Length" value="100"/>
                                </Pipe>
                            </Model>, "Corner")
        Using t As New Transaction(doc, "elbow")
            t.Start()
            Dim a = CType(doc.GetElement(New ElementId(5)), Pipe), b = CType(doc.GetElement(New ElementId(6)), Pipe)
            Dim elbow = doc.Create.NewElbowFitting(a.ConnectorManager.Connectors.Cast(Of Connector)().First(Function(c) c.Id = 1),
                                                   b.ConnectorManager.Connectors.Cast(Of Connector)().First(Function(c) c.Id = 0))
            GetType(Element).GetMethod("AddParameter", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(
                elbow, New Object() {"公称半径", StorageType.Double, ParameterType.Length, 50 / 304.8})
            t.Commit()
        End Using
        Return doc
    End Function

    <Test>
    Public Sub AChamferPutsADiagonalPipeBetweenTwoElbowsAsOneUndoStep()
        Dim doc = Corner()
        Dim undoBefore = UIFrameworkServices.QuickAccessToolBarService.collectUndoRedoItems(True).Count
        Dim a = doc.GetElement(New ElementId(5)), b = doc.GetElement(New ElementId(6))
        Dim cmd As New DorsaTo.AZChamfer()
        GetType(DorsaTo.AZChamfer).GetField("m_document", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(cmd, doc)
        Using box As New MessageBoxWatcher()
            Using frm As New DorsaTo.AZChamferForm()
                frm.Init()
                ' what 倒角 runs for one picked pair (IsOnly) once the dialog is closed with 500 mm
                Assert.That(frm.IsConnFine(a, b, True), [Is].True, String.Join(" | ", box.Texts))
                cmd.ConnetTwoPipe(frm, a, b, DorsaTo.AZChamferForm.IsOnly)
            End Using
            Assert.That(box.Texts, [Is].Empty)
        End Using

        ' the trial chamfer that measured the elbows is undone, and the chamfer is one undo step
        Dim undo = UIFrameworkServices.QuickAccessToolBarService.collectUndoRedoItems(True)
        Assert.That(undo.Count, [Is].EqualTo(undoBefore + 1))
        Assert.That(undo.Last(), [Is].EqualTo("倒角"))

        Dim runs = Pipes(doc)
        Assert.That(runs.Count, [Is].EqualTo(3))
        Dim diagonal = runs.Single(Function(p) p.Id.IntegerValue <> 5 AndAlso p.Id.IntegerValue <> 6)
        Dim d = Ends(diagonal)
        ' the diagonal runs from pipe 5 to pipe 6 at 45°, its ends equally far from the corner
        Dim knee As New XYZ(2000 / 304.8, 0, 3000 / 304.8)
        Assert.That(Math.Abs(d(0).Y) < 0.000001 OrElse Math.Abs(d(1).Y) < 0.000001, [Is].True)
        Assert.That(d(0).DistanceTo(knee), [Is].EqualTo(d(1).DistanceTo(knee)).Within(0.000001))
        Assert.That(Ends(a)(1).IsAlmostEqualTo(d(0)) OrElse Ends(a)(1).IsAlmostEqualTo(d(1)), [Is].True, "pipe 5 ends where the diagonal starts")
        Dim fittings = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_PipeFitting).ToElements()
        Assert.That(fittings.Count, [Is].EqualTo(2))

        ' one undo takes the whole chamfer back
        UIFrameworkServices.QuickAccessToolBarService.performMultipleUndoRedoOperations(True, 1)
        Assert.That(Pipes(doc).Count, [Is].EqualTo(2))
        Assert.That(Ends(a)(1).IsAlmostEqualTo(knee), [Is].True)
    End Sub

    ''' <summary>The fittings of the category.</summary>
    Private Shared Function Fittings(doc As Document, category As BuiltInCategory) As List(Of FamilyInstance)
        Return New FilteredElementCollector(doc).OfCategory(category).OfClass(GetType(FamilyInstance)).Cast(Of FamilyInstance)().ToList()
    End Function

    ''' <summary>The elements joined to the fitting's ports, by id.</summary>
    Private Shared Function JoinedTo(fitting As FamilyInstance) As List(Of Integer)
        Return fitting.MEPModel.ConnectorManager.Connectors.Cast(Of Connector)().
            SelectMany(Function(c) c.AllRefs.Cast(Of Connector)()).Select(Function(c) c.Owner.Id.IntegerValue).OrderBy(Function(i) i).ToList()
    End Function

    <Test>
    Public Sub PipeConnectionJoinsABranchToTheTwoPiecesOfAMainWithATee()
        ' 管道连接 (GDConnectPipe): the main's two pieces stop 100 mm short of the branch's line, the branch 200 mm short
        Dim doc = OpenModel(<Model version="2019">
                                <Level id="2" name="F1" elevation="0"/>
                                <Pipe id="5" level="2" from="0,0,3000" to="1900,0,3000" diameter="100"/>
                                <Pipe id="6" level="2" from="2100,0,3000" to="4000,0,3000" diameter="100"/>
                                <Pipe id="7" level="2" from="2000,200,3000" to="2000,2000,3000" diameter="50"/>
                            </Model>, "Tee")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5), New ElementId(6), New ElementId(7)})
        Using box As New MessageBoxWatcher()
            Using frm As New DorsaTo.GDConnectFrm(ui)
                frm.OperationElement()
            End Using
            Assert.That(box.Texts, [Is].Empty)
        End Using

        Dim tee = Fittings(doc, BuiltInCategory.OST_PipeFitting).Single()
        Assert.That(CType(tee.MEPModel, Mechanical.MechanicalFitting).PartType, [Is].EqualTo(PartType.Tee))
        Assert.That(JoinedTo(tee), [Is].EqualTo({5, 6, 7}))
        Dim knee As New XYZ(2000 / 304.8, 0, 3000 / 304.8)
        Assert.That(Ends(doc.GetElement(New ElementId(5)))(1).IsAlmostEqualTo(knee), [Is].True)
        Assert.That(Ends(doc.GetElement(New ElementId(6)))(0).IsAlmostEqualTo(knee), [Is].True)
        Assert.That(Ends(doc.GetElement(New ElementId(7)))(0).IsAlmostEqualTo(knee), [Is].True)
    End Sub

    <Test>
    Public Sub DuctConnectionSplitsTwoCrossingDuctsIntoACross()
        ' 风管连接 (FGConnectPipe): two ducts cross at (2000, 0, 3000)
        Dim doc = OpenModel(<Model version="2019">
                                <Level id="2" name="F1" elevation="0"/>
                                <Duct id="5" level="2" from="0,0,3000" to="4000,0,3000" width="400" height="200"/>
                                <Duct id="6" level="2" from="2000,-2000,3000" to="2000,2000,3000" width="300" height="200"/>
                            </Model>, "Cross")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5), New ElementId(6)})
        Using box As New MessageBoxWatcher()
            Using frm As New DorsaTo.FGConnectFrm(ui)
                frm.OperationElement()
            End Using
            Assert.That(box.Texts, [Is].Empty)
        End Using

        Dim ducts = New FilteredElementCollector(doc).OfClass(GetType(Mechanical.Duct)).ToElements()
        Assert.That(ducts.Count, [Is].EqualTo(4))
        Dim cross = Fittings(doc, BuiltInCategory.OST_DuctFitting).Single()
        Assert.That(CType(cross.MEPModel, Mechanical.MechanicalFitting).PartType, [Is].EqualTo(PartType.Cross))
        Assert.That(JoinedTo(cross), [Is].EqualTo(ducts.Select(Function(d) d.Id.IntegerValue).OrderBy(Function(i) i).ToList()))
        ' each piece runs from the cross to one of the four old ends, 2000 mm away
        Dim knee As New XYZ(2000 / 304.8, 0, 3000 / 304.8)
        Assert.That(ducts.All(Function(d) Ends(d).Any(Function(p) p.IsAlmostEqualTo(knee))), [Is].True)
        Assert.That(ducts.Select(Function(d) Math.Round(Ends(d).Max(Function(p) p.DistanceTo(knee)) * 304.8)).Distinct(), [Is].EqualTo({2000}))
    End Sub

    <Test>
    Public Sub SmartAvoidanceBendsARunOverTheRunItCrosses()
        ' 智能避让 (ZNConnect, NoopsycheFrm): two DN100 pipes cross at (2000, 0, 3000); 1000 mm up, 300 mm safety distance
        Dim doc = OpenModel(<Model version="2019">
                                <Level id="2" name="F1" elevation="0"/>
                                <Pipe id="5" level="2" from="0,0,3000" to="4000,0,3000" diameter="100"/>
                                <Pipe id="6" level="2" from="2000,-2000,3000" to="2000,2000,3000" diameter="100"/>
                            </Model>, "Clash")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5), New ElementId(6)})
        Using frm As New DorsaTo.NoopsycheFrm(ui)
            frm.OperationElement()
        End Using

        Dim mm = Function(v As Double) Math.Round(v * 304.8)
        Dim runs = Pipes(doc)
        ' pipe 6 stays; pipe 5 now rises before the crossing, passes it 1000 mm higher and comes down after it
        Assert.That(Ends(doc.GetElement(New ElementId(6))).Select(Function(p) mm(p.Z)), [Is].EqualTo({3000, 3000}))
        Dim over = runs.Where(Function(p) Ends(p).All(Function(q) mm(q.Z) = 4000)).ToList()
        Assert.That(over.Count, [Is].EqualTo(1))
        Dim xs = Ends(over(0)).Select(Function(q) mm(q.X)).OrderBy(Function(x) x).ToList()
        Assert.That(xs(0), [Is].LessThan(2000))
        Assert.That(xs(1), [Is].GreaterThan(2000))
        ' nothing else is left at the old height across the crossing
        Assert.That(runs.Where(Function(p) p.Id.IntegerValue <> 6 AndAlso Ends(p).All(Function(q) mm(q.Z) = 3000)).
            All(Function(p) Ends(p).All(Function(q) mm(q.X) <= 1700) OrElse Ends(p).All(Function(q) mm(q.X) >= 2300)), [Is].True)
    End Sub

    <Test>
    Public Sub AlignmentMovesTheFramedRunsLevelWithTheFirstRunsBottom()
        ' 管线对齐 (AZAlignment, AligFrm): bottoms lined up with pipe 5 (DN100 at 3000: bottom 2950); the riser stays
        Dim doc = OpenModel(<Model version="2019">
                                <Level id="2" name="F1" elevation="0"/>
                                <Pipe id="5" level="2" from="0,0,3000" to="4000,0,3000" diameter="100"/>
                                <Duct id="6" level="2" from="0,1000,3500" to="4000,1000,3500" width="400" height="200"/>
                                <Pipe id="7" level="2" from="0,2000,0" to="0,2000,3000" diameter="50"/>
                            </Model>, "Align")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5))
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(6), New ElementId(7)})
        Using frm As New DorsaTo.AligFrm()
            frm.AligFrmInit(ui)
            frm.eventHandler = ExternalEvent.Create(New DorsaTo.ExecuteEventLevelAlig())
            frm.Show()
            CType(frm.Controls.Find("rbBottom", True).Single(), RadioButton).Checked = True
            CType(frm.Controls.Find("btnAlign", True).Single(), Button).PerformClick()
            Application.DoEvents()
        End Using

        Dim mm = Function(v As Double) Math.Round(v * 304.8)
        Assert.That(Ends(doc.GetElement(New ElementId(6))).Select(Function(p) mm(p.Z)), [Is].EqualTo({3050, 3050}))
        Assert.That(Ends(doc.GetElement(New ElementId(6))).Select(Function(p) mm(p.Y)), [Is].EqualTo({1000, 1000}))
        Assert.That(Ends(doc.GetElement(New ElementId(7))).Select(Function(p) mm(p.Z)), [Is].EqualTo({0, 3000}))
        Assert.That(Ends(doc.GetElement(New ElementId(5))).Select(Function(p) mm(p.Z)), [Is].EqualTo({3000, 3000}))
    End Sub

    <Test>
    Public Sub ARiserTakesThePickedDuctsSizeFromTheBottomToTheTopLevel()
        ' 绘制立管 for ducts (AZDrawStandPipe, DrawForm): F1 + 100 mm up to F2 - 200 mm, at (1000, 1000)
        Dim doc = OpenModel(<Model version="2019">
                                <Level id="2" name="F1" elevation="0"/>
                                <Level id="3" name="F2" elevation="3000"/>
                                <Duct id="5" level="2" from="0,0,2700" to="4000,0,2700" width="400" height="200"/>
                            </Model>, "Riser")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5))
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(1000 / 304.8, 1000 / 304.8, 0))
        Using frm As New DorsaTo.DrawForm(ui)
            frm.Show()
            Application.DoEvents()
            CType(frm.Controls.Find("txtBottom", True).Single(), TextBox).Text = "100"
            CType(frm.Controls.Find("txtTop", True).Single(), TextBox).Text = "-200"
            CType(frm.Controls.Find("btnDraw", True).Single(), Button).PerformClick()
            Application.DoEvents()
        End Using

        Dim mm = Function(v As Double) Math.Round(v * 304.8)
        Dim riser = CType(New FilteredElementCollector(doc).OfClass(GetType(Mechanical.Duct)).ToElements().Single(Function(d) d.Id.IntegerValue <> 5), MEPCurve)
        Assert.That(Ends(riser).Select(Function(p) mm(p.Z)), [Is].EqualTo({100, 2800}))
        Assert.That(Ends(riser).Select(Function(p) mm(p.X) & "," & mm(p.Y)).Distinct(), [Is].EqualTo({"1000,1000"}))
        Assert.That({mm(riser.Width), mm(riser.Height)}, [Is].EqualTo({400, 200}))
    End Sub

    <Test>
    Public Sub PipeConnectionMergesTwoCollinearPipesOfOneSize()
        ' 管道连接 of two pieces of one line and size: no transition is needed, so they become one pipe
        Dim doc = OpenModel(<Model version="2019">
                                <Level id="2" name="F1" elevation="0"/>
                                <Pipe id="5" level="2" from="0,0,3000" to="1900,0,3000" diameter="100"/>
                                <Pipe id="6" level="2" from="2100,0,3000" to="4000,0,3000" diameter="100"/>
                            </Model>, "Merge")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5), New ElementId(6)})
        Using frm As New DorsaTo.GDConnectFrm(ui)
            frm.OperationElement()
        End Using

        Dim mm = Function(v As Double) Math.Round(v * 304.8)
        Assert.That(Pipes(doc).Select(Function(p) p.Id.IntegerValue), [Is].EqualTo({5}))
        Assert.That(Ends(doc.GetElement(New ElementId(5))).Select(Function(p) mm(p.X)).OrderBy(Function(x) x), [Is].EqualTo({0, 4000}))
        Assert.That(Fittings(doc, BuiltInCategory.OST_PipeFitting), [Is].Empty)
    End Sub
End Class
