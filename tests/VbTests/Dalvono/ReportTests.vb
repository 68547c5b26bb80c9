Imports System.IO
Imports System.Xml
Imports NUnit.Framework

Namespace DalvonoTests

    ''' <summary>
    ''' S1 (DALVONO) 报表 (reports and exports) on a project whose bill library holds 010502001 矩形柱 under the section
    ''' 混凝土及钢筋混凝土工程 with the quota 10-1, and whose stored results give KZ1 0.75 m3 on floor 1: what 报表预览
    ''' runs once the dongle is found (MainForm.BtnJSSPreView_Click after CadObj.IsRunning) and what 导出晨曦计价格式
    ''' runs once it is found (DllAddClass.LoadXmlOut after MyCheck), each on the connections MainForm holds.
    ''' </summary>
    <TestFixture>
    Public Class ReportTests

        <Test>
        Public Sub ThePreviewListsTheStoredQuantitiesAndThePricingFileCarriesThem()
            Using p As New DalvonoProject(), boxes As New MessageBoxWatcher()
                p.Exec("update prj_project set name='楼1', mode=0")
                p.Exec("insert into pub_fb (id, name, orderid) values (1, '混凝土及钢筋混凝土工程', 1)")
                p.Exec("insert into pub_qdk (pid, qd_id, is_cs, qd_no, qd_na, dw, orderid) values (1, 1, 0, '010502001', '矩形柱', 'm3', 1)")
                p.Exec("insert into pub_dek (fx_no, de_no, de_na, de_dw, orderid) values ('010502001', '10-1', '现浇混凝土矩形柱', 'm3', 1)")
                p.Exec("insert into pub_cpt_item_detail (id, pid, parent_id, property, qd_no, qd_name, qd_dw, countitem) values (11, 1, 0, '清单', '010502001', '矩形柱', 'm3', '体积')")
                p.Exec("insert into pub_cpt_item_detail (id, pid, parent_id, property, qd_no, qd_name, qd_dw, countitem) values (12, 1, 11, '定额', '10-1', '现浇混凝土矩形柱', 'm3', '体积')")
                For Each pid As Integer In {11, 12}
                    p.Exec("insert into ins_compute_result (pid, floorfrom, floorto, papername, cptclass, fno, fid, name, position, formula, result, pfid, orderid, remark, TQD) values (" &
                           pid & ", 1, 1, '', '框架柱', 1, 101, 'KZ1', 'A/1', '0.5*0.5*3', 0.75, 0, 1, '', '')")
                Next

                ' 报表预览 behind the dongle check: the project, the program's system database, the drawing, the paper
                ' and floor boxes, MainForm as owner
                p.Invoke("SetNoneState")
                Call New report.DllAddClass().LoadReport(p.Db, DALVONO.PubProc.sysData, p.Cad, p.Main.ComboPaperType, p.Main.combofloor, p.Main)
                Dim window = OpenFormsNow().OfType(Of report.ChaKanForm)().Single()
                Try
                    Assert.That(window.Owner, [Is].SameAs(p.Main))
                    window.TabZong.SelectedIndex = 3   ' 工程量
                    Dim bill = window.TreeqdResult.Items(0).Items(0)
                    Assert.That({bill.SubItems(1).Text, bill.SubItems(2).Text, bill.SubItems(5).Text}, [Is].EqualTo({"010502001", "矩形柱", "0.75"}))
                Finally
                    window.Close()
                End Try
                Assert.That(boxes.Texts, [Is].Empty)

                ' 导出晨曦计价格式 behind the dongle check: XmlOutForm on the project, 确定, the file named
                Dim target As String = Path.Combine(p.SysPath, "楼1.xml")
                report.ReportModule.g_db = p.Db
                Using files As New FileDialogDriver(target),
                      driver As New ModalFormDriver(Of report.XmlOutForm)(Sub(f) f.BtnYes.PerformClick())
                    Call New report.XmlOutForm().ShowDialog()
                    If driver.Failure IsNot Nothing Then Throw driver.Failure
                    Assert.That(boxes.Texts, [Is].EqualTo({"导出成功！"}))
                End Using
                Dim doc As New XmlDocument()
                doc.Load(target)
                Assert.That(doc.DocumentElement.GetAttribute("gcmc"), [Is].EqualTo("楼1"))
                Dim qd = CType(doc.SelectSingleNode("//fxgc[@mc='混凝土及钢筋混凝土工程']/qdxm/qd"), XmlElement)
                Assert.That({qd.GetAttribute("bh"), qd.GetAttribute("dorletor")}, [Is].EqualTo({"010502001", "0.75"}))
                Assert.That(CType(qd.SelectSingleNode("dexm/de"), XmlElement).GetAttribute("bh"), [Is].EqualTo("10-1"))
            End Using
        End Sub
    End Class
End Namespace
