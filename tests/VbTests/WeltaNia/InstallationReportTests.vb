Imports System.IO
Imports NUnit.Framework
Imports NPOI.XSSF.UserModel
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 034's installation report (command Command, 报表: DllAddClass.LoadReport shows ChaKanForm) on a small model whose
''' installation project holds calculated pipe results. The command's licence check (AZCheckDog) refuses here, so the
''' test starts behind it: the command's own set-up of the project (CommInit with the part's Init), then LoadReport.
''' Likewise the Excel export (ReportingPreviewExcelOuptData): the full report loaded unseen, then the project's results
''' written in the command's layout (OnlyNumAndMaterial).
''' </summary>
<TestFixture>
Public Class InstallationReportTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
    End Sub

    Private Shared Function Find(Of T As Control)(frm As Form, name As String) As T
        Return CType(frm.Controls.Find(name, True).Single(), T)
    End Function

    ''' <summary>Two steel pipes of the project (one property set: 给排水 / 管道, 材质 钢), calculated by length (bill
    ''' results): 5 m on floor 1 and 7 m on floor 2, with the custom summary's settings for pipes (characteristic 材质,
    ''' count item 长度).</summary>
    Private Shared Sub WritePipeResults(doc As Autodesk.Revit.DB.Document)
        AzProjects.Execute(doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf"),
            "insert into Proj_PropertyStr values (7, '专业类型∈给排水∑构件类型∈管道∑材质∈钢')",
            "insert into ins_userdefine_report_character (id, specName, typename, characterName, orderIndex, state, isTotal, totalIndex, ascending, isFilter, isParameter, isUnion, totalMode) values (1, '给排水', '管道', '材质', 1, 1, 0, 0, 1, 0, 0, 0, 0)",
            "insert into ins_userdefine_report_countitem values (1, '给排水', '管道', '长度', 1, 1)",
            "insert into Proj_AllCalc_Bill_Result (Id, Floorfrom, Floorto, SpecialtyName, CptClass, Fid, ProjectName, CalcuItem, CptName, Position, Formula, Result, PropertyHashId, Orderid, IsHandAdd, Remark) values (1, 1, 1, '给排水', '管道', 101, '', '长度', 'DN50', 'F1', '3+2', '5', 7, 1, 0, '')",
            "insert into Proj_AllCalc_Bill_Result (Id, Floorfrom, Floorto, SpecialtyName, CptClass, Fid, ProjectName, CalcuItem, CptName, Position, Formula, Result, PropertyHashId, Orderid, IsHandAdd, Remark) values (2, 2, 2, '给排水', '管道', 102, '', '长度', 'DN50', 'F2', '7', '7', 7, 2, 0, '')")
    End Sub

    <Test>
    Public Sub ReportWindowListsTheCalculatedClassesAndTheirResults()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Report")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New WeltaNia.Init()), [Is].True)
        WritePipeResults(doc)
        Dim host = ElteNexWindows.HostWindow()
        Try
            Using box As New MessageBoxWatcher()
                Call New WeltaNia.DllAddClass().LoadReport(CommInit.ProjectDocment3DManager, CommInit.AzXmlConfig3D)
                Dim frm = OpenFormsNow().OfType(Of WeltaNia.ChaKanForm)().SingleOrDefault()
                Assert.That(frm, [Is].Not.Null, "the report window did not open")
                Application.DoEvents()
                Assert.That(box.Texts, [Is].Empty)
                ' the custom summary lists the results' classes by discipline
                Dim tree = Find(Of TreeView)(frm, "tvZdyhzb")
                Assert.That(tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text & ":" & String.Join(",", n.Nodes.Cast(Of TreeNode)().Select(Function(c) c.Text))),
                            [Is].EqualTo({"给排水:管道"}))
                ' choosing the class shows its results in the custom summary table
                Dim pipe = tree.Nodes(0).Nodes(0)
                frm.GetType().GetMethod("tvZdyhzb_NodeMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(frm, {tree, New TreeNodeMouseClickEventArgs(pipe, MouseButtons.Left, 1, 0, 0)})
                Application.DoEvents()
                ' one row per pipe: its characteristic (材质 from the property set) and its length
                Dim table = Find(Of DevExpress.XtraTreeList.TreeList)(frm, "tlZdyhzb")
                Assert.That(table.Nodes.Cast(Of DevExpress.XtraTreeList.Nodes.TreeListNode)().Select(
                                Function(n) CStr(n(table.Columns("材质"))) & " " & CStr(n(table.Columns("长度")))),
                            [Is].EqualTo({"钢 5", "钢 7"}))
                Assert.That(box.Texts, [Is].Empty)
                frm.Close()
                Application.DoEvents()
            End Using
        Finally
            host.Close()
            WeltaNia.ChaKanForm.showFrmNameList.Clear()
            CommInit.ProjecDBDispose(doc)
        End Try
    End Sub

    <Test>
    Public Sub BatchExportWritesTheCheckedDecorationSummary()
        ' 批量导出Excel with only 装饰汇总表 checked: the room's floor finish (its result under the room's element id)
        ' becomes a sheet of the workbook
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/>
                                           <Room id="10" name="办公室" number="1" level="2">
                                               <Line from="0,0,0" to="4000,0,0"/><Line from="4000,0,0" to="4000,3000,0"/>
                                               <Line from="4000,3000,0" to="0,3000,0"/><Line from="0,3000,0" to="0,0,0"/>
                                           </Room></Model>, "Batch")
        Assert.That(CommInit.InitIncludeFuncAndProperty(New ExternalCommandData(New UIApplication(doc.Application)), New WeltaNia.Init()), [Is].True)
        AzProjects.Execute(doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf"),
            "insert into pub_cpt_item_detail (id, pid, parent_id, qd_no, qd_name, qd_dw, countitem, property) values (21, 40, '0', '011102001', '石材楼地面', 'm2', '面积', '清单')",
            "insert into ins_compute_result (id, pid, floorfrom, floorto, cptclass, fno, fid, name, position, formula, result, pfid, orderid) values (1, 21, 1, 1, '楼地面', 0, 301, 'LDM1', '', '4*3', '12', 10, 1)")
        Dim target = Path.Combine(Path.GetDirectoryName(doc.PathName), "批量结果.xlsx")
        Dim host = ElteNexWindows.HostWindow()
        Call New WeltaNia.DllAddClass().LoadReport(CommInit.ProjectDocment3DManager, CommInit.AzXmlConfig3D)
        Dim frm = OpenFormsNow().OfType(Of WeltaNia.ChaKanForm)().Single()
        Try
            Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target),
                  picker As New ModalFormDriver(Of ReportCommonLib.BatchExportForm)(
                      Sub(f)
                          CheckOnly(f.tlType.Nodes, "装饰汇总表")
                          f.DialogResult = DialogResult.OK
                      End Sub)
                frm.GetType().GetMethod("btnBatchExport_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                    Invoke(frm, {Nothing, EventArgs.Empty})
                If picker.Failure IsNot Nothing Then Throw picker.Failure
                ' (before it, the sheet's heading reports that this project's database has no prj_project to name it)
                Assert.That(boxes.Texts.Last(), [Is].EqualTo("导出报表成功"))
            End Using
            Using stream As New FileStream(target, FileMode.Open, FileAccess.Read)
                Dim sheet = New XSSFWorkbook(stream).GetSheet("装饰汇总表-1")
                Assert.That(sheet, [Is].Not.Null, "the decoration summary is missing from the workbook")
                ' the room, then its finish, then the bill item with the quantity
                Assert.That(Enumerable.Range(3, 3).Select(Function(r) String.Join(" ", Enumerable.Range(0, 5).Select(Function(c) sheet.GetRow(r).GetCell(c).ToString()))),
                            [Is].EqualTo({"1 办公室   ", "1.1 楼地面:LDM1   ", " 011102001 石材楼地面 m2 12"}))
            End Using
        Finally
            frm.Close()
            Application.DoEvents()
            host.Close()
            WeltaNia.ChaKanForm.showFrmNameList.Clear()
            CommInit.ProjecDBDispose(doc)
        End Try
    End Sub

    <Test>
    Public Sub CoverExportButtonAsksOnceAndNotAfterClear()
        ' 新建报表's cover page (FirstRportClass on the print preview): its export button asks once where to save the
        ' cover; once Clear has detached the cover from the preview, the button no longer exports it
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Cover")
        Dim before = WeltaNia.PubModule.m_doc
        WeltaNia.PubModule.m_doc = doc
        Try
            Dim cover As New WeltaNia.FirstRportClass()
            cover.Init(New Printing.PrintDocument())
            Dim export = cover.print.Controls.Find("btnExpExcel", True).Single()
            Dim click = Sub() GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(export, {EventArgs.Empty})
            Using dialogs As New FileDialogDriver()
                click()
                Assert.That(dialogs.Shown, [Is].EqualTo({"SaveFileDialog"}))
                cover.Clear()
                click()
                Assert.That(dialogs.Shown, [Is].EqualTo({"SaveFileDialog"}))
            End Using
            cover.print.Dispose()
        Finally
            WeltaNia.PubModule.m_doc = before
        End Try
    End Sub

    Private Shared Sub CheckOnly(nodes As DevExpress.XtraTreeList.Nodes.TreeListNodes, name As String)
        For Each node As DevExpress.XtraTreeList.Nodes.TreeListNode In nodes
            node.Checked = node.GetDisplayText(0) = name
            CheckOnly(node.Nodes, name)
        Next
    End Sub

    <Test>
    Public Sub OrderDialogSavesTwoFieldsExchangedBetweenRows()
        ' 排序 (OrderFrm) of the custom summary: the field picked in row N takes the sort place of row N; here the two
        ' fields trade rows, so they trade places
        Using project As New ReportCommonProject(
                "create table ins_userdefine_report_character (specName nvarchar(50), typename nvarchar(50), characterName nvarchar(50), orderIndex int, isTotal int, totalIndex int, ascending int)",
                "insert into ins_userdefine_report_character values ('给排水', '管道', '材质', 1, 0, 1, 1)",
                "insert into ins_userdefine_report_character values ('给排水', '管道', '规格', 2, 0, 2, 1)")
            Dim fields As New ArrayList
            For Each name In {"材质", "规格"}
                fields.Add(New ReportCommonLib.ReportCharacter With {.specName = "给排水", .typename = "管道", .characterName = name,
                           .orderIndex = fields.Count + 1, .totalIndex = fields.Count + 1, .state = 1, .ascending = 1})
            Next
            WeltaNia.PubModule.g_db = project.Db
            Try
                Using frm As New WeltaNia.OrderFrm()
                    frm.m_specName = "给排水"
                    frm.m_curTypename = "管道"
                    frm.m_dicCharacter = New Dictionary(Of String, ArrayList) From {{"管道", fields}}
                    frm.Show()
                    Application.DoEvents()
                    Find(Of ComboBox)(frm, "cbOrderCharacter1").SelectedItem = "规格"
                    Find(Of ComboBox)(frm, "cbOrderCharacter2").SelectedItem = "材质"
                    Find(Of Button)(frm, "btnOK").PerformClick()
                End Using
                Assert.That(project.Rows("select characterName, totalIndex from ins_userdefine_report_character order by orderIndex").Cast(Of DataRow)().
                                Select(Function(r) r(0) & " " & r(1)), [Is].EqualTo({"材质 2", "规格 1"}))
            Finally
                WeltaNia.PubModule.g_db = Nothing
            End Try
        End Using
    End Sub

    <Test>
    Public Sub ExcelExportWritesTheProjectsResults()
        ' the project's database is made on a first opening; the results are in it when the command opens the project
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Export")
        Dim data As New ExternalCommandData(New UIApplication(doc.Application))
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New ElteNex.Init()), [Is].True)
        CommInit.ProjecDBDispose(doc)
        WritePipeResults(doc)
        Assert.That(CommInit.InitIncludeFuncAndProperty(data, New ElteNex.Init()), [Is].True)
        ' the stored results in the project document, as a calculation leaves them
        CommInit.ProjectDocment3DManager.LoadBillQuotaRules()
        Dim file As String = Path.Combine(Path.GetTempPath(), "az-export-" & Guid.NewGuid().ToString("N") & ".xlsx")
        Try
            Using box As New MessageBoxWatcher()
                Call New WeltaNia.DllAddClass().LoadReportHide(CommInit.ProjectDocment3DManager, CommInit.AzXmlConfig3D)
                Assert.That(CommInit.ProjectDocment3DManager.ExcelOut(file, RaldaZa.Az3D.Base.ExcelOutType.OnlyNumAndMaterial), [Is].True)
                Assert.That(box.Texts, [Is].Empty)
            End Using
            Assert.That(OpenFormsNow().OfType(Of WeltaNia.ChaKanForm)(), [Is].Empty)
            Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
                Dim sheet = New XSSFWorkbook(stream).GetSheetAt(0)
                Dim head = sheet.GetRow(0)
                Dim col = Function(caption As String) Enumerable.Range(0, head.LastCellNum).Single(Function(c) head.GetCell(c).StringCellValue = caption)
                Dim rows = Enumerable.Range(1, sheet.LastRowNum).Select(Function(r) sheet.GetRow(r)).ToList()
                ' one row per pipe result, under its class and count item
                Assert.That(rows.Select(Function(r) String.Join(" ", {"构件ID", "专业类型", "构件类型", "计算项目", "起始楼层", "计算结果"}.Select(Function(c) r.GetCell(col(c)).ToString()))),
                            [Is].EqualTo({"101 给排水 管道 长度 1 5", "102 给排水 管道 长度 2 7"}))
            End Using
        Finally
            CommInit.ProjecDBDispose(doc)
            If IO.File.Exists(file) Then IO.File.Delete(file)
        End Try
    End Sub
End Class
