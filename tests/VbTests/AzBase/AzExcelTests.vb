Imports System.IO
Imports NUnit.Framework
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports AZCommInit
Imports RaldaZa.Az3D.Base

''' <summary>
''' The installation results written to Excel (049 ProjectDocument3D.ExcelOut, NPOIExcel): the enterprise report
''' joins the single-component results with their bill items in the project database and writes one row per bill
''' code, floor, component and property set, under the captions of the result model.
''' </summary>
<TestFixture>
Public Class AzExcelTests
    Private Shared Function OpenProject(name As String) As Autodesk.Revit.DB.Document
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, name)
        CommInit.InitProperty(doc)
        Assert.That(CommInit.ProjectDocment3DManager, [Is].Not.Null)
        ' a bill item (清单 031001001, metres) and the results computed under it: pipe 101 twice with the same property
        ' set, valve 102 with no result
        AzProjects.Execute(doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf"),
            "insert into pub_cpt_item_detail_auto (id, PID, parent_id, qd_no, qd_name, qd_dw, property, calcrule) values (1, 7, '0', '031001001', '镀锌钢管', 'm', '清单', '长度')",
            "insert into ins_compute_result_auto (id, pid, floorfrom, floorto, cptclass, fid, name, position, formula, result, TQD) values (1, 1, 1, 1, '给排水|管道', 101, 'DN50', 'F1', '3+2', '5', '11')",
            "insert into ins_compute_result_auto (id, pid, floorfrom, floorto, cptclass, fid, name, position, formula, result, TQD) values (2, 1, 1, 1, '给排水|管道', 101, 'DN50', 'F1', '4+5', '9', '11')",
            "insert into ins_compute_result_auto (id, pid, floorfrom, floorto, cptclass, fid, name, position, formula, result, TQD) values (3, 1, 2, 2, '阀门', 102, 'DN50闸阀', 'F2', '', null, '')")
        Return doc
    End Function

    ''' <summary>The rows of the first sheet, each as caption → text.</summary>
    Private Shared Function ReadBack(file As String, ByRef sheetName As String) As List(Of Dictionary(Of String, String))
        Using stream As New FileStream(file, FileMode.Open, FileAccess.Read)
            Dim book As New XSSFWorkbook(stream)
            Dim sheet = book.GetSheetAt(0)
            sheetName = sheet.SheetName
            Dim head = sheet.GetRow(0)
            Dim rows As New List(Of Dictionary(Of String, String))
            For r = 1 To sheet.LastRowNum
                Dim row = sheet.GetRow(r)
                Dim d As New Dictionary(Of String, String)
                For c = 0 To head.LastCellNum - 1
                    d(head.GetCell(c).StringCellValue) = row.GetCell(c).StringCellValue
                Next
                rows.Add(d)
            Next
            Return rows
        End Using
    End Function

    <Test>
    Public Sub TheEnterpriseReportWritesOneRowPerBillCodeFloorComponentAndPropertySet()
        Dim doc = OpenProject("Report")
        Dim file As String = Path.Combine(Path.GetTempPath(), "az-report-" & Guid.NewGuid().ToString("N") & ".xlsx")
        Using box As New MessageBoxWatcher()
            Assert.That(CommInit.ProjectDocment3DManager.ExcelOut(file, ExcelOutType.企业报表), [Is].True)
            Assert.That(box.Texts, [Is].Empty)
        End Using

        Dim sheetName As String = Nothing
        Dim rows = ReadBack(file, sheetName)
        Assert.That(sheetName, [Is].EqualTo("安装结果1"))
        ' the second result of pipe 101 (same code, floor, component and property set) is left out
        Assert.That(rows.Select(Function(r) r("构件ID")), [Is].EqualTo({"101", "102"}))
        Dim pipe = rows(0)
        Assert.That({pipe("清单定额编码"), pipe("清单定额名称"), pipe("单位"), pipe("类型"), pipe("计算项目")},
                    [Is].EqualTo({"031001001", "镀锌钢管", "m", "清单", "长度"}))
        ' "专业|构件类型" is split; a class without "|" keeps its speciality empty
        Assert.That({pipe("专业类型"), pipe("构件类型"), pipe("表达式"), pipe("计算结果"), pipe("起始楼层")},
                    [Is].EqualTo({"给排水", "管道", "3+2", "5", "1"}))
        Dim valve = rows(1)
        Assert.That({valve("专业类型"), valve("构件类型"), valve("计算结果"), valve("起始楼层")}, [Is].EqualTo({"", "阀门", "0", "2"}))
        ' columns marked not visible are not written
        Assert.That(pipe.Keys, Has.No.Member("属性ID").And.No.Member("ID").And.No.Member("是否清单"))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub QuotaItemsUnderOneBillAreNumberedOneAfterAnother()
        AzProjects.UseShippedFiles()
        Dim doc = AzProjects.OpenModel(<Model version="2019"><Level id="2" name="F1" elevation="0"/></Model>, "Order")
        CommInit.InitProperty(doc)
        Assert.That(CommInit.ProjectDocment3DManager, [Is].Not.Null)
        ' a bill item with one result, and two quota items under it (parent_id 1), each with a result
        AzProjects.Execute(doc.PathName.Replace("\", "/").Replace(".rvt", ".sdf"),
            "insert into pub_cpt_item_detail_auto (id, PID, parent_id, qd_no, qd_name, qd_dw, property, calcrule) values (1, 7, '0', '031001001', '镀锌钢管', 'm', '清单', '长度')",
            "insert into pub_cpt_item_detail_auto (id, PID, parent_id, qd_no, qd_name, qd_dw, property, calcrule) values (2, 7, '1', '10-1-1', '管道安装', 'm', '定额', '长度')",
            "insert into pub_cpt_item_detail_auto (id, PID, parent_id, qd_no, qd_name, qd_dw, property, calcrule) values (3, 7, '1', '10-1-2', '管道刷油', 'm', '定额', '长度')",
            "insert into ins_compute_result_auto (id, pid, floorfrom, floorto, cptclass, fid, name, position, formula, result, TQD) values (1, 1, 1, 1, '给排水|管道', 101, 'DN50', 'F1', '3+2', '5', '11')",
            "insert into ins_compute_result_auto (id, pid, floorfrom, floorto, cptclass, fid, name, position, formula, result, TQD) values (2, 2, 1, 1, '给排水|管道', 101, 'DN50', 'F1', '3+2', '5', '11')",
            "insert into ins_compute_result_auto (id, pid, floorfrom, floorto, cptclass, fid, name, position, formula, result, TQD) values (3, 3, 1, 1, '给排水|管道', 101, 'DN50', 'F1', '3+2', '5', '11')")
        Dim file As String = Path.Combine(Path.GetTempPath(), "az-order-" & Guid.NewGuid().ToString("N") & ".xlsx")
        Assert.That(CommInit.ProjectDocment3DManager.ExcelOut(file, ExcelOutType.dalletix), [Is].True)
        Dim sheetName As String = Nothing
        Assert.That(ReadBack(file, sheetName).Select(Function(r) r("计算结果序号")), [Is].EqualTo({"1", "1.1", "1.2"}))
        CommInit.ProjecDBDispose(doc)
    End Sub

    <Test>
    Public Sub WithNoPathTheWorkbookGoesBesideTheProjectDatabase()
        Dim doc = OpenProject("Beside")
        Dim expected As String = doc.PathName.Replace("\", "/").Replace(".rvt", ".xlsx")
        Assert.That(File.Exists(expected), [Is].False)
        Assert.That(CommInit.ProjectDocment3DManager.ExcelOut("", ExcelOutType.企业报表), [Is].True)
        Dim sheetName As String = Nothing
        Assert.That(ReadBack(expected, sheetName).Count, [Is].EqualTo(2))
        CommInit.ProjecDBDispose(doc)
    End Sub
End Class
