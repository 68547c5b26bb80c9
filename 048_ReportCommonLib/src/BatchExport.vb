' Writes tree-shaped report data from DevExpress tree lists into an NPOI .xlsx workbook, with one
' export method per report layout, and saves the workbook to a file path. Each Exp…Excel method
' creates a sheet, writes a header through an inherited Set…ExcelHead helper, prepares styles with
' SetStyle, and then walks the tree depth-first. The walk uses the shared cursor curItem and the
' per-level index array itemIdx, and passes each node at or above the level limit to a per-level
' row writer that reads curItem directly. When the row counter passes 65535, output moves to a new
' sheet whose name carries a rising numeric suffix. Several exports can fill one workbook before
' Save writes it and releases it, so Init or the path constructor must supply a fresh workbook
' before the next round.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraTreeList.Nodes
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel
''' <summary>
''' Holds the target path and the workbook between Init, the export calls and Save. The private
''' fields below carry row-height and group-label state from one row writer to the next. Most of
''' that state is reset only at the points where the exports reset it, so the methods of one
''' instance are meant to run one after another, not interleaved.
''' </summary>
Public Class BatchExport
    Inherits ReportBaseClass
    ''' <summary>
    ''' Set by the path constructor or by Init, and read only by Save.
    ''' </summary>
    Private fileName As String
    ''' <summary>
    ''' Stays Nothing after the parameterless constructor, and is set back to Nothing after a
    ''' successful Save. Every export calls CreateSheet on it first, so one of the initialisers has
    ''' to run beforehand.
    ''' </summary>
    Private workbook As XSSFWorkbook
    ''' <summary>
    ''' Tallest height in points that maxrow has estimated for the row being written. The level-0
    ''' row of the detail export and the level-1 row of the FbFxMx export copy it into
    ''' HeightInPoints and then zero it, so it never carries over to the next row.
    ''' </summary>
    Dim maxrownum As Integer = 0
    ''' <summary>
    ''' Label of the current group node, built as 【SubItems(1)】SubItems(3). Its child rows measure
    ''' it for their height, and it is later written into the top cell of their merged column-1
    ''' block.
    ''' </summary>
    Dim levetwostr As String = ""
    ''' <summary>
    ''' Graphics object that each measuring row writer creates from b at its start and disposes at
    ''' its end. Because it is recreated on every call, no drawing state survives between rows.
    ''' </summary>
    Dim grd As Graphics
    ''' <summary>
    ''' A 200 by 300 bitmap that the code uses only as the surface for Graphics.FromImage, so that
    ''' text can be measured without a visible control.
    ''' </summary>
    Dim b As Bitmap = New Bitmap(200, 300)
    ''' <summary>
    ''' Leaves fileName and workbook unset. Init has to succeed before any export method runs on an
    ''' instance built this way.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Builds an instance that is ready to export without showing a dialog.
    ''' </summary>
    Public Sub New(ByVal filePath As String)
        fileName = filePath
        workbook = New XSSFWorkbook()
        ' With level at 5, nodes of tree levels 0 through 5 produce rows. Deeper nodes are still
        ' walked but write nothing.
        level = 5
    End Sub
    ''' <summary>
    ''' Lets the user pick the output path. It returns False when the dialog is cancelled, and in
    ''' that case the path and workbook stay as they were. On any other result it stores the path,
    ''' starts an empty workbook and resets the level limit.
    ''' </summary>
    Public Overloads Function Init() As Boolean
        Dim saveFileDialog As New SaveFileDialog With {.Filter = "计算式(*.xlsx)|*.xlsx", .DefaultExt = "xlsx", .Title = "导出Excel", .FileName = "批量结果"}
        Dim result As DialogResult = saveFileDialog.ShowDialog

        ' Only Cancel is checked, so any other dialog result is treated as a chosen file.
        If result = DialogResult.Cancel Then Return False

        fileName = saveFileDialog.FileName

        ' A new workbook replaces any earlier one, so sheets from an unsaved earlier round are
        ' discarded here.
        workbook = New XSSFWorkbook()
        level = 5

        Return True
    End Function

    ''' <summary>
    ''' Fills the inherited fields array with the five column definitions that the two detail
    ''' exports use. Both of those exports call this before SetDetailExcelHead.
    ''' </summary>
    Private Sub SetFields()
        '创建fileds
        ReDim fields(4)
        ' The ReDim above gives indices 0 to 4, so there are five columns. Their widths are 40,
        ' 230, 40, 60 and 357, which add up to 727. Every column has AutoWrap set.
        fields(0) = New PrintField()
        fields(0).title = "序号"
        fields(0).width = 40
        fields(0).AutoWrap = True

        fields(1) = New PrintField()
        fields(1).title = "项目名称/构件位置"
        fields(1).width = 230
        fields(1).AutoWrap = True

        fields(2) = New PrintField()
        fields(2).title = "单位"
        fields(2).width = 40
        fields(2).AutoWrap = True

        fields(3) = New PrintField()
        fields(3).title = "工程量"
        fields(3).width = 60
        fields(3).AutoWrap = True

        fields(4) = New PrintField()
        fields(4).title = "计算式子"
        fields(4).width = 357
        fields(4).AutoWrap = True
    End Sub


    ''' <summary>
    ''' Writes the workbook to fileName and releases it. An IOException shows a message and returns
    ''' early, and the workbook is kept, so the user can close the file and call Save again.
    ''' Exceptions of any other type are not caught here.
    ''' </summary>
    Public Sub Save(Optional ByVal isHide As Boolean = False)
        Dim fs As FileStream = Nothing
        Try
            ' FileMode.Create overwrites an existing file of the same name or creates a new one.
            fs = New FileStream(fileName, FileMode.Create)
            workbook.Write(fs)
            fs.Close()
            fs.Dispose()
            fs = Nothing
        Catch e As IOException
            ' The stream may be Nothing if the constructor itself threw, so it is disposed only
            ' when it exists.
            If fs IsNot Nothing Then fs.Dispose()

            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")

            Return
        End Try

        ' Reached only after a successful write. Any export called after this point needs Init or
        ' a new instance first.
        workbook = Nothing
        ' With isHide True the success message is skipped. This suits callers that save without
        ' telling the user.
        If isHide = True Then
            Return
        End If
        MsgBox("导出报表成功", MsgBoxStyle.OkOnly, "提示")
    End Sub
    ''' <summary>
    ''' 房间装饰
    ''' </summary>
    ''' <param name="data"></param>
    ''' <param name="tableName"></param>
    Public Sub ExpRoomExcel(data As TreeList, tableName As String)
        ' An empty tree creates no sheet at all, so a later Save may write a workbook with fewer
        ' sheets than exports requested.
        If data.Nodes.Count = 0 Then Return
        ' The first sheet is named tableName-1. Overflow sheets continue the numbering from
        ' sheetnum, which starts at 2.
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        sheet.IsPrintGridlines = False
        sheet.DisplayGridlines = True
        sheet.PrintSetup.Landscape = False
        ' Print setup is applied only to this first sheet. Overflow sheets created further down
        ' get the header but not these settings.
        sheet.PrintSetup.PaperSize = 9
        Dim sheetnum As Integer = 2
        ' The header is written before styles are prepared. If SetStyle fails, the method returns
        ' and the sheet is left in the workbook holding only its header.
        SetFjZsExcelHead(workbook, sheet, "房间装饰汇总表", False)
        If Not SetStyle(workbook) Then Return
        ' The walk starts at the first top-level entry. itemIdx remembers, for each depth, the
        ' position of the current node among its siblings, which is how the climb below finds the
        ' next sibling without searching.
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0
        Dim rowIdx As Integer = 3  ' 起始行的序号

        Dim isEnd As Boolean = False
        ' Pre-order walk. A node's row is written before its children, and the children are
        ' visited before the node's next sibling.
        Do
            ' Nodes deeper than level are still walked so their siblings are reached, but they
            ' produce no row and rowIdx does not advance for them.
            If curItem.Level <= level Then
                Dim row As NPOI.XSSF.UserModel.XSSFRow = sheet.CreateRow(rowIdx)
                ' Levels above 3 reuse the level-0 writer.
                Select Case curItem.Level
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

            ' Descending resets the index slot for the child's depth to 0. Slots for deeper depths
            ' keep stale values until they are reached again.
            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                ' Leaf reached. The inner loop climbs until it finds an ancestor that has an
                ' unvisited next sibling, or until the last top-level entry is finished.
                Dim parent As TreeListNode = curItem.ParentNode
                Do While True
                    ' At the top level, the next entry is taken from data by index. After the last
                    ' one, isEnd stops the export.
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        End If
                        Exit Do
                    End If

                    ' This node was the last of its siblings, so the loop moves up to the parent
                    ' and tests again one level higher.
                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        ' A next sibling exists, so the loop advances the index at this depth and
                        ' moves to that sibling.
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            ' The export returns here, straight after the final row, so the overflow check never
            ' creates an empty trailing sheet.
            If isEnd Then Return
            ' After row index 65535 has been used, output moves to a new sheet with the same
            ' header and restarts at row 3. For example, the 65533rd data row of the first sheet
            ' lands at index 65535, and the next row becomes row 3 of tableName-2.
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                SetFjZsExcelHead(workbook, sheet, "房间装饰汇总表", False)
                sheetnum += 1
                rowIdx = 3
            End If
        Loop

    End Sub


    ''' <summary>
    ''' Writes at most the first six sub-items into columns 0 to 5, styling each by its column. When
    ''' there are fewer than five sub-items, the remaining columns up to 4 are created blank. For
    ''' example, 3 sub-items fill columns 0 to 2, and columns 3 and 4 become empty style1 cells.
    ''' </summary>
    Private Sub ExpRoomLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1

            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Select Case i
                    Case 0, 3
                        cell.CellStyle = style1
                    Case 1, 2, 5
                        cell.CellStyle = style2
                    Case 4
                        cell.CellStyle = style3
                End Select
            End If

        Next
        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If


    End Sub

    ''' <summary>
    ''' Unlike the level-0 writer, this one has no six-column cap. Every sub-item gets a cell, and
    ''' columns past 5 receive no style from the Select. Padding again runs up to column 4.
    ''' </summary>
    Private Sub ExpRoomLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1

            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)

            Select Case i
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2, 5
                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select

        Next

        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If


    End Sub

    ''' <summary>
    ''' Padding here starts one past the sub-item count and runs to column 5, because the loop above
    ''' already covers the column equal to the count.
    ''' </summary>
    Private Sub ExpRoomLevel2(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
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
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count + 1
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If


    End Sub
    ''' <summary>
    ''' The same layout as level 0, but with a different style per column: column 3 takes style3 and
    ''' column 4 takes style2.
    ''' </summary>
    Private Sub ExpRoomLevel3(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Select Case i
                    Case 4
                        cell.CellStyle = style2
                    Case 0, 1, 2, 5
                        cell.CellStyle = style1
                    Case 3
                        cell.CellStyle = style3
                End Select
            End If

        Next
        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Exports the detail sheet. With level 2, each node gets its own row. Otherwise, level-2 nodes
    ''' become labels: they write no row, their label is placed once in a vertically merged column-1
    ''' block beside their level-3 children, and each child is numbered from the level-0 row above
    ''' it.
    ''' </summary>
    Public Sub ExpQDDEOrSWLExcel(data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        ' The column definitions must be in place before SetDetailExcelHead runs for the first
        ' sheet.
        SetFields()
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        Dim sheetnum As Integer = 2

        SetDetailExcelHead(workbook, sheet, tableName)

        Dim row As NPOI.XSSF.UserModel.XSSFRow
        ' Index of the last child of the current level-2 group, so the group's merged block spans
        ' l1bh + 1 rows.
        Dim l1bh As Integer
        ' True between reading a level-2 node and writing its first child. It tells that child to
        ' record startRow.
        Dim leve2sig As Boolean = False
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim startRow As Integer = 0
        Dim rowIdx As Integer = 3  ' 起始行的序号
        Dim rowIsEnd As Boolean = False
        ' Number of group rows already merged onto the previous sheet when a group was split by a
        ' sheet change. It shrinks the merge made on the new sheet.
        Dim lvtwobz As Integer = 0
        ' Count of children of the current group written so far. It is compared with l1bh to
        ' detect the last child.
        Dim settime As Integer = 0
        Dim FileHeight As NPOI.SS.Util.CellRangeAddress
        If level = 2 Then ' 只导出两层的情况，例如：选择【类型】或【类别】作为分类层
            ' Two-level layout: the same walk as the other exports, with one row per node of level
            ' 0, 1 or 2.
            Do
                If curItem.Level <= level Then
                    row = sheet.CreateRow(rowIdx)

                    Select Case curItem.Level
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

                If curItem.HasChildren Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    Dim parent As TreeListNode = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                rowIsEnd = True
                                Exit Do
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                            End If
                            Exit Do
                        End If

                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    Loop
                End If
                If rowIsEnd Then Exit Do
                ' Overflow sheets in this branch restart at row 4, while the first sheet starts at
                ' row 3.
                If rowIdx > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                    SetDetailExcelHead(workbook, sheet, tableName)
                    sheetnum += 1
                    rowIdx = 4
                    startRow = 4
                End If
            Loop
        Else        ' 2层以上的情况（导出3层）
            ' asd holds the number read from the current level-0 row, and qwe counts that row's
            ' descendants. The child writers combine them into numbers such as 2.1 and 2.2.
            Dim asd As Integer = 0
            Dim qwe As Integer = 0
            Do
                If curItem.Level <= level Then

                    ' Level-2 nodes reserve no row of their own, so no row is created and rowIdx
                    ' is not advanced for them.
                    If Not curItem.Level = 2 Then
                        row = sheet.CreateRow(rowIdx)
                    End If
                    Select Case curItem.Level
                        Case 0

                            Dim getwith As Integer = sheet.GetColumnWidth(0)
                            ' Columns 1 and 2 are merged because the level-0 writer copies
                            ' SubItems(1) into both of them.
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                            ' This overload also reads the level-0 number into asd and restarts
                            ' qwe at 0.
                            ExpQDDEOrSWLLevel0(row, asd, qwe)
                            ' The height estimated by maxrow while the cells were written becomes
                            ' the row height. maxrownum is then cleared for the next row that uses
                            ' it.
                            row.HeightInPoints = maxrownum
                            maxrownum = 0
                        Case 1
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                            ExpQDDEOrSWLLevel1(row)
                        Case 2
                            ' The group label is kept in levetwostr so that every child row can
                            ' measure it and the last child can write it.
                            levetwostr = "【" & curItem.SubItems(1).Text & "】" & curItem.SubItems(3).Text
                            leve2sig = True
                            settime = 0
                            ' A group with 3 children gives l1bh = 2.
                            l1bh = curItem.Items.Count - 1

                        Case 3

                            ' Only the first child after a level-2 node records where the merged
                            ' block begins.
                            If leve2sig Then
                                startRow = rowIdx
                                leve2sig = False
                            End If
                            ExpQDDEOrSWLLevel3(row, asd, qwe)
                            ' maxh is filled by CalcHeight inside the writer, and it is cleared
                            ' here so each row is measured on its own.
                            row.HeightInPoints = maxh
                            maxh = 0
                            ' Worked case: a group with 3 children whose first row is 10. l1bh is
                            ' 2, and settime is 0, 1 and 2 for the three rows. At the third row 2
                            ' >= 2, so column 1 of rows 10 to 12 is merged and receives the label.
                            If settime >= l1bh Then
                                ' When the group began on the previous sheet, the rows already
                                ' merged there are subtracted, so the block on this sheet covers
                                ' only the remaining children.
                                If lvtwobz > 0 Then
                                    l1bh = l1bh - lvtwobz
                                    lvtwobz = 0
                                End If
                                FileHeight = New CellRangeAddress(startRow, startRow + l1bh, 1, 1)
                                Dim cell As NPOI.SS.UserModel.ICell = sheet.GetRow(startRow).GetCell(1)
                                cell.CellStyle = style2
                                cell.SetCellValue(levetwostr)
                                ' A group with a single child would give a one-cell range, so only
                                ' the label is written and no merge is made.
                                If l1bh = 0 Then
                                Else
                                    sheet.AddMergedRegion(FileHeight)
                                End If

                            End If
                            settime += 1
                        Case Else
                            ExpQDDEOrSWLLevel0(row)
                    End Select
                    ' Mirrors the row creation above: only levels other than 2 consume a row
                    ' index.
                    If Not curItem.Level = 2 Then
                        rowIdx += 1
                    End If

                End If

                If curItem.HasChildren Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    Dim parent As TreeListNode = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                rowIsEnd = True
                                Exit Do
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                            End If
                            Exit Do
                        End If

                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    Loop
                End If

                If rowIsEnd Then Exit Do
                ' Before changing sheets, a group that is still open is closed on the old sheet.
                ' Worked case: a 5-child group (l1bh = 4) starts at 65533 and writes 3 rows, so
                ' settime is 3 and rowIdx is 65536. Rows 65533 to 65535 are merged, and lvtwobz
                ' becomes 3. On the new sheet the fifth child sees 4 >= 4, l1bh drops to 1, and
                ' rows 3 and 4 are merged.
                If rowIdx > 65535 Then
                    ' No merge is made on the old sheet when the group occupies only its last row,
                    ' when no child of the current group has been written yet, or when the group
                    ' is already complete.
                    If startRow = rowIdx - 1 OrElse settime = 0 OrElse settime > l1bh Then
                    Else

                        FileHeight = New CellRangeAddress(startRow, rowIdx - 1, 1, 1)
                        Dim cell As NPOI.SS.UserModel.ICell = sheet.GetRow(startRow).GetCell(1)
                        cell.CellStyle = style2
                        cell.SetCellValue(levetwostr)
                        sheet.AddMergedRegion(FileHeight)
                        lvtwobz = rowIdx - startRow
                    End If

                    sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                    SetDetailExcelHead(workbook, sheet, tableName)
                    sheetnum += 1
                    ' startRow is reset to the first row of the new sheet, so the remaining
                    ' children of a split group merge from row 3.
                    rowIdx = 3
                    startRow = 3
                End If
            Loop
        End If


    End Sub

    ''' <summary>
    ''' Estimates the height that cellrow lines need, as the row's current height times the line
    ''' count, and keeps the largest estimate in maxrownum. For example, a text that splits into 3
    ''' pieces on a row 15 points high gives 45. maxrownum is an Integer, so a fractional result is
    ''' rounded when it is stored.
    ''' </summary>
    Public Sub maxrow(ByRef cellrow As Integer, row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cellheight As Single = row.HeightInPoints * cellrow
        If maxrownum < cellheight Then
            maxrownum = cellheight
        End If
    End Sub
    ''' <summary>
    ''' Writes a level-0 row in which SubItems(1) fills both columns 1 and 2, and later sub-items
    ''' shift right by one. For example, sub-items a, b, c, d, e give cells a, b, b, c, d, e. That
    ''' is why the loop runs to Count rather than Count - 1. Each non-empty text also updates the
    ''' height estimate.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        Dim cellrow As Integer
        For i As Integer = 0 To curItem.SubItems.Count

            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)

                    cell.SetCellValue(curItem.SubItems(i).Text)
                    ' Empty texts are skipped. The line count comes from splitting the text on
                    ' vbCrLf, so "x" & vbCrLf & "y" counts as 2 lines.
                    If Not curItem.SubItems(i).Text = "" Then
                        cellrow = curItem.SubItems(i).Text.Split(vbCrLf).Length
                        maxrow(cellrow, row)
                    End If

                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
                    If Not curItem.SubItems(i - 1).Text = "" Then
                        cellrow = curItem.SubItems(i - 1).Text.Split(vbCrLf).Length
                        maxrow(cellrow, row)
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
        ' When there are fewer than six sub-items, the columns after the last shifted cell, up to
        ' 5, are filled with blank style4 cells.
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count + 1
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub

    ''' <summary>
    ''' The same layout as the writer above. It also returns the row's own number through xh and
    ''' restarts the child counter xh1 at 0, so numbering starts again under each level-0 row.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow, ByRef xh As Integer, ByRef xh1 As Integer)
        xh1 = 0
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        Dim cellrow As Integer
        For i As Integer = 0 To curItem.SubItems.Count

            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)

                    cell.SetCellValue(curItem.SubItems(i).Text)
                    If i = 0 Then
                        ' The column-0 text is converted to Integer here, so a level-0 row of this
                        ' export needs a numeric value in that column.
                        xh = curItem.SubItems(i).Text
                    End If
                    If Not curItem.SubItems(i).Text = "" Then
                        cellrow = curItem.SubItems(i).Text.Split(vbCrLf).Length
                        maxrow(cellrow, row)
                    End If
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
                    If Not curItem.SubItems(i - 1).Text = "" Then
                        cellrow = curItem.SubItems(i - 1).Text.Split(vbCrLf).Length
                        maxrow(cellrow, row)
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
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count + 1
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub


    ''' <summary>
    ''' Uses the same column shift as level 0, with SubItems(1) in columns 1 and 2, but it does not
    ''' estimate the row height and it uses the style1 to style3 set.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count
            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i).Text)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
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

        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count + 1
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes columns 0 to 5 with the same shift. Column 5 is always blank here, and sub-items past
    ''' index 5 are ignored. Padding covers columns up to 4 when there are fewer than five
    ''' sub-items.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel2(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i > 5 Then Continue For
            cell = row.CreateCell(i)

            If i = 5 Then
                cell.SetCellValue("")
                cell.CellStyle = style1
            Else
                If i = 1 Or i = 0 Then
                    cell.SetCellValue(curItem.SubItems(i).Text)
                Else
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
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


        Next

        ' Columns from the sub-item count up to 4 are filled blank. Column 5 is handled by the
        ' loop only if the count exceeds 5.
        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Writes a child row of a level-2 group. Column 0 is the item's own text, column 1 is left
    ''' blank for the merged group label, and columns 2 to 5 take SubItems(1) to SubItems(4). Each
    ''' text, including the label measured for column 1, goes through CalcHeight, so the caller can
    ''' size the row to its tallest cell.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel3(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        grd = Graphics.FromImage(b)

        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then   '只有六列数据
                If i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i).Text)
                    ' The label is measured for column 1 even though the cell stays empty. A long
                    ' group label can therefore still make every row of its group taller.
                    CalcHeight(grd, i, curItem.SubItems(i).Text, 0)
                ElseIf i = 1 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue("")
                    CalcHeight(grd, i, levetwostr, 0)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
                    CalcHeight(grd, i - 1, curItem.SubItems(i - 1).Text, 0)
                End If


                Select Case i
                    Case 5
                        cell.CellStyle = style2
                    Case 0, 1, 3
                        cell.CellStyle = style1
                    Case 2, 4
                        cell.CellStyle = style3
                End Select
            End If

        Next
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

        ' The Graphics from the start of the method is released here.
        grd.Dispose()
    End Sub

    ''' <summary>
    ''' The same layout as above, but column 0 ends up holding a number made from the level-0 number
    ''' and a running counter. For example, with xh = 2, the third child under that level-0 row
    ''' reads 2.3.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel3(ByRef row As NPOI.XSSF.UserModel.XSSFRow, ByVal xh As Integer, ByRef xh1 As Integer)
        grd = Graphics.FromImage(b)

        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then   '只有六列数据
                If i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i).Text)
                    xh1 += 1
                    ' This value replaces the text set just above. CalcHeight below still measures
                    ' the original sub-item text.
                    cell.SetCellValue(xh.ToString() & "." & xh1.ToString())
                    CalcHeight(grd, i, curItem.SubItems(i).Text, 0)
                ElseIf i = 1 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue("")
                    CalcHeight(grd, i, levetwostr, 0)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
                    CalcHeight(grd, i - 1, curItem.SubItems(i - 1).Text, 0)
                End If


                Select Case i
                    Case 5
                        cell.CellStyle = style2
                    Case 0, 1, 3
                        cell.CellStyle = style1
                    Case 2, 4
                        cell.CellStyle = style3
                End Select
            End If

        Next
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

        grd.Dispose()
    End Sub

    ''' <summary>
    ''' Exports a summary sheet with one row per node at levels 0 and 1 and deeper levels written
    ''' like level 0. The optional fileName is passed only to the header of the first sheet, and
    ''' overflow sheets get an empty string instead.
    ''' </summary>
    Public Sub ExpSwlHzExcel(data As TreeList, tableName As String, Optional ByVal fileName As String = "")
        If data.Nodes.Count = 0 Then Return
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        Dim sheetnum As Integer = 2

        SetHzExcelHead(workbook, sheet, tableName, fileName)
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim rowIdx As Integer = 3  ' 起始行的序号

        Dim isEnd As Boolean = False
        Do
            ' The same depth-first walk and sheet overflow as ExpRoomExcel, restarting at row 3.
            If curItem.Level <= level Then
                Dim row As NPOI.XSSF.UserModel.XSSFRow = sheet.CreateRow(rowIdx)
                Select Case curItem.Level
                    Case 0
                        ExpSwlHzLevel0(row)
                    Case 1
                        ExpSwlHzLevel1(row)
                    Case Else
                        ExpSwlHzLevel0(row)
                End Select

                rowIdx += 1

            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        End If
                        Exit Do
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If isEnd Then Return
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                ' Overflow headers receive an empty string where the first sheet received
                ' fileName.
                SetHzExcelHead(workbook, sheet, tableName, "")
                sheetnum += 1
                rowIdx = 3
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Copies up to six sub-items straight into columns 0 to 5 without a shift. It styles columns 1
    ''' to 3 as style2, columns 0 and 4 as style1 and column 5 as style3, and fills columns up to 5
    ''' with blanks when there are fewer than six sub-items.
    ''' </summary>
    Private Sub ExpSwlHzLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Select Case i

                    Case 1, 2, 3
                        cell.CellStyle = style2
                    Case 0, 4
                        cell.CellStyle = style1
                    Case 5
                        cell.CellStyle = style3
                End Select
            End If
        Next
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Identical in layout and styling to the level-0 writer above. Keeping it separate lets
    ''' level-1 rows be styled apart later.
    ''' </summary>
    Private Sub ExpSwlHzLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Select Case i

                    Case 1, 2, 3
                        cell.CellStyle = style2
                    Case 0, 4
                        cell.CellStyle = style1
                    Case 5
                        cell.CellStyle = style3
                End Select
            End If

        Next
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Exports the sub-item detail sheet. With level 3, each node gets a row. Otherwise, level-3
    ''' nodes become group labels placed in a merged column-1 block beside their level-4 children,
    ''' as in the detail export above.
    ''' </summary>
    Public Sub ExpFbFxMxExcel(data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        SetFields()
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        Dim sheetnum As Integer = 2

        SetDetailExcelHead(workbook, sheet, tableName)
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim row As NPOI.XSSF.UserModel.XSSFRow
        Dim startRow As Integer = 0
        Dim rowIdx As Integer = 3  ' 起始行的序号
        Dim rowIsEnd As Boolean = False
        Dim settime As Integer = 0
        Dim l1bh As Integer = 0
        ' In this method lvtwobz is a Boolean that plays the role leve2sig plays in the detail
        ' export: it stays True until the first child of a level-3 group records startRow.
        Dim lvtwobz As Boolean = False

        Dim FileHeight As NPOI.SS.Util.CellRangeAddress
        ' Four-level layout: every node of level 0 to 3 gets a row, and a level-4 row is written
        ' only if level allows it.
        If level = 3 Then
            Do
                If curItem.Level <= level Then
                    row = sheet.CreateRow(rowIdx)

                    Select Case curItem.Level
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

                If curItem.HasChildren Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    Dim parent As TreeListNode = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                rowIsEnd = True
                                Exit Do
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                            End If
                            Exit Do
                        End If

                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    Loop
                End If
                If rowIsEnd Then Exit Do
                If rowIdx > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                    SetDetailExcelHead(workbook, sheet, tableName)
                    sheetnum += 1
                    ' As in the detail export, overflow sheets in this branch restart at row 4.
                    rowIdx = 4
                    startRow = 4
                End If
            Loop
        Else
            Do
                If curItem.Level <= level Then

                    ' Level-3 nodes only start a group here, so they take no row and do not
                    ' advance rowIdx.
                    If Not curItem.Level = 3 Then
                        row = sheet.CreateRow(rowIdx)
                    End If
                    Select Case curItem.Level
                        Case 0
                            ExpFbFxMxLevel0(row)
                            ' Level-0, level-1 and level-2 rows merge columns 1 and 2, because
                            ' their writers copy SubItems(1) into both cells.
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                        Case 1
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                            ExpFbFxMxLevel1(row)
                            ' Level-1 rows take the height estimated by maxrow during
                            ' ExpFbFxMxLevel1, and the estimate is then cleared.
                            row.HeightInPoints = maxrownum
                            maxrownum = 0
                        Case 2
                            sheet.AddMergedRegion(New CellRangeAddress(rowIdx, rowIdx, 1, 2))
                            ExpFbFxMxLevel2(row)

                        Case 3
                            ' Starting a new group resets settime and sets l1bh to the index of
                            ' the group's last child.
                            levetwostr = "【" & curItem.SubItems(1).Text & "】" & curItem.SubItems(3).Text
                            lvtwobz = True
                            settime = 0
                            l1bh = curItem.Items.Count - 1
                        Case 4
                            If lvtwobz Then
                                startRow = rowIdx
                                lvtwobz = False
                            End If

                            ExpFbFxMxLevel4(row)
                            row.HeightInPoints = maxh
                            maxh = 0
                            ' Worked case: a group with 4 children starting at row 20 has l1bh =
                            ' 3. At the fourth child settime is 3, so rows 20 to 23 of column 1
                            ' are merged and row 20 receives the label. This export sets only the
                            ' value of that cell and leaves its style as the child writer set it.
                            If settime >= l1bh Then
                                FileHeight = New CellRangeAddress(startRow, startRow + l1bh, 1, 1)

                                Dim cell As NPOI.SS.UserModel.ICell = sheet.GetRow(startRow).GetCell(1)
                                cell.SetCellValue(levetwostr)
                                If l1bh = 0 Then
                                Else
                                    sheet.AddMergedRegion(FileHeight)
                                End If

                            End If
                            settime += 1
                        Case Else
                            ExpFbFxMxLevel0(row)


                    End Select
                    If Not curItem.Level = 3 Then
                        rowIdx += 1
                    End If

                End If

                If curItem.HasChildren Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    Dim parent As TreeListNode = curItem.ParentNode
                    Do While True
                        If curItem.Level = 0 Then
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                rowIsEnd = True
                                Exit Do
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                            End If
                            Exit Do
                        End If

                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit Do
                        End If
                    Loop
                End If
                If rowIsEnd Then Exit Do
                If rowIdx > 65535 Then
                    ' A group split by the sheet change is closed on the old sheet, and its count
                    ' is carried over. Worked case: 5 children (l1bh = 4) with 3 written gives
                    ' settime 3. Rows startRow to rowIdx - 1 are merged, l1bh becomes 1 and
                    ' settime becomes 0. On the new sheet, the second remaining child sees 1 >= 1
                    ' and merges rows 3 and 4.
                    If settime > 0 AndAlso settime <= l1bh Then
                        sheet.GetRow(startRow).GetCell(1).SetCellValue(levetwostr)
                        ' A single written row needs the label but no merged range.
                        If settime > 1 Then
                            sheet.AddMergedRegion(New CellRangeAddress(startRow, rowIdx - 1, 1, 1))
                        End If
                        l1bh -= settime
                        settime = 0
                    End If
                    sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                    SetDetailExcelHead(workbook, sheet, tableName)
                    sheetnum += 1
                    rowIdx = 3
                    startRow = 3
                End If
            Loop
        End If


    End Sub

    ''' <summary>
    ''' Level-0 row with the same shift as the detail export, where SubItems(1) fills columns 1 and
    ''' 2. It uses this export's own column styling, and blank cells fill columns after the last
    ''' shifted cell up to 5.
    ''' </summary>
    Private Sub ExpFbFxMxLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count
            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i).Text)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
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

        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count + 1
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Shifted level-1 row that also feeds maxrow with each non-empty text. The caller copies the
    ''' resulting maxrownum into the row height.
    ''' </summary>
    Private Sub ExpFbFxMxLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        Dim cellrow As Integer
        For i As Integer = 0 To curItem.SubItems.Count
            If i < 6 Then
                If i = 1 Or i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i).Text)
                    If Not curItem.SubItems(i).Text = "" Then
                        cellrow = curItem.SubItems(i).Text.Split(vbCrLf).Length
                        maxrow(cellrow, row)
                    End If
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
                    If Not curItem.SubItems(i - 1).Text = "" Then
                        cellrow = curItem.SubItems(i - 1).Text.Split(vbCrLf).Length
                        maxrow(cellrow, row)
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

        ' Padding uses style1 even though this row's data cells use the style4 to style6 set.
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count + 1
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub
    ''' <summary>
    ''' Only columns 0 to 4 are written in the loop, and column 5 comes from the padding below. For
    ''' example, with 5 sub-items, columns 0 to 4 hold a, b, b, c, d and column 5 is blank.
    ''' </summary>
    Private Sub ExpFbFxMxLevel2(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count
            If i < 5 Then
                cell = row.CreateCell(i)
                If i = 1 Or i = 0 Then
                    cell.SetCellValue(curItem.SubItems(i).Text)
                Else
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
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

        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count + 1
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub
    ''' <summary>
    ''' Unshifted row used only in the four-level branch, where level-3 nodes get their own rows. It
    ''' writes columns 0 to 5 and pads up to column 4.
    ''' </summary>
    Private Sub ExpFbFxMxLevel3(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Select Case i
                    Case 4
                        cell.CellStyle = style2
                    Case 0, 1, 2
                        cell.CellStyle = style1

                    Case 3
                        cell.CellStyle = style3
                End Select
            End If
        Next
        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Group child row for this export. Column 0 holds the item's text, column 1 is blank for the
    ''' merged label, and columns 2 to 5 take SubItems(1) to SubItems(4). Every text, and the label
    ''' for column 1, is measured so the caller can set HeightInPoints from maxh.
    ''' </summary>
    Private Sub ExpFbFxMxLevel4(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        grd = Graphics.FromImage(b)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then   '只有6列数据
                If i = 0 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i).Text)
                    CalcHeight(grd, i, curItem.SubItems(i).Text, 0)
                ElseIf i = 1 Then
                    cell = row.CreateCell(i)
                    cell.SetCellValue("")
                    CalcHeight(grd, i, levetwostr, 0)
                Else
                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i - 1).Text)
                    CalcHeight(grd, i - 1, curItem.SubItems(i - 1).Text, 0)
                End If
                Select Case i
                    Case 5
                        cell.CellStyle = style2
                    Case 0, 1, 3

                        cell.CellStyle = style1

                    Case 2, 4
                        cell.CellStyle = style3
                End Select
            End If
        Next
        ' Padding starts at the sub-item count, which can rewrite a column that the shifted loop
        ' already filled. The final cell is the blank style1 one.
        If curItem.SubItems.Count < 6 Then

            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
        grd.Dispose()
    End Sub

    ''' <summary>
    ''' Summary export that writes one row per node at levels 0 and 1, with deeper nodes written
    ''' like level 0. It uses the same depth-first walk and 65535-row sheet overflow as the other
    ''' summary exports.
    ''' </summary>
    Public Sub ExpFbfxqdOrCSqdHzbExcel(data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        Dim sheetnum As Integer = 2

        SetHzExcelHead(workbook, sheet, tableName, "")
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim rowIdx As Integer = 3  ' 起始行的序号

        Dim isEnd As Boolean = False
        Do
            If curItem.Level <= level Then
                Dim row As NPOI.XSSF.UserModel.XSSFRow = sheet.CreateRow(rowIdx)
                Select Case curItem.Level
                    Case 0
                        ExpFbfxqdOrCSqdHzbLevel0(row)
                    Case 1
                        ExpFbfxqdOrCSqdHzbLevel1(row)
                    Case Else
                        ExpFbfxqdOrCSqdHzbLevel0(row)
                End Select

                rowIdx += 1

            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        End If
                        Exit Do
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If isEnd Then Return
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                SetHzExcelHead(workbook, sheet, tableName, "")
                sheetnum += 1
                rowIdx = 3
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Copies up to six sub-items into columns 0 to 5 without a shift. It styles columns 1 to 3 as
    ''' style2, columns 0 and 4 as style1 and column 5 as style3, and pads with blank cells up to
    ''' column 5.
    ''' </summary>
    Private Sub ExpFbfxqdOrCSqdHzbLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Select Case i
                    Case 1, 2, 3
                        cell.CellStyle = style2
                    Case 0, 4
                        cell.CellStyle = style1
                    Case 5

                        cell.CellStyle = style3
                End Select
            End If
        Next
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' The same column mapping and styles as the level-0 writer. Its i &lt;= 5 test is the same cap
    ''' as i &lt; 6.
    ''' </summary>
    Private Sub ExpFbfxqdOrCSqdHzbLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i <= 5 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Select Case i
                    Case 1, 2, 3
                        cell.CellStyle = style2
                    Case 0, 4
                        cell.CellStyle = style1
                    Case 5
                        cell.CellStyle = style3
                End Select
            End If
        Next
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Summary export for the layout that carries extra value columns. It uses the same walk and
    ''' overflow as the other summary exports, with levels 0 and 1 routed to the writers below.
    ''' </summary>
    Public Sub ExpFbfxqddeOrCSqddeHzbExcel(data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        Dim sheetnum As Integer = 2

        SetHzExcelHead(workbook, sheet, tableName, "")
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim rowIdx As Integer = 3  ' 起始行的序号

        Dim isEnd As Boolean = False
        Do
            If curItem.Level <= level Then
                Dim row As NPOI.XSSF.UserModel.XSSFRow = sheet.CreateRow(rowIdx)
                Select Case curItem.Level
                    Case 0
                        ExpFbfxqddeOrCSqddeHzbLevel0(row)
                    Case 1
                        ExpFbfxqddeOrCSqddeHzbLevel1(row)
                    Case Else
                        ExpFbfxqddeOrCSqddeHzbLevel0(row)
                End Select

                rowIdx += 1

            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        End If
                        Exit Do
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If isEnd Then Return
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                SetHzExcelHead(workbook, sheet, tableName, "")
                sheetnum += 1
                rowIdx = 3
            End If
        Loop

    End Sub
    ''' <summary>
    ''' Sub-items 0 to 5 go to the same columns. Sub-items 6 and 7 are dropped, and from sub-item 8
    ''' on each value moves two columns left. For example, with 11 sub-items, sub-items 8, 9 and 10
    ''' land in columns 6, 7 and 8.
    ''' </summary>
    Private Sub ExpFbfxqddeOrCSqddeHzbLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
            Else
                If i > 7 Then
                    cell = row.CreateCell(i - 2)
                    cell.SetCellValue(curItem.SubItems(i).Text)
                End If
            End If
            ' For i = 6 and 7 no new cell is created, so the style step acts on the cell variable
            ' still holding column 5.
            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5, 6, 7, 8, 9, 10
                    cell.CellStyle = style3
            End Select

        Next

        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' The same column mapping as the level-0 writer: sub-items 6 and 7 are skipped and later ones
    ''' shift two columns left.
    ''' </summary>
    Private Sub ExpFbfxqddeOrCSqddeHzbLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
            Else
                If i > 7 Then
                    cell = row.CreateCell(i - 2)
                    cell.SetCellValue(curItem.SubItems(i).Text)
                End If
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
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Decoration summary export with a portrait first sheet, using the shared walk with writers
    ''' for levels 0 to 2 and level 0 reused for deeper nodes. Overflow sheets get the header again
    ''' but not the print settings.
    ''' </summary>
    Public Sub ExpZshzExcel(data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        sheet.PrintSetup.Landscape = False
        sheet.PrintSetup.PaperSize = 9
        Dim sheetnum As Integer = 2
        SetFjZsExcelHead(workbook, sheet, tableName, False)
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim rowIdx As Integer = 3  ' 起始行的序号

        Dim isEnd As Boolean = False
        Do
            If curItem.Level <= level Then
                Dim row As NPOI.XSSF.UserModel.XSSFRow = sheet.CreateRow(rowIdx)
                Select Case curItem.Level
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

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        End If
                        Exit Do
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If isEnd Then Return
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                SetFjZsExcelHead(workbook, sheet, tableName, False)
                sheetnum += 1
                rowIdx = 3
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Writes every sub-item into the column of the same index, with no cap. It pads blank cells up
    ''' to column 4 when there are fewer than five sub-items.
    ''' </summary>
    Private Sub ExpZshzLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1

            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 0, 3
                    cell.CellStyle = style1
                Case 1, 2
                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select

        Next
        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If


    End Sub

    ''' <summary>
    ''' The same mapping as level 0, with a different style per column: columns 0, 1 and 3 take
    ''' style1, column 2 takes style2 and column 4 takes style3.
    ''' </summary>
    Private Sub ExpZshzLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1

            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)

            Select Case i
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2

                    cell.CellStyle = style2
                Case 4
                    cell.CellStyle = style3
            End Select

        Next

        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If


    End Sub

    ''' <summary>
    ''' Writes only columns 0 to 4 from the loop. Padding then starts at the count plus one and runs
    ''' to column 5, so with 5 sub-items column 5 is the only padded cell.
    ''' </summary>
    Private Sub ExpZshzLevel2(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count
            If i < 5 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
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
        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count + 1
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Summary export in which level-0 and level-1 nodes share one writer and level-2 nodes use the
    ''' second writer. Nodes deeper than 2, up to the level limit, fall back to the first writer.
    ''' </summary>
    Public Sub ExpMcdhzExcel(data As TreeList, tableName As String)
        If data.Nodes.Count = 0 Then Return
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        Dim sheetnum As Integer = 2

        SetMCDExcelHead(workbook, sheet, tableName)
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim rowIdx As Integer = 3  ' 起始行的序号

        Dim isEnd As Boolean = False
        Do
            If curItem.Level <= level Then
                Dim row As NPOI.XSSF.UserModel.XSSFRow = sheet.CreateRow(rowIdx)
                Select Case curItem.Level
                    Case 0, 1
                        ExpMcdhzLevel0(row)
                    Case 2
                        ExpMcdhzLevel1(row)
                    Case Else
                        ExpMcdhzLevel0(row)
                End Select

                rowIdx += 1

            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        End If
                        Exit Do
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If isEnd Then Return
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                SetMCDExcelHead(workbook, sheet, tableName)
                sheetnum += 1
                rowIdx = 3
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Writes every sub-item into the column of the same index and pads blank cells up to column 4.
    ''' </summary>
    Private Sub ExpMcdhzLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1

            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2
                    cell.CellStyle = style2
                Case 0, 3
                    cell.CellStyle = style1

                Case 4
                    cell.CellStyle = style3
            End Select

        Next
        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If


    End Sub

    ''' <summary>
    ''' The same mapping as above, with column 2 in style2 and columns 1 and 4 in style3.
    ''' </summary>
    Private Sub ExpMcdhzLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1

            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)

            Select Case i
                Case 2
                    cell.CellStyle = style2
                Case 0, 3
                    cell.CellStyle = style1
                Case 1, 4
                    cell.CellStyle = style3
            End Select

        Next

        If curItem.SubItems.Count < 5 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 4
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If


    End Sub

    ''' <summary>
    ''' Custom summary export whose header comes from the tree list columns and the column settings.
    ''' The first sheet uses the caller's adaptiveColumnPosition flag, and overflow sheets pass
    ''' False for it.
    ''' </summary>
    Public Sub ExpZdyhzbExcel(data As TreeList, tableName As String, tlCol As TreeListColumnCollection, adaptiveColumnPosition As Boolean, dicColumnData As Dictionary(Of String, ReportColumnSettingData))

        If data.Nodes.Count = 0 Then Return
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        Dim sheetnum As Integer = 2
        SetAdaptiveExcelHead(workbook, sheet, tableName, tlCol, adaptiveColumnPosition, False, dicColumnData)
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim rowIdx As Integer = 3  ' 起始行的序号

        Dim isEnd As Boolean = False
        Do
            If curItem.Level <= level Then
                Dim row As NPOI.XSSF.UserModel.XSSFRow = sheet.CreateRow(rowIdx)
                Select Case curItem.Level
                    Case 0
                        ExpZdyhzbLevel0(row)
                    Case 1
                        ExpZdyhzbLevel1(row)
                    Case Else
                        ExpZdyhzbLevel0(row)
                End Select

                rowIdx += 1

            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        End If
                        Exit Do
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If isEnd Then Return
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                ' Overflow sheets are laid out with adaptiveColumnPosition False, whatever value
                ' the first sheet used.
                SetAdaptiveExcelHead(workbook, sheet, tableName, tlCol, False, False, dicColumnData)

                sheetnum += 1
                rowIdx = 3
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Marks a row as a total row when its first sub-item contains either of the two total markers.
    ''' The final style of each cell comes from that flag: style5 for total rows and style1
    ''' otherwise. Unlike the other writers, this one adds no padding cells.
    ''' </summary>
    Private Sub ExpZdyhzbLevel0(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim isTotalRow As Boolean = False
        ' The Nothing check lets rows with no text in column 0 fall through as ordinary rows
        ' instead of failing on Contains.
        If curItem.SubItems(0).Text IsNot Nothing AndAlso (curItem.SubItems(0).Text.Contains("小计") OrElse curItem.SubItems(0).Text.Contains("总计")) Then
            isTotalRow = True
        End If

        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1

            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5
                    cell.CellStyle = style3
            End Select

            ' This assignment runs after the Select, so it decides the style that every cell in
            ' the row keeps.
            If isTotalRow Then
                cell.CellStyle = style5
            Else
                cell.CellStyle = style1

            End If
        Next

    End Sub

    ''' <summary>
    ''' Columns past 5 reach the Case Else and get style1. Columns up to 5 are padded with blanks
    ''' when there are fewer than six sub-items.
    ''' </summary>
    Private Sub ExpZdyhzbLevel1(ByRef row As NPOI.XSSF.UserModel.XSSFRow)
        Dim cell As NPOI.XSSF.UserModel.XSSFCell
        For i As Integer = 0 To curItem.SubItems.Count - 1

            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select

        Next


        If curItem.SubItems.Count < 6 Then
            Dim sbCount = curItem.SubItems.Count
            For j = sbCount To 5
                cell = row.CreateCell(j)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Generic export for any column layout. Each visible node's sub-items are written in order
    ''' into the row's columns, all in style1, with no per-level writer and no padding.
    ''' </summary>
    Public Sub ExpAutoColumnReportExcel(data As TreeList, tableName As String, tlCol As TreeListColumnCollection, adaptiveColumnPosition As Boolean, dicColumnData As Dictionary(Of String, ReportColumnSettingData))

        If data.Nodes.Count = 0 Then Return
        Dim sheet As NPOI.XSSF.UserModel.XSSFSheet = workbook.CreateSheet(tableName & "-1")
        Dim sheetnum As Integer = 2
        SetAdaptiveExcelHead(workbook, sheet, tableName, tlCol, adaptiveColumnPosition, False, dicColumnData)
        If Not SetStyle(workbook) Then Return
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        Dim rowIdx As Integer = 3  ' 起始行的序号

        Dim isEnd As Boolean = False
        Do
            If curItem.Level <= level Then
                Dim row As NPOI.XSSF.UserModel.XSSFRow = sheet.CreateRow(rowIdx)
                Dim cell As NPOI.XSSF.UserModel.XSSFCell
                ' The number of cells equals the node's sub-item count, so rows from different
                ' levels can have different widths.
                For i As Integer = 0 To curItem.SubItems.Count - 1

                    cell = row.CreateCell(i)
                    cell.SetCellValue(curItem.SubItems(i).Text)

                    cell.CellStyle = style1
                Next

                rowIdx += 1

            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                Dim parent As TreeListNode = curItem.ParentNode
                Do While True
                    If curItem.Level = 0 Then
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            isEnd = True
                            Exit Do
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                        End If
                        Exit Do
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit Do
                    End If
                Loop
            End If
            If isEnd Then Return
            If rowIdx > 65535 Then
                sheet = workbook.CreateSheet(tableName & "-" & sheetnum)
                ' As in the custom summary export, overflow sheets rebuild the header with
                ' adaptiveColumnPosition False.
                SetAdaptiveExcelHead(workbook, sheet, tableName, tlCol, False, False, dicColumnData)

                sheetnum += 1
                rowIdx = 3
            End If
        Loop
    End Sub

End Class
