' Lets the user view and edit reinforcement cover thickness values for each environment category,
' with values stored in the database taking precedence over defaults read from an XML
' configuration file. Init loads both sources into bhcValue, then builds a fixed-column DataTable
' with one row per category and binds it to the grid. Each committed cell edit rewrites the whole
' database table from the grid. Cells whose value differs from the XML default are painted
' RosyBrown. The reset button empties the database table and reruns Init, so only the defaults
' remain.
Imports RebarEngine
Imports SqlDbOperating
Imports DataStructureLib
Imports BaseControlLib
Imports ProjectXmlAndImge

Public Class BHCSettingForm
    ''' <summary>
    ''' Maps each XML category caption to a Collection of BHSCtructure entries keyed as
    ''' caption_typeCaption_Name. loadBhchd replaces it on every Init, and the cell painter reads
    ''' DefaultValue from it.
    ''' </summary>
    Public bhcValue As Dictionary(Of String, Collection) = New Dictionary(Of String, Collection)

    '删除保护层表中的数据
    Private Sub deleteStellBhczhdSql()
        Dim sql As String
        ' Removes every row without a filter, so both saving and resetting start from an empty
        ' table.
        sql = "delete  from ins_cpt_item_rebar_bhchd"
        g_db.SqlParameters.Clear()
        g_db.ExecSQLPara(sql, True, "错误", CommandType.Text)
    End Sub

    '保存保护层到数据库中
    Private Sub SaveBHCPly()
        ' Saving deletes the table and reinserts every cell, so the table mirrors the whole grid,
        ' not only the edited cell.
        deleteStellBhczhdSql()
        For row As Integer = 0 To BandedGridView1.RowCount - 1
            Dim datarow As DataRow = BandedGridView1.GetDataRow(row)
            ' Strips the "类" suffix added in initbhc, so row "A类" is stored under caption "A",
            ' matching the XML keys.
            Dim hjlb As String = datarow("hjlb").ToString.Replace("类", "")

            For i As Integer = 1 To BandedGridView1.Columns.Count - 1
                Dim columnName As String = BandedGridView1.Columns(i).FieldName
                ' The label column is skipped by field name, not only by starting at index 1,
                ' because grid column order need not match the table.
                If columnName = "hjlb" Then Continue For
                ' Builds names such as "A_柱(砼强度)_HBCZ1", the same key loadBhchd builds. A DBNull
                ' cell is stored as an empty string, and caption is always empty.
                Dim name As String = hjlb + "_" + columnName
                insertStellBhczhdSql(name, "", datarow(columnName).ToString)
            Next

        Next
    End Sub

    '将保护层储存到数据库中
    Private Sub insertStellBhczhdSql(name As String, caption As String, value As String)
        Dim id As Integer, sql As String
        id = DBOperationClass.GetTableNextID("ins_cpt_item_rebar_bhchd")
        ' The positional parameters must follow the table's column order: id, name, caption,
        ' value.
        sql = "insert into ins_cpt_item_rebar_bhchd values(?,?,?,?)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(id, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(name, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(caption, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(value, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(sql, True, "错误", CommandType.Text)
    End Sub


    Public Sub Init()
        ControlHelper.AppearanceSetting.SetBandedGridViewAppearance(BandedGridView1)
        ' loadBhchd must run first because initbhc and the cell painter read the dictionary it
        ' builds. Passing the field ByRef lets it replace the field.
        loadBhchd(bhcValue)
        initbhc(bhcValue)
    End Sub

    '加载xml的保护层的值和数据库的值，如果数据库没有数据，则返回xml的默认值
    Public Sub loadBhchd(ByRef bhcValue As Dictionary(Of String, Collection))
        ' If the XML file cannot be loaded, the dictionary stays empty and initbhc binds a grid
        ' with no rows.
        bhcValue = New Dictionary(Of String, Collection)
        Dim bhcSql As Collection = SqlRebarData.GetBHCPLyCol()

        '读取保护层的范围并显示在form窗体
        Dim cdxls As New docConfigLib
        Dim bhcFilePath = PubModule.CalDoc.SysPath & "\GjConfig\保护层厚度.xml"
        Dim bhcdom As Xml.XmlDocument = cdxls.loadXml(bhcFilePath)
        If bhcdom Is Nothing Then Exit Sub
        Dim roots As Xml.XmlNodeList = bhcdom.GetElementsByTagName("root")
        If roots IsNot Nothing AndAlso roots.Count > 0 Then
            Dim root As Xml.XmlElement = roots.Item(0)
            Label1.Text = ExpressValueUtility.StringWrap(root.GetAttribute("Describe"))
        End If
        Dim rebarStr As Xml.XmlElement = bhcdom.DocumentElement
        Dim criteri As Xml.XmlNodeList = rebarStr.GetElementsByTagName("criterion")
        For i As Integer = 0 To criteri.Count - 1
            Dim CriterionXml As Xml.XmlElement = criteri.Item(i)
            Dim paramsXML As Xml.XmlNodeList = CriterionXml.GetElementsByTagName("Params")   'Block参数
            For j As Integer = 0 To paramsXML.Count - 1
                Dim ParamsNode As Xml.XmlElement = paramsXML.Item(j)
                Dim bhcbyHJLBCol As Collection = New Collection
                ' If a category caption appears again in a later criterion or Params element, it
                ' is skipped, so the first occurrence wins.
                If bhcValue.ContainsKey(ParamsNode.GetAttribute("Caption")) Then Continue For
                bhcValue.Add(ParamsNode.GetAttribute("Caption"), bhcbyHJLBCol)

                Dim typeXML As Xml.XmlNodeList = ParamsNode.GetElementsByTagName("Node")
                For k As Integer = 0 To typeXML.Count - 1
                    Dim typeElement As Xml.XmlElement = typeXML.Item(k)
                    Dim bhcXMLCol As Xml.XmlNodeList = typeElement.GetElementsByTagName("Param") '保护层xml中没有具体值
                    For m As Integer = 0 To bhcXMLCol.Count - 1
                        Dim ParamNode As Xml.XmlElement = bhcXMLCol.Item(m)
                        ' For example, Caption "A", typeCaption "柱(砼强度)" and Name "HBCZ1" give
                        ' "A_柱(砼强度)_HBCZ1". This matches initbhc's column "柱(砼强度)_HBCZ1" in row
                        ' "A类".
                        Dim key As String = ParamsNode.GetAttribute("Caption") + "_" + typeElement.GetAttribute("typeCaption") + "_" +
                            ParamNode.GetAttribute("Name")
                        Dim value As String = ""
                        Dim bhcValue1 As New BHSCtructure
                        ' Stored values are looked up under the key plus a trailing underscore. A
                        ' stored value that differs from the default sets IsUpdate. Otherwise the
                        ' XML default is used.
                        If bhcSql.Contains(key + "_") Then
                            value = bhcSql(key + "_")
                            If ParamNode.GetAttribute("default").ToString() <> value Then bhcValue1.IsUpdate = True
                        Else
                            value = ParamNode.GetAttribute("default").ToString()
                        End If
                        bhcValue1.NewName = typeElement.GetAttribute("typeCaption") + "_" + ParamNode.GetAttribute("Name")
                        bhcValue1.caption = ParamsNode.GetAttribute("Caption")
                        bhcValue1.name = key
                        bhcValue1.Value = value
                        bhcValue1.DefaultValue = ParamNode.GetAttribute("default").ToString
                        If bhcbyHJLBCol.Contains(key) Then Continue For
                        bhcbyHJLBCol.Add(bhcValue1, key)
                    Next
                Next
            Next
        Next

    End Sub

    '初始化保护层
    Private Sub initbhc(colValue As Dictionary(Of String, Collection))
        Dim index As Integer = 0
        ' Column names must equal typeCaption_Name from the XML. A cell with no matching entry
        ' stays DBNull and is later saved as an empty string.
        Dim bhcTable As New DataTable()
        bhcTable.Columns.Add("hjlb", GetType(String))
        bhcTable.Columns.Add("柱(砼强度)_HBCZ1", GetType(String))
        bhcTable.Columns.Add("柱(砼强度)_HBCZ2", GetType(String))
        bhcTable.Columns.Add("梁(砼强度)_HBCL1", GetType(String))
        bhcTable.Columns.Add("梁(砼强度)_HBCL2", GetType(String))
        bhcTable.Columns.Add("板(砼强度)_HBCB1", GetType(String))
        bhcTable.Columns.Add("板(砼强度)_HBCB2", GetType(String))
        bhcTable.Columns.Add("墙(砼强度)_HBCQ1", GetType(String))
        bhcTable.Columns.Add("墙(砼强度)_HBCQ2", GetType(String))
        bhcTable.Columns.Add("基础梁(顶面和侧面)(砼强度)_HBJL1", GetType(String))
        bhcTable.Columns.Add("基础梁(顶面和侧面)(砼强度)_HBJL2", GetType(String))
        bhcTable.Columns.Add("独立基础、条形基础、筏板基础(顶面和侧面)(砼强度)_HBJC1", GetType(String))
        bhcTable.Columns.Add("独立基础、条形基础、筏板基础(顶面和侧面)(砼强度)_HBJC2", GetType(String))
        bhcTable.Columns.Add("其它_HBCZ1", GetType(String))
        bhcTable.Columns.Add("其它_HBCZ2", GetType(String))

        Dim datarowCol As Collection = New Collection
        Dim datarowIndex As Integer = 1
        For Each kvpairs As KeyValuePair(Of String, Collection) In colValue
            Dim datarow As DataRow = Nothing
            If datarowCol.Contains(kvpairs.Key) Then
                datarow = DirectCast(datarowCol.Item(kvpairs.Key), DataRow)
            Else
                datarow = bhcTable.NewRow()
                datarowCol.Add(datarow, kvpairs.Key)
            End If
            Dim bhcyByHJLBCol As Collection = kvpairs.Value
            ' The "类" suffix is only for display; SaveBHCPly and the cell painter strip it off
            ' again.
            datarow.Item(0) = kvpairs.Key + "类"
            For i As Integer = 1 To bhcTable.Columns.Count - 1
                Dim ColumnName As String = kvpairs.Key + "_" + bhcTable.Columns(i).ColumnName
                If Not bhcyByHJLBCol.Contains(ColumnName) Then Continue For
                datarow.Item(bhcTable.Columns(i).ColumnName) = DirectCast(bhcyByHJLBCol.Item(ColumnName), BHSCtructure).Value.ToString()
            Next
        Next
        For Each dataRow As DataRow In datarowCol
            bhcTable.Rows.Add(dataRow)
        Next

        ' The handler is attached after the rows are filled, so the loaded values are not
        ' validated. Every later edit passes through DataTableColumnChanging.
        AddHandler bhcTable.ColumnChanging, New DataColumnChangeEventHandler(AddressOf DataTableColumnChanging)
        GridControl1.DataSource = bhcTable
    End Sub


    Public Sub DataTableColumnChanging(sender As Object, e As DataColumnChangeEventArgs)
        ' DBNull converts to an empty string here, so clearing a cell counts as empty input.
        Dim val As String = e.ProposedValue.ToString
        If val Is Nothing OrElse val.Length = 0 Then
            MsgBox("输入的值应不为空值！", MsgBoxStyle.Information, "提示")
            ' Setting ProposedValue back to the row's current value keeps the old value.
            e.ProposedValue = e.Row(e.Column)
            Exit Sub
        End If

        ' Accepts only whole numbers from 1 to 1000. "2.5" converts, but CDbl gives 2.5 and CInt
        ' gives 2, so it is rejected. "1001" passes the first group but fails the upper bound.
        ' OrElse short-circuits, so the last CInt runs only on convertible text.
        If Not (IsNumeric(val) AndAlso BoolIntegerRange(val) AndAlso CDbl(val) = CInt(val) AndAlso CInt(val) >= 1) OrElse CInt(val) > 1000 Then
            e.ProposedValue = e.Row(e.Column)
            MsgBox("请输入[1,1000]之间的整数！", MsgBoxStyle.Information, "提示")
        End If

    End Sub

#Region "判断是否是cInt转换后是整数"

    ''' <summary>
    ''' Returns False when CInt throws; for example, "3000000000" is numeric but overflows Integer.
    ''' </summary>
    Private Function BoolIntegerRange(value As String) As Boolean
        Try
            Dim n As Integer = CInt(value)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
