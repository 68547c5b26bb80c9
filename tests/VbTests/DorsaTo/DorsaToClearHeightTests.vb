Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI

''' <summary>
''' 012 DorsaTo, clear-height analysis: 区域净高分析 (RegionHeightAnalysisForm), 房间净高分析 (RoomHeightAnalysisForm)
''' and 净高分析报告 (ClearHeightReport). The commands begin with the dongle check, which refuses here; the tests run what
''' they run once it has passed: the analysis window RegionHeightAnalysisFrm and the report window EntityHeightSettingForm.
''' </summary>
<TestFixture>
Public Class DorsaToClearHeightTests
    ''' <summary>F1 (0) and F2 (3000) with 120 mm slabs; an office (0-6000) and a corridor (6000-9000) on F1. Under F2: a
    ''' 300x600 beam at 3000 (underside 2400) and a DN100 pipe at 2000 (1950) over the office, a 400x200 duct at 2800
    ''' (2700) over the corridor.</summary>
    Private Shared Function Storey(name As String) As Document
        Dim doc = DorsaToMepTests.OpenModel(<Model version="2019">
                                                <Level id="2" name="F1" elevation="0"/>
                                                <Level id="3" name="F2" elevation="3000"/>
                                                <ViewFamilyType id="4" name="楼层平面" family="FloorPlan"/>
                                                <ViewPlan id="5" name="F1" level="2" type="4"/>
                                                <FloorType id="6" name="120" thickness="120"/>
                                                <Floor id="7" type="6" level="2" offset="0">
                                                    <Line from="0,0,0" to="9000,0,0"/><Line from="9000,0,0" to="9000,6000,0"/>
                                                    <Line from="9000,6000,0" to="0,6000,0"/><Line from="0,6000,0" to="0,0,0"/>
                                                </Floor>
                                                <Floor id="8" type="6" level="3" offset="0">
                                                    <Line from="0,0,3000" to="9000,0,3000"/><Line from="9000,0,3000" to="9000,6000,3000"/>
                                                    <Line from="9000,6000,3000" to="0,6000,3000"/><Line from="0,6000,3000" to="0,0,3000"/>
                                                </Floor>
                                                <Family id="9" name="混凝土梁" category="OST_StructuralFraming">
                                                    <Symbol id="10" name="300x600">
                                                        <Param name="b" type="Length" value="300"/><Param name="h" type="Length" value="600"/>
                                                    </Symbol>
                                                </Family>
                                                <Beam id="11" symbol="10" level="3" from="500,3000,3000" to="5500,3000,3000"/>
                                                <Pipe id="12" level="2" from="1000,1000,2000" to="5000,1000,2000" diameter="100"/>
                                                <Duct id="13" level="2" from="6500,1000,2800" to="8500,1000,2800" width="400" height="200"/>
                                                <Room id="14" name="办公室" number="101" level="2">
                                                    <Line from="0,0,0" to="6000,0,0"/><Line from="6000,0,0" to="6000,6000,0"/>
                                                    <Line from="6000,6000,0" to="0,6000,0"/><Line from="0,6000,0" to="0,0,0"/>
                                                </Room>
                                                <Room id="15" name="走廊" number="102" level="2">
                                                    <Line from="6000,0,0" to="9000,0,0"/><Line from="9000,0,0" to="9000,6000,0"/>
                                                    <Line from="9000,6000,0" to="6000,6000,0"/><Line from="6000,6000,0" to="6000,0,0"/>
                                                </Room>
                                            </Model>, name)
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.ActiveView = CType(doc.GetElement(New ElementId(5)), View)
        Return doc
    End Function

    ''' <summary>Opens the analysis window on the plan, analyses with the required height and closes the report it opens
    ''' (which keeps its rows in the session's settings); the rows of the analysis. A region's corners are the points the
    ''' user clicks.</summary>
    Private Shared Function Analyse(doc As Document, isRegion As Boolean, required As String, ParamArray corners As XYZ()) As List(Of DorsaTo.EntityHeightSettingForm.ClearHeightData)
        Dim ui = New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePoints(corners)
        Using frm As New DorsaTo.RegionHeightAnalysisFrm()
            frm.IsRegionAnalysis = isRegion
            frm.doc = doc
            frm.uidoc = ui.ActiveUIDocument
            frm.Show()
            CType(frm.Controls.Find("txtClearHeight", True).Single(), TextBox).Text = required
            CType(frm.Controls.Find("btnAnalysis", True).Single(), Button).PerformClick()
            Application.DoEvents()
            For Each reportForm In OpenFormsNow().OfType(Of DorsaTo.EntityHeightSettingForm)().ToList()
                reportForm.Close()
            Next
        End Using
        Return DorsaTo.RegionHeightAnalysisFrm.hisRegionReportData(0)
    End Function

    Private Shared Function Rows(data As List(Of DorsaTo.EntityHeightSettingForm.ClearHeightData)) As String()
        Return data.OrderBy(Function(r) r.ID).Select(Function(r) String.Format("{0} {1} {2} {3}/{4} +{5}", r.RegionName, r.ID, r.ComponentType,
                                                                               r.ClearHeight, r.ClearHeightExpectation, r.AdjusemengtValue)).ToArray()
    End Function

    <Test>
    Public Sub RoomAnalysisListsTheComponentsLowerThanEachRoomsRequiredHeight()
        ' 房间净高分析: 2200 typed, the corridor asks for 2800 by name; the beam (2400) and the slab above (2880) pass
        Dim doc = Storey("RoomClearHeight")
        DorsaTo.RegionHeightAnalysisFrm.ClearHightSet.ClearHightRoomSetting("走廊") = 2800
        Try
            Dim data = Analyse(doc, False, "2200")
            Assert.That(Rows(data), [Is].EqualTo({"办公室 12 管道 1950/2200 +250", "走廊 13 风管 2700/2800 +100"}))
        Finally
            DorsaTo.RegionHeightAnalysisFrm.ClearHightSet.ClearHightRoomSetting.Remove("走廊")
        End Try
    End Sub

    <Test>
    Public Sub RegionAnalysisMeasuresWhatIsOverTheDrawnRegionOnly()
        ' 区域净高分析: the region drawn over x 0-3000 at 2900 takes the pipe, the beam and the slab above, not the duct
        ' beyond it nor the slab the storey stands on
        Dim doc = Storey("RegionClearHeight")
        Dim data = Analyse(doc, True, "2900", New XYZ(0, 0, 0), New XYZ(3000 / 304.8, 0, 0), New XYZ(3000 / 304.8, 6000 / 304.8, 0), New XYZ(0, 6000 / 304.8, 0))
        Assert.That(Rows(data), [Is].EqualTo({"区域1 8 楼板 2880/2900 +20", "区域1 11 结构框架 2400/2900 +500", "区域1 12 管道 1950/2900 +950"}))
    End Sub

    <Test>
    Public Sub TheReportShowsTheLastAnalysisAndKeepsItsRowsWhenClosed()
        ' 净高分析报告 after a room analysis: what ClearHeightReport runs once the check has passed
        Dim doc = Storey("ClearHeightReport")
        Analyse(doc, False, "2500")
        Dim ui = New UIApplication(doc.Application)
        Using frm As New DorsaTo.EntityHeightSettingForm()
            frm.uidoc = ui.ActiveUIDocument
            frm.doc = doc
            frm.IsRegionAnalysis = True
            frm.ClearHightSet = DorsaTo.RegionHeightAnalysisFrm.ClearHightSet
            DorsaTo.RegionHeightAnalysisFrm.ClearHightSet.ClearHeightDatas.Clear()
            frm.ReSetTable(DorsaTo.RegionHeightAnalysisFrm.hisRegionReportData(0))
            frm.Show()
            Application.DoEvents()
            Assert.That(frm.Controls.Find("lbTips", True).Single().Text,
                        [Is].EqualTo("当前分析区域有1个,其中不满足要求的构件有2个，本地模型有2个,链接模型有0个。"))
            frm.Close()
        End Using
        Assert.That(DorsaTo.RegionHeightAnalysisFrm.ClearHightSet.ClearHeightDatas.Select(Function(r) r.ID).OrderBy(Function(i) i), [Is].EqualTo({11, 12}))
    End Sub

    <Test>
    Public Sub TheSavedReportKeepsItsRowsWhenOpenedAndClosedAgain()
        ' 净高分析报告 with no analysis cached: the window shows the saved rows (OpenReprot), as ClearHeightReport opens it
        Dim doc = Storey("SavedClearHeightReport")
        Analyse(doc, False, "2500")
        Dim ui = New UIApplication(doc.Application)
        Using frm As New DorsaTo.EntityHeightSettingForm()
            frm.uidoc = ui.ActiveUIDocument
            frm.doc = doc
            frm.IsRegionAnalysis = True
            frm.ClearHightSet = DorsaTo.RegionHeightAnalysisFrm.ClearHightSet
            frm.OpenReprot()
            frm.Show()
            Application.DoEvents()
            frm.Close()
        End Using
        Assert.That(DorsaTo.RegionHeightAnalysisFrm.ClearHightSet.ClearHeightDatas.Select(Function(r) r.ID).OrderBy(Function(i) i), [Is].EqualTo({11, 12}))
    End Sub

    ''' <summary>Outside a plan the analysis commands first open the floor picker (SelectFloorForm); a level's ceiling
    ''' plan carries the floor plan's name, and the plan opened is the one picked under its view type.</summary>
    <Test>
    Public Sub ThePickedFloorPlanOpensNotTheCeilingPlanOfTheSameName()
        Dim doc = DorsaToMepTests.OpenModel(<Model version="2019">
                                                <Level id="2" name="F1" elevation="0"/>
                                                <ViewFamilyType id="3" name="天花板平面" family="CeilingPlan"/>
                                                <ViewPlan id="4" name="F1" level="2" type="3"/>
                                                <ViewFamilyType id="5" name="楼层平面" family="FloorPlan"/>
                                                <ViewPlan id="6" name="F1" level="2" type="5"/>
                                            </Model>, "FloorPicker")
        Dim ui As New UIApplication(doc.Application)
        Using frm As New DorsaTo.SelectFloorForm()
            frm.init(ui)
            frm.Show()
            Dim tree = CType(frm.Controls.Find("tvwCompontype", True).Single(), TreeView)
            tree.SelectedNode = tree.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "楼层平面").Nodes(0)
            CType(frm.Controls.Find("BtnOpen", True).Single(), Button).PerformClick()
            Assert.That(frm.DialogResult, [Is].EqualTo(DialogResult.OK))
        End Using
        Assert.That(ui.ActiveUIDocument.ActiveView.Id.IntegerValue, [Is].EqualTo(6))
    End Sub
End Class
