' Compares two sets of calculation results stored in SQL Server Compact files, one picked by the
' user and one taken from the folder of the saved Revit document, and lists each result row in
' grdJG with a status such as 增量, 部分修改, 名称修改, 无变化 or 删除. On load, work names and their element ids
' are read through g_db into tvData and colData. Clicking a work zooms to, selects and filters its
' elements, while cboxSelect hides rows by status. Init must supply the Revit documents before the
' form loads, and both file paths must be set before btn_Check runs; the grid can then be written
' to an .xls file with NPOI.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.SqlServerCe
Imports System.IO
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports NPOI.HSSF
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.XSSF
Imports ComponentProper
Imports SqlDbOperating
Public Class ResultComparisonFrm

    Public Delegate Sub TimerTick(sender As Object, e As EventArgs)

    ''' <summary>
    ''' Single shared instance handed out by InitForm; FormClosed resets it to Nothing so the next
    ''' InitForm call builds a fresh form.
    ''' </summary>
    Public Shared s_from As ResultComparisonFrm = Nothing
    Public Shared typeName As String = ""

    '保存工程数据
    Private colData As New Collection
    ''' <summary>
    ''' Set by Init. doc is already read during Load by BindData, so Init has to run before the form
    ''' is shown.
    ''' </summary>
    Private uiDoc As UIDocument
    Private doc As Document

    '选中的视图节点
    Private selctedNode As TreeNode

    ''' <summary>
    ''' pathDbBefore is the user-chosen earlier result file; pathDBAfter is derived from the Revit
    ''' document folder. btn_Check refuses to run until both are non-empty.
    ''' </summary>
    Private pathDbBefore As String '文件路径
    Private pathDBAfter As String

    ''' <summary>
    ''' Lowered by 10 on every Timer1 tick; btn_Check copies it into dValue.
    ''' </summary>
    Private num As Integer = 1000     '记录自然数
    Private IsChecking As Boolean
    ''' <summary>
    ''' Chooses which result table btn_Check reads from both files: JSJG rows filtered on 实物量 when
    ''' True, JSJG1 rows otherwise. It changes only when chkSWL or chkQDDE becomes checked.
    ''' </summary>
    Private isSWL As Boolean = False
    ''' <summary>
    ''' Returns the existing instance or creates one, so repeated calls reuse the same form while it
    ''' is open.
    ''' </summary>
    Public Shared Function InitForm() As ResultComparisonFrm
        If (s_from Is Nothing) Then
            s_from = New ResultComparisonFrm
        End If
        Return s_from
    End Function
    ''' <summary>
    ''' Stores the Revit UI document and database document used for element lookup, zooming,
    ''' selection and for deriving the second file path.
    ''' </summary>
    Public Sub Init(iUIdoc As UIDocument, iDoc As Document)
        uiDoc = iUIdoc
        doc = iDoc
    End Sub

    '点击关闭时
    Private Sub ResultComparisonFrm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clearing the shared reference makes the next InitForm call create a new form instead of
        ' returning this closed one.
        s_from = Nothing
    End Sub

    '工程名称绑定到树形结构中
    Private Sub BindData()

        ' Builds a three-level tree: a root node, one node per WorkName, and under each work one
        ' node per element id of its WorkSetup that still resolves in doc. colData is filled
        ' alongside, mapping WorkName to its WorkSetup text.
        Dim ds As DataSet = Nothing
        Dim strSqlWork As String = ""

        ' Only records whose WorkSetup contains a full-width comma are listed; distinct removes
        ' repeated pairs, but the same WorkName can still come back with different WorkSetup
        ' values.
        strSqlWork = "select distinct WorkName,WorkSetup from PrjInf where WorkSetup like '%，%'"

        g_db.SqlParameters.Clear()
        ' A failed query returns early with an empty tree; otherwise the result set is read from
        ' ds.
        Dim isInterfacePara As Boolean = g_db.QueryInterfacePara(strSqlWork, ds, PubConstantClass.C_expDBName)

        If (isInterfacePara = False) Then
            Return
        End If

        ' An empty result also leaves the tree without even the root node.
        If ds Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            If ds IsNot Nothing Then ds.Dispose()
            ds = Nothing
            Return
        End If

        Dim root As TreeNode = tvData.Nodes.Add("工程名称")
        Dim strCatName As String = ", "

        For Each row As DataRow In ds.Tables(0).Rows
            ' Repeated WorkNames are skipped, so the first WorkSetup seen for a name is the one
            ' kept in colData and shown in the tree; Collection keys match without regard to case.
            If Not IsDBNull(row("WorkSetup")) AndAlso Not IsDBNull(row("WorkName")) _
                   AndAlso Not colData.Contains(CStr(row("WorkName"))) Then
                colData.Add(row("WorkSetup"), CStr(row("WorkName")))
                Dim Node1 As New TreeNode
                Node1.Text = CStr(row("WorkName"))
                ' Tag joins name and setup with ", ", e.g. "W1, 101;102".
                Node1.Tag = row("WorkName") + strCatName + row("WorkSetup")
                root.Nodes.Add(Node1)

                ' WorkSetup is split on ';'. Each non-empty piece must be an integer string
                ' because CInt converts it, and ids whose element is gone from doc are skipped, so
                ' a work can end up with no child nodes.
                Dim aElemIds As String() = row("WorkSetup").ToString.Split(";")
                Dim e As Element = Nothing

                For Each elemId In aElemIds
                    If elemId Is Nothing OrElse elemId.Length = 0 Then
                        Continue For
                    End If
                    e = doc.GetElement(New ElementId(CInt(elemId)))
                    If e Is Nothing OrElse e.Id.IntegerValue = -1 Then
                        Continue For
                    End If
                    Dim nodeChild As New TreeNode
                    nodeChild.Text = e.Name
                    nodeChild.Tag = e.Name + strCatName + e.Id.IntegerValue.ToString
                    Node1.Nodes.Add(nodeChild)
                Next
            End If
        Next
        root.ExpandAll()
        ds.Dispose()
        ds = Nothing
    End Sub

    Private Sub ResultComparisonFrm_Load(sender As Object, e As EventArgs) Handles Me.Load
        BindData()
    End Sub

    '选择第一个文件 (计算结果数据文件)
    Private Sub btnSelectFirst_Click(sender As Object, e As EventArgs) Handles btnSelectFirst.Click

        ' Any earlier comparison result is cleared when a new earlier file is being chosen.
        grdJG.Rows.Clear()

        Try
            Dim opf As OpenFileDialog = New OpenFileDialog()
            opf.FilterIndex = CInt(1)
            opf.InitialDirectory = My.Application.Info.DirectoryPath
            opf.Filter = "S3DB files(*.S3DB)|*.S3DB"

            If opf.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                Me.pathDbBefore = opf.FileName
                ' The message only confirms that a path was chosen; the file content is first read
                ' in btn_Check.
                If (pathDbBefore.Length > 0) Then

                    MsgBox("S3DB文件可以用来对比", vbInformation + vbOKOnly, "提示")
                End If
            End If
        Catch ex As Exception
            MsgBox("打开文件错误！", vbInformation + vbOKOnly, "提示")
        End Try
    End Sub

    '选择第二个文件 (计算结果数据文件)
    Private Sub btnSelectSecond_Click(sender As Object, e As EventArgs) Handles btnSelectSecond.Click
        Try
            Dim str As String = doc.PathName
            If str IsNot Nothing AndAlso str.Length > 0 Then

                ' Keeps the document folder including its trailing backslash and appends the fixed
                ' database file name, e.g. C:\Proj\A.rvt gives C:\Proj\ followed by
                ' GlobalParameters.DBEngNameS3DB. Whether that file exists is only found out when
                ' btn_Check opens it.
                Me.pathDBAfter = str.Substring(0, str.LastIndexOf("\") + 1) + GlobalParameters.DBEngNameS3DB

                If (pathDBAfter.Length > 0) Then

                    MsgBox("S3DB文件可以用来对比", vbInformation + vbOKOnly, "提示")
                End If
            Else
                ' An unsaved document has an empty PathName, so there is no folder to take the
                ' file from.
                MsgBox("文件还未保存，请先保存文件", vbInformation + vbOKOnly, "提示")
            End If
        Catch ex As Exception
            MsgBox("文件还未保存，请先保存文件", vbInformation + vbOKOnly, "提示")
        End Try
    End Sub

    '当滑动条到达最大时，隐藏滑动条
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick

        ' Advances the bar by 10 per tick until it reaches Maximum and then hides it; from 0 with
        ' Maximum 100 that takes ten ticks. num drops by 10 on every tick, also after the bar is
        ' full.
        If ProgressBar1.Value <> ProgressBar1.Maximum Then

            ProgressBar1.Value += 10
        End If
        num -= 10

        If ProgressBar1.Value = ProgressBar1.Maximum Then

            ProgressBar1.Visible = False
        End If
    End Sub

    '导出Excel
    Private Sub btnExportExcel_Click(sender As Object, e As EventArgs) Handles btnExportExcel.Click

        Dim fName As String = String.Empty
        Dim str As String = String.Empty

        ' Cancel is detected through the file name: FileName starts empty and stays empty when the
        ' dialog is cancelled.
        Dim sf As New SaveFileDialog
        With sf
            .DefaultExt = ".xls"
            .FileName = fName
            .Filter = "Excel文件|*.xls"
        End With
        sf.ShowDialog()

        str = sf.FileName

        ' The test only checks that ".xls" occurs somewhere in the path; an empty name from a
        ' cancelled dialog ends the export here.
        If str.IndexOf(".xls") >= 0 Then

            If grdJG.Rows.Count = 0 Then
                MsgBox("表格中没有数据", vbInformation + vbOKOnly, "提示")
                Exit Sub
            End If
            '** Excel 2003 XLS 文件版本
            Dim workbook As HSSFWorkbook = New NPOI.HSSF.UserModel.HSSFWorkbook   '生成workbook对象
            '*** 创建一张空白表
            Dim sheet As HSSFSheet = workbook.CreateSheet("DataTB")
            sheet.PrintSetup.Landscape = False
            sheet.PrintSetup.PaperSize = 8 '纸张类型 A3=8, B4=12, A4=9, B5=13
            sheet.Footer.Right = "Page " & HSSFFooter.Page & " of " & HSSFFooter.NumPages '页码
            '*** 在表格设置标题行
            sheet.SetColumnWidth(0, 256 * 8)
            ' NPOI widths are in 1/256 of a character, so 256 * 15 makes a column about 15
            ' characters wide; columns past index 7 keep the default width.
            sheet.SetColumnWidth(1, 256 * 15)
            sheet.SetColumnWidth(2, 256 * 15)
            sheet.SetColumnWidth(3, 256 * 30)
            sheet.SetColumnWidth(4, 256 * 50)
            sheet.SetColumnWidth(5, 256 * 8)
            sheet.SetColumnWidth(6, 256 * 50)
            sheet.SetColumnWidth(7, 256 * 8)
            ' Sheet row 0 repeats the grid header texts, which is why data rows are written from
            ' sheet row 1.
            Dim row As HSSFRow = sheet.CreateRow(0)
            Dim cells As HSSFCell = Nothing
            For i = 0 To grdJG.ColumnCount - 1
                cells = row.CreateCell(i)
                cells.SetCellValue(grdJG.Columns(i).HeaderText)
            Next

            Dim k As Double

            ProgressBar1.Maximum = 100
            ProgressBar1.Value = 0
            ProgressBar1.Visible = True

            ' Step per cell, sized from (rows-1)*(columns-1) rather than rows*columns; e.g. 11
            ' rows and 9 columns give 100 / (10 * 8) = 1.25. With a single row or column the
            ' divisor is 0, k becomes infinite and the clamp below fills the bar at once.
            k = 100 / ((grdJG.Rows.Count - 1) * (grdJG.ColumnCount - 1))

            Dim rows As HSSFRow = Nothing

            '循环写入数据
            For i = 0 To grdJG.Rows.Count - 1

                '-0 从1开始（第一行为列标题行）
                rows = sheet.CreateRow(i + 1)

                For j = 0 To grdJG.ColumnCount - 1
                    cells = rows.CreateCell(j)
                    ' Empty cells are written as the number 0; everything else is written as text
                    ' via ToString, so numeric values land in the sheet as strings.
                    If grdJG.Rows(i).Cells(j).Value Is Nothing Then
                        cells.SetCellValue(0)
                    Else
                        cells.SetCellValue(grdJG.Rows(i).Cells(j).Value.ToString)
                    End If

                    ' Clamped because a ProgressBar rejects a Value above its Maximum.
                    If ProgressBar1.Value + k <= ProgressBar1.Maximum Then
                        ProgressBar1.Value += k
                    Else
                        ProgressBar1.Value = ProgressBar1.Maximum
                    End If
                    ' DoEvents lets the bar repaint during the loop, and also lets other UI events
                    ' run meanwhile.
                    Application.DoEvents()
                Next
            Next
            ProgressBar1.Value = ProgressBar1.Maximum

            If str.Length <> 0 Then
                Try
                    '写入到客户端(导出到Excel 文件)
                    Dim fs As FileStream = New FileStream(str, FileMode.Create)
                    ' FileMode.Create overwrites an existing file; if the file is held open
                    ' elsewhere the stream cannot be created and the catch shows the message.
                    workbook.Write(fs)
                    fs.Close()
                    workbook.Close()
                    fs = Nothing
                    MsgBox("导出Excel文件完成", vbInformation + vbOKOnly, "提示")
                Catch ex As Exception
                    MsgBox("导出Excel文件不成功，文件可能已被打开", vbInformation + vbOKOnly, "提示")
                End Try
            End If
            ProgressBar1.Visible = False
        End If
    End Sub

    Private Sub chkSWL_CheckedChanged(sender As Object, e As EventArgs) Handles chkSWL.CheckedChanged
        ' The two boxes act as a pair: checking one unchecks the other, whose handler then does
        ' nothing because its box is no longer checked. Unchecking a box by hand leaves isSWL as
        ' it was.
        If chkSWL.Checked Then
            isSWL = True
            chkQDDE.Checked = False
        End If
    End Sub

    Private Sub chkQDDE_CheckedChanged(sender As Object, e As EventArgs) Handles chkQDDE.CheckedChanged
        If chkQDDE.Checked Then
            isSWL = False
            chkSWL.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Treats Nothing and empty text as 0, which is how the blank value cells of 增量 and 删除 rows
    ''' take part in comparisons; other text goes through CDbl and must be numeric.
    ''' </summary>
    Private Function CellToDouble(value As Object) As Double
        If value Is Nothing OrElse value.ToString().Length = 0 Then
            Return 0
        End If
        Return CDbl(value)
    End Function

    '选择过滤的结果
    Private Sub cboxSelect_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboxSelect.SelectedIndexChanged
        ' Filters only hide or show rows already in the grid; nothing happens when the grid is
        ' empty, as right after btn_Check clears it.
        If grdJG.Rows.Count <> 0 Then
            '确定筛选WorkName
            Dim node As TreeNode = Nothing
            ' A selected work node, or one of its element nodes, narrows the filter to that work's
            ' element ids; with the root or no node selected the whole grid is filtered.
            If selctedNode IsNot Nothing Then
                If selctedNode.Level = 1 Then
                    node = selctedNode
                ElseIf selctedNode.Level = 2 Then
                    node = selctedNode.Parent
                End If
            End If

            '从node获得 elemId
            Dim strCtrl As String = cboxSelect.Text
            ' Column 5 holds the current value, column 7 the earlier value and column 8 the status
            ' text written by btn_Check; blank value cells count as 0.
            Select Case strCtrl
                ' Keeps rows of the work whose current value is below 0. This case only hides
                ' rows, so rows hidden by an earlier choice stay hidden.
                Case "扣量变大"
                    If Not node Is Nothing Then
                        ' If the work name is missing from colData, the grid is left unchanged;
                        ' the same holds in every case below.
                        If colData.Contains(node.Text) Then
                            Dim strElemIds As String() = CStr(colData(node.Text)).Split(";")
                            Dim r As Integer
                            For r = 0 To grdJG.Rows.Count - 1
                                Dim isFind As Boolean = False
                                For Each strElemId As String In strElemIds
                                    ' Column 0 is matched as text against the work's element ids.
                                    If CStr(grdJG.Rows(r).Cells(0).Value) = strElemId Then
                                        isFind = True
                                        Exit For
                                    End If
                                Next
                                If Not isFind Then
                                    grdJG.Rows(r).Visible = False
                                ElseIf Not (CellToDouble(grdJG.Rows(r).Cells(5).Value) < 0) Then
                                    grdJG.Rows(r).Visible = False
                                End If
                            Next
                        End If
                    Else
                        Dim r As Integer
                        For r = 0 To grdJG.Rows.Count - 1
                            If Not (CellToDouble(grdJG.Rows(r).Cells(5).Value) < 0) Then
                                grdJG.Rows(r).Visible = False
                            End If
                        Next
                    End If

                ' Keeps rows whose current value is 0 or blank, which includes 删除 rows; like the
                ' case above it only hides.
                Case "扣量变小"
                    If Not node Is Nothing Then
                        If colData.Contains(node.Text) Then
                            Dim strElemIds As String() = CStr(colData(node.Text)).Split(";")
                            Dim r As Integer
                            For r = 0 To grdJG.Rows.Count - 1
                                Dim isFind As Boolean = False
                                For Each strElemId As String In strElemIds
                                    If CStr(grdJG.Rows(r).Cells(0).Value) = strElemId Then
                                        isFind = True
                                        Exit For
                                    End If
                                Next
                                If Not isFind Then
                                    grdJG.Rows(r).Visible = False
                                ElseIf CellToDouble(grdJG.Rows(r).Cells(5).Value) <> 0 Then
                                    grdJG.Rows(r).Visible = False
                                End If
                            Next
                        End If
                    Else
                        Dim r As Integer
                        For r = 0 To grdJG.Rows.Count - 1
                            If CellToDouble(grdJG.Rows(r).Cells(5).Value) <> 0 Then
                                grdJG.Rows(r).Visible = False
                            End If
                        Next
                    End If
                ' Shows a row when its current value is above 0 and the earlier value is 0 or
                ' blank, e.g. 4 now with an empty earlier cell; every other row is hidden.
                Case "增量"
                    If Not node Is Nothing Then
                        If colData.Contains(node.Text) Then
                            Dim strElemIds As String() = CStr(colData(node.Text)).Split(";")
                            Dim r As Integer
                            For r = 0 To grdJG.Rows.Count - 1
                                Dim isFind As Boolean = False
                                For Each strElemId As String In strElemIds
                                    If CStr(grdJG.Rows(r).Cells(0).Value) = strElemId Then
                                        isFind = True
                                        Exit For
                                    End If
                                Next
                                If Not isFind Then
                                    grdJG.Rows(r).Visible = False
                                ElseIf CellToDouble(grdJG.Rows(r).Cells(5).Value) > 0 AndAlso CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 Then
                                    grdJG.Rows(r).Visible = True
                                Else
                                    grdJG.Rows(r).Visible = False
                                End If
                            Next
                        End If
                    Else
                        Dim r As Integer
                        For r = 0 To grdJG.Rows.Count - 1
                            If CellToDouble(grdJG.Rows(r).Cells(5).Value) > 0 AndAlso CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 Then
                                grdJG.Rows(r).Visible = True
                            Else
                                grdJG.Rows(r).Visible = False
                            End If
                        Next
                    End If
                ' Shows a row only when both values are nonzero and differ, e.g. 3 against 5; rows
                ' with a blank or zero side, or equal values, are hidden.
                Case "减量"
                    If Not node Is Nothing Then
                        If colData.Contains(node.Text) Then
                            Dim strElemIds As String() = CStr(colData(node.Text)).Split(";")
                            Dim r As Integer
                            For r = 0 To grdJG.Rows.Count - 1
                                Dim isFind As Boolean = False
                                For Each strElemId As String In strElemIds
                                    If CStr(grdJG.Rows(r).Cells(0).Value) = strElemId Then
                                        isFind = True
                                        Exit For
                                    End If
                                Next
                                If Not isFind Then
                                    grdJG.Rows(r).Visible = False
                                ElseIf CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 OrElse CellToDouble(grdJG.Rows(r).Cells(5).Value) = 0 Then
                                    grdJG.Rows(r).Visible = False
                                ElseIf CellToDouble(grdJG.Rows(r).Cells(5).Value) - CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 Then
                                    grdJG.Rows(r).Visible = False
                                Else
                                    grdJG.Rows(r).Visible = True
                                End If
                            Next
                        End If
                    Else
                        Dim r As Integer
                        For r = 0 To grdJG.Rows.Count - 1
                            If CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 OrElse CellToDouble(grdJG.Rows(r).Cells(5).Value) = 0 Then
                                grdJG.Rows(r).Visible = False
                            ElseIf CellToDouble(grdJG.Rows(r).Cells(5).Value) - CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 Then
                                grdJG.Rows(r).Visible = False
                            Else
                                grdJG.Rows(r).Visible = True
                            End If
                        Next
                    End If
                ' Both remaining branches hide the row, so the rows shown are those with a current
                ' value above 0 and an earlier value of 0 or blank, as in the 增量 choice.
                Case "新增"
                    If Not node Is Nothing Then
                        If colData.Contains(node.Text) Then
                            Dim strElemIds As String() = CStr(colData(node.Text)).Split(";")
                            Dim r As Integer
                            For r = 0 To grdJG.Rows.Count - 1
                                Dim isFind As Boolean = False
                                For Each strElemId As String In strElemIds
                                    If CStr(grdJG.Rows(r).Cells(0).Value) = strElemId Then
                                        isFind = True
                                        Exit For
                                    End If
                                Next
                                If Not isFind Then
                                    grdJG.Rows(r).Visible = False
                                ElseIf CellToDouble(grdJG.Rows(r).Cells(5).Value) > 0 AndAlso CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 Then
                                    grdJG.Rows(r).Visible = True
                                ElseIf CellToDouble(grdJG.Rows(r).Cells(5).Value) - CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 Then
                                    grdJG.Rows(r).Visible = False
                                Else
                                    grdJG.Rows(r).Visible = False
                                End If
                            Next
                        End If
                    Else
                        Dim r As Integer
                        For r = 0 To grdJG.Rows.Count - 1
                            If CellToDouble(grdJG.Rows(r).Cells(5).Value) > 0 AndAlso CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 Then
                                grdJG.Rows(r).Visible = True
                            ElseIf CellToDouble(grdJG.Rows(r).Cells(5).Value) - CellToDouble(grdJG.Rows(r).Cells(7).Value) = 0 Then
                                grdJG.Rows(r).Visible = False
                            Else
                                grdJG.Rows(r).Visible = False
                            End If
                        Next
                    End If
                ' Shows every row of the selected work whatever its status; with no work selected
                ' every row is shown.
                Case "删除"
                    If Not node Is Nothing Then
                        If colData.Contains(node.Text) Then
                            Dim strElemIds As String() = CStr(colData(node.Text)).Split(";")
                            Dim r As Integer
                            For r = 0 To grdJG.Rows.Count - 1
                                Dim isFind As Boolean = False
                                For Each strElemId As String In strElemIds
                                    If CStr(grdJG.Rows(r).Cells(0).Value) = strElemId Then
                                        isFind = True
                                        Exit For
                                    End If
                                Next
                                If Not isFind Then
                                    grdJG.Rows(r).Visible = False
                                Else
                                    grdJG.Rows(r).Visible = True
                                End If
                            Next
                        End If
                    Else
                        Dim r As Integer
                        For r = 0 To grdJG.Rows.Count - 1
                            grdJG.Rows(r).Visible = True
                        Next
                    End If
                ' Shows only rows whose status column reads 无变化.
                Case "无变化"
                    If Not node Is Nothing Then
                        If colData.Contains(node.Text) Then
                            Dim strElemIds As String() = CStr(colData(node.Text)).Split(";")
                            Dim r As Integer
                            For r = 0 To grdJG.Rows.Count - 1
                                Dim isFind As Boolean = False
                                For Each strElemId As String In strElemIds
                                    If CStr(grdJG.Rows(r).Cells(0).Value) = strElemId Then
                                        isFind = True
                                        Exit For
                                    End If
                                Next
                                If Not isFind Then
                                    grdJG.Rows(r).Visible = False
                                ElseIf grdJG.Rows(r).Cells(8).Value IsNot Nothing AndAlso grdJG.Rows(r).Cells(8).Value = "无变化" Then
                                    grdJG.Rows(r).Visible = True
                                Else
                                    grdJG.Rows(r).Visible = False
                                End If
                            Next
                        End If
                    Else
                        Dim r As Integer
                        For r = 0 To grdJG.Rows.Count - 1
                            If grdJG.Rows(r).Cells(8).Value IsNot Nothing AndAlso grdJG.Rows(r).Cells(8).Value = "无变化" Then
                                grdJG.Rows(r).Visible = True
                            Else
                                grdJG.Rows(r).Visible = False
                            End If
                        Next
                    End If
                ' Any other choice hides every row, inside or outside the selected work.
                Case Else
                    If Not node Is Nothing Then
                        If colData.Contains(node.Text) Then
                            Dim strElemIds As String() = CStr(colData(node.Text)).Split(";")
                            Dim r As Integer
                            For r = 0 To grdJG.Rows.Count - 1
                                Dim isFind As Boolean = False
                                For Each strElemId As String In strElemIds
                                    If CStr(grdJG.Rows(r).Cells(0).Value) = strElemId Then
                                        isFind = True
                                        Exit For
                                    End If
                                Next
                                If isFind Then
                                    grdJG.Rows(r).Visible = False
                                Else
                                    grdJG.Rows(r).Visible = False
                                End If
                            Next
                        End If
                    Else
                        Dim r As Integer
                        For r = 0 To grdJG.Rows.Count - 1
                            grdJG.Rows(r).Visible = False
                        Next
                    End If
            End Select

        End If
    End Sub

    '开始对比
    Private Sub btn_Check_Click(sender As Object, e As EventArgs) Handles btn_Check.Click

        ' Starts from an empty grid; setting cboxSelect to its eighth item may fire the filter
        ' handler, which then finds no rows.
        grdJG.Rows.Clear()
        cboxSelect.Text = cboxSelect.Items(7)

        ' Both paths are required before anything is read, even though either file may turn out to
        ' hold no rows.
        If pathDbBefore Is Nothing OrElse pathDbBefore.Length = 0 OrElse pathDBAfter Is Nothing OrElse pathDBAfter.Length = 0 Then
            MsgBox("请选择要对比的文件", vbInformation + vbOKOnly, "提示")
            Exit Sub
        End If

        ProgressBar1.Visible = True
        ProgressBar1.Enabled = True
        ProgressBar1.Value = 0

        Dim dValue = CDbl(num)


        '准备之前的计算结果数据
        Dim colDataBefore As New Collection
        If pathDbBefore IsNot Nothing AndAlso pathDbBefore.Length > 0 Then
            ' Any failure while opening, querying or building the collection closes the
            ' connection, hides the bar and leaves the method with a message, so no partial
            ' comparison is shown.
            Dim use_sqlconn As New SqlCeConnection("Data Source=" & pathDbBefore & ";Max Database Size=2500;")
            Try
            use_sqlconn.Open()
            Dim MyCmd As SqlCeDataAdapter
            Dim strSql As String = ""

            strSql = "select * from JSRunInf where ISTJSJ = 1"
            MyCmd = New SqlCeDataAdapter(strSql, use_sqlconn)
            Dim dtZs As New DataTable
            MyCmd.Fill(dtZs)
            If dtZs.Rows.Count > 0 Then
                ' Shows the FORMULA of the first JSRunInf row with ISTJSJ = 1, so the settings
                ' behind both results can be read next to the grid.
                txtFormerFormula.Text = CStr(dtZs.Rows(0)("FORMULA"))
            End If

            ' Both files are read with the same query chosen by isSWL, so rows being matched come
            ' from the same table.
            If isSWL Then
                strSql = "select * from JSJG where RwsVALUE <> 0 and RwsWorkInf like '%实物量%'"
            Else
                strSql = "select * from JSJG1 where rwswork<>'' and rwsform_index='0'"
            End If

            MyCmd = New SqlCeDataAdapter(strSql, use_sqlconn)
            Dim tempdata As New DataTable
            MyCmd.Fill(tempdata)
            ' Stops any running Timer1 animation so it does not move the bar while this loop sets
            ' it.
            Timer1.Enabled = False '中断计时器
            Dim strValue As Double = 1.0
            If tempdata.Rows.Count > 0 Then

                ProgressBar1.Maximum = tempdata.Rows.Count
                ' Each row is stored under a key of column 0 and column 6 joined as text, e.g.
                ' "1203" and "0" give "12030". A repeated key makes Add throw, which the catch
                ' reports as a read error and the comparison stops.
                For Each row As DataRow In tempdata.Rows
                    '创建一个反映项目的字符串数组
                    Dim Before_col As New Collection
                    ' Collection items are 1-based: item 1 is column 0 and item 7 is column 6.
                    ' Further down, item 6 (column 5, commented RwsVALUE) lands in rwsform_index
                    ' and item 7 (column 6) in rwsform_info.
                    Before_col.Add(row(0).ToString)    'rwsRowNo
                    Before_col.Add(row(1).ToString)    'rwsSortName
                    Before_col.Add(row(2).ToString)    'rwsObjectName
                    Before_col.Add(row(3).ToString)    'rwslx
                    Before_col.Add(row(4).ToString)    'rwswork_index
                    Before_col.Add(row(5).ToString)    'RwsVALUE
                    Before_col.Add(row(6).ToString)    'rwsform_index

                    '再定义一个Collection，其key为 rwsRowNo + rwsform_index
                    colDataBefore.Add(Before_col, CStr(row(0)) + CStr(row(6)))
                    If ProgressBar1.Value + strValue <= ProgressBar1.Maximum Then
                        ProgressBar1.Value += strValue
                    Else
                        ProgressBar1.Value = ProgressBar1.Maximum
                    End If
                    Application.DoEvents()

                Next
            End If

            use_sqlconn.Close()
            MyCmd.Dispose()
            tempdata.Dispose()
            Catch ex As Exception
                use_sqlconn.Close()
                ProgressBar1.Visible = False
                MsgBox("读取文件数据错误！", vbInformation + vbOKOnly, "提示")
                Exit Sub
            End Try
        End If
        '准备第二次的计算结果数据

        Dim colDataAfter As New Collection
        If pathDBAfter IsNot Nothing AndAlso pathDBAfter.Length > 0 Then
            ' This block has no explicit Open: Fill opens the closed connection itself and closes
            ' it again afterwards.
            Dim use_sqlconn As New SqlCeConnection("Data Source=" & pathDBAfter & ";Max Database Size=2500;")
            Try

            Dim MyCmd As SqlCeDataAdapter
            Dim strSql As String

            strSql = "select * from JSRunInf where ISTJSJ = 1"
            MyCmd = New SqlCeDataAdapter(strSql, use_sqlconn)
            Dim dtZs As New DataTable
            MyCmd.Fill(dtZs)
            If dtZs.Rows.Count > 0 Then
                txtLaterFormula.Text = CStr(dtZs.Rows(0)("FORMULA"))
            End If

            If isSWL Then
                strSql = "select * from JSJG where RwsVALUE <> 0 and RwsWorkInf like '%实物量%'"
            Else
                strSql = "select * from JSJG1 where rwswork<>'' and rwsform_index='0'"
            End If

            MyCmd = New SqlCeDataAdapter(strSql, use_sqlconn)
            Dim tempdata As New DataTable
            MyCmd.Fill(tempdata)

            Dim strValue As Double = 1.0
            If tempdata.Rows.Count > 0 Then
                ' Value carries over from the earlier file's loop; the clamp below keeps it within
                ' the new Maximum.
                ProgressBar1.Maximum = tempdata.Rows.Count
                For Each row As DataRow In tempdata.Rows
                    '创建一个反映项目的字符串数组
                    Dim After_col As New Collection
                    After_col.Add(row(0).ToString)    'rwsRowNo
                    After_col.Add(row(1).ToString)    'rwsSortName
                    After_col.Add(row(2).ToString)    'rwsObjectName
                    After_col.Add(row(3).ToString)    'rwslx
                    After_col.Add(row(4).ToString)    'rwswork_index
                    After_col.Add(row(5).ToString)    'RwsVALUE
                    After_col.Add(row(6).ToString)    'rwsform_index

                    '再定义一个Collection，其key为 rwsRowNo + rwsform_index
                    colDataAfter.Add(After_col, CStr(row(0)) + CStr(row(6)))
                    If ProgressBar1.Value + strValue <= ProgressBar1.Maximum Then
                        ProgressBar1.Value += strValue
                    Else
                        ProgressBar1.Value = ProgressBar1.Maximum
                    End If
                    Application.DoEvents()
                Next
            End If
            use_sqlconn.Close()
            MyCmd.Dispose()
            tempdata.Dispose()
            Catch ex As Exception
                use_sqlconn.Close()
                ProgressBar1.Visible = False
                MsgBox("读取文件数据错误！", vbInformation + vbOKOnly, "提示")
                Exit Sub
            End Try
        End If

        ' The comparison stops only when neither file yields rows.
        If colDataAfter.Count = 0 AndAlso colDataBefore.Count = 0 Then
            ProgressBar1.Value = ProgressBar1.Maximum
            ProgressBar1.Visible = False
            MsgBox("两个文件的计算结果数据都空", vbInformation + vbOKOnly, "提示")
            Exit Sub
        End If


        '判断扣量是新增还是删除
        '循环2个集合，再循环rwsRowNo+rwsform_index，从而获得不同状态的计算结果，存入到dataGridView（grdJG）中
        '2个文件【非空集合】的keys在另一个文件中存不存在，如果不存在，则可以确定是增加或者减少(即新增和删除)
        If colDataBefore.Count = 0 AndAlso colDataAfter.Count > 0 Then
            ' When nothing was read from the earlier file, every nonzero current row is added with
            ' the label "增量" and no earlier values.
            ProgressBar1.Maximum = colDataAfter.Count
            Dim strValue As Double = 1.0
            ' Current rows with value 0 are skipped here, as in the matched pass below.
            For Each items As Collection In colDataAfter
                Dim rwsRowNo = CStr(items(1))
                Dim rwsSortName = CStr(items(2))
                Dim rwsObjectName = CStr(items(3))
                Dim rwslx = CStr(items(4))
                Dim rwswork_index = CStr(items(5))
                Dim rwsform_index = CStr(items(6))
                Dim rwsform_info = CStr(items(7))

                '应该再加以不计入的扣量是0的
                If CDbl(rwsform_index) <> 0 Then
                    grdJG.Rows.Add(rwsRowNo, rwsSortName, rwsObjectName, rwslx, rwswork_index, rwsform_index, "", "", "增量")
                    If ProgressBar1.Value + strValue <= ProgressBar1.Maximum Then
                        ProgressBar1.Value += strValue
                    Else
                        ProgressBar1.Value = ProgressBar1.Maximum
                    End If
                    Application.DoEvents()
                End If
            Next
        Else
            ' Runs whenever the earlier file has rows. If the current file has none, the first
            ' loop adds nothing and every earlier row ends up as 删除.
            ProgressBar1.Maximum = colDataAfter.Count
            Dim strValue As Double = 1.0
            'colDataAfter
            For Each items As Collection In colDataAfter
                Dim rwsRowNo = CStr(items(1))
                Dim rwsSortName = CStr(items(2))
                Dim rwsObjectName = CStr(items(3))
                Dim rwslx = CStr(items(4))
                Dim rwswork_index = CStr(items(5))
                Dim rwsform_index = CStr(items(6))
                Dim rwsform_info = CStr(items(7))

                ' The key is rebuilt from rwsRowNo and rwsform_info, the same two columns used
                ' when the collections were filled.
                If (colDataBefore.Contains(rwsRowNo + rwsform_info) = False) Then
                    '如果一行的扣量是 0 就不要显示
                    If CDbl(rwsform_index) <> 0 Then
                        ' Unmatched current rows with value 0 are not listed; the earlier cells
                        ' stay blank.
                        grdJG.Rows.Add(rwsRowNo, rwsSortName, rwsObjectName, rwslx, rwswork_index, rwsform_index, "", "", "增量")
                        If ProgressBar1.Value + strValue <= ProgressBar1.Maximum Then
                            ProgressBar1.Value += strValue
                        Else
                            ProgressBar1.Value = ProgressBar1.Maximum
                        End If
                        Application.DoEvents()
                    End If
                Else
                    '取出colDataBefore的相对应的值，再对比，begin.
                    Dim itemOld As Collection = colDataBefore(rwsRowNo + rwsform_info)
                    Dim rwsRowNo_old = CStr(itemOld(1))
                    Dim rwsSortName_old = CStr(itemOld(2))
                    Dim rwsObjectName_old = CStr(itemOld(3))
                    Dim rwslx_old = CStr(itemOld(4))
                    Dim rwswork_index_old = CStr(itemOld(5))
                    Dim rwsform_index_old = CStr(itemOld(6))
                    Dim rwsform_info_old = CStr(itemOld(7))
                    ' A matched row is classified by its values: different gives 部分修改 (e.g. 12.5
                    ' now, 10 before), equal and below 0 gives 名称修改 (e.g. -3 and -3), equal and 0
                    ' or more gives 无变化. The work index columns are shown but not compared.
                    If (CDbl(rwsform_index) <> CDbl(rwsform_index_old)) Then
                        If (CDbl(rwsform_index) <> 0 OrElse CDbl(rwsform_index_old) <> 0) Then
                            grdJG.Rows.Add(rwsRowNo, rwsSortName, rwsObjectName, rwslx, rwswork_index, rwsform_index, rwswork_index_old, rwsform_index_old, "部分修改")
                            If ProgressBar1.Value + strValue <= ProgressBar1.Maximum Then
                                ProgressBar1.Value += strValue
                            Else
                                ProgressBar1.Value = ProgressBar1.Maximum
                            End If
                            Application.DoEvents()
                        End If
                    Else
                        If (CDbl(rwsform_index) < 0) Then
                            grdJG.Rows.Add(rwsRowNo, rwsSortName, rwsObjectName, rwslx, rwswork_index, rwsform_index, rwswork_index_old, rwsform_index_old, "名称修改")
                            If ProgressBar1.Value + strValue <= ProgressBar1.Maximum Then
                                ProgressBar1.Value += strValue
                            Else
                                ProgressBar1.Value = ProgressBar1.Maximum
                            End If
                            Application.DoEvents()
                        Else
                            grdJG.Rows.Add(rwsRowNo, rwsSortName, rwsObjectName, rwslx, rwswork_index, rwsform_index, rwswork_index_old, rwsform_index_old, "无变化")
                            If ProgressBar1.Value + strValue <= ProgressBar1.Maximum Then
                                ProgressBar1.Value += strValue
                            Else
                                ProgressBar1.Value = ProgressBar1.Maximum
                            End If
                            Application.DoEvents()
                        End If
                    End If
                    'end
                End If
            Next


            ' Second pass over the earlier rows adds only those missing from the current file, as
            ' 删除 with the current columns blank; rows with value 0 are kept here.
            ProgressBar1.Value = 0
            strValue = 1.0

            ProgressBar1.Maximum = colDataBefore.Count
            ProgressBar1.Show()
            '循环colDataBefore
            For Each items As Collection In colDataBefore
                Dim rwsRowNo = CStr(items(1))
                Dim rwsSortName = CStr(items(2))
                Dim rwsObjectName = CStr(items(3))
                Dim rwslx = CStr(items(4))
                Dim rwswork_index = CStr(items(5))
                Dim rwsform_index = CStr(items(6))
                Dim rwsform_info = CStr(items(7))

                If (colDataAfter.Contains(rwsRowNo + rwsform_info) = False) Then

                    grdJG.Rows.Add(rwsRowNo, rwsSortName, rwsObjectName, rwslx, "", "", rwswork_index, rwsform_index, "删除")
                    If ProgressBar1.Value + strValue <= ProgressBar1.Maximum Then
                        ProgressBar1.Value += strValue
                    Else
                        ProgressBar1.Value = ProgressBar1.Maximum
                    End If
                    Application.DoEvents()

                End If
            Next
        End If


        '-- 设置进度条100%
        ProgressBar1.Value = ProgressBar1.Maximum
        ProgressBar1.Visible = False
        ' Sorting on column 0 puts the rows of the same row number next to each other, whatever
        ' their status.
        grdJG.Sort(grdJG.Columns(0), ListSortDirection.Ascending)
        MsgBox("比较完成", vbInformation + vbOKOnly, "提示")
    End Sub

    '该WorkId下面的对象集中显示
    Private Sub tvData_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvData.NodeMouseClick

        Dim node As TreeNode = e.Node
        ' The root node stands for no work and is ignored; an element node is mapped to its work
        ' so the whole group is handled.
        If node Is Nothing OrElse node.Level = 0 Then
            Exit Sub
        End If

        If node IsNot Nothing AndAlso node.Level = 2 Then
            node = node.Parent
        End If

        Dim StrName As String = node.Text

        If colData.Count > 0 AndAlso colData.Contains(StrName) Then
            Dim elemIdSets As String = CStr(colData(StrName))
            If elemIdSets.Length = 0 Then
                Exit Sub
            End If
            Dim strIds As String() = elemIdSets.Split(";")
            Dim ids As New List(Of ElementId)
            Dim e1 As Element = Nothing
            ' Ids that no longer resolve in doc are left out of the selection list, but the full
            ' string array still goes to the zoom, which skips them, and to the grid filter, which
            ' matches them as text.
            For Each strId As String In strIds
                If strId Is Nothing OrElse strId.Length = 0 Then
                    Continue For
                End If
                e1 = doc.GetElement(New ElementId(CInt(strId)))
                If e1 Is Nothing OrElse e1.Id.IntegerValue = -1 Then
                    Continue For
                End If
                ids.Add(e1.Id)
            Next

            '定义功能，延迟执行
            ShowElementsCenterAndHighlight(uiDoc, strIds)
            uiDoc.Selection.SetElementIds(ids)

            FilterResult(strIds)

        End If
    End Sub

    '显示该组构件ID
    Public Sub ShowElementsCenterAndHighlight(ByVal uiDoc As UIDocument, strIds As String())
        ' Zooms the open view of the active view onto the combined bounding box of the given
        ' elements, padded on every axis.
        If strIds Is Nothing OrElse strIds.Length = 0 Then
            Exit Sub
        End If

        ' With a schedule active the user is told to open a view with the element instead, and
        ' each of the listed dialog results skips to EndMethod without zooming.
        If TypeOf uiDoc.ActiveView Is ViewSchedule Then
            Dim taskDialog As New TaskDialog("提示")
            taskDialog.MainInstruction = "该视图为明细表，请打开该构件所在的视图后再操作!"
            taskDialog.CommonButtons = TaskDialogCommonButtons.Ok
            taskDialog.TitleAutoPrefix = False

            Dim res As TaskDialogResult = taskDialog.Show()

            If res = TaskDialogResult.Yes OrElse res = TaskDialogResult.No OrElse res = TaskDialogResult.Ok _
                OrElse res = TaskDialogResult.Cancel OrElse res = TaskDialogResult.Close Then
                GoTo EndMethod
            End If
        End If

        Try
            Dim doc As Autodesk.Revit.DB.Document = uiDoc.Document
            Dim uiViews As IList(Of UIView) = uiDoc.GetOpenUIViews()
            If uiViews Is Nothing OrElse uiViews.Count = 0 Then
                Exit Sub
            End If

            Dim increment As New Autodesk.Revit.DB.XYZ(5, 5, 5)
            ' The open view that shows the active view is zoomed.
            Dim uiView As UIView = uiViews(0)
            For Each openView As UIView In uiViews
                If openView.ViewId.Equals(doc.ActiveView.Id) Then
                    uiView = openView
                    Exit For
                End If
            Next
            Dim unionBoundingBox As New Autodesk.Revit.DB.BoundingBoxXYZ

            ' Start values lie beyond the expected coordinates, so the first bounding box replaces
            ' them; if no element has a box in the active view they are kept as they are.
            Dim Max_X As Double = -2147483648
            Dim Max_Y As Double = -2147483648
            Dim Max_Z As Double = -2147483648

            Dim Min_X As Double = 2147483647
            Dim Min_Y As Double = 2147483647
            Dim Min_Z As Double = 2147483647
            Dim element As Autodesk.Revit.DB.Element = Nothing
            Dim boundingBox As Autodesk.Revit.DB.BoundingBoxXYZ = Nothing
            For Each strId As String In strIds
                If strId Is Nothing OrElse strId.Length = 0 Then
                    Continue For
                End If
                element = doc.GetElement(New Autodesk.Revit.DB.ElementId(CInt(strId)))
                If element Is Nothing OrElse element.Id.IntegerValue = -1 Then
                    Continue For
                End If
                ' get_BoundingBox with the active view gives the box as seen in that view; Nothing
                ' means the element has no box there and it stays out of the union.
                boundingBox = element.get_BoundingBox(doc.ActiveView)
                If boundingBox IsNot Nothing Then
                    Max_X = Math.Max(Max_X, boundingBox.Max.X)
                    Max_Y = Math.Max(Max_Y, boundingBox.Max.Y)
                    Max_Z = Math.Max(Max_Z, boundingBox.Max.Z)
                    Min_X = Math.Min(Min_X, boundingBox.Min.X)
                    Min_Y = Math.Min(Min_Y, boundingBox.Min.Y)
                    Min_Z = Math.Min(Min_Z, boundingBox.Min.Z)
                End If
            Next
            unionBoundingBox.Max = New Autodesk.Revit.DB.XYZ(Max_X, Max_Y, Max_Z)
            unionBoundingBox.Min = New Autodesk.Revit.DB.XYZ(Min_X, Min_Y, Min_Z)
            If unionBoundingBox Is Nothing Then
                Exit Sub
            End If
            ' Pads by 5 feet, Revit's internal unit, on each axis; e.g. a box from (0,0,0) to
            ' (10,4,3) becomes (-5,-5,-5) to (15,9,8).
            unionBoundingBox.Min -= increment
            unionBoundingBox.Max += increment
            uiView.ZoomAndCenterRectangle(unionBoundingBox.Min, unionBoundingBox.Max)
        Catch ex As Exception
            ' Any failure while collecting boxes or zooming ends in the message from
            ' Prompt.ShowComponentDeletedMessage.
            Dim pro As New Prompt
            pro.ShowComponentDeletedMessage()
        End Try

EndMethod:
        Exit Sub
    End Sub

    '隐藏除相同构件ID以外的其他行，并将数值不相同的行标记,对表格进行过滤排列
    Public Sub FilterResult(strIds As String())

        ' With no ids the grid is left as it is.
        If strIds Is Nothing OrElse strIds.Length = 0 Then
            Exit Sub
        End If

        If grdJG.RowCount > 0 Then
            For i As Integer = 0 To grdJG.Rows.Count - 1
                Dim isFind As Boolean = False
                For Each strId As String In strIds
                    ' Column 0 is compared with each id; a match shows the row and anything else
                    ' hides it, whatever a status filter did before.
                    If grdJG.Rows(i).Cells(0).Value = strId Then
                        isFind = True
                        Exit For
                    End If
                Next

                If isFind Then
                    grdJG.Rows(i).Visible = True
                Else
                    grdJG.Rows(i).Visible = False
                End If

                '增加颜色区分
                If (grdJG.Rows(i).Cells(5).Value <> grdJG.Rows(i).Cells(7).Value) Then
                    ' Rows whose current value (column 5) and earlier value (column 7) differ,
                    ' including 增量 and 删除 rows with one side blank, get a light blue background.
                    ' The color is only ever set, so it stays on a row until the grid is cleared.
                    grdJG.Rows(i).DefaultCellStyle.BackColor = System.Drawing.Color.LightBlue
                End If
            Next
        End If
    End Sub

    Private Sub tvData_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvData.AfterSelect
        ' Remembered for cboxSelect, which narrows its filter to this node's work.
        selctedNode = e.Node
    End Sub
End Class
