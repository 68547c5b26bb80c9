' Exports calculation results from a chosen database file into an .xls workbook. ExportSLMX works
' out the database path, asking for it with an open dialog when proTJGJPath is empty. It then logs
' a DbClass session into that file and hands off to ExpExcel. ExpExcel asks where to save, runs
' one joined query for the civil results and one for the steel table, and writes each to its own
' family of numbered sheets. Each family uses its own row writer and header builder. The sheetNum
' counter is shared by reference across both passes, and the workbook stays in memory until both
' passes are done and it is written in a single step.
Imports System.Data
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports SqlDB
Public Class OutPutSLMX
#Region "数据库表操作"
    Dim dbcmd As SQLiteCommand        '数据库命令
    Dim conn As SQLiteConnection        '数据库连接
#End Region

    ''' <summary>
    ''' Path of the source database file. When it is empty, ExportSLMX asks for one and stores the
    ''' choice here, so later calls on the same instance reuse it without showing the dialog again.
    ''' </summary>
    Public proTJGJPath As String
    Public proAZPath As String
    ''' <summary>
    ''' Database wrapper that ExportSLMX creates and logs in on each call. ExpExcel runs both of its
    ''' queries through it, so ExpExcel depends on ExportSLMX having set it up first.
    ''' </summary>
    Dim db As DbClass

    ''' <summary>
    ''' Entry point for the export. It resolves the source database path, opens a DbClass session on
    ''' it and runs ExpExcel. Cancelling the file dialog returns before any database or workbook
    ''' work starts.
    ''' </summary>
    Public Sub ExportSLMX()
        ' VB string equality treats Nothing as equal to String.Empty, so a path that was never
        ' assigned also takes the prompt branch.
        If proTJGJPath = String.Empty Then
            Dim openFileDialog As New System.Windows.Forms.OpenFileDialog
            '选择SDF
            Dim Estr As String = Application.StartupPath
            ' The default folder is built from the executable's folder, two levels up. It is
            ' created when missing so that the dialog can open there.
            Estr = Estr & "\..\..\publish\WELSAVIO\Data\Default"
            If Not System.IO.Directory.Exists(Estr) Then System.IO.Directory.CreateDirectory(Estr)
            openFileDialog.InitialDirectory = Estr
            ' The filter matches every file name, so any file can be chosen as the database; its
            ' extension is never checked.
            openFileDialog.Filter = "sdf文件(*.*)|*.*"
            openFileDialog.DefaultExt = "*"
            openFileDialog.Title = "打开"
            If openFileDialog.ShowDialog = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            ' Keeping the chosen path in the public field is what lets the next export skip this
            ' dialog.
            proTJGJPath = openFileDialog.FileName
        Else
        End If

        ' Each export gets a new DbClass, logged in on the chosen file, before ExpExcel runs its
        ' queries.
        db = New DbClass()
        db.DbLogin(proTJGJPath, "<db-password>")
        ExpExcel()
    End Sub

    ''' <summary>
    ''' Builds and saves the workbook. It asks for a target .xls path, writes the civil query to
    ''' 土建结果 sheets and the steel table to 钢筋结果 sheets, then writes the file. Cancelling the save
    ''' dialog returns with nothing queried or written.
    ''' </summary>
    Private Sub ExpExcel()
        Dim dlg As SaveFileDialog
        dlg = New SaveFileDialog()
        Dim sPath As String
        dlg.Filter = "计算式(*.xls)|*.xls"
        dlg.DefaultExt = "xls"
        dlg.Title = "导出算量明细"
        dlg.FileName = "晨曦计算结果"

        '确定文件位置
        If dlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        ' type tells CreateTJAZRows which sheet prefix and header builder to use when it has to
        ' start an overflow sheet.
        Dim type As String = "土建"
        sPath = dlg.FileName
        '准备excel
        Dim workbook As New HSSFWorkbook
        ' The first sheet of each family carries suffix 1. Overflow sheets take their suffix from
        ' sheetNum, which starts at 2.
        Dim curSheet As HSSFSheet = workbook.CreateSheet("土建结果1")
        ' sheetNum goes by reference to both row writers and is never reset between them, so steel
        ' overflow sheets continue from where the civil pass stopped. With one civil overflow,
        ' sheetNum is 3 and the first extra steel sheet is named 钢筋结果3.
        Dim sheetNum As Integer = 2
        ' The header is written to row 0 here; the row writers start their data at row 1 below it.
        SetDetailExcelHead(workbook, curSheet, "晨曦计算结果")

        '写土建数据
        Dim str As String = "select d.tz_nr,c.* from (
