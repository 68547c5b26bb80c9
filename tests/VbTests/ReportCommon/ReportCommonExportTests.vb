Imports System.Drawing.Printing
Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel
Imports NUnit.Framework
Imports ReportCommonLib

''' <summary>
''' 导出Excel of the installation report window (034 ChaKanForm, behind its dongle check): the window hands the tree
''' it shows to SumModeReport (the quantity summaries) or DetailModeReport (the calculation formulas) with Init, then
''' calls ExpExcel, which asks for the file and writes the rows. Each test reads the workbook back.
''' </summary>
<TestFixture>
Public Class ReportCommonExportTests
    Private _project As ReportCommonProject

    <SetUp>
    Public Sub MakeProject()
        _project = New ReportCommonProject()
    End Sub

    <TearDown>
    Public Sub RemoveProject()
        _project.Dispose()
    End Sub

    Private Shared ReadOnly SumColumns As String() = {"序号", "项目编码", "项目名称", "单位", "工程量"}

    Private Shared Function BillTree() As DevExpress.XtraTreeList.TreeList
        Return ReportCommonProject.TreeOf(SumColumns,
            {"1", "010502001", "矩形柱", "m3", "1.65"},
            {"-", "", "", "1层", "", "0.75"},
            {"-", "", "", "2~3层", "", "0.9"},
            {"2", "011702002", "矩形柱模板", "m2", "6"})
    End Function

    Private Function Export(report As Action, fileName As String) As ISheet
        Dim target = Path.Combine(_project.Folder, fileName)
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target)
            report()
            Assert.That(boxes.Texts, [Has].Member("导出报表成功"))
        End Using
        Using stream = File.OpenRead(target)
            Return New XSSFWorkbook(stream).GetSheetAt(0)
        End Using
    End Function

    Private Shared Function Cells(row As IRow) As String()
        Return Enumerable.Range(0, row.LastCellNum).Select(Function(i) If(row.GetCell(i)?.StringCellValue, "")).ToArray()
    End Function

    <Test>
    Public Sub QuantitySummaryExportsTheTreeUnderItsTitleAndProject()
        Dim tl = BillTree()
        Dim summary As New SumModeReport
        Assert.That(summary.Init(tl, New PrintDocument(), 1, "分部清单工程量", tl.Columns, False, False, -1, ReportBaseClass.ReportMode.SUM), [Is].True)
        Dim sheet = Export(Sub() summary.ExpExcel(Nothing, EventArgs.Empty), "汇总.xlsx")

        Assert.That(sheet.GetRow(0).GetCell(0).StringCellValue, [Is].EqualTo("分部清单工程量"))
        Assert.That(sheet.GetRow(1).GetCell(0).StringCellValue, [Is].EqualTo("工程名称：办公楼"))
        Assert.That(Cells(sheet.GetRow(2)), [Is].EqualTo(SumColumns))
        ' the bill items and, under the first, its floors, in the tree's order
        Assert.That(Cells(sheet.GetRow(3)), [Is].EqualTo({"1", "010502001", "矩形柱", "m3", "1.65"}))
        Assert.That(Cells(sheet.GetRow(4)), [Is].EqualTo({"", "", "1层", "", "0.75"}))
        Assert.That(Cells(sheet.GetRow(5)), [Is].EqualTo({"", "", "2~3层", "", "0.9"}))
        Assert.That(Cells(sheet.GetRow(6)), [Is].EqualTo({"2", "011702002", "矩形柱模板", "m2", "6"}))
        Assert.That(sheet.LastRowNum, [Is].EqualTo(6))
    End Sub

    <Test>
    Public Sub FormulaDetailExportsEachPositionUnderItsComponent()
        ' the bill formula tree: section, bill item, floor, component, positions; the last column (the element id that
        ' locates a row in the model) stays hidden
        Dim tl = ReportCommonProject.TreeOf({"序号", "名称", "单位", "工程量", "计算式", "图形定位id"},
            {"", "混凝土及钢筋混凝土工程", "", "", "", ""},
            {"-", "1", "010502001 矩形柱", "m3", "1.65", "", ""},
            {"-", "-", "", "1层", "", "0.75", "", ""},
            {"-", "-", "-", "", "KZ1", "", "0.75", "", ""},
            {"-", "-", "-", "-", "1", "A/1", "m3", "0.75", "0.5*0.5*3", "101"},
            {"-", "-", "", "2~3层", "", "0.9", "", ""},
            {"-", "-", "-", "", "KZ1", "", "0.9", "", ""},
            {"-", "-", "-", "-", "1", "B/1", "m3", "0.45", "0.5*0.6*1.5", "102"},
            {"-", "-", "-", "-", "2", "B/2", "m3", "0.45", "0.5*0.6*1.5", "103"})
        tl.Columns(5).Visible = False
        Dim detail As New DetailModeReport
        Assert.That(detail.Init(tl, New PrintDocument(), 4, "分部清单", tl.Columns, False, False, -1, ReportBaseClass.ReportMode.FBFXCSQDDEDetail), [Is].True)
        Dim sheet = Export(Sub() detail.ExpExcel(Nothing, EventArgs.Empty), "明细.xlsx")

        Assert.That(sheet.GetRow(0).GetCell(0).StringCellValue, [Is].EqualTo("分部清单"))
        Assert.That(Cells(sheet.GetRow(2)), [Is].EqualTo({"序号", "项目名称/构件位置", "", "单位", "工程量", "计算式子"}))
        Assert.That(Cells(sheet.GetRow(4)), [Is].EqualTo({"1", "010502001 矩形柱", "010502001 矩形柱", "m3", "1.65", ""}))
        Assert.That(Cells(sheet.GetRow(5)), [Is].EqualTo({"", "1层", "1层", "", "0.75"}))
        ' a component gets no row of its own: its name and quantity head the column beside its positions
        Assert.That(Cells(sheet.GetRow(6)), [Is].EqualTo({"1", "【KZ1】0.75", "A/1", "m3", "0.75", "0.5*0.5*3"}))
        Assert.That(Cells(sheet.GetRow(7)), [Is].EqualTo({"", "2~3层", "2~3层", "", "0.9"}))
        Assert.That(Cells(sheet.GetRow(8)), [Is].EqualTo({"1", "【KZ1】0.9", "B/1", "m3", "0.45", "0.5*0.6*1.5"}))
        Assert.That(Cells(sheet.GetRow(9)), [Is].EqualTo({"2", "", "B/2", "m3", "0.45", "0.5*0.6*1.5"}))
        Assert.That(sheet.LastRowNum, [Is].EqualTo(9))
        ' the label spans the rows of the component's two positions
        Assert.That(sheet.MergedRegions.Select(Function(m) m.FormatAsString()), [Has].Member("B9:B10"))
    End Sub
    <Test>
    Public Sub BatchExportWritesEachChosenTableToASheetOfOneWorkbook()
        ' 批量导出 (021's report window): the file is asked for once, each chosen table becomes a sheet, then Save
        Dim target = Path.Combine(_project.Folder, "批量结果.xlsx")
        Dim batch As New BatchExport()
        Using boxes As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target)
            Assert.That(batch.Init(), [Is].True)
            Dim bills = BillTree()
            batch.ExpAutoColumnReportExcel(bills, "分部分项工程量清单", bills.Columns, False, Nothing)
            Dim measures = ReportCommonProject.TreeOf(SumColumns, {"1", "011702002", "矩形柱模板", "m2", "6"})
            batch.ExpAutoColumnReportExcel(measures, "措施项目清单", measures.Columns, False, Nothing)
            batch.Save()
            Assert.That(boxes.Texts, [Is].EqualTo({"导出报表成功"}))
        End Using

        Using stream = File.OpenRead(target)
            Dim book As New XSSFWorkbook(stream)
            Assert.That(Enumerable.Range(0, book.NumberOfSheets).Select(Function(i) book.GetSheetName(i)), [Is].EqualTo({"分部分项工程量清单-1", "措施项目清单-1"}))
            Dim first = book.GetSheetAt(0)
            Assert.That(first.GetRow(0).GetCell(0).StringCellValue, [Is].EqualTo("分部分项工程量清单"))
            Assert.That(Cells(first.GetRow(4)), [Is].EqualTo({"", "", "1层", "", "0.75"}))
            Assert.That(first.LastRowNum, [Is].EqualTo(6))
            Dim second = book.GetSheetAt(1)
            Assert.That(Cells(second.GetRow(3)), [Is].EqualTo({"1", "011702002", "矩形柱模板", "m2", "6"}))
            Assert.That(second.LastRowNum, [Is].EqualTo(3))
        End Using
    End Sub
End Class
