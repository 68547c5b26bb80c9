' Maintains the public list (pub_qdk) and its quota rows (pub_dek) from a Windows form: importing
' lists from Excel, renumbering list codes, copying, cutting and pasting quota rows, and exporting
' lists with their quotas to an .xls file. The rows selected in grdZDY, grdQD and grdDE supply the
' ids and codes each action uses. Most actions end with LoadPub_qdk or LoadPub_dek so the grids
' show the new database state. Renumbering runs from BtnReset_Click through Order_qd_nos into
' Uptedate_qd_no, which rewrites a code in every table that refers to it. Cut and paste share the
' form fields cutQdNo, cutdeNo and isdeCut: Btncutde_Click sets them and Btnpasede_Click consumes
' them.
Imports SqlDB
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.Util
Imports SolvoTixLib
Imports ComponentLib
Imports CadLib
Imports SolvoTixLib.ProessItem
Imports SolvoTixLib.model
Imports SolvoTixLib.ExcelHelper
Imports SolvoTixLib.BorderLineHelper
Imports SolvoTixLib.HSSFRowED


Partial Public Class ListEidt
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' 加载反馈工程项目清单数据
    ''' </summary>
    Private Sub BtnfbLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnfbLoad.Click

        '清单和定额匹配之
        If Me.grdZDY.CurrentRow Is Nothing Then
            Return

        End If
        ' The dialog does the import itself; fbId comes from the first cell of the selected grdZDY
        ' row, and isCS = 0 marks ordinary items, while the twin handler BtncsLoad_Click passes 1.
        Dim dlg As New LoadExcelDlg
        dlg.fbId = CInt(Me.grdZDY.CurrentRow.Cells(0).Value)
        dlg.isCS = 0
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        ' Both grids are reloaded only when the dialog returns OK; a cancelled import leaves them
        ' as they were.
        LoadPub_qdk()
        LoadPub_dek()

    End Sub
    ''' <summary>
    ''' 加载措施项目清单数据
    ''' </summary>
    Private Sub BtncsLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtncsLoad.Click
        '清单和定额匹配之
        If Me.grdZDY.CurrentRow Is Nothing Then
            Return

        End If
        Dim dlg As New LoadExcelDlg
        dlg.fbId = CInt(Me.grdZDY.CurrentRow.Cells(0).Value)
        ' This flag is the only difference from BtnfbLoad_Click.
        dlg.isCS = 1
        If dlg.ShowDialog() <> Windows.Forms.DialogResult.OK Then
            Return
        End If
        LoadPub_qdk()
        LoadPub_dek()
    End Sub

    ''' <summary>
    ''' Renumbers list codes so that, within each group sharing a prefix, the three-digit suffixes
    ''' run 001, 002, 003 with no gaps. Each changed code is renamed everywhere through
    ''' Uptedate_qd_no, and the list is then reloaded.
    ''' </summary>
    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnReset.Click
        '重排序
        Dim sql As String
        Dim dsTmp As DataSet = Nothing
        Dim orderid As Integer
        Dim pre As String
        Dim hpre As String
        Dim qdno As String


        Dim qdnoPres As List(Of qd_no_pre)
        Dim ck As Collection
        Dim cks As Collection
        ' Reads every pub_qdk row with no filter, so measure and non-measure items are processed
        ' in one pass.
        sql = "select qd_no,is_cs from pub_qdk "
        PubModule.g_db.SqlParameters.Clear()
        If Not PubModule.g_db.QueryInterfacePara(sql, dsTmp, "查询清单出错") Then
            Return
        End If
        If dsTmp IsNot Nothing Then
            If dsTmp.Tables(0).Rows.Count = 0 Then
                Return
            End If
            ck = New Collection
            cks = New Collection
            For i As Integer = 0 To dsTmp.Tables(0).Rows.Count - 1
                qdno = CStr(dsTmp.Tables(0).Rows(i).Item("qd_no"))
                orderid = CInt(dsTmp.Tables(0).Rows(i).Item("is_cs"))
                ' Each qd_no must be at least three characters long and end in three characters
                ' CInt can read; for example "010101005" gives pre "010101" and hpre 5.
                pre = qdno.Substring(0, qdno.Length - 3)
                hpre = qdno.Substring(qdno.Length - 3)
                Dim onePre As New qd_no_pre
                onePre.qdno = qdno
                onePre.is_cs = orderid
                onePre.pre = pre
                onePre.hpre = CInt(hpre)
                ' ck maps each prefix to a Collection of its entries. Grouping uses the prefix
                ' only, so items with different is_cs but the same prefix share one numbering.
                If ck.Contains(pre) Then
                    CType(ck(pre), Collection).Add(onePre)
                Else
                    cks = New Collection
                    cks.Add(onePre)
                    ck.Add(cks, pre)
                End If
            Next
            For i As Integer = 1 To ck.Count
                cks = ck.Item(i)
                If cks Is Nothing OrElse cks.Count = 0 Then
                    Continue For
                End If
                ' The group is copied into an array because Order_qd_nos sorts an array in place.
                Dim arr(cks.Count - 1) As qd_no_pre
                For i2 As Integer = 1 To cks.Count
                    arr(i2 - 1) = cks.Item(i2)
                Next

                Order_qd_nos(arr)
                '在此只检查
                For i2 As Integer = 0 To arr.Length - 1
                    ' After sorting, position i2 should hold suffix i2+1, and any mismatch is
                    ' renamed; suffixes 1, 3, 7 keep 001 and become 002 and 003. Walking upward
                    ' matters: with distinct suffixes of at least 1, the target is either free or
                    ' held by an entry already renamed, so an update never lands on a code still
                    ' in use.
                    If arr(i2).hpre <> i2 + 1 Then
                        pre = CStr(i2 + 1)
                        ' Left-pads to three digits: 7 gives "007" and 42 gives "042"; 100 and
                        ' above are used unchanged.
                        If CInt(pre) < 10 Then
                            pre = "00" & pre
                        ElseIf CInt(pre) < 100 Then
                            pre = "0" & pre
                        End If
                        Uptedate_qd_no(arr(i2).qdno, arr(i2).pre & pre, arr(i2).is_cs)
                    End If
                Next

            Next
            ' The grid is refreshed only when the query returned at least one row.
            dsTmp.Dispose()
            dsTmp = Nothing
            LoadPub_qdk()
        End If
    End Sub
    ''' <summary>
    ''' 清单顺序调整
    ''' </summary>
    ''' <param name="qdnos">待排序清单号数组</param>
    Private Sub Order_qd_nos(ByRef qdnos As qd_no_pre())
        Dim tmp As qd_no_pre
        If qdnos Is Nothing Then
            Return
        End If
        If qdnos.Length <= 1 Then
            Return
        End If
        ' Exchange sort: each slot is compared with every later one and swapped whenever the later
        ' hpre is smaller, so each pass fixes the smallest remaining suffix and the array ends in
        ' ascending order. Because qd_no_pre is a Structure, each swap moves a copy of the whole
        ' entry.
        For i As Integer = 0 To qdnos.Length - 2
            For j As Integer = i + 1 To qdnos.Length - 1
                If qdnos(i).hpre > qdnos(j).hpre Then
                    tmp = qdnos(i)
                    qdnos(i) = qdnos(j)
                    qdnos(j) = tmp
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' 将源清单编号更新为目标清单编号
    ''' </summary>
    ''' <param name="src_qdno">源清单编号</param>
    ''' <param name="dist_qdno">目标清单编号</param>
    ''' <param name="is_cs">是否措施项目</param>
    Private Sub Uptedate_qd_no(ByVal src_qdno As String, ByVal dist_qdno As String, ByVal is_cs As Integer)

        ' Renames one list code in the list table, its feature rows and its quota rows, then in
        ' the detail and formula tables. Every statement refills the shared parameter list in
        ' positional order, new value first and old value second, to match the two ? markers. It
        ' returns at the first failed statement, so tables already updated keep the new code and
        ' the remaining ones keep the old one.
        Dim sql As String
        '1 清单库
        sql = "Update pub_qdk set qd_no=? where qd_no=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(dist_qdno)
        PubModule.g_db.SqlParameters.Add(src_qdno)
        If Not PubModule.g_db.ExecSQLPara(sql, True, "更新公共构件图形参数出错！", CommandType.Text) Then
            Return
        End If

        '2 sys_qd_xmtz2
        sql = "update sys_qd_xmtz2 set fx_no=? where fx_no=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(dist_qdno)
        PubModule.g_db.SqlParameters.Add(src_qdno)
        If Not PubModule.g_db.ExecSQLPara(sql, True, "更新公共构件图形参数出错！", CommandType.Text) Then
            Return
        End If
        '3 pub_dek
        sql = "update pub_dek set fx_no=? where fx_no=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(dist_qdno)
        PubModule.g_db.SqlParameters.Add(src_qdno)
        If Not PubModule.g_db.ExecSQLPara(sql, True, "更新公共构件图形参数出错！", CommandType.Text) Then
            Return
        End If
        ' Non-measure items are referenced directly by qd_no with property '清单'; measure items are
        ' referenced as a parent through parent_id and parent_qd_no.
        If is_cs = 0 Then
            '4 项目特征，
            sql = "update pub_cpt_item_detail set qd_no =? where qd_no=? and property='清单'"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(dist_qdno)
            PubModule.g_db.SqlParameters.Add(src_qdno)
            If Not PubModule.g_db.ExecSQLPara(sql, True, "更新公共构件图形参数出错！", CommandType.Text) Then
                Return
            End If
            '5 计算式
            sql = "update pub_cpt_formula set qd_no =? where qd_no=? and property='清单'"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(dist_qdno)
            PubModule.g_db.SqlParameters.Add(src_qdno)
            If Not PubModule.g_db.ExecSQLPara(sql, True, "更新公共构件图形参数出错！", CommandType.Text) Then
                Return
            End If
        Else
            '4 pub_cpt_item_detail 根据项目特征章查找之
            sql = "update pub_cpt_item_detail set parent_id =? where parent_id=? "
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(dist_qdno)
            PubModule.g_db.SqlParameters.Add(src_qdno)
            If Not PubModule.g_db.ExecSQLPara(sql, True, "更新公共构件图形参数出错！", CommandType.Text) Then
                Return
            End If
            '5 计算式
            sql = "update pub_cpt_formula set parent_qd_no =? where parent_qd_no=? "
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(dist_qdno)
            PubModule.g_db.SqlParameters.Add(src_qdno)
            If Not PubModule.g_db.ExecSQLPara(sql, True, "更新公共构件图形参数出错！", CommandType.Text) Then
                Return
            End If
        End If

    End Sub

    Private Sub Btnqdde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnqdde.Click

        Dim pubQddlg As New qddeEnterDlg()
        ' LoadZyk and LoadChapter run only when the entry dialog is confirmed with OK.
        If pubQddlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            LoadZyk()
            LoadChapter()
        End If
    End Sub

    ''' <summary>
    ''' Duplicates the selected quota under the same list item so that it sits directly after the
    ''' original. grdQD must also have a current row, because its third cell supplies the list code.
    ''' </summary>
    Private Sub Btncopybde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btncopybde.Click
        '复制定额
        If Me.grdDE.CurrentRow Is Nothing Then
            Return
        End If
        Dim cce As Integer = Me.grdDE.CurrentCell.ColumnIndex
        Dim de_rowID As Integer = Me.grdDE.CurrentRow.Index
        Dim qd_rowID As Integer = Me.grdQD.CurrentRow.Index

        Dim deno As String = ""
        Dim no_after As String
        ' ckc is the source quota's order id from the first cell. UpdatePub_dekOrderid is called
        ' with it before the copy is written with order id ckc + 1.
        Dim ckc As Integer = CInt(Me.grdDE.CurrentRow.Cells(0).Value)
        UpdatePub_dekOrderid(CStr(Me.grdQD.CurrentRow.Cells(2).Value), ckc) '定额库重排序
        ' A code that contains 'T' anywhere is treated as a sub-quota: its last three characters
        ' are dropped to get the parent code. Otherwise the full code is the parent.
        ' CustomNextde_no then supplies the suffix appended to the parent for the new code.
        Dim arr() As String = CStr(grdDE.CurrentRow.Cells(2).Value).Split(New Char() {Char.Parse("T")})
        If arr.Length > 1 Then
            deno = CStr(Me.grdDE.CurrentRow.Cells(2).Value).Substring(0, CStr(Me.grdDE.CurrentRow.Cells(2).Value).Length - 3)   '母定额号
        Else
            deno = CStr(Me.grdDE.CurrentRow.Cells(2).Value)
        End If
        Dim preAfter As String
        preAfter = CustomNextde_no(deno, CStr(Me.grdQD.CurrentRow.Cells(2).Value))
        no_after = deno & preAfter
        Copypubde(CStr(Me.grdDE.CurrentRow.Cells(2).Value), deno & preAfter, CStr(Me.grdQD.CurrentRow.Cells(2).Value), ckc + 1)   '定额信息

        ' Selection is restored after the reload: the list row by its saved index, and the quota
        ' row one below the original, where the copy with ckc + 1 is expected.
        Me.grdQD.CurrentCell = Me.grdQD.Rows(qd_rowID).Cells(1)
        LoadPub_dek()
        Me.grdDE.CurrentCell = Me.grdDE.Rows(de_rowID + 1).Cells(cce)
        LoadSys_qd_xmtz2()
    End Sub

    Private Sub Btncutde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btncutde.Click
        If Me.grdDE.CurrentCell Is Nothing Then
            Return
        End If

        ' Cutting only records the list code and quota code of the current rows and sets isdeCut
        ' so that paste will act. Nothing in the database changes until Btnpasede_Click runs.
        Dim rowId As Integer = Me.grdQD.CurrentRow.Index
        cutQdNo = CStr(Me.grdQD.CurrentRow.Cells(2).Value)
        cutdeNo = CStr(Me.grdDE.CurrentRow.Cells(2).Value)
        isdeCut = True
    End Sub

    ''' <summary>
    ''' Moves the quota recorded by the last cut to the selected list item and inserts it after the
    ''' selected quota row.
    ''' </summary>
    Private Sub Btnpasede_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btnpasede.Click

        ' In calculation mode 0 a selected list row is required. In other modes a missing row is
        ' created below by InsertDEModeQD.
        If Me.GetProInfoCaleMode = 0 And Me.grdQD.CurrentRow Is Nothing Then
            Return
        End If
        Dim de_id As Integer
        Dim qd_rowid As Integer
        Dim de_rowid As Integer
        ' With no quota selected, de_rowid is -1, so the insert position de_rowid + 1 becomes 0,
        ' the top of the list.
        If Me.grdDE.CurrentRow Is Nothing Then
            de_id = 1
            de_rowid = -1
        Else
            de_id = CInt(Me.grdDE.CurrentRow.Cells(0).Value)
            de_rowid = Me.grdDE.CurrentRow.Index
        End If
        If Not Me.isdeCut Then
            Return
        End If
        ' After InsertDEModeQD, the new list row is taken as row 0 and the insert position moves
        ' down by one.
        If Me.grdQD.CurrentRow Is Nothing Then
            InsertDEModeQD()
            qd_rowid = 0
            de_rowid += 1
        Else
            qd_rowid = Me.grdQD.CurrentRow.Index
        End If

        Dim dsTmp As DataSet = Nothing
        '1直接插入
        Dim sql As String = "select * from pub_dek where de_no=? "
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(cutdeNo)
        If Not PubModule.g_db.QueryInterfacePara(sql, dsTmp, "查询公共清单库出错！") Then
            Return
        End If

        If dsTmp IsNot Nothing Then
            If dsTmp.Tables(0).Rows.Count = 0 Then
                Return
            End If
            ' fx_no is the list that currently owns the cut quota. If it already equals the
            ' selected list, nothing is moved, but the cut flag is still cleared below.
            Dim oldQdNo As String = CStr(dsTmp.Tables(0).Rows(0).Item("fx_no"))
            If CStr(Me.grdQD.CurrentRow.Cells(2).Value) <> oldQdNo Then
                ' The steps run in this order: close the gap at the quota's old orderid in
                ' cutQdNo, open a slot at de_rowid + 1 in the target list, then reassign the
                ' quota. If the reassignment fails, the method returns with isdeCut still set.
                UPdatePub_dekOrderiDel(cutQdNo, CInt(dsTmp.Tables(0).Rows(0).Item("orderid")))
                UPdatePub_dekOrderiadd(CStr(Me.grdQD.CurrentRow.Cells(2).Value), de_rowid + 1)
                If Not UpdatePub_dek(CStr(Me.grdQD.CurrentRow.Cells(2).Value), cutdeNo, de_rowid + 1, cutQdNo) Then
                    Return
                End If
            End If
            Me.isdeCut = False
            LoadPub_qdk()
            LoadPub_dek()
            Me.grdQD.CurrentCell = grdQD.Rows(qd_rowid).Cells(2)
            ' Math.Max puts the -1 "no quota selected" case on row 0.
            Me.grdDE.CurrentCell = grdDE.Rows(Math.Max(de_rowid, 0)).Cells(2)
        End If
    End Sub

    Private Sub BtnResetde_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnResetde.Click
        LoadPub_dek()
    End Sub
    ''' <summary>
    ''' Exports the list items of the selected grdZDY entry for the active tab, whose index is used
    ''' as is_cs. Each list item gets one row, followed by one row for each of its quotas.
    ''' </summary>
    Private Sub ExtenQDDE()

        Dim fileDlg As New SaveFileDialog
        fileDlg.Filter = "计算式(*.xls)|*.xls"
        fileDlg.DefaultExt = "xls"
        fileDlg.Title = "导出Excel"
        fileDlg.FileName = "清单定额"

        If fileDlg.ShowDialog() = DialogResult.Cancel Then
            Return
        End If
        Dim path As String = fileDlg.FileName
        Dim workbook As New HSSFWorkbook()
        Dim sheet As HSSFSheet = workbook.CreateSheet("列表1")

        ExcelHeadM(workbook, sheet, "清单定额")
        Dim sql As String
        ' Rows 0 to 2 hold the title, note and headers written by ExcelHeadM, so data starts at
        ' row 3.
        Dim rowIndex As Integer = 3
        Dim isCs As Integer
        Dim pid As Integer
        isCs = Me.TabCtr.SelectedIndex
        pid = CInt(Me.grdZDY.CurrentRow.Cells(0).Value)
        '查询项目特征信息model
        sql = "select qd_no,qd_na,dw from pub_qdk a where pid=? and is_cs=?"
        PubModule.g_db.SqlParameters.Clear()
        PubModule.g_db.SqlParameters.Add(pid)
        PubModule.g_db.SqlParameters.Add(isCs)
        Dim dsTmp As DataSet = Nothing
        PubModule.g_db.QueryInterfacePara(sql, dsTmp, "")
        '定额数
        Dim deNums As Integer = 0
        ' qd_i numbers the list rows 1, 2, 3. de_i restarts for each item, so its quota rows read
        ' 2.1, 2.2 and so on under item 2.
        Dim qd_i As Integer = 0
        Dim de_i As Integer = 0
        For i As Integer = 0 To dsTmp.Tables(0).Rows.Count - 1
            qd_i += 1
            de_i = 0
            Dim row1 As HSSFRow = sheet.CreateRow(rowIndex)
            rowIndex += 1

            Dim dsChap As DataSet = Nothing
            sql = "select * from sys_qd_xmtz2 where fx_no=?"
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(dsTmp.Tables(0).Rows(i).Item("qd_no"))
            PubModule.g_db.QueryInterfacePara(sql, dsChap, "")
            Dim detail_first As String = ""
            For ic As Integer = 0 To dsChap.Tables(0).Rows.Count - 1

                ' Each feature becomes "name:content" followed by two spaces and a line feed, so
                ' the cell holds one feature per line.
                detail_first &= dsChap.Tables(0).Rows(ic).Item("tz_na").ToString() & ":" & dsChap.Tables(0).Rows(ic).Item("tz_nr").ToString & "  " & Chr(10)
            Next
            '序号
            Dim cell1 As HSSFCell = row1.CreateCell(0)
            cell1.SetCellValue(qd_i)

            Dim str1 As String = dsTmp.Tables(0).Rows(i).Item("qd_no")
            cell1 = row1.CreateCell(1)
            cell1.SetCellValue(str1)
            '名称
            str1 = dsTmp.Tables(0).Rows(i).Item("qd_na")
            cell1 = row1.CreateCell(2)
            cell1.SetCellValue(str1)
            '单位
            str1 = dsTmp.Tables(0).Rows(i).Item("dw")
            cell1 = row1.CreateCell(3)
            cell1.SetCellValue(str1)
            '项目特征
            cell1 = row1.CreateCell(4)
            cell1.SetCellValue(detail_first)

            sql = "select * from pub_dek where fx_no=?"
            dsChap = Nothing
            PubModule.g_db.SqlParameters.Clear()
            PubModule.g_db.SqlParameters.Add(dsTmp.Tables(0).Rows(i).Item("qd_no"))
            PubModule.g_db.QueryInterfacePara(sql, dsChap, "")

            For jj As Integer = 0 To dsChap.Tables(0).Rows.Count - 1
                de_i += 1
                row1 = sheet.CreateRow(rowIndex)
                rowIndex += 1
                '序号
                cell1 = row1.CreateCell(0)
                cell1.SetCellValue(qd_i.ToString() & "." & de_i.ToString())

                str1 = dsChap.Tables(0).Rows(jj).Item("de_no")
                cell1 = row1.CreateCell(1)
                cell1.SetCellValue(str1)
                '名称
                str1 = dsChap.Tables(0).Rows(jj).Item("de_na")
                cell1 = row1.CreateCell(2)
                cell1.SetCellValue(str1)
                '单位
                str1 = dsChap.Tables(0).Rows(jj).Item("de_dw")
                cell1 = row1.CreateCell(3)
                cell1.SetCellValue(str1)
                '项目特征
                cell1 = row1.CreateCell(4)
                ' Quota rows get an empty feature cell so that all five columns are filled.
                cell1.SetCellValue("")

            Next

        Next

        Try
            ' FileMode.Create overwrites an existing file. An IOException, such as when the file
            ' is open in another program, shows a message and ends the export.
            Dim book As New FileStream(path, FileMode.Create)
            workbook.Write(book)
            book.Close()
            book.Dispose()
            book = Nothing
        Catch ex As IOException
            MsgBox("此文件已打开，请关闭后在导出", MsgBoxStyle.Information, "导出EXECl文件")
            Return
        End Try

        workbook.Dispose()
        workbook = Nothing
        sheet = Nothing
        MsgBox("导出报表成功")
    End Sub

    ''' <summary>
    ''' 导出为Excel标题栏
    ''' </summary>
    ''' <param name="headStr">标题内容</param>
    Protected Sub ExcelHeadM(ByVal workbook As HSSFWorkbook, ByVal curSheet As HSSFSheet, ByVal headStr As String)
        '不显示网格
        curSheet.DisplayGridlines = False

        ' Builds the fixed top of the sheet: row 0 is a 16-point bold title centred across the
        ' selection, row 1 is an empty 8-point note cell, and row 2 holds five bordered bold
        ' headers matching the columns ExtenQDDE fills.
        Dim headFont As HSSFFont = workbook.CreateFont
        headFont.FontHeightInPoints = 16  '16号字体
        headFont.Boldweight = FontBoldWeight.BOLD
        Dim headStyle As HSSFCellStyle = workbook.CreateCellStyle
        headStyle.SetFont(headFont)
        headStyle.Alignment = HorizontalAlignment.CenterSelection
        headStyle.VerticalAlignment = VerticalAlignment.CENTER
        headStyle.WrapText = True
        Dim headrow As HSSFRow = curSheet.CreateRow(0)
        headrow.HeightInPoints = 20  '800缇=20point  每行高度
        Dim headcell As HSSFCell
        headcell = headrow.CreateCell(0)
        headcell.SetCellValue(headStr)
        headcell.CellStyle = headStyle

        Dim tipFont As HSSFFont = workbook.CreateFont
        tipFont.FontHeightInPoints = 8 '8号字体
        tipFont.Boldweight = FontBoldWeight.BOLD
        Dim tipStyle As HSSFCellStyle = workbook.CreateCellStyle
        tipStyle.SetFont(tipFont)
        tipStyle.Alignment = HorizontalAlignment.LEFT
        tipStyle.VerticalAlignment = VerticalAlignment.CENTER
        tipStyle.WrapText = True
        '附带的说明字体
        headrow = curSheet.CreateRow(1)
        headrow.HeightInPoints = 20
        headcell = headrow.CreateCell(0)
        headcell.CellStyle = tipStyle

        '构建列头
        curSheet.SetColumnWidth(0, 1536)
        ' Column widths, including column 0's, are in 1/256 of a character: 1536 is 6 characters,
        ' 5120 is 20 and 2560 is 10.
        curSheet.SetColumnWidth(1, 5120)
        curSheet.SetColumnWidth(2, 5120)
        curSheet.SetColumnWidth(3, 1536)
        curSheet.SetColumnWidth(4, 2560)

        Dim FieldFont As HSSFFont = workbook.CreateFont
        FieldFont.FontHeightInPoints = 11
        FieldFont.Boldweight = FontBoldWeight.BOLD
        Dim FieldStyle As HSSFCellStyle = workbook.CreateCellStyle
        FieldStyle.SetFont(FieldFont)
        FieldStyle.Alignment = HorizontalAlignment.CENTER
        '所有边框
        FieldStyle.BorderLeft = NPOI.SS.UserModel.BorderStyle.Thin
        FieldStyle.BorderRight = NPOI.SS.UserModel.BorderStyle.Thin
        FieldStyle.BorderTop = NPOI.SS.UserModel.BorderStyle.Thin
        FieldStyle.BorderBottom = NPOI.SS.UserModel.BorderStyle.Thin
        FieldStyle.WrapText = True

        Dim FieldRow As HSSFRow = curSheet.CreateRow(2)
        Dim FieldCell As HSSFCell

        FieldCell = FieldRow.CreateCell(0)
        FieldCell.SetCellValue("序号")
        FieldCell.CellStyle = FieldStyle

        FieldCell = FieldRow.CreateCell(1)
        FieldCell.SetCellValue("编码")
        FieldCell.CellStyle = FieldStyle

        FieldCell = FieldRow.CreateCell(2)
        FieldCell.SetCellValue("项目名称/构件位置")
        FieldCell.CellStyle = FieldStyle

        FieldCell = FieldRow.CreateCell(3)
        FieldCell.SetCellValue("单位")
        FieldCell.CellStyle = FieldStyle

        FieldCell = FieldRow.CreateCell(4)
        FieldCell.SetCellValue("项目特征")
        FieldCell.CellStyle = FieldStyle

        ' Rows 0 to 2 and columns 0 to 4 repeat on every printed page. They are set on the
        ' workbook's first sheet, which is curSheet when the call comes from ExtenQDDE.
        workbook.GetSheetAt(0).RepeatingRows = New NPOI.SS.Util.CellRangeAddress(0, 2, -1, -1)
        workbook.GetSheetAt(0).RepeatingColumns = New NPOI.SS.Util.CellRangeAddress(-1, -1, 0, 4)

    End Sub

    ''' <summary>
    ''' Runs the export. It has no Handles clause, so it fires only if it is attached to an event in
    ''' code.
    ''' </summary>
    Private Sub Button1_Click_1(sender As System.Object, e As System.EventArgs)
        ExtenQDDE()
    End Sub

    ''' <summary>
    ''' Holds one list code split for renumbering: qdno is the full code, pre is everything before
    ''' the last three characters, and hpre is those three characters as a number. is_cs is carried
    ''' through to Uptedate_qd_no.
    ''' </summary>
    Structure qd_no_pre
        Public qdno As String
        Public is_cs As Integer

        Public pre As String
        Public hpre As Integer
    End Structure
End Class