#End Region

    '保护层型值
    Private Sub BtnDefault_Click(sender As Object, e As EventArgs) Handles BtnDefault.Click
        ' With the stored rows deleted, loadBhchd finds no saved values and falls back to the XML
        ' defaults. The database stays empty until the next edit saves the whole grid.
        SplitContainer3.Panel1.Controls.Clear()
        deleteStellBhczhdSql()
        Init()
    End Sub

    Private Sub BandedGridView1_CustomDrawCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles BandedGridView1.CustomDrawCell

        If e.RowHandle < 0 Then Exit Sub
        If bhcValue Is Nothing Then Exit Sub
        If e.Column.FieldName = "hjlb" Then Exit Sub
        Dim value As String = e.CellValue.ToString
        Dim fld As String = e.Column.FieldName
        Dim datarow = BandedGridView1.GetDataRow(e.RowHandle)
        Dim hjlb As String = datarow("hjlb").ToString.Replace("类", "")
        If Not bhcValue.ContainsKey(hjlb) Then Exit Sub
        Dim bhcHjlbCol As Collection = bhcValue(hjlb)
        Dim name As String = hjlb + "_" + fld
        If bhcHjlbCol.Contains(name) Then
            Dim bhcValue As BHSCtructure = bhcHjlbCol(name)
            ' Compares the cell text with the XML default, so a saved non-default value stays
            ' highlighted.
            If bhcValue.DefaultValue <> value Then e.Appearance.BackColor = System.Drawing.Color.RosyBrown
        End If
    End Sub

    Private Sub BandedGridView1_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles BandedGridView1.CellValueChanged
        ' Each committed edit rewrites every row, not just the changed cell.
        SaveBHCPly()
    End Sub
End Class
