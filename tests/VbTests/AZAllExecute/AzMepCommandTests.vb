Imports System.Reflection
Imports NUnit.Framework
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 041's installation commands that open 012 DorsaTo's MEP tools (管线对齐 AZAlignment, 绘制立管 AZDrawStandPipe)
''' and 061 ElteNex's settings windows (工程量参数 PropertyNameSetting, 清单定额规则 QDRuleSettings_YJ). Each
''' command first sets up the installation project of the model (CommInit); these commands have no licence check of
''' their own.
''' </summary>
<TestFixture>
Public Class AzMepCommandTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
        ' the configuration of ElteNexWindows with the property-name formats that 工程量参数 reads, and the
        ' properties that it offers (IsShow)
        Dim config = ElteNexWindows.Config()
        For Each p In config...<Param>
            p.SetAttributeValue("IsShow", "True")
        Next
        config.Add(<ClassProertyFormatConvert>
                       <Cpt Name="管道"><Format Name="默认" Format="[材质]"/></Cpt>
                   </ClassProertyFormatConvert>)
        AzProjects.WriteConfig(config)
    End Sub

    ''' <summary>Runs the command and lets the test act on its modeless window (owned by the host's main window), then
    ''' closes it. The host window is named: the bill editor's name is blank, and IsFromOpen, which compares names,
    ''' would take a blank-named window for the editor already open.</summary>
    Private Shared Sub RunModeless(Of T As Form)(cmd As IExternalCommand, data As ExternalCommandData, act As Action(Of T))
        Dim host = ElteNexWindows.HostWindow()
        host.Name = "Revit"
        Try
            Using box As New MessageBoxWatcher()
                Assert.That(cmd.Execute(data, "", Nothing), [Is].EqualTo(Result.Succeeded))
                Dim frm As T = OpenFormsNow().OfType(Of T)().FirstOrDefault()
                Assert.That(frm, [Is].Not.Null, "the window did not open")
                Application.DoEvents()
                act(frm)
                If Not frm.IsDisposed Then frm.Close()
                Application.DoEvents()
            End Using
        Finally
            host.Close()
        End Try
    End Sub

    Private Shared Function Ends(e As Element) As Double()
        Dim c = CType(e.Location, LocationCurve).Curve
        Return {Math.Round(c.GetEndPoint(0).Z * 304.8), Math.Round(c.GetEndPoint(1).Z * 304.8)}
    End Function

    <Test>
    Public Sub AlignmentCommandLinesTheRunsUpThroughItsEvent()
        ' bottoms lined up with pipe 5 (DN100 at 3000: bottom 2950): the duct (height 200) goes to 3050
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <Pipe id="5" level="2" from="0,0,3000" to="4000,0,3000" diameter="100"/>
                                           <Duct id="6" level="2" from="0,1000,3500" to="4000,1000,3500" width="400" height="200"/>
                                       </Model>, "Align")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5))
        ui.ActiveUIDocument.Selection.SetElementIds({New ElementId(6)})
        RunModeless(Of DorsaTo.AligFrm)(New AZAllExecuteCommand.AZAlignment(), New ExternalCommandData(ui),
            Sub(frm)
                CType(frm.Controls.Find("rbBottom", True).Single(), RadioButton).Checked = True
                CType(frm.Controls.Find("btnAlign", True).Single(), Button).PerformClick()
                Application.DoEvents()
            End Sub)
        Assert.That(Ends(doc.GetElement(New ElementId(6))), [Is].EqualTo({3050, 3050}))
        Assert.That(Ends(doc.GetElement(New ElementId(5))), [Is].EqualTo({3000, 3000}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub RiserCommandDrawsInAPlanViewWithoutAskingForAFloor()
        ' in a plan view no floor is asked for; the riser takes the picked duct's size, F1 + 100 up to F2 - 200
        Dim doc = AzProjects.OpenModel(<Model version="2019">
                                           <Level id="2" name="F1" elevation="0"/>
                                           <Level id="3" name="F2" elevation="3000"/>
                                           <ViewPlan id="4" name="F1" level="2"/>
                                           <Duct id="5" level="2" from="0,0,2700" to="4000,0,2700" width="400" height="200"/>
                                       </Model>, "Riser")
        Dim ui As New UIApplication(doc.Application)
        ui.ActiveUIDocument.Selection.QueuePicks(New ElementId(5))
        ui.ActiveUIDocument.Selection.QueuePoints(New XYZ(1000 / 304.8, 1000 / 304.8, 0))
        RunModeless(Of DorsaTo.DrawForm)(New AZAllExecuteCommand.AZDrawStandPipe(), New ExternalCommandData(ui),
            Sub(frm)
                CType(frm.Controls.Find("txtBottom", True).Single(), TextBox).Text = "100"
                CType(frm.Controls.Find("txtTop", True).Single(), TextBox).Text = "-200"
                CType(frm.Controls.Find("btnDraw", True).Single(), Button).PerformClick()
                Application.DoEvents()
            End Sub)
        Dim riser = CType(New FilteredElementCollector(doc).OfClass(GetType(Mechanical.Duct)).ToElements().Single(Function(d) d.Id.IntegerValue <> 5), MEPCurve)
        Assert.That(Ends(riser), [Is].EqualTo({100, 2800}))
        Assert.That({Math.Round(riser.Width * 304.8), Math.Round(riser.Height * 304.8)}, [Is].EqualTo({400, 200}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub PropertyNameFormatTakesTheDoubleClickedPropertyOnOk()
        ' 工程量参数: 管道 shows its configured format [材质]; a double-click on 构件类型 with the caret at the start
        ' appends it, and OK keeps the format in the project document
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Names")
        Dim shown As String = Nothing
        Dim timer = ElteNexWindows.Answer(Of ElteNex.PropertyNameSettingFrom)(
            Sub(frm)
                Dim box = CType(frm.Controls.Find("rtbDisplayValue", True).Single(), RichTextBox)
                shown = box.Text
                Dim grid = CType(frm.Controls.Find("gcPropertyName", True).Single(), DevExpress.XtraGrid.GridControl)
                Dim view = CType(grid.MainView, DevExpress.XtraGrid.Views.Grid.GridView)
                view.FocusedRowHandle = Enumerable.Range(0, view.RowCount).Single(
                    Function(i) CStr(ElteNexWindows.Prop(view.GetRow(i), "PropertyName")) = "构件类型")
                box.SelectionStart = 0
                Dim handler = Function(name As String) frm.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance)
                handler("gvwPropertyName_DoubleClick").Invoke(frm, {view, EventArgs.Empty})
                handler("rtbDisplayValue_LostFocus").Invoke(frm, {box, EventArgs.Empty})
                CType(frm.Controls.Find("btnOk", True).Single(), Button).PerformClick()
            End Sub)
        Dim result = New AZAllExecuteCommand.PropertyNameSetting().Execute(New ExternalCommandData(New UIApplication(doc.Application)), "", Nothing)
        timer.Dispose()
        Assert.That(result, [Is].EqualTo(Result.Succeeded))
        Assert.That(shown, [Is].EqualTo("[材质]"))
        Assert.That(CommInit.ProjectDocment3DManager.PropertyNameSetting("管道"), [Is].EqualTo("[材质][构件类型]"))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub PropertyNameResetIsUndoneByCancel()
        ' 工程量参数: 重置 on 管道, then 取消, leaves the format stored in the project document as it was
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "NamesReset")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New ElteNex.Init()), [Is].True)
        CommInit.ProjectDocment3DManager.PropertyNameSetting("管道") = "[构件类型]"
        Dim timer = ElteNexWindows.Answer(Of ElteNex.PropertyNameSettingFrom)(
            Sub(frm)
                CType(frm.Controls.Find("btnReSetCur", True).Single(), Button).PerformClick()
                CType(frm.Controls.Find("btnCannel", True).Single(), Button).PerformClick()
            End Sub)
        Dim result = New AZAllExecuteCommand.PropertyNameSetting().Execute(data, "", Nothing)
        timer.Dispose()
        Assert.That(result, [Is].EqualTo(Result.Succeeded))
        Assert.That(CommInit.ProjectDocment3DManager.PropertyNameSetting("管道"), [Is].EqualTo("[构件类型]"))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub BillQuotaEditorAddsNumberedRulesToTheChosenClass()
        ' 清单定额规则: the window lists the configuration's 给排水 / 管道; 新建 adds rules to the project database
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Rules")
        Dim tree As List(Of String) = Nothing
        Dim rules As List(Of String) = Nothing
        RunModeless(Of ElteNex.BillQuotaEditorFrm)(New AZAllExecuteCommand.QDRuleSettings_YJ(), New ExternalCommandData(New UIApplication(doc.Application)),
            Sub(frm)
                tree = frm.tvwComponentList.Nodes.Cast(Of TreeNode)().SelectMany(
                    Function(n) {n.Text}.Concat(n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text))).ToList()
                frm.BtnAdd.PerformClick()
                frm.BtnAdd.PerformClick()
                Application.DoEvents()
                rules = Enumerable.Range(0, frm.gvRule.RowCount).Select(Function(i) CStr(ElteNexWindows.Prop(frm.gvRule.GetRow(i), "Name"))).ToList()
            End Sub)
        Assert.That(tree, [Is].EqualTo({"给排水", "管道"}))
        Assert.That(rules, [Is].EqualTo({"新建项规则1", "新建项规则2"}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub BillQuotaEditorRenumbersTheFeaturesLeftAfterADelete()
        ' 清单定额规则: a bill item of the first of two rules has three features; 删除 of the first one numbers the
        ' two left 1 and 2, and the rules keep their own order
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Features")
        Dim features As List(Of String) = Nothing
        Dim rules As List(Of String) = Nothing
        RunModeless(Of ElteNex.BillQuotaEditorFrm)(New AZAllExecuteCommand.QDRuleSettings_YJ(), New ExternalCommandData(New UIApplication(doc.Application)),
            Sub(frm)
                frm.BtnAdd.PerformClick()
                frm.BtnAdd.PerformClick()
                Application.DoEvents()
                frm.gvRule.FocusedRowHandle = 0
                Dim manager As Object = frm.ProjectDocumentManager
                Dim db As New RaldaZa.Az3D.Base.ProjDBOperation(manager.ProjectDB)
                db.AddProj_Template_Detail(New RaldaZa.Az3D.Base.Proj_Template_Detail With {
                    .calc_template_Id = CInt(ElteNexWindows.Prop(frm.gvRule.GetRow(0), "ID")), .ID = 1, .qd_no = "031001001", .qd_name = "管道"})
                frm.RefreshQDAndQD_XMTZ()
                frm.gvAccount.FocusedRowHandle = 0
                For i = 1 To 3
                    frm.btnAddQD_XMTZ.PerformClick()
                Next
                Application.DoEvents()
                frm.gvXmtz.FocusedRowHandle = 0
                frm.btnDeletQD_XMTZ.PerformClick()
                Application.DoEvents()
                features = Enumerable.Range(0, frm.gvXmtz.RowCount).Select(
                    Function(i) CStr(ElteNexWindows.Prop(frm.gvXmtz.GetRow(i), "tz_Na")) & " " & CStr(ElteNexWindows.Prop(frm.gvXmtz.GetRow(i), "orderId"))).ToList()
                rules = Enumerable.Range(0, frm.gvRule.RowCount).Select(
                    Function(i) CStr(ElteNexWindows.Prop(frm.gvRule.GetRow(i), "Name")) & " " & CStr(ElteNexWindows.Prop(frm.gvRule.GetRow(i), "orderId"))).ToList()
            End Sub)
        Assert.That(features, [Is].EqualTo({"新建特征2 1", "新建特征3 2"}))
        Assert.That(rules, [Is].EqualTo({"新建项规则1 1", "新建项规则2 2"}))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
