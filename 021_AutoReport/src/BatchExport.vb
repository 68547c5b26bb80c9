' Builds an .xlsx workbook from tree data and writes it to a path the user picks. Init asks for
' the path and starts an empty XSSFWorkbook, each public Exp…Excel method appends sheets for one
' tree, and Save writes the workbook to disk and drops it, so calls must run in that order. Every
' exporter walks its tree depth-first without recursion: the current node is kept in the shared
' curItem and each depth's sibling index in itemIdx. It writes rows for nodes whose Level is at
' most level, and a per-level writer turns curItem's SubItems into styled cells. When a sheet
' passes row index 65535, the walk goes on in a new sheet whose name carries a counter suffix 2, 3
' and so on. Because curItem, maxrownum, maxh and levetwostr are shared fields, exports on one
' instance must not overlap.
Imports System.IO
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraTreeList.Nodes
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel
Imports ReportCommonLib

''' <summary>
''' Keeps the workbook and target path between Init, the exporters and Save. level, fields, curItem,
''' itemIdx, style1 to style6, maxh, CalcHeight and the Set…Head helpers are used here but are not
''' declared in this class.
''' </summary>
Public Class BatchExport
    Inherits ReportBaseClass

#Region "Batch Export hz"

    ''' <summary>
    ''' Target path from Init's save dialog. Save opens it with FileMode.Create, so an existing file
    ''' of that name is overwritten.
    ''' </summary>
    Private fileName As String
    ''' <summary>
    ''' Workbook that every exporter adds sheets to. Init creates it, and a successful Save sets it
    ''' back to Nothing, so exporting again needs a new Init.
    ''' </summary>
    Private workbook As XSSFWorkbook
    ''' <summary>
    ''' Graphics made over bitmap b at the start of each leaf-row writer and disposed in the same
    ''' call. It is handed to CalcHeight for every written cell of that row.
    ''' </summary>
    Private grd As Graphics
    ''' <summary>
    ''' Fixed 200 by 300 bitmap that gives Graphics.FromImage a surface. It lives as long as the
    ''' instance, while each Graphics made from it is short-lived.
    ''' </summary>
    Private b As New Bitmap(200, 300)

    ''' <summary>
    ''' Shows a save dialog for an .xlsx path. On any result other than Cancel it stores the path,
    ''' replaces workbook with a new empty one, sets level to 5 so depths 0 through 5 are written,
    ''' and returns True. On Cancel it returns False and leaves fileName, workbook and level as they
    ''' were. A second confirmed Init discards every sheet added since the first one.
    ''' </summary>
    Public Function Init() As Boolean
        Dim dlg As New SaveFileDialog
        dlg.Filter = "Excel Files|*.xlsx"
        dlg.DefaultExt = "xlsx"
        dlg.Title = "批量导出工程量"
        dlg.FileName = "批量导出工程量.xlsx"
        ' The dialog result is compared with the VB constant vbCancel, so OK or any other
        ' non-cancel result goes on to set up the export.
        If Not dlg.ShowDialog() = vbCancel Then
            fileName = dlg.FileName

            workbook = New XSSFWorkbook()
            ' level is the deepest node Level that gets a row. ExpQDDEOrSWLExcel and
            ' ExpFbFxMxExcel take their alternate branch only when level equals 2 or 3, so that
            ' branch needs level to be changed after this assignment.
            level = 5
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Fills the fields array with five column entries; ReDim fields(4) gives indices 0 to 4. The
    ''' titles read serial number, bill item name, unit, quantity and remark, and all five columns
    ''' wrap. Only the two exporters that call SetDetailExcelHead call this, and each calls it
    ''' before building the header.
    ''' </summary>
    Private Sub SetFields()
        ReDim fields(4)

        fields(0) = New PrintField
        fields(0).title = "序号"
        fields(0).width = 40
        fields(0).AutoWrap = True
        fields(1) = New PrintField
        fields(1).title = "清单名称"
        fields(1).width = 230
        fields(1).AutoWrap = True
        fields(2) = New PrintField
        fields(2).title = "单位"
        fields(2).width = 40
        fields(2).AutoWrap = True
        fields(3) = New PrintField
        fields(3).title = "工程量"
        fields(3).width = 60
        fields(3).AutoWrap = True
        fields(4) = New PrintField
        fields(4).title = "备注"
        ' With 357 here the five widths add up to 727: 40 + 230 + 40 + 60 for the first four
        ' columns is 370, so the remark column takes almost half.
        fields(4).width = 357
        fields(4).AutoWrap = True
    End Sub

    ''' <summary>
    ''' Writes the whole workbook to fileName, so it must follow Init and the exporters. On success
    ''' it closes the stream, sets workbook to Nothing and shows a done box. On IOException it
    ''' disposes the stream, shows a failure box and keeps workbook, so Save can be tried again once
    ''' the file or folder problem is resolved. Exceptions of other types are not caught here.
    ''' </summary>
    Public Sub Save()
        Dim stream As FileStream = Nothing
        Try
            ' A missing folder raises DirectoryNotFoundException and a file locked by another
            ' program raises IOException. Both derive from IOException and are handled by the
            ' Catch below.
            stream = New FileStream(fileName, FileMode.Create)
            workbook.Write(stream)
            stream.Close()
            stream.Dispose()
            stream = Nothing
        Catch ex As IOException
            ' stream is still Nothing when the FileStream constructor itself threw, which is why
            ' it is checked before Dispose.
            If stream IsNot Nothing Then stream.Dispose()
            MsgBox("数据已经保存至同名输出文件" & vbCrLf & "代码保存失败,可能文件已存在或保存目录不存在", vbOKOnly + vbInformation, "导出数据错误")
            Exit Sub
        End Try
        ' Released only after a good write. The failure path exits above and keeps the workbook
        ' for another attempt.
        workbook = Nothing
        MsgBox("数据已经保存至同名输出文件" & vbCrLf & "代码已经保存完毕", vbOKOnly, "代码下载成功")
    End Sub

    ''' <summary>
    ''' Exports one tree to a new sheet named tableName plus the quantity-summary suffix. The sheet
    ''' is set to portrait, with gridlines shown on screen but not printed, and data rows start at
    ''' index 3. Levels 0 to 3 each have a writer, and deeper levels use the level-0 writer. It
    ''' returns at once on an empty tree. CreateSheet throws if the workbook already has a sheet of
    ''' that name, for example when the same tableName is exported twice before Save.
    ''' </summary>
    Public Sub ExpRoomExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        ' The overflow sheets below reuse this same name with a counter added, so tableName
        ' decides every sheet name this call creates.
        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        sheet.IsPrintGridlines = False '关闭打印网格线
        sheet.DisplayGridlines = True '打开查看网格
        sheet.PrintSetup.Landscape = False
        sheet.PrintSetup.PaperSize = 9  'A4纸
        ' count is the suffix of the next overflow sheet: the first overflow sheet gets 2, the
        ' next 3.
        count = 2

        ' The header goes onto the sheet before SetStyle runs. If SetStyle then returns False, the
        ' method exits and leaves a sheet that has a header but no data rows.
        SetFjZsExcelHead(workbook, sheet, "工程量汇总表", False)

        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        ' The walk starts at the first top-level item, with itemIdx(0) = 0 recording its position.
        ' From here on, itemIdx(d) holds the index, among its siblings, of the node or ancestor at
        ' depth d on the current path.
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        ' Row indices 0 to 2 are left to the header, so the first data row is index 3.
        rowCursor = 3
        finished = False
        ' Each pass writes at most one row and then moves curItem to the next node in pre-order:
        ' its first child, else its next sibling, else the next sibling of the nearest ancestor
        ' that has one. For a tree A(a1, a2), B the order is A, a1, a2, B. From a2, itemIdx(1) = 1
        ' equals A.Items.Count - 1, so the walk climbs to A. A is top level, so itemIdx(0) goes
        ' from 0 to 1 and reaches B. At B, itemIdx(0) = 1 equals data.Nodes.Count - 1, so finished
        ' is set.
        While True
            ' Nodes deeper than level are still visited on the way through the tree, but they get
            ' no row and do not move rowCursor.
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)

                ' Levels above 3 reach Case Else and are written with the level-0 layout.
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
                rowCursor += 1
            End If

            ' Descending resets the child's itemIdx slot to 0. A slot is only read after such a
            ' reset on the current path, so a value left behind by an earlier branch is never
            ' used.
            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                ' For a top-level leaf, parent is not dereferenced: the Level = 0 branch below
                ' leaves the loop before parent.Items is read.
                parent = curItem.ParentNode
                While True
                    ' Reaching depth 0 means every deeper sibling list is used up. The next node
                    ' is the following top-level item, or there is none when itemIdx(0) is the
                    ' last index by data.Nodes.Count.
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    ' Last child of parent: move up one level, and the next pass of this loop
                    ' tests the parent's own position among its siblings.
                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        ' Otherwise step to the next sibling. It becomes the next node visited,
                        ' whether or not it has children.
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            ' This is checked before the row limit, so a last row written at index 65535 does not
            ' open an empty overflow sheet.
            If finished Then Exit While

            ' A sheet holds data rows 3 through 65535, which is 65533 rows. After row 65535 is
            ' written, rowCursor is 65536 and the next row goes to index 3 of a new sheet. Only
            ' the header is rebuilt there; the gridline and paper settings made above are not
            ' repeated.
            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetFjZsExcelHead(workbook, sheet, "工程量汇总表", False)
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub

    ''' <summary>
    ''' Copies up to six sub-items of curItem into cells 0 to 5 in order; sub-items from index 6 on
    ''' are dropped. Columns 0 and 3 get style1, columns 1, 2 and 5 get style2, and column 4 gets
    ''' style3. With fewer than five sub-items, blank style1 cells fill the gap up to column 4. For
    ''' example, three sub-items give text in cells 0 to 2 and blanks in 3 and 4; column 5 is never
    ''' padded.
    ''' </summary>
    Private Sub ExpRoomLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            ' Continue For only skips the rest of this pass, so the result is the same as stopping
            ' the loop at index 5.
            If i >= 6 Then
                Continue For
            End If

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
        Next

        ' Padding starts at the first column the loop did not write, so no cell is created twice.
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same copy as the level-0 writer but without the six-column cap. Every sub-item becomes a
    ''' cell, and cells at index 6 and above match no Case, so they keep the default style. Columns
    ''' 0, 1 and 3 get style1, columns 2 and 5 get style2, and column 4 gets style3. Blank padding
    ''' up to column 4 works as in ExpRoomLevel0.
    ''' </summary>
    Private Sub ExpRoomLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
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
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' The loop runs to SubItems.Count inclusive with the cap at 6, so with six or more sub-items
    ''' exactly columns 0 to 5 are written. Styles match ExpRoomLevel0. Padding starts at Count + 1
    ''' and runs through column 5.
    ''' </summary>
    Private Sub ExpRoomLevel2(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count
            If i >= 6 Then
                Continue For
            End If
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
        Next

        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies up to six sub-items like ExpRoomLevel0 but styles them differently. Column 4 gets
    ''' style2, columns 0, 1, 2 and 5 get style1, and column 3 gets style3. Fewer than five
    ''' sub-items are padded with blank style1 cells through column 4.
    ''' </summary>
    Private Sub ExpRoomLevel3(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If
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
        Next

        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Exports one tree in one of two layouts chosen by level. When level is 2, each node at depth
    ''' 0 to 2 gets its own row from the per-level writers. Otherwise depth-0 and depth-1 rows merge
    ''' columns 1 and 2, and a depth-2 node writes no row but sets a label. Its depth-3 children
    ''' become numbered leaf rows, and their column 1 is merged down the group and filled with that
    ''' label. Both layouts start writing at row index 3.
    ''' </summary>
    Public Sub ExpQDDEOrSWLExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub
        ' fields is filled here, before SetDetailExcelHead builds the header.
        SetFields()

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetDetailExcelHead(workbook, sheet, tableName)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        ' In this method rowCursor is not the write position. It records the first row of the
        ' current depth-2 group, which becomes the top of the vertical merge.
        rowCursor = 0
        finished = False
        ' locrowCursor counts the leaves already written in the current group, and ysrowCursor is
        ' the index of the next row to write.
        Dim locrowCursor As Integer = 0
        Dim ysrowCursor As Integer = 3
        ' islevel2Merged is set by a depth-2 node and cleared by its first leaf, which is how that
        ' leaf knows it must record the group's first row.
        Dim islevel2Merged As Boolean = False
        ' ysrowCursor2 is the group's child count minus one: the index of its last leaf, and also
        ' the number of rows the merge extends below the first one.
        Dim ysrowCursor2 As Integer = 0

        '在这里是重点，在原来的基础上，
        Dim mergedCD As CellRangeAddress
        Dim i As Integer
        ' Init sets level to 5, so this branch runs only when level was set to 2 afterwards. It
        ' then writes depths 0 to 2 only.
        If level = 2 Then
            ' Same pre-order walk as in ExpRoomExcel, with ysrowCursor as the write position.
            While True
                If curItem.Level <= level Then
                    row = sheet.CreateRow(ysrowCursor)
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
                    ysrowCursor += 1
                End If

                If curItem.HasChildren Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    '向下获取节点
                    Dim parent As TreeListNode
                    parent = curItem.ParentNode
                    While True
                        If curItem.Level = 0 Then
                            '一级节点，且没有下一个时，任务完成
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                finished = True
                                Exit While
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                                Exit While
                            End If
                        End If

                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit While
                        End If
                    End While
                End If
                If finished Then Exit While

                ' In this branch the overflow sheet restarts at row index 4, one lower than the
                ' first sheet's start at 3.
                If ysrowCursor > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                    SetDetailExcelHead(workbook, sheet, tableName)
                    count += 1
                    ysrowCursor = 4
                    rowCursor = 4

                End If
            End While
        Else
            ' rowcur0 receives the serial number read from column 0 of a depth-0 node, and row0
            ' the running leaf number under it. Both are passed ByRef to the writers and together
            ' form labels such as 2.1 and 2.2.
            Dim rowcur0 As Integer = 0
            Dim row0 As Integer = 0
            While True
                If curItem.Level <= level Then
                    ' Depth-2 nodes create no row. row still points at the previous row, which
                    ' Case 2 does not touch.
                    If curItem.Level <> 2 Then
                        row = sheet.CreateRow(ysrowCursor)
                    End If

                    Select Case curItem.Level
                        Case 0
                            Dim wz As Integer = sheet.GetColumnWidth(0)
                            ' Columns 1 and 2 of a depth-0 row are merged. The writer puts
                            ' sub-item 1 into both of these cells and shifts the later sub-items
                            ' one column right.
                            sheet.AddMergedRegion(New CellRangeAddress(ysrowCursor, ysrowCursor, 1, 2))

                            ' This overload also reads the node's serial number into rowcur0 and
                            ' resets row0 to 0, so leaf numbering restarts under each depth-0
                            ' node.
                            ExpQDDEOrSWLLevel0(row, rowcur0, row0) '十级数值xh，一级数值xh1

                            ' The writer leaves the largest line count times row height in
                            ' maxrownum. It is applied here and then cleared for the next depth-0
                            ' row. If every cell text is empty, maxrownum is still 0 and 0 is what
                            ' gets assigned.
                            row.HeightInPoints = maxrownum
                            maxrownum = 0

                        Case 1

                            sheet.AddMergedRegion(New CellRangeAddress(ysrowCursor, ysrowCursor, 1, 2))
                            ExpQDDEOrSWLLevel1(row)
                        Case 2
                            ' Label for the merged column-1 cell of this group, built from
                            ' sub-items 1 and 3 with fixed captions. It stays in levetwostr until
                            ' the next depth-2 node replaces it.
                            levetwostr = "单    体：" & curItem.SubItems(1).Text & "        专    业：" & curItem.SubItems(3).Text
                            islevel2Merged = True
                            locrowCursor = 0 '合并单元格的点
                            ' Three children give ysrowCursor2 = 2, so the merge covers the first
                            ' leaf's row and the two rows below it. A childless depth-2 node gives
                            ' -1, and since no leaf follows it, no merge happens.
                            ysrowCursor2 = curItem.Items.Count - 1
                        Case 3
                            ' Only the group's first leaf enters this branch, so rowCursor ends up
                            ' holding that leaf's row index.
                            If islevel2Merged = True Then
                                rowCursor = ysrowCursor
                                islevel2Merged = False
                            End If
                            ExpQDDEOrSWLLevel3(row, rowcur0, row0)
                            ' maxh is read once this leaf's CalcHeight calls are done, then
                            ' cleared for the next leaf.
                            row.HeightInPoints = maxh
                            maxh = 0

                            ' True on the group's last leaf: with three leaves, locrowCursor is 0,
                            ' 1 and 2, and the test passes at 2. The label then goes into column 1
                            ' of the group's first row with style2, and column 1 from rowCursor to
                            ' rowCursor + ysrowCursor2 is merged.
                            If locrowCursor >= ysrowCursor2 Then
                                mergedCD = New CellRangeAddress(rowCursor, rowCursor + ysrowCursor2, 1, 1)
                                Dim mergeC1 = sheet.GetRow(rowCursor).GetCell(1)
                                mergeC1.CellStyle = style2
                                mergeC1.SetCellValue(levetwostr)
                                ' A single-leaf group (ysrowCursor2 = 0) gets the label but no
                                ' merge, because the range would be one cell.
                                If ysrowCursor2 <> 0 Then
                                    sheet.AddMergedRegion(mergedCD)
                                End If
                            End If
                            locrowCursor += 1

                        ' Depths 4 and 5 use the plain level-0 writer, with no merge and no
                        ' row-height step.
                        Case Else
                            ExpQDDEOrSWLLevel0(row)

                    End Select
                    ' Only rows that were actually created move the cursor, so a group's leaves
                    ' directly follow the row written before its depth-2 node.
                    If curItem.Level <> 2 Then
                        ysrowCursor += 1
                    End If

                End If

                ' Moves to the next node in pre-order, exactly as in ExpRoomExcel.
                If curItem.HasChildren Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    '向下获取节点
                    Dim parent As TreeListNode
                    parent = curItem.ParentNode
                    While True
                        If curItem.Level = 0 Then
                            '一级节点，且没有下一个时，任务完成
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                finished = True
                                Exit While
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                                Exit While
                            End If
                        End If

                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit While
                        End If
                    End While
                End If
                If finished Then Exit While

                ' On overflow both cursors are reset together, so the write position and the
                ' group-start marker both point at row index 3 of the new sheet.
                If ysrowCursor > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                    SetDetailExcelHead(workbook, sheet, tableName)
                    count += 1
                    ysrowCursor = 3
                    rowCursor = 3
                End If
            End While
        End If

    End Sub
    ''' <summary>
    ''' Largest row height in points that maxrow has seen since the last reset. It is an Integer, so
    ''' the Single products passed in are rounded when stored.
    ''' </summary>
    Dim maxrownum As Integer = 0
    ''' <summary>
    ''' Multiplies the row's current height by one cell's line count and keeps the largest result in
    ''' maxrownum. For example, a row at 15 points and a text with two CR characters, which is three
    ''' lines, give 45. Callers set row.HeightInPoints only after every cell is measured, so each
    ''' product uses the height the row had before this pass.
    ''' </summary>
    Sub maxrow(ByRef cellrow As Integer, ByVal row As XSSFRow)
        Dim rowHeight As Single = row.HeightInPoints * cellrow
        If maxrownum < rowHeight Then
            maxrownum = rowHeight
        End If
    End Sub
    ''' <summary>
    ''' Writes a row with sub-item 1 shown twice: cells 0 and 1 take sub-items 0 and 1, and cells 2
    ''' to 5 take sub-items 1 to 4. With five sub-items s0 to s4, the cells read s0, s1, s1, s2, s3,
    ''' s4. Each non-empty text is split on CR and its line count passed to maxrow. Columns 1, 2 and
    ''' 5 get style4, columns 0 and 3 style5, and column 4 style6.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        Dim rownum As Integer
        ' The loop runs to Count inclusive because the one-column shift needs Count + 1 cells to
        ' show Count sub-items. Indices past 5 are skipped.
        For i = 0 To curItem.SubItems.Count
            If i >= 6 Then
                Continue For
            End If
            If i = 1 Or i = 0 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                If curItem.SubItems(i).Text <> "" Then
                    ' Split on vbCr counts lines by CR only: text with CRLF breaks is counted
                    ' correctly, but text broken by bare LF counts as one line.
                    rownum = CType(curItem.SubItems(i).Text, String).Split(vbCr).Length
                    maxrow(rownum, row)
                End If
            Else
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i - 1).Text)
                If curItem.SubItems(i - 1).Text <> "" Then
                    rownum = CType(curItem.SubItems(i - 1).Text, String).Split(vbCr).Length
                    maxrow(rownum, row)
                End If
            End If
            Select Case i
                Case 1, 2, 5
                    cell.CellStyle = style4
                Case 0, 3
                    cell.CellStyle = style5
                Case 4
                    cell.CellStyle = style6
                Case Else
            End Select

        Next

        ' Pads from Count + 1, the first column the shifted loop left empty, through column 5,
        ' using style4 to match the row. With four sub-items, the loop fills cells 0 to 4 and only
        ' cell 5 is padded.
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes the same row as the one-argument overload, plus the numbering state for the leaf
    ''' writer. xh1 is reset to 0, and xh receives column 0's text converted to Integer. That
    ''' conversion throws InvalidCastException when the text is not numeric, an empty string
    ''' included.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel0(ByRef row As XSSFRow, ByRef xh As Integer, ByRef xh1 As Integer)
        Dim i As Integer
        Dim cell As XSSFCell
        xh1 = 0
        Dim rownum As Integer
        For i = 0 To curItem.SubItems.Count
            If i >= 6 Then
                Continue For
            End If
            If i = 1 Or i = 0 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                If i = 0 Then
                    ' The conversion runs before the empty-text check just below, so an empty
                    ' column 0 fails here instead of being skipped.
                    xh = CType(curItem.SubItems(i).Text, Integer)
                End If
                If curItem.SubItems(i).Text <> "" Then
                    rownum = CType(curItem.SubItems(i).Text, String).Split(vbCr).Length
                    maxrow(rownum, row)
                End If
            Else
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i - 1).Text)
                If curItem.SubItems(i - 1).Text <> "" Then
                    rownum = CType(curItem.SubItems(i - 1).Text, String).Split(vbCr).Length
                    maxrow(rownum, row)
                End If
            End If
            Select Case i
                Case 1, 2, 5
                    cell.CellStyle = style4
                Case 0, 3
                    cell.CellStyle = style5
                Case 4
                    cell.CellStyle = style6
                Case Else
            End Select

        Next

        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style4
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same shifted layout as the level-0 writer, with sub-item 1 in cells 1 and 2, but without
    ''' line counting. Columns 0, 1 and 3 get style1, columns 2 and 5 style2, and column 4 style3.
    ''' Padding from Count + 1 through column 5 uses style1.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count
            If i >= 6 Then
                Continue For
            End If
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
        Next
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes the first Count columns, capped at 6, with the one-column shift for columns 2 to 4.
    ''' Column 5, when reached, is always blank with style1 rather than showing sub-item 4. Column 2
    ''' gets style2, columns 0 and 1 style1, and columns 3 and 4 style3. Padding runs from Count to
    ''' column 4, so three sub-items give filled cells 0 to 2 and blank cells 3 and 4.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel2(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i > 5 Then
                Continue For
            End If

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
                    Case 1, 0
                        cell.CellStyle = style1
                    Case 3, 4
                        cell.CellStyle = style3
                End Select
            End If

        Next
        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Label of the current group. The exporter sets it before the group's leaves are written, the
    ''' leaf writers pass it to CalcHeight for column 1, and the exporter writes it into the merged
    ''' cell.
    ''' </summary>
    Dim levetwostr As String = ""
    ''' <summary>
    ''' Leaf-row writer. Column 0 gets sub-item 0, column 1 is left blank for the group label merged
    ''' in later, and each column from 2 takes sub-item i - 1. Only columns up to Count - 1 are
    ''' written, so five sub-items give s0, blank, s1, s2, s3, and column 5 is padded blank. Column
    ''' 5 gets style2, columns 0, 1 and 3 style1, and columns 2 and 4 style3.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel3(ByRef row As XSSFRow)
        Dim brushe As System.Drawing.Brush '定义画刷对象(用于描绘图文的颜色)  
        ' A new Graphics over b is made for each row and disposed after the loop, before the
        ' padding cells, which are not measured.
        grd = Graphics.FromImage(b) '指定要处理的图形对象b(创建图形对象)      
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If
            If i = 0 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Call CalcHeight(grd, CStr(i), curItem.SubItems(i).Text)
                ' In XSSF, there is no need to autosize because
                ' it does that automatically when you enter text
            ElseIf i = 1 Then
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                Call CalcHeight(grd, CStr(i), levetwostr)
            Else
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i - 1).Text)
                ' For columns from 2 on, the key passed to CalcHeight is i - 1, the sub-item
                ' index. Key "1" is therefore used both for the label in column 1 and for sub-item
                ' 1 in column 2.
                Call CalcHeight(grd, CStr(i - 1), curItem.SubItems(i - 1).Text)
            End If

            Select Case i
                Case 5
                    cell.CellStyle = style2
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2, 4
                    cell.CellStyle = style3
            End Select

        Next
        grd.Dispose()
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub
    ''' <summary>
    ''' Writes the same leaf row, except that column 0 shows a two-part number. xh1 is raised
    ''' through ByRef before use, so the leaves under a depth-0 node with serial 3 read 3.1, 3.2 and
    ''' so on. The sub-item text is written first and then overwritten, while CalcHeight still
    ''' measures the original sub-item 0 text.
    ''' </summary>
    Private Sub ExpQDDEOrSWLLevel3(ByRef row As XSSFRow, ByVal xh As Integer, ByRef xh1 As Integer)
        Dim brushe As System.Drawing.Brush '定义画刷对象(用于描绘图文的颜色)  
        grd = Graphics.FromImage(b) '指定要处理的图形对象b(创建图形对象)

        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If
            If i = 0 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                ' ByRef, so the caller's row0 keeps counting from leaf to leaf until the
                ' two-argument level-0 writer resets it to 0.
                xh1 += 1
                cell.SetCellValue(xh.ToString & "." & xh1.ToString())
                Call CalcHeight(grd, CStr(i), curItem.SubItems(i).Text)
            ElseIf i = 1 Then
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                Call CalcHeight(grd, CStr(i), levetwostr)
            Else
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i - 1).Text)
                Call CalcHeight(grd, CStr(i - 1), curItem.SubItems(i - 1).Text)
            End If

            Select Case i
                Case 5
                    cell.CellStyle = style2
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2, 4
                    cell.CellStyle = style3
            End Select

        Next
        grd.Dispose()
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Exports one tree with the header from SetEnterpriseExcelHead. Depth 0 and depth 1 each have
    ''' a writer, and deeper nodes up to level use the depth-0 writer. The walk, the start at row 3
    ''' and the sheet splitting work as in ExpRoomExcel.
    ''' </summary>
    Public Sub ExpSwlHzExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetEnterpriseExcelHead(workbook, sheet, tableName)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        rowCursor = 3
        finished = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                Select Case curItem.Level
                    Case 0
                        ExpSwlHzLevel0(row)

                    Case 1
                        ExpSwlHzLevel1(row)
                    Case Else
                        ExpSwlHzLevel0(row)
                End Select
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            ' Same 65533-row split as ExpRoomExcel, with the header rebuilt on each new sheet.
            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetEnterpriseExcelHead(workbook, sheet, tableName)
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub


    ''' <summary>
    ''' Six-column copy: columns 1 to 3 get style2, columns 0 and 4 style1, and column 5 style3.
    ''' Sub-items past index 5 are dropped, and fewer than six are padded with blank style1 cells
    ''' through column 5.
    ''' </summary>
    Private Sub ExpSwlHzLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If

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
        Next


        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Produces exactly the same cells and styles as ExpSwlHzLevel0. Depth-1 rows can be restyled
    ''' here without touching depth 0.
    ''' </summary>
    Private Sub ExpSwlHzLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If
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
        Next
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Exports a tree that is one level deeper than in ExpQDDEOrSWLExcel. When level is 3, depths 0
    ''' to 3 each get a row from their writer. Otherwise depths 0 to 2 get rows with columns 1 and 2
    ''' merged, depth-3 nodes write no row but set the group label, and depth-4 leaves get that
    ''' label merged down column 1. Unlike ExpQDDEOrSWLExcel, leaves are not numbered, and the label
    ''' cell keeps the leaf writer's style.
    ''' </summary>
    Public Sub ExpFbFxMxExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub
        SetFields()

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetDetailExcelHead(workbook, sheet, tableName)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        ' rowCursor records the first row of the current depth-3 group. ysrowCursor is the write
        ' position and starts at 3.
        rowCursor = 0
        
        finished = False

        Dim locrowCursor As Integer = 0
        Dim ysrowCursor As Integer = 3
        Dim islevel3Merged As Boolean = False
        Dim ysrowCursor2 As Integer = 0

        Dim mergedCD As CellRangeAddress
        Dim i As Integer
        ' Taken only when level was set to 3 after Init. The Select below has no Case Else, and
        ' nodes deeper than 3 are filtered out.
        If level = 3 Then
            While True
                If curItem.Level <= level Then
                    row = sheet.CreateRow(ysrowCursor)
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
                    ysrowCursor += 1
                End If

                If curItem.HasChildren Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    '向下获取节点
                    Dim parent As TreeListNode
                    parent = curItem.ParentNode
                    While True
                        If curItem.Level = 0 Then
                            '一级节点，且没有下一个时，任务完成
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                finished = True
                                Exit While
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                                Exit While
                            End If
                        End If

                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit While
                        End If
                    End While
                End If
                If finished Then Exit While

                If ysrowCursor > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                    SetDetailExcelHead(workbook, sheet, tableName)
                    count += 1
                    ' In this branch the overflow sheet restarts at row index 4, while the other
                    ' branch restarts at 3.
                    ysrowCursor = 4
                    rowCursor = 4
                End If
            End While

        Else
            While True
                If curItem.Level <= level Then
                    ' Depth-3 nodes add no row, so their children are written directly after the
                    ' row before them.
                    If curItem.Level <> 3 Then
                        row = sheet.CreateRow(ysrowCursor)
                    End If

                    Select Case curItem.Level
                        Case 0
                            ExpFbFxMxLevel0(row)
                            ' Here the merge is added after the cells are written, while Cases 1
                            ' and 2 add it first. Either order gives the same merged range.
                            sheet.AddMergedRegion(New CellRangeAddress(ysrowCursor, ysrowCursor, 1, 2))
                        Case 1


                            sheet.AddMergedRegion(New CellRangeAddress(ysrowCursor, ysrowCursor, 1, 2))
                            ExpFbFxMxLevel1(row)
                            ' Only depth-1 rows are sized from line counts, because only
                            ' ExpFbFxMxLevel1 calls maxrow. The height is cleared afterwards.
                            row.HeightInPoints = maxrownum
                            maxrownum = 0
                        Case 2


                            sheet.AddMergedRegion(New CellRangeAddress(ysrowCursor, ysrowCursor, 1, 2))
                            ExpFbFxMxLevel2(row)
                        Case 3
                            ' Group label from sub-items 1 and 3 of the depth-3 node, with the
                            ' same captions as in ExpQDDEOrSWLExcel.
                            levetwostr = "单    体：" & curItem.SubItems(1).Text & "        专    业：" & curItem.SubItems(3).Text
                            islevel3Merged = True
                            locrowCursor = 0 '合并单元格的点
                            ' Index of the group's last leaf. A childless node gives -1, and with
                            ' no leaves to follow it, no merge happens.
                            ysrowCursor2 = curItem.Items.Count - 1
                        Case 4
                            If islevel3Merged = True Then
                                rowCursor = ysrowCursor
                                islevel3Merged = False
                            End If

                            ExpFbFxMxLevel4(row)
                            row.HeightInPoints = maxh
                            maxh = 0
                            ' On the last leaf, the label goes into column 1 of the group's first
                            ' row. For groups of two or more leaves, column 1 from rowCursor to
                            ' rowCursor + ysrowCursor2 is merged.
                            If locrowCursor >= ysrowCursor2 Then
                                mergedCD = New CellRangeAddress(rowCursor, rowCursor + ysrowCursor2, 1, 1)
                                Dim mergeC1 = sheet.GetRow(rowCursor).GetCell(1)
                                mergeC1.SetCellValue(levetwostr)
                                If ysrowCursor2 <> 0 Then
                                    sheet.AddMergedRegion(mergedCD)
                                End If
                            End If
                            locrowCursor += 1


                        Case Else
                            ExpFbFxMxLevel0(row)
                    End Select
                    ' Depth-3 nodes created no row above, so the cursor moves only for the other
                    ' depths.
                    If curItem.Level <> 3 Then
                        ysrowCursor += 1
                    End If

                End If

                If curItem.HasChildren Then
                    curItem = curItem.Items(0)
                    itemIdx(curItem.Level) = 0
                Else
                    '向下获取节点
                    Dim parent As TreeListNode
                    parent = curItem.ParentNode
                    While True
                        If curItem.Level = 0 Then
                            '一级节点，且没有下一个时，任务完成
                            If itemIdx(0) = data.Nodes.Count - 1 Then
                                finished = True
                                Exit While
                            Else
                                itemIdx(0) += 1
                                curItem = data.Items(itemIdx(0))
                                Exit While
                            End If
                        End If

                        If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                            curItem = parent
                            parent = curItem.ParentNode
                        Else
                            itemIdx(curItem.Level) += 1
                            curItem = parent.Items(itemIdx(curItem.Level))
                            Exit While
                        End If
                    End While
                End If
                If finished Then Exit While

                ' Both cursors restart at row index 3 on the new sheet.
                If ysrowCursor > 65535 Then
                    sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                    SetDetailExcelHead(workbook, sheet, tableName)
                    count += 1
                    ysrowCursor = 3
                    rowCursor = 3
                End If
            End While

        End If


    End Sub

    ''' <summary>
    ''' Shifted layout: sub-item 1 goes into cells 1 and 2, and sub-items 2 to 4 into cells 3 to 5.
    ''' Columns 1 and 4 get style2, columns 0 and 2 style1, and column 3 style3. Column 5 matches no
    ''' Case and keeps the default style. Padding runs from Count + 1 through column 5.
    ''' </summary>
    Private Sub ExpFbFxMxLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count
            If i >= 6 Then
                Continue For
            End If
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
        Next

        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shifted layout with line counting, like ExpQDDEOrSWLLevel0. Each non-empty text updates
    ''' maxrownum through maxrow, and the caller then uses it as the row height. Written cells use
    ''' style4 to style6, and the padding uses style1.
    ''' </summary>
    Private Sub ExpFbFxMxLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell
        Dim rownum As Integer
        For i = 0 To curItem.SubItems.Count

            If i >= 6 Then
                Continue For
            End If
            If i = 1 Or i = 0 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                If curItem.SubItems(i).Text <> "" Then
                    rownum = CType(curItem.SubItems(i).Text, String).Split(vbCr).Length
                    maxrow(rownum, row)
                End If
            Else
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i - 1).Text)
                If curItem.SubItems(i - 1).Text <> "" Then
                    rownum = CType(curItem.SubItems(i - 1).Text, String).Split(vbCr).Length
                    maxrow(rownum, row)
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
        Next
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Shifted layout capped at cells 0 to 4. Column 5 appears only as blank padding, and only when
    ''' there are four or fewer sub-items, since padding runs from Count + 1. Columns 1 and 2 get
    ''' style2, columns 0 and 3 style1, and column 4 style3.
    ''' </summary>
    Private Sub ExpFbFxMxLevel2(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count
            If i >= 5 Then
                Continue For
            End If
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
        Next

        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Unshifted copy of up to six sub-items, called from the level = 3 layout. Column 4 gets
    ''' style2, columns 0 to 2 style1, and column 3 style3, while column 5 keeps the default style.
    ''' Fewer than five sub-items are padded through column 4.
    ''' </summary>
    Private Sub ExpFbFxMxLevel3(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If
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
        Next

        If curItem.SubItems.Count < 5 Then
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Leaf writer for the merged layout, built like ExpQDDEOrSWLLevel3. Column 1 is left blank and
    ''' measured with the group label, columns from 2 are shifted by one, and every written cell
    ''' goes to CalcHeight. Here the Graphics is disposed after the padding loop instead of before
    ''' it.
    ''' </summary>
    Private Sub ExpFbFxMxLevel4(ByRef row As XSSFRow)
        Dim brushe As System.Drawing.Brush '定义画刷对象(用于描绘图文的颜色)  
        grd = Graphics.FromImage(b) '指定要处理的图形对象b(创建图形对象)        
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If
            If i = 0 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
                Call CalcHeight(grd, CStr(i), curItem.SubItems(i).Text)
                ' In XSSF, there is no need to autosize because
                ' it does that automatically when you enter text
            ElseIf i = 1 Then
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                Call CalcHeight(grd, CStr(i), levetwostr)
            Else
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i - 1).Text)
                Call CalcHeight(grd, CStr(i - 1), curItem.SubItems(i - 1).Text)
            End If

            Select Case i
                Case 5
                    cell.CellStyle = style2
                Case 0, 1, 3
                    cell.CellStyle = style1
                Case 2, 4
                    cell.CellStyle = style3
            End Select

        Next
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
        grd.Dispose()
    End Sub

    ''' <summary>
    ''' Exports one tree with the header from SetEnterpriseExcelHead. Depth 0 and depth 1 have
    ''' writers, and deeper levels reuse the depth-0 writer. The walk, the start at row 3 and the
    ''' sheet splitting are those of ExpSwlHzExcel.
    ''' </summary>
    Public Sub ExpFbfxqdOrCSqdHzbExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetEnterpriseExcelHead(workbook, sheet, tableName)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        rowCursor = 3
        finished = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                Select Case curItem.Level
                    Case 0
                        ExpFbfxqdOrCSqdHzbLevel0(row)

                    Case 1
                        ExpFbfxqdOrCSqdHzbLevel1(row)
                    Case Else
                        ExpFbfxqdOrCSqdHzbLevel0(row)
                End Select
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            ' When the 65533-row limit is passed, the next sheet gets the same header and rows
            ' restart at index 3.
            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetEnterpriseExcelHead(workbook, sheet, tableName)
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub
    ''' <summary>
    ''' Six-column copy: columns 1 to 3 get style2, columns 0 and 4 style1, and column 5 style3.
    ''' Blank style1 padding runs through column 5.
    ''' </summary>
    Private Sub ExpFbfxqdOrCSqdHzbLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If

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
        Next


        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Gives the same cells and styles as ExpFbfxqdOrCSqdHzbLevel0.
    ''' </summary>
    Private Sub ExpFbfxqdOrCSqdHzbLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If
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
        Next
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Exports one tree with SetHzExcelHead, whose last argument is an empty string. Depth-0 and
    ''' depth-1 nodes use their own writers, and deeper ones the depth-0 writer. Otherwise it works
    ''' like ExpRoomExcel, without the print settings.
    ''' </summary>
    Public Sub ExpFbfxqddeOrCSqddeHzbExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetHzExcelHead(workbook, sheet, tableName, "")
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        rowCursor = 3
        finished = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                Select Case curItem.Level
                    Case 0
                        ExpFbfxqddeOrCSqddeHzbLevel0(row)

                    Case 1
                        ExpFbfxqddeOrCSqddeHzbLevel1(row)
                    Case Else
                        ExpFbfxqddeOrCSqddeHzbLevel0(row)
                End Select
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetHzExcelHead(workbook, sheet, tableName, "")
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub
    ''' <summary>
    ''' Writes sub-items 0 to 5 into columns 0 to 5, skips sub-items 6 and 7, and moves sub-items
    ''' from 8 on two columns left. With eleven sub-items, columns 0 to 5 take sub-items 0 to 5, and
    ''' columns 6, 7 and 8 take sub-items 8, 9 and 10. Columns 1 to 3 get style2, columns 0 and 4
    ''' style1, and column 5 and sub-items 8 to 10 style3. Later sub-items keep the default style.
    ''' </summary>
    Private Sub ExpFbfxqddeOrCSqddeHzbLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
            ElseIf i > 7 Then
                cell = row.CreateCell(i - 2)
                cell.SetCellValue(curItem.SubItems(i).Text)
            End If
            ' For sub-items 6 and 7 no cell is created, so cell still refers to column 5, and the
            ' Select gives that cell style3 again.
            Select Case i
                Case 1, 2, 3
                    cell.CellStyle = style2
                Case 0, 4
                    cell.CellStyle = style1
                Case 5, 6, 7, 8, 9, 10
                    cell.CellStyle = style3
            End Select
        Next


        ' Padding fills columns Count to 5 when the node has fewer than six sub-items.
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
    ''' <summary>
    ''' Same as the depth-0 writer above, including the skipped sub-items 6 and 7.
    ''' </summary>
    Private Sub ExpFbfxqddeOrCSqddeHzbLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i < 6 Then
                cell = row.CreateCell(i)
                cell.SetCellValue(curItem.SubItems(i).Text)
            ElseIf i > 7 Then
                cell = row.CreateCell(i - 2)
                cell.SetCellValue(curItem.SubItems(i).Text)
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
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Exports one tree with SetFjZsExcelHead titled by tableName, on a portrait first sheet.
    ''' Depths 0, 1 and 2 have writers, and deeper levels use the depth-0 writer. Rows start at 3
    ''' and split at 65535 as in ExpRoomExcel.
    ''' </summary>
    Public Sub ExpZshzExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        sheet.PrintSetup.Landscape = False
        sheet.PrintSetup.PaperSize = 9  'A4纸

        count = 2
        SetFjZsExcelHead(workbook, sheet, tableName, False)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        rowCursor = 3
        finished = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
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
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            ' Only the header is rebuilt on the overflow sheet. The portrait and paper settings
            ' stay on the first sheet.
            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetFjZsExcelHead(workbook, sheet, tableName, False)
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub

    ''' <summary>
    ''' Copies every sub-item with no column cap. Columns 0 and 3 get style1, columns 1 and 2
    ''' style2, column 4 style3, and columns from 5 on the default style. Fewer than five sub-items
    ''' are padded through column 4.
    ''' </summary>
    Private Sub ExpZshzLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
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
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same copy as ExpZshzLevel0, except that column 1 gets style1 instead of style2.
    ''' </summary>
    Private Sub ExpZshzLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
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
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' The loop runs to Count inclusive with a five-column cap, so with five or more sub-items
    ''' exactly columns 0 to 4 are written. Padding runs from Count + 1 through column 5.
    ''' </summary>
    Private Sub ExpZshzLevel2(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count
            If i >= 5 Then
                Continue For
            End If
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
        Next

        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count + 1 To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub


    ''' <summary>
    ''' Exports one tree with SetMCDExcelHead. Depths 0 and 1 share the first writer, depth 2 uses
    ''' ExpMcdhzLevel1, and deeper levels fall back to the first writer.
    ''' </summary>
    Public Sub ExpMcdhzExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetMCDExcelHead(workbook, sheet, tableName)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        rowCursor = 3
        finished = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                Select Case curItem.Level
                    ' Depth 0 and depth 1 rows look alike; only depth 2 changes layout.
                    Case 0, 1
                        ExpMcdhzLevel0(row)
                    Case 2
                        ExpMcdhzLevel1(row)
                    Case Else
                        ExpMcdhzLevel0(row)
                End Select
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetMCDExcelHead(workbook, sheet, tableName)
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub

    ''' <summary>
    ''' Copies every sub-item. Columns 1 and 2 get style2, columns 0 and 3 style1, column 4 style3,
    ''' and later columns the default style. Rows are padded through column 4.
    ''' </summary>
    Private Sub ExpMcdhzLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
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
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Like ExpMcdhzLevel0, but column 1 gets style3, and only column 2 stays on style2.
    ''' </summary>
    Private Sub ExpMcdhzLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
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
            For i = curItem.SubItems.Count To 4
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub


    ''' <summary>
    ''' Sheet name comes from tableName, but the header always carries the fixed caption passed
    ''' below. Depths 0 and 1 use ExpBillLevel0, depth 2 uses ExpBillLevel1, and deeper levels use
    ''' ExpBillLevel0. Rows start at 3 and split at 65535 as elsewhere.
    ''' </summary>
    Public Sub ExpSubItemBillExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetBillExcelHead(workbook, sheet, "分部分项工程量清单与计价表")

        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        rowCursor = 3
        finished = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                Select Case curItem.Level
                    ' Depth 0 and 1 share a layout; depth 2 differs only in the style of column 1.
                    Case 0, 1
                        ExpBillLevel0(row)
                    Case 2
                        ExpBillLevel1(row)
                    Case Else
                        ExpBillLevel0(row)
                End Select
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetBillExcelHead(workbook, sheet, "分部分项工程量清单与计价表")
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub

    ''' <summary>
    ''' Same steps, header and writers as ExpSubItemBillExcel, kept as a separate copy, so a change
    ''' to one does not carry over to the other.
    ''' </summary>
    Public Sub ExpStepBillExcel(ByVal data As TreeList, ByVal tableName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetBillExcelHead(workbook, sheet, "分部分项工程量清单与计价表")

        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        rowCursor = 3
        finished = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                Select Case curItem.Level
                    Case 0, 1
                        ExpBillLevel0(row)
                    Case 2
                        ExpBillLevel1(row)
                    Case Else
                        ExpBillLevel0(row)
                End Select
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetBillExcelHead(workbook, sheet, "分部分项工程量清单与计价表")
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub

    ''' <summary>
    ''' Names the sheet from a shortened tableName and shows any sheet-creation failure in a message
    ''' box instead of throwing. The header is built from a fixed title and projectName, and data
    ''' rows start at index 5. Every written node, whatever its depth, goes through
    ''' ExpWaterBillLevel0.
    ''' </summary>
    Public Sub ExpItemBillExcel(ByVal data As TreeList, ByVal tableName As String, ByVal projectName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim reportName As String
        ' Names longer than 29 characters are cut to their first 28: a 35-character name keeps 28,
        ' a 29-character one stays whole, and a 30-character one drops to 28.
        If tableName.Length > 29 Then
            reportName = tableName.Substring(0, 28)
        Else
            reportName = tableName
        End If
        Dim sheet As XSSFSheet
        Try
            ' Any exception from CreateSheet, such as a name already used in the workbook, ends
            ' the export after the message box, before anything has been written.
            sheet = workbook.CreateSheet(reportName & "工程量汇总表")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "无法创建总计价表, 表名已存在", vbOKOnly, "创建表错误")
            Exit Sub
        End Try
        Dim count As Integer = 2
        SetExcelHead(workbook, sheet, "总计价表", projectName)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        ' Data rows start two lower than in the other exporters, and the overflow restart below
        ' uses 5 as well, so each sheet holds rows 5 to 65535, which is 65531 rows.
        Dim rowCursor As Integer = 5
        Dim finished As Boolean = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                ' There is no choice per level: every depth up to level gets the same layout.
                ExpWaterBillLevel0(row)
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            If rowCursor > 65535 Then
                ' If an overflow sheet cannot be created, the export stops, and the rows already
                ' written stay on the earlier sheets.
                Try
                    sheet = workbook.CreateSheet(reportName & "工程量汇总表" & count)
                Catch ex As Exception
                    MsgBox(ex.Message & vbCrLf & "无法创建总计价表, 表名已存在", vbOKOnly, "创建表错误")
                    Exit Sub
                End Try
                SetExcelHead(workbook, sheet, "总计价表", projectName)
                count += 1
                rowCursor = 5
            End If
        End While
    End Sub

    ''' <summary>
    ''' Matches ExpItemBillExcel step for step, including the name shortening, the message on a
    ''' failed CreateSheet and the start at row 5.
    ''' </summary>
    Public Sub ExpItemStepBillExcel(ByVal data As TreeList, ByVal tableName As String, ByVal projectName As String)
        If data.Nodes.Count = 0 Then Exit Sub

        Dim reportName As String
        If tableName.Length > 29 Then
            reportName = tableName.Substring(0, 28)
        Else
            reportName = tableName
        End If
        Dim sheet As XSSFSheet
        Try
            sheet = workbook.CreateSheet(reportName & "工程量汇总表")
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & "无法创建总计价表, 表名已存在", vbOKOnly, "创建表错误")
            Exit Sub
        End Try
        Dim count As Integer = 2
        SetExcelHead(workbook, sheet, "总计价表", projectName)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        Dim rowCursor As Integer = 5
        Dim finished As Boolean = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                ExpWaterBillLevel0(row)
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            If rowCursor > 65535 Then
                Try
                    sheet = workbook.CreateSheet(reportName & "工程量汇总表" & count)
                Catch ex As Exception
                    MsgBox(ex.Message & vbCrLf & "无法创建总计价表, 表名已存在", vbOKOnly, "创建表错误")
                    Exit Sub
                End Try
                SetExcelHead(workbook, sheet, "总计价表", projectName)
                count += 1
                rowCursor = 5
            End If
        End While
    End Sub

    ''' <summary>
    ''' Copies every sub-item and gives each cell a style: columns 1, 2, 4 and 5 get style2, columns
    ''' 0, 3 and 9 style1, and columns 6 to 8 style3. Any other column gets style1 through Case
    ''' Else. There is no padding, so a node with fewer sub-items gives a shorter row.
    ''' </summary>
    Private Sub ExpBillLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1, 2, 4, 5
                    cell.CellStyle = style2
                Case 0, 3, 9
                    cell.CellStyle = style1
                Case 6, 7, 8
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Copies every sub-item: columns 1, 3 and 4 get style2, columns 0, 2 and 5 style1, columns 6
    ''' to 9 style3, and all others style1. There is no padding.
    ''' </summary>
    Private Sub ExpWaterBillLevel0(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)
            Select Case i
                Case 1, 3, 4
                    cell.CellStyle = style2
                Case 0, 2, 5
                    cell.CellStyle = style1
                Case 6, 7, 8, 9
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Like ExpBillLevel0, except that column 1 moves to style3, so depth-2 rows differ from depths
    ''' 0 and 1 only in that column.
    ''' </summary>
    Private Sub ExpBillLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            cell = row.CreateCell(i)
            cell.SetCellValue(curItem.SubItems(i).Text)

            Select Case i
                Case 2, 4, 5
                    cell.CellStyle = style2
                Case 0, 3, 9
                    cell.CellStyle = style1
                Case 1, 6, 7, 8
                    cell.CellStyle = style3
                Case Else
                    cell.CellStyle = style1
            End Select
        Next

    End Sub

    ''' <summary>
    ''' The header is built from the TreeList column collection, the adaptive-width flag and the
    ''' per-column settings in dicColumnData. It is rebuilt with the same arguments on each overflow
    ''' sheet. Depth 1 has its own writer, and every other depth uses the depth-0 writer.
    ''' </summary>
    Sub ExpZdyhzbExcel(ByVal data As TreeList, ByVal tableName As String, tlCol As Columns.TreeListColumnCollection, ByVal adaptiveColumnWidth As Boolean, ByVal dicColumnData As Dictionary(Of String, ReportColumnSettingData))
        If data.Nodes.Count = 0 Then Exit Sub

        Dim sheet As XSSFSheet
        Dim rowCursor As Integer
        Dim finished As Boolean
        Dim count As Integer

        sheet = workbook.CreateSheet(tableName & "工程量汇总表")
        count = 2
        SetAdaptiveExcelHead(workbook, sheet, tableName, tlCol, adaptiveColumnWidth, True, dicColumnData)
        '准备工作
        If Not SetStyle(workbook) Then Exit Sub
        '初始化当前节点
        curItem = data.Items(0)
        itemIdx(curItem.Level) = 0

        '开始输出
        Dim row As XSSFRow
        rowCursor = 3
        finished = False
        While True
            If curItem.Level <= level Then
                row = sheet.CreateRow(rowCursor)
                Select Case curItem.Level
                    Case 0
                        ExpZdyhzbLevel0(row)
                    Case 1
                        ExpZdyhzbLevel1(row)

                    Case Else
                        ExpZdyhzbLevel0(row)
                End Select
                rowCursor += 1
            End If

            If curItem.HasChildren Then
                curItem = curItem.Items(0)
                itemIdx(curItem.Level) = 0
            Else
                '向下获取节点
                Dim parent As TreeListNode
                parent = curItem.ParentNode
                While True
                    If curItem.Level = 0 Then
                        '一级节点，且没有下一个时，任务完成
                        If itemIdx(0) = data.Nodes.Count - 1 Then
                            finished = True
                            Exit While
                        Else
                            itemIdx(0) += 1
                            curItem = data.Items(itemIdx(0))
                            Exit While
                        End If
                    End If

                    If itemIdx(curItem.Level) = parent.Items.Count - 1 Then
                        curItem = parent
                        parent = curItem.ParentNode
                    Else
                        itemIdx(curItem.Level) += 1
                        curItem = parent.Items(itemIdx(curItem.Level))
                        Exit While
                    End If
                End While
            End If
            If finished Then Exit While

            ' Same 65533-row limit as the other exporters, with the column-driven header repeated
            ' on the new sheet.
            If rowCursor > 65535 Then
                sheet = workbook.CreateSheet(tableName & "工程量汇总表" & count)
                SetAdaptiveExcelHead(workbook, sheet, tableName, tlCol, adaptiveColumnWidth, True, dicColumnData)
                count += 1
                rowCursor = 3
            End If
        End While
    End Sub

    ''' <summary>
    ''' Copies every sub-item with no column cap and no padding. A node whose first text contains
    ''' either highlight marker is flagged isHigh. The If after the Select sets the final style, so
    ''' every cell ends up with style5 for a flagged node and style1 otherwise.
    ''' </summary>
    Private Sub ExpZdyhzbLevel0(ByRef row As XSSFRow)
        Dim isHigh = False
        ' IsNot Nothing is tested first, and AndAlso short-circuits, so a Nothing text never
        ' reaches Contains.
        If curItem.SubItems(0).Text IsNot Nothing AndAlso (curItem.SubItems(0).Text.Contains("单位高亮显示") OrElse curItem.SubItems(0).Text.Contains("子级汇总行高亮")) Then
            isHigh = True
        End If
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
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
            If isHigh Then
                cell.CellStyle = style5
            Else
                cell.CellStyle = style1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Six-column copy: columns 1 to 3 get style2, columns 0 and 4 style1, and column 5 style3,
    ''' with blank style1 padding through column 5. Unlike depth 0, no highlight marker is checked
    ''' here.
    ''' </summary>
    Private Sub ExpZdyhzbLevel1(ByRef row As XSSFRow)
        Dim i As Integer
        Dim cell As XSSFCell

        For i = 0 To curItem.SubItems.Count - 1
            If i >= 6 Then
                Continue For
            End If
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
        Next
        If curItem.SubItems.Count < 6 Then
            For i = curItem.SubItems.Count To 5
                cell = row.CreateCell(i)
                cell.SetCellValue("")
                cell.CellStyle = style1
            Next
        End If
    End Sub
#End Region
End Class
