' Saves edits from the SPFBJ, CZFBJ and LJ grids of the wall form to SQL tables, using the element
' key kept in the selected TreeView1 node's Tag. Each cell handler runs the check function for the
' edited column, writes the checked value into the bound DataRow and adds it to the matching combo
' box. It then replaces the stored row by deleting it and inserting the row's current values. The
' SPJDS leave handler trims or pads the stored SPFBJ rows to the entered count and rebuilds that
' grid's data source. All SQL goes through g_db, whose shared parameter list is cleared and
' refilled before each statement.
Imports System.Data.SqlClient
Imports Autodesk.Revit.DB
Imports Autodesk.Revit.UI
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports RebarEngine
Imports RegexLib
Imports RevitLib
Imports SqlDbOperating


Partial Public Class UndergroundDiaphragmWallForm
    Inherits System.Windows.Forms.Form
    Implements IBExcutePro

#Region "设置、桩、连接件"

    ''' <summary>
    ''' Column 1 of the bound row gets the checked 表面_表面范围 value and column 2 the checked PJXX
    ''' value, so the saved row holds the check result rather than the raw typed text.
    ''' </summary>
    Private Sub GridView_SPFBJ_CellValueChanged(sender As GridView, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs)
        '获取当前选中的行索引
        Dim row As Integer = e.RowHandle
        '获取这一行的数据
        Dim selectedRow As DataRowView = CType(GridView_SPFBJ.GetRow(row), DataRowView)
        '获取这一行的数据
        Dim row1 = selectedRow.Row
        ' Stays False unless the check call sets it; its value decides below whether the edit is
        ' saved.
        Dim IsCorrect As Boolean

        If e.Column.Name = "表面_表面范围" Then

            '验证输入值
            row1(1) = CheckValue_BZFW(GridView_SPFBJ, CStr(e.Value), IsCorrect)
            ' When the flag is True the handler returns here, so neither the combo box list nor
            ' the database changes for this edit.
            If IsCorrect Then
                Exit Sub
            End If
            '将该值加入至下拉框中
            AddItems(ComboBox_SPFBJ_BZFW, CStr(row1(1)))
        ElseIf e.Column.Name = "列_PJXX" Then
            '验证输入值
            row1(2) = CheckValue_PJXX("水平附加筋_PJXX", CStr(e.Value), IsCorrect)
            If IsCorrect Then
                Exit Sub
            End If
            '将该值加入至下拉框中
            AddItems(ComboBox_SPFBJ_PJXX, CStr(row1(2)))
        End If

        ' The Tag string is the key written as 主键SYS5GID in both statements below.
        Dim MainData As String = CType(TreeView1.SelectedNode.Tag, String)
        ' Deleting and then inserting with the same key and 表面序号 acts as an update, leaving one
        ' stored row per surface index.
        Dim StrSql As String = "delete from 设置钢筋_地连墙单向水平附加筋 where 主键SYS5GID = @主键SYS5GID and 表面序号 = @表面序号 "
        Dim PrimaryKeyValue As String = ""
        ' g_db keeps one parameter list between calls, so it is cleared first and then filled in
        ' the same order as the placeholders.
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(MainData, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("表面序号").ToString, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(StrSql, True, PrimaryKeyValue, CommandType.Text)

        ' The insert names no columns, so the six values must follow the table's column order;
        ' SBQBJL and XBQBJL come from the form's combo boxes, not from the grid row.
        StrSql = "insert into 设置钢筋_地连墙单向水平附加筋 values(@主键SYS5GID,@表面序号,@表面_表面范围,@SBQBJL,@XBQBJL,@列_PJXX)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(MainData, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("表面序号").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("表面_表面范围").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ComboBoxEdit_SBQBJL.Text.ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(ComboBoxEdit_XBQBJL.Text.ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("列_PJXX").ToString, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(StrSql, True, PrimaryKeyValue, CommandType.Text)
        ' Reloads the panel so the form shows what was just stored.
        LoadUnderWallPanel()
    End Sub

    ''' <summary>
    ''' Same flow as the SPFBJ handler, but with three checked columns: JSCD goes to row column 1,
    ''' QBJL to column 2 and PJXX to column 3, each with its own check and combo box.
    ''' </summary>
    Private Sub GridView_CZFBJ_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView_CZFBJ.CellValueChanged
        '获取当前选中的行索引
        Dim row As Integer = e.RowHandle
        '获取这一行的数据
        Dim selectedRow As DataRowView = CType(GridView_CZFBJ.GetRow(row), DataRowView)
        '获取这一行的数据

        Dim row1 = selectedRow.Row
        Dim IsCorrect As Boolean

        If e.Column.Name = "列_JSCD" Then
            '验证输入值
            row1(1) = CheckValue_CZFBJ_JSCD(CStr(e.Value), IsCorrect)
            If IsCorrect Then
                Exit Sub
            End If
            '将该值加入至下拉框中
            AddItems(ComboBox_CZFBJ_JSCD, CStr(row1(1)))
        ElseIf e.Column.Name = "列_QBJL" Then

            '验证输入值
            row1(2) = CheckValue_QBJL(CStr(e.Value), IsCorrect)
            If IsCorrect Then
                Exit Sub
            End If
            '将该值加入至下拉框中
            AddItems(ComboBox_CZFBJ_QBJL, CStr(row1(2)))
        ElseIf e.Column.Name = "列_PJXX" Then

            '验证输入值
            row1(3) = CheckValue_PJXX("桩_附加筋", CStr(e.Value), IsCorrect)
            If IsCorrect Then
                Exit Sub
            End If
            '将该值加入至下拉框中
            AddItems(ComboBox_CZFBJ_PJXX, CStr(row1(3)))
        End If

        Dim MainData As String = CType(TreeView1.SelectedNode.Tag, String)
        Dim StrSql As String = "delete from 设置钢筋_桩附加筋 where 截面宽度 = @截面宽度 "
        Dim PrimaryKeyValue As String = ""
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(MainData, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("序号").ToString, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(StrSql, True, PrimaryKeyValue, CommandType.Text)

        ' 钢筋搭接长度 is saved from the row as it stands, because no check in this handler touches it.
        StrSql = "insert into 设置钢筋_桩附加筋 values(@主键SYS5GID,@序号,@列_JSCD,@列_QBJL,@列_PJXX,@列_钢筋搭接长度)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(MainData, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("序号").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("列_JSCD").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("列_QBJL").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("列_PJXX").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("列_钢筋搭接长度").ToString, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(StrSql, True, PrimaryKeyValue, CommandType.Text)
        LoadUnderWallPanel()
    End Sub

    ''' <summary>
    ''' Same check-then-replace flow for the LJ grid, keyed by 主键SYS5GID and 表面序号; unlike the other
    ''' two handlers it does not reload the panel at the end.
    ''' </summary>
    Private Sub GridView_LJ_CellValueChanged(sender As Object, e As DevExpress.XtraGrid.Views.Base.CellValueChangedEventArgs) Handles GridView_LJ.CellValueChanged
        '获取当前选中的行索引
        Dim row As Integer = e.RowHandle
        '获取这一行的数据
        Dim selectedRow As DataRowView = CType(GridView_LJ.GetRow(row), DataRowView)
        '获取这一行的数据
        Dim row1 = selectedRow.Row


        '然后，您可以如此访问特定列的值：

        Dim rows As DataRow = GridView_LJ.GetDataRow(e.RowHandle)


        Dim IsCorrect As Boolean

        ' The BZFW check gets GridView_LJ, the grid being edited, just as the SPFBJ handler passes
        ' its own grid.
        If e.Column.Name = "列_BZFW" Then

            '验证输入值
            row1(1) = CheckValue_BZFW(GridView_LJ, CStr(e.Value), IsCorrect)
            If IsCorrect Then
                Exit Sub
            End If
            '将该值加入至下拉框中
            AddItems(ComboBox_LJ_BZFW, CStr(row1(1)))
        ElseIf e.Column.Name = "列_PJXX" Then

            '验证输入值
            row1(2) = CheckValue_PJXX("连接件_PJXX", CStr(e.Value), IsCorrect)
            If IsCorrect Then
                Exit Sub
            End If
            '将该值加入至下拉框中
            AddItems(ComboBox_LJ_PJXX, CStr(row1(2)))
        End If


        Dim MainData As String = CType(TreeView1.SelectedNode.Tag, String)
        Dim StrSql As String = "delete from 设置钢筋_连接件 where 主键SYS5GID = @主键SYS5GID and 表面序号 = @表面序号 "
        Dim PrimaryKeyValue As String = ""
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(MainData, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("表面序号").ToString, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(StrSql, True, PrimaryKeyValue, CommandType.Text)

        ' Values come from the row after the check has written its result into column 1 or 2.
        StrSql = "insert into 设置钢筋_连接件 values(@所在主键SYS5GID,@表面序号,@列_BZFW,@列_PJXX,@锚固长度,@设置梁保护层厚度,@列_钢筋搭接长度,@列_拉筋排数)"
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(MainData, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("表面序号").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("表面_表面范围").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("列_PJXX").ToString, Nothing, Nothing, Nothing)
        g_db.SqlParameters.Add(row1("列_拉筋排数").ToString, Nothing, Nothing, Nothing)
        g_db.ExecSQLPara(StrSql, True, PrimaryKeyValue, CommandType.Text)
    End Sub

    ''' <summary>
    ''' Runs when focus leaves the SPJDS combo box. It makes the stored SPFBJ rows for the selected
    ''' element match the entered count and then rebuilds GridControl_SPFBJ.
    ''' </summary>
    Private Sub ComboBoxEdit_SPJDS_Leave(sender As DevExpress.XtraEditors.ComboBoxEdit, e As EventArgs)

        ' Without a selected node there is no element key, so nothing is done.
        If TreeView1.SelectedNode Is Nothing Then Exit Sub

        ' Text that is Nothing is treated as no change: the panel is reloaded and nothing is
        ' saved.
        If TreeView1.SelectedNode IsNot Nothing AndAlso ComboBoxEdit_SPJDS.Text Is Nothing Then
            LoadUnderWallPanel()
            Exit Sub
        End If


        ' The check reads as (non-empty and not one or two digits) or empty. So "7" and "12" pass,
        ' while "100", "-1", "1.5" and "" restore OldValue and show the 0-99 message.
        If ComboBoxEdit_SPJDS.Text <> "" AndAlso Not RegexClass.VerifyInput(ComboBoxEdit_SPJDS.Text, "^\d{1,2}$", "相关联的数据库表中的] 字段为自然数！", "", "", "") OrElse ComboBoxEdit_SPJDS.Text = "" Then
            ComboBoxEdit_SPJDS.Text = OldValue
            MsgBox("只能输入0-99的整数！", vbOKOnly, "提示")
            AddItems(sender)
            Exit Sub
        End If

        ' A new value takes the place of the first list entry, so the list keeps its size. The
        ' combo items are then rebuilt from the list in order.
        If ListSPJDS.Contains(ComboBoxEdit_SPJDS.Text) = False Then
            ListSPJDS.Remove(ListSPJDS.Item(0))
            ListSPJDS.Add(ComboBoxEdit_SPJDS.Text)
            '重新添加数值
            ComboBoxEdit_SPJDS.Properties.Items.Clear()
            For Each item As String In ListSPJDS
                ComboBoxEdit_SPJDS.Properties.Items.Add(item)
            Next
        End If
        ' The Tag is parsed as an integer to find the element. ele1.Id.ToString is then used as
        ' the key, which matches the Tag string for a plain integer tag.
        Dim ele1 = doc.GetElement(New ElementId(CInt(TreeView1.SelectedNode.Tag)))
        Dim command As String
        command = "select * from 设置钢筋_地连墙单向水平附加筋 where 主键SYS5GID = @主键SYS5GID"

        Dim ds1 = New System.Data.DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ele1.Id.ToString, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(command, ds1, "")
        If ds1 IsNot Nothing Then
            If ds1.Tables.Count <> 0 Then
                If ds1.Tables(0).Rows.Count <> 0 Then
                    For Each row1 As System.Data.DataRow In ds1.Tables(0).Rows
                        ' Rows whose surface index exceeds the new count are deleted. For example,
                        ' with count 2 and stored indexes 1 to 4, rows 3 and 4 are removed.
                        If CInt(row1("表面序号")) > CInt(ComboBoxEdit_SPJDS.Text) Then

                            command = "delete from 设置钢筋_地连墙单向水平附加筋 where 主键SYS5GID = @主键 and 表面序号  = @表面序号"
                            g_db.SqlParameters.Clear()
                            g_db.SqlParameters.Add(ele1.Id.ToString, Nothing, Nothing, Nothing)
                            g_db.SqlParameters.Add(row1("表面序号").ToString, Nothing, Nothing, Nothing)
                            g_db.ExecSQLPara(command, True, "", CommandType.Text)
                        End If
                    Next row1
                End If
            End If
        End If
        ' The query is run again after the deletes and sorted by 表面序号, so the loop below can take
        ' rows by position.
        command = "select * from 设置钢筋_地连墙单向水平附加筋 where 主键SYS5GID = @主键SYS5GID order by 表面序号 asc"

        ds1 = New System.Data.DataSet
        g_db.SqlParameters.Clear()
        g_db.SqlParameters.Add(ele1.Id.ToString, Nothing, Nothing, Nothing)
        g_db.QueryInterfacePara(command, ds1, "")
        Dim table = New System.Data.DataTable

        table.Columns.Add("表面序号")
        table.Columns.Add("表面_表面范围")
        table.Columns.Add("列_PJXX")
        ' Builds exactly count rows. For example, count 3 gives indexes 0, 1 and 2, shown as
        ' surface numbers 1, 2 and 3.
        For index As Integer = 0 To CInt(ComboBoxEdit_SPJDS.Text) - 1
            Dim tableRow As DataRow = table.NewRow
            Dim tablerow1 As DataRow
            ' Stored rows are matched by position in the sorted result, not by their 表面序号 value.
            If ds1 IsNot Nothing AndAlso ds1.Tables.Count <> 0 AndAlso ds1.Tables(0).Rows.Count <> 0 AndAlso index + 1 <= ds1.Tables(0).Rows.Count Then
                tablerow1 = ds1.Tables(0).Rows(index)
                tableRow.Item(0) = tablerow1.Item("表面序号")
                tableRow.Item(1) = tablerow1.Item("表面范围")
                tableRow.Item(2) = tablerow1.Item("水平附加筋_PJXX")
            Else
                '在grid中不存在则按照默认值设置，并更新到表中
                Dim dtNew As DataTable = GridControl_SPFBJ.DataSource
                ' A row missing from the database takes its number from its position, index + 1.
                tableRow.Item(0) = index + 1
                ' Values the grid already shows at this position are kept for display, but they
                ' are not inserted into the database.
                If dtNew IsNot Nothing AndAlso index < dtNew.Rows.Count Then
                    '如果在显示中存在
                    Dim fromrow = dtNew.Rows(index)
                    tableRow.Item(1) = fromrow.Item(1).ToString
                    tableRow.Item(2) = fromrow.Item(2).ToString
                Else
                    ' With no stored or displayed value, the row gets the default PJXX and an
                    ' empty range and is inserted. For example, count 3 with two stored rows and a
                    ' two-row grid inserts surface 3 with 1B20@200.
                    tableRow.Item(2) = "1B20@200"
                    command = "insert into 设置钢筋_地连墙单向水平附加筋 values(@主键SYS5GID,@表面序号,@表面_表面范围,@SBQBJL,@XBQBJL,@列_PJXX)"
                    g_db.SqlParameters.Clear()
                    g_db.SqlParameters.Add(ele1.Id.ToString, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add((index + 1).ToString, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add("", Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(ComboBoxEdit_SBQBJL.Text.ToString, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(ComboBoxEdit_XBQBJL.Text.ToString, Nothing, Nothing, Nothing)
                    g_db.SqlParameters.Add(tableRow.Item(2).ToString, Nothing, Nothing, Nothing)
                    g_db.ExecSQLPara(command, True, "", CommandType.Text)
                End If
            End If
            table.Rows.Add(tableRow)
        Next index

        ' The panel is reloaded before the data source is assigned, so the grid ends up showing
        ' the table built here.
        LoadUnderWallPanel()
        GridControl_SPFBJ.DataSource = table
    End Sub
#End Region


End Class
