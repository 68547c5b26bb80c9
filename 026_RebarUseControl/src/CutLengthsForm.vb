' Edits per-rebar-type cut lengths and diameter ranges in a banded grid and saves them to table
' ins_cpt_item_rebar_dcjtcd. On load, the diameter dictionaries go into bzzjCol, and loadDccd
' builds col, one list of entries per grid row, either from stored rows or, when none are stored,
' from XML defaults. Those lists are flattened into a DataTable whose columns pair a range and a
' length for each steel grade group. Each edit is checked in the table's ColumnChanging handler,
' and then Save deletes and rewrites the whole table. CustomDrawCell reads col to tint non-default
' cells, so col must stay in step with the grid's row order.
Imports DataStructureLib
Imports RebarEngine
Imports DevExpress.XtraGrid.Views.Base
Imports SqlDbOperating.DBOperationClass
Imports SqlDbOperating.SqlPublicModule

Public Class CutLengthsForm
    ''' <summary>
    ''' Holds one List(Of DCCDCtructure) per grid row, in load order; CustomDrawCell reads item
    ''' row+1 because Collection is 1-based.
    ''' </summary>
    Public col As New Collection
    ''' <summary>
    ''' 保存钢筋类型直径字典数据
    ''' </summary>
    Public bzzjCol As New Collection


    Private Sub NewDcjdDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        BaseControlLib.ControlHelper.AppearanceSetting.SetBandedGridViewAppearance(BandedGridView1)

        '加载类型直径字典数据
        bzzjCol = New Collection
        ' DataTableColumnChanging later reads this collection with the string keys "1", "2" and
        ' "3".
        RebarDbUtility.LoadPrjRebarZJ(bzzjCol)

        ' Cleared first because loadDccd refills it from the XML description.
        labRemak.Text = ""
        '加载长度和直径初始数据
        col = New Collection
        loadDccd(col)



        ' 创建一个DataTable对象
        Dim mdt As New DataTable()
        ' Holds the editable column names, so an entry whose grade group has no column here is
        ' dropped when rows are filled.
        Dim listCol As New List(Of String)
        ' 定义DataTable的列
        mdt.Columns.Add("钢筋类型", GetType(String))
        mdt.Columns.Add("HPB235,HPB300直径范围", GetType(String))
        mdt.Columns.Add("HPB235,HPB300长度", GetType(String))
        listCol.Add("HPB235,HPB300直径范围")
        listCol.Add("HPB235,HPB300长度")
        mdt.Columns.Add("HRB335,HRB335E,HRBF335,HRBF335E直径范围", GetType(String))
        mdt.Columns.Add("HRB335,HRB335E,HRBF335,HRBF335E长度", GetType(String))
        listCol.Add("HRB335,HRB335E,HRBF335,HRBF335E直径范围")
        listCol.Add("HRB335,HRB335E,HRBF335,HRBF335E长度")
        mdt.Columns.Add("HRB400,HRB400E,HRBF400,HRBF400E,RRB400,HRB500,HRB500E,HRBF500,HRBF500E直径范围", GetType(String))
        mdt.Columns.Add("HRB400,HRB400E,HRBF400,HRBF400E,RRB400,HRB500,HRB500E,HRBF500,HRBF500E长度", GetType(String))
        listCol.Add("HRB400,HRB400E,HRBF400,HRBF400E,RRB400,HRB500,HRB500E,HRBF500,HRBF500E直径范围")
        listCol.Add("HRB400,HRB400E,HRBF400,HRBF400E,RRB400,HRB500,HRB500E,HRBF500,HRBF500E长度")
        mdt.Columns.Add("冷轧带肋钢筋直径范围", GetType(String))
        mdt.Columns.Add("冷轧带肋钢筋长度", GetType(String))
        listCol.Add("冷轧带肋钢筋直径范围")
        listCol.Add("冷轧带肋钢筋长度")
        mdt.Columns.Add("冷轧扭钢筋直径范围", GetType(String))
        mdt.Columns.Add("冷轧扭钢筋长度", GetType(String))
        listCol.Add("冷轧扭钢筋直径范围")
        listCol.Add("冷轧扭钢筋长度")


        For Each coli As List(Of DCCDCtructure) In col
            If coli.Count = 0 Then Continue For
            Dim newRow As DataRow = mdt.NewRow()
            For Each cola As DCCDCtructure In coli
                ' GH is the full comma-separated grade group, for example "HPB235,HPB300", so it
                ' must match the column prefix exactly.
                If listCol.Contains(cola.GH & "直径范围") Then
                    newRow(cola.GH & "直径范围") = cola.zjfw
                End If
                If listCol.Contains(cola.GH & "长度") Then
                    newRow(cola.GH & "长度") = cola.CD
                End If
            Next
            ' The row label comes from the first entry's caption.
            newRow("钢筋类型") = coli.Item(0).caption

            ' 添加行到DataTable
            mdt.Rows.Add(newRow)
        Next


        '绑定数据源
        GridControl1.DataSource = mdt
        ' Attached after the rows are added, so filling the table skips validation; Button2 reruns
        ' this method, which binds a fresh table with its own handler.
        AddHandler mdt.ColumnChanging, AddressOf DataTableColumnChanging


    End Sub

    ''' <summary>
    ''' Returns True when CInt succeeds. CInt rounds fractions instead of rejecting them, so "12.5"
    ''' passes here and the caller's CDbl = CInt check rejects it. Text beyond Integer range throws
    ''' and gives False.
    ''' </summary>
    Private Function BoolIntegerRange(ByVal value As String) As Boolean
        Try
            Dim i As Integer = CInt(value)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function


    ''' <summary>
    ''' Checks a proposed cell value before the DataTable commits it. A rejection sets ProposedValue
    ''' back to the row's current value, and any exception, such as a missing dictionary key,
    ''' reverts silently.
    ''' </summary>
    Sub DataTableColumnChanging(sender As Object, e As DataColumnChangeEventArgs)

        Try


            Dim proposedValue As String = e.ProposedValue.ToString()

            If proposedValue Is Nothing OrElse proposedValue.ToString().Length = 0 Then
                MsgBox("输入的值应不为空值！", MsgBoxStyle.Information, "提示")
                ' 如果新值不等于旧值，保持原来的值
                e.ProposedValue = e.Row(e.Column)
                Exit Sub
            End If

            ' An unchanged value skips validation.
            If proposedValue.Equals(e.Row(e.Column).ToString()) Then

                Exit Sub
            End If

            ' 检查是否是长度,长度都为整数
            If e.Column.ColumnName.Contains("长度") Then
                ' A length must be an integer in [500, 5000000]. "499" fails the lower bound,
                ' "600.5" fails because CDbl gives 600.5 but CInt gives 600, and "6000000" fails
                ' the upper bound. A non-numeric value makes the left side True, so OrElse never
                ' evaluates the CInt on the right.
                If Not (IsNumeric(proposedValue) AndAlso BoolIntegerRange(proposedValue) AndAlso CDbl(proposedValue) = CInt(proposedValue) AndAlso CInt(proposedValue) >= 500) OrElse CInt(proposedValue) > 5000000 Then
                    e.ProposedValue = e.Row(e.Column)
                    MsgBox("请输入[500,5000000]之间的整数！", MsgBoxStyle.Information, "提示")
                End If
            ElseIf e.Column.ColumnName.Contains("直径范围") Then
                Dim zjTYpe As String = e.Column.ColumnName.Replace("直径范围", "")

                ' Key 1 is used for every column except the cold-rolled ribbed (2) and cold-rolled
                ' twisted (3) groups.
                Dim zjIndex As Integer = 1

                If zjTYpe.Equals("冷轧带肋钢筋") Then
                    zjIndex = 2
                ElseIf zjTYpe.Equals("冷轧扭钢筋") Then
                    zjIndex = 3
                End If
                ''取到该类型当初直径数据
                Dim listZJ As List(Of String) = bzzjCol(CStr(zjIndex))

                If listZJ Is Nothing OrElse listZJ.Count = 0 Then
                    MsgBox("获取类型直径字典错误！", MsgBoxStyle.Information, "提示")
                    ' 如果新值不等于旧值，保持原来的值
                    e.ProposedValue = e.Row(e.Column)

                    Exit Sub
                End If

                '检查输入的值
                Dim msg As String = ""
                ' Fills msg with the reason shown to the user when the range is rejected.
                If Not CheckZjRange(proposedValue, listZJ, msg) Then
                    MsgBox(msg, MsgBoxStyle.Information, "提示")
                    ' 如果新值不等于旧值，保持原来的值
                    e.ProposedValue = e.Row(e.Column)
                    Exit Sub
                End If
            End If

        Catch ex As Exception

            e.ProposedValue = e.Row(e.Column)
        End Try
        ' 允许设置新值

    End Sub

    ''' <summary>
    ''' 检查直径输入数据是否合法
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="listZJ"></param>
    ''' <param name="msg"></param>
    ''' <returns></returns>
    Private Function CheckZjRange(ByVal value As String, ByVal listZJ As List(Of String), ByRef msg As String) As Boolean
        ' Expects "lower~upper". With a dictionary of "6","8","10","12", "8~12" passes, "12~8"
        ' fails the order check, "4~8" fails the lower bound and "7~10" fails the dictionary
        ' check.
        Dim add As String() = value.Split("~"c)
        If add.Length <> 2 Then
            msg = "格式输入错误！"
            Return False
        End If

        If Not IsNumeric(add(0)) OrElse Not IsNumeric(add(1)) Then
            msg = "格式输入错误！"
            Return False
        End If

        If CDbl(add(0)) > CDbl(add(1)) Then
            msg = "直径下限不能大于上限！"
            Return False
        End If

        ' The bounds come from the first and last dictionary entries, so the list is read as
        ' ascending.
        If CDbl(add(0)) < CDbl(listZJ(0)) Then
            msg = "直径不不能小于" & listZJ(0) & "！"
            Return False
        End If
        If CDbl(add(1)) > CDbl(listZJ(listZJ.Count - 1)) Then
            msg = "直径不不能大于" & listZJ(listZJ.Count - 1) & "！"
            Return False
        End If
        ' Membership is an exact string match, so "8.0" fails even when "8" is listed.
        If Not listZJ.Contains(add(0)) Then
            msg = "直径" & add(0) & "不在字典中！"
            Return False
        End If
        If Not listZJ.Contains(add(1)) Then
            msg = "直径" & add(1) & "不在字典中！"
            Return False
        End If
        Return True

    End Function

    '删除表ins_cpt_item_rebar_dcjtcd数据
    Private Sub deleteStellDcjtcdSql()
        ' Removes every row; Save and Button2 both run this before rebuilding.
        Dim sqlStr As String = "delete  from ins_cpt_item_rebar_dcjtcd"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sqlStr, True, "错误", CommandType.Text)
    End Sub


    ''' <summary>
    ''' 保存数据方法
    ''' </summary>
    Sub Save()
        '删除表ins_cpt_item_rebar_dcjtcd数据
        deleteStellDcjtcdSql()

        '保存钢筋直径长度数据
        For i As Integer = 0 To BandedGridView1.RowCount - 1
            ' Rows are read through the view, so the grid's current row order decides the insert
            ' order.
            Dim dtRow As DataRow = BandedGridView1.GetDataRow(i)
            Dim gjtype As String = dtRow.Item("钢筋类型").ToString()
            Dim ZJfw As String = ""
            Dim CD As String = ""
            ' Starts at 1 to skip the type column. Grid columns are read as alternating range then
            ' length, so at each even j both values for one grade group are set and one record is
            ' written per group.
            For j As Integer = 1 To BandedGridView1.Columns.Count - 1

                ''获取所有列所在的物理分组，物理分组的父分组为最上层的分组

                Dim TaegetBand As DevExpress.XtraGrid.Views.BandedGrid.GridBand = BandedGridView1.Columns.Item(j).OwnerBand


                ' Stripping both suffixes from the field name leaves the grade group, which is
                ' stored as group_type.
                Dim name As String = BandedGridView1.Columns.Item(j).FieldName.Replace("直径范围", "").Replace("长度", "")

                ' Matches on the caption, which for these columns is the bare suffix rather than
                ' the field name.
                If BandedGridView1.Columns.Item(j).Caption = "直径范围" Then
                    ZJfw = dtRow(BandedGridView1.Columns.Item(j).FieldName).ToString()
                End If
                If BandedGridView1.Columns.Item(j).Caption = "长度" Then
                    CD = dtRow(BandedGridView1.Columns.Item(j).FieldName).ToString()
                End If

                If j Mod 2 = 0 Then
                    insertStelldcjtcdSql(name & "_" & gjtype, ZJfw, CD)
                End If

            Next

        Next

    End Sub

    '插入表ins_cpt_item_rebar_dcjtcd数据
    Private Sub insertStelldcjtcdSql(ByVal name As String, ByVal caption As String, ByVal value As String)
        '先获取表ID
        Dim nextID As Integer = GetTableNextID("ins_cpt_item_rebar_dcjtcd")
        ' There is no column list, so the four parameters follow the table's column order: the ID
        ' from GetTableNextID, then the name, the range and the length.
        Dim sqlStr As String = "insert into ins_cpt_item_rebar_dcjtcd values" & "(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(nextID)
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(caption)
        g_db.SqlParameters.Add(value)
        g_db.ExecSQLPara(sqlStr, True, "错误", CommandType.Text)
    End Sub

    ''' <summary>
    ''' 加载长度和直径初始数据
    ''' </summary>
    ''' <param name="bhcValue"></param>
    Public Sub loadDccd(ByRef bhcValue As Microsoft.VisualBasic.Collection)

        ' The ByRef argument is replaced, so the caller's Collection instance is discarded.
        bhcValue = New Microsoft.VisualBasic.Collection
        Dim dctcdCol As Collection = SqlRebarData.GetNewDCJTCol()
        Dim msmempty As Boolean = False
        ' With no stored rows, every value comes from the defaults and no changed flags are set.
        If dctcdCol Is Nothing = True OrElse dctcdCol.Count = 0 Then
            msmempty = True
        End If
        '获取表单中的默认值
        Dim cbbData As Collection = Nothing
        XmlRebarData.GetXmlGjProjectParamArray.GetCbbDate(cbbData)
        Dim cbbDefaultValue As String = Nothing
        ' A dccd default in the form parameters overrides every XML length, but only when nothing
        ' is stored.
        If cbbData.Contains("dccd") Then
            Dim rp = TryCast(cbbData("dccd"), RebarProperty)
            cbbDefaultValue = rp.defVlaue
        End If

        Dim dccd As RebarEngine.Data.XmlGjDCCDFileArrayCols = XmlRebarData.GetXmlGjDCCDFileArrayCols()

        labRemak.Text = ExpressValueUtility.StringWrap(dccd.Describe)

        ' Each XmlGjDCCDFileArray becomes one grid row, and each XmlGjDCCDFile inside it becomes
        ' one grade-group entry.
        For Each dccdi As RebarEngine.Data.XmlGjDCCDFileArrayCol In dccd.mlist
            For i As Integer = 0 To dccdi.mlist.Count - 1
                Dim file As RebarEngine.Data.XmlGjDCCDFileArray = dccdi.mlist.Item(i)
                Dim listdcjd1 As New List(Of DCCDCtructure)
                For j As Integer = 0 To file.mlist.Count - 1
                    Dim file1 As RebarEngine.Data.XmlGjDCCDFile = file.mlist.Item(j)
                    Dim dccdDate1 As New DCCDCtructure
                    Dim zjfwVal As String = ""
                    Dim cdVal As String = ""
                    If msmempty Then
                        zjfwVal = file1.defaults
                        If cbbDefaultValue IsNot Nothing Then
                            cdVal = cbbDefaultValue
                        Else
                            cdVal = file1.CD
                        End If
                    Else
                        ' Stored values form a flat 1-based collection read as five entries per
                        ' row: i = 1 and j = 2 give index 8.
                        Dim index As Integer = i * 5 + j + 1
                        ' Each stored item is read as "range,length"; ranges use "~", so the comma
                        ' split leaves two parts.
                        Dim dccdV() As String = dctcdCol(index).ToString().Split(","c)
                        zjfwVal = dccdV(0)
                        If file1.defaults.ToString() <> zjfwVal Then
                            ' The flags mark stored values that differ from the XML defaults.
                            dccdDate1.zjfwBoolen = True
                        End If
                        cdVal = dccdV(1)
                        If file1.CD.ToString <> cdVal Then
                            dccdDate1.cdBoolen = True
                        End If
                    End If
                    ' The defaults are kept so CustomDrawCell can compare against them.
                    dccdDate1.DefaultCd = file1.CD
                    dccdDate1.DefaultZjfw = file1.defaults
                    dccdDate1.name = file1.gjtype & "_" & file1.caption
                    dccdDate1.CD = cdVal
                    dccdDate1.zjfw = zjfwVal
                    dccdDate1.GH = file1.gjtype
                    dccdDate1.caption = file1.caption
                    listdcjd1.Add(dccdDate1)

                Next
                bhcValue.Add(listdcjd1)
            Next
        Next
    End Sub

    ''' <summary>
    ''' 设置长度为定尺长度
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ComboBox2.Text Is Nothing OrElse ComboBox2.Text = "" Then
            Return
        End If
        ' Applies the same integer rule as length cells, [500, 5000000].
        If Not (IsNumeric(ComboBox2.Text) AndAlso BoolIntegerRange(ComboBox2.Text) AndAlso CDbl(ComboBox2.Text) = CInt(ComboBox2.Text) AndAlso CInt(ComboBox2.Text) >= 500) OrElse CInt(ComboBox2.Text) > 5000000 Then
            MsgBox("输入不合法，请输入数字！", MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If

        '遍历所有行数
        For i As Integer = 0 To BandedGridView1.RowCount - 1
            '遍历所有列数
            For j As Integer = 1 To BandedGridView1.Columns.Count - 1
                ' Every column whose caption contains 长度 gets the value in every row; each write
                ' passes through the DataTable's ColumnChanging validation.
                If BandedGridView1.Columns.Item(j).Caption.Contains("长度") Then
                    BandedGridView1.SetRowCellValue(i, BandedGridView1.Columns.Item(j).FieldName, ComboBox2.Text)
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' 重置钢筋常用长度和直径范围
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '删除缓存数据
        deleteStellDcjtcdSql()
        ' With the table emptied, loadDccd falls back to defaults, so the grid is rebuilt from XML
        ' values.
        NewDcjdDlg_Load(Nothing, Nothing)
    End Sub

    Private Sub BandedGridView1_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles BandedGridView1.CustomDrawCell
        Dim row As Integer = e.RowHandle
        Dim colp As Integer = e.Column.VisibleIndex
        ' Visible column 0 is the type label and has no default.
        If colp = 0 Then
            Exit Sub
        End If

        ' Rows beyond the end of col are drawn unchanged.
        If col.Count < row + 1 Then
            Exit Sub
        End If

        Dim listcar As List(Of DCCDCtructure) = col.Item(row + 1)
        For Each lcd As DCCDCtructure In listcar
            ' Entries are matched by their grade group appearing in the field name, so only the
            ' cell's own group is compared.
            If e.Column.FieldName.Contains(lcd.GH) = False Then
                Continue For
            End If
            If e.Column.Caption = "直径范围" Then
                ' The cell is compared with its default rather than the stored value, so a stored
                ' value equal to its default is not tinted.
                If e.CellValue.ToString() <> lcd.DefaultZjfw Then
                    e.Appearance.BackColor = Color.RosyBrown
                End If
            Else
                If e.CellValue.ToString() <> lcd.DefaultCd Then
                    e.Appearance.BackColor = Color.RosyBrown
                End If
            End If

        Next

    End Sub

    Private Sub BandedGridView1_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles BandedGridView1.CellValueChanged
        ' Every committed cell edit rewrites the whole table, not only the changed row.
        Save()
    End Sub
End Class
