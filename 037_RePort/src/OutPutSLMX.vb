Imports Microsoft.VisualBasic.Strings
Imports NPOI
Imports NPOI.SS.UserModel
Imports System.IO
Imports System.Data.SQLite

''' <summary>
''' Keeps the database path and the logged-in db object between ExportSLMX and ExpExcel. Once
''' proTJGJPath has been set, later exports on the same instance skip the file dialog.
''' </summary>
Public Class OutPutSLMX

    ''' <summary>
    ''' Path of the .num database file. A value set before ExportSLMX is used directly; otherwise
    ''' the path chosen in the dialog is stored here and kept for later exports.
    ''' </summary>
    Public proTJGJPath As String
    Public proAZPath As String
    Dim dbcmd As SQLiteCommand
    Dim conn As SQLiteConnection
    ''' <summary>
    ''' Created anew on each ExportSLMX call. Both queries in ExpExcel go through it, so ExpExcel
    ''' depends on ExportSLMX having logged in first.
    ''' </summary>
    Dim [db] As SqlDB.DbClass

    '导出生成的文件路径
    Public Sub ExportSLMX()

        ' VB string equality treats Nothing as equal to String.Empty, so a field that was never
        ' assigned also opens the dialog.
        If proTJGJPath = String.Empty Then
            Dim FbDg As New OpenFileDialog
            ' The dialog starts in the 历史文档 folder under the program directory. The folder is
            ' created on first use so that InitialDirectory always points at a folder that exists.
            Dim strCaiSDir As String = Application.StartupPath
            strCaiSDir = strCaiSDir + "\历史文档"
            If Not Directory.Exists(strCaiSDir) Then
                Directory.CreateDirectory(strCaiSDir)
            End If
            FbDg.InitialDirectory = strCaiSDir
            FbDg.Filter = "path files(*.num)|*.num"
            FbDg.DefaultExt = ".num"
            FbDg.Title = "请选择一个.num文件"
            ' vbCancel has the same value as DialogResult.Cancel. Cancelling therefore leaves
            ' proTJGJPath unchanged, opens no database and writes no file.
            If FbDg.ShowDialog() = vbCancel Then
                Exit Sub
            End If
            proTJGJPath = FbDg.FileName
        End If

        ' A fresh wrapper is logged in with the resolved path before ExpExcel, whose two queries
        ' both run through this object.
        db = New SqlDB.DbClass
        db.DbLogin(proTJGJPath, "")

        ExpExcel()

    End Sub


    Private Sub ExpExcel()

        ' The output path is requested before anything is built. Cancelling here writes nothing,
        ' although the database stays logged in.
        Dim dlg As New SaveFileDialog()
        dlg.Filter = "路灯设备导出表(*.xlsx)|*.xlsx"
        dlg.DefaultExt = ".xlsx"
        dlg.Title = "保存路灯设备导出表"
        ' The file name is only a suggestion. Whatever the user picks becomes AZPath and is
        ' overwritten on save.
        dlg.FileName = "路灯设备导出表.xlsx"

        If dlg.ShowDialog() = vbCancel Then
            Exit Sub
        End If
        Dim typeBuf, AZPath As String
        ' Chooses which sheet name and header CreateTJAZRows uses when the detail data spills onto
        ' another sheet.
        typeBuf = "TJAZ"

        AZPath = dlg.FileName

        ' XSSFWorkbook produces the xlsx format, and the whole workbook is built in memory until
        ' the final Write.
        Dim workbook As XSSF.UserModel.XSSFWorkbook = New XSSF.UserModel.XSSFWorkbook() 'Version 2007 xlsx格式 
        Dim curSheet As XSSF.UserModel.XSSFSheet = workbook.CreateSheet("路灯设备表") '创建Excel的sheet

        ' Suffix for the first overflow sheet, because the unsuffixed sheet counts as number 1. It
        ' is passed by reference to both row writers, so it keeps counting across the detail and
        ' summary passes. Example: if the detail data overflows once, the extra sheet is 路灯设备表_2
        ' and sheetNum becomes 3, so a summary overflow sheet would be 路灯设备汇总表_3.
        Dim sheetNum As Integer = 2

        ' The header goes into row 0 before any data, which is why both row writers start at row
        ' 1.
        SetDetailExcelHead(workbook, curSheet, "路灯设备导出表.xlsx")

        ' CreateTJAZRows reads these columns by position, so this SELECT order must stay aligned
        ' with the labels in SetDetailExcelHead, from column 0 (管线编号) to column 20 (备注信息).
        ' Reordering or inserting a column here shifts every value under the wrong header.
        Dim sqlstr As String = "Select 管线编号,名称,限制频率,所在城市,街道名称,地段单位,所属道路," &
            "所属片区,所属部门,数据关联编号,供电方式,变电所名称,线路名称,电源类型,光源功率,杆件规格," &
            "杆臂长度,安装方式,内过路标识,内过路类型,备注信息 from 设备信息_路灯"

        ' Cleared before each query so this parameterless statement runs without parameters left
        ' on db by earlier calls.
        db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        ' ds starts as Nothing and is expected to come back filled. CreateTJAZRows returns without
        ' writing if it is still Nothing or holds no tables.
        db.QueryInterfacePara(sqlstr, ds, "")
        ' curSheet and sheetNum come back updated if the detail rows spilled onto extra sheets.
        CreateTJAZRows(ds, typeBuf, workbook, curSheet, sheetNum)

        typeBuf = "Down"

        ' This sheet is created after any detail overflow sheets, so in tab order it comes after
        ' them.
        curSheet = workbook.CreateSheet("路灯设备汇总表")

        ExcelGJHead(workbook, curSheet, "路灯设备导出表.xlsx")

        ' Same columns as the detail query, plus 坐标X and 坐标Y. CreateGJRows looks these up by name,
        ' so renaming a column here needs the same change there.
        sqlstr = "Select 管线编号,名称,限制频率,所在城市,街道名称,地段单位,所属道路," &
            "所属片区,所属部门,数据关联编号,供电方式,变电所名称,线路名称,电源类型,光源功率,杆件规格," &
            "杆臂长度,安装方式,内过路标识,内过路类型,备注信息,坐标X,坐标Y from 设备信息_路灯"

        db.SqlParameters.Clear()
        ds = Nothing
        ' The same DataSet variable is reset and refilled, so the detail result is no longer
        ' reachable after this call.
        db.QueryInterfacePara(sqlstr, ds, "")
        CreateGJRows(ds, workbook, curSheet, sheetNum)

        ' FileMode.Create overwrites an existing file at AZPath. Only IOException is caught, for
        ' example when the file is still open in another program. It shows a notice and ends the
        ' export without the success message; any other exception goes to the caller.
        Try
            Using fs As New FileStream(AZPath, FileMode.Create)
                workbook.Write(fs)
            End Using
        Catch ex As IOException

            MsgBox("文件被其他应用程序占用，请将其关闭!", MsgBoxStyle.Information, "提示")
            Exit Sub
        End Try

        ' This is reached only after a successful write, so the success message below never
        ' follows a failed save.
        workbook = Nothing

        curSheet = Nothing
        MsgBox("Excel文件导出成功!", MsgBoxStyle.OkOnly, "保存路灯设备导出表")
    End Sub


    ''' <summary>
    ''' Writes one worksheet row per DataRow, copying columns 0 to 20 by position into cells 0 to 20
    ''' below the header. When a sheet is full it opens a new one, named and headed according to
    ''' type, hands it back through curSheet and advances sheetNum. Null or DBNull values leave the
    ''' cell created but blank.
    ''' </summary>
    Private Sub CreateTJAZRows(ByVal ds As DataSet, ByVal type As String, ByRef workbook As XSSF.UserModel.XSSFWorkbook, ByRef curSheet As XSSF.UserModel.XSSFSheet, ByRef sheetNum As Integer)

        Dim row As NPOI.XSSF.UserModel.XSSFRow
        Dim cel As NPOI.XSSF.UserModel.XSSFCell
        ' Row 0 holds the header written by SetDetailExcelHead, so data begins at row 1.
        Dim rowIndex As Integer = 1
        ' A missing DataSet, or one with no tables, leaves the sheet with only its header row.
        If ds Is Nothing Then Exit Sub
        If ds.Tables.Count = 0 Then
            Exit Sub
        End If

        ' With zero rows the loop never runs, so no overflow sheet is made and the sheet keeps
        ' only its header.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            row = curSheet.CreateRow(rowIndex)
            rowIndex = rowIndex + 1
            ' Column 0 is written through ToString, so even a numeric identifier is stored as a
            ' text cell.
            cel = row.CreateCell(0)
            If Not ds.Tables(0).Rows(i)(0) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(0)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(0).ToString())
                End If
            End If

            ' The remaining fields pass an Object to SetCellValue. Under late binding the overload
            ' is chosen from the value's run-time type, so numbers become numeric cells and
            ' strings become text.
            cel = row.CreateCell(1)
            If Not ds.Tables(0).Rows(i)(1) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(1)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(1))
                End If
            End If

            cel = row.CreateCell(2)
            If Not ds.Tables(0).Rows(i)(2) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(2)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(2))
                End If
            End If

            cel = row.CreateCell(3)
            If Not ds.Tables(0).Rows(i)(3) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(3)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(3))
                End If
            End If

            cel = row.CreateCell(4)
            If Not ds.Tables(0).Rows(i)(4) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(4)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(4))
                End If
            End If

            cel = row.CreateCell(5)
            If Not ds.Tables(0).Rows(i)(5) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(5)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(5))
                End If
            End If

            cel = row.CreateCell(6)
            If Not ds.Tables(0).Rows(i)(6) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(6)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(6))
                End If
            End If

            cel = row.CreateCell(7)
            If Not ds.Tables(0).Rows(i)(7) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(7)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(7))
                End If
            End If

            cel = row.CreateCell(8)
            If Not ds.Tables(0).Rows(i)(8) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(8)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(8))
                End If
            End If

            cel = row.CreateCell(9)
            If Not ds.Tables(0).Rows(i)(9) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(9)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(9))
                End If
            End If

            cel = row.CreateCell(10)
            If Not ds.Tables(0).Rows(i)(10) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(10)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(10))
                End If
            End If

            cel = row.CreateCell(11)
            If Not ds.Tables(0).Rows(i)(11) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(11)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(11))
                End If
            End If

            cel = row.CreateCell(12)
            If Not ds.Tables(0).Rows(i)(12) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(12)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(12))
                End If
            End If

            cel = row.CreateCell(13)
            If Not ds.Tables(0).Rows(i)(13) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(13)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(13))
                End If
            End If

            cel = row.CreateCell(14)
            If Not ds.Tables(0).Rows(i)(14) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(14)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(14))
                End If
            End If

            cel = row.CreateCell(15)
            If Not ds.Tables(0).Rows(i)(15) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(15)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(15))
                End If
            End If

            cel = row.CreateCell(16)
            If Not ds.Tables(0).Rows(i)(16) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(16)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(16))
                End If
            End If

            cel = row.CreateCell(17)
            If Not ds.Tables(0).Rows(i)(17) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(17)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(17))
                End If
            End If

            cel = row.CreateCell(18)
            If Not ds.Tables(0).Rows(i)(18) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(18)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(18))
                End If
            End If

            cel = row.CreateCell(19)
            If Not ds.Tables(0).Rows(i)(19) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(19)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(19))
                End If
            End If

            cel = row.CreateCell(20)
            If Not ds.Tables(0).Rows(i)(20) Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(20)) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)(20))
                End If
            End If

            ' 分工作表
            If rowIndex > 65535 Then
                ' The size check runs after each row is written. rowIndex reaches 65536 just after
                ' data row 65535, so each sheet holds the header plus 65535 data rows. When the
                ' total is an exact multiple of 65535, the check still fires after the last row
                ' and leaves a final sheet with only its header.
                Select Case type
                    Case "TJAZ"

                        ' ExpExcel passes TJAZ, so detail overflow sheets become 路灯设备表_2, 路灯设备表_3
                        ' and so on, each with the 21-column header.
                        curSheet = workbook.CreateSheet("路灯设备表_" & sheetNum)
                        SetDetailExcelHead(workbook, curSheet, "路灯设备导出表.xlsx")

                    Case "ZSXX"

                        curSheet = workbook.CreateSheet("路灯设备明细_" & sheetNum)
                        SetDetailExcelHead(workbook, curSheet, "路灯设备导出表.xlsx")

                    Case "Down"

                        curSheet = workbook.CreateSheet("路灯设备汇总表_" & sheetNum)
                        ExcelGJHead(workbook, curSheet, "路灯设备导出表.xlsx")

                End Select

                ' Advanced after the new sheet is named, so the counter always holds the next
                ' unused suffix. rowIndex restarts at 1, just under the new header.
                sheetNum = sheetNum + 1
                rowIndex = 1

            End If
        Next

    End Sub

    ''' <summary>
    ''' Uses the same row-writing and sheet-splitting scheme as CreateTJAZRows, but for the
    ''' 23-column summary layout. Values are looked up by column name rather than position, cells 21
    ''' and 22 take 坐标X and 坐标Y, and overflow sheets are always summary sheets headed by
    ''' ExcelGJHead. Looking up a name the query did not return throws from the DataRow indexer.
    ''' </summary>
    Private Sub CreateGJRows(ByVal ds As DataSet, ByRef workbook As XSSF.UserModel.XSSFWorkbook, ByRef curSheet As XSSF.UserModel.XSSFSheet, ByRef sheetNum As Integer)

        Dim row As NPOI.XSSF.UserModel.XSSFRow
        Dim cel As NPOI.XSSF.UserModel.XSSFCell
        Dim rowIndex As Integer = 1

        ' ds is read here without the empty checks CreateTJAZRows makes, so this relies on the
        ' second query returning a table.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1

            row = curSheet.CreateRow(rowIndex)
            rowIndex = rowIndex + 1
            ' As on the detail sheet, 管线编号 is stored as text, while the other fields keep their
            ' run-time type through late binding.
            cel = row.CreateCell(0)
            If Not ds.Tables(0).Rows(i)("管线编号") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("管线编号")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("管线编号").ToString())
                End If
            End If

            cel = row.CreateCell(1)
            If Not ds.Tables(0).Rows(i)("名称") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("名称")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("名称"))
                End If
            End If

            cel = row.CreateCell(2)
            If Not ds.Tables(0).Rows(i)("限制频率") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("限制频率")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("限制频率"))
                End If
            End If

            cel = row.CreateCell(3)
            If Not ds.Tables(0).Rows(i)("所在城市") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("所在城市")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("所在城市"))
                End If
            End If

            cel = row.CreateCell(4)
            If Not ds.Tables(0).Rows(i)("街道名称") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("街道名称")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("街道名称"))
                End If
            End If

            cel = row.CreateCell(5)
            If Not ds.Tables(0).Rows(i)("地段单位") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("地段单位")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("地段单位"))
                End If
            End If

            cel = row.CreateCell(6)
            If Not ds.Tables(0).Rows(i)("所属道路") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("所属道路")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("所属道路"))
                End If
            End If

            cel = row.CreateCell(7)
            If Not ds.Tables(0).Rows(i)("所属片区") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("所属片区")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("所属片区"))
                End If
            End If

            cel = row.CreateCell(8)
            If Not ds.Tables(0).Rows(i)("所属部门") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("所属部门")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("所属部门"))
                End If
            End If

            cel = row.CreateCell(9)
            If Not ds.Tables(0).Rows(i)("数据关联编号") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("数据关联编号")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("数据关联编号"))
                End If
            End If

            cel = row.CreateCell(10)
            If Not ds.Tables(0).Rows(i)("供电方式") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("供电方式")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("供电方式"))
                End If
            End If

            cel = row.CreateCell(11)
            If Not ds.Tables(0).Rows(i)("变电所名称") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("变电所名称")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("变电所名称"))
                End If
            End If

            cel = row.CreateCell(12)
            If Not ds.Tables(0).Rows(i)("线路名称") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("线路名称")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("线路名称"))
                End If
            End If

            cel = row.CreateCell(13)
            If Not ds.Tables(0).Rows(i)("电源类型") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("电源类型")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("电源类型"))
                End If
            End If

            cel = row.CreateCell(14)
            If Not ds.Tables(0).Rows(i)("光源功率") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("光源功率")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("光源功率"))
                End If
            End If

            cel = row.CreateCell(15)
            If Not ds.Tables(0).Rows(i)("杆件规格") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("杆件规格")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("杆件规格"))
                End If
            End If

            cel = row.CreateCell(16)
            If Not ds.Tables(0).Rows(i)("杆臂长度") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("杆臂长度")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("杆臂长度"))
                End If
            End If

            cel = row.CreateCell(17)
            If Not ds.Tables(0).Rows(i)("安装方式") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("安装方式")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("安装方式"))
                End If
            End If

            cel = row.CreateCell(18)
            If Not ds.Tables(0).Rows(i)("内过路标识") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("内过路标识")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("内过路标识"))
                End If
            End If

            cel = row.CreateCell(19)
            If Not ds.Tables(0).Rows(i)("内过路类型") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("内过路类型")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("内过路类型"))
                End If
            End If

            cel = row.CreateCell(20)
            If Not ds.Tables(0).Rows(i)("备注信息") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("备注信息")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("备注信息"))
                End If
            End If

            ' The coordinates fill the two extra columns that only the summary header labels.
            cel = row.CreateCell(21)
            If Not ds.Tables(0).Rows(i)("坐标X") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("坐标X")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("坐标X"))
                End If
            End If

            cel = row.CreateCell(22)
            If Not ds.Tables(0).Rows(i)("坐标Y") Is Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("坐标Y")) Then
                    cel.SetCellValue(ds.Tables(0).Rows(i)("坐标Y"))
                End If
            End If

            ' 分工作表
            If rowIndex > 65535 Then

                ' Uses the same 65535-data-row limit as the detail pass. sheetNum continues from
                ' where CreateTJAZRows left it, so the first summary overflow sheet may be
                ' numbered _3 or higher rather than _2.
                curSheet = workbook.CreateSheet("路灯设备汇总表_" & sheetNum)
                ExcelGJHead(workbook, curSheet, "路灯设备导出表.xlsx")

                sheetNum = sheetNum + 1
                rowIndex = 1

            End If
        Next

    End Sub

    '设置表头
    Protected Sub SetDetailExcelHead(ByVal workbook As XSSF.UserModel.XSSFWorkbook, ByVal curSheet As XSSF.UserModel.XSSFSheet, ByVal headStr As String)

        ' Prepares a detail sheet. It hides gridlines, sets widths for columns 0 to 20 and writes
        ' the 21 labels in row 0, in the same order CreateTJAZRows writes values by position. Each
        ' call creates its own fonts and styles in the workbook, so every overflow sheet gets a
        ' fresh set.
        Dim row As NPOI.XSSF.UserModel.XSSFRow
        Dim cel As NPOI.XSSF.UserModel.XSSFCell

        '取消网滤线
        curSheet.DisplayGridlines = False

        ' 调整第1-20列宽度
        Dim font As XSSF.UserModel.XSSFFont = workbook.CreateFont()
        font.FontHeightInPoints = 16  ' 设置字体大小
        font.Boldweight = FontBoldWeight.Bold

        Dim cellStyle1 As XSSF.UserModel.XSSFCellStyle
        cellStyle1 = workbook.CreateCellStyle()         ' 创建一个居中格式
        cellStyle1.SetFont(font)
        cellStyle1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        cellStyle1.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        cellStyle1.WrapText = True

        ' Widths are in 1/256 of a character width. 2560 is 10 characters and 256 * 15 is 15
        ' characters; column 2 (限制频率) gets 30 and column 15 (杆件规格) gets 50.
        curSheet.SetColumnWidth(0, 2560)
        curSheet.SetColumnWidth(1, 256 * 15)
        curSheet.SetColumnWidth(2, 256 * 30)
        curSheet.SetColumnWidth(3, 256 * 15)
        curSheet.SetColumnWidth(4, 256 * 15)
        curSheet.SetColumnWidth(5, 256 * 15)
        curSheet.SetColumnWidth(6, 256 * 15)
        curSheet.SetColumnWidth(7, 256 * 15)
        curSheet.SetColumnWidth(8, 256 * 15)
        curSheet.SetColumnWidth(9, 256 * 15)
        curSheet.SetColumnWidth(10, 256 * 15)
        curSheet.SetColumnWidth(11, 256 * 15)
        curSheet.SetColumnWidth(12, 256 * 15)
        curSheet.SetColumnWidth(13, 256 * 15)
        curSheet.SetColumnWidth(14, 256 * 15)
        curSheet.SetColumnWidth(15, 256 * 50)
        curSheet.SetColumnWidth(16, 256 * 15)
        curSheet.SetColumnWidth(17, 256 * 15)
        curSheet.SetColumnWidth(18, 256 * 15)
        curSheet.SetColumnWidth(19, 256 * 15)
        curSheet.SetColumnWidth(20, 256 * 15)

        '  填充标题
        font = workbook.CreateFont()
        ' The header font is 11 pt bold and reaches the label cells only through cellStyle2.
        font.FontHeightInPoints = 11  ' 设置字体大小
        font.Boldweight = FontBoldWeight.Bold

        Dim cellStyle2 As XSSF.UserModel.XSSFCellStyle
        cellStyle2 = workbook.CreateCellStyle()         ' 创建一个居中格式
        cellStyle2.SetFont(font)
        cellStyle2.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        ' Gridlines are turned off, so these thin borders on all four sides are what outline each
        ' header cell.
        cellStyle2.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        cellStyle2.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        cellStyle2.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        cellStyle2.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        cellStyle2.WrapText = True

        ' Row 0 is reserved for the labels. CreateTJAZRows starts at 1 so the labels are never
        ' overwritten.
        row = curSheet.CreateRow(0)

        cel = row.CreateCell(0)
        cel.SetCellValue("管线编号")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(1)
        cel.SetCellValue("名称")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(2)
        cel.SetCellValue("限制频率")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(3)
        cel.SetCellValue("所在城市")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(4)
        cel.SetCellValue("街道名称")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(5)
        cel.SetCellValue("地段单位")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(6)
        cel.SetCellValue("所属道路")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(7)
        cel.SetCellValue("所属片区")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(8)
        cel.SetCellValue("所属部门")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(9)
        cel.SetCellValue("数据关联编号")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(10)
        cel.SetCellValue("供电方式")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(11)
        cel.SetCellValue("变电所名称")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(12)
        cel.SetCellValue("线路名称")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(13)
        cel.SetCellValue("电源类型")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(14)
        cel.SetCellValue("光源功率")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(15)
        cel.SetCellValue("杆件规格")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(16)
        cel.SetCellValue("杆臂长度")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(17)
        cel.SetCellValue("安装方式")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(18)
        cel.SetCellValue("内过路标识")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(19)
        cel.SetCellValue("内过路类型")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(20)
        cel.SetCellValue("备注信息")
        cel.CellStyle = cellStyle2

        ' Portrait orientation and paper size are per-sheet settings, so each overflow sheet
        ' receives them again through this call.
        curSheet.PrintSetup.Landscape = False

        curSheet.PrintSetup.PaperSize = 8

    End Sub
    '设置Excel表头
    Protected Sub ExcelGJHead(ByVal workbook As XSSF.UserModel.XSSFWorkbook, ByVal curSheet As XSSF.UserModel.XSSFSheet, ByVal headStr As String)
        ' Summary-sheet counterpart of SetDetailExcelHead with the same gridline, font and border
        ' handling. It adds 坐标X and 坐标Y as header cells 21 and 22, matching the cells CreateGJRows
        ' fills.
        Dim row As NPOI.XSSF.UserModel.XSSFRow
        Dim cel As NPOI.XSSF.UserModel.XSSFCell

        '取消网滤线
        curSheet.DisplayGridlines = False

        ' 调整第1-23列宽度
        Dim font As XSSF.UserModel.XSSFFont = workbook.CreateFont()
        font.FontHeightInPoints = 16  ' 设置字体大小
        font.Boldweight = FontBoldWeight.Bold

        Dim cellStyle1 As XSSF.UserModel.XSSFCellStyle
        cellStyle1 = workbook.CreateCellStyle()         ' 创建一个居中格式
        cellStyle1.SetFont(font)
        cellStyle1.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        cellStyle1.VerticalAlignment = NPOI.SS.UserModel.VerticalAlignment.Center
        cellStyle1.WrapText = True

        ' Columns 0 to 20 use the same widths as the detail sheet, and columns 21 to 23 get 15
        ' characters each.
        curSheet.SetColumnWidth(0, 2560)
        curSheet.SetColumnWidth(1, 256 * 15)
        curSheet.SetColumnWidth(2, 256 * 30)
        curSheet.SetColumnWidth(3, 256 * 15)
        curSheet.SetColumnWidth(4, 256 * 15)
        curSheet.SetColumnWidth(5, 256 * 15)
        curSheet.SetColumnWidth(6, 256 * 15)
        curSheet.SetColumnWidth(7, 256 * 15)
        curSheet.SetColumnWidth(8, 256 * 15)
        curSheet.SetColumnWidth(9, 256 * 15)
        curSheet.SetColumnWidth(10, 256 * 15)
        curSheet.SetColumnWidth(11, 256 * 15)
        curSheet.SetColumnWidth(12, 256 * 15)
        curSheet.SetColumnWidth(13, 256 * 15)
        curSheet.SetColumnWidth(14, 256 * 15)
        curSheet.SetColumnWidth(15, 256 * 50)
        curSheet.SetColumnWidth(16, 256 * 15)
        curSheet.SetColumnWidth(17, 256 * 15)
        curSheet.SetColumnWidth(18, 256 * 15)
        curSheet.SetColumnWidth(19, 256 * 15)
        curSheet.SetColumnWidth(20, 256 * 15)
        curSheet.SetColumnWidth(21, 256 * 15)
        curSheet.SetColumnWidth(22, 256 * 15)
        curSheet.SetColumnWidth(23, 256 * 15)

        ' 填充标题
        font = workbook.CreateFont()
        font.FontHeightInPoints = 11  ' 设置字体大小
        font.Boldweight = FontBoldWeight.Bold

        Dim cellStyle2 As XSSF.UserModel.XSSFCellStyle
        cellStyle2 = workbook.CreateCellStyle()         ' 创建一个居中格式
        cellStyle2.SetFont(font)
        ' Centered, bordered and wrapped, like the detail header, so both sheet kinds look the
        ' same apart from the extra columns.
        cellStyle2.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        cellStyle2.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        cellStyle2.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        cellStyle2.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        cellStyle2.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        cellStyle2.WrapText = True

        row = curSheet.CreateRow(0)

        cel = row.CreateCell(0)
        cel.SetCellValue("管线编号")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(1)
        cel.SetCellValue("名称")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(2)
        cel.SetCellValue("限制频率")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(3)
        cel.SetCellValue("所在城市")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(4)
        cel.SetCellValue("街道名称")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(5)
        cel.SetCellValue("地段单位")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(6)
        cel.SetCellValue("所属道路")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(7)
        cel.SetCellValue("所属片区")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(8)
        cel.SetCellValue("所属部门")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(9)
        cel.SetCellValue("数据关联编号")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(10)
        cel.SetCellValue("供电方式")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(11)
        cel.SetCellValue("变电所名称")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(12)
        cel.SetCellValue("线路名称")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(13)
        cel.SetCellValue("电源类型")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(14)
        cel.SetCellValue("光源功率")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(15)
        cel.SetCellValue("杆件规格")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(16)
        cel.SetCellValue("杆臂长度")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(17)
        cel.SetCellValue("安装方式")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(18)
        cel.SetCellValue("内过路标识")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(19)
        cel.SetCellValue("内过路类型")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(20)
        cel.SetCellValue("备注信息")
        cel.CellStyle = cellStyle2

        ' These two labels appear only on summary sheets, because the detail query does not select
        ' the coordinates.
        cel = row.CreateCell(21)
        cel.SetCellValue("坐标X")
        cel.CellStyle = cellStyle2

        cel = row.CreateCell(22)
        cel.SetCellValue("坐标Y")
        cel.CellStyle = cellStyle2

        ' Applied per sheet, so summary overflow sheets created by CreateGJRows get the same print
        ' settings as the first summary sheet.
        curSheet.PrintSetup.Landscape = False

        curSheet.PrintSetup.PaperSize = 8

    End Sub
End Class
