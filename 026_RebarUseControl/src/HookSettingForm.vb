' Lets a user view and edit hook length settings in two alternative grids, and saves the edits to
' the database. init reads the project mode from prj_project. It then builds the first table from
' XML defaults overlaid with stored values, and the second table from RebarDbUtility.loadWGCD. The
' radio buttons choose which grid is visible and store that mode. Edits are checked against regex
' rules before saving: the first table saves each cell into ins_cpt_item_rebar_wghd1, while the
' second rewrites all of ins_cpt_item_rebar_wghd. Cells that differ from their default are painted
' RosyBrown.
Imports DataStructureLib
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports ProjectXmlAndImge
Imports RebarEngine
Imports SqlDbOperating

Public Class HookSettingForm
    ''' <summary>
    ''' Option lists for the second table, keyed by a BHSCtructure name. Each holds a
    ''' comma-separated string that GridView1 splits into combo box items.
    ''' </summary>
    Private listCol As New Collection
    ''' <summary>
    ''' Keyed by BHSCtructure name and holding the default used to highlight changed cells in the
    ''' second table. Only the first value added for a name is kept.
    ''' </summary>
    Private DefalutValueCol As New Collection  '默认值列表
    ''' <summary>
    ''' Maps a grade caption to (column key to XML default). It is rebuilt by each LoadHookTable1
    ''' call and read by the first table's draw and edit handlers.
    ''' </summary>
    Public wgNewValue As Dictionary(Of String, Dictionary(Of String, String)) = New Dictionary(Of String, Dictionary(Of String, String))
    Private Sub NewWGCDDlg_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both grids fill the same area, and the radio buttons decide which one is visible.
        GridControl1.Dock = DockStyle.Fill
        GridControl2.Dock = DockStyle.Fill
        GridView1.Columns(0).BestFit()
    End Sub

    ''' <summary>
    ''' Fills all the shared collections and both tables, and Button_Refresh calls it again after
    ''' clearing stored values. The collections are recreated so that repeated calls keep no stale
    ''' keys.
    ''' </summary>
    Public Sub init()
        listCol = New Collection
        DefalutValueCol = New Collection
        Dim sSql As String = "select * from prj_project"
        Dim ds As DataSet = New DataSet
        g_db.SqlParameters.Clear()
        g_db.QueryInterfacePara(sSql, ds, "")
        If Not ds Is Nothing Then
            If ds.Tables.Count > 0 Then
                If ds.Tables(0).Rows.Count > 0 Then
                    ' A first project row with code "2" selects the second table, and any other
                    ' code selects the first. With no rows, both radio buttons stay as they are.
                    ' Setting Checked raises CheckedChanged only when the state changes, and that
                    ' handler writes the code back and sets grid visibility.
                    If ds.Tables(0).Rows(0).Item("code").ToString = "2" Then
                        RadioButton2.Checked = True
                    Else
                        RadioButton1.Checked = True
                    End If
                End If
            End If
        End If
        LoadHookTable1()
        LoadHookTable2()
    End Sub

    ''' <summary>
    ''' 加载表一：区分钢筋级别
    ''' </summary>
    Private Sub LoadHookTable1()
        ' Stored overrides, looked up below by collection keys of the form "grade_columnKey".
        Dim wgValue As Collection = SqlRebarData.GetWGCDLyCol1()

        wgNewValue = New Dictionary(Of String, Dictionary(Of String, String))  '弯钩增加值在模式中配置后的默认值
        LoadNewWGCDXML1(wgNewValue)

        Dim dt As DataTable = New DataTable()
        dt.Columns.Add("钢筋级别", GetType(String))
        ' The columns are the union of all column keys across grades, so a grade lacking a key
        ' gets an empty cell in that column.
        For Each p As KeyValuePair(Of String, Dictionary(Of String, String)) In wgNewValue
            For Each de As KeyValuePair(Of String, String) In p.Value
                If dt.Columns.Contains(de.Key) Then
                Else
                    dt.Columns.Add(de.Key, GetType(String))
                End If
            Next
        Next
        For Each p As KeyValuePair(Of String, Dictionary(Of String, String)) In wgNewValue
            Dim dr As DataRow = dt.NewRow()
            dr("钢筋级别") = p.Key
            For Each de As KeyValuePair(Of String, String) In p.Value
                ' For grade G and column key K, a stored entry under "G_K" wins over the XML
                ' default. For example, if the XML default for K is "10" and the store holds "G_K"
                ' = "5*d", the cell shows 5*d.
                If wgValue.Contains(p.Key & "_" & de.Key) Then
                    dr(de.Key) = wgValue(p.Key & "_" & de.Key).ToString
                Else
                    dr(de.Key) = de.Value
                End If


            Next
            dt.Rows.Add(dr)
        Next
        GridControl1.DataSource = dt
    End Sub
    ''' <summary>
    ''' 加载表一：区分钢筋级别xml中的数据
    ''' </summary>
    ''' <param name="wgValue">标题为固定标题，，第二层字典固定包含两个标题，，value值为根据根据系统类型设置的XML中确定的名字</param>
    Private Sub LoadNewWGCDXML1(ByRef wgValue As Dictionary(Of String, Dictionary(Of String, String)))
        ' Because the parameter is ByRef, the caller's dictionary is replaced. When loadXml
        ' returns Nothing, the caller gets an empty dictionary, and the first table has only the
        ' 钢筋级别 column and no rows.
        wgValue = New Dictionary(Of String, Dictionary(Of String, String))
        Dim docConfig As New docConfigLib()
        Dim path As String = PubModule.CalDoc.SysPath + "\GjConfig\弯钩增加值表一.xml"
        Dim doc As Xml.XmlDocument = docConfig.loadXml(path)
        If doc Is Nothing Then Return
        Dim roots As System.Xml.XmlNodeList = doc.GetElementsByTagName("root") '获取这个元素对象
        If Not roots Is Nothing AndAlso roots.Count > 0 Then
            Dim root As System.Xml.XmlElement = roots.Item(0) '对第i个创建一个xmlelement对象
            ' The label text comes from the Describe attribute of the first element named root.
            Label1.Text = ExpressValueUtility.StringWrap(root.GetAttribute("Describe"))
        End If
        Dim rootElement As Xml.XmlElement = doc.DocumentElement
        Dim criterions As Xml.XmlNodeList = rootElement.GetElementsByTagName("criterion") '获取这个元素对象
        For i As Integer = 0 To criterions.Count - 1
            Dim node As Xml.XmlElement = criterions.Item(i)
            Dim nodList As Xml.XmlNodeList = node.GetElementsByTagName("Node")
            For j As Integer = 0 To nodList.Count - 1
                Dim element As Xml.XmlElement = nodList.Item(j)
                Dim dic As Dictionary(Of String, String) = New Dictionary(Of String, String)
                Dim key As String = element.GetAttribute("caption") '区分钢筋级别
                ' Node elements with the same caption, even under different criterion elements,
                ' merge into one inner dictionary.
                If wgValue.ContainsKey(key) Then
                    dic = wgValue(key)
                Else
                    wgValue.Add(key, dic)
                End If

                Dim children As Xml.XmlNodeList = element.GetElementsByTagName("Param")
                For l As Integer = 0 To children.Count - 1
                    Dim param As Xml.XmlElement = children.Item(l)
                    Dim gjtype As String = param.GetAttribute("gjtype")
                    Dim CD As String = param.GetAttribute("CD")
                    Dim defaultValue As String = param.GetAttribute("default")
                    ' The column key is gjtype and CD joined with no separator. When a key
                    ' repeats, the later Param's default replaces the earlier one.
                    Dim key2 As String = gjtype & CD
                    If dic.ContainsKey(key2) Then
                        dic(key2) = defaultValue
                    Else
                        dic.Add(key2, defaultValue)
                    End If
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Handles edits in the first table; it reads the 钢筋级别 column, which only that table has. The
    ''' row is taken from the focused row. Invalid input is rolled back, and valid input is
    ''' normalized and saved as one row per grade and column.
    ''' </summary>
    Private Sub BandedGridView1_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles BandedGridView1.CellValueChanged
        Dim rowself As Integer = BandedGridView1.FocusedRowHandle
        Dim datarow As DataRow = BandedGridView1.GetDataRow(rowself)
        If datarow Is Nothing Then Return
        Dim cn As String = datarow.Item("钢筋级别").ToString
        Dim cd As String = e.Column.FieldName '程度
        Dim cdValue As String = e.Value.ToString '具体值
        Dim msg As String = ""
        If Not CheckNewValue(cdValue, cd, msg) Then
            MsgBox(msg, MsgBoxStyle.Information, "提示")
            '还原表格中的值
            Dim sSql222 As String = "Select value from ins_cpt_item_rebar_wghd1 where name=? and caption=?"
            Dim ds As DataSet = New DataSet
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(cn)
            g_db.SqlParameters.Add(cd)
            g_db.QueryInterfacePara(sSql222, ds, "")
            Dim Value222 As String = ""
            ' The restore order is: the stored value for this grade and column, then the XML
            ' default, then an empty string.
            If ds Is Nothing OrElse ds.Tables.Count = 0 OrElse ds.Tables(0).Rows.Count = 0 Then
                If wgNewValue.ContainsKey(cn) AndAlso wgNewValue(cn).ContainsKey(cd) Then Value222 = wgNewValue(cn)(cd).ToString
            Else
                Value222 = ds.Tables(0).Rows(0)(0).ToString
            End If
            datarow.Item(e.Column.AbsoluteIndex) = Value222
            Return
        End If
        ' Lowercases everything and then upper-cases pzd, so "5*D+Pzd" becomes "5*d+PZD" and
        ' stored text always has one form.
        Dim Value As String = e.Value.ToString.ToLower
        Value = Value.Replace("pzd", "PZD")
        datarow.Item(e.Column.AbsoluteIndex) = Value
        ' Deleting before inserting keeps at most one stored row per grade and column. The new row
        ' takes the next ID from GetTableNextID, with values in table column order: ID, name,
        ' caption, value.
        Dim sql As String = "delete from ins_cpt_item_rebar_wghd1 where name=? and caption=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(cn)
        g_db.SqlParameters.Add(cd)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
        Dim ID As String = DBOperationClass.GetTableNextID("ins_cpt_item_rebar_wghd1").ToString
        sql = "insert into ins_cpt_item_rebar_wghd1 values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ID)
        g_db.SqlParameters.Add(cn)
        g_db.SqlParameters.Add(cd)
        g_db.SqlParameters.Add(Value)
        g_db.ExecSQLPara(sql, True, "", CommandType.Text)
    End Sub
    ''' <summary>
    ''' Compares each cell of the first table with its XML default in wgNewValue. The grade column
    ''' is skipped, and grades or column keys missing from wgNewValue are never highlighted.
    ''' </summary>
    Private Sub BandedGridView1_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles BandedGridView1.CustomDrawCell
        Dim mColumn As String = e.Column.FieldName
        If mColumn = "钢筋级别" Then Exit Sub
        Dim cellValue As String = e.CellValue.ToString
        Dim datarow As DataRow = BandedGridView1.GetDataRow(e.RowHandle)
        If datarow Is Nothing Then Return
        Dim ganjinclass As String = datarow.Item("钢筋级别").ToString
        If Not wgNewValue.ContainsKey(ganjinclass) Then
            Return
        End If
        Dim dic As Dictionary(Of String, String) = wgNewValue.Item(ganjinclass)
        If Not dic.ContainsKey(mColumn) Then
            Return
        End If
        Dim preValue As String = dic.Item(mColumn)
        If Not preValue = cellValue Then
            e.Appearance.BackColor = Color.RosyBrown
        End If
    End Sub
    ''' <summary>
    ''' 校验输入值是否有效
    ''' </summary>
    ''' <param name="value">输入的新值,value值为胶体时候，，应该考虑转换成小写</param>
    ''' <param name="columnName">所属列名</param>
    ''' <returns></returns>
    Private Function CheckNewValue(value As String, columnName As String, ByRef msg As String) As Boolean
        ' The input is lowercased and split on "+". Every part must match one pattern, and each
        ' pattern may be matched by only one part. The patterns are a positive integer; a "d"
        ' optionally preceded by number-and-asterisk factors, such as "5*d" or "2.5*d"; and "pzd".
        ' Columns whose name contains 非抗震 drop the pzd pattern. So "10+5*d" passes, but "10+20"
        ' fails because both parts match the integer pattern, and "10+" fails because an empty
        ' part matches nothing.
        Dim values As String() = value.ToLower.Split("+")
        Dim validValues As String()
        If Not columnName.Contains("非抗震") Then
            msg = "请输入正整数、数字*d或者PZD，可用+连接，且每种参数只能输入一次。"
            validValues = {"^([1-9]\d*)$", "^((([1-9]\d*)|([1-9]\d*\.\d*|0\.\d*[1-9]\d*))(\*))*d$", "^pzd$"}
        Else
            msg = "请输入正整数、数字*d，可用+连接，且每种参数只能输入一次。"
            validValues = {"^([1-9]\d*)$", "^((([1-9]\d*)|([1-9]\d*\.\d*|0\.\d*[1-9]\d*))(\*))*d$"}
        End If
        Dim validIndexs As New List(Of Integer)
        For Each v As String In values
            Dim validIndex As Integer = -1
            For i As Integer = 0 To validValues.Length - 1
                Dim validValue As String = validValues(i)
                ' The first matching pattern wins, so each part counts against only one pattern.
                If Not RegexLib.RegexClass.CheckValue(validValue, v) Then Continue For
                validIndex = i
                Exit For
            Next
            If validIndex = -1 Then Return False
            If validIndexs.Contains(validIndex) Then Return False
            validIndexs.Add(validIndex)
        Next
        Return True
    End Function


    ''' <summary>
    ''' 加载表二
    ''' </summary>
    Private Sub LoadHookTable2()
        ' The dictionary keys fill the first column. Each value is a Collection of BHSCtructure
        ' items whose Value fills columns 1, 2 and 3 in collection order.
        Dim wgValue As New Dictionary(Of String, Collection)
        RebarDbUtility.loadWGCD(wgValue)


        Dim dt As New DataTable()
        dt.Columns.Add("箍筋角度", GetType(String))
        dt.Columns.Add("抗震", GetType(String))
        dt.Columns.Add("非抗震", GetType(String))
        dt.Columns.Add("受扭", GetType(String))

        Dim angle As Integer = 1
        For Each key As KeyValuePair(Of String, Collection) In wgValue
            Dim dr As DataRow = dt.NewRow()
            dr(0) = key.Key
            Dim col As Collection = key.Value
            For i As Integer = 1 To col.Count
                Dim bhs As BHSCtructure = col.Item(i)
                Dim defaultValue As String = bhs.Value  '钩长与倍径d取值
                Dim caption As String = bhs.name
                ' Collection.Add throws on a duplicate key, so the Contains check keeps only the
                ' first entry for each name.
                If Not DefalutValueCol.Contains(bhs.name) Then
                    DefalutValueCol.Add(bhs.DefaultValue, bhs.name) '默认值
                End If
                If bhs.typeValue = "list" Then  '列表
                    If Not listCol.Contains(caption) Then
                        listCol.Add(bhs.ListValue, caption)
                    End If
                End If
                dr(i) = defaultValue
            Next
            angle += 1
            dt.Rows.Add(dr)
        Next

        GridControl2.DataSource = dt
        ' The handler is attached after the rows are added, so loading does not trigger
        ' validation. Each init call attaches it to a fresh DataTable.
        AddHandler dt.ColumnChanging, AddressOf DataTableColumnChanging
    End Sub


    ''' <summary>
    ''' 添加事件，编辑列时触发。
    ''' 这个事件在设置指定的值之
    ''' 前和之后发生，所以能够在
    ''' 同一代码中进行检査和编辑
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Sub DataTableColumnChanging(ByVal sender As Object, ByVal e As DataColumnChangeEventArgs)
        ' Validates second-table edits before they reach the row. Assigning the row's current
        ' value back to ProposedValue discards the edit.
        Dim val As String = e.ProposedValue.ToString()
        Dim msg As String = "输入的值应不为空值！"

        If val Is Nothing OrElse val.ToString().Length = 0 Then
            MsgBox(msg, MsgBoxStyle.Information, "提示")
            e.ProposedValue = e.Row(e.Column) '放弃修改，不需要保存
        Else
            ' The column caption picks the rule set. Only the caption 抗震 allows pzd, whereas
            ' CheckNewValue excludes pzd only for names containing 非抗震.
            If Not CheckValue(val, e.Column.Caption, msg) Then
                MsgBox(msg, MsgBoxStyle.Information, "提示")
                e.ProposedValue = e.Row(e.Column)
            Else
            End If
        End If
    End Sub
    ''' <summary>
    ''' 控制文字，导入时候设置！
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub GridView1_CustomRowCellEditForEditing(sender As Object, e As CustomRowCellEditEventArgs) Handles GridView1.CustomRowCellEditForEditing
        ' Swaps in a combo box editor when listCol has an entry keyed "firstCell_caption_" for
        ' this cell. The shared RepositoryItemComboBox1 is refilled each time, so its items match
        ' the cell being edited.
        If e.RowHandle < 0 Then Exit Sub
        Dim mColumn As String = e.Column.Caption
        Dim datarow As DataRow = GridView1.GetDataRow(e.RowHandle)
        Dim gj As String = datarow(0).ToString
        If listCol.Contains(gj & "_" & mColumn & "_") Then
            RepositoryItemComboBox1.Items.Clear()
            RepositoryItemComboBox1.Items.AddRange(listCol.Item(gj & "_" & mColumn & "_").ToString.Split(","))
            e.RepositoryItem = RepositoryItemComboBox1
        End If
    End Sub

    Private Sub GridView1_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles GridView1.CustomDrawCell
        ' Negative row handles are skipped. A cell is highlighted when a default exists under the
        ' key "firstCell_caption_" and differs from the cell text.
        If e.RowHandle < 0 Then Exit Sub
        Dim rowself As Integer = e.RowHandle
        Dim datarow As DataRow = GridView1.GetDataRow(rowself)

        Dim cellValue As String = e.CellValue.ToString
        Dim gj As String = datarow(0).ToString
        If DefalutValueCol.Contains(gj & "_" & e.Column.Caption & "_") Then
            Dim defualtvalue As String = DefalutValueCol(gj & "_" & e.Column.Caption & "_").ToString 'bhs.Value
            If Not defualtvalue = cellValue Then
                e.Appearance.BackColor = Color.RosyBrown
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same split-and-match rule as CheckNewValue: every "+" part must match a pattern,
    ''' and no pattern may be matched twice.
    ''' </summary>
    Public Function CheckValue(value As String, kzType As String, ByRef msg As String) As Boolean
        Dim values As String() = value.ToLower.Split("+")
        Dim validValues As String()
        If kzType.Equals("抗震") Then
            msg = "请输入正整数、数字*d或者PZD，可用+连接，且每种参数只能输入一次。"
            validValues = {"^([1-9]\d*)$", "^((([1-9]\d*)|([1-9]\d*\.\d*|0\.\d*[1-9]\d*))(\*))*d$", "^pzd$"}
        Else
            msg = "请输入正整数、数字*d，可用+连接，且每种参数只能输入一次。"
            validValues = {"^([1-9]\d*)$", "^((([1-9]\d*)|([1-9]\d*\.\d*|0\.\d*[1-9]\d*))(\*))*d$"}
        End If
        Dim validIndexs As New List(Of Integer)
        For Each v As String In values
            Dim validIndex As Integer = -1
            For i As Integer = 0 To validValues.Length - 1
                Dim validValue As String = validValues(i)
                If Not RegexLib.RegexClass.CheckValue(validValue, v) Then Continue For
                validIndex = i
                Exit For
            Next
            If validIndex = -1 Then Return False
            If validIndexs.Contains(validIndex) Then Return False
            validIndexs.Add(validIndex)
        Next
        Return True
    End Function
    Private Sub GridView1_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        ' Any edit in the second table rewrites the whole stored table.
        SaveHookTable2()
    End Sub
    ''' <summary>
    ''' 弯钩长度配置：保存弯钩长度表
    ''' </summary>
    Private Sub SaveHookTable2()
        ' Empties the stored table first, then inserts every cell except the first column. Each
        ' insert uses the name "firstCell_caption" and an empty caption, so row "X" in column 抗震
        ' is stored as X_抗震.
        deleteStellwgcdSql()
        For i As Integer = 0 To GridView1.RowCount - 1
            Dim datarow As DataRow = GridView1.GetDataRow(i)
            Dim name As String = datarow(0).ToString
            For j As Integer = 1 To GridView1.Columns.Count - 1
                insertStellwgcdSql(name & "_" & GridView1.Columns(j).Caption, "", datarow(j).ToString)
            Next
        Next
    End Sub

    '删除箍筋弯钩长度默认值
    Private Sub deleteStellwgcdSql()
        Dim sSql As String = "delete from ins_cpt_item_rebar_wghd"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sSql, True, "错误", CommandType.Text)
    End Sub
    '插入箍筋弯钩长度默认值
    Private Sub insertStellwgcdSql(name As String, caption As String, value As String)
        Dim sSql As String = "insert into ins_cpt_item_rebar_wghd(name,caption,value) values(?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(name)
        g_db.SqlParameters.Add(caption)
        g_db.SqlParameters.Add(value)
        g_db.ExecSQLPara(sSql, True, "错误", CommandType.Text)
    End Sub


    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        If RadioButton1.Checked Then
            ' Stores mode 1 in every prj_project row and shows the first table; init reads this
            ' code back on the next load.
            Dim sSql As String = "update prj_project Set code='1'"
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(sSql, True, "", CommandType.Text)
            GridControl1.Visible = True
            GridControl2.Visible = False
        End If

    End Sub

    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        If RadioButton2.Checked Then
            Dim sSql As String = "update prj_project set code='2'"
            g_db.SqlParameters.Clear()
            g_db.ExecSQLPara(sSql, True, "", CommandType.Text)
            GridControl1.Visible = False
            GridControl2.Visible = True
        End If

    End Sub
    ''' <summary>
    ''' 恢复默认
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button_Refresh.Click
        ' Clears the stored values for both tables and reloads them, so the first table shows only
        ' its XML defaults.
        Dim sSql As String = "delete from ins_cpt_item_rebar_wghd"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sSql, True, "", CommandType.Text)
        sSql = "delete from ins_cpt_item_rebar_wghd1"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sSql, True, "", CommandType.Text)
        init()
    End Sub


End Class
