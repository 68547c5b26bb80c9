Imports System.Data.SqlServerCe
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NUnit.Framework

''' <summary>
''' 导出算量明细 (034 OutPutBAMCommand, behind its dongle check): the command finds the project's calculation database
''' beside the model and hands it to OutPutSLMX.ExportSLMX, which asks where to save and writes the civil/installation
''' results (with their bill item and its features) and the rebar results to one .xls workbook. The tests make the
''' project database (SQL Server Compact through its stand-in) and read the workbook back.
''' </summary>
<TestFixture>
Public Class BamExportTests
    Private _folder As String
    Private _dbFile As String

    <SetUp>
    Public Sub MakeProject()
        _folder = Path.Combine(Path.GetTempPath(), "weltania-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(_folder)
        _dbFile = Path.Combine(_folder, "办公楼.cxt")
        Using engine As New SqlCeEngine("Data Source=" & _dbFile)
            engine.CreateDatabase()
        End Using
        Dim db As New SqlDB.DbClass()
        db.DbLogin(_dbFile, "")
        For Each statement In {
                "create table pub_cpt_item_detail (id int, qd_no nvarchar(20), qd_name nvarchar(50), qd_dw nvarchar(10), property nvarchar(20))",
                "create table sys_qd_xmtz2 (fx_no nvarchar(20), tz_nr nvarchar(100))",
                "create table ins_compute_result (id int, pid int, floorfrom int, floorto int, papername nvarchar(20), cptclass nvarchar(20), fno nvarchar(20), fid int, name nvarchar(20), position nvarchar(20), formula nvarchar(100), result float, pfid int, orderid int, remark nvarchar(20), TQD nvarchar(10))",
                "create table gj_compute_result (id int, th nvarchar(10), gh nvarchar(10), zj int, gs int, dgcd int, dgzl float, gjzl float, zgs int, hjzl float, jsj nvarchar(50), gszj nvarchar(50), jtgs int, jtzs int, dcjts int, dcjtcd int, zhujie nvarchar(20), djfs nvarchar(10), pid int, fid int, type nvarchar(10), name nvarchar(20), lb nvarchar(10))",
                "insert into pub_cpt_item_detail values (7, '030801001', '镀锌钢管', 'm', 'DN25')",
                "insert into sys_qd_xmtz2 values ('030801001', '1.安装部位:室内')",
                "insert into ins_compute_result values (1, 7, 1, 1, 'P-1', '给水管', 'GS1', 101, '给水管DN25', 'A/1', '3.2+1.3', 4.5, 0, 1, '', '0')",
                "insert into ins_compute_result values (2, 99, 2, 3, 'P-2', '阀门', 'FM1', 102, '截止阀', 'B/2', '1', 1, 0, 2, '', '0')",
                "insert into gj_compute_result values (5, 'KZ', '1', 20, 8, 3600, 8.88, 71.04, 8, 71.04, '3000+600', '8', 0, 0, 0, 0, '纵筋', '绑扎', 3, 201, '柱', 'KZ1', 'HRB400')"}
            db.SqlParameters.Clear()
            If Not db.ExecSQLPara(statement, True, "") Then Throw New InvalidOperationException(statement)
        Next
        db.Dispose()
    End Sub

    <TearDown>
    Public Sub RemoveProject()
        Try
            Directory.Delete(_folder, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Shared Function Cells(row As IRow) As String()
        Return Enumerable.Range(0, row.LastCellNum).Select(Function(i) If(row.GetCell(i)?.ToString(), "")).ToArray()
    End Function

    ''' <summary>what the command does once the dongle check has passed, with the project database found beside the model;
    ''' gives the texts of the message boxes shown</summary>
    Private Function Export(target As String) As List(Of String)
        Using watcher As New MessageBoxWatcher(), dialogs As New FileDialogDriver(target)
            Dim bam As New WeltaNia.OutPutSLMX()
            bam.proTJGJPath = _dbFile
            bam.ExportSLMX()
            Return watcher.Texts.ToList()
        End Using
    End Function

    <Test>
    Public Sub WritesTheResultsWithTheirBillItemsAndTheRebarResultsToTwoSheets()
        Dim target = Path.Combine(_folder, "计算结果.xls")
        Dim boxes = Export(target)
        Assert.That(boxes, [Is].EqualTo({"导出算量明细成功"}))

        Using stream = File.OpenRead(target)
            Dim book As New HSSFWorkbook(stream)
            Assert.That(Enumerable.Range(0, book.NumberOfSheets).Select(Function(i) book.GetSheetName(i)), [Is].EqualTo({"土建结果1", "钢筋结果1"}))
            Dim civil = book.GetSheetAt(0)
            Assert.That(Cells(civil.GetRow(0)).Take(6), [Is].EqualTo({"tz_nr", "qd_no", "qd_name", "qd_dw", "qd_type", "id"}))
            ' the result joined to its bill item (pid) and the item's features (by bill number)
            Assert.That(Cells(civil.GetRow(1)), [Is].EqualTo({"1.安装部位:室内", "030801001", "镀锌钢管", "m", "DN25",
                "1", "7", "1", "1", "P-1", "给水管", "GS1", "101", "给水管DN25", "A/1", "3.2+1.3", "4.5", "0", "1", "", "0"}))
            ' a result whose bill item is gone is still written, with the bill cells blank
            Assert.That(Cells(civil.GetRow(2)).Take(6), [Is].EqualTo({"", "", "", "", "", "2"}))
            Assert.That(Cells(civil.GetRow(2))(13), [Is].EqualTo("截止阀"))
            Assert.That(civil.LastRowNum, [Is].EqualTo(2))

            Dim rebar = book.GetSheetAt(1)
            Dim row = Cells(rebar.GetRow(1))
            Assert.That(row.Take(5), [Is].EqualTo({"5", "KZ", "1", "20", "8"}))
            Assert.That(row(7), [Is].EqualTo("71.04"))
            Assert.That(row.Skip(20).Take(3), [Is].EqualTo({"柱", "KZ1", "HRB400"}))
            Assert.That(rebar.LastRowNum, [Is].EqualTo(1))
        End Using
    End Sub

    <Test>
    Public Sub WithNoDatabaseBesideTheModelTheUserIsAskedForIt()
        ' the command leaves the path unset when no .cxt file stands beside the model
        Dim target = Path.Combine(_folder, "计算结果.xls")
        Using watcher As New MessageBoxWatcher(), dialogs As New FileDialogDriver(_dbFile, target)
            Dim bam As New WeltaNia.OutPutSLMX()
            bam.ExportSLMX()
            Assert.That(dialogs.Shown, [Is].EqualTo({"OpenFileDialog", "SaveFileDialog"}))
            Assert.That(watcher.Texts, [Is].EqualTo({"导出算量明细成功"}))
        End Using
        Using stream = File.OpenRead(target)
            Assert.That(New HSSFWorkbook(stream).GetSheetAt(0).GetRow(1).GetCell(2).StringCellValue, [Is].EqualTo("镀锌钢管"))
        End Using
    End Sub

    <Test>
    Public Sub CancellingTheSaveDialogWritesNothing()
        Using watcher As New MessageBoxWatcher(), dialogs As New FileDialogDriver()
            Dim bam As New WeltaNia.OutPutSLMX()
            bam.proTJGJPath = _dbFile
            bam.ExportSLMX()
            Assert.That(dialogs.Shown, [Is].EqualTo({"SaveFileDialog"}))
            Assert.That(watcher.Texts, [Is].Empty)
        End Using
        Assert.That(Directory.GetFiles(_folder, "*.xls"), [Is].Empty)
    End Sub

    <Test>
    Public Sub AWorkbookHeldOpenElsewhereIsReportedAndNotClaimedAsDone()
        Dim target = Path.Combine(_folder, "计算结果.xls")
        Dim boxes As List(Of String)
        Using held As New FileStream(target, FileMode.Create, FileAccess.ReadWrite, FileShare.None)
            boxes = Export(target)
        End Using
        ' (the save dialog first asks whether to replace the file, answered yes)
        Assert.That(boxes.Last(), [Is].EqualTo("此文件已打开，请关闭后在导出"))
        Assert.That(boxes, [Has].No.Member("导出算量明细成功"))
    End Sub
End Class
