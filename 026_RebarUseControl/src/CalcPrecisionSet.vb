' Lets the user view and change, per structural category, the calculation-accuracy settings that
' affect rebar count calculation. Default values come from XmlRebarData as one dictionary per
' category. Saved values are read from the gj_calcPrecision table and applied by key, and
' CalculationAccuracyInit turns the result into one DataTable per category in DataTableDic. Each
' category has a radio button, and through SetDataView and DataViewDataSource it picks which table
' GridView1 shows. Every edit is written back as a delete by name followed by an insert whose id
' is the category's index in classTypes; bulk changes also rebuild DataTableDic and rebind the
' grid.
Imports BaseControlLib.ControlHelper
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports ProjectXmlAndImge
Imports RebarEngine
Imports SqlDbOperating

Public Class CalcPrecisionSet
    Private docConfig As docConfigLib
    ''' <summary>
    ''' Maps each category key to its grid table. The table bound to the grid is this same instance,
    ''' so grid edits land here directly.
    ''' </summary>
    Private DataTableDic As New Dictionary(Of String, DataTable)
    ''' <summary>
    ''' The index in this array is the id stored in gj_calcPrecision; the empty first entry makes 柱
    ''' map to "1", 剪力墙 to "2", and so on.
    ''' </summary>
    Private classTypes() As String = {"", "柱", "剪力墙", "框架梁", "非框架梁", "独立梁", "板", "基础", "基础梁", "砌体结构"}
    ''' <summary>
    ''' Holds the category currently shown, taken from the text of a radio button; it selects both
    ''' the table and the id used when saving.
    ''' </summary>
    Private tagValye As String = "柱"

    Private Sub CalcPrecisionSet_Load(sender As Object, e As EventArgs) Handles Me.Load
        AppearanceSetting.SetGridViewAppearance(Me.GridView1)
        LabelDescription.Text = "该部分内容修改影响钢筋根数计算，提供八种下拉选项，请按照实际工程情况进行设置。"
        CalculationAccuracyInit(DataTableDic)
        ' When this changes the button's state, its CheckedChanged binds the 柱 table, so the
        ' tables must already be built.
        PoleRadioBtn.Checked = True
    End Sub
    ''' <summary>
    ''' 计算精度信息初始化
    ''' </summary>
    Public Sub CalculationAccuracyInit(ByRef DataTableDic As Dictionary(Of String, DataTable))
        ' The parameter is ByRef and callers pass the field, so this new dictionary replaces
        ' DataTableDic itself; an empty XML result therefore leaves every category without a
        ' table.
        DataTableDic = New Dictionary(Of String, DataTable)
        Dim dic = XmlRebarData.LoadCalculationAccuracy()
        If dic.Count = 0 Then Return
        Dim calculationAccuracy = selectCalcPrecision()
        ' Maps a stored name to its value: Add(value, name) uses the name as the Collection key,
        ' and the Contains check keeps the first row for a name and skips later duplicates.
        Dim CalcPrecisionOptions = New Collection()
        If calculationAccuracy IsNot Nothing AndAlso calculationAccuracy.Rows.Count > 0 Then
            For Each dataRow As DataRow In calculationAccuracy.Rows
                Dim name = dataRow("name").ToString
                Dim value = dataRow("value").ToString
                If CalcPrecisionOptions.Contains(name) Then
                Else
                    CalcPrecisionOptions.Add(value, name)
                End If
            Next
        End If

        For Each item As KeyValuePair(Of String, Dictionary(Of String, CalcAccuracyClass)) In dic
            Dim classify = item.Key
            Dim dataTable As New DataTable
            Dim Columns As DataColumnCollection = dataTable.Columns
            Columns.Add("name", GetType(String))
            Columns.Add("value", GetType(String))
            Columns.Add("key", GetType(String))
            Columns.Add("ColumnType", GetType(String))
            Columns.Add("ColumnValue", GetType(String))
            Columns.Add("defalueValue", GetType(String))
            Columns.Add("Describe", GetType(String))
            Dim accuracyClassDic As Dictionary(Of String, CalcAccuracyClass) = item.Value
            For Each kvp As KeyValuePair(Of String, CalcAccuracyClass) In accuracyClassDic
                Dim accuracyClass = kvp.Value
                Dim ColumnKey = accuracyClass.key
                Dim ColumnValue = accuracyClass.value
                Dim ColumnCaption = accuracyClass.caption
                ' Overrides are matched on the key alone, not on the category, so a stored value
                ' replaces the XML value in every category table that has that key.
                If CalcPrecisionOptions.Contains(ColumnKey) Then
                    ColumnValue = CalcPrecisionOptions(ColumnKey).ToString
                End If
                Dim dataRow As DataRow = dataTable.NewRow
                '名称 值 key
                dataRow.Item(0) = ColumnCaption
                dataRow.Item(1) = ColumnValue
                dataRow.Item(2) = ColumnKey
                ' ColumnType and ColumnValue are always left empty; defalueValue keeps the XML
                ' value so CustomDrawCell can tell edited cells from defaults.
                dataRow.Item(3) = ""
                dataRow.Item(4) = ""
                dataRow.Item(5) = accuracyClass.value
                dataRow.Item(6) = accuracyClass.describe
                dataTable.Rows.Add(dataRow)
            Next
            DataTableDic.Add(classify, dataTable)
        Next
    End Sub

    ''' <summary>
    ''' 读取计算精度信息
    ''' </summary>
    ''' <returns></returns>
    Private Function selectCalcPrecision() As DataTable
        Try
            Dim selectCalcPrecisionSql As String = "select id,name,value from gj_calcPrecision"
            Dim ds As DataSet = Nothing
            g_db.SqlParameters.Clear()
            g_db.QueryInterfacePara(selectCalcPrecisionSql, ds, "查询出错！")
            ' If ds stays Nothing this line throws into the Catch, which shows the error and
            ' returns Nothing; the caller then applies no overrides.
            Return ds.Tables(0)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
        Return Nothing

    End Function

    Public Sub init()
    End Sub
    ''' <summary>
    ''' 绑定表格内容
    ''' </summary>
    ''' <param name="classIfy">类型</param>
    Private Sub DataViewDataSource(ByVal classIfy As String)
        Dim dataTable As New DataTable
        ' An unknown category binds a fresh empty table, which clears the grid instead of keeping
        ' the previous rows.
        If DataTableDic.ContainsKey(classIfy) Then dataTable = DataTableDic(classIfy)
        Me.GridControl1.DataSource = dataTable
    End Sub
    ''' <summary>
    ''' 内容改变触发的事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub DataTableColumnChanging(ByVal sender As Object, ByVal e As System.Data.DataColumnChangeEventArgs)
    End Sub

    Private Sub grdCalcPrecision_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs)
    End Sub

    Private Sub dudJSXSW_SelectedItemChanged(sender As Object, e As EventArgs) Handles dudJSXSW.SelectedItemChanged
        Try
            ' Saves the spinner's text under the fixed key JSJGBLXSW for the current category; the
            ' tables are not rebuilt here.
            Dim column = Me.classTypes.ToList.IndexOf(tagValye).ToString
            deleteCalcPrecisionSql("JSJGBLXSW")
            insertCalcPrecisionSql(column, "JSJGBLXSW", dudJSXSW.Text)
        Catch ex As Exception
            MsgBox(ex.ToString(), , "提示")
        End Try

    End Sub

    Private Sub ConfirmModifyBtn_Click(sender As Object, e As EventArgs) Handles ConfirmModifyBtn.Click
        Dim value = ComboBox1.Text
        If String.IsNullOrWhiteSpace(value) Then
            MsgBox("请确定统一设置输入框的值正确！", MsgBoxStyle.Information, "提示")
            Return
        End If
        ComboBox1.Text = ""
        ' A category text not found in classTypes makes IndexOf return -1, so the rows would be
        ' saved with id "-1".
        Dim column = Me.classTypes.ToList.IndexOf(tagValye).ToString
        Dim dataTable As DataTable = If(DataTableDic.ContainsKey(tagValye), DataTableDic(tagValye), New DataTable)
        ' Applies the one value to every key of the current category as delete-then-insert; the
        ' delete goes by name, so it also removes rows for that key saved under other ids.
        For Each datarow As DataRow In dataTable.Rows
            Dim key As String = datarow.Item("key")
            deleteCalcPrecisionSql(key)
            insertCalcPrecisionSql(column, key, value)
        Next
        ' Reloading from XML and the database makes the grid and the defalueValue comparison
        ' reflect what was just saved.
        DataTableDic = New Dictionary(Of String, DataTable)
        CalculationAccuracyInit(DataTableDic)
        DataViewDataSource(tagValye)
    End Sub

    Private Sub RestoreDefaultsBtn_Click(sender As Object, e As EventArgs) Handles RestoreDefaultsBtn.Click
        Dim column = Me.classTypes.ToList.IndexOf(tagValye).ToString
        ' Deletes only rows whose id is the current category's index, e.g. "3" for 框架梁; rows for
        ' the same keys saved under another id remain and still override after the reload.
        Dim deleteSql = "delete from gj_calcPrecision where id=?"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(column)
        g_db.ExecSQLPara(deleteSql, True, "", CommandType.Text)
        DataTableDic = New Dictionary(Of String, DataTable)
        CalculationAccuracyInit(DataTableDic)
        DataViewDataSource(tagValye)
    End Sub

    Private Sub GridView1_CellValueChanged(sender As Object, e As CellValueChangedEventArgs) Handles GridView1.CellValueChanged
        Try
            Dim rowHandle As Integer = e.RowHandle
            ' Negative handles mark rows that are not data rows, such as the new-item row, which
            ' have no DataRow to save.
            If rowHandle < 0 Then
                Return
            End If
            Dim column = Me.classTypes.ToList.IndexOf(tagValye).ToString
            Dim datarow As DataRow = GridView1.GetDataRow(rowHandle)
            Dim key As String = datarow.Item("key").ToString
            ' The bound DataRow already holds the edited value, so it is saved without rebuilding
            ' the tables.
            Dim value As String = datarow.Item("value").ToString
            deleteCalcPrecisionSql(key)
            insertCalcPrecisionSql(column, key, value)
        Catch ex As Exception
            MsgBox(ex.ToString(), , "提示")
        End Try
    End Sub
    ''' <summary>
    ''' 删除计算精度
    ''' </summary>
    ''' <param name="name"></param>
    Private Sub deleteCalcPrecisionSql(ByVal name As String)
        Try
            ' Removes every row with this name whatever its id, so the insert that follows does
            ' not add a second row for the same name.
            Dim delSql = "delete from gj_calcPrecision where name=?"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(name)
            g_db.ExecSQLPara(delSql, True, "错误", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' 修改计算精度
    ''' </summary>
    ''' <param name="name"></param>
    Private Sub insertCalcPrecisionSql(ByVal id As String, ByVal name As String, ByVal value As String)
        Try
            ' The ? placeholders are positional, so the parameters must be added in the order id,
            ' name, value.
            Dim insertSql = "insert into gj_calcPrecision(id,name,value) values(?,?,?)"
            g_db.SqlParameters.Clear()
            g_db.SqlParameters.Add(id)
            g_db.SqlParameters.Add(name)
            g_db.SqlParameters.Add(value)
            g_db.ExecSQLPara(insertSql, True, "错误", CommandType.Text)
        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try
    End Sub

    Private Sub GridView1_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles GridView1.CustomDrawCell
        If e.Column.FieldName = "value" Then
            Dim datarow As DataRow = GridView1.GetDataRow(e.RowHandle)
            Dim currentValue As String = datarow.Item("value").ToString
            Dim defalueValue As String = datarow.Item("defalueValue").ToString
            ' For example, an XML value of 1 saved as 2 paints the value cell RosyBrown; the check
            ' runs on every paint, so setting the value back to the default removes the colour.
            If defalueValue <> currentValue Then
                e.Appearance.BackColor = Color.RosyBrown
            End If
        End If

    End Sub

    ''' <summary>
    ''' Each category button goes through SetDataView; its text must match both a classTypes entry
    ''' and an XML category key.
    ''' </summary>
    Private Sub PoleRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles PoleRadioBtn.CheckedChanged
        SetDataView(PoleRadioBtn)
    End Sub

    Private Sub ShearWallPoleRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles ShearWallPoleRadioBtn.CheckedChanged
        SetDataView(ShearWallPoleRadioBtn)
    End Sub

    Private Sub FrameBeamRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles FrameBeamRadioBtn.CheckedChanged
        SetDataView(FrameBeamRadioBtn)
    End Sub

    Private Sub NotFrameBeamRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles NotFrameBeamRadioBtn.CheckedChanged
        SetDataView(NotFrameBeamRadioBtn)
    End Sub

    Private Sub BoardRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles BoardRadioBtn.CheckedChanged
        SetDataView(BoardRadioBtn)
    End Sub

    Private Sub BasicRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles BasicRadioBtn.CheckedChanged
        SetDataView(BasicRadioBtn)
    End Sub

    Private Sub FoundationBeamRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles FoundationBeamRadioBtn.CheckedChanged
        SetDataView(FoundationBeamRadioBtn)
    End Sub

    Private Sub MasonryStructureRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles MasonryStructureRadioBtn.CheckedChanged
        SetDataView(MasonryStructureRadioBtn)
    End Sub

    Private Sub DllRadioBtn_CheckedChanged(sender As Object, e As EventArgs) Handles DllRadioBtn.CheckedChanged
        SetDataView(DllRadioBtn)
    End Sub
    Private Sub SetDataView(ByVal radioBtn As RadioButton)
        ' CheckedChanged fires for the button being cleared as well as the one being set; tagValye
        ' takes the text of whichever button raised it, and only a checked button rebinds the grid
        ' and restores the description from LabelDescription.Tag.
        tagValye = radioBtn.Text
        If radioBtn.Checked Then
            DataViewDataSource(tagValye)
            LabelDescription.Text = ExpressValueUtility.StringWrap(LabelDescription.Tag)
        End If
    End Sub

    Private Sub GridView1_SelectionChanged(sender As Object, e As DevExpress.Data.SelectionChangedEventArgs) Handles GridView1.SelectionChanged
        Dim selectedRows = GridView1.GetSelectedRows()
        If selectedRows.Count = 0 Then Return
        ' When several rows are selected, the description comes from the first handle that
        ' GetSelectedRows returns.
        Dim txt = GridView1.GetDataRow(selectedRows.First).Item("Describe").ToString
        LabelDescription.Text = ExpressValueUtility.StringWrap(txt)
    End Sub
End Class
