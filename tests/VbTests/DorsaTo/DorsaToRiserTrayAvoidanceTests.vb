Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.DB.Electrical
Imports Autodesk.Revit.DB.Plumbing
Imports Autodesk.Revit.UI

''' <summary>
''' 012 DorsaTo, MEP modelling: 绘制立管 for pipes (AZDrawGDPipe, DrawGDForm), 桥架连接 (QJConnectPipe, QJConnectFrm)
''' and 手动避让 (SDConnect, ManualFrm). The commands begin with the dongle check, which refuses here; the tests run
''' what they run once it has passed (their window's work), on small models of runs and MEP types.
''' </summary>
<TestFixture>
Public Class DorsaToRiserTrayAvoidanceTests
    Private Shared Function Mm(v As Double) As Double
        Return Math.Round(v * 304.8)
    End Function

    <Test>
    Public Sub APipeRiserRunsBetweenTheLevelsAndAddsItsSizeToThePipeTypesSegment()
        ' 绘制立管 (pipes), its window opened as AZDrawGDPipe opens it past its check (modal, in a plan view): DN50 typed
        ' (the window's default), F1 + 100 mm up to F2 - 200 mm, at (1000, 1000)
        Dim doc = DorsaToMepTests.OpenModel(<Model version="2019">
                                                <Level id="2" name="F1" elevation="0"/>
                                                <Level id="3" name="F2" elevation="3000"/>
                                                <ViewFamilyType id="4" name="楼层平面" family="FloorPlan"/>
                                                <ViewPlan id="5" name="F1" level="2" type="4"/>
                                                <ViewPlan id="6" name="F2" level="3" type="4"/>
                                                <PipeSegment id="7" name="PVC-U">
                                                    <Size nominal="100" inner="97" outer="103"/>
                                                </PipeSegment>
                                                <PipingSystemType id="8" name="家用冷水"/>
                                                <PipeType id="9" name="标准" segment="7" minSize="100" maxSize="100"/>
                                            </Model>, "PipeRiser")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(5)), View)
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(1000 / 304.8, 1000 / 304.8, 0))
        Using drive As New ModalFormDriver(Of DorsaTo.DrawGDForm)(Sub(shown)
                                                                       CType(shown.Controls.Find("txtBottom", True).Single(), TextBox).Text = "100"
                                                                       CType(shown.Controls.Find("txtTop", True).Single(), TextBox).Text = "-200"
                                                                       CType(shown.Controls.Find("btnDraw", True).Single(), Button).PerformClick()
                                                                   End Sub),
              frm As New DorsaTo.DrawGDForm(ui)
            frm.ShowDialog()
            If drive.Failure IsNot Nothing Then Throw drive.Failure
        End Using

        Dim riser = New FilteredElementCollector(doc).OfClass(GetType(Pipe)).Cast(Of Pipe)().Single()
        Dim ends = DorsaToMepTests.Ends(riser)
        Assert.That(ends.Select(Function(p) Mm(p.Z)), [Is].EqualTo({100, 2800}))
        Assert.That(ends.Select(Function(p) Mm(p.X) & "," & Mm(p.Y)).Distinct(), [Is].EqualTo({"1000,1000"}))
        Assert.That(Mm(riser.Diameter), [Is].EqualTo(50))
        Assert.That(riser.GetTypeId().IntegerValue, [Is].EqualTo(9))
        ' the pipe type's segment now holds DN50 too, and its rule reaches down to it
        Dim segment = CType(doc.GetElement(New ElementId(7)), PipeSegment)
        Assert.That(segment.GetSizes().Select(Function(s) Mm(s.NominalDiameter)).OrderBy(Function(d) d), [Is].EqualTo({50, 100}))
        Dim rule = CType(doc.GetElement(New ElementId(9)), PipeType).RoutingPreferenceManager.GetRule(RoutingPreferenceRuleGroupType.Segments, 0)
        Assert.That(Mm(CType(rule.GetCriterion(0), PrimarySizeCriterion).MinimumSize), [Is].EqualTo(50))
    End Sub

    <Test>
    Public Sub ARiserPassingThroughAPipesEndTakesThePipeAsTheTeesBranch()
        ' 绘制立管 (pipes) as above, at (1000, 1000), where a DN50 pipe at 1500 mm ends: the riser runs on past it
        Dim doc = DorsaToMepTests.OpenModel(<Model version="2019">
                                                <Level id="2" name="F1" elevation="0"/>
                                                <Level id="3" name="F2" elevation="3000"/>
                                                <ViewFamilyType id="4" name="楼层平面" family="FloorPlan"/>
                                                <ViewPlan id="5" name="F1" level="2" type="4"/>
                                                <ViewPlan id="6" name="F2" level="3" type="4"/>
                                                <PipeSegment id="7" name="PVC-U">
                                                    <Size nominal="50" inner="47" outer="53"/>
                                                </PipeSegment>
                                                <PipingSystemType id="8" name="家用冷水"/>
                                                <PipeType id="9" name="标准" segment="7" minSize="50" maxSize="50"/>
                                                <Pipe id="10" level="2" from="0,1000,1500" to="1000,1000,1500" diameter="50"/>
                                            </Model>, "PipeRiserTee")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(5)), View)
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(1000 / 304.8, 1000 / 304.8, 0))
        Using drive As New ModalFormDriver(Of DorsaTo.DrawGDForm)(Sub(shown)
                                                                       CType(shown.Controls.Find("txtBottom", True).Single(), TextBox).Text = "100"
                                                                       CType(shown.Controls.Find("txtTop", True).Single(), TextBox).Text = "-200"
                                                                       CType(shown.Controls.Find("btnDraw", True).Single(), Button).PerformClick()
                                                                   End Sub),
              frm As New DorsaTo.DrawGDForm(ui)
            frm.ShowDialog()
            If drive.Failure IsNot Nothing Then Throw drive.Failure
        End Using

        ' the riser's two pieces are the tee's run (its first two ends) and the pipe its branch (the third)
        Dim tee = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_PipeFitting).OfClass(GetType(FamilyInstance)).
            Cast(Of FamilyInstance)().Single()
        Dim joined = tee.MEPModel.ConnectorManager.Connectors.Cast(Of Connector)().
            Select(Function(c) c.AllRefs.Cast(Of Connector)().Single().Owner.Id.IntegerValue).ToList()
        Assert.That(joined.Count, [Is].EqualTo(3))
        Assert.That(joined(2), [Is].EqualTo(10))
    End Sub

    <Test>
    Public Sub TrayConnectionJoinsABranchTrayToTheMainTrayWithATee()
        ' 桥架连接: the branch stops 300 mm short of the main tray, which runs past the meeting point on both sides
        Dim doc = DorsaToMepTests.OpenModel(<Model version="2019">
                                                <Level id="2" name="F1" elevation="0"/>
                                                <CableTrayType id="3" name="梯级式电缆桥架"/>
                                                <CableTray id="5" type="3" level="2" from="0,0,3000" to="4000,0,3000" width="200" height="100"/>
                                                <CableTray id="6" type="3" level="2" from="2000,300,3000" to="2000,2000,3000" width="200" height="100"/>
                                            </Model>, "TrayTee")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(5), New ElementId(6)})
        Using box As New MessageBoxWatcher()
            Using frm As New DorsaTo.QJConnectFrm(ui)
                frm.OperationElement()
            End Using
            Assert.That(box.Texts, [Is].Empty)
        End Using

        Dim trays = New FilteredElementCollector(doc).OfClass(GetType(CableTray)).ToElements()
        Assert.That(trays.Count, [Is].EqualTo(3))
        Dim tee = New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_CableTrayFitting).OfClass(GetType(FamilyInstance)).
            Cast(Of FamilyInstance)().Single()
        Dim joined = tee.MEPModel.ConnectorManager.Connectors.Cast(Of Connector)().
            SelectMany(Function(c) c.AllRefs.Cast(Of Connector)()).Select(Function(c) c.Owner.Id.IntegerValue).OrderBy(Function(i) i).ToList()
        Assert.That(joined, [Is].EqualTo(trays.Select(Function(t) t.Id.IntegerValue).OrderBy(Function(i) i).ToList()))
        ' every piece reaches the meeting point (2000, 0, 3000)
        Dim knee As New XYZ(2000 / 304.8, 0, 3000 / 304.8)
        Assert.That(trays.All(Function(t) DorsaToMepTests.Ends(t).Any(Function(p) p.IsAlmostEqualTo(knee))), [Is].True)
    End Sub

    <Test>
    Public Sub ManualAvoidanceLiftsThePipeAtThePickedPointAsOneUndoStep()
        ' 手动避让 (window defaults: one side, 1000 mm up, 90°): the pipe is picked at (2000, 0) and on its side at (3000, 0)
        Dim doc = DorsaToMepTests.OpenModel(<Model version="2019">
                                                <Level id="2" name="F1" elevation="0"/>
                                                <Pipe id="5" level="2" from="0,0,3000" to="4000,0,3000" diameter="100"/>
                                            </Model>, "Manual")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueueClicks({New ElementId(5), New ElementId(5)},
                                                  {New XYZ(2000 / 304.8, 0, 3000 / 304.8), New XYZ(3000 / 304.8, 0, 3000 / 304.8)})
        Using frm As New DorsaTo.ManualFrm(ui)
            frm.Show()
            frm.OperationElement()
            Assert.That(CType(frm.Controls.Find("btnRepeal", True).Single(), Control).Text, [Is].EqualTo("撤销(1)"))
        End Using

        ' the part beyond the picked point rises 1000 mm at it, square to the pipe, and runs on at 4000
        Dim pieces = DorsaToMepTests.Pipes(doc).Select(Function(p) String.Join(" ", DorsaToMepTests.Ends(p).
            Select(Function(q) Mm(q.X) & "," & Mm(q.Y) & "," & Mm(q.Z)).OrderBy(Function(t) t))).OrderBy(Function(t) t).ToList()
        Assert.That(pieces, [Is].EqualTo({"0,0,3000 2000,0,3000", "2000,0,3000 2000,0,4000", "2000,0,4000 4000,0,4000"}))
        Assert.That(New FilteredElementCollector(doc).OfCategory(BuiltInCategory.OST_PipeFitting).ToElements().Count, [Is].EqualTo(2))
    End Sub
End Class
