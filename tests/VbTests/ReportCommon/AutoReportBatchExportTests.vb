Imports System.IO
Imports NPOI.XSSF.UserModel
Imports NUnit.Framework

''' <summary>
''' 批量导出 of 021's water-supply report window (ChaKanReportForm): 021's BatchExport asks once for the workbook, writes
''' each report tree as a sheet (the item bill: 工程量汇总表 under the project's heading) and saves.
''' </summary>
<TestFixture>
Public Class AutoReportBatchExportTests
    <Test>
    Public Sub ItemBillSheetHoldsTheTreeRowsUnderTheHeading()
        Dim folder = Path.Combine(Path.GetTempPath(), "autoreport-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim target = Path.Combine(folder, "批量导出工程量.xlsx")
        Dim tree = ReportCommonProject.TreeOf({"序号", "项目编码", "项目名称", "项目特征", "单位", "工程量"},
                                              {"1", "031001006", "塑料给水管", "DN25", "m", "45.5"},
                                              {"-", "", "", "1层", "", "m", "20"},
                                              {"-", "", "", "2层", "", "m", "25.5"},
                                              {"2", "031003001", "螺纹阀门", "DN25", "个", "4"})
        Dim batch As New AutoReport.BatchExport()
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target)
            Assert.That(batch.Init(), [Is].True)
            batch.ExpItemBillExcel(tree, "给水系统", "办公楼")
            batch.Save()
            Assert.That(boxes.Texts.Single(), [Does].Contain("代码已经保存完毕"))
        End Using

        Using stream = File.OpenRead(target)
            Dim book As New XSSFWorkbook(stream)
            Dim sheet = book.GetSheet("给水系统工程量汇总表")
            Assert.That(sheet, [Is].Not.Null)
            Assert.That(sheet.GetRow(0).GetCell(0).StringCellValue, [Is].EqualTo("总计价表"))
            Assert.That(sheet.GetRow(1).GetCell(0).StringCellValue, [Is].EqualTo("工程名称：办公楼"))
            Dim cells = Function(r As Integer) Enumerable.Range(0, 6).Select(Function(c) sheet.GetRow(r).GetCell(c).StringCellValue).ToArray()
            ' the rows in tree order: each item followed by its floors
            Assert.That(cells(5), [Is].EqualTo({"1", "031001006", "塑料给水管", "DN25", "m", "45.5"}))
            Assert.That(cells(6), [Is].EqualTo({"", "", "1层", "", "m", "20"}))
            Assert.That(cells(7), [Is].EqualTo({"", "", "2层", "", "m", "25.5"}))
            Assert.That(cells(8), [Is].EqualTo({"2", "031003001", "螺纹阀门", "DN25", "个", "4"}))
            Assert.That(sheet.LastRowNum, [Is].EqualTo(8))
        End Using
        Directory.Delete(folder, True)
    End Sub
End Class
