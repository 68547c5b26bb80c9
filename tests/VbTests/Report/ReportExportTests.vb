Imports System.IO
Imports System.Xml
Imports NPOI.HSSF.UserModel
Imports NUnit.Framework

''' <summary>
''' The exports of 079 report behind the dongle check (the tests run what the commands run once it has passed): the
''' bill report's Excel file (预览 → 导出Excel), the pricing file (081 导出计价 → XmlOutForm) and the hand-draft
''' file (081 导出手稿 → ShouGaoForm), each read back from the file written.
''' </summary>
<TestFixture>
Public Class ReportExportTests
    Private _project As ReportProject

    <SetUp>
    Public Sub MakeProject()
        _project = New ReportProject()
    End Sub

    <TearDown>
    Public Sub RemoveProject()
        _project.Dispose()
    End Sub

    <Test>
    Public Sub BillReportExportsItsRowsToExcel()
        Call New report.DllAddClass().LoadReport(_project.Project, _project.SystemDb, Nothing, New ToolStripComboBox(), New ToolStripComboBox(), New Form())
        Dim window = OpenFormsNow().OfType(Of report.ChaKanForm)().Single()
        Dim target = Path.Combine(_project.Folder, "分部清单.xls")
        Try
            window.TabZong.SelectedIndex = 1
            ' 生成报表 on the bill tab once the dongle is found: FbReportSelect(True)
            Dim rp As New report.FbQdReport
            Assert.That(rp.Init(window.TreeFbQdFormula, New Drawing.Printing.PrintDocument(), 5), [Is].True)
            Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target)
                ' the preview window (its page view says that no printer is installed here), then 导出Excel
                rp.PreviewPrint()
                rp.print.btnExpExcel.PerformClick()
                rp.print.Close()
                Assert.That(boxes.Texts, [Has].Member("导出报表成功"))
            End Using
        Finally
            window.Close()
        End Try

        Dim sheet As HSSFSheet
        Using file As New FileStream(target, FileMode.Open, FileAccess.Read)
            sheet = CType(New HSSFWorkbook(file).GetSheetAt(0), HSSFSheet)
        End Using
        Dim text = Function(r As Integer, c As Integer) sheet.GetRow(r).GetCell(c).ToString()
        Assert.That(text(0, 0), [Is].EqualTo("分部清单工程量计算式"))
        Assert.That(text(1, 0), [Is].EqualTo("工程名称：办公楼"))
        ' the rows under the header: section, bill item, then each floor with its columns
        Dim rows = Enumerable.Range(3, sheet.LastRowNum - 2).Select(
            Function(r) String.Join("|", Enumerable.Range(0, 6).Select(Function(c) If(sheet.GetRow(r).GetCell(c) Is Nothing, "", sheet.GetRow(r).GetCell(c).ToString())))).ToArray()
        Assert.That(rows(0), [Does].Contain("混凝土及钢筋混凝土工程"))
        Assert.That(rows(1), [Does].StartWith("1|010502001" & vbCrLf & "矩形柱"))
        Assert.That(rows(1), [Does].EndWith("|m3|2.55|0.75+1.8"))
        Assert.That(rows.Count(Function(r) r.Contains("2-3层") AndAlso r.Contains("1.8") AndAlso r.Contains("0.9×2层")), [Is].EqualTo(1))
        Assert.That(rows.Count(Function(r) r.Contains("B/1") AndAlso r.Contains("0.5*0.6*3")), [Is].EqualTo(1))
    End Sub

    <Test>
    Public Sub PricingExportWritesEachBillItemWithItsQuotaAndQuantity()
        Dim target = Path.Combine(_project.Folder, "办公楼.xml")
        ' DllAddClass.LoadXmlOut once the dongle is found
        report.ReportModule.g_db = _project.Project
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target),
              window As New ModalFormDriver(Of report.XmlOutForm)(Sub(f) f.BtnYes.PerformClick())
            Dim frm As New report.XmlOutForm
            frm.ShowDialog()
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(boxes.Texts, [Is].EqualTo({"导出成功！"}))
        End Using

        Dim doc As New XmlDocument()
        doc.Load(target)
        Assert.That(doc.DocumentElement.GetAttribute("gcmc"), [Is].EqualTo("办公楼"))
        Assert.That(doc.DocumentElement.GetAttribute("jjlx"), [Is].EqualTo("工程量清单计价"))
        Dim bill = CType(doc.SelectSingleNode("//fxgc[@mc='混凝土及钢筋混凝土工程']/qdxm/qd"), XmlElement)
        Assert.That({bill.GetAttribute("bh"), bill.GetAttribute("mc"), bill.GetAttribute("dw"), bill.GetAttribute("dorletor")},
                    [Is].EqualTo({"010502001", "矩形柱", "m3", "2.55"}))
        Dim quota = CType(bill.SelectSingleNode("dexm/de"), XmlElement)
        Assert.That({quota.GetAttribute("bh"), quota.GetAttribute("dorletor")}, [Is].EqualTo({"10-1", "2.55"}))
        Assert.That(CType(bill.SelectSingleNode("qdtz/tzxm"), XmlElement).GetAttribute("mc"), [Is].EqualTo("混凝土强度等级"))
        ' the measure bill item goes under the measures (fxcs), not under the works
        Dim measure = CType(doc.SelectSingleNode("//fxgc[@mc='措施项目']/fxcs/qdxm/qd"), XmlElement)
        Assert.That({measure.GetAttribute("bh"), measure.GetAttribute("dorletor")}, [Is].EqualTo({"011702002", "6"}))
        Assert.That(doc.SelectNodes("//fxgc[@mc='措施项目']/qdxm/qd").Count, [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub HandDraftExportWritesTheChosenClassesFloorByFloor()
        Dim target = Path.Combine(_project.Folder, "办公楼.sl")
        ' DllAddClass.LoadShouGaoOut once the dongle is found; all components are chosen
        report.ReportModule.g_db = _project.Project
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target),
              window As New ModalFormDriver(Of report.ShouGaoForm)(Sub(f)
                                                                         f.TreeViewCom.Nodes(0).Checked = True
                                                                         f.BtnYes.PerformClick()
                                                                     End Sub)
            Dim frm As New report.ShouGaoForm
            frm.ShowDialog()
            If window.Failure IsNot Nothing Then Throw window.Failure
            Assert.That(boxes.Texts, [Is].EqualTo({"导出完成！"}))
        End Using

        Dim doc As New XmlDocument()
        doc.Load(target)
        Dim attribs = doc.SelectNodes("//attriblist/item").Cast(Of XmlElement)().ToDictionary(Function(e) e.GetAttribute("name"), Function(e) e.GetAttribute("value"))
        Assert.That({attribs("Gcmc"), attribs("Jmc"), attribs("Bzr")}, [Is].EqualTo({"办公楼", "100", "张三"}))
        Dim file = CType(doc.SelectSingleNode("//Folder[@name='混凝土及钢筋混凝土工程']/file"), XmlElement)
        Assert.That(file.GetAttribute("name"), [Is].EqualTo("柱"))
        Dim bill = CType(file.SelectSingleNode("CALCJSX/ITEM"), XmlElement)
        Assert.That(bill.GetAttribute("bm"), [Is].EqualTo("010502001"))
        ' the bill item's total, with its last floor block over floors 2 to 3
        Assert.That(bill.GetAttribute("dorletor"), [Is].EqualTo("2.55"))
        Dim floors = bill.SelectNodes("KONG/KITEM").Cast(Of XmlElement)().Select(
            Function(k) String.Join("|", {k.GetAttribute("mc"), k.GetAttribute("dorletor"), k.GetAttribute("jss"), k.GetAttribute("sm")})).ToArray()
        Assert.That(floors, [Is].EqualTo({"1层|||", "KZ1|0.75|0.5[*]0.5[*]3|A/1", "2-3层|||", "KZ1|1.8|(0.5[*]0.6[*]3)×2[层]|B/1"}))
        Assert.That(CType(bill.SelectSingleNode("DELIST/ITEM"), XmlElement).GetAttribute("dorletor"), [Is].EqualTo("2.55"))
        Assert.That(doc.SelectSingleNode("//Folder[@name='措施项目']/file/CALCJSX/ITEM/@bm").Value, [Is].EqualTo("011702002"))
    End Sub

    <Test>
    Public Sub AChosenPagePrintsAsInTheWholeReport()
        ' 工程量 → 措施定额 (DORLETORCsDeReport): twelve sections on small pages; 打印 of page 2 alone (PreviewForm puts
        ' the chosen pages in allowPages) lays page 1 out on the same sheet first
        report.ReportModule.g_db = _project.Project
        Dim tree As New TreeListView()
        For i = 1 To 12
            Dim section As New TreeListViewItem(CStr(i))
            section.SubItems.AddRange({"17-" & i, "矩形柱模板", "m2", "6"})
            tree.Items.Add(section)
        Next
        Dim job = Function(chosen As String()) As List(Of Bitmap)
                        Dim doc As New PageDocument()
                        Dim rp As New report.DORLETORCsDeReport
                        rp.Init(tree, doc, 5)
                        ' Mono gives no page margins without an installed printer: the first job's margins stay unset
                        GetType(report.DORLETORCsDeReport).GetField("isfirst", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(rp, True)
                        For Each p In chosen
                            rp.allowPages.Add(p, p)
                        Next
                        Return doc.Pages()
                    End Function
        Dim whole = job({}), second = job({"2"})
        Assert.That(whole.Count, [Is].GreaterThan(1))
        Assert.That(second.Count, [Is].EqualTo(1))
        Dim same = Enumerable.Range(0, 400 * 300).All(Function(n) whole(1).GetPixel(n Mod 400, n \ 400) = second(0).GetPixel(n Mod 400, n \ 400))
        Assert.That(same, [Is].True)
    End Sub

    ''' <summary>Prints a job as the print controller does, each page on a 400 x 300 bitmap.</summary>
    Private Class PageDocument
        Inherits Drawing.Printing.PrintDocument

        Public Function Pages() As List(Of Bitmap)
            Dim result As New List(Of Bitmap)
            OnBeginPrint(New Drawing.Printing.PrintEventArgs())
            Dim more = True
            While more
                Dim page As New Bitmap(400, 300)
                Using g = Graphics.FromImage(page)
                    g.Clear(Color.White)
                    Dim e As New Drawing.Printing.PrintPageEventArgs(g, New Rectangle(20, 20, 360, 260), New Rectangle(0, 0, 400, 300), DefaultPageSettings)
                    OnPrintPage(e)
                    more = e.HasMorePages
                End Using
                result.Add(page)
            End While
            OnEndPrint(New Drawing.Printing.PrintEventArgs())
            Return result
        End Function
    End Class
End Class
