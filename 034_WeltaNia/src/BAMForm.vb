' Copies custom computation results from a database opened through SqlDB.DbClass into two
' destinations: a bamresult table in a separate SQLite file, and an .xls workbook built with NPOI.
' Both paths run the same join of ins_compute_zdy_result with sys_cpt_zdy_detail and keep its nine
' columns in order. Btnsdb first opens the SQLite file into the shared conn through InitDB, then
' logs db in with the path picked through Button2 and copies the rows. Button3 only logs in and
' exports, so it needs no SQLite connection.
Imports System.Data.SQLite
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.Util
Imports SqlDB


Public Class BAMForm
    ''' <summary>
    ''' Shared with InitDB, which opens conn and points dbcmd at it; LoadResult relies on conn
    ''' already being open.
    ''' </summary>
    Dim dbcmd As SQLiteCommand
    Dim conn As SQLiteConnection
    Dim db As SqlDB.DbClass
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Btnsdb.Click
        ' InitDB returns False for an empty path or for any failure while opening, so nothing is
        ' read or deleted unless the SQLite target opened.
        If Not InitDB(txtsdb.Text) Then Exit Sub
        db = New DbClass
        db.DbLogin(txtmd.Text, "YOUR_DB_PASSWORD")
        LoadResult()


    End Sub

    Private Sub LoadResult()

        Dim FID As Integer = 0
        Dim mfjds As DataSet = Nothing
        ' Joins each result row to its detail row through a.pid = b.id; these nine columns, in
        ' this order, are what bamresult receives by position and what the sheet header labels.
        Dim sql As String = "select b.qd_no,b.qd_name,b.qd_dw,b.countitem,a.fid,a.position,a.formula,a.result,a.name  from ins_compute_zdy_result a,sys_cpt_zdy_detail b where a.pid=b.id"
        db.SqlParameters.Clear()

        db.QueryInterfacePara(sql, mfjds, "")
        '使用ADO.NET的Command元素的功能
        If mfjds Is Nothing Then Exit Sub
        ' With no result set, or an empty one, the method returns silently and leaves the existing
        ' bamresult rows untouched.
        If mfjds.Tables(0).Rows.Count = 0 Then Exit Sub
        Dim reader As SQLiteDataReader = Nothing

        Dim ss As New Collection

        dbcmd = New SQLiteCommand()
        dbcmd.Connection = conn
        ' All existing rows are cleared before inserting, so each import replaces the table's
        ' contents rather than appending to them.
        sql = "delete from bamresult"
        dbcmd.CommandText = sql
        dbcmd.ExecuteNonQuery()
        For i As Integer = 0 To mfjds.Tables(0).Rows.Count - 1
            ' The insert names no columns, so bamresult must have exactly nine columns in the
            ' query's order.
            sql = "insert into bamresult values(@p0,@p1,@p2,@p3,@p4,@p5,@p6,@p7,@p8)"
            dbcmd.CommandText = sql
            dbcmd.Parameters.Clear()
            ' Values are bound as text via ToString, which turns a NULL into an empty string.
            dbcmd.Parameters.AddWithValue("@p0", mfjds.Tables(0).Rows(i).Item(0).ToString)
            dbcmd.Parameters.AddWithValue("@p1", mfjds.Tables(0).Rows(i).Item(1).ToString)
            dbcmd.Parameters.AddWithValue("@p2", mfjds.Tables(0).Rows(i).Item(2).ToString)
            dbcmd.Parameters.AddWithValue("@p3", mfjds.Tables(0).Rows(i).Item(3).ToString)
            ' fid is the one column bound with its original value and type, so a NULL here goes in
            ' as DBNull.
            dbcmd.Parameters.AddWithValue("@p4", mfjds.Tables(0).Rows(i).Item(4))
            dbcmd.Parameters.AddWithValue("@p5", mfjds.Tables(0).Rows(i).Item(5).ToString)
            dbcmd.Parameters.AddWithValue("@p6", mfjds.Tables(0).Rows(i).Item(6).ToString)
            dbcmd.Parameters.AddWithValue("@p7", mfjds.Tables(0).Rows(i).Item(7).ToString)
            dbcmd.Parameters.AddWithValue("@p8", mfjds.Tables(0).Rows(i).Item(8).ToString)
            dbcmd.ExecuteNonQuery()
        Next
        MsgBox("导入成功！")
        
    End Sub

    Public Function InitDB(ByVal mdbSource As String, Optional ByVal password As String = "") As Boolean
        ' Returns False instead of throwing; any exception while building or opening the
        ' connection is caught and reported the same way.
        If mdbSource = "" Then Return False
        Try
            ' The previous connection is disposed first, so repeated clicks do not keep an earlier
            ' file open.
            If conn IsNot Nothing Then conn.Dispose()
            conn = New SQLiteConnection()
            Dim builder As New SQLiteConnectionStringBuilder()
            builder.DataSource = mdbSource
            builder.Password = password
            conn.ConnectionString = builder.ToString()
            conn.Open()
            dbcmd = New SQLiteCommand()
            dbcmd.Connection = conn

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim opf As New OpenFileDialog
        Dim _startPath As String = Application.StartupPath
        ' The start folder is resolved two levels above the executable's folder and created if
        ' missing, so the dialog has an existing folder to open in.
        _startPath = _startPath & "\..\..\publish\WELSAVIO\Data\Default"
        If Not System.IO.Directory.Exists(_startPath) Then
            System.IO.Directory.CreateDirectory(_startPath)
        End If
        opf.InitialDirectory = _startPath
        opf.Filter = "sdf文件(*.*)|*.*"
        opf.DefaultExt = "*"
        opf.Title = "打开"
        If opf.ShowDialog() = DialogResult.Cancel Then Return


        ' Only records the chosen path; DbLogin opens that file later, when Btnsdb or Button3 is
        ' clicked.
        txtmd.Text = opf.FileName
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
       
        ' The export reads through db alone, so it works without InitDB having opened a SQLite
        ' file.
        db = New DbClass
        db.DbLogin(txtmd.Text, "YOUR_DB_PASSWORD")
        ExpExcel()

    End Sub
    ''' <summary>
    ''' Writes the nine column captions into row 0 of curSheet with a bold, bordered style and sets
    ''' column widths and print layout. ExpExcel calls it for the first sheet and for each overflow
    ''' sheet, so data rows start at index 1.
    ''' </summary>
    Protected Sub SetDetailExcelHead(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        curSheet.DisplayGridlines = False
        Dim rowIndex As Integer = 0
        Dim cellIndex As Integer = 0

        rowIndex = 0
        Dim row As HSSFRow
        Dim cell As HSSFCell


        '设置标题样式
        Dim font As HSSFFont = workbook.CreateFont()
        font.FontHeightInPoints = 16
        font.Boldweight = HSSFFont.BOLDWEIGHT_BOLD

        Dim cellStyle As HSSFCellStyle = workbook.CreateCellStyle()
        cellStyle.SetFont(font)
        cellStyle.Alignment = HorizontalAlignment.CENTER_SELECTION
        cellStyle.VerticalAlignment = VerticalAlignment.CENTER
        cellStyle.WrapText = True

        ' Widths are in 1/256 of a character, so 20 * 256 is 20 characters wide; column 5
        ' (position) gets 45.
        curSheet.SetColumnWidth(0, 20 * 256)
        curSheet.SetColumnWidth(1, 20 * 256)
        curSheet.SetColumnWidth(2, 20 * 256)
        curSheet.SetColumnWidth(3, 20 * 256)
        curSheet.SetColumnWidth(4, 10 * 256)
        curSheet.SetColumnWidth(5, 45 * 256)
        curSheet.SetColumnWidth(6, 20 * 256)
        curSheet.SetColumnWidth(7, 20 * 256)
        curSheet.SetColumnWidth(8, 20 * 256)

        '表头样式
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11
        font.Boldweight = HSSFFont.BOLDWEIGHT_BOLD

        cellStyle = workbook.CreateCellStyle()
        cellStyle.SetFont(font)
        cellStyle.Alignment = HorizontalAlignment.CENTER
        cellStyle.BorderBottom = BorderStyle.THIN
        cellStyle.BorderRight = BorderStyle.THIN
        cellStyle.BorderTop = BorderStyle.THIN
        cellStyle.BorderLeft = BorderStyle.THIN
        cellStyle.WrapText = True


        '创建本页表头信息
        row = curSheet.CreateRow(0)
        cell = row.CreateCell(0)
        cell.SetCellValue("qd_no")
        cell.CellStyle = cellStyle
        cell = row.CreateCell(1)
        cell.SetCellValue("qd_name")
        cell.CellStyle = cellStyle
        cell = row.CreateCell(2)
        cell.SetCellValue("qd_dw")
        cell.CellStyle = cellStyle
        cell = row.CreateCell(3)
        cell.SetCellValue("countitem")
        cell.CellStyle = cellStyle
        cell = row.CreateCell(4)
        cell.SetCellValue("fid")
        cell.CellStyle = cellStyle
        cell = row.CreateCell(5)
        cell.SetCellValue("position")
        cell.CellStyle = cellStyle
        cell = row.CreateCell(6)
        cell.SetCellValue("formula")
        cell.CellStyle = cellStyle
        cell = row.CreateCell(7)
        cell.SetCellValue("result")
        cell.CellStyle = cellStyle
        cell = row.CreateCell(8)
        cell.SetCellValue("name")
        cell.CellStyle = cellStyle

        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8        'A3


    End Sub
    Private Sub ExpExcel()
        '导出Excel表格

        Dim opf As New SaveFileDialog
        opf.Filter = "计算式(*.xls)|*.xls"
        opf.DefaultExt = "xls"
        opf.Title = "导出Excel"
        opf.FileName = "蓝海计算结果"
        ' Cancelling the save dialog returns before any query runs or any file is written.
        If opf.ShowDialog() = DialogResult.Cancel Then Return

        Dim filePath As String = opf.FileName


        Dim workbook As HSSFWorkbook = New HSSFWorkbook()
        Dim curSheet As HSSFSheet = workbook.CreateSheet("列表1")
        Dim rowIndex As Integer = 0
        Dim cellIndex As Integer = 0
        ' j is the number for the next overflow sheet; the first sheet is created by hand, so
        ' numbering continues from 2.
        Dim j As Integer = 2
        Dim headstr As String

        SetDetailExcelHead(workbook, curSheet, "蓝海计算结果")
        Dim mfjds As DataSet = Nothing

        Dim sql As String = "select b.qd_no,b.qd_name,b.qd_dw,b.countitem,a.fid,a.position,a.formula,a.result,a.name  from ins_compute_zdy_result a,sys_cpt_zdy_detail b where a.pid=b.id"

        db.SqlParameters.Clear()

        db.QueryInterfacePara(sql, mfjds, "")
        ' A Nothing result exits with no file and no message, while an empty table still falls
        ' through and writes a workbook with only the header.
        If mfjds Is Nothing Then Exit Sub

        ' m is the next row index on the current sheet, starting at 1 below the header row.
        Dim m As Integer = 1
        For i As Integer = 0 To mfjds.Tables(0).Rows.Count - 1
            Dim row As HSSFRow = curSheet.CreateRow(m)

            m = m + 1
            Dim cell As HSSFCell


            cell = row.CreateCell(0)
            ' Column 0 is written via ToString, which already yields an empty string for NULL; the
            ' other columns go through CellValue.
            cell.SetCellValue(mfjds.Tables(0).Rows(i).Item(0).ToString)

            cell = row.CreateCell(1)
            cell.SetCellValue(CellValue(mfjds.Tables(0).Rows(i).Item(1)))
            cell = row.CreateCell(2)
            cell.SetCellValue(CellValue(mfjds.Tables(0).Rows(i).Item(2)))

            cell = row.CreateCell(3)
            cell.SetCellValue(CellValue(mfjds.Tables(0).Rows(i).Item(3)))
            cell = row.CreateCell(4)
            cell.SetCellValue(CellValue(mfjds.Tables(0).Rows(i).Item(4)))

            cell = row.CreateCell(5)
            cell.SetCellValue(CellValue(mfjds.Tables(0).Rows(i).Item(5)))

            cell = row.CreateCell(6)
            cell.SetCellValue(CellValue(mfjds.Tables(0).Rows(i).Item(6)))

            cell = row.CreateCell(7)
            cell.SetCellValue(CellValue(mfjds.Tables(0).Rows(i).Item(7)))
            cell = row.CreateCell(8)
            cell.SetCellValue(CellValue(mfjds.Tables(0).Rows(i).Item(8)))

            ' An .xls sheet holds 65,536 rows (indexes 0 to 65535). Once row 65535 has been
            ' written, m becomes 65536, so a fresh sheet with its own header is started and m
            ' resets to 1. Each sheet therefore holds the header plus 65,535 data rows.
            If m > 65535 Then
                curSheet = workbook.CreateSheet("列表" & j)

                SetDetailExcelHead(workbook, curSheet, "蓝海计算结果")

                j = j + 1
                m = 1
            End If
        Next


        '写工作表到文件中
        Try
            ' FileMode.Create overwrites an existing file, and the whole workbook is serialized
            ' only after every row is built.
            Using fs As New FileStream(filePath, FileMode.Create)
                workbook.Write(fs)
            End Using
        Catch ex As IO.IOException
            ' Any IOException is reported as the file being open and ends the export; other
            ' exception types are not caught here.
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "导出EXECl文件")
            Exit Sub
        End Try
        workbook = Nothing
        curSheet = Nothing
        MsgBox("导出报表成功")

    End Sub

    Private Function CellValue(ByVal v As Object) As Object
        ' Maps DBNull to an empty string so NULL columns become empty text cells; every other
        ' value is passed through unchanged.
        If IsDBNull(v) Then Return ""
        Return v
    End Function

    Private Sub BAMForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub
End Class
