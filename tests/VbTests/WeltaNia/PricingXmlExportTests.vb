Imports System.IO
Imports System.Xml
Imports NUnit.Framework
Imports Autodesk.Revit.UI
Imports AZCommInit

''' <summary>
''' 导出计价格式文件 (034 OutPutLORVEVIACommand). The command's dongle check (AZCheckDog) refuses here, so the test
''' starts behind it: the command's set-up of the project (CommInit with the part's Init), then its window XmlOutForm,
''' whose 导出 button asks where to save, loads the project's bill and quota results (the report loader, 048's
''' AZGetDataClass, in its automatic mode) and writes them as a pricing XML file (XmlFbCsQdDeClass). The project
''' database is the one the set-up makes, given the libraries and results that the loader reads.
''' </summary>
<TestFixture>
Public Class PricingXmlExportTests
    <OneTimeSetUp>
    Public Sub Session()
        ElteNexWindows.NoUpdateCheck()
        AzProjects.UseShippedFiles()
    End Sub

    ''' <summary>One division (给排水), one bill (031001001 镀锌钢管, m) with one quota (10-1), bound to three pipes: two
    ''' with the remark DN25 (5 m on floor 1, 3 m on floor 2) and one with DN50 (7 m on floor 1).</summary>
    Private Shared Sub WriteBillResults(file As String)
        Dim statements As New List(Of String) From {
            "create table Prj_TQD_CPTType (type nvarchar(50), class nvarchar(50), countitem nvarchar(50))",
            "create table prj_cpt_TQD (type nvarchar(50), layerfrom int, layerto int, value nvarchar(20))",
            "create table pub_fb_tj (id int, name nvarchar(100), orderid int)",
            "create table pub_qdk_tj (pid int, is_cs int, qd_no nvarchar(20), qd_na nvarchar(100), dw nvarchar(10), orderid int)",
            "create table pub_dek_tj (fx_no nvarchar(20), de_no nvarchar(20), de_na nvarchar(100), de_dw nvarchar(10), orderid int)",
            "create table sys_zdy_template_detail (id int, pid int, parent_id nvarchar(20), qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), countitem nvarchar(50), property nvarchar(10), addstr nvarchar(50), calcrule nvarchar(50), express nvarchar(50))",
            "create table pub_cpt_gj (id int, name nvarchar(50))",
            "create table pub_cpt_formula (id int, pid int, qd_no nvarchar(20), qd_name nvarchar(100), qd_dw nvarchar(10), result nvarchar(20), formula nvarchar(200), property nvarchar(10), parent_id int, parent_qd_no nvarchar(20), is_cs int, orderid int)",
            "alter table ins_compute_result_auto add guid nvarchar(50)",
            "insert into pub_fb_tj values (1, '给排水', 1)",
            "insert into pub_qdk_tj values (1, 0, '031001001', '镀锌钢管', 'm', 1)",
            "insert into pub_dek_tj values ('031001001', '10-1', '镀锌钢管安装', 'm', 1)",
            "insert into pub_cpt_item_detail_auto (id, PID, parent_id, qd_no, qd_name, qd_dw, countitem, property, calcrule) values (1, 1, '', '031001001', '镀锌钢管', 'm', '长度', '清单', '')",
            "insert into pub_cpt_item_detail_auto (id, PID, parent_id, qd_no, qd_name, qd_dw, countitem, property, calcrule) values (2, 1, '1', '10-1', '镀锌钢管安装', 'm', '长度', '定额', '')"}
        For Each pipe In {New With {.fid = 101, .floor = 1, .remark = "DN25", .length = 5},
                          New With {.fid = 102, .floor = 1, .remark = "DN50", .length = 7},
                          New With {.fid = 103, .floor = 2, .remark = "DN25", .length = 3}}
            For Each item In {1, 2}
                statements.Add(String.Format("insert into ins_compute_result_auto (id, pid, floorfrom, floorto, papername, cptclass, fno, fid, name, position, formula, result, pfid, orderid, remark, TQD) " &
                                             "values ({0}, {1}, {2}, {2}, '', '管道', 0, {3}, 'GD{3}', 'F{2}', '{4}', '{4}', 0, {3}, '{5}', '')",
                                             pipe.fid * 10 + item, item, pipe.floor, pipe.fid, pipe.length, pipe.remark))
            Next
        Next
        AzProjects.Execute(file, statements.ToArray())
    End Sub

    <Test>
    Public Sub ExportWritesEachBillOnceForEveryRemarkWithItsQuota()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Pricing")
        Dim target = Path.Combine(Path.GetDirectoryName(doc.PathName.Replace("\", "/")), "计价.xml")
        Try
            Assert.That(CommInit.InitIncludeFuncAndProperty(New ExternalCommandData(New UIApplication(doc.Application)), New WeltaNia.Init()), [Is].True)
            WriteBillResults(doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf"))
            Using box As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target),
                  window As New ModalFormDriver(Of WeltaNia.XmlOutForm)(Sub(f) CType(f.Controls.Find("BtnYes", True).Single(), Button).PerformClick())
                Call New WeltaNia.XmlOutForm().ShowDialog()
                If window.Failure IsNot Nothing Then Throw window.Failure
                Assert.That(dialogs.Shown, [Is].EqualTo({"SaveFileDialog"}))
                Assert.That(box.Texts, [Is].EqualTo({"导出完成！"}))
            End Using
            Dim xml As New XmlDocument()
            xml.Load(target)
            Dim division = xml.SelectSingleNode("/gczjwj/dxgc/dwgc/fxgc")
            Assert.That(division.Attributes("mc").Value, [Is].EqualTo("给排水"))
            ' the DN25 pipes (5 + 3) under one bill, the DN50 pipe under a second, renumbered (编码重排后); each with its
            ' quota, named with the remark
            Dim bills = division.SelectNodes("qdxm/qd").Cast(Of XmlElement)().ToList()
            Assert.That(bills.Select(Function(q) q.GetAttribute("bh") & " " & q.GetAttribute("mc") & " " & q.GetAttribute("dorletor")),
                        [Is].EqualTo({"031001001 镀锌钢管 8", "031001002 镀锌钢管 7"}))
            Assert.That(bills.Select(Function(q) String.Join(",", q.SelectNodes("dexm/de").Cast(Of XmlElement)().Select(
                                         Function(d) d.GetAttribute("bh") & " " & d.GetAttribute("mc") & " " & d.GetAttribute("dorletor")))),
                        [Is].EqualTo({"10-1 镀锌钢管安装 DN25 8", "10-1 镀锌钢管安装 DN50 7"}))
        Finally
            CommInit.ProjecDBDispose(doc)
        End Try
    End Sub
End Class