select b.qd_no,b.qd_name,b.qd_dw,b.property,a.* from ins_compute_result as a
left join pub_cpt_item_detail as b on a.pid =b.id
) as c
left join sys_qd_xmtz2 as d on c.qd_no=d.fx_no
"
        ' The inner query attaches qd_no, qd_name, qd_dw and property from pub_cpt_item_detail to
        ' each ins_compute_result row through pid. The outer query puts tz_nr, matched on qd_no,
        ' in front. Both joins are left joins, so result rows without a match are still exported,
        ' with those columns empty. Parameters are cleared first so that none are carried into
        ' this statement.
        db.SqlParameters.Clear()
        Dim ds As DataSet = Nothing
        ' CreateTJAZRows copes with ds coming back as Nothing or with no tables by writing no data
        ' rows.
        db.QueryInterfacePara(str, ds, "")
        CreateTJAZRows(ds, type, workbook, curSheet, sheetNum)

        '写钢筋数据
        type = "钢筋"
        ' Steel results get their own sheet family with their own column layout; the civil sheets
        ' are not reused.
        curSheet = workbook.CreateSheet("钢筋结果1")
        ExcelGJHead(workbook, curSheet, "晨曦计算结果")
        ' Every column of gj_compute_result is fetched. CreateGJRows picks its 23 columns by name,
        ' so the column order in the table does not affect the output.
        str = "select * from gj_compute_result"
        db.SqlParameters.Clear()
        ds = Nothing
        db.QueryInterfacePara(str, ds, "")

        ' CreateGJRows reads ds.Tables(0) directly, so this query needs to return a data set that
        ' holds at least one table.
        CreateGJRows(ds, workbook, curSheet, sheetNum)

        '保存excel
        '写到文件
        Try
            ' FileMode.Create replaces any existing file at the chosen path. Nothing reaches disk
            ' before this point, because the whole workbook is held in memory until Write.
            Dim file As New System.IO.FileStream(sPath, System.IO.FileMode.Create)
            workbook.Write(file)
            file.Close()
            file.Dispose()
            file = Nothing
        Catch ex As System.IO.IOException
            ' An IOException, for example when the target file is open in another program, shows
            ' this notice and ends the export without the success message. Exceptions of other
            ' types are not caught here.
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Exit Sub
        End Try

        workbook = Nothing
        curSheet = Nothing
        ' Reached only after the file has been written without an IOException.
        MsgBox("导出算量明细成功", vbOKOnly, "导出算量明细")
    End Sub

    ''' <summary>
    ''' 土建数据写入表中（原来图形数量的数据结构）
    ''' </summary>
    Private Sub CreateTJAZRows(ByVal ds As System.Data.DataSet, ByVal type As String, ByRef workbook As HSSFWorkbook, ByRef curSheet As HSSFSheet, ByRef sheetNum As Integer)
        ' Copies the civil query rows into curSheet by column position, one sheet row per data
        ' row, starting at row 1 under the header. Because workbook, curSheet and sheetNum are
        ' passed ByRef, the caller ends up with the last sheet used and the advanced sheet
        ' counter.
        Dim rowIndex As Integer = 1
        ' A missing data set or an empty table list writes nothing, which leaves only the header
        ' row on the sheet.
        If ds Is Nothing Then
            Exit Sub
        End If
        If ds.Tables.Count = 0 Then
            Exit Sub
        End If
        Dim curRow As HSSFRow
        Dim curCell As HSSFCell

        ' Cells are filled by column position 0 to 20 and must line up with the labels in
        ' SetDetailExcelHead. Positions 0 to 4 are tz_nr, qd_no, qd_name, qd_dw and property, and
        ' the ins_compute_result columns follow from position 5. A result with fewer than 21
        ' columns makes the indexer throw, and any columns after position 20 are not exported.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' rowIndex is advanced right after the row is created, so it always holds the index of
            ' the next free row on the current sheet.
            curRow = curSheet.CreateRow(rowIndex)
            rowIndex = rowIndex + 1
            curCell = curRow.CreateCell(0)
            ' For a NULL value the cell is still created but left blank; a value is set only when
            ' it is not DBNull.
            If ds.Tables(0).Rows(i)(0) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(0)) Then
                    ' Column 0 (tz_nr) is written as text via ToString. The later columns pass the
                    ' raw Object, so VB picks the SetCellValue overload at run time from the
                    ' value's actual type.
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(0).ToString)
                Else
                End If
            Else
            End If
            ' Every remaining column repeats the same pattern: create the cell at the same index,
            ' then write the value only when it is not NULL.
            curCell = curRow.CreateCell(1)
            If ds.Tables(0).Rows(i)(1) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(1)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(1))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(2)
            If ds.Tables(0).Rows(i)(2) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(2)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(2))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(3)
            If ds.Tables(0).Rows(i)(3) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(3)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(3))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(4)
            If ds.Tables(0).Rows(i)(4) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(4)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(4))
                Else
                End If
            Else
            End If



            curCell = curRow.CreateCell(5)
            If ds.Tables(0).Rows(i)(5) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(5)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(5))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(6)
            If ds.Tables(0).Rows(i)(6) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(6)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(6))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(7)
            If ds.Tables(0).Rows(i)(7) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(7)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(7))
                Else
                End If
            Else
            End If


            curCell = curRow.CreateCell(8)
            If ds.Tables(0).Rows(i)(8) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(8)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(8))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(9)
            If ds.Tables(0).Rows(i)(9) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(9)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(9))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(10)
            If ds.Tables(0).Rows(i)(10) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(10)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(10))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(11)
            If ds.Tables(0).Rows(i)(11) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(11)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(11))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(12)
            If ds.Tables(0).Rows(i)(12) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(12)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(12))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(13)
            If ds.Tables(0).Rows(i)(13) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(13)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(13))
                Else
                End If
            Else
            End If

            curCell = curRow.CreateCell(14)
            If ds.Tables(0).Rows(i)(14) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(14)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(14))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(15)
            If ds.Tables(0).Rows(i)(15) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(15)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(15))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(16)
            If ds.Tables(0).Rows(i)(16) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(16)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(16))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(17)
            If ds.Tables(0).Rows(i)(17) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(17)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(17))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(18)
            If ds.Tables(0).Rows(i)(18) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(18)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(18))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(19)
            If ds.Tables(0).Rows(i)(19) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(19)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(19))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(20)
            If ds.Tables(0).Rows(i)(20) IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)(20)) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)(20))
                Else
                End If
            Else
            End If

            ' An .xls sheet holds row indexes 0 to 65535. Once a data row lands on 65535, rowIndex
            ' becomes 65536 and a new sheet with its header is started. The next data row then
            ' goes to index 1, so each sheet holds 65535 data rows. The check comes after the
            ' write, so a result that ends exactly on row 65535 still adds a sheet with only a
            ' header.
            If rowIndex > 65535 Then
                ' type picks the sheet prefix and the matching header builder. For a value outside
                ' these three cases no sheet is created, but sheetNum is still advanced and
                ' rowIndex is still reset.
                Select Case type
                    Case "土建"
                        curSheet = workbook.CreateSheet("土建结果" & sheetNum)
                        SetDetailExcelHead(workbook, curSheet, "晨曦计算结果")
                    Case "安装"
                        curSheet = workbook.CreateSheet("安装结果" & sheetNum)
                        SetDetailExcelHead(workbook, curSheet, "晨曦计算结果")
                    Case "钢筋"
                        curSheet = workbook.CreateSheet("钢筋结果" & sheetNum)
                        ExcelGJHead(workbook, curSheet, "晨曦计算结果")
                End Select
                ' The caller sees this increment because sheetNum is ByRef, so the next overflow
                ' sheet, in this pass or the steel pass, gets a new suffix.
                sheetNum += 1
                rowIndex = 1
            End If
        Next
    End Sub



    ''' <summary>
    ''' 钢筋表单生成称行
    ''' </summary>
    Private Sub CreateGJRows(ByVal ds As System.Data.DataSet, ByRef workbook As HSSFWorkbook, ByRef curSheet As HSSFSheet, ByRef sheetNum As Integer)
        ' Copies gj_compute_result rows into curSheet, reading 23 named columns into cells 0 to 22
        ' in the order that ExcelGJHead labels them. It uses the same rollover rule as
        ' CreateTJAZRows: after 65535 data rows per sheet it starts a new one.
        Dim rowIndex As Integer = 1
        Dim curRow As HSSFRow
        Dim curCell As HSSFCell
        ' ds must hold at least one table. A column name missing from the result makes the row
        ' indexer throw, so the table has to contain all 23 names read below.
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            curRow = curSheet.CreateRow(rowIndex)
            rowIndex = rowIndex + 1
            curCell = curRow.CreateCell(0)
            ' Cell 0 (id) is stored as text via ToString. The other cells keep their database type
            ' through run-time overload selection on SetCellValue, and NULL leaves a cell blank.
            If ds.Tables(0).Rows(i)("id") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("id")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("id").ToString)
                Else
                End If
            Else
            End If

            curCell = curRow.CreateCell(1)
            If ds.Tables(0).Rows(i)("th") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("th")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("th"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(2)
            If ds.Tables(0).Rows(i)("gh") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("gh")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("gh"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(3)
            If ds.Tables(0).Rows(i)("zj") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("zj")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("zj"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(4)
            If ds.Tables(0).Rows(i)("gs") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("gs")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("gs"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(5)
            If ds.Tables(0).Rows(i)("dgcd") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("dgcd")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("dgcd"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(6)
            If ds.Tables(0).Rows(i)("dgzl") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("dgzl")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("dgzl"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(7)
            If ds.Tables(0).Rows(i)("gjzl") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("gjzl")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("gjzl"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(8)
            If ds.Tables(0).Rows(i)("zgs") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("zgs")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("zgs"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(9)
            If ds.Tables(0).Rows(i)("hjzl") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("hjzl")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("hjzl"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(10)
            If ds.Tables(0).Rows(i)("jsj") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("jsj")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("jsj"))
                Else
                End If
            Else
            End If

            curCell = curRow.CreateCell(11)
            If ds.Tables(0).Rows(i)("gszj") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("gszj")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("gszj"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(12)
            If ds.Tables(0).Rows(i)("jtgs") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("jtgs")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("jtgs"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(13)
            If ds.Tables(0).Rows(i)("jtzs") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("jtzs")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("jtzs"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(14)
            If ds.Tables(0).Rows(i)("dcjts") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("dcjts")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("dcjts"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(15)
            If ds.Tables(0).Rows(i)("dcjtcd") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("dcjtcd")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("dcjtcd"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(16)
            If ds.Tables(0).Rows(i)("zhujie") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("zhujie")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("zhujie"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(17)
            If ds.Tables(0).Rows(i)("djfs") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("djfs")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("djfs"))
                Else
                End If
            Else
            End If
            ' In this layout pid and fid sit in cells 18 and 19, while the civil layout keeps them
            ' in cells 6 and 12.
            curCell = curRow.CreateCell(18)
            If ds.Tables(0).Rows(i)("pid") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("pid")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("pid"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(19)
            If ds.Tables(0).Rows(i)("fid") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("fid")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("fid"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(20)
            If ds.Tables(0).Rows(i)("type") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("type")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("type"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(21)
            If ds.Tables(0).Rows(i)("name") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("name")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("name"))
                Else
                End If
            Else
            End If
            curCell = curRow.CreateCell(22)
            If ds.Tables(0).Rows(i)("lb") IsNot Nothing Then
                If Not IsDBNull(ds.Tables(0).Rows(i)("lb")) Then
                    curCell.SetCellValue(ds.Tables(0).Rows(i)("lb"))
                Else
                End If
            Else
            End If

            ' Steel overflow always opens a 钢筋结果 sheet with the steel header. Its suffix comes
            ' from the sheetNum shared with the civil pass.
            If rowIndex > 65535 Then
                curSheet = workbook.CreateSheet("钢筋结果" & sheetNum)
                ExcelGJHead(workbook, curSheet, "晨曦计算结果")
                sheetNum += 1
                rowIndex = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' 设置明细工程量excel标题格式
    ''' </summary>
    Protected Sub SetDetailExcelHead(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        '设置为不打印网格
        curSheet.DisplayGridlines = False
        ' Prepares a civil sheet: it hides the gridlines, sets widths for columns 0 to 20 and
        ' writes header row 0, whose 21 labels follow the civil query's column order. It is called
        ' for the first civil sheet and for each overflow sheet, and every call adds new font and
        ' cell-style objects to the workbook.
        Dim curRow As HSSFRow
        Dim curCell As HSSFCell
        '设置标题格式
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = 700
        Dim titleCellStyle As HSSFCellStyle = workbook.CreateCellStyle
        '将字体应用到样式上面
        titleCellStyle.SetFont(titleFont)
        '文字居中
        titleCellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleCellStyle.VerticalAlignment = VerticalAlignment.Center
        titleCellStyle.WrapText = True

        ' Widths are in units of 1/256 of a character. 40*256/4 = 2560, which is 10 characters; 60
        ' gives 15, 120 for column 2 (qd_name) gives 30, and 200 for column 15 (formula) gives 50.
        curSheet.SetColumnWidth(0, 40 * 256 / 4)
        curSheet.SetColumnWidth(1, 60 * 256 / 4)
        curSheet.SetColumnWidth(2, 120 * 256 / 4)
        curSheet.SetColumnWidth(3, 60 * 256 / 4)
        curSheet.SetColumnWidth(4, 60 * 256 / 4)
        curSheet.SetColumnWidth(5, 60 * 256 / 4)
        curSheet.SetColumnWidth(6, 60 * 256 / 4)
        curSheet.SetColumnWidth(7, 60 * 256 / 4)
        curSheet.SetColumnWidth(8, 60 * 256 / 4)
        curSheet.SetColumnWidth(9, 60 * 256 / 4)
        curSheet.SetColumnWidth(10, 60 * 256 / 4)
        curSheet.SetColumnWidth(11, 60 * 256 / 4)
        curSheet.SetColumnWidth(12, 60 * 256 / 4)
        curSheet.SetColumnWidth(13, 60 * 256 / 4)
        curSheet.SetColumnWidth(14, 60 * 256 / 4)
        curSheet.SetColumnWidth(15, 200 * 256 / 4)
        curSheet.SetColumnWidth(16, 60 * 256 / 4)
        curSheet.SetColumnWidth(17, 60 * 256 / 4)
        curSheet.SetColumnWidth(18, 60 * 256 / 4)
        curSheet.SetColumnWidth(19, 60 * 256 / 4)
        curSheet.SetColumnWidth(20, 60 * 256 / 4)

        ' The header labels use an 11 pt bold font, shared by every header cell through the style
        ' built below.
        Dim lableFont As HSSFFont = workbook.CreateFont
        lableFont.FontHeightInPoints = 11
        lableFont.Boldweight = 700
        Dim heanCellStyle As HSSFCellStyle = workbook.CreateCellStyle
        heanCellStyle.SetFont(lableFont)
        ' The labels are centred and wrapped, with thin borders, so each label sits in its own
        ' outlined box above its column.
        heanCellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        heanCellStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        heanCellStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        heanCellStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        heanCellStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        heanCellStyle.WrapText = True
        ' Row 0 is the header. CreateTJAZRows starts at row 1 and resets to 1 on each new sheet,
        ' so it never writes over this row.
        curRow = curSheet.CreateRow(0)

        curCell = curRow.CreateCell(0)
        curCell.SetCellValue("tz_nr")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(1)
        curCell.SetCellValue("qd_no")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(2)
        curCell.SetCellValue("qd_name")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(3)
        curCell.SetCellValue("qd_dw")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(4)
        ' Cell 4 carries the property column from pub_cpt_item_detail, shown here under the label
        ' qd_type.
        curCell.SetCellValue("qd_type")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(5)
        ' From cell 5 on, the labels name the ins_compute_result columns in the order the header
        ' expects the query's a.* part to return them.
        curCell.SetCellValue("id")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(6)
        curCell.SetCellValue("pid")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(7)
        curCell.SetCellValue("floorfrom")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(8)
        curCell.SetCellValue("floorto")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(9)
        curCell.SetCellValue("papername")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(10)
        curCell.SetCellValue("cptclass")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(11)
        curCell.SetCellValue("fno")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(12)
        curCell.SetCellValue("fid")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(13)
        curCell.SetCellValue("name")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(14)
        curCell.SetCellValue("position")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(15)
        curCell.SetCellValue("formula")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(16)
        curCell.SetCellValue("result")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(17)
        curCell.SetCellValue("pfid")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(18)
        curCell.SetCellValue("orderid")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(19)
        curCell.SetCellValue("remark")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(20)
        curCell.SetCellValue("TQD")
        curCell.CellStyle = heanCellStyle

        ' Print setup is portrait, with paper size code 8, the same as on the steel sheets.
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
    End Sub

    ''' <summary>
    ''' 设置明细工程量excel标题格式
    ''' </summary>
    Protected Sub ExcelGJHead(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        '设置为不打印网格
        curSheet.DisplayGridlines = False
        ' Works like SetDetailExcelHead for the steel sheets: same gridline, font, style and width
        ' setup. Widths run to column 23, and the 23 labels in cells 0 to 22 are exactly the
        ' column names CreateGJRows reads, in the same order. Renaming one label or column
        ' therefore means changing both methods together.
        Dim curRow As HSSFRow
        Dim curCell As HSSFCell
        '设置标题格式
        Dim titleFont As HSSFFont = workbook.CreateFont
        titleFont.FontHeightInPoints = 16
        titleFont.Boldweight = 700
        Dim titleCellStyle As HSSFCellStyle = workbook.CreateCellStyle
        '将字体应用到样式上面
        titleCellStyle.SetFont(titleFont)
        '文字居中
        titleCellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.CenterSelection
        titleCellStyle.VerticalAlignment = VerticalAlignment.Center
        titleCellStyle.WrapText = True

        ' Same width arithmetic as the civil sheet: column 2 (gh) gets 30 characters, column 15
        ' (dcjtcd) gets 50 and the rest mostly 15.
        curSheet.SetColumnWidth(0, 40 * 256 / 4)
        curSheet.SetColumnWidth(1, 60 * 256 / 4)
        curSheet.SetColumnWidth(2, 120 * 256 / 4)
        curSheet.SetColumnWidth(3, 60 * 256 / 4)
        curSheet.SetColumnWidth(4, 60 * 256 / 4)
        curSheet.SetColumnWidth(5, 60 * 256 / 4)
        curSheet.SetColumnWidth(6, 60 * 256 / 4)
        curSheet.SetColumnWidth(7, 60 * 256 / 4)
        curSheet.SetColumnWidth(8, 60 * 256 / 4)
        curSheet.SetColumnWidth(9, 60 * 256 / 4)
        curSheet.SetColumnWidth(10, 60 * 256 / 4)
        curSheet.SetColumnWidth(11, 60 * 256 / 4)
        curSheet.SetColumnWidth(12, 60 * 256 / 4)
        curSheet.SetColumnWidth(13, 60 * 256 / 4)
        curSheet.SetColumnWidth(14, 60 * 256 / 4)
        curSheet.SetColumnWidth(15, 200 * 256 / 4)
        curSheet.SetColumnWidth(16, 60 * 256 / 4)
        curSheet.SetColumnWidth(17, 60 * 256 / 4)
        curSheet.SetColumnWidth(18, 60 * 256 / 4)
        curSheet.SetColumnWidth(19, 60 * 256 / 4)
        curSheet.SetColumnWidth(20, 60 * 256 / 4)
        curSheet.SetColumnWidth(21, 60 * 256 / 4)
        curSheet.SetColumnWidth(22, 60 * 256 / 4)
        curSheet.SetColumnWidth(23, 60 * 256 / 4)

        Dim lableFont As HSSFFont = workbook.CreateFont
        lableFont.FontHeightInPoints = 11
        lableFont.Boldweight = 700
        ' A new header style and label font are created on every call, including for each steel
        ' overflow sheet.
        Dim heanCellStyle As HSSFCellStyle = workbook.CreateCellStyle
        heanCellStyle.SetFont(lableFont)
        heanCellStyle.Alignment = NPOI.SS.UserModel.HorizontalAlignment.Center
        heanCellStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        heanCellStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        heanCellStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        heanCellStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        heanCellStyle.WrapText = True
        ' Row 0 holds the labels. CreateGJRows starts its data at row 1 and resets to 1 on each
        ' new steel sheet.
        curRow = curSheet.CreateRow(0)

        curCell = curRow.CreateCell(0)
        curCell.SetCellValue("id")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(1)
        curCell.SetCellValue("th")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(2)
        curCell.SetCellValue("gh")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(3)
        curCell.SetCellValue("zj")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(4)
        curCell.SetCellValue("gs")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(5)
        curCell.SetCellValue("dgcd")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(6)
        curCell.SetCellValue("dgzl")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(7)
        curCell.SetCellValue("gjzl")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(8)
        curCell.SetCellValue("zgs")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(9)
        curCell.SetCellValue("hjzl")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(10)
        curCell.SetCellValue("jsj")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(11)
        curCell.SetCellValue("gszj")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(12)
        curCell.SetCellValue("jtgs")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(13)
        curCell.SetCellValue("jtzs")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(14)
        curCell.SetCellValue("dcjts")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(15)
        curCell.SetCellValue("dcjtcd")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(16)
        curCell.SetCellValue("zhujie")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(17)
        curCell.SetCellValue("djfs")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(18)
        curCell.SetCellValue("pid")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(19)
        curCell.SetCellValue("fid")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(20)
        curCell.SetCellValue("type")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(21)
        curCell.SetCellValue("name")
        curCell.CellStyle = heanCellStyle
        curCell = curRow.CreateCell(22)
        curCell.SetCellValue("lb")
        curCell.CellStyle = heanCellStyle
        ' Same portrait orientation and paper size code as the civil sheets, so both families
        ' print alike.
        curSheet.PrintSetup.Landscape = False
        curSheet.PrintSetup.PaperSize = 8
    End Sub


End Class
