' Imports bill items (清单), measure items and quota items (定额) from the sheets of an .xls workbook
' into the tables pub_qdk, pub_dek and sys_qd_xmtz2. Picking a file reads every sheet into
' Sheetclo and lists the sheet names in the tree. OK first offers to delete the existing items for
' fbId and isCS, then imports each ticked sheet through EnterData1, or through EnterData2 when
' GetMode returns 1. Each importer finds a header row by keyword text, maps each keyword to a
' column index, and walks the rows below it, renaming codes that already exist before inserting
' them. Every statement goes through the shared g_db object, whose SqlParameters list is cleared
' and refilled before each call, so values must be added in placeholder order.
Imports NPOI
Imports NPOI.HSSF
Imports NPOI.HSSF.UserModel
Imports NPOI.POIFS
Imports NPOI.POIFS.FileSystem
Imports System.IO
Imports NPOI.SS
Imports NPOI.SS.UserModel
Imports Func.DBOperationClass
Imports Func
''' <summary>
''' The caller sets fbId and isCS before showing the form. OK and Cancel both close it with a
''' DialogResult the caller can read.
''' </summary>
Public Class LoadExcelDlg
    ''' <summary>
    ''' Set by the caller before the dialog is shown; isCS = 1 means measures.
    ''' </summary>
    Public fbId As Integer = 0
    ''' <summary>
    ''' Chooses which header keywords are required and is written into the is_cs column of every
    ''' bill row this dialog inserts.
    ''' </summary>
    Public isCS As Integer = 0
    ''' <summary>
    ''' The OleDb connection and command are used only by EnterData, which reads a sheet through a
    ''' query instead of NPOI.
    ''' </summary>
    Dim oConn As New OleDb.OleDbConnection '数据库连接
    Dim olecmd As New OleDb.OleDbCommand
    Private Sheetclo As New Collection '保存EXCEL文件所有表（以SHEET表名为KEY）
    ''' <summary>
    ''' Used as the id of the bill item that InsertCaleModeQd generates; imported bill items get id
    ''' 0 instead.
    ''' </summary>
    Const CumQdId As Integer = 10000  '自定义清单ID
    Const CumDeId As Integer = 10000  '自定义定额ID
    ''' <summary>
    ''' Its first two characters form the prefix for generated bill items, and the whole string
    ''' marks codes renumbered with that prefix.
    ''' </summary>
    Const CumQdNo As String = "AB001"      '自定义清单 定额编号
    Const CumDeNo As String = "B001"      '自定义清单 定额编号

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A local copy of the field, passed to the delete step.
        Dim fb_Id As Integer = fbId
        ' Clearing runs before the import and even when no sheet is ticked. Because the old codes
        ' are gone first, the numbering below does not clash with them.
        If MsgBox("是否清除原分部的清单措施", MsgBoxStyle.YesNo, "Excel导入") = MsgBoxResult.Yes Then
            ' Cascades through pub_dek, sys_qd_xmtz2 and pub_cpt_item_detail for every bill code
            ' under this part and type before it deletes the pub_qdk rows.
            DelRePub_qdk(fb_Id, isCS)
        End If
        ' The marquee stays up during the whole import and is ended in Finally, so an exception
        ' cannot leave it running.
        Dim pOut As New Func.MarqueeProgressClass
        pOut.StartProgress("正在导入Excel...")
        Try
            ' In mode 1, only quota rows are imported under one generated bill item. The Exit Sub
            ' still runs Finally, so the dialog closes.
            If Func.DBOperationClass.GetMode = 1 Then
                ' Each ticked sheet gets its own header search. Every sheet reuses the single bill
                ' item that InsertCaleModeQd finds or creates for fbId.
                For i = 0 To TreeViewTable.Nodes.Count - 1
                    '只导入选中的工作表
                    If TreeViewTable.Nodes.Item(i).Checked = True Then
                        ' The node text is the sheet name, which is the key in Sheetclo.
                        EnterData2(Sheetclo.Item(TreeViewTable.Nodes.Item(i).Text), Me.fbId, Me.isCS)
                    End If
                Next
                Exit Sub
            End If


            ' Sheets are imported in tree order and share the database, so a sheet whose codes
            ' clash with those of an earlier sheet has them renamed.
            For i = 0 To TreeViewTable.Nodes.Count - 1
                '只导入选中的工作表
                If TreeViewTable.Nodes.Item(i).Checked = True Then
                    ' Sheetclo.Item looks the sheet up by name. This works because the tree nodes
                    ' were built from the same names in LoadTable.
                    EnterData1(Sheetclo.Item(TreeViewTable.Nodes.Item(i).Text), Me.fbId, Me.isCS)
                End If
            Next
        Finally
            ' Runs on both the normal path and the mode-1 Exit Sub.
            pOut.EndProgress()
            ' Set even when an import throws, so the dialog closes with OK before the exception
            ' propagates.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            ' Close runs whether or not any sheet was ticked or imported.
            Me.Close()

        End Try
        
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Nothing has been written yet, so cancelling leaves the database unchanged.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    '选择EXCEL数据源位置
    Private Sub BtnSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSource.Click
        Dim sourcDlg As New OpenFileDialog
        ' The HSSF classes used in LoadTable read only the older binary .xls format, so the filter
        ' offers no other type.
        sourcDlg.Filter = "Excel文件(*.xls)|*.xls"    '只能显示EXCEL文件
        sourcDlg.DefaultExt = "xls"
        sourcDlg.Title = "打开"
        ' Cancelling keeps the path and sheet list from any earlier pick.
        If sourcDlg.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        txtDataSoure.Text = sourcDlg.FileName
        ' Reloads the tree, which also drops every tick from a previous file.
        Call LoadTable(sourcDlg.FileName)

    End Sub

    ''' <summary>
    ''' Clears the previous workbook's list first. An empty file leaves the list empty, and read
    ''' errors are only shown in a message box.
    ''' </summary>
    Private Sub LoadTable(ByVal path As String)
        ' Both lists are cleared together so that every tree node keeps a matching entry in
        ' Sheetclo.
        Me.TreeViewTable.Nodes.Clear()
        Me.Sheetclo.Clear()
        Try
            ' HSSFWorkbook reads the whole workbook into memory, so the sheets stored in Sheetclo
            ' remain usable after the stream closes at End Using.
            Using fs = New FileStream(path, FileMode.Open, FileAccess.Read)
            ' A zero-length file is not a valid workbook and would make POIFSFileSystem throw.
            If fs.Length = 0 Then Exit Sub
            ' Parses the OLE2 container that holds the workbook stream. HSSFWorkbook then builds
            ' its sheets from it.
            Dim ps = New POIFSFileSystem(fs)
            Dim workBook = New HSSFWorkbook(ps)
            ' A workbook with no sheets leaves the tree empty, so OK imports nothing.
            If workBook.NumberOfSheets > 0 Then
                For i = 0 To workBook.NumberOfSheets - 1
                    Dim cursheet As HSSFSheet = workBook.GetSheetAt(i)
                    ' Excel keeps sheet names unique, so each name is a usable Collection key.
                    Me.Sheetclo.Add(cursheet, cursheet.SheetName)

                    Me.TreeViewTable.Nodes.Add(cursheet.SheetName)
                Next
            End If
            End Using
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Only string and numeric cells give a value; formula, boolean, blank and error cells give "".
    ''' </summary>
    Private Function GetCellValue(ByVal cell As NPOI.SS.UserModel.ICell) As String
        ' Row.GetCell gives Nothing for a cell that was never written, so missing cells read as an
        ' empty string.
        If cell Is Nothing Then Return ""
        ' A formula cell is not evaluated here, so a computed code or name reads as "".
        Select Case cell.CellType
            Case CellType.STRING
                Return cell.StringCellValue
            Case CellType.NUMERIC
                ' The number is converted to text using the current culture, so 3 becomes "3".
                Return cell.NumericCellValue
            Case Else
                Return ""
        End Select

    End Function

    '录入Excel数据
    Private Sub EnterData1(ByVal cursheet As HSSFSheet, ByVal pid As Integer, Iscs As Integer)
        ' FirstRowNum and LastRowNum are the zero-based indexes of the first and last rows that
        ' exist. Rows in between may be absent, hence the Nothing checks.
        Dim startrow As Integer = cursheet.FirstRowNum
        Dim endrow As Integer = cursheet.LastRowNum
        Dim startcol As Integer = 0
        ' Stops one row early, since a header on the last row would have no data under it.
        For i = startrow To endrow - 1
            ' Rows with no cells at all are not stored by NPOI, so GetRow gives Nothing for them.
            If cursheet.GetRow(i) Is Nothing Then
                Continue For
            End If
            ' In NPOI, LastCellNum is the last cell index plus one, or -1 for an empty row, so it
            ' serves as a column count.
            Dim columnsCount As Integer = cursheet.GetRow(i).LastCellNum

            Dim columnKey As Collection = Nothing
            ' The first row that has every required keyword becomes the header. Rows above it are
            ' skipped, such as title or project rows.
            If Not IsHaveKeyWords(cursheet.GetRow(i), columnsCount, Iscs, columnKey) Then
                Continue For
            Else
                ' Each lookup uses the keyword as the Collection key and gives the column index
                ' stored by IsHaveKeyWords. A True return means every one of these keys is
                ' present.
                Dim bianmaIndex As Integer = columnKey("编码")
                Dim mingchengIndex As Integer = columnKey("名称")
                Dim danweiIndex As Integer = columnKey("单位")
                Dim xuhaoIndex As Integer = columnKey("序号")
                ' Holds the code of the latest bill item. It becomes the fx_no of the quota rows
                ' that follow.
                Dim qdNo As String = ""
                ' LastRowNum is a zero-based index, so the last row is included.
                For j = i + 1 To endrow
                    Dim code As String
                    Dim value As String
                    ' Blank rows inside the data are skipped without ending the import.
                    If cursheet.GetRow(j) Is Nothing Then Continue For
                    If Convert.IsDBNull(cursheet.GetRow(j).GetCell(xuhaoIndex)) Then Continue For

                    '根据正则表达式判断序号是清单，分部还是定额
                    code = GetCellValue(cursheet.GetRow(j).GetCell(xuhaoIndex))

                    ' The serial number column alone decides the row type. The code column plays
                    ' no part in the choice.
                    Select Case IsQDFBDE(code)
                        ' Section rows and rows with empty or non-numeric serials insert nothing,
                        ' and qdNo stays unchanged, so quotas after a section still attach to the
                        ' previous bill item.
                        Case 0

                        Case 1 '清单
                            If Convert.IsDBNull(cursheet.GetRow(j).GetCell(bianmaIndex)) Then Continue For
                            ' Gives the sheet code when it is new to pub_qdk, or else a renamed
                            ' one. For example, "010101001001" already present becomes
                            ' "010101001002" if no higher suffix exists.
                            Dim standardQDno As String = GetPub_qdkqdnoByqdno_QD(GetCellValue(cursheet.GetRow(j).GetCell(bianmaIndex)), Iscs)  '查找公共表
                            Dim name As String = GetCellValue(cursheet.GetRow(j).GetCell(mingchengIndex))
                            Dim dw As String = GetCellValue(cursheet.GetRow(j).GetCell(danweiIndex))
                            ' Quota rows attach to the most recent bill item above them; quota
                            ' rows before any bill item get an empty fx_no.
                            qdNo = standardQDno   '更新当前清单号
                            ' The sheet row index becomes the order id, so imported items keep the
                            ' sheet order.
                            InsertPub_qdk(pid, standardQDno, Iscs, name, dw, j)
                            ' Measure items have no feature column, so their import stops here.
                            If isCS = 1 Then Continue For
                            ' The feature column key exists only when isCS is not 1, and the
                            ' measure branch has already left the loop above.
                            Dim tzIndex As Integer = columnKey("特征")
                            Dim strfeatrue As String = GetCellValue(cursheet.GetRow(j).GetCell(tzIndex))
                            ' Only LF splits lines; a CR before it stays in the text.
                            Dim tz() As String = strfeatrue.Split(CChar(vbLf))

                            If tz Is Nothing Then Continue For
                            ' The features are filed under the code that was actually stored, so
                            ' they follow a renamed bill item.
                            InsertSys_qd_xmtz2(standardQDno, tz)

                        Case 2   '定额
                            If Convert.IsDBNull(cursheet.GetRow(j).GetCell(bianmaIndex)) Then Continue For
                            ' Duplicates are checked only inside the current bill item. The same
                            ' quota code under two bill items is kept as it is, while a clash
                            ' inside one bill item gets a T suffix.
                            Dim standardDENO = GetPub_dekdenobydeno_QD(qdNo, GetCellValue(cursheet.GetRow(j).GetCell(bianmaIndex)))
                            Dim mingcheng As String = GetCellValue(cursheet.GetRow(j).GetCell(mingchengIndex))
                            Dim dw As String = GetCellValue(cursheet.GetRow(j).GetCell(danweiIndex))
                            ' The row index j is the order id, the same as for bill items, so
                            ' quotas sort between their bill items.
                            InsertPub_dek(qdNo, standardDENO, mingcheng, dw, j)
                    End Select

                Next


                ' Only the first header found in a sheet is used. All rows under it have been
                ' read, so the outer header search stops.
                Exit Sub
            End If

        Next

    End Sub
    '将数据录入到表中
    Private Sub EnterData2(ByVal cursheet As HSSFSheet, ByVal pid As Integer, Iscs As Integer)
        ' Same header-and-rows walk as EnterData1, but only serial-numbered rows are read, and all
        ' of them become quotas of one bill item.
        Dim startrow As Integer = cursheet.FirstRowNum
        Dim endrow As Integer = cursheet.LastRowNum
        Dim startcol As Integer = 0
        ' This runs before the header search, so the bill item exists even if the sheet has no
        ' header.
        Dim qdno As String = InsertCaleModeQd(pid, Iscs)
        For i = startrow To endrow - 1
            If cursheet.GetRow(i) Is Nothing Then
                Continue For
            End If
            Dim columnsCount As Integer = cursheet.GetRow(i).LastCellNum

            Dim columnKey As Collection = Nothing
            ' Uses the four-keyword check for both modes, so no feature column is needed in this
            ' mode.
            If Not IsHaveKeyWords1(cursheet.GetRow(i), columnsCount, Iscs, columnKey) Then
                Continue For
            Else
                Dim bianmaIndex As Integer = columnKey("编码")
                Dim mingchengIndex As Integer = columnKey("名称")
                Dim danweiIndex As Integer = columnKey("单位")
                Dim xuhaoIndex As Integer = columnKey("序号")

                ' The walk includes the last row, as in EnterData1.
                For j = i + 1 To endrow
                    Dim value As String

                    If cursheet.GetRow(j) Is Nothing Then Continue For
                    If Convert.IsDBNull(cursheet.GetRow(j).GetCell(xuhaoIndex)) Then Continue For
                    value = GetCellValue(cursheet.GetRow(j).GetCell(xuhaoIndex))
                    ' Rows whose serial number is not numeric are skipped, such as repeated
                    ' headers or text rows.
                    If Not IsNumeric(value) Then Continue For

                    If Convert.IsDBNull(cursheet.GetRow(j).GetCell(bianmaIndex)) Then Continue For
                    ' Quota codes are checked for duplicates against the generated bill code, so a
                    ' repeated code in the sheet becomes, for example, "1-1T01" on its second
                    ' occurrence.
                    Dim standardDENO = GetPub_dekdenobydeno_QD(qdno, GetCellValue(cursheet.GetRow(j).GetCell(bianmaIndex)))

                    Dim mingcheng As String = GetCellValue(cursheet.GetRow(j).GetCell(mingchengIndex))
                    Dim dw As String = GetCellValue(cursheet.GetRow(j).GetCell(danweiIndex))
                    ' The row index orders the quotas under the single bill item.
                    InsertPub_dek(qdno, standardDENO, mingcheng, dw, j)

                Next
                ' As in EnterData1, only the first header row of the sheet is processed.
                Exit Sub
            End If

        Next
    End Sub
    '自动生成清单
    Private Function InsertCaleModeQd(ByVal fbId As Integer, ByVal iscs As Integer) As String
        ' Looks for any bill item already under this part and type, to reuse it instead of
        ' creating one per sheet.
        Dim sqlStr As String = "SELECT qd_no FROM pub_qdk WHERE pid=? and is_cs=?"
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbId)
        g_db.SqlParameters.Add(iscs)
        ' A failed query returns "" and no bill item is created.
        If g_db.QueryInterfacePara(sqlStr, ds, "查询公共清单出错！") = False Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            ' Nothing exists yet, for example right after the old items were cleared, so one is
            ' generated with order 1, stored as 2.
            Return InsertPub_qdk(fbId, iscs, 1)
        End If
        ' When several bill items exist, the first row returned is used.
        Return ds.Tables(0).Rows(0).Item(0)
    End Function

    '插入公共清单
    Private Function InsertPub_qdk(ByVal pid As Integer, iscs As Integer, ByVal orderid As Integer) As String
        ' Every generated bill item gets this same id.
        Dim newId As Integer = CumQdId   '自定义清单ID

        ' Passes only the first two characters as the prefix. With no codes starting with them
        ' yet, the result is that prefix plus "001".
        Dim newqdno As String = GetPub_qdkNextqdno(CumQdNo.Substring(0, 2))      '自定义清单编号
        ' Values are positional in pub_qdk column order, so a change to that table's columns must
        ' be matched here.
        Dim sqlStr As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(newId)
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(newqdno)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        ' The order is stored one higher than the argument, so 1 from InsertCaleModeQd is written
        ' as 2.
        g_db.SqlParameters.Add(orderid + 1)
        ' This overload returns the code even if the insert fails, since the ExecSQLPara result is
        ' not checked.
        g_db.ExecSQLPara(sqlStr, True, "保存公共清单库出错", CommandType.Text)
        Return newqdno
    End Function

    '获取下一个公共清单编号
    Private Function GetPub_qdkNextqdno(ByVal pre As String) As String
        Dim ds As DataSet = Nothing
        ' The prefix is matched through LIKE with a trailing %. Rows of every part and type count
        ' toward the next number.
        Dim sqlStr As String = "select qd_no from pub_qdk where qd_no like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre & "%")
        If g_db.QueryInterfacePara(sqlStr, ds, "查询公共清单库失败！") = False Then
            Return ""
        End If
        Dim Str() As String = Nothing
        ' Every matching code is copied into an array for GetsSuffix, which decides which ones fit
        ' the prefix plus three digits pattern.
        If ds IsNot Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables(0).Rows.Count <> 0 Then
            ReDim Str(ds.Tables(0).Rows.Count - 1)
            For i = 0 To ds.Tables(0).Rows.Count - 1
                Str(i) = ds.Tables(0).Rows(i).Item(0)
            Next
        Else
            ' No code starts with the prefix yet, so numbering starts at 001.
            Return pre & "001"
        End If
        ' Any code can match LIKE yet be ignored by GetsSuffix, for example one with a four-digit
        ' suffix.
        Dim sufif As String = GetsSuffix(pre, Str)
        Return pre & sufif


    End Function

    '录入数据库
    Private Sub EnterData(ByVal tableName As String, ByVal pid As Integer, ByVal Iscs As Integer)
        ''构造Sql 获取表中所此数据
        Dim sqltxt As String = ""

        ' A "]" inside the sheet name is doubled so the bracketed identifier stays intact.
        sqltxt = "select * from [" & tableName.Replace("]", "]]") & "]"

        ' Reads the whole sheet as a table through OleDb. Each DataRow then stands for one sheet
        ' row, found by index instead of through NPOI.
        olecmd.CommandText = sqltxt
        Dim oada As New OleDb.OleDbDataAdapter(olecmd)
        Dim ds As New DataSet

        ' Fill loads every row into memory before the header search.
        oada.Fill(ds)

        If ds Is Nothing Then Exit Sub

        Dim startrow As Integer = 0
        Dim endcol As Integer = ds.Tables(0).Columns.Count
        ' Same header search and row walk as EnterData1, but over DataRow items and through the
        ' DataRow overload of IsHaveKeyWords.
        For i = 0 To ds.Tables(0).Rows.Count - 1
            Dim columnKey As Collection = Nothing
            ' endcol is the table's column count, used for every row, since a DataTable has no
            ' per-row width.
            If Not IsHaveKeyWords(ds.Tables(0).Rows(i), endcol, Iscs, columnKey) Then
                Continue For
            Else
                Dim bianmaIndex As Integer = columnKey("编码")
                Dim mingchengIndex As Integer = columnKey("名称")
                Dim danweiIndex As Integer = columnKey("单位")
                Dim xuhaoIndex As Integer = columnKey("序号")
                Dim qdid As String = ""
                For j = i + 1 To ds.Tables(0).Rows.Count - 1
                    Dim code As String
                    Dim value As String
                    If Convert.IsDBNull(ds.Tables(0).Rows(j).Item(xuhaoIndex)) Then Continue For

                    '根据正则表达式判断序号是清单，分部还是定额
                    code = ds.Tables(0).Rows(j).Item(xuhaoIndex)

                    Select Case IsQDFBDE(code)
                        Case 0

                        Case 1 '清单
                            If Convert.IsDBNull(ds.Tables(0).Rows(j).Item(bianmaIndex)) Then Continue For
                            ' The cell object is turned into text implicitly when it is passed as
                            ' the String argument.
                            Dim standardQDno As String = GetPub_qdkqdnoByqdno_QD(ds.Tables(0).Rows(j).Item(bianmaIndex), Iscs) '查找公共表

                            Dim name As String = ds.Tables(0).Rows(j).Item(mingchengIndex)
                            Dim dw As String = ds.Tables(0).Rows(j).Item(danweiIndex)
                            qdid = standardQDno   '更新当前清单号
                            InsertPub_qdk(pid, standardQDno, Iscs, name, dw, j)
                            If isCS = 1 Then Continue For
                            Dim tzIndex As Integer = columnKey("特征")
                            Dim strfeatrue As String = ds.Tables(0).Rows(j).Item(tzIndex)
                            Dim tz() As String = strfeatrue.Split(CChar(vbLf))
                            If tz Is Nothing Then Continue For
                            InsertSys_qd_xmtz2(standardQDno, tz)

                        Case 2   '定额
                            If Convert.IsDBNull(ds.Tables(0).Rows(j).Item(bianmaIndex)) Then Continue For
                            ' Unlike EnterData1, the sheet's quota code is inserted as it is,
                            ' without a duplicate check.
                            Dim no As String = ds.Tables(0).Rows(j).Item(bianmaIndex)
                            Dim mingcheng As String = ds.Tables(0).Rows(j).Item(mingchengIndex)
                            Dim dw As String = ds.Tables(0).Rows(j).Item(danweiIndex)
                            ' qdid holds the latest bill code, in the same way as qdNo in
                            ' EnterData1.
                            InsertPub_dek(qdid, no, mingcheng, dw, j)
                    End Select

                Next


                ' Only the first header row is used, as in the NPOI importers.
                Exit Sub
            End If

        Next
    End Sub

    '查找公共库是否已存在标准的清单编号（根据编号）
    Private Function GetPub_qdkqdnoByqdno_QD(ByVal qdno As String, iscs As Integer) As String
        Dim ds As DataSet = Nothing
        ' Checks the code against all of pub_qdk, not only the current part.
        Dim sql As String = "select * from  pub_qdk where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(sql, ds, "IsExistSameQDNo出错") = False Then
            Return ""
        End If
        ' A code not present yet is kept unchanged.
        If ds.Tables(0).Rows.Count = 0 Then Return qdno
        ' Calls the two-argument overload, which picks the prefix by code type and looks for the
        ' next free suffix.
        Return GetPub_qdkNextqdno(qdno, iscs)

    End Function


    '查找公共库是否已存在标准的定额编号（根据编号）
    Private Function GetPub_dekdenobydeno_QD(ByVal qdno As String, ByVal deno As String) As String
        Dim ds As DataSet = Nothing
        ' Quota codes are unique only per bill item, so the search is limited to the given fx_no.
        Dim sql As String = "select de_no from pub_dek  where fx_no=? and de_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(deno)
        If g_db.QueryInterfacePara(sql, ds, "IsExistSameQDNo出错") = False Then
            Return ""
        End If

        ' A code new under this bill item is kept unchanged.
        If ds.Tables(0).Rows.Count = 0 Then Return deno
        ' A clash is resolved by a T suffix under the same bill item.
        Return GetPub_dekNextdeno(qdno, deno)
    End Function

    ''' <summary>
    ''' Codes under the same bill item that equal deno count as 0, and codes of deno plus "T" and
    ''' two digits count as that number; other codes are skipped. The result is the highest number
    ''' plus one, padded to two digits. For example, with "1-1" and "1-1T03" present, deno "1-1"
    ''' gives "1-1T04", and "1-1" alone gives "1-1T01". An empty deno returns deno.
    ''' </summary>
    Private Function GetPub_dekNextdeno(ByVal qdno As String, ByVal deno As String) As String
        ' Kept as a separate variable because every stored code is compared against it.
        Dim preDeno As String = deno
        Dim sql As String = "select de_no from pub_dek where fx_no=? and de_no like ?"
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        ' LIKE with a trailing % also matches longer codes, such as "1-10" for "1-1". The pattern
        ' check below sorts them out.
        g_db.SqlParameters.Add(preDeno & "%")
        If g_db.QueryInterfacePara(sql, ds, "查询公共定额出错！") = False Then Return ""
        ' No match means the code is free under this bill item.
        If ds.Tables(0).Rows.Count = 0 Then Return deno
        ' Only the first row is checked for a null code. A null there returns the code unchanged.
        If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) Then Return preDeno
        Dim num As Integer = 0
        Dim ArrNo As New ArrayList
        For Each Row As DataRow In ds.Tables(0).Rows
            Dim n As Integer = 0
            If preDeno.Length <> 0 Then
                ' Replace removes every occurrence of the code, not only a leading one. For
                ' example, "1-10" leaves "0", which fails the length test and is skipped.
                Dim value As String = CStr(Row("de_no")).Replace(preDeno, "")
                If value = "" Then
                    ArrNo.Add(0)
                Else
                    ' Only the exact T plus two digits form counts. For example, "1-1T5" or
                    ' "1-1T100" is ignored.
                    If value.Length = 3 AndAlso value.Substring(0, 1) = "T" AndAlso IsNumeric(value.Substring(1, 2)) Then
                        ' "03" is converted implicitly to 3.
                        n = value.Substring(1, 2)
                    Else
                        Continue For
                    End If
                End If
                ArrNo.Add(n)
            End If

        Next
        ' Reached when the code is empty or every match was skipped, such as "1-10" for "1-1". The
        ' code is then returned as it is, even though the LIKE search found rows.
        If ArrNo.Count = 0 Then
            Return deno
        End If
        num = 0
        ' A linear scan for the highest number, starting from 0.
        For i = 0 To ArrNo.Count - 1
            If CInt(ArrNo(i)) > num Then
                num = ArrNo(i)
            End If
        Next
        num = num + 1
        ' Pads only below 10. After 99 the suffix has three digits, for example "1-1T100".
        If num < 10 Then
            Return preDeno & "T0" & num
        Else
            Return preDeno & "T" & num
        End If

    End Function

    ''' <summary>
    ''' The prefix is "AB001" for codes containing it, the first 4 characters for measures, and the
    ''' first 9 otherwise; shorter codes return "". For example, "010101001001" with "010101001001"
    ''' and "010101001002" present gives "010101001003".
    ''' </summary>
    Private Function GetPub_qdkNextqdno(ByVal qdno As String, iscs As Integer) As String
        Dim preNo As String = ""
        ' A generated code uses the whole constant as the prefix. For example, a clash on "AB001"
        ' searches "AB001%", and GetsSuffix sees no longer code, so the result is "AB001001".
        If qdno.Contains(CumQdNo) Then
            preNo = CumQdNo
        Else
            ' Measure codes keep four characters and other bill codes nine. The rest of the code
            ' is replaced by the next three-digit suffix.
            If iscs = 1 Then
                If qdno.Length < 4 Then Return ""
                preNo = qdno.Substring(0, 4)
            Else
                If qdno.Length < 9 Then Return ""
                preNo = qdno.Substring(0, 9)
            End If

        End If
        Dim ds As DataSet = Nothing
        Dim sqlStr As String = ""
        sqlStr = "select qd_no from pub_qdk where qd_no like ?"
        g_db.SqlParameters.Clear()
        ' As in the one-argument overload, codes of every part and type with this prefix count.
        g_db.SqlParameters.Add(preNo & "%")
        If g_db.QueryInterfacePara(sqlStr, ds, "查询公共清单库失败！") = False Then
            Return ""
        End If
        Dim Str() As String = Nothing
        ' Every code starting with the prefix is passed on, including ones of other lengths, which
        ' GetsSuffix filters.
        If ds IsNot Nothing AndAlso ds.Tables IsNot Nothing AndAlso ds.Tables(0).Rows.Count <> 0 Then
            ReDim Str(ds.Tables(0).Rows.Count - 1)
            For i = 0 To ds.Tables(0).Rows.Count - 1
                Str(i) = ds.Tables(0).Rows(i).Item(0)
            Next
        Else
            ' No code starts with the prefix, so numbering starts at 001.
            Return preNo & "001"
        End If
        ' For example, the prefix "010101001" with "010101001001" and "010101001002" gives "003".
        ' Here "AB001" with only "AB001" present gives "001".
        Dim sufif As String = GetsSuffix(preNo, Str)
        Return preNo & sufif
    End Function

    ''' <summary>
    ''' Finds the highest three-digit numeric suffix after the prefix and returns the next one,
    ''' padded to three digits. For example, with pre "AB" and codes "AB001", "AB007" and "ABX12",
    ''' the result is "008". Suffixes that are not exactly three digits are ignored, and no codes at
    ''' all gives "001". After 999 the result is "1000", unpadded.
    ''' </summary>
    Private Function GetsSuffix(ByVal pre As String, ByVal Str As String()) As String
        ' max starts at 0, so the lowest result is "001".
        Dim mark As Integer = 0
        Dim max As Integer = 0
        ' Covers a Nothing array. The callers already return "001" themselves when the query finds
        ' no rows.
        If Str Is Nothing Then Return "001"
        For i = 0 To Str.Length - 1
            ' A code must be longer than the prefix, start with it, and have a numeric remainder.
            ' For example, "AB" with "AB" alone or "ABX12" contributes nothing.
            If Str(i).Length > pre.Length AndAlso Str(i).Substring(0, pre.Length) = pre AndAlso IsNumeric(Str(i).Substring(pre.Length)) Then
                If Str(i).Substring(pre.Length).Length = 3 Then
                    ' The three-digit text becomes an integer, so "007" counts as 7.
                    mark = Str(i).Substring(pre.Length)
                    max = System.Math.Max(mark, max)
                Else
                    Continue For '过滤不符合格式的其他编号
                End If
            End If
        Next
        ' One above the highest suffix found, so gaps below it are never reused.
        max = max + 1
        If max < 10 Then
            Return "00" & max
        ElseIf max < 100 Then
            Return "0" & max
        Else
            Return max
        End If
    End Function
    ''' <summary>
    ''' 判断是分部还是清单还是定额
    ''' </summary>
    ''' <param name="xh"></param>
    ''' <returns>分部返回0，清单返回1，定额返回2</returns>
    ''' <remarks></remarks>
    Private Function IsQDFBDE(xh As String) As Integer

        ' An empty serial, such as a blank or formula cell, is treated as a section row.
        If xh = "" Then
            Return 0
        ElseIf xh.Contains(".") Then
            Return 2
        Else
            ' Text serials such as "一" or "A" are sections. Whole numbers such as "3" are bill
            ' items.
            If Not IsNumeric(xh) Then
                Return 0
            Else
                Return 1
            End If

        End If

    End Function

    ''' <summary>
    ''' 是否是表头的标志行
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="columnsCount"></param>
    ''' <param name="iscs">是否措施</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsHaveKeyWords(row As DataRow, columnsCount As Integer, iscs As Integer, ByRef columnKey As Collection) As Boolean
        ' columnKey is reset only after this check, so for a Nothing row the caller's variable
        ' keeps its old value.
        If row Is Nothing Then Return False
        columnKey = New Collection    '保存关键字所在的列号
        '如果为定额计价
        Dim keyWordsquanbu As New Collection
        ' Measure sheets do not need the feature (特征) column, so four keywords are needed instead
        ' of five.
        If iscs = 1 Then
            keyWordsquanbu.Add("编码")
            keyWordsquanbu.Add("名称")
            keyWordsquanbu.Add("单位")
            keyWordsquanbu.Add("序号")
        Else
            keyWordsquanbu.Add("编码")
            keyWordsquanbu.Add("名称")
            keyWordsquanbu.Add("特征")
            keyWordsquanbu.Add("单位")
            keyWordsquanbu.Add("序号")

        End If

        ' A row narrower than the keyword count cannot hold all of them. For example, an NPOI row
        ' with LastCellNum -1 is rejected at once.
        If columnsCount < keyWordsquanbu.Count Then Return False
        For i = 0 To columnsCount - 1
            ' Empty cells cannot hold a keyword and are skipped.
            If Convert.IsDBNull(row.Item(i)) Then Continue For
            If keyWordsquanbu.Count = 0 Then Return True
            For j = 1 To keyWordsquanbu.Count
                ' Matching uses Contains, so a header such as "项目编码" still maps to 编码. A cell
                ' holding two keywords is assigned only to the first one still in the list.
                If CStr(row(i)).Contains(keyWordsquanbu.Item(j)) Then
                    columnKey.Add(i, keyWordsquanbu.Item(j))
                    ' Removing the found keyword means each keyword takes its first matching
                    ' column. A later column with the same text is ignored.
                    keyWordsquanbu.Remove(j)
                    Exit For   '继续寻找其他的关键字的列
                Else
                    Continue For
                End If
            Next
        Next
        ' True only when every keyword was found. A partial header leaves columnKey half filled,
        ' and the caller ignores it.
        If keyWordsquanbu.Count = 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' 是否是表头的标志行
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="columnsCount"></param>
    ''' <param name="iscs">是否措施</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsHaveKeyWords(row As IRow, columnsCount As Integer, iscs As Integer, ByRef columnKey As Collection) As Boolean
        ' Same search as the DataRow overload, reading cells through NPOI.
        If row Is Nothing Then Return False
        columnKey = New Collection    '保存关键字所在的列号
        '如果为定额计价
        Dim keyWordsquanbu As New Collection
        If iscs = 1 Then
            keyWordsquanbu.Add("编码")
            keyWordsquanbu.Add("名称")
            keyWordsquanbu.Add("单位")
            keyWordsquanbu.Add("序号")
        Else
            keyWordsquanbu.Add("编码")
            keyWordsquanbu.Add("名称")
            keyWordsquanbu.Add("特征")
            keyWordsquanbu.Add("单位")
            keyWordsquanbu.Add("序号")

        End If

        ' An empty NPOI row has LastCellNum -1 and fails this check.
        If columnsCount < keyWordsquanbu.Count Then Return False
        For i = 0 To columnsCount - 1
            If row.GetCell(i) Is Nothing Then Continue For
            ' Only text cells can be header cells, so a number such as 1 in a data row is never
            ' taken for a keyword.
            If row.GetCell(i).CellType = CellType.STRING Then
                Dim colValue As String = row.GetCell(i).StringCellValue
                If Convert.IsDBNull(colValue) Then Continue For

                ' This early return fires only when a later text cell is reached after every
                ' keyword was already found. Otherwise the check after the loop decides.
                If keyWordsquanbu.Count = 0 Then Return True
                ' The upper bound is read once when the loop starts. Exit For after Remove stops
                ' the index from running past the shortened Collection.
                For j = 1 To keyWordsquanbu.Count
                    If colValue.Contains(keyWordsquanbu.Item(j)) Then
                        ' The keyword is the key and the column index is the value, which the
                        ' importers read back by keyword.
                        columnKey.Add(i, keyWordsquanbu.Item(j))
                        ' Collection indexes start at 1, matching the loop bounds.
                        keyWordsquanbu.Remove(j)
                        Exit For   '继续寻找其他的关键字的列
                    Else
                        Continue For
                    End If
                Next
            Else
                Continue For
            End If

        Next
        If keyWordsquanbu.Count = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 是否是表头的标志行
    ''' </summary>
    ''' <param name="row"></param>
    ''' <param name="columnsCount"></param>
    ''' <param name="iscs">是否措施</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsHaveKeyWords1(row As IRow, columnsCount As Integer, iscs As Integer, ByRef columnKey As Collection) As Boolean
        If row Is Nothing Then Return False
        columnKey = New Collection    '保存关键字所在的列号
        '如果为定额计价

        Dim keyWordsquanbu As New Collection
        keyWordsquanbu.Add("编码")
        keyWordsquanbu.Add("名称")
        keyWordsquanbu.Add("单位")
        keyWordsquanbu.Add("序号")

        ' Four keywords, so a row needs at least four columns.
        If columnsCount < keyWordsquanbu.Count Then Return False
        ' Column search as in the NPOI IsHaveKeyWords overload.
        For i = 0 To columnsCount - 1
            If row.GetCell(i) Is Nothing Then Continue For
            If row.GetCell(i).CellType = CellType.STRING Then
                Dim colValue As String = row.GetCell(i).StringCellValue
                If Convert.IsDBNull(colValue) Then Continue For

                If keyWordsquanbu.Count = 0 Then Return True
                For j = 1 To keyWordsquanbu.Count
                    If colValue.Contains(keyWordsquanbu.Item(j)) Then
                        columnKey.Add(i, keyWordsquanbu.Item(j))
                        keyWordsquanbu.Remove(j)
                        Exit For   '继续寻找其他的关键字的列
                    Else
                        Continue For
                    End If
                Next
            Else
                Continue For
            End If

        Next
        If keyWordsquanbu.Count = 0 Then
            Return True
        Else
            Return False
        End If

    End Function

    '补充清单
    Private Sub InsertPub_qdk(ByVal pid As Integer, ByVal qdno As String, iscs As Integer, ByVal name As String, ByVal dw As String, ByVal orderid As Integer)
        ' The id is 0 and the order is the sheet row, with values in pub_qdk column order.
        Dim sqlStr As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        ' Parameters follow pub_qdk column order: pid, id 0, is_cs, four blanks, code, name, unit,
        ' blank, order.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid)
        ' The empty message text goes to ExecSQLPara, and the result is not checked, so the
        ' feature insert runs even if this insert failed.
        g_db.ExecSQLPara(sqlStr, True, "")
    End Sub

    '插入公共项目特征
    Private Sub InsertSys_qd_xmtz2(ByVal pubqdno As String, ByVal tzStrs As String())
        ' An empty feature cell still splits into one empty string, which the loop below skips.
        If tzStrs Is Nothing OrElse tzStrs.Length = 0 Then Exit Sub
        Dim sqlStr As String = "insert into sys_qd_xmtz2 values(?,?,?,?,?,?)"

        ' The loop index, not a count of stored lines, becomes the sequence number, so skipped
        ' lines leave gaps.
        For i = 0 To tzStrs.Length - 1

            ' Blank lines, for example from a trailing line feed, insert nothing.
            If tzStrs(i) = "" Then Continue For
            ' A line without ")" gives IndexOf -1, so the whole line is kept.
            Dim tzStr As String = tzStrs(i).Substring(tzStrs(i).IndexOf(")"c) + 1, tzStrs(i).Length - tzStrs(i).IndexOf(")"c) - 1)
            ' A line that is only a marker, such as "(1)", becomes empty and is skipped.
            If tzStr = "" Then Continue For
            Dim key As String = ""
            Dim value As String = ""
            ' Only the ASCII colon splits key and value. A full-width "：" keeps the whole text as
            ' the value with an empty key.
            If Not tzStr.Contains(":") Then
                key = ""
                value = tzStr
            Else
                ' Split at the first colon. For example, "规格:10:20" gives key "规格" and value
                ' "10:20".
                key = tzStr.Substring(0, tzStr.IndexOf(":"c))

                value = tzStr.Substring(tzStr.IndexOf(":"c) + 1, tzStr.Length - tzStr.IndexOf(":"c) - 1)

            End If

            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pubqdno)
            ' For example, lines {"(1)材质:钢", "", "(2)规格:20"} are stored as 1 and 3, with the same
            ' number in both sequence columns.
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(key)
            g_db.SqlParameters.Add(value)
            g_db.SqlParameters.Add(i + 1)
            ' The last column is always written as 1.
            g_db.SqlParameters.Add(1)
            g_db.ExecSQLPara(sqlStr, True, "插入公共项目特征出错！", CommandType.Text)
        Next
    End Sub
    '补充定额
    Private Sub InsertPub_dek(ByVal fxno As String, ByVal no As String, ByVal name As String, ByVal dw As String, ByVal orderid As Integer)
        ' Values are positional in pub_dek column order.
        Dim sqlStr As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
        ' The bill code goes first as fx_no. DelRePub_dek and the duplicate checks select by this
        ' column.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(0)
        g_db.SqlParameters.Add("")
        ' The code, name, unit and order are the only values taken from the sheet. The other
        ' columns get 0 or blank.
        g_db.SqlParameters.Add(no)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid)
        ' A failure shows the message passed here, and the loop in the caller goes on to the next
        ' row.
        g_db.ExecSQLPara(sqlStr, True, "保存公共定额库出错", CommandType.Text)
    End Sub

    '从数库中删除自定义清单类型表
    Private Sub DelPub_fb(ByVal id As Integer)
        Dim sqlStr As String
        ' Deletes one pub_fb row by its id.
        sqlStr = "Delete from pub_fb where id =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id)
        g_db.ExecSQLPara(sqlStr, True, "删除自定义清单类型表不成功！")
    End Sub

    '从公共请单表中删除原有数据
    Private Sub DelRePub_qdk(ByVal pid As Integer, iscs As Integer)
        Dim sqlStr As String
        Dim qdnos As DataSet = Nothing
        ' is_cs is also selected so that the right branch of DelRepub_cpt_item_detail runs for
        ' each code.
        sqlStr = "select qd_no,is_cs from pub_qdk where pid=? And is_cs=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        If g_db.QueryInterfacePara(sqlStr, qdnos, "查询公共请单库不成功！") = False Then
            Exit Sub
        End If
        ' With no rows there is nothing to cascade, and the pub_qdk delete is skipped too.
        If qdnos Is Nothing OrElse qdnos.Tables(0).Rows.Count = 0 Then Exit Sub
        ' Child rows are deleted per code before the bill rows, since the codes come from those
        ' rows and are gone once the bill rows are deleted.
        For i = 0 To qdnos.Tables(0).Rows.Count - 1
            '删除公共定额库
            DelRePub_dek(qdnos.Tables(0).Rows(i).Item("qd_no"))
            '删除公共项目特征库
            DelResys_qd_xmtz2(qdnos.Tables(0).Rows(i).Item("qd_no"))
            '删除构件实例的清单选项的数据
            DelRepub_cpt_item_detail(qdnos.Tables(0).Rows(i).Item("qd_no"), qdnos.Tables(0).Rows(i).Item("is_cs"))
        Next
        ' Deletes the bill rows only after all their dependent rows are gone.
        sqlStr = "Delete from pub_qdk where pid =? and is_cs=?"

        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(iscs)
        g_db.ExecSQLPara(sqlStr, True, "删除公共清单库记录不成功！")


        ' The DataSet is no longer needed after the loop.
        qdnos.Dispose()
        qdnos = Nothing
    End Sub

    '从公共定额库中删除原有数据
    Private Sub DelRePub_dek(ByVal fxno As String)
        Dim sqlStr As String
        sqlStr = "Delete from pub_dek where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sqlStr, True, "删除公共定额库记录不成功！")
    End Sub

    '从公共定额库中删除原有项目特征
    Private Sub DelResys_qd_xmtz2(ByVal fxno As String)
        ' Features are keyed by the bill code, which InsertSys_qd_xmtz2 stores in that column.
        Dim sqlStr As String = "Delete from sys_qd_xmtz2 where fx_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fxno)
        g_db.ExecSQLPara(sqlStr, True, "删除公共定项目特征记录不成功！")
    End Sub

    '根据公共定额库定额编号selid和公共清单库构件选择方式删除与该定额编号相关的所有构件实例
    Private Sub DelRepub_cpt_item_detail(ByVal qdno As String, ByVal is_cs As Integer)

        '删除清单
        If is_cs = 0 Then    '没有措施
            ' Bill items: component detail rows hold the bill code in qd_no, and their child rows
            ' point back through parent_id.
            Dim ds As DataSet = Nothing
            Dim sqlstr As String = "select id from pub_cpt_item_detail where qd_no=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            If g_db.QueryInterfacePara(sqlstr, ds, "删除相关构件实例清单项目出错") = False Then
                Exit Sub
            End If
            ' No rows means no component uses this bill item.
            If ds.Tables(0).Rows.Count <> 0 Then
                Dim id As Integer
                For i = 0 To (ds.Tables(0).Rows.Count - 1)
                    id = CType(ds.Tables(0).Rows(i).Item("id"), Integer)
                    sqlstr = "delete from pub_cpt_item_detail where id=?"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(id)
                    ' If the parent delete fails, its children are kept and the next id is tried.
                    If g_db.ExecSQLPara(sqlstr, True, "删除构件实例计算项目失败！") = False Then
                        Continue For
                    End If
                    sqlstr = "delete from pub_cpt_item_detail where parent_id=?"
                    g_db.SqlParameters.Clear()
                    ' parent_id is bound as the id's text. For example, id 42 deletes rows whose
                    ' parent_id is "42".
                    g_db.SqlParameters.Add(CType(id, String))
                    g_db.ExecSQLPara(sqlstr, True, "删除构件实例计算项目失败")
                Next
            End If
            ds.Dispose()
            ds = Nothing
            '删除措施
        Else
            ' Measure items: the detail rows refer to the bill code directly through parent_id, so
            ' one delete by code is enough.
            Dim sqlstr = "delete from pub_cpt_item_detail where parent_id=? "
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(qdno)
            g_db.ExecSQLPara(sqlstr, True, "删除构件实例计算项目失败！")
        End If

    End Sub

    ''' <summary>
    ''' The handler is empty. The sheet list fills only after a file is picked.
    ''' </summary>
    Private Sub LoadExcelDlg_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub
End Class
