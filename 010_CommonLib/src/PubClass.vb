' Imports bill-of-quantities spreadsheets, read as NPOI HSSF sheets, into the public bill library
' pub_qdk, the quota library pub_dek and the feature table sys_qd_xmtz2 through the shared g_db
' parameterized-SQL object. EnterData1 and EnterData2 each find the first header row whose string
' cells hold all required keywords, map each keyword to its column, then walk the rows below it.
' EnterData1 sorts each row by its serial-number cell into bill or quota, while EnterData2 files
' every numbered row as a quota under one bill found or created for the given pid. Before
' insertion, a code that already exists gets a fresh suffix: bills take the next three-digit
' number after a prefix, quotas the next Tnn tag. Each query clears g_db.SqlParameters and then
' adds values in the order of the ? placeholders, so the positional insert lists must match the
' column order of their tables.
Imports System.Collections.Generic
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports System.Windows.forms
Imports NPOI.XSSF.UserModel
Imports System.Runtime.InteropServices.Marshal
Imports System.IO.File
Imports NPOI
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DevExpress.XtraEditors
Imports SolvoTixLib
Imports SqlDbOperating.SqlPublicModule
Imports SqlDbOperating.SqlDBFunctions
Imports BaseControlLib
Imports DevExpress.Printing

Public Class PubClass
    ''' <summary>
    ''' Selects id and typename of pub_cpt_class rows whose parent pub_cpt_type has the cpttype
    ''' bound to the single placeholder, excluding a fixed list of ids and ordering by id.
    ''' </summary>
    Public Shared SelectPub_cpt_classSql As String = "Select a.id,a.typename from pub_cpt_class a , pub_cpt_type b where b.cpttype=? And b.id=a.pid And a.id Not In(80, 74, 98, 99, 100, 101, 102, 103, 104, 106, 107,92) order by a.id"
    ''' <summary>
    ''' 录入清单、项目特征、定额
    ''' </summary>
    ''' <param name="cursheet">每个sheet根据里面的关键词计算，定位所在行列获取数据，</param>
    ''' <param name="iscs">iscs为1清表，为0计算表数据</param>
    ''' <remarks></remarks>
    '''这里列头处于识别的多列数据中的扩展数据中，则单独写程序处理
    Public Shared Sub EnterData1(ByVal cursheet As HSSFSheet, ByVal pid As Integer, ByVal Iscs As Integer)
        ' The header search below stops one row before LastRowNum, while the data loop runs
        ' through LastRowNum itself.
        Dim IRowBegin As Integer = cursheet.FirstRowNum
        Dim IRowEnd As Integer = cursheet.LastRowNum
        Dim iNum = 0
        For IRow As Integer = IRowBegin To IRowEnd - 1
            If cursheet.GetRow(IRow) Is Nothing Then
                Continue For
            End If
            Dim cellCount = cursheet.GetRow(IRow).LastCellNum
            Dim ColumnKey As Collection = Nothing
            If IsHaveKeyWords(cursheet.GetRow(IRow), cellCount, Iscs, ColumnKey) = True Then
                ' The Collection is keyed by the keyword text, and each value is the zero-based
                ' column index where that keyword was first found.
                Dim columnBH As Integer = ColumnKey.Item("编码")
                Dim columnMC As Integer = ColumnKey.Item("名称")
                Dim columndw As Integer = ColumnKey.Item("单位")
                Dim columnxh As Integer = ColumnKey.Item("序号")
                '循环行
                Dim qdfbde As String = ""
                For IRow1 As Integer = IRow + 1 To IRowEnd
                    If cursheet.GetRow(IRow1) Is Nothing Then
                        Continue For
                    End If
                    If Convert.IsDBNull(cursheet.GetRow(IRow1).GetCell(columnxh)) = True Then
                        Continue For
                    End If
                    Dim xh As String = GetCellValue(cursheet.GetRow(IRow1).GetCell(columnxh))
                    '是清单清单，是定额则插入
                    Dim state As Integer = IsQDFBDE(xh)
                    If state = 0 Then
                        Continue For
                    ElseIf state = 1 Then
                        '如果编码则代表为清单，插入entersheet

                        If Convert.IsDBNull(cursheet.GetRow(IRow1).GetCell(columnBH)) = True Then
                            Continue For
                        End If
                        ' Replaces a code already present in pub_qdk with the next free code under
                        ' its prefix, so the stored code can differ from the sheet's code.
                        Dim qdno As String = GetPub_qdkqdnoByqdno_QD(GetCellValue(cursheet.GetRow(IRow1).GetCell(columnBH)), Iscs)
                        Dim name As String = GetCellValue(cursheet.GetRow(IRow1).GetCell(columnMC))
                        Dim dw As String = GetCellValue(cursheet.GetRow(IRow1).GetCell(columndw))
                        '存储当前清单编号是因为category表:更新清单编号
                        qdfbde = qdno
                        ' orderid receives the zero-based sheet row index IRow1.
                        InsertPub_qdk(pid, qdno, Iscs, name, dw, IRow1)
                        If Iscs = 1 Then
                            '1为清表则不导入项目特征，Iscs = 0
                            Continue For
                        End If
                        Dim columntz As Integer = ColumnKey.Item("特征")
                        Dim tz As String = GetCellValue(cursheet.GetRow(IRow1).GetCell(columntz))
                        ' Each line-feed-separated line of the feature cell becomes one
                        ' sys_qd_xmtz2 row; a cell without line feeds yields a single-element
                        ' array.
                        Dim tzStrs As String() = tz.Split(Chr(10))
                        If tzStrs Is Nothing Then
                            Continue For
                        End If

                        InsertSys_qd_xmtz2(qdno, tzStrs)

                    ElseIf state = 2 Then
                        '如果编码没有则代表为定额，插入定额中,为公共的定额不需要分部
                        If Convert.IsDBNull(cursheet.GetRow(IRow1).GetCell(columnBH)) = True Then
                            Continue For
                        End If
                        ' Uses the current bill code as fx_no, so quota deduplication is scoped
                        ' per bill rather than globally.
                        Dim deno As String = GetPub_dekdenobydeno_QD(qdfbde, GetCellValue(cursheet.GetRow(IRow1).GetCell(columnBH)))
                        Dim name As String = GetCellValue(cursheet.GetRow(IRow1).GetCell(columnMC))
                        Dim dw As String = GetCellValue(cursheet.GetRow(IRow1).GetCell(columndw))
                        InsertPub_dek(qdfbde, deno, name, dw, IRow1)
                    End If
                Next
                '获取编码需要详加判断
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Numeric cells come back through VB's implicit Double-to-String conversion, so 3 becomes "3"
    ''' and 3.5 becomes "3.5"; formula, boolean, blank and error cells all return "".
    ''' </summary>
    Private Shared Function GetCellValue(cell As ICell) As String
        If cell Is Nothing Then
            Return ""
        Else
            Select Case cell.CellType
                Case CellType.String
                    Return cell.StringCellValue
                Case CellType.Numeric
                    Return cell.NumericCellValue
            End Select
            Return ""
        End If
    End Function
    ''' <summary>
    ''' On True, columnKey maps every required keyword to a column; on False its contents are
    ''' partial and must not be used. The check is a substring match, so a header such as "项目编码"
    ''' still counts for 编码.
    ''' </summary>
    Private Shared Function IsHaveKeyWords(row As IRow, columnsCount As Integer, iscs As Integer, ByRef columnKey As Collection) As Boolean
        If row Is Nothing Then
            Return False
        End If
        columnKey = New Collection
        Dim KeyCollect As Collection = New Collection
        ' The bill-only layout (iscs = 1) has no feature column, so only four keywords are
        ' required; the calculation layout also needs 特征.
        If iscs = 1 Then
            KeyCollect.Add("编码")
            KeyCollect.Add("名称")
            KeyCollect.Add("单位")
            KeyCollect.Add("序号")
        Else
            KeyCollect.Add("编码")
            KeyCollect.Add("名称")
            KeyCollect.Add("特征")
            KeyCollect.Add("单位")
            KeyCollect.Add("序号")
        End If
        ' A row with fewer cells than required keywords cannot hold them all and is rejected
        ' without scanning.
        If columnsCount < KeyCollect.Count Then
            Return False
        End If
        For i As Integer = 0 To columnsCount - 1
            If row.GetCell(i) Is Nothing Then
                Continue For
            End If
            ' CellType value 1 is NPOI's String type, so numeric and formula header cells are
            ' never matched.
            If row.GetCell(i).CellType <> 1 Then
                Continue For
            End If
            Dim value As String = row.GetCell(i).StringCellValue
            If Convert.IsDBNull(value) = True Then
                Continue For
            End If
            ' Returns as soon as every keyword has been claimed, without scanning the remaining
            ' cells.
            If KeyCollect.Count = 0 Then
                Return True
            End If
            ' Each cell claims at most one keyword, the first still-unmatched one in list order
            ' that it contains, and that keyword is removed so that later cells cannot take it. A
            ' cell reading "编码名称" therefore maps only 编码.
            For im As Integer = 1 To KeyCollect.Count
                If value.Contains(KeyCollect.Item(im)) = True Then
                    columnKey.Add(i, KeyCollect.Item(im))
                    KeyCollect.Remove(im)
                    Exit For
                End If
            Next
        Next
        '如果keycollection还有数据则说明不是
        If KeyCollect.Count = 0 Then
            Return True
        End If
        Return False
    End Function
    '插入到sys_qd_xmtz2中
    Private Shared Sub InsertSys_qd_xmtz2(ByVal pubqdno As String, ByVal tzStrs As String())
        If tzStrs Is Nothing OrElse tzStrs.Length = 0 Then
            Return
        End If
        Dim sql As String = "insert into sys_qd_xmtz2 values(?,?,?,?,?,?)"
        For i As Integer = 0 To tzStrs.Length - 1
            If tzStrs(i) = "" Then
                Continue For
            End If
            '如果(后有:
            Dim Str = tzStrs(i).Substring(tzStrs(i).IndexOf(")"c) + 1, tzStrs(i).Length - tzStrs(i).IndexOf(")"c) - 1)
            If Str = "" Then
                Continue For
            End If
            Dim bh As String = ""
            Dim nr As String = ""
            ' Splits at the first colon: "材质:钢" gives label "材质" and content "钢". A line without a
            ' colon keeps an empty label and the whole line as content.
            If Not Str.Contains(":") Then
                bh = ""
                nr = Str
            Else
                bh = Str.Substring(0, Str.IndexOf(":"c))
                nr = Str.Substring(Str.IndexOf(":"c) + 1, Str.Length - Str.IndexOf(":"c) - 1)
            End If
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(pubqdno)
            ' i + 1 comes from the position in the split array, so skipped blank lines still use
            ' up a number and the numbering follows the cell's original line positions.
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(bh)
            g_db.SqlParameters.Add(nr)
            g_db.SqlParameters.Add(i + 1)
            g_db.SqlParameters.Add(1)
            g_db.ExecSQLPara(sql, True, "插入公共项目特征出错！", CommandType.Text)
        Next
    End Sub

    ''' <summary>
    ''' Returns deno unchanged when no quota with that code exists under fx_no qdno, a Tnn-suffixed
    ''' variant when one does, and "" if the query fails.
    ''' </summary>
    Private Shared Function GetPub_dekdenobydeno_QD(qdno As String, deno As String) As String
        Dim ds As DataSet = Nothing
        Dim Sql_Str As String = "select de_no from pub_dek  where fx_no=? and de_no =?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(deno)
        If g_db.QueryInterfacePara(Sql_Str, ds, "IsExistSameQDNo出错") = False Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return deno
            '有主编号则获取后续编号
        Else
            Return GetPub_dekNextdeno(qdno, deno)
        End If
    End Function

    ''' <summary>
    ''' Collects every de_no under fx_no qdno that starts with deno and derives the next Tnn tag.
    ''' For example, existing 010101, 010101T01 and 010101T03 give values 0, 1 and 3, so the result
    ''' is 010101T04.
    ''' </summary>
    Private Shared Function GetPub_dekNextdeno(qdno As String, deno As String) As String
        Dim pre As String = deno
        Dim Sql_str As String = "select de_no from pub_dek where fx_no=? and de_no like ?"
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        g_db.SqlParameters.Add(pre & "%")
        If g_db.QueryInterfacePara(Sql_str, ds, "查询公共定额出错！") = False Then
            Return ""
        ElseIf ds.Tables(0).Rows.Count = 0 Then
            Return deno
        Else
            If Convert.IsDBNull(ds.Tables(0).Rows(0).Item(0)) = True Then
                Return pre
            End If
            Dim HaveT01N As Integer = 0
            Dim deArray As New ArrayList
            For Each item As DataRow In ds.Tables(0).Rows
                Dim value As Integer = 0
                If pre.Length = 0 Then
                Else
                    ' Replace removes every occurrence of pre, not only the leading one, before
                    ' the remainder is tested.
                    Dim str As String = CStr(item("de_no")).Replace(pre, "")
                    ' An exact match of the base code counts as 0, so a lone existing base code
                    ' produces T01.
                    If str = "" Then
                        deArray.Add(0)
                    ElseIf str.Length = 3 AndAlso str.Substring(0, 1) = "T" AndAlso IsNumeric(str.Substring(1, 2)) Then
                        value = str.Substring(1, 2)
                    Else
                        Continue For
                    End If
                    deArray.Add(value)
                End If
            Next
            ' This is reached when pre is empty or when no existing code has a recognized suffix;
            ' deno is then returned unchanged.
            If deArray.Count = 0 Then
                Return deno
            End If
            Dim hazimax As Integer = 0
            For i As Integer = 0 To deArray.Count - 1
                If CInt(deArray(i)) > hazimax Then
                    hazimax = deArray(i)
                Else
                    Continue For
                End If
            Next
            hazimax = hazimax + 1
            ' Pads to two digits: max 3 gives T04, max 9 gives T10, and from 100 upward the tag
            ' has three or more digits.
            If hazimax < 10 Then
                Return pre & "T0" & hazimax
            Else
                Return pre & "T" & hazimax
            End If
        End If
    End Function
    '清单返回1，定额返回2，其他返回0
    Private Shared Function IsQDFBDE(xh As String) As Integer
        If xh = "" Then
            Return 0
        End If
        ' The dot test runs before the numeric test, so "1.1", which IsNumeric accepts, is classed
        ' as a quota and not as a bill.
        If xh.Contains(".") Then
            Return 2
        End If
        If Not IsNumeric(xh) Then
            Return 0
        Else
            Return 1
        End If
    End Function
    '这里是对当前的清单依次是row依次递增n个判断是否存在，存在则返回同级编码或者上级编码的下一个
    Private Shared Function GetPub_qdkqdnoByqdno_QD(qdno As String, iscs As Integer) As String
        Dim ds As DataSet = Nothing
        Dim Sql_Str As String = "select * from  pub_qdk where qd_no=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(qdno)
        If g_db.QueryInterfacePara(Sql_Str, ds, "IsExistSameQDNo出错") = False Then
            Return ""
        End If
        If ds.Tables(0).Rows.Count = 0 Then
            Return qdno
            '有主编号则获取后续编号
        Else
            Return GetPub_qdkNextqdno(qdno, iscs)
        End If
    End Function
    ''' <summary>
    ''' Chooses the prefix to renumber under: AB001 when the code contains it, otherwise the first 4
    ''' characters for the bill-only layout or the first 9 otherwise. Codes shorter than that give
    ''' "". For example, 010101001001 in the calculation layout gives the prefix 010101001, and
    ''' existing suffixes 001 and 002 yield 010101001003.
    ''' </summary>
    Private Shared Function GetPub_qdkNextqdno(qdno As String, iscs As Integer) As String
        Dim pre As String = ""
        If qdno.Contains("AB001") Then
            pre = "AB001"
        Else
            If iscs = 1 Then
                If qdno.Length < 4 Then
                    Return ""
                Else
                    pre = qdno.Substring(0, 4)
                End If
            Else
                If qdno.Length < 9 Then
                    Return ""
                Else
                    pre = qdno.Substring(0, 9)
                End If
            End If
        End If

        Dim ds As DataSet = Nothing
        Dim Sql_Str As String = ""
        Sql_Str = "select qd_no from pub_qdk where qd_no like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre & "%")
        If g_db.QueryInterfacePara(Sql_Str, ds, "查询公共清单库失败！") = False Then
            Return ""
        End If
        Dim prearray As String() = Nothing
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return pre & "001"
        End If
        ReDim prearray(ds.Tables(0).Rows.Count - 1)
        Dim suffix As String
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            ' Copies the qd_no column into a string array for GetsSuffix.
            prearray(i) = ds.Tables(0).Rows(i).Item(0)
        Next
        suffix = GetsSuffix(pre, prearray)
        Return pre + suffix
    End Function

    ''' <summary>
    ''' Inserts twelve positional values in the table's column order: pid, 0, iscs, four empty
    ''' strings, code, name, unit, an empty string and orderid.
    ''' </summary>
    Private Shared Sub InsertPub_qdk(pid As Integer, qdno As String, iscs As Integer, name As String, dw As String, orderid As Integer)
        Dim sql As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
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
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Inserts fourteen positional values in the table's column order, with fx_no first, code, name
    ''' and unit in the tenth to twelfth places, and orderid last.
    ''' </summary>
    Private Shared Sub InsertPub_dek(fxno As String, no As String, name As String, dw As String, orderid As Integer)
        Dim sql As String = "insert into pub_dek values(?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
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
        g_db.SqlParameters.Add(no)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(dw)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(orderid)
        g_db.ExecSQLPara(sql, True, "保存公共定额库出错", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Considers only entries that begin with pre and continue with exactly three characters that
    ''' IsNumeric accepts, then returns the maximum plus one padded to three digits. With prefix AB
    ''' and entries AB001, AB005 and ABX, the result is 006; when no entry qualifies, it is 001.
    ''' From 999 upward the suffix has four digits.
    ''' </summary>
    Private Shared Function GetsSuffix(pre As String, Str As String()) As String
        Dim suffix As Integer = 0
        Dim suffix_max As Integer = 0
        If Str Is Nothing Then
            Return "001"
        End If
        For i As Integer = 0 To Str.Length - 1
            ' Entries no longer than the prefix have no suffix to read and are skipped.
            If Str(i).Length <= pre.Length Then
                Continue For
            End If
            If Str(i).Substring(0, pre.Length) = pre Then
                If Not IsNumeric(Str(i).Substring(pre.Length)) Then
                    Continue For
                Else
                    If Not Str(i).Substring(pre.Length).Length = 3 Then
                        Continue For
                    Else
                        suffix = Str(i).Substring(pre.Length)
                    End If
                End If
                suffix_max = Math.Max(suffix, suffix_max)
            Else
                Continue For
            End If
        Next
        suffix_max = suffix_max + 1
        If suffix_max < 10 Then
            Return "00" & suffix_max
        ElseIf suffix_max < 100 Then
            Return "0" & suffix_max
        Else
            Return suffix_max
        End If
    End Function


#Region "建筑"

    ''' <summary>
    ''' Handles the building layout. One bill per pid and iscs is ensured before scanning, and every
    ''' data row whose serial cell is numeric is inserted into pub_dek under that single bill.
    ''' </summary>
    Public Shared Sub EnterData2(ByVal cursheet As HSSFSheet, ByVal pid As Integer, ByVal iscs As Integer)
        Dim IRowBegin As Integer = cursheet.FirstRowNum
        Dim IRowEnd As Integer = cursheet.LastRowNum
        Dim iNum = 0
        ' Runs before the header search, so the bill exists or is created even when the sheet has
        ' no recognizable header row.
        Dim curPubQdNo As String = InsertCaleModeQd(pid, iscs)
        For IRow As Integer = IRowBegin To IRowEnd - 1
            If cursheet.GetRow(IRow) Is Nothing Then
                Continue For
            End If
            Dim cellCount = cursheet.GetRow(IRow).LastCellNum
            Dim ColumnKey As Collection = Nothing
            If IsHaveKeyWords1(cursheet.GetRow(IRow), cellCount, iscs, ColumnKey) = True Then
                Dim columnBH As Integer = ColumnKey.Item("编码")
                Dim columnMC As Integer = ColumnKey.Item("名称")
                Dim columnDw As Integer = ColumnKey.Item("单位")
                Dim columnxh As Integer = ColumnKey.Item("序号")
                '循环行
                For IRow1 As Integer = IRow + 1 To IRowEnd
                    Dim xh As String
                    If cursheet.GetRow(IRow1) Is Nothing Then
                        Continue For
                    End If
                    '小数点的不要，是小计这一行
                    If Convert.IsDBNull(cursheet.GetRow(IRow1).GetCell(columnxh)) = True Then
                        Continue For
                    End If
                    xh = GetCellValue(cursheet.GetRow(IRow1).GetCell(columnxh))
                    ' Rows whose serial cell is empty or non-numeric, such as titles and totals,
                    ' are skipped.
                    If IsNumeric(xh) = True Then
                    Else
                        Continue For
                    End If
                    If Convert.IsDBNull(cursheet.GetRow(IRow1).GetCell(columnBH)) = True Then
                        Continue For
                    End If
                    '是清单清单，是定额则插入
                    '如果编码则代表为定额，插入定额中,为公共的定额不需要分部
                    Dim deno As String = GetPub_dekdenobydeno_QD(curPubQdNo, GetCellValue(cursheet.GetRow(IRow1).GetCell(columnBH)))
                    Dim name As String = GetCellValue(cursheet.GetRow(IRow1).GetCell(columnMC))
                    Dim dw As String = GetCellValue(cursheet.GetRow(IRow1).GetCell(columnDw))
                    InsertPub_dek(curPubQdNo, deno, name, dw, IRow1)
                Next
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the qd_no of the first pub_qdk row for this pid and is_cs, or creates one when none
    ''' exists. If the query fails it returns "", and that value then becomes the fx_no of every
    ''' quota inserted by EnterData2.
    ''' </summary>
    Private Shared Function InsertCaleModeQd(fbId As Integer, iscs As Integer) As String
        Dim sql_str As String = "Select qd_no FROM pub_qdk WHERE pid=? And is_cs=?"
        Dim ds As New DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(fbId)
        g_db.SqlParameters.Add(iscs)
        If g_db.QueryInterfacePara(sql_str, ds, "查询公共清单出错！") = False Then
            Return ""
        Else
            If ds.Tables(0).Rows.Count = 0 Then
                Return InsertPub_qdk1(fbId, iscs, 1)
            Else
                Return ds.Tables(0).Rows(0).Item(0)
            End If
        End If
    End Function
    '建筑的不用区分iscs
    Private Shared Function InsertPub_qdk1(pid As Integer, ByVal iscs As Integer, orderid As Integer) As String
        ' The constant 10000 fills the second column, which InsertPub_qdk fills with 0.
        Dim xh As Integer = 10000
        ' The prefix evaluates to "AB", so the new bill gets codes like AB001, AB002 and so on,
        ' based on the existing AB codes with three-digit suffixes.
        Dim qdno As String = GetPub_qdkNextqdno("AB001".Substring(0, 2))
        Dim sql As String = "insert into pub_qdk values(?,?,?,?,?,?,?,?,?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pid)
        g_db.SqlParameters.Add(xh)
        g_db.SqlParameters.Add(iscs)
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add(qdno)
        ' Name and unit stay empty because this bill only serves as the parent for the sheet's
        ' quotas.
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        g_db.SqlParameters.Add("")
        ' The only caller passes 1, so this bill is stored with orderid 2.
        g_db.SqlParameters.Add(orderid + 1)
        g_db.ExecSQLPara(sql, True, "保存公共清单库出错", CommandType.Text)
        Return qdno
    End Function
    ''' <summary>
    ''' Prefix-only overload: lists every pub_qdk code starting with pre and appends the next
    ''' three-digit suffix from GetsSuffix, or 001 when there are no codes.
    ''' </summary>
    Private Shared Function GetPub_qdkNextqdno(pre As String) As String
        Dim ds As DataSet = Nothing
        Dim Sql_Str As String = "select qd_no from pub_qdk where qd_no like ?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(pre & "%")
        If g_db.QueryInterfacePara(Sql_Str, ds, "查询公共清单库失败！") = False Then
            Return ""
        End If
        Dim prearray As String() = Nothing
        If ds Is Nothing OrElse ds.Tables Is Nothing OrElse ds.Tables(0).Rows.Count = 0 Then
            Return pre & "001"
        End If
        ReDim prearray(ds.Tables(0).Rows.Count - 1)
        Dim suffix As String
        For i As Integer = 0 To ds.Tables(0).Rows.Count - 1
            prearray(i) = ds.Tables(0).Rows(i).Item(0)
        Next
        suffix = GetsSuffix(pre, prearray)
        Return pre + suffix
    End Function
    ''' <summary>
    ''' Matches IsHaveKeyWords but always requires the same four keywords, without 特征, whatever the
    ''' value of iscs.
    ''' </summary>
    Private Shared Function IsHaveKeyWords1(row As IRow, columnsCount As Integer, iscs As Integer, ByRef columnKey As Collection) As Boolean
        If row Is Nothing Then
            Return False
        End If
        columnKey = New Collection
        Dim KeyCollect As Collection = New Collection
        KeyCollect.Add("编码")
        KeyCollect.Add("名称")
        KeyCollect.Add("单位")
        KeyCollect.Add("序号")
        If columnsCount < KeyCollect.Count Then
            Return False
        End If
        For i As Integer = 0 To columnsCount - 1
            If row.GetCell(i) Is Nothing Then
                Continue For
            End If
            If row.GetCell(i).CellType <> 1 Then
                Continue For
            End If
            Dim value As String = row.GetCell(i).StringCellValue
            If Convert.IsDBNull(value) = True Then
                Continue For
            End If
            If KeyCollect.Count = 0 Then
                Return True
            End If
            For im As Integer = 1 To KeyCollect.Count
                If value.Contains(KeyCollect.Item(im)) = True Then
                    columnKey.Add(i, KeyCollect.Item(im))
                    KeyCollect.Remove(im)
                    Exit For
                End If
            Next
        Next
        If KeyCollect.Count = 0 Then
            Return True
        End If
        Return False
    End Function
#End Region
End Class
