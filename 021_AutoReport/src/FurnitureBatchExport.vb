' Exports DevExpress tree lists into sheets of one XSSF workbook, which is then written to an
' .xlsx file the user picks. Init asks for the path and creates the workbook. Each Exp…Excel
' method then adds one family of sheets: it walks its tree depth-first through the shared curItem
' and itemIdx state and hands each node to a row writer for that node's level. Save writes the
' workbook and releases it, so the order is Init, then any number of exports, then Save. Once the
' row index passes 65535, a family continues on numbered overflow sheets. Some exports group
' detail rows under a parent label by merging cells and sizing rows, and they carry that work
' between calls in the fields maxrownum, levetwostr, grd and b.
Imports NPOI
Imports NPOI.HSSF.Record
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Extractor
Imports NPOI.HSSF.Util
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel
Imports NPOI.XSSF.Streaming
Imports NPOI.HSSF.Model
Imports System.IO
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports ReportCommonLib

''' <summary>
''' Shares state with its base class. curItem is the node being written, itemIdx holds that node's
''' index among its siblings at each tree level, and level is the deepest tree level that still
''' produces a row.
''' </summary>
Public Class FurnitureBatchExport
    Inherits ReportBaseClass

    ''' <summary>
    ''' Set by Init from the save dialog and read only by Save.
    ''' </summary>
    Private fileName As String
    ''' <summary>
    ''' Created by Init and set to Nothing after a successful Save. Every export calls CreateSheet
    ''' on it, so Init must run before any export.
    ''' </summary>
    Private workbook As XSSFWorkbook
    ''' <summary>
    ''' Largest height found by maxrow for the row being built. Callers copy it into the row's
    ''' HeightInPoints and then reset it to 0, so each row starts its measurement from zero.
    ''' </summary>
    Private maxrownum As Integer = 0
    ''' <summary>
    ''' Label of the current detail group, built from the group node's subitems 1 and 3. Detail rows
    ''' use it to measure their height, and it is written into the group's merged column-1 cell once
    ''' the last detail row is written.
    ''' </summary>
    Dim levetwostr As String = ""
    ''' <summary>
    ''' Drawing surface passed to CalcHeight. Each detail writer disposes the previous one and
    ''' creates a new one over bitmap b before measuring.
    ''' </summary>
    Dim grd As Graphics
    ''' <summary>
    ''' Bitmap that backs grd only; nothing in this class draws it into the sheet or saves it.
    ''' </summary>
    Dim b As New Bitmap(200, 300)

    ''' <summary>
    ''' Returns False on Cancel and leaves fileName and workbook as they were. On OK it replaces any
    ''' earlier workbook with an empty one, so sheets not yet saved are dropped.
    ''' </summary>
    Public Function Init() As Boolean
        Dim saveFileDialog As New SaveFileDialog
        saveFileDialog.Filter = "报表|*.xlsx"
        saveFileDialog.DefaultExt = ".xlsx"
        saveFileDialog.Title = "保存报表"
        saveFileDialog.FileName = "我的报表"
        If saveFileDialog.ShowDialog = DialogResult.Cancel Then Return False
        fileName = saveFileDialog.FileName
        workbook = New XSSFWorkbook
        ' With level at 5, ExpQDDEOrSWLExcel and ExpFbFxMxExcel take their grouping branches,
        ' which run only when level is not 2 or not 3 respectively; a caller must change level
        ' after Init to get their plain layouts.
        Me.level = 5
        Return True
    End Function

    ''' <summary>
    ''' Builds five print columns (indices 0–4, so ReDim to 4) with widths 40, 230, 40, 60 and 357,
    ''' 727 in total, all set to wrap. The two detail exports call it before their head setter.
    ''' </summary>
    Private Sub SetFields()
        ReDim Me.fields(4)

        Me.fields(0) = New PrintField
        Me.fields(0).title = "序号"
        Me.fields(0).width = 40
        Me.fields(0).AutoWrap = True
        Me.fields(1) = New PrintField
        Me.fields(1).title = "构件信息"
        Me.fields(1).width = 230
        Me.fields(1).AutoWrap = True
        Me.fields(2) = New PrintField
        Me.fields(2).title = "单位"
        Me.fields(2).width = 40
        Me.fields(2).AutoWrap = True
        Me.fields(3) = New PrintField
        Me.fields(3).title = "数量"
        Me.fields(3).width = 60
        Me.fields(3).AutoWrap = True
        Me.fields(4) = New PrintField
        Me.fields(4).title = "附注"
        Me.fields(4).width = 357
        Me.fields(4).AutoWrap = True
    End Sub

    ''' <summary>
    ''' FileMode.Create overwrites any existing file of that name.
    ''' </summary>
    Public Sub Save()
        Dim fs As FileStream = Nothing
        Try
            ' The stream is closed inside the Try, so only an IOException raised while the file is
            ' opened or written reaches the handler below; other exceptions propagate to the
            ' caller.
            fs = New FileStream(fileName, FileMode.Create)
            workbook.Write(fs)
            fs.Close()
            fs.Dispose()
            fs = Nothing
        Catch ex As IOException
            ' The workbook is kept on this path, so after the user closes the other copy of the
            ' file, calling Save again writes the same content.
            If fs IsNot Nothing Then fs.Dispose()
            MsgBox("请关闭已打开的同名文件后重试！", MsgBoxStyle.Information, "报表导出")
            Return

        End Try

        ' Releasing the workbook ends the session; Init must run again before another export.
        workbook = Nothing
        MsgBox("报表导出完毕！", MsgBoxStyle.OkOnly, "提示")
    End Sub

#Region "单构件导出清单"

#Region "房间清单"

    ''' <summary>
    ''' 房间清单导出
    ''' </summary>
    Public Sub ExpRoomExcel(ByVal data As TreeList, tableName As String)

        ' An empty tree adds no sheet at all, not even a head.
        If data.Nodes.Count = 0 Then Return
        ' The sheet name is the table name plus a fixed suffix, so calling the same export twice
        ' with one table name in one workbook would ask for a duplicate sheet name.
        Dim sheet As XSSFSheet = workbook.CreateSheet(tableName & "清单")
        sheet.IsPrintGridlines = False
        sheet.DisplayGridlines = True
        sheet.PrintSetup.Landscape = False
        sheet.PrintSetup.PaperSize = PaperSize.A4
        ' Suffix number of the next overflow sheet. It starts at 2 because the first sheet counts
        ' as sheet 1, so the first overflow is "…清单附表2".
        Dim m_sheetcount = 2 '工作簿编号
        ' The head is written before SetStyle runs, so if SetStyle returns False the sheet keeps
        ' its head and gets no data rows.
        Me.SetFjZsExcelHead(workbook, sheet, "房间清单", False)

        If Not Me.SetStyle(workbook) Then Return

        ' The walk starts at the first root, with its sibling index set to 0 at its own level.
        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0
        Dim row As XSSFRow
        ' Data begins at row index 3; no row above it is created here.
        Dim rowIdx As Integer = 3 '行号
        Dim isFinished As Boolean = False
        Do While True '遍历树形控件
            ' Nodes deeper than level are still visited and descended into, but they get no row
            ' and do not advance rowIdx.
            If Me.curItem.Level <= Me.level Then
                row = sheet.CreateRow(rowIdx)

                ' Levels deeper than 3 reuse the level-0 layout.
                Select Case Me.curItem.Level
                    Case 0
                        ExpRoomLevel0(row)
                    Case 1
                        ExpRoomLevel1(row)
                    Case 2
                        ExpRoomLevel2(row)
                    Case 3
                        ExpRoomLevel3(row)
                    Case Else
                        ExpRoomLevel0(row)
                End Select

                rowIdx += 1
            End If

            ' Pre-order step: a node with children is followed by its first child, and that
            ' child's slot in itemIdx restarts at 0, because the slot may still hold the index
            ' left by an earlier subtree at the same depth.
            If Me.curItem.HasChildren Then
                Me.curItem = Me.curItem.Items(0)
                Me.itemIdx(Me.curItem.Level) = 0
            Else '获取下一个兄弟节点
                ' With no children, the walk climbs until it finds a next sibling. A last child at
                ' level 2 moves to its parent, and if that parent is also a last child, to the
                ' grandparent, and so on. At level 0 the next root is taken, or the walk ends
                ' after the last root.
                Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                Do While True
                    If Me.curItem.Level = 0 Then
                        ' The walk ends only when the climb reaches level 0 at the last root
                        ' index, so every node under every root is visited exactly once.
                        If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                            isFinished = True
                            Exit Do
                        End If
                        Me.itemIdx(0) += 1
                        Me.curItem = data.Items(Me.itemIdx(0))
                        Exit Do
                    Else
                        ' itemIdx at the node's level equals its index among the parent's
                        ' children, so a value equal to the child count minus one means no further
                        ' sibling exists.
                        If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                            Me.curItem = parents
                            parents = Me.curItem.ParentNode
                        Else
                            Me.itemIdx(Me.curItem.Level) += 1
                            Me.curItem = parents.Nodes(Me.itemIdx(Me.curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If isFinished Then Exit Do

            ' rowIdx is checked after each step. Writing row 65535 makes it 65536, so the first
            ' sheet holds rows 3 to 65535 (65533 data rows) before writing moves to a new sheet.
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                ' Each overflow sheet gets the same head and starts again at row 3, so the data
                ' rows of one tree are split across sheets in walk order.
                SetFjZsExcelHead(workbook, sheet, "房间清单", False)

                m_sheetcount = m_sheetcount + 1
                rowIdx = 3

            End If

        Loop
    End Sub

    ''' <summary>
    ''' Copies up to the first six subitems into columns 0–5, one to one. Columns 0 and 3 get
    ''' style1, columns 1, 2 and 5 get style2, and column 4 gets style3.
    ''' </summary>
    Private Sub ExpRoomLevel0(ByRef row As XSSFRow)
        '序号	房间楼层	房间名称	房间编号	房间面积	房间定位类型	可供电面积
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i >= 6 Then
                Exit For
            End If

            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)

            Select Case i
                Case 0, 3
                    cell.CellStyle = style1
                Case 1, 2, 5
                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select
        Next

        ' Pads only through column 4. A node with 3 subitems gets blank style1 cells at columns 3
        ' and 4, while a node with exactly 5 subitems leaves column 5 without a cell.
        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Like the level-0 writer but with no six-column cap. Subitems past index 5 get cells with no
    ''' style set here, and column 1 takes style1 instead of style2.
    ''' </summary>
    Private Sub ExpRoomLevel1(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2, 5
                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' The loop bound includes Count, but the i &gt;= 6 test stops it after column 5.
    ''' </summary>
    Private Sub ExpRoomLevel2(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count
            If i >= 6 Then Exit For
            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2, 5
                    cell.CellStyle = style2
                Case 0, 3
                    cell.CellStyle = style1
                Case 4
                    cell.CellStyle = style3
            End Select
        Next

        ' Padding starts one column past the subitem count and runs to column 5, unlike the other
        ' room writers, which start at the count and stop at column 4.
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same copy and padding as the level-0 writer, but column 3 takes style3 and column 4 takes
    ''' style2, so the wider style moves one column left at this depth.
    ''' </summary>
    Private Sub ExpRoomLevel3(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i >= 6 Then
                Exit For
            End If

            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)

            Select Case i
                Case 4
                    cell.CellStyle = style2
                Case 0, 1, 2, 5
                    cell.CellStyle = style1
                Case 3
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
#End Region


#Region "桥架导出"

    ''' <summary>
    ''' 单构件导出桥架清单
    ''' </summary>
    ''' <param name="data">代表桥架的树</param>
    Public Sub ExpQDDEOrSWLExcel(ByVal data As TreeList, tableName As String)

        If data.Nodes.Count = 0 Then Return '如果是空的则不导出
        ' The print columns are filled before the head setter runs.
        SetFields() '配置需要导出的信息
        Dim sheet As XSSFSheet = workbook.CreateSheet(tableName & "清单")
        Dim m_sheetcount = 2 '工作簿编号
        ' The detail head is written before styles are built, so a failed SetStyle leaves a
        ' head-only sheet.
        Me.SetDetailExcelHead(workbook, sheet, tableName)
        Dim row As XSSFRow
        Dim detailNumLimit As Integer = 0
        Dim isFirstDetail As Boolean = False

        If Not Me.SetStyle(workbook) Then Return

        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0

        ' Row index of the first detail row in the current group. Grouping mode merges column 1
        ' from this row down when the group closes.
        Dim firstDetailRow = 0
        Dim rowIdx As Integer = 3
        Dim isFinished As Boolean = False
        ' Count of detail rows written so far in the current group, compared with detailNumLimit
        ' to spot the group's last child.
        Dim detailNum As Integer = 0
        Dim rul As CellRangeAddress

        ' Level 2 chooses a plain layout with one row per node up to depth 2. Any other value
        ' chooses the grouped layout below, in which level-2 nodes become merged labels.
        If level = 2 Then
            Do While True '遍历树形控件
                If Me.curItem.Level <= Me.level Then
                    row = sheet.CreateRow(rowIdx)

                    Select Case Me.curItem.Level
                        Case 0
                            ExpQDDEOrSWLLevel0(row)
                        Case 1
                            ExpQDDEOrSWLLevel1(row)
                        Case 2
                            ExpQDDEOrSWLLevel2(row)
                        Case 3
                            ExpQDDEOrSWLLevel3(row)
                        Case Else
                            ExpQDDEOrSWLLevel0(row)
                    End Select
                    rowIdx += 1
                End If
                If Me.curItem.HasChildren Then
                    Me.curItem = Me.curItem.Items(0)
                    Me.itemIdx(Me.curItem.Level) = 0
                Else '获取下一个兄弟节点
                    Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                    Do While True
                        If Me.curItem.Level = 0 Then
                            If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                                isFinished = True
                                Exit Do
                            End If
                            Me.itemIdx(0) += 1
                            Me.curItem = data.Items(Me.itemIdx(0))
                            Exit Do
                        Else
                            If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                                Me.curItem = parents
                                parents = Me.curItem.ParentNode
                            Else
                                Me.itemIdx(Me.curItem.Level) += 1
                                Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                                Exit Do
                            End If
                        End If
                    Loop
                End If
                If isFinished Then
                    Exit Do
                End If
                ' In this plain branch an overflow sheet starts at row 4, one row lower than the
                ' first sheet.
                If rowIdx > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))
                    SetDetailExcelHead(workbook, sheet, tableName)
                    m_sheetcount = m_sheetcount + 1
                    rowIdx = 4
                    firstDetailRow = rowIdx
                End If
            Loop
        Else
            ' startRow holds the serial number of the current level-0 node, and startRowTwo counts
            ' detail rows under it; together they number the detail rows.
            Dim startRow As Integer = 0
            Dim startRowTwo As Integer = 0
            Do While True '遍历树形控件
                If Me.curItem.Level <= Me.level Then
                    ' Level-2 nodes create no row of their own. They only set up the group that
                    ' their level-3 children fill.
                    If Not Me.curItem.Level = 2 Then
                        row = sheet.CreateRow(rowIdx)
                    End If


                    Select Case Me.curItem.Level
                        Case 0
                            '起始序号
                            Dim columnWidth = sheet.GetColumnWidth(0) '合并行之前先确定第一列的宽度
                            ' Columns 1 and 2 are merged because the level-0 writer puts subitem 1
                            ' into both of them.
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                            ' This overload also stores the node's first subitem as startRow and
                            ' resets startRowTwo, so detail numbering restarts under each level-0
                            ' node.
                            ExpQDDEOrSWLLevel0(row, startRow, startRowTwo)
                            ' maxrownum was raised by maxrow while the row's cells were written.
                            ' It is applied here and cleared so that the next level-0 row measures
                            ' from zero.
                            row.HeightInPoints = maxrownum
                            maxrownum = 0
                        Case 1
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                            ExpQDDEOrSWLLevel1(row)
                        Case 2
                            ' Builds the group label from subitems 1 and 3 of the level-2 node. It
                            ' stays in levetwostr until the next level-2 node replaces it.
                            levetwostr = "桥架类型：" + Me.curItem.SubItems(1).Text + "，规格：" + Me.curItem.SubItems(3).Text
                            isFirstDetail = True '每个二级要重新开始记录明细所在的行
                            detailNum = 0
                            ' Index of the group's last child. A group with 3 children gets 2, and
                            ' its third detail row closes the group.
                            detailNumLimit = Me.curItem.Items.Count - 1
                        Case 3
                            ' Only the first detail row after a level-2 node records its row
                            ' index, so firstDetailRow marks the top of the merged label.
                            If isFirstDetail Then '存储第一个三级的明细所在的行数
                                firstDetailRow = rowIdx
                                isFirstDetail = False
                            End If

                            ' Writes the detail row, whose column 1 is left blank but measured
                            ' against levetwostr, so the row is tall enough for the label that
                            ' will fill the merged cell.
                            ExpQDDEOrSWLLevel3(row, startRow, startRowTwo)
                            row.HeightInPoints = maxh '不同清单的明细行高不一致，按内容计算的行高设置

                            ' maxh is cleared so the next detail row's height is measured from
                            ' zero.
                            maxh = 0
                            ' Group close. With 3 children written at rows 10, 11 and 12,
                            ' detailNumLimit is 2, so the third row merges column 1 over rows
                            ' 10–12 and writes the label into row 10's cell.
                            If detailNum >= detailNumLimit Then
                                rul = New CellRangeAddress(firstDetailRow, firstDetailRow + detailNumLimit, 1, 1)
                                ' Column 1 of the first detail row always has a cell: the detail
                                ' writer either creates it blank or pads it.
                                Dim formerrow As XSSFRow = CType(sheet.GetRow(firstDetailRow), XSSFRow)
                                Dim geicell As XSSFCell = CType(formerrow.GetCell(1), XSSFCell)
                                geicell.CellStyle = style2
                                geicell.SetCellValue(levetwostr)
                                ' A group with a single child gets the label but no merged region.
                                If Not detailNumLimit = 0 Then
                                    sheet.AddMergedRegion(rul)
                                End If
                            End If

                            detailNum = detailNum + 1


                        Case Else
                            ExpQDDEOrSWLLevel0(row)
                    End Select

                    ' Matches the row creation above: a level-2 node takes no row, so the row
                    ' index only advances for rows that were created.
                    If Not Me.curItem.Level = 2 Then
                        rowIdx += 1
                    End If
                End If
                If Me.curItem.HasChildren Then
                    Me.curItem = Me.curItem.Items(0)
                    Me.itemIdx(Me.curItem.Level) = 0
                Else '获取下一个兄弟节点
                    Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                    Do While True
                        If Me.curItem.Level = 0 Then
                            If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                                isFinished = True
                                Exit Do
                            End If
                            Me.itemIdx(0) += 1
                            Me.curItem = data.Items(Me.itemIdx(0))
                            Exit Do
                        Else
                            If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                                Me.curItem = parents
                                parents = Me.curItem.ParentNode
                            Else
                                Me.itemIdx(Me.curItem.Level) += 1
                                Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                                Exit Do
                            End If
                        End If
                    Loop
                End If
                If isFinished Then
                    Exit Do
                End If
                ' A group still open at the sheet boundary is closed against row 3 of the new
                ' sheet, because firstDetailRow is reset here.
                If rowIdx > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))
                    SetDetailExcelHead(workbook, sheet, tableName)
                    m_sheetcount = m_sheetcount + 1
                    rowIdx = 3
                    firstDetailRow = 3
                End If
            Loop
        End If
    End Sub
    ''' <summary>
    ''' Multiplies the row's current height by a cell's line count and keeps the largest product in
    ''' maxrownum. For a row 15 points high, a cell with two lines gives 30; a later one-line cell
    ''' leaves 30 in place. The product is converted with CInt.
    ''' </summary>
    Public Sub maxrow(ByRef cellrow As Integer, ByVal row As XSSFRow)
        Dim ch = row.HeightInPoints * cellrow
        If maxrownum < ch Then
            maxrownum = CInt(ch)
        End If
    End Sub
    ''' <summary>
    ''' Column mapping: columns 0 and 1 take subitems 0 and 1, and columns 2–5 take subitems 1–4, so
    ''' subitem 1 appears in both columns 1 and 2. Each non-empty cell passes its line count to
    ''' maxrow.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel0(ByRef row As XSSFRow)
        '序号，房间楼层，所属房间，编号，桥架名称，规格，长度，宽度，高度，数量，电缆1，电缆2，电缆3，电缆数量，截面积
        Dim cell As XSSFCell
        Dim Detailtext As Integer
        For i = 0 To Me.curItem.SubItems.Count
            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                    If Me.curItem.SubItems(i).Text <> "" Then
                        ' The line count is the number of pieces after splitting on vbCrLf, so
                        ' text with one line break counts as two lines.
                        Detailtext = Me.curItem.SubItems(i).Text.Split(vbCrLf).Length
                        maxrow(Detailtext, row)
                    End If
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                    If Me.curItem.SubItems(i - 1).Text <> "" Then
                        Detailtext = Me.curItem.SubItems(i - 1).Text.Split(vbCrLf).Length
                        maxrow(Detailtext, row)
                    End If
                End If
                ' Columns 1, 2 and 5 get style4, columns 0 and 3 get style5, and column 4 gets
                ' style6.
                Select Case i
                    Case 1, 2, 5
                        cell.CellStyle = style4
                    Case 0, 3
                        cell.CellStyle = style5
                    Case 4
                        cell.CellStyle = style6
                End Select

            End If
        Next

        ' Padding starts one past the subitem count and runs to column 5, with style4.
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub

    ''' <summary>
    ''' Grouping-mode variant of the level-0 writer. It also passes back the row's serial number
    ''' through xh.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel0(ByRef row As XSSFRow, ByRef xh As Integer, ByRef xh1 As Integer)
        ' Resets the detail counter, so detail serials restart at 1 under each level-0 node.
        xh1 = 0
        '序号，房间楼层，所属房间，编号，桥架名称，规格，长度，宽度，高度，数量，电缆1，电缆2，电缆3，电缆数量，截面积
        Dim cell As XSSFCell
        Dim Detailtext As Integer
        For i = 0 To Me.curItem.SubItems.Count
            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                    If i = 0 Then
                        ' CInt needs the first subitem to be numeric; other text throws
                        ' InvalidCastException and stops the export.
                        xh = CInt(Me.curItem.SubItems(i).Text)
                    End If
                    If Me.curItem.SubItems(i).Text <> "" Then
                        Detailtext = Me.curItem.SubItems(i).Text.Split(vbCrLf).Length
                        maxrow(Detailtext, row)
                    End If
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                    If Me.curItem.SubItems(i - 1).Text <> "" Then
                        Detailtext = Me.curItem.SubItems(i - 1).Text.Split(vbCrLf).Length
                        maxrow(Detailtext, row)
                    End If
                End If
                Select Case i
                    Case 1, 2, 5
                        cell.CellStyle = style4
                    Case 0, 3
                        cell.CellStyle = style5
                    Case 4
                        cell.CellStyle = style6
                End Select

            End If
        Next

        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub

    ''' <summary>
    ''' Uses the same shifted column mapping as the level-0 writer, with no height tracking, and
    ''' pads with style1. Column 1 takes style1 here, not style2.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel1(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count
            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                End If
                Select Case i
                    Case 2, 5
                        cell.CellStyle = style2
                    Case 0, 1, 3
                        cell.CellStyle = style1
                    Case 4
                        cell.CellStyle = style3
                End Select
            End If
        Next

        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Column 5 is always blank. Columns 0 and 1 take subitems 0 and 1, and columns 2–4 take
    ''' subitems 1–3.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel2(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i <= 5 Then
                cell = row.CreateCell(i)
                If i = 5 Then
                    cell.SetCellValue("")
                    cell.CellStyle = style1
                Else
                    If i = 1 Or i = 0 Then
                        cell.SetCellValue(Me.curItem.SubItems(i).Text)
                    Else
                        cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                    End If
                    Select Case i
                        Case 2
                            cell.CellStyle = style2
                        Case 0, 1
                            cell.CellStyle = style1
                        Case 3, 4
                            cell.CellStyle = style3
                    End Select
                End If

            End If
        Next
        ' Padding is needed only when the node has fewer than 5 subitems; column 5 is already
        ' covered by the loop above whenever the node has 6 or more.
        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Recreates the drawing surface over bitmap b before measuring, disposing the previous one, so
    ''' only one Graphics is alive at a time.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel3(ByRef row As XSSFRow)

        If grd IsNot Nothing Then grd.Dispose()
        grd = Graphics.FromImage(b)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i < 6 Then
                ' m_maxh is passed to every CalcHeight call for this row; the caller reads the row
                ' height from maxh afterwards.
                Dim m_maxh As Single
                If i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                    CalcHeight(grd, i, Me.curItem.SubItems(i).Text, m_maxh)
                ElseIf i = 1 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue("")
                    CalcHeight(grd, i, levetwostr, m_maxh)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                    ' Shifted columns pass the subitem index (i - 1), not the sheet column, to
                    ' CalcHeight.
                    CalcHeight(grd, i - 1, Me.curItem.SubItems(i - 1).Text, m_maxh)
                End If
                Select Case i
                    Case 5
                        cell.CellStyle = style4
                    Case 1, 2, 4
                        cell.CellStyle = style6
                    Case 0, 3
                        cell.CellStyle = style5
                End Select
            End If
        Next

        ' Padding starts at the subitem count, unlike the level-0 writers, which start one past
        ' it.
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub

    ''' <summary>
    ''' Grouping-mode detail writer. xh is the parent level-0 serial and xh1 the running detail
    ''' count, which is passed by reference so that it persists between rows.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel3(ByRef row As XSSFRow, xh As Integer, ByRef xh1 As Integer)

        If grd IsNot Nothing Then grd.Dispose()
        grd = Graphics.FromImage(b)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i < 6 Then
                Dim m_maxh As Single
                If i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                    xh1 = xh1 + 1
                    ' The subitem text written just above is replaced by a compound serial. Under
                    ' a level-0 row numbered 4, the detail rows read 4-1, 4-2, 4-3 and so on,
                    ' continuing across all level-2 groups in that subtree.
                    cell.SetCellValue(xh.ToString & "-" & xh1.ToString)
                    CalcHeight(grd, i, Me.curItem.SubItems(i).Text, m_maxh)
                ElseIf i = 1 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue("")
                    CalcHeight(grd, i, levetwostr, m_maxh)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                    CalcHeight(grd, i - 1, Me.curItem.SubItems(i - 1).Text, m_maxh)
                End If
                Select Case i
                    Case 5
                        cell.CellStyle = style4
                    Case 1, 2, 4
                        cell.CellStyle = style6
                    Case 0, 3
                        cell.CellStyle = style5
                End Select
            End If
        Next

        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub
#End Region

#Region "实物量汇总表"

    ''' <summary>
    ''' Two-level summary export: level-0 and level-1 nodes get their own writers, and deeper nodes
    ''' reuse the level-0 layout.
    ''' </summary>
    Public Sub ExpSwlHzExcel(ByVal data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        Dim sheet As XSSFSheet = workbook.CreateSheet(tableName & "清单")
        Dim m_sheetcount = 2 '工作簿编号
        ' The enterprise head is written before styles, and rows start at index 3 below it.
        Me.SetEnterpriseExcelHead(workbook, sheet, tableName)

        If Not Me.SetStyle(workbook) Then Return

        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0

        Dim row As XSSFRow
        Dim rowIdx As Integer = 3
        Dim isFinished As Boolean = False
        Do While True '遍历树形控件
            If Me.curItem.Level <= Me.level Then
                row = sheet.CreateRow(rowIdx)

                Select Case Me.curItem.Level
                    Case 0
                        ExpSwlHzLevel0(row)
                    Case 1
                        ExpSwlHzLevel1(row)
                    Case Else
                        ExpSwlHzLevel0(row)
                End Select

                rowIdx += 1
            End If

            If Me.curItem.HasChildren Then
                Me.curItem = Me.curItem.Items(0)
                Me.itemIdx(Me.curItem.Level) = 0
            Else '获取下一个兄弟节点
                Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                Do While True
                    If Me.curItem.Level = 0 Then
                        If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                            isFinished = True
                            Exit Do
                        End If
                        Me.itemIdx(0) += 1
                        ' Roots are advanced through data.Nodes here, while the other exports use
                        ' data.Items.
                        Me.curItem = data.Nodes(Me.itemIdx(0))
                        Exit Do
                    Else
                        If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                            Me.curItem = parents
                            parents = Me.curItem.ParentNode
                        Else
                            Me.itemIdx(Me.curItem.Level) += 1
                            Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If isFinished Then
                Exit Do
            End If

            ' Same overflow rule as the other exports: 65533 data rows per sheet, then a new sheet
            ' with the same head starting at row 3.
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                SetEnterpriseExcelHead(workbook, sheet, tableName)

                m_sheetcount = m_sheetcount + 1
                rowIdx = 3

            End If

        Loop
    End Sub
    ''' <summary>
    ''' Copies up to six subitems one to one. Columns 1–3 get style2, columns 0 and 4 get style1,
    ''' column 5 gets style3, and missing columns up to 5 are padded with style1.
    ''' </summary>
    Private Sub ExpSwlHzLevel0(ByRef row As XSSFRow)
        '序号	构件类型	主要规格	材料名称	单位	工程量

        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i >= 6 Then
                Exit For
            End If

            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Identical in layout and styles to the level-0 writer, so both levels look the same in the
    ''' sheet.
    ''' </summary>
    Private Sub ExpSwlHzLevel1(ByRef row As XSSFRow)
        '序号	构件类型	主要规格	材料名称	单位	工程量

        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i >= 6 Then
                Exit For
            End If

            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

#End Region

#Region "防火墙明细"

    Public Sub ExpFbFxMxExcel(ByVal data As TreeList, tableName As String)

        ' An empty tree adds no sheet.
        If data.Nodes.Count = 0 Then Return

        ' The print columns are filled before the detail head.
        SetFields()
        Dim sheet As XSSFSheet = workbook.CreateSheet(tableName & "清单")
        Dim m_sheetcount = 2 '工作簿编号
        Me.SetDetailExcelHead(workbook, sheet, tableName)
        If Not Me.SetStyle(workbook) Then Return

        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0
        Dim row As XSSFRow

        Dim rowIdx As Integer = 3 '行号
        Dim isFinished As Boolean = False

        ' Group bookkeeping for grouping mode: firstDetailRow marks the group's top row, and
        ' detailNumLimit is the index of its last child.
        Dim firstDetailRow = 0
        Dim detailNum = 0
        Dim detailNumLimit = 0
        ' Set when a level-3 group node is reached and cleared by its first level-4 child, which
        ' then records firstDetailRow.
        Dim istrue As Boolean = False
        Dim rul As CellRangeAddress


        ' Level 3 chooses a plain layout with one row per node up to depth 3. Otherwise level-3
        ' nodes become merged labels over their level-4 children.
        If level = 3 Then
            Do While True '遍历树形控件
                If Me.curItem.Level <= Me.level Then
                    row = sheet.CreateRow(rowIdx)

                    ' Nodes deeper than 4 get an empty row, because no case matches them.
                    Select Case Me.curItem.Level
                        Case 0
                            ExpFbFxMxLevel0(row)
                        Case 1
                            ExpFbFxMxLevel1(row)
                        Case 2
                            ExpFbFxMxLevel2(row)
                        Case 3
                            ExpFbFxMxLevel3(row)
                        Case 4
                            ExpFbFxMxLevel4(row)

                    End Select

                    rowIdx += 1
                End If

                If Me.curItem.HasChildren Then
                    Me.curItem = Me.curItem.Items(0)
                    Me.itemIdx(Me.curItem.Level) = 0
                Else '获取下一个兄弟节点
                    Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                    Do While True
                        If Me.curItem.Level = 0 Then
                            If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                                isFinished = True
                                Exit Do
                            End If

                            Me.itemIdx(0) += 1
                            Me.curItem = data.Items(Me.itemIdx(0))
                            Exit Do
                        Else
                            If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                                Me.curItem = parents
                                parents = Me.curItem.ParentNode
                            Else
                                Me.itemIdx(Me.curItem.Level) += 1
                                Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                                Exit Do
                            End If
                        End If
                    Loop
                End If

                If isFinished Then
                    Exit Do
                End If

                If rowIdx > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                    SetDetailExcelHead(workbook, sheet, tableName)
                    m_sheetcount = m_sheetcount + 1
                    ' In this plain branch an overflow sheet starts at row 4.
                    rowIdx = 4
                    firstDetailRow = rowIdx
                End If
            Loop
        Else

            Do While True '遍历树形控件
                If Me.curItem.Level <= Me.level Then
                    ' Level-3 nodes create no row; they only open a group for their level-4
                    ' children.
                    If Not Me.curItem.Level = 3 Then
                        row = sheet.CreateRow(rowIdx)
                    End If

                    Select Case Me.curItem.Level
                        Case 0
                            ExpFbFxMxLevel0(row)
                            ' Columns 1 and 2 are merged because the level-0 writer puts subitem 1
                            ' into both.
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                        Case 1

                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                            ExpFbFxMxLevel1(row)
                            ' The level-1 writer raised maxrownum through maxrow. Its value
                            ' becomes this row's height and is then cleared.
                            row.HeightInPoints = maxrownum
                            maxrownum = 0
                        Case 2
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                            ExpFbFxMxLevel2(row)
                        Case 3
                            ' The group label is built from subitems 1 and 3 of the level-3 node.
                            levetwostr = "桥架类型：" + Me.curItem.SubItems(1).Text + "，规格：" + Me.curItem.SubItems(3).Text

                            istrue = True
                            detailNum = 0
                            ' Index of the group's last child. A group of 2 children gets 1, so
                            ' the second detail row closes it.
                            detailNumLimit = Me.curItem.Items.Count - 1
                        Case 4
                            If istrue Then
                                firstDetailRow = rowIdx
                                istrue = False
                            End If
                            ExpFbFxMxLevel4(row)
                            ' maxh is left by the CalcHeight calls in the level-4 writer. It is
                            ' applied and then cleared for the next detail row.
                            row.HeightInPoints = maxh
                            maxh = 0
                            ' Group close. With children at rows 20 and 21, the region covers
                            ' column 1 over rows 20–21 and the label goes into row 20, keeping the
                            ' style the level-4 writer gave that cell.
                            If detailNum >= detailNumLimit Then
                                rul = New CellRangeAddress(firstDetailRow, firstDetailRow + detailNumLimit, 1, 1)
                                Dim geicell As ICell = sheet.GetRow(firstDetailRow).GetCell(1)

                                geicell.SetCellValue(levetwostr)
                                ' A one-child group gets the label without a merged region.
                                If Not detailNumLimit = 0 Then
                                    sheet.AddMergedRegion(rul)
                                End If
                            End If
                            detailNum = detailNum + 1
                        Case Else
                            ExpFbFxMxLevel0(row)
                    End Select

                    ' The row index advances only for rows that were created, so level-3 nodes
                    ' take no space.
                    If Not Me.curItem.Level = 3 Then
                        rowIdx += 1
                    End If
                End If

                If Me.curItem.HasChildren Then
                    Me.curItem = Me.curItem.Items(0)
                    Me.itemIdx(Me.curItem.Level) = 0
                Else '获取下一个兄弟节点
                    Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                    Do While True
                        If Me.curItem.Level = 0 Then
                            If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                                isFinished = True
                                Exit Do
                            End If

                            Me.itemIdx(0) += 1
                            Me.curItem = data.Items(Me.itemIdx(0))
                            Exit Do
                        Else
                            If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                                Me.curItem = parents
                                parents = Me.curItem.ParentNode
                            Else
                                Me.itemIdx(Me.curItem.Level) += 1
                                Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                                Exit Do
                            End If
                        End If
                    Loop
                End If

                If isFinished Then
                    Exit Do
                End If

                ' A group still open across the sheet boundary is anchored at row 3 of the new
                ' sheet.
                If rowIdx > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                    SetDetailExcelHead(workbook, sheet, tableName)
                    m_sheetcount = m_sheetcount + 1
                    rowIdx = 3
                    firstDetailRow = 3
                End If
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Shifted mapping: columns 0 and 1 take subitems 0 and 1, and columns 2–5 take subitems 1–4.
    ''' Styles: columns 1 and 4 get style2, columns 0 and 2 get style1, column 3 gets style3.
    ''' </summary>
    Private Sub ExpFbFxMxLevel0(ByRef row As XSSFRow)
        '序号	构件类型	主要规格	材料名称	单位	工程量

        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count
            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                End If
                Select Case i
                    Case 1, 4
                        cell.CellStyle = style2
                    Case 0, 2
                        cell.CellStyle = style1
                    Case 3
                        cell.CellStyle = style3
                End Select

            End If
        Next
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same shifted mapping, and it also feeds each non-empty cell's line count to maxrow so that
    ''' the grouping loop can size the row.
    ''' </summary>
    Private Sub ExpFbFxMxLevel1(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count
            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                    If Not Me.curItem.SubItems(i).Text = "" Then
                        Dim Detailtext = Me.curItem.SubItems(i).Text.Split(vbCrLf).Length
                        maxrow(Detailtext, row)
                    End If


                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                    If Not Me.curItem.SubItems(i - 1).Text = "" Then
                        Dim Detailtext = Me.curItem.SubItems(i - 1).Text.Split(vbCrLf).Length
                        maxrow(Detailtext, row)
                    End If


                End If

                Select Case i
                    Case 1, 2, 5
                        cell.CellStyle = style4
                    Case 0, 3
                        cell.CellStyle = style5
                    Case 4
                        cell.CellStyle = style6
                End Select
            End If

        Next
        ' Padding uses style1, while the written cells use style4 to style6.
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes only columns 0–4 with the shifted mapping. Column 5 exists only when the padding
    ''' below creates it.
    ''' </summary>
    Private Sub ExpFbFxMxLevel2(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count
            If i < 5 Then
                cell = row.CreateCell(i)
                If i = 1 Or i = 0 Then
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                Else
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                End If
                Select Case i
                    Case 1, 2, 5
                        cell.CellStyle = style2
                    Case 0, 3
                        cell.CellStyle = style1
                    Case 4
                        cell.CellStyle = style3
                End Select

            End If
        Next
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies up to six subitems one to one, with no shift. Column 3 gets style3 and column 4 gets
    ''' style2.
    ''' </summary>
    Private Sub ExpFbFxMxLevel3(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i >= 6 Then
                Exit For
            End If

            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 4
                    cell.CellStyle = style2
                Case 0, 1, 2
                    cell.CellStyle = style1
                Case 3
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Detail writer for grouping mode. Columns 0, 1 and 3 get style6 and columns 2 and 4 get
    ''' style5. Column 1 is left blank but measured against levetwostr before the label is written
    ''' into the merged cell.
    ''' </summary>
    Private Sub ExpFbFxMxLevel4(ByRef row As XSSFRow)
        If grd IsNot Nothing Then grd.Dispose()
        grd = Graphics.FromImage(b)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i < 6 Then
                Dim m_maxh As Single
                If i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i).Text)
                    CalcHeight(grd, i, Me.curItem.SubItems(i).Text, m_maxh)
                ElseIf i = 1 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue("")
                    CalcHeight(grd, i, levetwostr, m_maxh)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(Me.curItem.SubItems(i - 1).Text)
                    CalcHeight(grd, i - 1, Me.curItem.SubItems(i - 1).Text, m_maxh)
                End If
                Select Case i
                    Case 5
                        cell.CellStyle = style4
                    Case 1, 3, 0
                        cell.CellStyle = style6 '左上
                    Case 2, 4
                        cell.CellStyle = style5
                End Select
            End If

        Next
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If

    End Sub

#End Region

#Region "防火函数桥架清单/CSH数量汇总表"

    ''' <summary>
    ''' Two-level summary export with the same walk and overflow rules as the other summaries, using
    ''' the enterprise head.
    ''' </summary>
    Public Sub ExpFbfxqdOrCSqdHzbExcel(ByVal data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        Dim sheet As XSSFSheet = workbook.CreateSheet(tableName & "清单")
        Dim m_sheetcount = 2 '工作簿编号
        Me.SetEnterpriseExcelHead(workbook, sheet, tableName)

        If Not Me.SetStyle(workbook) Then Return

        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0

        Dim row As XSSFRow
        Dim rowIdx As Integer = 3
        Dim isFinished As Boolean = False
        Do While True '遍历树形控件
            If Me.curItem.Level <= Me.level Then
                row = sheet.CreateRow(rowIdx)

                Select Case Me.curItem.Level
                    Case 0
                        ExpFbfxqdOrCSqdHzbLevel0(row)
                    Case 1
                        ExpFbfxqdOrCSqdHzbLevel1(row)
                    Case Else
                        ExpFbfxqdOrCSqdHzbLevel0(row)
                End Select

                rowIdx += 1
            End If

            If Me.curItem.HasChildren Then
                Me.curItem = Me.curItem.Items(0)
                Me.itemIdx(Me.curItem.Level) = 0
            Else '获取下一个兄弟节点
                Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                Do While True
                    If Me.curItem.Level = 0 Then
                        If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                            isFinished = True
                            Exit Do
                        End If
                        Me.itemIdx(0) += 1
                        Me.curItem = data.Items(Me.itemIdx(0))
                        Exit Do
                    Else
                        If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                            Me.curItem = parents
                            parents = Me.curItem.ParentNode
                        Else
                            Me.itemIdx(Me.curItem.Level) += 1
                            Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If isFinished Then
                Exit Do
            End If

            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                SetEnterpriseExcelHead(workbook, sheet, tableName)

                m_sheetcount = m_sheetcount + 1
                rowIdx = 3

            End If

        Loop
    End Sub
    ''' <summary>
    ''' Copies up to six subitems one to one and pads to column 5. Columns 1–3 get style2, columns 0
    ''' and 4 get style1, column 5 gets style3.
    ''' </summary>
    Private Sub ExpFbfxqdOrCSqdHzbLevel0(ByRef row As XSSFRow)

        '序号	构件类型	主要规格	材料名称	单位	工程量
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i >= 6 Then
                Exit For
            End If

            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same layout and styles as the level-0 writer for this table.
    ''' </summary>
    Private Sub ExpFbfxqdOrCSqdHzbLevel1(ByRef row As XSSFRow)

        '序号	构件类型	主要规格	材料名称	单位	工程量
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i >= 6 Then
                Exit For
            End If

            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub
#End Region

#Region "防火墙桥架清单/CSH数量汇总表"
    Public Sub ExpFbfxqddeOrCSqddeHzbExcel(ByVal data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        Dim sheet As XSSFSheet = workbook.CreateSheet(tableName & "清单")
        Dim m_sheetcount = 2 '工作簿编号
        ' Uses the summary head with an empty last argument, and rows start at index 3.
        Me.SetHzExcelHead(workbook, sheet, tableName, "")
        If Not Me.SetStyle(workbook) Then Return

        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0

        Dim row As XSSFRow
        Dim rowIdx As Integer = 3
        Dim isFinished As Boolean = False
        Do While True '遍历树形控件
            If Me.curItem.Level <= Me.level Then
                row = sheet.CreateRow(rowIdx)

                Select Case Me.curItem.Level
                    Case 0
                        ExpFbfxqddeOrCSqddeHzbLevel0(row)
                    Case 1
                        ExpFbfxqddeOrCSqddeHzbLevel1(row)
                    Case Else
                        ExpFbfxqddeOrCSqddeHzbLevel0(row)
                End Select

                rowIdx += 1
            End If

            If Me.curItem.HasChildren Then
                Me.curItem = Me.curItem.Items(0)
                Me.itemIdx(Me.curItem.Level) = 0
            Else '获取下一个兄弟节点
                Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                Do While True
                    If Me.curItem.Level = 0 Then
                        If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                            isFinished = True
                            Exit Do
                        End If
                        Me.itemIdx(0) += 1
                        Me.curItem = data.Items(Me.itemIdx(0))
                        Exit Do
                    Else
                        If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                            Me.curItem = parents
                            parents = Me.curItem.ParentNode
                        Else
                            Me.itemIdx(Me.curItem.Level) += 1
                            Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If isFinished Then
                Exit Do
            End If

            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                SetHzExcelHead(workbook, sheet, tableName, "")
                m_sheetcount = m_sheetcount + 1
                rowIdx = 3

            End If

        Loop
    End Sub
    ''' <summary>
    ''' Subitems 0–5 keep their column and subitems 6 and 7 are not written. From subitem 8 on, each
    ''' moves two columns left: subitem 8 goes to column 6 and subitem 10 to column 8.
    ''' </summary>
    Private Sub ExpFbfxqddeOrCSqddeHzbLevel0(ByRef row As XSSFRow)

        '序号	构件类型	主要规格	材料名称	单位	工程量

        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(Me.curItem.SubItems(i).Text)
            ElseIf i > 7 Then
                cell = row.CreateCell(i - 2)
                cell.SetCellValue(Me.curItem.SubItems(i).Text)
            End If

            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                ' Every numeric column, including those moved left, gets style3.
                Case 5, 6, 7, 8, 9, 10
                    cell.CellStyle = style3
            End Select
        Next
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same column mapping and styles as the level-0 writer.
    ''' </summary>
    Private Sub ExpFbfxqddeOrCSqddeHzbLevel1(ByRef row As XSSFRow)

        '序号	构件类型	主要规格	材料名称	单位	工程量
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(Me.curItem.SubItems(i).Text)
            ElseIf i > 7 Then
                cell = row.CreateCell(i - 2)
                cell.SetCellValue(Me.curItem.SubItems(i).Text)
            End If


            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5, 6, 7, 8, 9, 10
                    cell.CellStyle = style3
            End Select
        Next
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

#End Region

#End Region

#Region "支吊架汇总表"

    ''' <summary>
    ''' 导出支吊架汇总表
    ''' </summary>
    Public Sub ExpZshzExcel(ByVal data As TreeList, tableName As String)

        ' Three-level summary on a portrait A4 sheet, with rows starting at index 3 below the
        ' head.
        If data.Nodes.Count = 0 Then Return

        Dim sheet As XSSFSheet = workbook.CreateSheet(tableName & "清单")
        sheet.PrintSetup.Landscape = False
        sheet.PrintSetup.PaperSize = PaperSize.A4
        Dim m_sheetcount = 2 '工作簿编号
        Me.SetFjZsExcelHead(workbook, sheet, tableName, False)

        If Not Me.SetStyle(workbook) Then Return

        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0
        Dim row As XSSFRow
        Dim rowIdx As Integer = 3
        Dim isFinished As Boolean = False
        Do While True '遍历树形控件
            If Me.curItem.Level <= Me.level Then
                row = sheet.CreateRow(rowIdx)

                Select Case Me.curItem.Level
                    Case 0
                        ExpZshzLevel0(row)
                    Case 1
                        ExpZshzLevel1(row)
                    Case 2
                        ExpZshzLevel2(row)
                    Case Else
                        ExpZshzLevel0(row)
                End Select

                rowIdx += 1
            End If

            If Me.curItem.HasChildren Then
                Me.curItem = Me.curItem.Items(0)
                Me.itemIdx(Me.curItem.Level) = 0
            Else '获取下一个兄弟节点
                Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                Do While True
                    If Me.curItem.Level = 0 Then
                        If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                            isFinished = True
                            Exit Do
                        End If
                        Me.itemIdx(0) += 1
                        Me.curItem = data.Items(Me.itemIdx(0))
                        Exit Do
                    Else
                        If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                            Me.curItem = parents
                            parents = Me.curItem.ParentNode
                        Else
                            Me.itemIdx(Me.curItem.Level) += 1
                            Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If isFinished Then
                Exit Do
            End If

            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                SetFjZsExcelHead(workbook, sheet, tableName, False)

                m_sheetcount = m_sheetcount + 1
                rowIdx = 3

            End If

        Loop
    End Sub

    ''' <summary>
    ''' Copies every subitem into the column of the same index. Only columns 0–4 get a style here:
    ''' columns 0 and 3 get style1, columns 1 and 2 get style2, column 4 gets style3.
    ''' </summary>
    Private Sub ExpZshzLevel0(ByRef row As XSSFRow)
        '序号	支吊架名称	所属房间	房间编号	数量

        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 0, 3
                    cell.CellStyle = style1
                Case 1, 2
                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same copy as level 0, but column 1 takes style1, so only column 2 keeps style2.
    ''' </summary>
    Private Sub ExpZshzLevel1(ByRef row As XSSFRow)
        '序号	支吊架名称	所属房间	房间编号	数量

        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(Me.curItem.SubItems(i).Text)
            Select Case i
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2
                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes only columns 0–4, one to one, with the loop bound covering Count. Padding starts one
    ''' past the count and runs to column 5.
    ''' </summary>
    Private Sub ExpZshzLevel2(ByRef row As XSSFRow)
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count
            If i < 5 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(Me.curItem.SubItems(i).Text)
                Select Case i
                    Case 1, 2, 5
                        cell.CellStyle = style2
                    Case 0, 3
                        cell.CellStyle = style1
                    Case 4
                        cell.CellStyle = style3

                End Select
            End If
        Next
        If Me.curItem.SubItems.Count < 6 Then
            For i = Me.curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

#End Region

#Region "埋件汇总表"

    ''' <summary>
    ''' 导出埋件汇总表
    ''' </summary>
    Public Sub ExpMcdhzExcel(ByVal data As TreeList, tableName As String)

        If data.Nodes.Count = 0 Then Return

        Dim sheet As XSSFSheet = workbook.CreateSheet(tableName & "清单")
        Dim m_sheetcount = 2 '工作簿编号
        ' Uses the MCD head, and rows start at index 3.
        Me.SetMCDExcelHead(workbook, sheet, tableName)

        If Not Me.SetStyle(workbook) Then Return

        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0

        Dim row As XSSFRow
        Dim rowIdx As Integer = 3
        Dim isFinished As Boolean = False
        Do While True '遍历树形控件
            If Me.curItem.Level <= Me.level Then
                row = sheet.CreateRow(rowIdx)

                ' Level-0 and level-1 nodes share one layout; only level-2 nodes use the second
                ' writer.
                Select Case Me.curItem.Level
                    Case 0
                        ExpMcdhzLevel0(row)
                    Case 1
                        ExpMcdhzLevel0(row)
                    Case 2
                        ExpMcdhzLevel1(row)
                    Case Else
                        ExpMcdhzLevel0(row)
                End Select

                rowIdx += 1
            End If

            If Me.curItem.HasChildren Then
                Me.curItem = Me.curItem.Items(0)
                Me.itemIdx(Me.curItem.Level) = 0
            Else '获取下一个兄弟节点
                Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                Do While True
                    If Me.curItem.Level = 0 Then
                        If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                            isFinished = True
                            Exit Do
                        End If
                        Me.itemIdx(0) += 1
                        Me.curItem = data.Items(Me.itemIdx(0))
                        Exit Do
                    Else
                        If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                            Me.curItem = parents
                            parents = Me.curItem.ParentNode
                        Else
                            Me.itemIdx(Me.curItem.Level) += 1
                            Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If isFinished Then
                Exit Do
            End If

            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                SetMCDExcelHead(workbook, sheet, tableName)

                m_sheetcount = m_sheetcount + 1
                rowIdx = 3

            End If

        Loop
    End Sub
    ''' <summary>
    ''' Copies all subitems one to one and pads to column 4. Columns 1 and 2 get style2, columns 0
    ''' and 3 get style1, column 4 gets style3.
    ''' </summary>
    Private Sub ExpMcdhzLevel0(ByRef row As XSSFRow)

        '序号	构件类型	主要规格	材料名称	单位	工程量
        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(Curitem.SubItems(i).Text)
            Select Case i
                Case 1, 2
                    cell.CellStyle = style2
                Case 0, 3
                    cell.CellStyle = style1
                Case 4
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same copy and padding, but column 1 takes style3 and only column 2 keeps style2.
    ''' </summary>
    Private Sub ExpMcdhzLevel1(ByRef row As XSSFRow)

        Dim cell As XSSFCell
        For i = 0 To Me.curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(Curitem.SubItems(i).Text)
            Select Case i
                Case 2
                    cell.CellStyle = style2
                Case 0, 3
                    cell.CellStyle = style1
                Case 1, 4
                    cell.CellStyle = style3
            End Select
        Next

        If Me.curItem.SubItems.Count < 5 Then
            For i = Me.curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub


#End Region

#Region "自定义汇总"

    ''' <summary>
    ''' 导出自定义汇总
    ''' </summary>
    Public Sub ExpZdyhzbExcel(ByVal data As TreeList, ByVal tableName As String, tlCol As DevExpress.XtraTreeList.Columns.TreeListColumnCollection _
                            , ByVal adaptiveColumnWidth As Boolean, dicColumnData As Dictionary(Of String, ReportCommonLib.ReportColumnSettingData))

        ' An empty tree adds no sheet.
        If data.Nodes.Count = 0 Then
            Return
        End If

        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "清单")
        Dim m_sheetcount = 2 '工作簿编号
        ' The head is laid out from the tree columns and the column settings, so the merge step
        ' can match settings to columns by caption.
        SetAdaptiveExcelHead(workbook, sheet, tableName, tlCol, adaptiveColumnWidth, True, dicColumnData)
        If Not SetStyle(workbook) Then Return

        Me.curItem = data.Items(0)
        Me.itemIdx(Me.curItem.Level) = 0

        Dim row As XSSFRow
        Dim rowIdx As Integer = 3
        Dim isFinished As Boolean = False
        Do While True '遍历树形控件
            If Me.curItem.Level <= Me.level Then
                row = sheet.CreateRow(rowIdx)

                Select Case Me.curItem.Level
                    Case 0
                        ExpZdyhzbLevel0(row)
                    Case 1
                        ExpZdyhzbLevel1(row)
                    Case Else
                        ExpZdyhzbLevel0(row)
                End Select

                rowIdx += 1
            End If

            If Me.curItem.HasChildren Then
                Me.curItem = Me.curItem.Items(0)
                Me.itemIdx(Me.curItem.Level) = 0
            Else '获取下一个兄弟节点
                Dim parents As DevExpress.XtraTreeList.Nodes.TreeListNode = Me.curItem.ParentNode
                Do While True
                    If Me.curItem.Level = 0 Then
                        If Me.itemIdx(0) = data.Nodes.Count - 1 Then
                            isFinished = True
                            Exit Do
                        End If
                        Me.itemIdx(0) += 1
                        Me.curItem = data.Items(Me.itemIdx(0))
                        Exit Do
                    Else
                        If Me.itemIdx(Me.curItem.Level) = parents.Items.Count - 1 Then
                            Me.curItem = parents
                            parents = Me.curItem.ParentNode
                        Else
                            Me.itemIdx(Me.curItem.Level) += 1
                            Me.curItem = parents.Items(Me.itemIdx(Me.curItem.Level))
                            Exit Do
                        End If
                    End If
                Loop
            End If

            If isFinished Then
                ' Before the walk ends, the rows just written (3 to rowIdx - 1) are merged and
                ' sized per the column settings. Finishing with rowIdx 50 merges over rows 3–49.
                MergeCellBySetting(tlCol, dicColumnData, rowIdx - 1, sheet)
                Exit Do
            End If

            If rowIdx > 65535 Then
                ' The sheet being left is merged before the new one replaces it, so each overflow
                ' sheet is processed over its own rows only.
                MergeCellBySetting(tlCol, dicColumnData, rowIdx - 1, sheet)
                sheet = workbook.CreateSheet(tableName & "清单附表" & CStr(m_sheetcount))

                SetAdaptiveExcelHead(workbook, sheet, tableName, tlCol, adaptiveColumnWidth, True, dicColumnData)

                m_sheetcount = m_sheetcount + 1
                rowIdx = 3
            End If
        Loop
    End Sub

    ''' <summary>
    ''' 根据界面设置合并单元格
    ''' </summary>
    Private Sub MergeCellBySetting(tlColumnCol As TreeListColumnCollection, dicColumnData As Dictionary(Of String, ReportColumnSettingData) _
                                   , maxRowIndex As Integer, ByRef sheet As XSSFSheet)
        ' A sheet whose last data row is 3 holds a single data row, so there is nothing to merge.
        If maxRowIndex < 4 Then
            Return
        End If

        If Not dicColumnData Is Nothing AndAlso dicColumnData.Count > 0 Then
            ' margin is the per-row height of a merged run, at least 30.
            Dim margin As Integer = 30

            For Each item In dicColumnData.Values()
                ' Only settings with IsMerge set are processed.
                If item.IsMerge Then
                Else
                    Continue For
                End If

                Dim visibleIndex As Integer = -1

                ' The setting is matched to a tree column by caption, and that column's
                ' VisibleIndex is used as the sheet column. A setting that names no caption, or a
                ' hidden column, is skipped.
                For Each tlColumn In tlColumnCol
                    If tlColumn.GetTextCaption = item.ColumnName Then
                        visibleIndex = tlColumn.VisibleIndex

                        Exit For
                    End If
                Next
                If visibleIndex < 0 Then Continue For

                ' Cells is the row's cell list by position. It matches the sheet column only
                ' because the writers create cells 0, 1, 2… in order with no gaps.
                Dim curValue As String = CType(sheet.GetRow(3).Cells(visibleIndex), Object).ToString()
                Dim startIndex = 3
                Dim endIndex = 3
                Dim rowSpan = 1
                Dim maxHeight = 0
                Dim maxlength = 0
                ' Runs of equal text are tracked from row 3 downward; startIndex and endIndex mark
                ' the current run, and rowSpan counts its rows.
                For rowIndex = 4 To maxRowIndex
                    ' Missing rows or cells are skipped without closing the current run.
                    If TypeOf sheet.GetRow(rowIndex) Is Object AndAlso sheet.GetRow(rowIndex) IsNot Nothing Then
                    Else
                        Continue For
                    End If

                    If TypeOf sheet.GetRow(rowIndex).Cells(visibleIndex) Is Object AndAlso sheet.GetRow(rowIndex).Cells(visibleIndex) IsNot Nothing Then
                    Else
                        Continue For
                    End If

                    If CType(sheet.GetRow(rowIndex).Cells(visibleIndex), Object).ToString() = curValue Then
                        Dim ilength = System.Text.Encoding.UTF8.GetBytes(curValue).Length '按字节数估算文字宽度
                        ' Height is estimated from UTF-8 bytes. A 20-character Chinese value takes
                        ' 60 bytes, giving 20 × (1 + 3) = 80. A one-byte value gives about 60,
                        ' which over a two-row run leaves 30 per row.
                        maxHeight = Math.Max(20 * (ilength / 60 + 3), maxHeight) '获取行高像素
                        rowSpan += 1
                        endIndex = rowIndex
                        ' A run that reaches the last row is closed here, because no differing row
                        ' follows to close it.
                        If rowIndex = maxRowIndex Then
                            If rowSpan > 1 Then
                                sheet.AddMergedRegion(New CellRangeAddress(startIndex, endIndex, visibleIndex, visibleIndex))
                                sheet.GetRow(endIndex).HeightInPoints = maxHeight
                                ' The merged height is spread over the run: each row gets
                                ' maxHeight divided by the row count, but never less than 30.
                                ' For maxHeight 90 over 3 rows, each row gets 30.
                                margin = Math.Max(maxHeight / rowSpan, 30)
                                For i1 = startIndex To endIndex
                                    sheet.GetRow(i1).HeightInPoints = margin
                                Next
                            End If
                        End If
                    Else
                        ' A differing value closes the previous run. Values A, A, B in rows 3, 4
                        ' and 5 merge rows 3–4, then a new run starts with B at row 5.
                        If rowSpan > 1 Then
                            sheet.AddMergedRegion(New CellRangeAddress(startIndex, endIndex, visibleIndex, visibleIndex))

                            sheet.GetRow(endIndex).HeightInPoints = maxHeight
                            margin = Math.Max(maxHeight / rowSpan, 30)
                            For i1 = startIndex To endIndex
                                sheet.GetRow(i1).HeightInPoints = margin
                            Next
                        End If

                        ' The new run starts at the differing row, with its height estimate
                        ' cleared.
                        curValue = CType(sheet.GetRow(rowIndex).Cells(visibleIndex), Object).ToString()
                        startIndex = rowIndex
                        endIndex = rowIndex
                        rowSpan = 1
                        maxHeight = 0
                    End If
                Next
            Next
            ' Second pass from row 3. A row under 30 points is checked against an estimate of 20 ×
            ' (characters / 60 + 1) over its first dicColumnData.Count cells, and is raised to 30
            ' when that estimate is also under 30, else to the estimate. A longest cell of 40
            ' characters gives about 33, which that row gets. Each row must have at least
            ' dicColumnData.Count cells.
            For j As Integer = 3 To maxRowIndex
                '行高要自适应
                If TypeOf sheet.GetRow(j) Is Object AndAlso sheet.GetRow(j) IsNot Nothing Then
                Else
                    Continue For
                End If

                ' Rows without a first cell are left at their current height.
                If TypeOf sheet.GetRow(j).Cells(0) Is Object AndAlso sheet.GetRow(j).Cells(0) IsNot Nothing Then
                Else
                    Continue For
                End If

                If sheet.GetRow(j).HeightInPoints < 30 Then '行高小于30则处理
                    Dim ilength As Double = 0
                    For q As Integer = 0 To dicColumnData.Count - 1 '列循环
                        ilength = Math.Max(ilength, 20 * (CType(sheet.GetRow(j).Cells(q), Object).ToString().Length / 60 + 1)) '取各列中最大的那个作为行高
                    Next
                    If ilength < 30 Then
                        sheet.GetRow(j).HeightInPoints = 30
                    Else
                        sheet.GetRow(j).HeightInPoints = CSng(ilength)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 合回构件
    ''' </summary>
    ''' <param name="row"></param>
    Private Sub ExpZdyhzbLevel0(ByRef row As XSSFRow)

        '序号	构件类型	主要规格	材料名称	单位	工程量
        Dim cell As XSSFCell

        Dim isDoor As Boolean = False
        If Not Me.curItem.SubItems(0).Text Is Nothing AndAlso _
            (Me.curItem.SubItems(0).Text.Contains("门") OrElse Me.curItem.SubItems(0).Text.Contains("窗")) Then
            isDoor = True
        End If

        ' One cell per subitem with style1 and no padding, so each row has exactly as many cells
        ' as the node has subitems. The height pass in MergeCellBySetting reads its cells by
        ' position.
        For i = 0 To Me.curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(Curitem.SubItems(i).Text)
            cell.CellStyle = style1
        Next

    End Sub

    ''' <summary>
    ''' 合回组
    ''' </summary>
    ''' <param name="row"></param>
    Private Sub ExpZdyhzbLevel1(ByRef row As XSSFRow)

        '序号	构件类型	主要规格	材料名称	单位	工程量
        Dim cell As XSSFCell
        ' Same layout as level 0: every subitem one to one in style1, with no padding.
        For i = 0 To Me.curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(Curitem.SubItems(i).Text)
            cell.CellStyle = style1
        Next

    End Sub
#End Region

End Class
